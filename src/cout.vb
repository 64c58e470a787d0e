Option Explicit On

''' <summary>
''' Sends text to the console or, once a file name is set, appends it to that file; the name is
''' shared by all callers.
''' </summary>
Class cout
    Private Shared m_filename As String = ""

    Friend Shared Property Filename() As String
        Get
            Return m_filename
        End Get
        Set
            m_filename = Value
        End Set
    End Property

    Friend Shared Sub Write(ByVal s As String)
        If String.IsNullOrEmpty(Filename) Then
            Console.Write(s)
        Else
            ' Append mode: each call adds to the end of the file and creates the file if it does
            ' not exist.
            My.Computer.FileSystem.WriteAllText(Filename, s, True)
        End If
    End Sub

    Friend Shared Sub WriteLine(ByVal s As String)
        If String.IsNullOrEmpty(Filename) Then
            Console.WriteLine(s)
        Else
            My.Computer.FileSystem.WriteAllText(Filename, s & vbNewLine, True)
        End If
    End Sub
End Class
