Imports System.IO

Module modDataBaseSave

    ''' <summary>
    ''' Writes the CSV from DataBaseToCsv and replaces any existing file because append is False.
    ''' The separator defaults to a comma.
    ''' </summary>
    Public Sub save_database(ByVal database As abDataBase, ByVal file As String, Optional ByVal separator As String = ",")
        Dim csvString As String

        csvString = DataBaseToCsv(database, separator)
        My.Computer.FileSystem.WriteAllText(file, csvString, False)

    End Sub


End Module
