Module modUtl
   


    ''' <summary>
    ''' Zero-based byte counterpart of Mid: midB({10,20,30,40}, 1, 2) returns {20,30}. A len of 0
    ''' gives an empty array, and a range past the end of the source makes Array.Copy throw.
    ''' </summary>
    Function midB(ByVal sourceArray As Byte(), ByVal startIndex As Integer, ByVal len As Integer) As Byte()
        Dim resultArray(len - 1) As Byte

        Array.Copy(sourceArray, startIndex, resultArray, 0, len)
        Return resultArray

    End Function


End Module
