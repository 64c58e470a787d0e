Imports System.Text

Module modDataBaseCopy
    ''' <summary>
    ''' Builds CSV text as one header line of column names, then one line per row whose first column
    ''' is non-empty; rows with an empty first column are dropped. AppendLine runs before each row,
    ''' so no line break follows the last row.
    ''' </summary>
    Public Function DataBaseToCsv(ByVal database As abDataBase, ByVal separator As String) As String
        Dim sb As New StringBuilder
        Dim dt As DataTable = database.DataTable

        Dim r, c As Integer

        c = dt.Columns.Count - 1

        ' -- columns
        For r = 0 To c
            sb.Append(CCsv.csv_out_string(dt.Columns(r).ToString, separator))
            If r < c Then sb.Append(separator)
        Next

        ' -- datarows
        For Each row As DataRow In dt.Rows
            If row.Item(0).ToString <> "" Then
                sb.AppendLine()
                sb.Append(CCsv.csv_out_dataRow(row, separator))
            End If
        Next

        DataBaseToCsv = sb.ToString

    End Function


End Module
