Module modFile

    Function read_file_to_array(ByVal filename As String, ByRef byteArray As Byte()) As ERR_CODE
        byteArray = My.Computer.FileSystem.ReadAllBytes(filename)
        ' Nothing converts to ERR_CODE.OK (0), and a failed read raises an exception rather
        ' than returning a code.
        Return Nothing
    End Function

End Module
