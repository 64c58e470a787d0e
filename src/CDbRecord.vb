''' <summary>
''' Stores one record as an array of fields whose layout (length, type, offset) comes from a shared
''' CDbHeader, and converts it to and from bytes. A field is serialised as a little-endian CRC16,
''' one flag byte, then its contents, and getBin puts two zero bytes in front of the fields in
''' header order. Records can be filled from a DataRow, from field text, or from a full byte image
''' through set_from_byte_array. Text is read back either from that byte image (the CDbFieldInRecord
''' views, via getFieldText) or from the in-memory fields (getFieldText2). Any failed check returns
''' an empty string or False rather than throwing.
''' </summary>
Class CDbRecord

    ''' <summary>
    ''' The field types stored as a 2-byte big-endian number: alarm number and selection index.
    ''' </summary>
    Friend Enum DbFieldType
        FieldInt16 = CDb.FIELDTYPES.DBFTYP_ALERTNO
        FieldUint16 = CDb.FIELDTYPES.DBFTYP_EXT_SELECTION_INDEX
    End Enum

    ' ---------------------------
    ' |     |  field 1   |  2  |
    ' ---------------------------
    '   0...1
    Private m_tagNumber64 As UInt64

    ' ---------------------------
    ' | crc1 | flags | contents|
    ' ---------------------------
    ' 0.....1       2.....n 
    '
    ' crc1        : 2 bytes
    ' flags       : 1 bytes
    ' contents    : n bytes
    '
    Private m_fields() As db_field_t
    ''' <summary>
    ''' Per-field views that getFieldText reads; set_from_byte_array is the only method that fills
    ''' them from data, so setFieldFromText leaves them unchanged.
    ''' </summary>
    Private m_fieldsInRecord() As CDbFieldInRecord
    ''' <summary>
    ''' Shared layout source; every index check, length, type and offset comes from it.
    ''' </summary>
    Private m_db_header As CDbHeader

    '-------------------------------------------------------------------------------
    ' create empty record from database header  
    '-------------------------------------------------------------------------------
    Public Sub New(ByVal db_header As CDbHeader)
        ' Value-type template: each pass below gives it a fresh zero-filled contents array before
        ' copying it into the slot, so no two slots share one array; the CRC stays 0.
        Dim field As db_field_t

        m_db_header = db_header

        ReDim m_fields(m_db_header.getNumFields - 1)
        ReDim m_fieldsInRecord(m_db_header.getNumFields - 1)

        field.header.flags = 0

        For index As Integer = 0 To UBound(m_fields)
            ReDim field.contents(m_db_header.getFieldLength(index) - 1)
            m_fields(index) = field

            m_fieldsInRecord(index) = New CDbFieldInRecord(m_db_header, index)
        Next index
    End Sub

    '-------------------------------------------------------------------------------
    ' create record from data table row  
    '-------------------------------------------------------------------------------
    Public Sub New(ByVal row As DataRow, ByVal db_header As CDbHeader)
        ' Column 0 of the row is skipped and column i goes to field i - 1, matching
        ' getFieldsAsStringArray, where slot 0 holds the tag number; columns past the last field
        ' fail the index check and are dropped.
        Me.New(db_header)

        For i As Integer = 1 To row.ItemArray.Length - 1
            setFieldFromText(i - 1, row.Item(i).ToString(), 0)
        Next i
    End Sub

#Region "Structures"

    Public Structure db_field_header_t
        Public crc16 As UInt16
        Public flags As Byte
    End Structure

    Public Structure db_field_t
        Public header As db_field_header_t
        Public contents() As Byte
    End Structure

    Public Structure db_record_header
        Public flags16Dataset As UInt16
    End Structure

#End Region


#Region "Get Set"
    ''' <summary>
    ''' Alias of TagNumber64; both read and write the same backing value.
    ''' </summary>
    Public Property IndexField() As UInt64
        Get
            Return Me.m_tagNumber64
        End Get
        Set(ByVal Value As UInt64)
            Me.m_tagNumber64 = Value
        End Set
    End Property

    Public Property TagNumber64() As UInt64
        Get
            Return Me.m_tagNumber64
        End Get
        Set(ByVal Value As UInt64)
            Me.m_tagNumber64 = Value
        End Set
    End Property

    Private Function getFieldAsByteArray(ByVal field As db_field_t) As Byte()
        Dim list As New List(Of Byte)

        With field
            list.AddRange(CConvert.uint16_to_bytes_le(.header.crc16))
            list.Add(.header.flags)
            list.AddRange(.contents)
        End With

        Return list.ToArray()
    End Function
#End Region

    ''' <summary>
    ''' The tag number is not written; record size is 2 + sum of (field length + 3), so fields of
    ''' length 2 and 8 give 2 + 5 + 11 = 18 bytes.
    ''' </summary>
    Public Function getBin() As Byte()
        Dim list As New List(Of Byte)
        list.Add(0)
        list.Add(0)

        For Each field As db_field_t In Me.m_fields
            list.AddRange(getFieldAsByteArray(field))
        Next

        Return list.ToArray
    End Function

    Public Function setFieldFromText(ByVal fieldIndex As Integer, ByVal fieldText As String, ByVal flags As Byte) As Boolean
        Dim newField As db_field_t
        Dim fieldLength As Byte
        Dim fieldType As DbFieldType

        If m_db_header Is Nothing Then Return False
        If Not is_valid_field_index(fieldIndex) Then Return False
        fieldLength = m_db_header.getFieldLength(fieldIndex)
        If fieldLength < 1 Then Return False

        fieldType = m_db_header.getFieldType(fieldIndex)
        newField.header.flags = flags

        Select Case fieldType
            Case DbFieldType.FieldInt16, DbFieldType.FieldUint16
                ' Val returns 0 for non-numeric text, and the mask keeps the low 16 bits, so
                ' "70000" is stored as 4464 and "300" becomes the big-endian bytes 01 2C.
                Dim value16 As UInt16 = Val(fieldText) And &HFFFFUS
                newField.contents = CConvert.uint16_to_bytes_be(value16)

            Case Else
                newField.contents = CConvert.stringToByteArray(fieldText, fieldLength, 0)

        End Select

        ' newField.header.crc16 is still 0 here, so the CRC is taken over two zero bytes, the flag
        ' and the contents.
        newField.header.crc16 = (New CCrc16).getCrcRight(getFieldAsByteArray(newField))

        m_fields(fieldIndex) = newField

        Return True
    End Function


    Public Function getFieldTextFromRecordBytes(ByVal recordBytes() As Byte, ByVal fieldIndex As Integer) As String
        Dim fieldValueBytes() As Byte
        Dim fieldBytes() As Byte
        Dim fieldLength As Byte
        Dim fieldType As DbFieldType
        Dim fieldOffset As Integer
        Dim s As String = String.Empty

        If m_db_header Is Nothing Then Return s
        If Not is_valid_field_index(fieldIndex) Then Return s

        '-----------------------------------------------
        fieldType = m_db_header.getFieldType(fieldIndex)
        fieldLength = m_db_header.getFieldLength(fieldIndex)
        If fieldLength < 1 Then Return s

        fieldOffset = m_db_header.getFieldOffset(fieldIndex)

        '-----------------------------------------------
        ReDim fieldBytes(fieldLength - 1 + 3)
        ' Copies the CRC, flag and value as one block; with a length of 2 at offset 2 this takes
        ' bytes 2 to 6, and a record shorter than offset + length + 3 makes Array.Copy throw.
        Array.Copy(recordBytes, fieldOffset, fieldBytes, 0, fieldBytes.Length)

        ' Check CRC
        If Not (New CCrc16()).isCrcRightOk(fieldBytes) Then Return s

        '-----------------------------------------------
        ReDim fieldValueBytes(fieldLength - 1)

        ' Skips the 2 CRC bytes and the flag byte to leave only the value.
        Array.Copy(fieldBytes, 3, fieldValueBytes, 0, fieldValueBytes.Length)


        Select Case fieldType
            Case DbFieldType.FieldInt16
                s = CStr(CConvert.bytes_2_to_int16_be(fieldValueBytes, 0))
            Case DbFieldType.FieldUint16
                s = CStr(CConvert.bytes_2_to_uint16_be(fieldValueBytes))

            Case Else
                s = CConvert.byteArrayToString(fieldValueBytes)

        End Select

        ' An empty string here can mean a failed CRC, a bad index or a genuinely empty field;
        ' callers cannot tell these apart.
        Return s

    End Function

    ''' <summary>
    ''' Reads the view loaded by set_from_byte_array, not m_fields, so it does not show text set
    ''' through setFieldFromText.
    ''' </summary>
    Public Function getFieldText(ByVal fieldIndex As Integer) As String
        If Me.m_db_header Is Nothing Then Return ""
        If Not is_valid_field_index(fieldIndex) Then Return ""

        Return Me.m_fieldsInRecord(fieldIndex).Text
    End Function

    ''' <summary>
    ''' Decodes the in-memory field the same way getFieldTextFromRecordBytes decodes record bytes,
    ''' returning empty if its stored CRC does not check.
    ''' </summary>
    Public Function getFieldText2(ByVal fieldIndex As Integer) As String
        Dim s As String = String.Empty

        If Me.m_db_header Is Nothing Then Return s
        If Not is_valid_field_index(fieldIndex) Then Return s

        If Not (New CCrc16()).isCrcRightOk(getFieldAsByteArray(m_fields(fieldIndex))) Then Return s

        Select Case m_db_header.getFieldType(fieldIndex)
            Case DbFieldType.FieldInt16
                s = CStr(CConvert.bytes_2_to_int16_be(m_fields(fieldIndex).contents, 0))
            Case DbFieldType.FieldUint16
                s = CStr(CConvert.bytes_2_to_uint16_be(m_fields(fieldIndex).contents))

            Case Else
                s = CConvert.byteArrayToString(m_fields(fieldIndex).contents)
        End Select

        Return s
    End Function

    Public Function setFieldFrombyteArray(ByVal fieldIndex As Integer, ByVal fieldBytes() As Byte) As Boolean
        Dim fieldLength As Byte

        If Me.m_db_header Is Nothing Then Return False
        If Not is_valid_field_index(fieldIndex) Then Return False

        fieldLength = m_db_header.getFieldLength(fieldIndex)
        If fieldLength < 1 Then Return False

        ' The field is stored even if its CRC is bad; only the return value reports the check.
        m_fields(fieldIndex) = byteArrayTo_db_field_t(fieldBytes)

        Return (New CCrc16()).isCrcRightOk(getFieldAsByteArray(m_fields(fieldIndex)))
    End Function

    '-----------------------------------------------------------------------------------------------
    '===============================================================================================
    '-----------------------------------------------------------------------------------------------
    Public Function byteArrayTo_db_field_t(ByVal fieldBytes() As Byte) As db_field_t
        Dim field As db_field_t

        field.contents = {}
        ' Inputs under 4 bytes (header plus at least one content byte) give a field with zero CRC
        ' and flags and empty contents.
        If fieldBytes.Length < 4 Then Return field

        field.header.crc16 = CConvert.bytes_2_to_uint16_le(fieldBytes)
        field.header.flags = fieldBytes(2)

        ' Everything after the 3 header bytes becomes contents, so 6 input bytes give 3 content
        ' bytes.
        ReDim field.contents(fieldBytes.Length - 3 - 1)
        Array.Copy(fieldBytes, 3, field.contents, 0, field.contents.Length)

        Return field
    End Function


    '-----------------------------------------------------------------------------------------------
    '===============================================================================================
    '-----------------------------------------------------------------------------------------------
    Public Function set_from_byte_array(ByVal byteArray() As Byte) As Boolean
        Dim fieldBytes() As Byte
        Dim fieldLength As Integer

        If Me.m_db_header Is Nothing Then Return False

        ' Discards the current fields and views before reloading, so no data from the previous
        ' record survives.
        ReDim m_fields(m_db_header.getNumFields - 1)
        ReDim m_fieldsInRecord(m_db_header.getNumFields - 1)

        For iField As Integer = 0 To Me.m_fields.Length - 1
            fieldLength = m_db_header.getFieldLength(iField) + 3
            ReDim fieldBytes(fieldLength - 1)
            Array.Copy(byteArray, m_db_header.getFieldOffset(iField), fieldBytes, 0, fieldBytes.Length)

            ' A field with a bad CRC is still loaded; the check result is ignored here.
            setFieldFrombyteArray(iField, fieldBytes)

            Dim fieldInRecord As New CDbFieldInRecord(m_db_header, iField)
            fieldInRecord.set_Bin(fieldBytes)
            Me.m_fieldsInRecord(iField) = fieldInRecord

        Next iField
        Return True
    End Function


    '-----------------------------------------------------------------------------------------------
    '===============================================================================================
    '-----------------------------------------------------------------------------------------------
    Public Function getFieldsAsStringArray() As String()
        ' VB sizes the array by its upper bound, so 3 fields give 4 strings: the formatted tag
        ' number, then fields 0 to 2.
        Dim strarray(m_db_header.getNumFields) As String

        strarray(0) = formatEID(TagNumber64)
        For i As Integer = 1 To m_db_header.getNumFields
            strarray(i) = getFieldText(i - 1)
        Next i
        Return strarray
    End Function

    '-----------------------------------------------------------------------------------------------
    '===============================================================================================
    '-----------------------------------------------------------------------------------------------
    Private Function is_valid_field_index(ByVal fieldIndex As Integer) As Boolean

        If m_db_header Is Nothing Then Return False

        If fieldIndex < 0 Then Return False
        ' Fixed cap: only indices 0 to 49 are usable even if the header declares more fields.
        If fieldIndex > CDb.MAX_FIELD_INDEX_IN_DB Then Return False
        If fieldIndex >= m_db_header.getNumFields Then Return False

        Return True
    End Function


    '-------------------------------------------------------------------------------
    ' returns binary data as array of bytes  
    '-------------------------------------------------------------------------------
    Public Shared Function getBin_list(ByVal listOfRecords As List(Of CDbRecord)) As Byte()
        ' Records are concatenated with no count or separator, so a reader must split them by the
        ' record size taken from the header.
        Dim list As New List(Of Byte)

        For Each record As CDbRecord In listOfRecords
            list.AddRange(record.getBin)
        Next

        Return list.ToArray
    End Function

End Class
