Module modDataBaseRead

    ' -- reads the database from the reader

    Public Function read_database(ByVal strDriveName As String, ByVal dataBaseNumber0 As Integer) As abDataBase
        ' Reads four files in a fixed order: header, field definitions, index, records. The
        ' header's field count and record length frame the other files, and index entry n supplies
        ' the tag number of record n.
        Dim db As CDb
        Dim dbFieldDefinitions As List(Of CDbFieldDefinition)
        Dim dbHeader As CDbHeader
        Dim tagDefinitions As List(Of CDbIndex)

        Dim lenDbFieldDefinition As Integer
        Dim lenDbIndex As Integer
        Dim lenDbRecord As Integer
        Dim numberOfFields As Integer
        Dim numberOfRecords As Integer
        Dim numberOfTags As Integer

        Dim recordTable As DataTable

        Dim dbRecord As CDbRecord
        Dim dbFieldDefinition As CDbFieldDefinition
        Dim tagDefinition As CDbIndex

        Dim dbFieldIndex As Integer
        Dim dbIndexIndex As Integer
        Dim dbRecordIndex As Integer

        Dim myAbDataBase As abDataBase

        ' -- open database/read out data

        If abTrace.IsLogLevelVerbose Then abTrace.WriteLineInfo("reading database files from reader...")

        myAbDataBase = Nothing

        ' -- open database on drive
        db = New CDb(strDriveName, dataBaseNumber0)

        ' -- read database header from database header file
        db.ReadDbHeader()
        ' -- and replace header
        ' The raw header bytes are mapped onto db_header_t and wrapped. A failed header CRC throws
        ' CrcException before the fields file is read.
        dbHeader = New CDbHeader(CType(modRawSerialize.RawDeserialize(db.DbHeader, GetType(CDbHeader.db_header_t)), CDbHeader.db_header_t))
        If Not dbHeader.isCrcOk Then
            Throw New modException.CrcException("CRC error in " & db.get_filename_db_header())
        End If

        ' -- read database field definitions
        db.ReadDbFields()
        ' The field count comes from file size. For example, 240 bytes with 48-byte definitions
        ' gives 5, and that must equal the header's count. CInt rounds a non-integral quotient to
        ' the nearest whole number.
        numberOfFields = CInt(db.DbFields.Length / CDbFieldDefinition.get_size())
        ' -- check for correct size of database field definitions
        If numberOfFields <> dbHeader.getNumFields Then
            Throw New modException.FileFormatErrorException("NumOfFields definition error")
        End If

        ' -- read database field definitions
        dbFieldDefinitions = New List(Of CDbFieldDefinition)
        ' -- split each dbField into a separate array
        lenDbFieldDefinition = CDbFieldDefinition.get_size
        For dbFieldIndex = 0 To numberOfFields - 1
            dbFieldDefinition = New CDbFieldDefinition
            ' A False from set_from_byte_array is reported as a CRC error in the fields file and
            ' aborts the whole read.
            If dbFieldDefinition.set_from_byte_array(modUtl.midB(db.DbFields, dbFieldIndex * lenDbFieldDefinition, lenDbFieldDefinition)) Then
                dbFieldDefinitions.Add(dbFieldDefinition)
            Else
                Throw New modException.CrcException("CRC error in " & db.get_filename_db_fields())
            End If
        Next

        ' -- read database index file/tag definitions
        db.ReadDbIndex()
        ' -- number of entries
        numberOfTags = CInt(db.DbIndex.Length / CDbIndex.get_size())
        If abTrace.IsLogLevelVerbose Then abTrace.WriteLineInfo(numberOfTags.ToString & " index entries read")
        tagDefinitions = New List(Of CDbIndex)
        ' -- split each tag into a separate array
        lenDbIndex = CDbIndex.get_size
        For dbIndexIndex = 0 To numberOfTags - 1
            tagDefinition = New CDbIndex
            ' An index entry that fails set_from_byte_array keeps its place with tag number 0, so
            ' each entry after it still pairs with its own record.
            If tagDefinition.set_from_byte_array(modUtl.midB(db.DbIndex, dbIndexIndex * lenDbIndex, lenDbIndex)) Then
                tagDefinitions.Add(tagDefinition)
            Else
                tagDefinitions.Add(New CDbIndex)
            End If
        Next

        ' -- read database records
        db.ReadDbRecords()
        lenDbRecord = dbHeader.getRecordLen
        numberOfRecords = CInt(db.DbRecords.Length / lenDbRecord)
        If abTrace.IsLogLevelVerbose Then abTrace.WriteLineInfo(numberOfRecords.ToString & " records read (recordsize " & lenDbRecord.ToString & ")")

        ' -- create datatable
        If abTrace.IsLogLevelVerbose Then abTrace.WriteLineInfo("creating data table...")
        recordTable = New DataTable
        ' Column 0 holds the tag number and the rest follow field-definition order. ItemArray
        ' fills these columns by position from getFieldsAsStringArray.
        recordTable.Columns.Add("EID")
        For dbFieldIndex = 0 To dbFieldDefinitions.Count - 1
            recordTable.Columns.Add(dbFieldDefinitions(dbFieldIndex).get_FieldNameExt())
        Next

        ' -- for all records
        For dbRecordIndex = 0 To numberOfRecords - 1
            ' -- create record
            dbRecord = New CDbRecord(dbHeader)
            ' -- fill with data from db-array
            dbRecord.set_from_byte_array(modUtl.midB(db.DbRecords, dbRecordIndex * lenDbRecord, lenDbRecord))
            ' -- set tagnumber
            dbRecord.IndexField = tagDefinitions(dbRecordIndex).getTagNumber64
            ' -- and write to dataset
            Dim newRow As DataRow = recordTable.NewRow
            ' Records are paired with tags by position, so a record past the last index entry
            ' makes the tagDefinitions lookup above throw outside this Try. A row that does not
            ' fit the columns is shown in a message box and skipped, and the loop continues.
            Try
                newRow.ItemArray = dbRecord.getFieldsAsStringArray()
                recordTable.Rows.Add(newRow)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Next

        ' This count is lower than numberOfRecords when rows were skipped above.
        If abTrace.IsLogLevelVerbose Then abTrace.WriteLineInfo(recordTable.Rows.Count & " records added")

        myAbDataBase = New abDataBase
        ' The name comes from the header, not from the drive or the database number.
        myAbDataBase.Name = dbHeader.getDataBaseName()
        myAbDataBase.DataTable = recordTable

        read_database = myAbDataBase

    End Function

    ''' <summary>
    ''' Names the database of each slot from its header. A slot whose header is missing, erased or
    ''' fails its check keeps the empty pair, whose Key is Nothing.
    ''' </summary>
    Public Function list_databases(ByVal strDriveName As String) As KeyValuePair(Of String, Integer)()
        Dim databases(CDb.MAX_DATATABLES_in_READER - 1) As KeyValuePair(Of String, Integer)
        Dim header() As Byte
        Dim dbHeader As CDbHeader

        For dataBaseNumber0 As Integer = 0 To databases.Length - 1
            Try
                header = CDb.ReadDbHeader(CDb.get_filename_db_header(strDriveName, dataBaseNumber0))
                dbHeader = New CDbHeader(CType(modRawSerialize.RawDeserialize(header, GetType(CDbHeader.db_header_t)), CDbHeader.db_header_t))
                databases(dataBaseNumber0) = New KeyValuePair(Of String, Integer)(dbHeader.getDataBaseName(), dataBaseNumber0)
            Catch ex As Exception
            End Try
        Next

        Return databases

    End Function

End Module
