''' <summary>
''' Every setting lives in a Shared field, so there is one value per process rather than one per
''' reader or database object.
''' </summary>
Public Class abApplication

	''' <summary>
	''' Defines the format of the output of electronic ear tags (EID) in database fields with a type of DBTYP_VID.
	''' </summary>
	''' <remarks>
	''' The legacy DBF tool takes 15 characters and 3 alerts (= 18 values in a DBTYP_VID field). But alerts
	''' can be stripped off if the number has no alerts. And the manufacturer digit at the end of the 
	''' ISO_long number can be stripped off too.
	''' </remarks>
	Public Enum enumEIDFormat
		''' <summary>
		''' Electronic ear tag ID in long format (20 characters).
		''' </summary>
		ISO_long
		''' <summary>
		''' Electronic ear tag ID in short format (15 characters).
		''' </summary>
		ShortASCII15
		''' <summary>
		''' Electronic ear tag ID in short format (16 characters).
		''' </summary>
		ShortASCII16
		''' <summary>
		''' Electronic ear tag ID in short format (16 characters).
		''' </summary>
		''' <remarks>
		''' Like ShortASCII16, but filled with leading zeroes filled to length 16.
		''' </remarks>
		NLIS
		''' <summary>
		''' Electronic ear tag ID in long format (16 digits binary coded decimal,
		''' 2 alertbytes, 2 bytes reserved -> total 20 characters)
		''' </summary>
		''' <remarks>ISO 24631, this is 
		''' the default output format, since it matches the legacy DBF tool's output.</remarks>
		ISO24631
		''' <summary>
		''' Electronic ear tag ID in hexadecimal format (10 Bytes -> 20 characters).
		''' </summary>
		Hex
	End Enum

	''' <summary>
	''' True to set the animal bit, that locks the animal to the reader, by DBTYP_VID and DBTYP_ALERTNO fields.
	''' The default is true (recomended).
	''' </summary>
	Private Shared m_setAnimalBit As Boolean = True

	''' <summary>
	''' Defines the format of the output of DBTYP_VID database fields.
	''' </summary>
	Private Shared m_eidFormat As enumEIDFormat = enumEIDFormat.ISO24631

	''' <summary>
	''' Defines the format of the output of DBTYP_VID database fields.
	''' </summary>
	Public Shared Property EidFormat() As enumEIDFormat
		Get
			' Starts as ISO24631 from the field initializer until a caller assigns another value.
			Return m_eidFormat
		End Get
		Set(ByVal value As enumEIDFormat)
			' Not range-checked: any Integer converted to enumEIDFormat is stored as is, including
			' values outside the declared members.
			m_eidFormat = value
		End Set
	End Property

	''' <summary>
	''' True to set the animal bit, that locks the animal to the reader, by DBTYP_VID and DBTYP_ALERTNO fields.
	''' The default is true (recomended).
	''' </summary>
	Public Shared Property SetAnimalBitAuto() As Boolean
		Get
			' Starts as True from the field initializer.
			Return m_setAnimalBit
		End Get
		Set(ByVal value As Boolean)
			m_setAnimalBit = value
		End Set
	End Property

	''' <summary>
	''' Gets the version of the ABridge library.
	''' </summary>
	''' <returns>the version of the ABridge library</returns>
	Public Shared Function Version() As System.Version
		' Taken from the assembly this class is compiled into, so a host program that references
		' it gets the library's version, not its own.
		Return GetType(abApplication).Assembly.GetName().Version
	End Function

	Public Shared Sub dontDoIt()
	End Sub
End Class
