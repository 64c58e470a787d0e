''' <summary>
''' Converts between integers and byte arrays in either byte order, and between text and
''' fixed-length byte fields. Little-endian (_le) methods put the low byte first and big-endian
''' (_be) methods put the high byte first. For bytes {&amp;H34, &amp;H12}, bytes_2_to_uint16_le
''' gives &amp;H1234 and bytes_2_to_uint16_be gives &amp;H3412. Text is mapped one byte per
''' character through Asc and Chr.
''' </summary>
Friend Class CConvert

    Public Shared Function bytes_2_to_uint16_le(ByVal bytes2() As Byte) As UShort
        ' The mask keeps the shifted value within 16 bits before CUShort, and adding the low byte
        ' cannot carry past &HFFFF.
        Dim u16 As UShort = CUShort((CInt(bytes2(1)) << 8) And &HFF00)
        u16 = CUShort(u16 + bytes2(0))
        Return u16
    End Function

    Public Shared Function bytes_2_to_uint16_be(ByVal bytes2() As Byte) As UShort
        Dim u16 As UShort = CUShort((CInt(bytes2(0)) << 8) And &HFF00)
        u16 = CUShort(u16 + bytes2(1))
        Return u16
    End Function

    ''' <summary>
    ''' Reads the bytes at offset and offset + 1, so the array must hold at least offset + 2 bytes.
    ''' </summary>
    Public Shared Function bytes_2_to_uint16_be(ByVal bytes2() As Byte, ByVal offset As Integer) As UShort
        Dim u16 As UShort = CUShort((CInt(bytes2(offset + 0)) << 8) And &HFF00)
        u16 = CUShort(u16 + bytes2(offset + 1))
        Return u16
    End Function

    ''' <summary>
    ''' Reads the same two bytes as a signed number in two's complement, so FF FF gives -1.
    ''' </summary>
    Public Shared Function bytes_2_to_int16_be(ByVal bytes2() As Byte, ByVal offset As Integer) As Short
        Return BitConverter.ToInt16(BitConverter.GetBytes(bytes_2_to_uint16_be(bytes2, offset)), 0)
    End Function

    Public Shared Function uint16_to_bytes_le(ByVal u16 As UShort) As Byte()
        Dim bytes As New List(Of Byte)
        bytes.Add(CByte(u16 And &HFF))
        bytes.Add(CByte((u16 >> 8) And &HFF))
        Return bytes.ToArray
    End Function

    Public Shared Function uint16_to_bytes_be(ByVal u16 As UShort) As Byte()
        Dim bytes As New List(Of Byte)
        bytes.Add(CByte((u16 >> 8) And &HFF))
        bytes.Add(CByte(u16 And &HFF))
        Return bytes.ToArray
    End Function

    ''' <summary>
    ''' Each value contributes two bytes, low first, so n values give 2n bytes and an empty array
    ''' gives none.
    ''' </summary>
    Public Shared Function uint16_array_to_bytes_le(ByVal u16array() As UShort) As Byte()
        Dim bytes As New List(Of Byte)
        For Each u16 As UShort In u16array
            bytes.Add(CByte(u16 And &HFF))
            bytes.Add(CByte((u16 >> 8) And &HFF))
        Next
        Return bytes.ToArray
    End Function

    ''' <summary>
    ''' For example, &amp;H12345678 gives {&amp;H78, &amp;H56, &amp;H34, &amp;H12}.
    ''' </summary>
    Public Shared Function uint32_to_bytes_le(ByVal u32 As UInteger) As Byte()
        Dim bytes(3) As Byte
        bytes(0) = CByte(u32 And &HFF)
        bytes(1) = CByte((u32 >> 8) And &HFF)
        bytes(2) = CByte((u32 >> 16) And &HFF)
        bytes(3) = CByte((u32 >> 24) And &HFF)
        Return bytes
    End Function

    ''' <summary>
    ''' Always returns exactly numCharacters bytes, cutting longer text and filling shorter text
    ''' with paddingChar. For example, "AB" with 4 and padding 0 gives {65, 66, 0, 0}.
    ''' </summary>
    Public Shared Function stringToByteArray(ByVal s As String, ByVal numCharacters As Integer, ByVal paddingChar As Byte) As Byte()
        Dim bytes As New List(Of Byte)
        For i As Integer = 0 To numCharacters - 1
            If i < s.Length Then
                bytes.Add(CByte(Asc(s.Substring(i, 1))))
            Else
                bytes.Add(paddingChar)
            End If
        Next
        Return bytes.ToArray
    End Function

    ''' <summary>
    ''' Reads up to the first zero byte or the end of the array, so a field padded with 0 comes back
    ''' without its padding.
    ''' </summary>
    Public Shared Function byteArrayToString(ByVal byteArray() As Byte) As String
        Dim s As String = String.Empty
        For Each b As Byte In byteArray
            If b = 0 Then
                Exit For
            End If
            s &= Chr(b)
        Next
        Return s
    End Function

    ''' <summary>
    ''' Works the same way but starts at offset; an offset at or past the end gives an empty string.
    ''' </summary>
    Public Shared Function byteArrayToString(ByVal byteArray() As Byte, ByVal offset As Integer) As String
        Dim s As String = String.Empty
        For i As Integer = offset To byteArray.Length - 1
            If byteArray(i) = 0 Then
                Exit For
            End If
            s &= Chr(byteArray(i))
        Next
        Return s
    End Function

End Class
