Imports System.Windows.Forms
Imports System.Text

Module modDataGrid

    Function DataGridToCsv(ByVal dgv As DataGridView, _
                           ByVal separator As String) As String
        Dim i, iLen As Integer
        Dim row As DataGridViewRow
        Dim s As New StringBuilder

        iLen = dgv.ColumnCount - 1

        ' first write the column header row with the separator char 
        ' between each name
        For i = 0 To iLen
            ' Header names pass through csv_out_string with the same separator as the data rows.
            s.Append(CCsv.csv_out_string(dgv.Columns(i).Name, separator))

            ' skip writing a separator char after the last name
            If i < iLen Then s.Append(separator)
        Next

        ' wite all rows with separator chars between the column fields
        For Each row In dgv.Rows
            ' Rows whose first cell is Nothing or an empty string are left out of the output.
            If Not (row.Cells(0).Value Is Nothing) AndAlso row.Cells(0).Value <> "" Then
                ' The line break is written before each row, so the text never ends with a line
                ' break.
                s.AppendLine() ' start new row
                s.Append(CCsv.csv_out_dataGridViewRow(row, separator))
            End If
        Next

        Return s.ToString

    End Function

End Module
