''' <summary>
''' Builds one CSV line from a grid row or a data row, cell by cell, placing the separator only
''' between cells. Each value passes through csv_out_string.
''' </summary>
Friend Class CCsv

    Public Shared Function csv_out_string(ByVal value As String, ByVal separator As String) As String
        If value Is Nothing Then
            Return ""
        End If

        ' Leading and trailing quotes and spaces are removed, inner quotes are doubled, and the
        ' value is quoted if it contains the separator or a quote. For example, the value  say
        ' "hi", ok with separator "," becomes "say ""hi"", ok".
        Dim s As String = value.Trim(New Char() {""""c, " "c})
        s = s.Replace("""", """""")
        If s.Contains(separator) OrElse s.Contains("""") Then
            s = """" & s & """"
        End If
        Return s
    End Function

    Public Shared Function csv_out_dataGridViewRow(ByVal dr As DataGridViewRow, ByVal separator As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim lastIndex As Integer = dr.Cells.Count - 1
        For i As Integer = 0 To lastIndex
            ' Convert.ToString gives an empty string for an empty or DBNull cell, so it becomes an
            ' empty field.
            sb.Append(csv_out_string(Convert.ToString(dr.Cells(i).Value), separator))
            If i < lastIndex Then
                sb.Append(separator)
            End If
        Next
        Return sb.ToString
    End Function

    Public Shared Function csv_out_dataRow(ByVal dr As DataRow, ByVal separator As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim lastIndex As Integer = dr.ItemArray.Length - 1
        For i As Integer = 0 To lastIndex
            ' ToString turns DBNull into an empty string, so missing values give empty fields.
            sb.Append(csv_out_string(dr(i).ToString, separator))
            If i < lastIndex Then
                sb.Append(separator)
            End If
        Next
        Return sb.ToString
    End Function

End Class
