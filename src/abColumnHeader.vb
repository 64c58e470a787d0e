''' <summary>
''' Represants the properties of a column in the reader's database.
''' </summary>
Public Class abColumnHeader

	''' <summary>
	''' Kept at most 20 characters by every constructor and by the FieldName setter, since both
	''' truncate on the way in.
	''' </summary>
	Private m_fieldName As String = ""
	''' <summary>
	''' Stays 20 unless a constructor is given a length. Constructors cap it at 20, but the FieldLen
	''' setter stores any value.
	''' </summary>
	Private m_fieldLen As Integer = 20
	''' <summary>
	''' Not initialized, so it is 0 (DBFTYP_DEFAULT) unless the four- or five-argument constructor
	''' or the FieldType setter assigns it.
	''' </summary>
	Private m_fieldType As enumFIELDTYPE
	''' <summary>
	''' Holds a bit set of enumFIELDFLAGS values. GetCaption tests only the AllowEdit and
	''' HideInBrowser bits and ignores any others.
	''' </summary>
	Private m_flags16 As Integer = 0
	''' <summary>
	''' Written into the caption only for the numeric and selection field types.
	''' </summary>
	Private m_decimals As Integer = 0

	''' <summary>
	''' Bits combine, so a flags value of 3 means both hidden and editable.
	''' </summary>
	Public Enum enumFIELDFLAGS
		HideInBrowser = &H1
		AllowEdit = &H2
	End Enum

	''' <summary>
	''' Enumeration of the reader's data types ("field types").
	''' </summary>
	Public Enum enumFIELDTYPE
		''' <summary>
		''' If binary data is read from the reader, that does not match above data types,
		''' the ABridge library fills it into a string with length 1. Do not use this data type
		''' in a DataBase object!
		''' </summary>
		DBFTYP_DEFAULT = 0
		''' <summary>
		''' Datatype VARNUMERIC = 0x02, 8 bit, 256 digits.
		''' Length must be 2 ("00" through "255"). Some earlier readers do not support this datatype.
		''' </summary>
		DBFTYP_NUMERIC = &H2
		''' <summary>
		''' Datatype VARSTRING = 0x03, variable length, 1-50 bytes.
		''' </summary>
		DBFTYP_STRING = &H3
		''' <summary>
		''' Datatype ISO = 0x09, as ISO11784, fixed length 10 Bytes = 20 characters,
		''' displayed in decimal format.
		''' </summary>
		DBFTYP_VID = &H9
		''' <summary>
		''' Alertbyte = 0x15, fixed length, max. 32 characters (e.g. "0A000000050060000000000902ABCDEF"
		''' to display 9 alerts).
		''' </summary>
		DBFTYP_ALERTNO = &H15
		''' <summary>
		''' Extended database with Selection Index = 0x33, store numeric, fixed length 2 characters.
		''' </summary>
		DBFTYP_EXT_SELECTION_INDEX = &H33
		''' <summary>
		''' Extended database with Selection String = 0x34, store string table entries, fixed length, 
		''' min 1 character, max 50 characters.
		''' </summary>
		DBFTYP_EXT_SELECTION_STRING = &H34
		''' <summary>
		''' Type "download from reader" = 0x35.
		''' </summary>
		DBFTYP_EXT_SELECTION_DOWNLOAD = &H35
	End Enum

	''' <summary>
	''' Every other constructor chains to this one, so all of them truncate the name. A Nothing name
	''' throws NullReferenceException at name.Length.
	''' </summary>
	Public Sub New(ByVal name As String)
		'limit name to 20 characters
		If name.Length > 20 Then
			name = name.Substring(0, 20)
		End If
		m_fieldName = name
	End Sub

	''' <summary>
	''' Creates a new column header property object.
	''' </summary>
	''' <param name="name">The name of the column header property.</param>
	''' <param name="length">The (character-)length of the column to create. Values above 20 are limited to 20.</param>
	Public Sub New(ByVal name As String, ByVal length As Integer)
		Me.New(name)
		' Only the upper bound is enforced: zero or negative lengths are stored unchanged.
		If length > 20 Then
			' change to maximum col width to 20
			length = 20
		End If
		m_fieldLen = length
	End Sub

	Public Sub New(ByVal name As String, ByVal length As Integer, ByVal flags As Integer)
		Me.New(name, length)
		' Stored without masking; bits other than the two enum flags are kept but never shown in
		' the caption.
		m_flags16 = flags
	End Sub
	Public Sub New(ByVal name As String, ByVal length As Integer, ByVal flags As Integer, ByVal type As abColumnHeader.enumFIELDTYPE)
		Me.New(name, length, flags)
		m_fieldType = type
	End Sub
	Public Sub New(ByVal name As String, ByVal length As Integer, ByVal flags As Integer, ByVal type As abColumnHeader.enumFIELDTYPE, ByVal decimals As Integer)
		Me.New(name, length, flags, type)
		m_decimals = decimals
	End Sub

	Public Property FieldName() As String
		Get
			Return m_fieldName
		End Get
		Set(ByVal value As String)
			'limit name to 20 characters
			If value.Length > 20 Then
				value = value.Substring(0, 20)
			End If
			m_fieldName = value
		End Set
	End Property

	Public Property FieldLen() As Integer
		Get
			Return m_fieldLen
		End Get
		Set(ByVal value As Integer)
			' Unlike the constructors, this setter does not cap: assigning 35 keeps 35, and
			' GetCaption writes "35".
			m_fieldLen = value
		End Set
	End Property

	Public Property FieldType() As enumFIELDTYPE
		Get
			Return m_fieldType
		End Get
		Set(ByVal value As enumFIELDTYPE)
			m_fieldType = value
		End Set
	End Property

	Public Property FieldFlags() As Integer
		Get
			Return m_flags16
		End Get
		Set(ByVal value As Integer)
			m_flags16 = value 'hex
		End Set
	End Property

	Public Property Decimals() As Integer
		Get
			Return m_decimals
		End Get
		Set(ByVal value As Integer)
			m_decimals = value
		End Set
	End Property

	''' <summary>
    ''' Builds and returns the caption of the returned columnheader object.
	''' </summary>
    Public Function GetCaption() As String

        ' Builds "name:length:flags:type", plus ":decimals" for some types. Example: name Weight,
        ' length 6, flags 3, DBFTYP_NUMERIC, decimals 1 gives "Weight:6:EH:2:1".
        Dim c As New System.Text.StringBuilder
        c.Append(FieldName)

        c.Append(":")

        'add field length if applicable
        Select Case FieldType
            ' For these two types the length is left out, which leaves two adjacent colons. For
            ' example, an ALERTNO column "Alerts" with AllowEdit gives "Alerts::E:21".
            Case enumFIELDTYPE.DBFTYP_ALERTNO, _
                enumFIELDTYPE.DBFTYP_EXT_SELECTION_INDEX
                'length is fixed in these types
            Case Else
                c.Append(FieldLen.ToString)
        End Select

        c.Append(":")

        ' The And gives an Integer that is converted to Boolean, so any nonzero result counts as
        ' set. E is always written before H.
        If FieldFlags And enumFIELDFLAGS.AllowEdit Then
            c.Append("E")
        End If
        If FieldFlags And enumFIELDFLAGS.HideInBrowser Then
            c.Append("H")
        End If

        c.Append(":")
        ' The enum goes to StringBuilder as its underlying Integer, so the caption holds the
        ' decimal type code (for example 21 for 0x15), not the member name.
        c.Append(FieldType)
        ' String, VID and alert columns end after the type code with no decimals part.
        Select Case FieldType
            Case enumFIELDTYPE.DBFTYP_NUMERIC, _
                    enumFIELDTYPE.DBFTYP_EXT_SELECTION_INDEX, _
                    enumFIELDTYPE.DBFTYP_EXT_SELECTION_STRING, _
                    enumFIELDTYPE.DBFTYP_EXT_SELECTION_DOWNLOAD
                c.Append(":")
                c.Append(Decimals.ToString)
        End Select
        Return c.ToString
    End Function
End Class
