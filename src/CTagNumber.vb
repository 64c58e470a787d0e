Option Explicit On
Option Strict On

'PRINOMEX code from old FolderTree.VB
Friend Class CTagNumber

    ''' <summary>
    ''' Raw 64-bit tag. Bit 63 is the animal flag, bits 60-62 the retagging counter, 55-59 the
    ''' species code, 49-54 the reserved zone, bit 48 the data block flag, 38-47 the country
    ''' code and 0-37 the national ID.
    ''' </summary>
    Private m_tagNumber64 As ULong
    Private m_countryCode As Integer
    ''' <summary>
    ''' Holds the low 38 bits of the tag, so decoded values run from 0 to 274877906943 (2^38 -
    ''' 1).
    ''' </summary>
    Private m_nationalIdentificationCode As ULong
    ''' <summary>
    ''' The top 16 bits of the tag, bits 48-63. The decoders read the animal flag, retagging
    ''' counter, species, reserved zone and data block flag from this field.
    ''' </summary>
    Private m_advancedIsoBits As Integer
    Private m_animalFlag As Boolean
    Private m_retaggingCounter As Integer
    Private m_speciesCode As Integer
    Private m_reservedZone As Integer
    Private m_dataBlockPresent As Boolean
    ''' <summary>
    ''' True once a constructor has filled the tag. For string input it holds whatever the
    ''' chosen parser returned.
    ''' </summary>
    Private m_tagNumber64_valid As Boolean = False

    ''' <summary>
    ''' When True, the ASCII15, ASCII16, NLIS and ISO long A parsers set bit 63 of the raw tag.
    ''' m_animalFlag itself is not changed.
    ''' </summary>
    Private m_autoSetAnimalBit As Boolean = False

    '****************************************************************************
    Public Sub New(ByVal tagNumber64 As ULong)
        ' A numeric tag is taken as it is, and every field is decoded from its bits right
        ' away.
        m_tagNumber64 = tagNumber64
        calc_iso_numbers_for_tagNumber64()
        m_tagNumber64_valid = True
    End Sub

    '****************************************************************************
    Public Sub New(ByVal strTagnumber As String)
        ' The validity flag comes from whichever parser the string format selects.
        m_tagNumber64_valid = convert_str_to_tagnumber64(strTagnumber)
    End Sub

    Public Sub New(ByVal strTagnumber As String, ByVal setAnimalBit As Boolean)
        ' This must come before the conversion, because the parsers read m_autoSetAnimalBit
        ' while they build the tag.
        AutoSetAnimalBit = setAnimalBit
        m_tagNumber64_valid = convert_str_to_tagnumber64(strTagnumber)
    End Sub

    '****************************************************************************
    Public Property AutoSetAnimalBit() As Boolean
        Get
            Return m_autoSetAnimalBit
        End Get
        Set(ByVal value As Boolean)
            m_autoSetAnimalBit = value
        End Set
    End Property

    '****************************************************************************
    Private Function convert_str_to_tagnumber64(ByVal strTagnumber As String) As Boolean
        'convert string to tagNumber64
        'The reason for the long if...then statement is that this code is used by
        'both classes of reader and tagworkstation and the tag is stored in
        'a variable of type ULong. This is just too big for VB and for the serial
        'port, and almost nothing in USB to handle, so what comes thru is a string
        'which needs to be converted into constituent parts.

        Select Case (True) 'just to avoid a confusing training of else.... statements
            ' Select Case True runs the first case whose expression is True, so the order sets
            ' the priority. NLIS means 3 digits, a space, then 12 digits, for example "982
            ' 123456789012".
            Case strTagnumber Like "### ############"
                Return convert_str_nlis_to_tagNumber64(strTagnumber) 'NLIS string
            ' Fifteen digits with no space: a 3-digit country code followed by a 12-digit
            ' national ID.
            Case strTagnumber Like "###############"
                Return convert_str_ascii15_to_tagNumber64(strTagnumber) 'ASCII15 string
            ' Sixteen digits: a 4-digit country code followed by a 12-digit national ID. This
            ' case comes before the length-16 hex case, so an all-digit 16-character string is
            ' always read as ASCII16 and never as hex.
            Case strTagnumber Like "################"
                Return convert_str_ascii16_to_tagNumber64(strTagnumber) 'ASCII 16 string
            ' Twenty-two digits in ISO 24631 order: flag, counter, species, reserved zone,
            ' data block flag, country code and national ID.
            Case strTagnumber Like "######################"
                Return convert_str_iso24631_to_tagNumber64(strTagnumber) 'ISO24631 string
            ' 'R' followed by 20 digits: a 4-digit prefix that goes into bits 52-63, then 16
            ' digits for the low 52 bits.
            Case strTagnumber Like "R####################"
                Return convert_str_iso_long_r_to_tagNumber64(strTagnumber) 'ISOLong R string
            ' 'A', then 5 digits, then any one character (the data block marker), then 16
            ' digits. That makes 23 characters, which matches what strIsoLong writes for
            ' animal tags.
            Case strTagnumber Like "A#####?################"
                Return convert_str_iso_long_a_to_tagNumber64(strTagnumber) 'ISOLong A string
            ' By now any 16-digit string has already matched ASCII16. Only 16-character
            ' strings that contain other characters reach this case, and they are parsed as
            ' hexadecimal.
            Case strTagnumber.Length = 16 'HEX string is still 16 characters
                Return convert_str_hex_to_tagNumber64(strTagnumber)
            Case Else
                ' The fallback pulls up to two runs of digits out of free-form text.
                Return convert_str_something_to_tagNumber64(strTagnumber) 'other string, like 3 digits, space, 12 digits or 15 digits no space etc
        End Select

    End Function

    '****************************************************************************
    Public Property TagNumber64() As ULong
        Get
            Return m_tagNumber64
        End Get
        Set(ByVal value As ULong)
            ' Only the raw value is stored here. The decoded fields such as CountryCode and
            ' Nic are not recomputed.
            m_tagNumber64 = value
        End Set
    End Property

    '****************************************************************************
    Public Property AnimalFlag() As Boolean
        Get
            Return m_animalFlag
        End Get
        Set(ByVal value As Boolean)
            m_animalFlag = value
        End Set
    End Property

    '****************************************************************************
    Public Function strAnimalFlag() As String
        ' Gives the one-character animal flag used in the ISO 24631 text form.
        Return If(m_animalFlag, "1", "0")
    End Function

    '****************************************************************************
    Public Property CountryCode() As Integer
        Get
            Return m_countryCode
        End Get
        Set(ByVal value As Integer)
            m_countryCode = value
        End Set
    End Property

    '****************************************************************************
    Public Property Nic() As ULong
        Get
            Return m_nationalIdentificationCode
        End Get
        Set(ByVal value As ULong)
            m_nationalIdentificationCode = value
        End Set
    End Property

    '****************************************************************************
    Public Property RetaggingCounter() As Integer
        Get
            Return m_retaggingCounter
        End Get
        Set(ByVal value As Integer)
            m_retaggingCounter = value
        End Set
    End Property

    '****************************************************************************
    Public Property SpeciesCode() As Integer
        Get
            Return m_speciesCode
        End Get
        Set(ByVal value As Integer)
            m_speciesCode = value
        End Set
    End Property

    '****************************************************************************
    Public Property ReservedZone() As Integer
        Get
            Return m_reservedZone
        End Get
        Set(ByVal value As Integer)
            m_reservedZone = value
        End Set
    End Property

    '****************************************************************************
    Public Property DataBlockPresent() As Boolean
        Get
            Return m_dataBlockPresent
        End Get
        Set(ByVal value As Boolean)
            m_dataBlockPresent = value
        End Set
    End Property

    '****************************************************************************
    Public Function strDataBlockPresent() As String
        ' A '1' or '0' for position 7 of the ISO 24631 string.
        Return If(m_dataBlockPresent, "1", "0")
    End Function

    '****************************************************************************
    Public Function strDataBlockPresentIsoLong() As String
        ' The ISO long form marks a data block with 'D'. The A-form parser tests for this
        ' letter.
        Return If(m_dataBlockPresent, "D", "0")
    End Function

    '****************************************************************************
    Public Function strIso24631() As String
        ' Builds the 22-character ISO 24631 string. For example, animal flag set, counter 0,
        ' species 1, reserved 0, no data block, country 982 and ID 123456789012 give
        ' "1001000982123456789012".
        Return String.Format("{0}{1}{2:D2}{3:D2}{4}{5:D3}{6:D12}", strAnimalFlag(), RetaggingCounter, SpeciesCode, _
                             ReservedZone, strDataBlockPresent(), CountryCode, Nic)
    End Function

    '****************************************************************************
    Public Function strASCII15() As String
        ' Zero-pads the country to 3 digits and the national ID to 12 digits, giving the
        ' layout that the 15-digit parser expects.
        Return String.Format("{0:D3}{1:D12}", CountryCode, Nic)
    End Function

    '****************************************************************************
    Public Function strASCII16() As String
        ' Pads the country code to four digits so that the result is 16 characters long.
        ' Country 982 becomes "0982".
        Return String.Format("{0:D4}{1:D12}", CountryCode, Nic)
    End Function

    '****************************************************************************
    Public Function strNLIS() As String
        ' The same as ASCII15 but with a space after the country code. This matches the "###
        ' ############" pattern.
        Return String.Format("{0:D3} {1:D12}", CountryCode, Nic)
    End Function

    '****************************************************************************
    Public Function strHEX() As String
        ' Writes all 64 bits as 16 uppercase hex digits with leading zeros. A tag of 1 becomes
        ' "0000000000000001".
        Return String.Format("{0:X16}", m_tagNumber64)
    End Function

    '****************************************************************************
    Public Function str4002() As String
        ' Shares its output with strHEX.
        Return strHEX()
    End Function

    '****************************************************************************
    Public Function strIsoLong() As String
        'string is in the #800 special form
        'Note that if animalflag is not set, then we cannot convert the tagnumber to ISO long,
        '	and so we return the R form of ISO long instead.

        strIsoLong = ""
        ' The A form writes the decoded fields. The R form falls back to the raw bits.
        If AnimalFlag Then
            ' A 4-digit country code makes the A form 23 characters long. For example, counter
            ' 0, species 1, reserved 0, no data block, country 982 and ID 123456789012 give
            ' "A0010000982123456789012".
            strIsoLong = String.Format("A{0}{1:D2}{2:D2}{3}{4:D4}{5:D12}", RetaggingCounter, SpeciesCode, _
                                       ReservedZone, strDataBlockPresentIsoLong(), CountryCode, Nic)
        Else
            ' Takes bits 52-63 of the raw tag as the 4-digit prefix.
            ' convert_str_iso_long_r_to_tagNumber64 reverses this by shifting the prefix back
            ' to bit 52.
            Dim tmpcode As Integer = CInt((m_tagNumber64 >> 52) And 4095UL)
            ' Keeps the low 52 bits of the raw tag (mask 2^52 - 1). They are printed as 16
            ' digits after the prefix.
            Dim tmpnational As Long = CLng(m_tagNumber64 And 4503599627370495UL)
            strIsoLong = String.Format("R{0:D4}{1:D16}", tmpcode, tmpnational)
        End If
        Return strIsoLong

    End Function

    '****************************************************************************
    'strtag doesnt necessarily need to be 16 characters long. This code is used by both classes and
    'we only send a number of characters to the serial port. This number might vary depending on the
    'setting of the command set. Default is 20 characters.
    Private Function convert_str_hex_to_tagNumber64(ByVal strHex As String) As Boolean
        ' A string that is not valid hex turns into 0. The decoding below then gives all-zero
        ' fields.
        m_tagNumber64 = strHexToInt64(strHex)

        'gets the country code in ISO format.
        m_countryCode = CInt((m_tagNumber64 >> 38) And 1023UL)

        'NIC (National Identification Code) is the rest of the tagNumber64
        m_nationalIdentificationCode = m_tagNumber64 And 274877906943UL

        'advanced ISO bits are from bit 48 onwards
        m_advancedIsoBits = CInt((m_tagNumber64 >> 48) And 65535UL)

        'get each bit of the advanced ISO bits. Bit masks shift values are purely to do with
        'the weights of the bits
        m_animalFlag = (m_advancedIsoBits And 32768) <> 0
        ' Bits 12-14 of the advanced bits are tag bits 60-62. For advanced bits 0x9000 this
        ' gives (0x9000 >> 12) And 7 = 1.
        m_retaggingCounter = m_advancedIsoBits >> 12 And 7
        ' Species uses five bits, 7-11 of the advanced field, so values run from 0 to 31.
        m_speciesCode = m_advancedIsoBits >> 7 And 31
        ' The reserved zone is bits 1-6, so values run from 0 to 63.
        m_reservedZone = m_advancedIsoBits >> 1 And 63
        ' The lowest advanced bit is tag bit 48, the data block flag.
        m_dataBlockPresent = (m_advancedIsoBits And 1) <> 0

        'everything seems all right
        Return True
    End Function

    '****************************************************************************
    'convert str iso tag to tagNumber64
    Private Function convert_str_iso24631_to_tagNumber64(ByVal strIso24631 As String) As Boolean
        Dim x As ULong
        ' The tag is cleared before the fields are ORed in, so no bits from an earlier value
        ' remain.
        m_tagNumber64 = 0

        'check length of the input string
        If strIso24631.Length <> 22 Then
            Return False
        End If

        'check to make sure that the tagnumber string has numeric characters in it - it should be 22 digits
        If Not IsNumeric(strIso24631) Then
            Return False
        End If

        'The string that is correct should have the following:

        '    Field name                 Length        Values
        '    Animal Flag                1 character      1
        '    Retagging Counter          1 character      unused
        '    Animal Species Code        2 characters     00
        '    Reserved Zone              2 characters     00
        '    Data Block Present Flag    1 character      0
        '    Country Code               3 characters     Target Country Code/IHC
        '    National Identification    12 characters    Individual ID Code/IDC
        '   Numbers   												22 characters

        'now get the individual fields converted to numbers and inserted into the tagNumber64

        'Assume that UFH and DFH is not contained in the str
        x = clampedValue(strIso24631.Substring(0, 1), 1)        'Animal Bit
        ' The field is clamped to 1 by clampedValue, so any non-zero digit sets the flag.
        m_animalFlag = (x <> 0)
        ' The field is shifted into bit 63. Each field below is clamped to its own bit width
        ' before shifting, so it can't spill into its neighbour.
        m_tagNumber64 = m_tagNumber64 Or (x << 63)

        ' The counter is clamped to 7 to fit its 3 bits at 60-62. A digit of 9 is stored as 7.
        x = clampedValue(strIso24631.Substring(1, 1), 7)        'Retagging Counter
        m_retaggingCounter = CInt(x)
        m_tagNumber64 = m_tagNumber64 Or (x << 60)

        ' Two digits are clamped to 31 for the 5-bit species field at bit 55.
        x = clampedValue(strIso24631.Substring(2, 2), 31)       'Animal Species Code
        m_speciesCode = CInt(x)
        m_tagNumber64 = m_tagNumber64 Or (x << 55)

        ' Clamped to 63 for the 6-bit reserved zone at bit 49.
        x = clampedValue(strIso24631.Substring(4, 2), 63)       'Reserved Zone
        m_reservedZone = CInt(x)
        m_tagNumber64 = m_tagNumber64 Or (x << 49)

        ' A single digit is clamped to 1 and placed at bit 48.
        x = clampedValue(strIso24631.Substring(6, 1), 1)        'Data block present flag
        m_dataBlockPresent = (x <> 0)
        m_tagNumber64 = m_tagNumber64 Or (x << 48)

        ' Three digits can be at most 999. That fits in the 10-bit country field at bit 38,
        ' which allows up to 1023.
        x = clampedValue(strIso24631.Substring(7, 3), 999)      'Country Code
        m_countryCode = CInt(x)
        m_tagNumber64 = m_tagNumber64 Or (x << 38)

        ' Twelve digits can be at most 999999999999. This is below 2^38, so the ID never
        ' reaches the country bits.
        x = clampedValue(strIso24631.Substring(10, 12), 999999999999)       'National Identification Code
        m_nationalIdentificationCode = x
        m_tagNumber64 = m_tagNumber64 Or x

        Return True
    End Function

    '****************************************************************************
    Private Function convert_str_ascii15_to_tagNumber64(ByVal strTagnumber As String) As Boolean
        ' Clears the raw tag first. Only the country and national ID are set here.
        m_tagNumber64 = 0

        'get the country code ISO bit array from the tagnumber str so that we can stuff
        'the values into the tagnumber64

        Dim x As ULong = clampedValue(strTagnumber.Substring(0, 3), 999)
        m_countryCode = CInt(x)
        ' Country 982 becomes 982 << 38. It is then ORed with the national ID in the low 38
        ' bits.
        m_tagNumber64 = m_tagNumber64 Or (x << 38)

        x = clampedValue(strTagnumber.Substring(3, 12), 999999999999)
        m_nationalIdentificationCode = x
        ' The national ID takes the low 38 bits, which hold every 12-digit value.
        m_tagNumber64 = m_tagNumber64 Or x

        ' Sets bit 63 only when AutoSetAnimalBit is on.
        setAnimalBit()

        Return True
    End Function

    '****************************************************************************
    Private Function convert_str_ascii16_to_tagNumber64(ByVal strTagnumber As String) As Boolean
        ' Clears the tag, because the fields below are combined with Or.
        m_tagNumber64 = 0

        'this is a bit more complex - it has 4 countrycode digits.
        'order is important here!! Get countrycode part of tagnumber first and stuff the
        'tagnumber64 int - otherwise it gets massacred

        Dim x As ULong = clampedValue(strTagnumber.Substring(0, 4), 1023)
        m_countryCode = CInt(x)
        m_tagNumber64 = m_tagNumber64 Or (x << 38)

        ' The 12-digit ID starts at index 4, after the four country digits.
        x = clampedValue(strTagnumber.Substring(4, 12), 999999999999)
        m_nationalIdentificationCode = x
        m_tagNumber64 = m_tagNumber64 Or x

        ' As with the other digit formats, the animal bit depends on AutoSetAnimalBit.
        setAnimalBit()

        Return True
    End Function

    '****************************************************************************
    Private Function convert_str_nlis_to_tagNumber64(ByVal strTagnumber As String) As Boolean
        ' Clears the tag before the NLIS fields are combined.
        m_tagNumber64 = 0

        'get the country code part of the str so that we can use it to populate the tagNumber64

        Dim x As ULong = CULng(Val(strTagnumber.Substring(0, 3)))
        m_countryCode = CInt(x)
        m_tagNumber64 = m_tagNumber64 Or (x << 38)

        ' The ID starts at index 4 because index 3 is the space.
        x = clampedValue(strTagnumber.Substring(4, 12), 999999999999)
        m_nationalIdentificationCode = x
        m_tagNumber64 = m_tagNumber64 Or x

        setAnimalBit()

        Return True
    End Function

    '****************************************************************************
    Private Function convert_str_iso_long_r_to_tagNumber64(ByVal strTagnumber As String) As Boolean
        ' Only the raw value is built here. The decoded fields such as CountryCode and Nic
        ' keep the values they held before.
        m_tagNumber64 = 0

        ' The 4-digit prefix is clamped to 4095 so it fits in the 12 bits from 52 to 63.
        Dim x As ULong = clampedValue(strTagnumber.Substring(1, 4), 4095)
        m_tagNumber64 = m_tagNumber64 Or (x << 52)

        ' The 16-digit remainder is clamped to 2^52 - 1 so it can't overlap the prefix bits.
        x = clampedValue(strTagnumber.Substring(5, 16), 4503599627370495)
        m_tagNumber64 = m_tagNumber64 Or x

        Return True
    End Function

    '****************************************************************************
    Private Function convert_str_iso_long_a_to_tagNumber64(ByVal strTagnumber As String) As Boolean
        ' Clears the tag before the A-form fields are combined into it.
        m_tagNumber64 = 0

        Dim x As ULong
        x = clampedValue(strTagnumber.Substring(1, 1), 7)   'retagging counter
        m_retaggingCounter = CInt(x)
        m_tagNumber64 = m_tagNumber64 Or (x << 60)

        x = clampedValue(strTagnumber.Substring(2, 2), 31)  'species code
        m_speciesCode = CInt(x)
        m_tagNumber64 = m_tagNumber64 Or (x << 55)

        x = clampedValue(strTagnumber.Substring(4, 2), 63)  'reserved zone
        m_reservedZone = CInt(x)
        m_tagNumber64 = m_tagNumber64 Or (x << 49)

        ' Index 6 is the character matched by '?'. Only 'D' counts as a data block, and every
        ' other character means no data block.
        If strTagnumber.Substring(6, 1) = "D" Then
            x = 1
        Else
            x = 0
        End If
        m_dataBlockPresent = (x <> 0)
        m_tagNumber64 = m_tagNumber64 Or (x << 48)

        ' Four country digits, clamped to 1023, the largest value the 10-bit field at bit 38
        ' can hold.
        x = clampedValue(strTagnumber.Substring(7, 4), 1023)
        m_countryCode = CInt(x)
        m_tagNumber64 = m_tagNumber64 Or (x << 38)

        ' The 12-digit ID starts at index 11, after 'A', the six flag characters and four
        ' country digits.
        x = clampedValue(strTagnumber.Substring(11, 12), 999999999999)
        m_nationalIdentificationCode = x
        m_tagNumber64 = m_tagNumber64 Or x

        ' This call has no lasting effect here. The next line always sets bit 63 anyway.
        setAnimalBit()

        ' An A-form string always marks an animal tag, so bit 63 is set whatever
        ' AutoSetAnimalBit holds.
        m_tagNumber64 = m_tagNumber64 Or (1UL << 63)  'animal bit

        Return True
    End Function

    '****************************************************************************
    Private Sub setAnimalBit()
        ' Only the raw tag changes. m_animalFlag keeps its current value.
        If m_autoSetAnimalBit Then
            Dim x As ULong = 1
            m_tagNumber64 = m_tagNumber64 Or (x << 63)  'animal bit
        End If
    End Sub


    '****************************************************************************
    'Convert a string of Hex into an Int64
    Private Function strHexToInt64(ByVal strHex As String) As ULong
        ' Anything past the first 16 characters is dropped, since 16 hex digits fill all 64
        ' bits.
        If strHex.Length > 16 Then
            'to avoid failing to convert, truncate max length of a TagNumber64 to 16
            strHex = strHex.Substring(0, 16)
        End If
        ' TryParse needs a variable to write into. Its value is not used.
        Dim x As ULong = &H203  'dummy parameter, avoid overflow
        ' TryParse checks the text first, so the Parse call that follows does not throw on bad
        ' input.
        If ULong.TryParse(strHex, Globalization.NumberStyles.HexNumber, Globalization.CultureInfo.InvariantCulture, x) Then Return ULong.Parse(strHex, Globalization.NumberStyles.HexNumber)
        'return zero if invalid
        Return 0
    End Function

    '****************************************************************************
    'Convert a string of some sort into a tagNumber
    Private Function convert_str_something_to_tagNumber64(ByVal strTagnumber As String) As Boolean
        ' Clears the tag before the numbers are put in. This path sets only the raw tag and
        ' leaves the decoded fields as they were.
        m_tagNumber64 = 0 'make sure it is clear

        Dim strLoopLetter As String
        Dim tempString As String = ""
        strLoopLetter = ""
        Dim tokens As New List(Of String)
        Dim MATCHFOUND As Boolean = False
        ' Scans one character at a time and gathers runs of consecutive digits into tokens. A
        ' non-digit ends the current run.
        For count As Integer = 0 To strTagnumber.Length - 1
            strLoopLetter = strTagnumber.Chars(count)
            ' IsNumeric decides which single characters count as digits.
            If IsNumeric(strLoopLetter) Then
                If MATCHFOUND Then
                    tempString = tempString & strLoopLetter
                Else
                    tempString = strLoopLetter
                    MATCHFOUND = True
                End If
            Else
                ' A non-digit ends the current run. The loop stops once two tokens are found,
                ' so "982-1234-5678" yields "982" and "1234".
                If MATCHFOUND Then
                    tokens.Add(tempString)
                    MATCHFOUND = False 'restart
                    If tokens.Count > 1 Then Exit For 'no more than two items needed
                End If
            End If
        Next
        ' A run that reaches the end of the string is kept too.
        If MATCHFOUND Then tokens.Add(tempString)

        'at this point, tokens contains a maximum of two numeric tokens.
        If tokens.Count = 1 Then
            ' A single number is taken as the national ID. Anything beyond 12 digits is cut
            ' off, so "1234567890123456" keeps "123456789012".
            If tokens.Item(0).Length > 12 Then tokens.Item(0) = tokens.Item(0).Substring(0, 12)
            m_tagNumber64 = CULng(Val(tokens.Item(0)))
        ElseIf tokens.Count > 1 Then
            ' If the first token is longer than three digits, it can't be a country code. It
            ' is treated as the ID, and the second token is ignored.
            If tokens.Item(0).Length > 3 Then
                'too long for country code part, default back to nic
                If tokens.Item(0).Length > 12 Then tokens.Item(0) = tokens.Item(0).Substring(0, 12)
                ' Val turns the digits into a number. It is not clamped, but 12 digits are
                ' always below 2^38.
                m_tagNumber64 = CULng(Val(tokens.Item(0)))
            Else
                'get country code part of the str then
                '     get the nic part of the str so that we can use it to populate the tagNumber64
                m_tagNumber64 = CULng(Val(tokens.Item(0)))
                ' Moves the country into bits 38-47. For "982 1234" the tag becomes 982 << 38,
                ' then 1234 is ORed in.
                m_tagNumber64 <<= 38
                If tokens.Item(1).Length > 12 Then tokens.Item(1) = tokens.Item(1).Substring(0, 12)
                ' The second token, cut to 12 digits, fills the national ID bits.
                m_tagNumber64 = m_tagNumber64 Or CULng(Val(tokens.Item(1)))
            End If
        End If

        ' Text without any digits still yields a tag that has only bit 63 set.
        Dim x As ULong = 1
        'set animal flag
        m_tagNumber64 = m_tagNumber64 Or (x << 63)  'animal bit


        ' This path always reports success, even when no digits were found.
        Return True
    End Function

    '****************************************************************************
    Private Function clampedValue(ByVal strNum As String, ByVal maxValue As ULong) As ULong
        ' Val reads leading digits and gives 0 for an empty string. For example, clampedValue("1500",
        ' 1023) returns 1023.
        Dim num As ULong = CULng(Val(strNum)) 'do internal conversion
        ' Values above the limit are clamped to maxValue and do not raise an error. This keeps
        ' each field inside its bit width.
        If num > maxValue Then
            Return maxValue 'if > maxValue then set = maxValue
        Else
            Return num
        End If
    End Function


    '****************************************************************************
    Private Sub calc_iso_numbers_for_tagNumber64()
        'Retrieving a value from an integer base named var
        'we can convert it into each of the equivalent ISO numbers.
        'this is just doing a bit shift right: for this, 38 bits...

        'gets the country code in ISO format.
        m_countryCode = CInt((m_tagNumber64 >> 38) And 1023UL)

        'NIC (National Identification Code) is the rest of the tagNumber64
        m_nationalIdentificationCode = m_tagNumber64 And 274877906943UL

        'advanced ISO bits are from bit 48 onwards
        m_advancedIsoBits = CInt((m_tagNumber64 >> 48) And 65535UL)

        'get each bit of the advanced ISO bits. Bit masks shift values are purely to do with
        'the weights of the bits
        m_animalFlag = (m_advancedIsoBits And 32768) <> 0
        ' Uses the same bit layout as the hex decoder: counter in bits 12-14, species in 7-11,
        ' reserved zone in 1-6 and data block in bit 0.
        m_retaggingCounter = m_advancedIsoBits >> 12 And 7
        m_speciesCode = m_advancedIsoBits >> 7 And 31
        m_reservedZone = m_advancedIsoBits >> 1 And 63
        m_dataBlockPresent = (m_advancedIsoBits And 1) <> 0
    End Sub
End Class
