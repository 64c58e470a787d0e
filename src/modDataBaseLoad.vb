Imports System.IO

Module modDataBaseLoad

    ''' <summary>
    ''' Wraps modDb.ReadCSV's table in an abDataBase named after the file without folder or
    ''' extension, e.g. C:\data\herd.csv gives herd.
    ''' </summary>
    Public Function load_database(ByVal file As String) As abDataBase
        ' -- reads the database from a .csv file
        Dim loadedTable As DataTable
        Dim myDataBase As New abDataBase

        loadedTable = modDb.ReadCSV(file)

        myDataBase.DataTable = loadedTable
        myDataBase.Name = Path.GetFileNameWithoutExtension(file)

        Return myDataBase

    End Function

End Module
