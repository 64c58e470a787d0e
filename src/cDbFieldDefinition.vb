Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' This class represents a field definition.
''' </summary>
''' <remarks></remarks>
Friend Class CDbFieldDefinition

    ''' <summary>
    ''' Fixed stored length for type 21 fields; string2DbFieldDefinition forces it whatever length
    ''' the text gave, and CDbFieldInRecord writes such a field as a 2-byte big-endian number.
    ''' </summary>
    Private Const FIELDLEN_DBFIELD_ALARMNO As Integer = 2
    ''' <summary>
    ''' Same fixed 2-byte length, applied to type 51 fields.
    ''' </summary>
    Private Const FIELDLEN_DBFIELD_EXT_SELECTION_INDEX As Integer = 2

    ''' <summary>
    ''' This enumeration can flag a field.
    ''' </summary>
    ''' <remarks></remarks>
    Enum FLAGS16 As Integer
        ''' <summary>
        ''' hide the field in browser
        ''' </summary>
        ''' <remarks></remarks>
        HideInBrowser = 1
        ''' <summary>
        ''' allow to edit the field
        ''' </summary>
        ''' <remarks></remarks>
        AllowEdit = 2
    End Enum
    ''' <summary>
    ''' The database field definition.
    ''' </summary>
    ''' <remarks></remarks>
Public Structure db_field_definition_t
        ''' <summary>crc16&quot;</summary>
        ''' <remarks></remarks>
        Public crc16 As UInt16

        ''' <summary>file description</summary>
        ''' <remarks></remarks>
        Public kennungFD As Byte

        ''' <summary>field number</summary>
        ''' <remarks></remarks>
        Public fieldNumber As Byte

        ''' <summary>field name zero terminated</summary>
        ''' <remarks></remarks>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=21)> _
        Public fieldName As String

        ''' <summary>field type (A, S, N, D, V); V = Value (Volume)</summary>
        ''' <remarks></remarks>
        Public fieldType As Byte

        ''' <summary>length of this field</summary>
        ''' <remarks></remarks>
        Public fieldLen As Byte

        ''' <summary>decimals (N, V)</summary>
        ''' <remarks></remarks>
        Public dec As Byte

        ''' <summary>flags1</summary>
        ''' <remarks></remarks>
        Public flags8 As Byte

        ''' <summary>flags2</summary>
        ''' <remarks></remarks>
        Public flags8_1 As Byte

        ''' <summary>offset</summary>
        ''' <remarks></remarks>
        Public offset As UInt16

        ''' <summary>log field name</summary>
        ''' <remarks></remarks>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=10)> _
        Public logFieldName As String

        ''' <summary>reserve</summary>
        ''' <remarks></remarks>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=10)> _
        Public reserve10 As String

    End Structure
    ''' <summary>
    ''' Returns the size of the payload structure
    ''' </summary>
    ''' <returns>The size in bytes.</returns>
    ''' <remarks></remarks>
    Public Shared Function get_size() As Integer
        ' Size as the marshaller lays out db_field_definition_t; set_from_byte_array accepts only
        ' arrays of exactly this length.
        Return Marshal.SizeOf(GetType(db_field_definition_t))
    End Function

    ''' <summary>
    ''' Empty class constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Class constructor. This object can be filled with the given string and field number.
    ''' </summary>
    ''' <param name="strFieldDefinition">The field definition as string.</param>
    ''' <param name="fieldNumber">The field number.</param>
    ''' <remarks></remarks>
    Public Sub New(strFieldDefinition As String, fieldNumber As Integer)
        ' All parsing happens in string2DbFieldDefinition; the Integer field number is narrowed to
        ' its Byte parameter there.
        Me.string2DbFieldDefinition(strFieldDefinition, fieldNumber)
    End Sub

    ' fieldname
    Private m_db_field_definition As db_field_definition_t
    ''' <summary>
    ''' Gets or sets field name.
    ''' </summary>
    ''' <value>The name of the field.</value>
    ''' <returns>The field name as string.</returns>
    ''' <remarks></remarks>
    Public Property FieldName() As String
        Get
            Return m_db_field_definition.fieldName
        End Get
        Set(ByVal Value As String)
            m_db_field_definition.fieldName = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets length of this field.
    ''' </summary>
    ''' <value>The field length.</value>
    ''' <returns>The length as integer.</returns>
    ''' <remarks></remarks>
    Public Property FieldLen() As Integer
        Get
            Return m_db_field_definition.fieldLen
        End Get
        Set(ByVal Value As Integer)
            m_db_field_definition.fieldLen = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets field type (A, S, N, D, V); V = Value (Volume).
    ''' </summary>
    ''' <value>The field type.</value>
    ''' <returns>Field type as integer.</returns>
    ''' <remarks></remarks>
    Public Property FieldType() As Integer
        Get
            Return m_db_field_definition.fieldType
        End Get
        Set(ByVal Value As Integer)
            m_db_field_definition.fieldType = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets decimals for field type N or V.
    ''' </summary>
    ''' <value>The decimals for types N or V.</value>
    ''' <returns>The number of decimals as interger.</returns>
    ''' <remarks></remarks>
    Public Property FieldDec() As Integer
        Get
            Return m_db_field_definition.dec
        End Get
        Set(ByVal Value As Integer)
            ' Only the low 8 bits are kept, so 258 would be stored as 2.
            m_db_field_definition.dec = Value And &HFF
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets flags.
    ''' </summary>
    ''' <value>The flags.</value>
    ''' <returns>The flags as unsigned short</returns>
    ''' <remarks></remarks>
    Public Property FieldFlags() As UInt16
        Get
            Return m_db_field_definition.flags8 Or (CUShort(m_db_field_definition.flags8_1) << 8)
        End Get
        Set(ByVal Value As UInt16)
            ' The low byte goes to flags8, as in string2DbFieldDefinition, and reaches the header.
            m_db_field_definition.flags8 = Value And &HFF
            m_db_field_definition.flags8_1 = Value >> 8
        End Set
    End Property
    ''' <summary>
    ''' Returns the field definition as string, where the single property are separated with a &quot;:&quot;. The returning format is:<br/>
    ''' &lt;FieldName&gt;?
    ''' <code>":"</code> ?
    ''' &lt;FieldLen&gt;?
    ''' <code>":"</code> ?
    ''' &lt;Flags?&gt; ?
    ''' <code>":"</code> ?
    ''' &lt;FieldType>><br/>
    ''' The field decimals are only shown for the numeric field types.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function get_FieldNameExt() As String
        ' Builds the text form that string2DbFieldDefinition reads, with the type written as its
        ' number; for example name Weight, length 8, AllowEdit set, type 2 and 2 decimals give
        ' Weight:8:E:2:2, which parses back to the same values.
        Dim sb As New StringBuilder
        sb.Append(Me.FieldName)
        sb.Append(":")
        ' Types 21 and 51 always have a stored length of 2 forced by parsing, so the length is
        ' left out and its slot stays empty, as in Alarm::E:21.
        Select Case Me.FieldType
            Case CDb.FIELDTYPES.DBFTYP_ALERTNO, CDb.FIELDTYPES.DBFTYP_EXT_SELECTION_INDEX
            Case Else
                sb.Append(Me.FieldLen.ToString())
        End Select

        sb.Append(":")
        ' E is written before H; the parser looks for each letter anywhere in the token, so their
        ' order does not matter on reading back.
        If ((Me.FieldFlags And FLAGS16.AllowEdit) <> 0) Then sb.Append("E")
        If ((Me.FieldFlags And FLAGS16.HideInBrowser) <> 0) Then sb.Append("H")

        sb.Append(":")
        sb.Append(Me.FieldType.ToString())
        ' Same set of types as the decimal rule in string2DbFieldDefinition, so decimals are
        ' written exactly where the parser reads them.
        Select Case Me.FieldType
            Case CDb.FIELDTYPES.DBFTYP_NUMERIC, CDb.FIELDTYPES.DBFTYP_EXT_SELECTION_INDEX, _
                 CDb.FIELDTYPES.DBFTYP_EXT_SELECTION_STRING, CDb.FIELDTYPES.DBFTYP_EXT_SELECTION_DOWNLOAD
                sb.Append(":")
                sb.Append(Me.FieldDec.ToString())
        End Select
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Returns the record as a byte array including a 16 bit CRC, LLRF.
    ''' </summary>
    ''' <returns>The byte array.</returns>
    ''' <remarks></remarks>
    Public Function getBin() As Byte()
        ' The structure is serialized in declaration order with its CRC slot first, and setCrcLeft
        ' fills the checksum into the returned array, so each definition is a self-contained
        ' block.
        Dim bin() As Byte = modRawSerialize.RawSerialize(Me.m_db_field_definition)
        Dim crc16 As New CCrc16
        crc16.setCrcLeft(bin)
        Return bin
    End Function
    ''' <summary>
    ''' Fills the field definitions into the database header structure.
    ''' </summary>
    ''' <param name="fieldIndex">The field index (zero based).</param>
    ''' <param name="dbHeader">The reference to the database header.</param>
    ''' <remarks></remarks>
    Public Sub register_field_in_dbHeader(fieldIndex As Integer, dbHeader As CDbHeader)
        ' Only flags8 reaches the header, which has one flag byte per column; the parser stores
        ' the low byte of the flags, including the E and H bits, in flags8. The header then
        ' recomputes offsets and record length.
        dbHeader.registerFieldDefinition(fieldIndex, Me.m_db_field_definition.fieldType, _
                                         Me.m_db_field_definition.flags8, Me.m_db_field_definition.fieldLen)
    End Sub

    ''' <summary>
    ''' Fill properties from the given string.
    ''' </summary>
    ''' <param name="str">String, where the properties separated with a &quot;=&quot; or &quot;:&quot; are stored.</param>
    ''' <param name="fieldNumber">Field number</param>
    ''' <remarks></remarks>
    Private Sub string2DbFieldDefinition(str As String, fieldNumber As Byte)
        ' Both = and : separate tokens, so Weight=8:E:N:2 and Weight:8:E:N:2 parse the same;
        ' missing tokens leave their fields at the defaults below.
        Dim sepchars() As Char = {"="c, ":"c}
        Dim sTokens() As String = str.Split(sepchars)

        Me.m_db_field_definition.fieldNumber = fieldNumber
        If sTokens.Length > 0 Then Me.m_db_field_definition.fieldName = sTokens(0)
        ' Length defaults to 20 when absent and is capped at 20; a non-numeric or negative token
        ' gives 0, which the header later treats as an undefined column in updateDbHeader.
        Me.m_db_field_definition.fieldLen = 20
        If sTokens.Length > 1 Then Me.m_db_field_definition.fieldLen = Math.Min(Math.Max(Val(sTokens(1)), 0), 255)
        If Me.m_db_field_definition.fieldLen > 20 Then Me.m_db_field_definition.fieldLen = 20

        If (sTokens.Length > 2) Then
            ' The flag token may be a number, letters or both: Val reads a leading number and E or
            ' H add their bits, so 4H gives 4 Or 1 = 5; the low byte goes to flags8 and the next
            ' byte to flags8_1.
            Dim iFlags As Integer = CInt(Val(sTokens(2)))
            If sTokens(2) Like "*E*" Then iFlags = iFlags Or CInt(FLAGS16.AllowEdit)
            If sTokens(2) Like "*H*" Then iFlags = iFlags Or CInt(FLAGS16.HideInBrowser)
            Me.m_db_field_definition.flags8 = iFlags And &HFF
            Me.m_db_field_definition.flags8_1 = (iFlags >> 8) And &HFF
        End If
        If sTokens.Length > 3 Then
            ' A number is taken as the type code, but letters override it, checked in the order N,
            ' S, V, A so that a later match wins: N gives 2, S 3, V 9, A 21. A token with neither
            ' gives 0, and without a fourth token the type stays 0.
            Dim iFieldType As Integer = Val(sTokens(3))
            If sTokens(3) Like "*N*" Then iFieldType = CDb.FIELDTYPES.DBFTYP_NUMERIC
            If sTokens(3) Like "*S*" Then iFieldType = CDb.FIELDTYPES.DBFTYP_STRING
            If sTokens(3) Like "*V*" Then iFieldType = CDb.FIELDTYPES.DBFTYP_VID
            If sTokens(3) Like "*A*" Then iFieldType = CDb.FIELDTYPES.DBFTYP_ALERTNO
            Me.m_db_field_definition.fieldType = iFieldType
        End If
        ' Decimals are read only for types 2, 51, 52 and 53 and masked to 8 bits; other types keep
        ' dec at 0 on a freshly built definition.
        Select Case Me.m_db_field_definition.fieldType
            Case CDb.FIELDTYPES.DBFTYP_NUMERIC, CDb.FIELDTYPES.DBFTYP_EXT_SELECTION_INDEX, _
                 CDb.FIELDTYPES.DBFTYP_EXT_SELECTION_STRING, CDb.FIELDTYPES.DBFTYP_EXT_SELECTION_DOWNLOAD
                ' decimals
                If sTokens.Length > 4 Then
                    Dim idec As Integer = Val(sTokens(4))
                    Me.m_db_field_definition.dec = idec And &HFF
                End If
        End Select
        ' This runs after length parsing so that the 2-byte length for types 21 and 51 overrides
        ' any length given, matching the 2-byte number CDbFieldInRecord writes for them.
        Select Case Me.m_db_field_definition.fieldType
            Case CDb.FIELDTYPES.DBFTYP_ALERTNO
                Me.m_db_field_definition.fieldLen = FIELDLEN_DBFIELD_ALARMNO
            Case CDb.FIELDTYPES.DBFTYP_EXT_SELECTION_INDEX
                Me.m_db_field_definition.fieldLen = FIELDLEN_DBFIELD_EXT_SELECTION_INDEX
        End Select

        ' Every parsed definition gets kennungFD set to &HFD, whatever the text said.
        Me.m_db_field_definition.kennungFD = &HFD
    End Sub

    ''' <summary>
    ''' Returns the list with a group of field definitions as byte array, LLRF.
    ''' </summary>
    ''' <param name="listOfFieldDefintions">The list of felds.</param>
    ''' <returns>The byte array.</returns>
    ''' <remarks></remarks>
    Public Shared Function getBin_list(listOfFieldDefintions As List(Of CDbFieldDefinition)) As Byte()
        ' Definitions are written back to back in list order, each with its own CRC; an empty list
        ' gives an empty array.
        Dim list As New List(Of Byte)()
        For Each fdef As CDbFieldDefinition In listOfFieldDefintions
            list.AddRange(fdef.getBin())
        Next fdef
        Return list.ToArray()
    End Function

    ''' <summary>
    ''' Fill this object from the given byte array.
    ''' </summary>
    ''' <param name="byteArray">The byte array.</param>
    ''' <returns>True, if successfully.</returns>
    ''' <remarks></remarks>
    Public Function set_from_byte_array(byteArray As Byte()) As Boolean
        ' Length and CRC are both checked before anything is copied, so a rejected array leaves
        ' the current definition untouched.
        If byteArray.Length <> get_size() Then Return False   ' array length wrong
        If Not isCrc16RightOk(byteArray) Then Return False    ' crc not ok ..

        Me.m_db_field_definition = modRawSerialize.RawDeserialize(byteArray, GetType(db_field_definition_t))
        Return True
    End Function

End Class
