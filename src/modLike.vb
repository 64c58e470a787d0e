Option Compare Text

Module modLike

    Function IsLike(ByVal pattern1 As String, ByVal pattern2 As String) As Boolean
        ' Option Compare Text makes Like case-insensitive in this file, so IsLike("COM3", "com*")
        ' is True.
        Return pattern1 Like pattern2
    End Function

End Module
