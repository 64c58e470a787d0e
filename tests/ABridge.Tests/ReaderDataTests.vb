''' <summary>
''' The reader's data path (write_database, read_database, erase_database, list_databases) on a
''' temporary folder that stands in for the reader's drive, and the abReader calls above it.
''' </summary>
Public Class ReaderDataTests

    ''' <summary>
    ''' Temporary folder passed as the drive root to every data call, so each test works on its own
    ''' empty drive.
    ''' </summary>
    Private ReadOnly drive As String = NewFolder()

    ''' <summary>
    ''' Loads HerdCsv and writes it to the given slot. Each caller then reads, breaks, lists or
    ''' erases that slot.
    ''' </summary>
    Private Function UploadHerd(ByVal dbNumber0 As Integer) As abDataBase
        Dim herd As abDataBase = abDataBase.LoadDataBaseFromCSV(WriteFile(drive, "herd.csv", HerdCsv))
        write_database(drive, dbNumber0, herd)
        Return herd
    End Function

    <Fact>
    Public Sub UploadedCsvDownloadsAsTheSameCsv()
        UploadHerd(3)
        Dim downloaded As abDataBase = read_database(drive, 3)
        downloaded.SaveCSV(Path.Combine(drive, "out.csv"))

        ' The name survives the round trip; it came from the CSV's file name at load.
        Assert.Equal("herd", downloaded.Name)
        ' The row without EID is not uploaded, and the alarm field keeps the low 16 bits, signed.
        Assert.Equal(CsvLines("EID,Name:10:E:3,Alarm::E:21,Weight:6:E:2:2",
                              "1000000982000123456789,Bella,-3,450",
                              "1000000982000123456790,""Di """"D"""", Jr"",4464,512"),
                     File.ReadAllText(Path.Combine(drive, "out.csv")))
    End Sub

    <Fact>
    Public Sub RecordReportsItsFieldsSetAndReadsANegativeAlarmBack()
        Dim header As New CDbHeader(1)
        ' The header holds a single alarm field, of type A, at index 0.
        Call New CDbFieldDefinition("Alarm::E:A", 1).register_field_in_dbHeader(0, header)
        Dim record As New CDbRecord(header)
        ' Stores -3 in field 0 and reports success. The copy below is loaded from the getBin bytes
        ' and read back through the byte form to give the same text.
        Assert.True(record.setFieldFromText(0, "-3", 0))
        Assert.Equal("-3", record.getFieldText2(0))
        Dim loaded As New CDbRecord(header)
        Assert.True(loaded.set_from_byte_array(record.getBin()))
        Assert.Equal("-3", loaded.getFieldTextFromRecordBytes(record.getBin(), 0))
    End Sub

    <Fact>
    Public Sub DownloadKeepsEachRecordsTagWhenAnIndexEntryIsBroken()
        UploadHerd(2)
        Dim indexFile As String = CDb.get_filename_db_index(drive, 2)
        Dim index() As Byte = File.ReadAllBytes(indexFile)
        ' Flipping the low bit of the first byte changes only the first index entry.
        index(0) = index(0) Xor CByte(1)
        File.WriteAllBytes(indexFile, index)

        Dim rows As DataRowCollection = read_database(drive, 2).DataTable.Rows
        ' The first record's tag reads as all zeros, while the second record keeps its own tag.
        Assert.Equal("0000000000000000000000", rows(0)(0))
        Assert.Equal("1000000982000123456790", rows(1)(0))
    End Sub

    <Fact>
    Public Sub DownloadWritesTheEidInTheApplicationsFormat()
        ' The animal bit and the EID format are shared static settings. This test turns the
        ' automatic animal bit off and selects Hex, and Finally restores the defaults that the
        ' other tests expect.
        abApplication.SetAnimalBitAuto = False
        abApplication.EidFormat = abApplication.enumEIDFormat.Hex
        Try
            UploadHerd(0)
            Assert.Equal("0000F580075BCD15", read_database(drive, 0).DataTable.Rows(0)(0))
        Finally
            abApplication.SetAnimalBitAuto = True
            abApplication.EidFormat = abApplication.enumEIDFormat.ISO24631
        End Try
    End Sub

    <Fact>
    Public Sub ListNamesTheUploadedSlotUntilItIsErased()
        UploadHerd(3)

        Dim databases() As KeyValuePair(Of String, Integer) = list_databases(drive)
        ' One entry per slot, indexed by slot number, with a null key for each empty slot.
        Assert.Equal(CDb.MAX_DATATABLES_in_READER, databases.Length)
        Assert.Equal(New KeyValuePair(Of String, Integer)("herd", 3), databases(3))
        Assert.All(databases.Where(Function(d, i) i <> 3), Sub(d) Assert.Null(d.Key))

        ' After the erase, slot 3 is listed as empty like all the others.
        erase_database(drive, 3)
        Assert.All(list_databases(drive), Sub(d) Assert.Null(d.Key))
    End Sub

    <Fact>
    Public Sub DownloadRefusesBrokenFiles()
        UploadHerd(1)
        Dim headerFile As String = CDb.get_filename_db_header(drive, 1)
        Dim header() As Byte = File.ReadAllBytes(headerFile)

        Dim changed() As Byte = CType(header.Clone(), Byte())
        ' Flipping one bit at offset 100 keeps the file length but fails the CRC check.
        changed(100) = changed(100) Xor CByte(1)
        File.WriteAllBytes(headerFile, changed)
        Assert.Throws(Of modException.CrcException)(Function() read_database(drive, 1))

        ' A header one byte short is reported as a format error, not a CRC error.
        File.WriteAllBytes(headerFile, header.Take(header.Length - 1).ToArray())
        Assert.Throws(Of modException.FileFormatErrorException)(Function() read_database(drive, 1))

        File.WriteAllBytes(headerFile, header)
        Dim fieldsFile As String = CDb.get_filename_db_fields(drive, 1)
        ' With the header restored, dropping the first field definition leaves fewer definitions
        ' than the upload wrote, which is also a format error.
        File.WriteAllBytes(fieldsFile, File.ReadAllBytes(fieldsFile).Skip(CDbFieldDefinition.get_size()).ToArray())
        Assert.Throws(Of modException.FileFormatErrorException)(Function() read_database(drive, 1))

        erase_database(drive, 1)
        ' The erased slot raises FileEmptyException. Slot 2 was never written, so it raises
        ' FileNotFoundException naming its header file.
        Assert.Throws(Of modException.FileEmptyException)(Function() read_database(drive, 1))

        Dim missing As FileNotFoundException = Assert.Throws(Of FileNotFoundException)(Function() read_database(drive, 2))
        Assert.Equal(CDb.get_filename_db_header(drive, 2), missing.FileName)
    End Sub

    <Fact>
    Public Sub DatabaseZeroAndNumbersOutsideOneToNineShareTheFirstFolder()
        ' Slots 0 and 12 map to the same folder, while slot 9 gets its own db9 folder.
        Assert.EndsWith("system\data\database", CDb.get_foldername_database(drive, 0))
        Assert.EndsWith("system\data\database", CDb.get_foldername_database(drive, 12))
        Assert.EndsWith("system\data\db9", CDb.get_foldername_database(drive, 9))
    End Sub

    <Fact>
    Public Sub WithoutReaderDriveTheReaderCallsFail()
        ' No reader drive is found here, so read, list and erase throw DriveNotFoundException.
        ' Write is checked with a Nothing database and throws ArgumentNullException instead.
        Dim reader As New abReader()
        Assert.False(reader.isDriveReady())
        Assert.Throws(Of DriveNotFoundException)(Function() reader.ReadDataBaseFromReader(0))
        Assert.Throws(Of DriveNotFoundException)(Function() reader.ListDatabasesOnReader())
        Assert.Throws(Of DriveNotFoundException)(Sub() reader.EraseDataBaseOnReader(0))
        Assert.Throws(Of ArgumentNullException)(Sub() reader.WriteDataBaseToReader(0, Nothing))
    End Sub

    <Fact>
    Public Sub SwitchToDiskModeFindsNoReaderWithoutSerialPort()
        Dim messages As New List(Of String)
        Dim onMessage As abTrace.abTraceMessageEventHandler = Sub(message) messages.Add(message)
        AddHandler abTrace.abTraceMessage, onMessage
        ' Level 4 lets info messages through, so "no reader found" reaches the handler. Finally
        ' detaches the handler and resets the shared static level for the other tests.
        abTrace.abTraceLevel = 4
        Try
            Assert.False(New abReader().SwitchReaderToMsdMode())
            Assert.Contains("no reader found", messages)
        Finally
            RemoveHandler abTrace.abTraceMessage, onMessage
            abTrace.abTraceLevel = 0
        End Try
    End Sub

End Class
