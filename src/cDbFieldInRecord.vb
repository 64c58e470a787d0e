''' <summary>
''' This class represents a field in a record. A field has a flag, a text as string and additional information about the field length and field type.
''' </summary>
''' <remarks></remarks>
Friend Class CDbFieldInRecord

    ''' <summary>
    ''' Type and length are copied from the header at construction and decide the binary layout;
    ''' m_text holds the value as text for every type.
    ''' </summary>
    Private m_flags As Byte
    Private m_text As String
    Private m_defFieldType As Byte
    Private m_defFieldLen As Integer
    Private m_defFieldIndex As Integer

    ''' <summary>
    ''' Returns the record as binary byte array inclusive the CRC16.
    ''' </summary>
    ''' <returns>The byte array.</returns>
    ''' <remarks></remarks>
    Public Function get_Bin() As Byte()
        Dim list As New List(Of Byte)
        ' Two zero bytes reserve the CRC slot that setCrc16Left fills, then comes the flag byte;
        ' with the data this gives the column size plus 3 that updateDbHeader assumes.
        list.Add(0)   ' crc 16 lsb
        list.Add(0)   ' crc 16 msb
        list.Add(Me.m_flags)
        Dim uint16Value As UInt16
        Select Case Me.m_defFieldType
            Case CDb.FIELDTYPES.DBFTYP_ALERTNO, CDb.FIELDTYPES.DBFTYP_EXT_SELECTION_INDEX
                ' Types 21 and 51 store the text as a number in 2 big-endian bytes, keeping the low
                ' 16 bits: 300 becomes 01 2C and 70000 becomes 11 70; non-numeric text gives 0.
                uint16Value = Val(Me.m_text) And &HFFFF&
                list.AddRange(CConvert.uint16_to_bytes_be(uint16Value))
            Case Else
                ' Other types write the text sized by the column length taken from the header,
                ' with 0 passed as filler.
                list.AddRange(CConvert.stringToByteArray(Me.m_text, Me.m_defFieldLen, 0))
        End Select
        Dim arr = list.ToArray
        setCrc16Left(arr)
        Return arr
    End Function
    ''' <summary>
    ''' Fill the object from a given byte array (LLRF)
    ''' </summary>
    ''' <param name="byteArray">The byte array.</param>
    ''' <remarks></remarks>
    Public Sub set_Bin(byteArray() As Byte)
        ' Mirrors get_Bin: byte 2 is the flag and data starts at byte 3; arrays of 3 bytes or
        ' fewer leave the text unchanged.
        If byteArray.Length > 2 Then Me.m_flags = byteArray(2)
        If byteArray.Length > 3 Then
            Select Case Me.m_defFieldType
                ' Numeric types turn the big-endian value back into text; type 21 is signed,
                ' so FF FF reads as -1.
                Case CDb.FIELDTYPES.DBFTYP_ALERTNO
                    Me.m_text = CConvert.bytes_2_to_int16_be(byteArray, 3)
                Case CDb.FIELDTYPES.DBFTYP_EXT_SELECTION_INDEX
                    Me.m_text = CConvert.bytes_2_to_uint16_be(byteArray, 3)
                Case Else
                    Me.m_text = CConvert.byteArrayToString(byteArray, 3)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Gets or sets the text inclusive the field type  S, N, V or A with the length of the given field.
    ''' </summary>
    ''' <value>The new text (string).</value>
    ''' <returns>The text (string).</returns>
    ''' <remarks></remarks>
    Public Property Text() As String
        Get
            Return Me.m_text
        End Get
        Set(ByVal Value As String)
            Me.m_text = Value
        End Set
    End Property

    Public Sub New(dbHeader As CDbHeader, fieldDefinitionIndex As Integer)
        Me.m_defFieldIndex = fieldDefinitionIndex
        ' A column not yet registered in the header, or an index outside 0 to 49, gives type and
        ' length 0.
        Me.m_defFieldLen = dbHeader.getFieldLength(Me.m_defFieldIndex)
        Me.m_defFieldType = dbHeader.getFieldType(Me.m_defFieldIndex)
    End Sub
End Class
