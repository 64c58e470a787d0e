''' <summary>
''' abDataBase and the rules beneath it: CSV in and out, columns, field definitions and the EID
''' forms.
''' </summary>
Public Class DataBaseTests

    Private ReadOnly folder As String = NewFolder()

    <Fact>
    Public Sub ExportWritesHeaderAndRowsWithEid()
        Dim herd As abDataBase = abDataBase.LoadDataBaseFromCSV(WriteFile(folder, "herd.csv", HerdCsv))
        herd.SaveCSV(Path.Combine(folder, "out.csv"))

        ' The loaded table has three rows (see the next test), but the export has two, so the row
        ' with an empty EID is left out. The EIDs and the alarm value 70000 are written as read,
        ' and the name keeps its doubled quotes and comma.
        Assert.Equal(CsvLines("EID,Name:10:E:S,Alarm::E:A,Weight:6:E:N:2",
                              "982000123456789,Bella,-3,450",
                              "982000123456790,""Di """"D"""", Jr"",70000,512"),
                     File.ReadAllText(Path.Combine(folder, "out.csv")))
    End Sub

    <Fact>
    Public Sub NewFromFileTakesTheFilesNameWhenNameIsEmpty()
        ' With an empty name, the database takes the file's base name, herd, and loads all three
        ' rows, including the one without an EID.
        Dim herd As New abDataBase("", WriteFile(folder, "herd.csv", HerdCsv))
        Assert.Equal("herd", herd.Name)
        Assert.Equal(3, herd.DataTable.Rows.Count)
    End Sub

    <Fact>
    Public Sub SettingAColumnRenamesItToTheCaption()
        Dim herd As abDataBase = abDataBase.LoadDataBaseFromCSV(WriteFile(folder, "herd.csv", HerdCsv))
        ' The column is renamed to the header's caption text. The length 6 stays, flag argument 3
        ' shows as EH, the numeric type shows as 2, and the last argument 1 comes last.
        herd.Column(3) = New abColumnHeader("Weight", 6, 3, abColumnHeader.enumFIELDTYPE.DBFTYP_NUMERIC, 1)
        Assert.Equal("Weight:6:EH:2:1", herd.DataTable.Columns(3).ColumnName)
    End Sub

    <Fact>
    Public Sub LoadRefusesHeaderOfOneFieldAndLongerRows()
        ' A header of a single field is refused as invalid data. A row with more cells than the
        ' header raises ArgumentException instead.
        Assert.Throws(Of InvalidDataException)(
            Sub() Call New abDataBase().LoadCSV(WriteFile(folder, "one.csv", "EID" & vbCrLf & "1" & vbCrLf)))
        Assert.Throws(Of ArgumentException)(
            Sub() Call New abDataBase().LoadCSV(WriteFile(folder, "long.csv", "EID,Name" & vbCrLf & "1,a,b" & vbCrLf)))
    End Sub

    ''' <summary>
    ''' The type letter becomes a number (S 3, A 21, N 2) and the flag letters become bits (E 2, EH
    ''' 3, none 0). Type A stores length 2 whatever length is given and is written with an empty
    ''' length. Remark's 30 comes back as 20, and "=" after the name is read like ":".
    ''' </summary>
    <Theory>
    <InlineData("Name=10:EH:S", 3, 10, 3, "Name:10:EH:3")>
    <InlineData("Count:9:E:A", 21, 2, 2, "Count::E:21")>
    <InlineData("Weight:6:E:N:2", 2, 6, 2, "Weight:6:E:2:2")>
    <InlineData("Remark:30::S", 3, 20, 0, "Remark:20::3")>
    Public Sub FieldDefinitionTextGivesTypeLengthAndFlags(ByVal text As String, ByVal fieldType As Integer,
                                                           ByVal fieldLength As Integer, ByVal flags As Integer,
                                                           ByVal written As String)
        Dim definition As New CDbFieldDefinition(text, 1)
        Assert.Equal(fieldType, definition.FieldType)
        Assert.Equal(fieldLength, definition.FieldLen)
        Assert.Equal(flags, CInt(definition.FieldFlags))
        Assert.Equal(written, definition.get_FieldNameExt())
    End Sub

    <Fact>
    Public Sub FlagsSetOnADefinitionReachTheHeaderAsParsedFlagsDo()
        Dim parsed As New CDbHeader(1), flagged As New CDbHeader(1)
        ' One header gets its flags from the E in the text, the other from setting FieldFlags
        ' after parsing. Equal bytes from getBin show that both routes put the same flags into the
        ' header.
        Call New CDbFieldDefinition("Name:10:E:S", 1).register_field_in_dbHeader(0, parsed)
        Dim definition As New CDbFieldDefinition("Name:10::S", 1)
        definition.FieldFlags = CDbFieldDefinition.FLAGS16.AllowEdit
        definition.register_field_in_dbHeader(0, flagged)
        Assert.Equal(parsed.getBin(), flagged.getBin())
    End Sub

    <Theory>
    <InlineData(abApplication.enumEIDFormat.ISO24631, "1000000982123456789012")>
    <InlineData(abApplication.enumEIDFormat.ISO_long, "A0000000982123456789012")>
    <InlineData(abApplication.enumEIDFormat.ShortASCII15, "982123456789012")>
    <InlineData(abApplication.enumEIDFormat.ShortASCII16, "0982123456789012")>
    <InlineData(abApplication.enumEIDFormat.NLIS, "982 123456789012")>
    <InlineData(abApplication.enumEIDFormat.Hex, "8000F59CBE991A14")>
    Public Sub EachEidFormatReadsBackToTheSameTag(ByVal format As abApplication.enumEIDFormat, ByVal text As String)
        ' The tag is parsed from the 22-digit ISO 24631 text without the second argument. Each
        ' format must write it as given, and parsing that text with True must give the same 64-bit
        ' number.
        Dim tag As ULong = New CTagNumber("1000000982123456789012").TagNumber64
        Assert.Equal(text, formatEID(tag, format))
        Assert.Equal(tag, New CTagNumber(text, True).TagNumber64)
    End Sub

    <Fact>
    Public Sub IsoLongRFormAndFreeTextReadBack()
        Dim tag As New CTagNumber("R01230000000000001234")
        Assert.Equal("R01230000000000001234", formatEID(tag.TagNumber64, abApplication.enumEIDFormat.ISO_long))
        ' Parsed with True, free text with a prefix and a slash gives the same tag as the ISO text
        ' above, with the animal flag included.
        tag = New CTagNumber("no. 982/123456789012", True)
        Assert.Equal("1000000982123456789012", formatEID(tag.TagNumber64, abApplication.enumEIDFormat.ISO24631))
        ' Bit 63 set by the parser alone leaves the animal flag off: the R form takes bits 52-63.
        tag = New CTagNumber("982123456789012", True)
        Assert.Equal("R20480270053561408020", tag.strIsoLong())
        Assert.Equal(tag.TagNumber64, New CTagNumber(tag.strIsoLong()).TagNumber64)
    End Sub

End Class
