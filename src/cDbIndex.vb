Imports System.Runtime.InteropServices

''' <summary>
''' This class represents a TAG-Index.
''' </summary>
''' <remarks></remarks>
Friend Class CDbIndex
    ''' <summary>
    ''' The database dataset key.
    ''' </summary>
    ''' <remarks></remarks>
    <StructLayout(LayoutKind.Sequential, [Pack]:=1)> _
    Structure db_dataset_key_t
        ''' <summary>Crc16&quot;</summary>
        ''' <remarks></remarks>
        Public crc16 As UInt16
        ''' <summary>tag number</summary>
        ''' <remarks></remarks>
        Public tagNumber64 As UInt64
    End Structure

    ''' <summary>
    ''' The key that getBin serializes and set_from_byte_array fills; a key made by either
    ''' constructor starts with crc16 at zero.
    ''' </summary>
    Private m_key As db_dataset_key_t

    ''' <summary>
    ''' Returns the size of the TAG-Index.
    ''' </summary>
    ''' <returns>The size in bytes.</returns>
    ''' <remarks></remarks>
    Public Shared Function get_size() As Integer
        ' With Pack 1 there is no padding, so this is 2 CRC bytes plus 8 tag bytes, 10 in all;
        ' set_from_byte_array accepts only arrays of exactly this length.
        Return Marshal.SizeOf(GetType(db_dataset_key_t))
    End Function

    ''' <summary>
    ''' Empty class constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Class constructor. The TAG-Number will be read from the given string.
    ''' The string must be formatted the way a TAG-Number is shown in the DataMaster.
    ''' </summary>
    ''' <param name="strTagnumber">The string.</param>
    ''' <remarks></remarks>
    Public Sub New(strTagnumber As String)
        ' Only the 64-bit tag number is kept from the parsed CTagNumber; the CRC is applied later
        ' by getBin to the serialized bytes.
        Me.m_key.tagNumber64 = New CTagNumber(strTagnumber, abApplication.SetAnimalBitAuto).TagNumber64
    End Sub
    ''' <summary>
    ''' Returns the TAG-Number of the record.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getTagNumber64() As UInt64
        Return Me.m_key.tagNumber64
    End Function
    ''' <summary>
    ''' Returns the sructure as a byte array (union/LLRF).
    ''' </summary>
    ''' <returns>The byte array.</returns>
    ''' <remarks></remarks>
    Public Function getBin() As Byte()
        ' Serialization follows the structure order, CRC slot first and tag number after it;
        ' setCrcLeft then works on this array, so the returned array carries the checksum.
        Dim bin As Byte() = modRawSerialize.RawSerialize(Me.m_key)
        Dim crc As New CCrc16()
        crc.setCrcLeft(bin)
        Return bin
    End Function
    ''' <summary>
    ''' Returns a list of indexes as a byte array (union/LLRF)
    ''' </summary>
    ''' <param name="listOfIndexes">The list of indexes.</param>
    ''' <returns>The byte array.</returns>
    ''' <remarks></remarks>
    Public Shared Function getBin_list(listOfIndexes As List(Of CDbIndex)) As Byte()
        ' Entries are concatenated in list order, each a complete fixed-size block with its own
        ' CRC, so the result length is the count times get_size; an empty list gives an empty
        ' array.
        Dim list As New List(Of Byte)
        For Each idx As CDbIndex In listOfIndexes
            list.AddRange(idx.getBin)
        Next
        Return list.ToArray
    End Function

    ''' <summary>
    ''' Fill this object from the given byte array.
    ''' </summary>
    ''' <param name="byteArray">The byte array.</param>
    ''' <returns>True, if successfully.</returns>
    ''' <remarks></remarks>
    Public Function set_from_byte_array(byteArray() As Byte) As Boolean
        ' Length is checked before the CRC so that the CRC routine and deserialization only ever
        ' see a full key.
        If byteArray.Length <> get_size() Then Return False   ' array length wrong
        If Not isCrc16RightOk(byteArray) Then Return False    ' crc not ok ..

        ' Only after both checks pass is the stored key replaced; on failure the previous key
        ' stays as it was.
        Me.m_key = modRawSerialize.RawDeserialize(byteArray, GetType(db_dataset_key_t))
        Return True
    End Function

End Class
