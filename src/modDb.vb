Imports Microsoft.VisualBasic.FileIO 'Textfileparser

Module modDb

    ''' <summary>
    ''' Reads a comma-separated file into a DataTable whose first record supplies the column names;
    ''' every following record becomes one row.
    ''' </summary>
    Function ReadCSV(ByVal path As String) As System.Data.DataTable
        Dim dt As New DataTable
        Dim row As DataRow
        Dim fields() As String
        Dim value As String

        'Declare object variable
        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser( _
            path, System.Text.Encoding.Default)

            ' Only commas separate fields, and the file is decoded with the system default ANSI
            ' code page.
            MyReader.SetDelimiters(",")
            ' Spaces around values are kept as they are.
            MyReader.TrimWhiteSpace = False

            ' get array of field names
            fields = MyReader.ReadFields

            ' An empty file, or a header with fewer than two fields, is rejected as an invalid
            ' format.
            If fields Is Nothing OrElse fields.Length < 2 Then
                Throw New IO.InvalidDataException("invalid file format """ & path & """" & vbCrLf)
            End If

            ' create columns of datatable
            For Each value In fields
                ' Adding by name creates a String column, and a repeated header name makes the
                ' DataTable throw.
                dt.Columns.Add(value)
            Next

            While Not MyReader.EndOfData

                fields = MyReader.ReadFields
                row = dt.NewRow
                Try
                    ' A record with more fields than columns makes ItemArray throw, while a
                    ' shorter one leaves the remaining columns DBNull; errors are rethrown
                    ' unchanged.
                    row.ItemArray = fields
                    dt.Rows.Add(row)
                Catch ex As Exception
                    Throw
                End Try

            End While
        End Using

        Return dt

    End Function

End Module
