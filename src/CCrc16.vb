''' <summary>
''' Computes a 16-bit checksum over a byte array while skipping its first two bytes, which hold the
''' checksum itself, low byte first. The register starts at 0 and takes each byte least significant
''' bit first. It shifts right and XORs &amp;H8408 whenever the bit shifted out is 1.
''' </summary>
Friend Class CCrc16

    Private m_crc As Integer

    ''' <summary>
    ''' The array needs at least two bytes; the checksum covers index 2 to the end and is stored
    ''' back in place through ByRef.
    ''' </summary>
    Public Sub setCrcLeft(ByRef byteArray() As Byte)
        CRC_init()
        For i As Integer = 2 To UBound(byteArray, 1)
            CRC_byte(byteArray(i))
        Next
        byteArray(0) = CByte(m_crc And &HFF)
        byteArray(1) = CByte((m_crc >> 8) And &HFF)
    End Sub

    Public Function getCrcRight(ByVal byteArray() As Byte) As UShort
        CRC_init()
        For i As Integer = 2 To UBound(byteArray, 1)
            CRC_byte(byteArray(i))
        Next
        Return Convert.ToUInt16(m_crc And &HFFFF)
    End Function

    ''' <summary>
    ''' Runs the same calculation as setCrcLeft, so true means setCrcLeft would leave the array
    ''' unchanged.
    ''' </summary>
    Public Function isCrcRightOk(ByVal byteArray() As Byte) As Boolean
        Dim crcRight As UShort = getCrcRight(byteArray)
        Return (crcRight And &HFF) = byteArray(0) AndAlso (crcRight >> 8) = byteArray(1)
    End Function

    ''' <summary>
    ''' Returns the value from the most recent calculation.
    ''' </summary>
    Public Function Crc() As UShort
        Return CUShort(m_crc And &HFFFF)
    End Function

    Private Sub CRC_init()
        m_crc = 0
    End Sub

    Private Sub CRC_byte(ByVal b As Byte)
        m_crc = m_crc Xor b
        For i As Integer = 1 To 8
            If (Crc() And 1) = 1 Then
                m_crc = Crc() \ 2
                m_crc = Crc() Xor &H8408
            Else
                m_crc = m_crc \ 2
            End If
        Next
    End Sub

End Class
