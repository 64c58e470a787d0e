Module modDataBaseWrite
    ''' <summary>
    ''' Header shared by the two generator routines: gen_fields_and_header creates it,
    ''' gen_index_and_records reads it for every record and stores the data set count in it, and
    ''' write_database serializes it last.
    ''' </summary>
    Private myDbHeader As CDbHeader

    Sub write_database(ByVal strDriveName As String _
                                 , ByVal dataBaseNumber0 As Integer _
                                 , ByVal database As abDataBase)

        ' The CDb is built for the drive and zero-based database number; the bin properties set
        ' below are what WriteDataBase later puts on the drive.
        Dim db As New CDb(strDriveName, dataBaseNumber0)
        Dim startTime As Integer = Environment.TickCount

        Debug.WriteLine("generating database files...")

        ' Fields and header must come first, because record generation needs myDbHeader and must
        ' set its final data set count before getBin is called.
        gen_fields_and_header(database, db)
        gen_index_and_records(database, db)

        ' write database header
        db.DbHeader = myDbHeader.getBin

        ' calculate and display the runtime
        startTime = Environment.TickCount - startTime
        ' The measured time covers generating the files only, since WriteDataBase runs afterwards.
        Debug.WriteLine(String.Format("files created in {0} ms", startTime))

        ' write files to disks
        db.WriteDataBase()
    End Sub

    Private Sub gen_fields_and_header(ByVal database As abDataBase, ByVal db As CDb)
        Dim dt As DataTable = database.DataTable
        Dim i As Integer
        Dim field As CDbFieldDefinition
        ' Column 0 holds the index number, so only the remaining columns become fields; a table
        ' with columns EID, Name, Weight gives numFields 2.
        Dim numFields As Integer = dt.Columns.Count - 1
        Dim dbFields As List(Of CDbFieldDefinition)

        myDbHeader = New CDbHeader(numFields)

        myDbHeader.setDataBaseName(database.Name)

        dbFields = New List(Of CDbFieldDefinition)

        ' loop through fields. create field defintitions and write to db header
        For i = 1 To numFields

            field = New CDbFieldDefinition(dt.Columns(i).ToString, i)

            dbFields.Add(field)
            ' Header slots are zero-based while column numbers start at 1, so Name (column 1) is
            ' registered in slot 0 and Weight (column 2) in slot 1.
            field.register_field_in_dbHeader(i - 1, myDbHeader)
        Next

        db.DbFields = CDbFieldDefinition.getBin_list(dbFields)
    End Sub

    Private Sub gen_index_and_records(ByVal database As abDataBase, ByVal db As CDb)
        Dim i As Integer
        Dim dt As DataTable = database.DataTable
        Dim index As String
        Dim numDatasets As Integer = 0
        Dim records As New List(Of CDbRecord)
        Dim dbIndex As New List(Of CDbIndex)

        ' loop through all record of dataTable and write them to the
        ' records and index list.
        For i = 0 To dt.Rows.Count - 1

            ' the dataBase index is filled with the 15 digit short eid number
            index = dt.Rows(i)(0).ToString

            ' don't save records with an empty index number
            If index.Length < 1 Then Continue For

            ' create index and record entry and increment the number of databases
            dbIndex.Add(New CDbIndex(index))
            ' Index and record are added in the same step, so both lists keep the same order and
            ' length, and numDatasets counts exactly the rows kept.
            records.Add(New CDbRecord(dt.Rows(i), myDbHeader))
            numDatasets = numDatasets + 1
        Next

        ' update the number of data sets in dataBaseHeader
        myDbHeader.setNumDatasets(numDatasets)

        ' write the bin files into db
        db.DbIndex = CDbIndex.getBin_list(dbIndex)
        db.DbRecords = CDbRecord.getBin_list(records)
    End Sub

    Sub erase_database(ByVal strDriveName As String _
                           , ByVal dataBaseNumber0 As Integer)
        Dim db As New CDb(strDriveName, dataBaseNumber0)

        ' Progress messages appear only at verbose log level.
        If abTrace.IsLogLevelVerbose() Then abTrace.WriteLineInfo("erasing database files...")
        db.EraseDataBase()
        If abTrace.IsLogLevelVerbose() Then abTrace.WriteLineInfo("database files erased successfully")


    End Sub
End Module
