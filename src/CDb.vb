Imports System.IO

''' <summary>
''' common use database functions
''' Locates, reads and writes the four binary files that make up one database table on the card:
''' header, field definitions, index and records. Shared overloads build paths from a drive name and
''' a table number. Instance methods use the object's DriveNameSdCard and DataBaseNumber, and keep
''' each file's bytes in a private buffer. Read* methods load a file into its buffer, the Db*
''' properties expose or replace those buffers, and WriteDataBase saves all four back. Only the
''' header is checked on reading, for exact size and checksum; the other three files are taken as
''' they are.
''' </summary>
Friend Class CDb
    ''' <summary>
    ''' align to field definitions in reader software
    ''' </summary>
    Public Const MAX_FIELD_DEFINITIONS_IN_DB As Integer = 50      ' also 49 field indexes
    ''' <summary>
    ''' maximum index nr of field defions
    ''' </summary>
    Public Const MAX_FIELD_INDEX_IN_DB As Integer = MAX_FIELD_DEFINITIONS_IN_DB - 1
    ''' <summary>
    ''' maximum datasets (records in database table) possible to have
    ''' </summary>
    Public Const MAX_DATASETS_in_DB As Integer = 10000

    ''' <summary>
    ''' how many tables user can open in reader, as all database tables are held in memory
    ''' at once.
    ''' This limit is not by 'actual needs of card' but how many tables abridge software design
    ''' allows to hold at once.
    ''' 'actual Needs of card' is 10 tables only.
    ''' </summary>
    Public Const MAX_DATATABLES_in_READER As Integer = 10

    ''' <summary>
    ''' The file names are the same in every table folder; only the folder differs by table number.
    ''' </summary>
    Private Const binFileNameDbHeader As String = "dbheader.bin"
    Private Const binFileNameDbFieldDefinitions As String = "dbfields.bin"
    Private Const binFileNameDbIndex As String = "ididx.bin"
    Private Const binFileNameDbRecords As String = "dbrecords.bin"

    ''' <summary>
    ''' Table 0 uses the first folder. Tables 1 to 9 use the prefix with the number appended, so
    ''' table 3 on drive "E:\" gives "E:\system\data\db3".
    ''' </summary>
    Private Const folderNameDatabase0 As String = "system\data\database"
    Private Const folderNamePrefixDatabaseX As String = "system\data\db"

    ''' <summary>
    ''' Buffers are filled by the Read* methods or the Db* properties and written out unchanged by
    ''' the Write* methods. Each stays Nothing until one of those sets it.
    ''' </summary>
    Private m_dbfields() As Byte
    Private m_dbheader() As Byte
    Private m_dbrecords() As Byte
    Private m_dbIndex() As Byte

#Region "filename handling on card"

    ''' <summary>
    ''' foldername where drivename is replaced by given name. 
    ''' This drive name may be sd card drive name or isolated directory 
    ''' testing mode for software development
    ''' </summary>
    Private m_driveNameSdCard As String

    ''' <param name="strDriveName">may be set to a folder name if software runs in DEBUG mode</param>
    Public Sub New(ByVal strDriveName As String)
        ' Assigning through the property rejects an empty drive name already at construction.
        Me.DriveNameSdCard = strDriveName
    End Sub
    ''' <param name="strDriveName">may be set to a folder name if software runs in DEBUG mode</param>
    Public Sub New(ByVal strDriveName As String, ByVal dbNumber0 As Integer)
        Me.New(strDriveName)
        ' The number is stored directly rather than through DataBaseNumber, so it is not clamped.
        ' Path building still sends any value outside 1 to 9 to the table 0 folder.
        m_dataBaseNumber0 = dbNumber0
    End Sub

    Public Property DriveNameSdCard() As String
        Get
            Return m_driveNameSdCard
        End Get
        Set(ByVal value As String)
            ' In Visual Basic, Nothing compares equal to "", so a Nothing drive name is rejected
            ' as well.
            If value = "" Then
                Throw New ArgumentException("reader drivename error", "drivename")
            Else
                m_driveNameSdCard = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Zero selects the table 0 folder "system\data\database".
    ''' </summary>
    Private m_dataBaseNumber0 As Integer = 0
    ''' <summary>
    ''' Database number. By default is zero.
    ''' Database number concurs with websites 'table index' when database tables are managed from website.
    ''' </summary>
    Public Property DataBaseNumber() As Integer
        Get
            Return m_dataBaseNumber0
        End Get
        Set(ByVal value As Integer)
            ' Numbers from MAX_DATATABLES_in_READER (10) upward become 9999.
            ' get_foldername_database maps that, like any number outside 1 to 9, to the table 0
            ' folder; for example, setting 12 stores 9999 and addresses "system\data\database".
            If value >= MAX_DATATABLES_in_READER Then
                value = 9999
            End If

            ' Negative numbers become 0, which also selects the table 0 folder.
            If value < 0 Then
                value = 0
            End If

            m_dataBaseNumber0 = value
        End Set
    End Property

    ''' <summary>
    ''' This overload always returns the table 0 folder.
    ''' </summary>
    Public Shared Function get_foldername_database(ByVal strDrivename As String) As String
        Return Path.Combine(strDrivename, folderNameDatabase0)
    End Function

    Public Shared Function get_foldername_database(ByVal strDriveName As String, ByVal dbNumber0 As Integer) As String
        ' Only 1 to 9 get their own "db" folder; 0, negatives and 9999 all fall through to the
        ' default folder.
        Select Case dbNumber0
            Case 1, 2, 3, 4, 5, 6, 7, 8, 9
                ' For example, drive "E:\" and number 3 give "E:\system\data\db3", and the header
                ' inside it is "E:\system\data\db3\dbheader.bin".
                Return Path.Combine(strDriveName, folderNamePrefixDatabaseX & dbNumber0.ToString)
            Case Else
                Return Path.Combine(strDriveName, folderNameDatabase0)
        End Select
    End Function

    ''' <summary>
    ''' The one-argument overloads below all address table 0, while the two-argument ones take the
    ''' table number.
    ''' </summary>
    Public Shared Function get_filename_db_header(ByVal strDriveName As String) As String
        Return Path.Combine(get_foldername_database(strDriveName), binFileNameDbHeader)
    End Function

    Public Shared Function get_filename_db_header(ByVal strDriveName As String, ByVal dbNumber0 As Integer) As String
        Return Path.Combine(get_foldername_database(strDriveName, dbNumber0), binFileNameDbHeader)
    End Function

    Public Shared Function get_filename_db_fields(ByVal strDriveName As String) As String
        Return Path.Combine(get_foldername_database(strDriveName), binFileNameDbFieldDefinitions)
    End Function

    Public Shared Function get_filename_db_fields(ByVal strDriveName As String, ByVal dbNumber0 As Integer) As String
        Return Path.Combine(get_foldername_database(strDriveName, dbNumber0), binFileNameDbFieldDefinitions)
    End Function

    Public Shared Function get_filename_db_index(ByVal strDriveName As String) As String
        Return Path.Combine(get_foldername_database(strDriveName), binFileNameDbIndex)
    End Function

    Public Shared Function get_filename_db_index(ByVal strDriveName As String, ByVal dbNumber0 As Integer) As String
        Return Path.Combine(get_foldername_database(strDriveName, dbNumber0), binFileNameDbIndex)
    End Function

    Public Shared Function get_filename_db_records(ByVal strDriveName As String) As String
        Return Path.Combine(get_foldername_database(strDriveName), binFileNameDbRecords)
    End Function

    Public Shared Function get_filename_db_records(ByVal strDriveName As String, ByVal dbNumber0 As Integer) As String
        Return Path.Combine(get_foldername_database(strDriveName, dbNumber0), binFileNameDbRecords)
    End Function

    ''' <summary>
    ''' These instance variants combine this object's drive name and table number, so one CDb
    ''' addresses exactly one table.
    ''' </summary>
    Public Function get_foldername_database() As String
        Return CDb.get_foldername_database(Me.DriveNameSdCard, Me.DataBaseNumber)
    End Function

    Public Function get_filename_db_header() As String
        Return CDb.get_filename_db_header(Me.DriveNameSdCard, Me.DataBaseNumber)
    End Function

    Public Function get_filename_db_fields() As String
        Return CDb.get_filename_db_fields(Me.DriveNameSdCard, Me.DataBaseNumber)
    End Function

    Public Function get_filename_db_index() As String
        Return CDb.get_filename_db_index(Me.DriveNameSdCard, Me.DataBaseNumber)
    End Function

    Public Function get_filename_db_records() As String
        Return CDb.get_filename_db_records(Me.DriveNameSdCard, Me.DataBaseNumber)
    End Function

    ''' <summary>
    ''' The exception carries the path, so callers learn which file is missing rather than getting a
    ''' later read error.
    ''' </summary>
    Private Shared Sub checkFileExists(ByVal filename As String)
        If Not File.Exists(filename) Then
            Throw New FileNotFoundException("file not found """ & filename & """", filename)
        End If
    End Sub

    ''' <summary>
    ''' The checks run in order: existence, non-empty, exact length CDbHeader.get_size(), then
    ''' checksum. The first failure throws, and nothing is returned.
    ''' </summary>
    Friend Shared Function ReadDbHeader(ByVal filename As String) As Byte()
        checkFileExists(filename)

        Dim bytes() As Byte = My.Computer.FileSystem.ReadAllBytes(filename)
        If bytes.Length = 0 Then
            Throw New modException.FileEmptyException("File is empty", filename)
        End If

        ' A header that is one byte short or long is rejected before the checksum is tried.
        If bytes.Length <> CDbHeader.get_size() Then
            Throw New modException.FileFormatErrorException("error in database header", filename)
        End If


        ' The checksum sits in the first two bytes, low byte first, and covers every byte from
        ' index 2 to the end; see CCrc16.
        Dim crc As New CCrc16
        If crc.isCrcRightOk(bytes) = False Then
            Throw New modException.CrcException("crc error in database header")
        End If

        Return bytes
    End Function

    ''' <summary>
    ''' If any check throws, m_dbheader keeps its previous content, because the assignment never
    ''' runs.
    ''' </summary>
    Friend Function ReadDbHeader() As Byte()
        m_dbheader = ReadDbHeader(get_filename_db_header)
        Return m_dbheader
    End Function

    ''' <summary>
    ''' Leaves a zero-length header, which ReadDbHeader reports as FileEmptyException.
    ''' </summary>
    Friend Sub EraseDbHeader()
        My.Computer.FileSystem.WriteAllBytes(Me.get_filename_db_header, New Byte() {}, False)
    End Sub

    ''' <summary>
    ''' Writes m_dbheader exactly as held and computes no checksum here. The buffer must already
    ''' carry a valid one for ReadDbHeader to accept it later.
    ''' </summary>
    Friend Sub WriteDbHeader()
        My.Computer.FileSystem.WriteAllBytes(Me.get_filename_db_header, m_dbheader, False)
    End Sub

    ''' <summary>
    ''' Unlike the header, this file gets no length or content check, so an empty file yields an
    ''' empty array.
    ''' </summary>
    Friend Shared Function ReadDbFields(ByVal filename As String) As Byte()
        checkFileExists(filename)

        Dim bytes() As Byte = My.Computer.FileSystem.ReadAllBytes(filename)
        Return bytes
    End Function

    Friend Function ReadDbFields() As Byte()
        m_dbfields = ReadDbFields(get_filename_db_fields)
        Return m_dbfields
    End Function

    Friend Sub EraseDbFields()
        My.Computer.FileSystem.WriteAllBytes(Me.get_filename_db_fields, New Byte() {}, False)
    End Sub

    Friend Sub WriteDbFields()
        My.Computer.FileSystem.WriteAllBytes(Me.get_filename_db_fields, m_dbfields, False)
    End Sub


    ''' <summary>
    ''' As with the field definitions, only existence is checked.
    ''' </summary>
    Friend Shared Function ReadDbRecords(ByVal filename As String) As Byte()
        checkFileExists(filename)

        Dim bytes() As Byte = My.Computer.FileSystem.ReadAllBytes(filename)
        Return bytes
    End Function


    Friend Function ReadDbRecords() As Byte()
        m_dbrecords = ReadDbRecords(get_filename_db_records)
        Return m_dbrecords
    End Function

    Friend Sub EraseDbRecords()
        My.Computer.FileSystem.WriteAllBytes(Me.get_filename_db_records, New Byte() {}, False)
    End Sub

    Friend Sub WriteDbRecords()
        My.Computer.FileSystem.WriteAllBytes(Me.get_filename_db_records, m_dbrecords, False)
    End Sub


    ''' <summary>
    ''' As with the field definitions, only existence is checked.
    ''' </summary>
    Friend Shared Function ReadDbIndex(ByVal filename As String) As Byte()
        checkFileExists(filename)

        Dim bytes() As Byte = My.Computer.FileSystem.ReadAllBytes(filename)
        Return bytes
    End Function

    Friend Function ReadDbIndex() As Byte()
        m_dbIndex = ReadDbIndex(get_filename_db_index)
        Return m_dbIndex
    End Function

    Friend Sub EraseDbIndex()
        My.Computer.FileSystem.WriteAllBytes(Me.get_filename_db_index, New Byte() {}, False)
    End Sub

    Friend Sub WriteDbIndex()
        My.Computer.FileSystem.WriteAllBytes(Me.get_filename_db_index, m_dbIndex, False)
    End Sub

    ''' <summary>
    ''' Saves all four buffers of this table, so each must have been loaded or set beforehand.
    ''' </summary>
    Friend Sub WriteDataBase()
        If abTrace.IsLogLevelVerbose Then
            abTrace.WriteLineInfo("writing database files to reader...")
        End If

        ' Creates the table folder and any missing parents for the writes below; it does nothing
        ' if the folder already exists.
        System.IO.Directory.CreateDirectory(Me.get_foldername_database)
        ' All four files are emptied before any is rewritten, and the header is rewritten last. If
        ' writing stops part way, the header is left empty and ReadDbHeader rejects the table as
        ' empty.
        Me.EraseDbHeader()
        Me.EraseDbFields()
        Me.EraseDbIndex()
        Me.EraseDbRecords()

        Me.WriteDbIndex()
        Me.WriteDbRecords()
        Me.WriteDbFields()
        Me.WriteDbHeader()
    End Sub


    ''' <summary>
    ''' When the folder is missing there is nothing to erase, so the method returns at once.
    ''' Otherwise the folder and the four files stay in place, just emptied.
    ''' </summary>
    Friend Sub EraseDataBase()
        If Directory.Exists(Me.get_foldername_database()) = False Then
            Exit Sub
        End If

        Me.EraseDbHeader()
        Me.EraseDbFields()
        Me.EraseDbIndex()
        Me.EraseDbRecords()
    End Sub

#End Region


#Region "database object properties"

    ''' <summary>
    ''' The Db* properties hand out and take the array reference itself. Changes made through that
    ''' reference alter what the Write* methods later save.
    ''' </summary>
    Public Property DbFields() As Byte()
        Get
            Return m_dbfields
        End Get
        Set(ByVal value As Byte())
            m_dbfields = value
        End Set
    End Property


    Public Property DbHeader() As Byte()
        Get
            Return m_dbheader
        End Get
        Set(ByVal value As Byte())
            m_dbheader = value
        End Set
    End Property

    Public Property DbRecords() As Byte()
        Get
            Return m_dbrecords
        End Get
        Set(ByVal value As Byte())
            m_dbrecords = value
        End Set
    End Property

    Public Property DbIndex() As Byte()
        Get
            Return m_dbIndex
        End Get
        Set(ByVal value As Byte())
            m_dbIndex = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Field types of datatable.
    ''' enumeration variable names begin with p_ character as they are called also in Hydra scripting language
    ''' </summary>
    ''' <remarks>DBFTYP_NOTUSED = 0   /* this field is not used*/</remarks>
    Public Enum FIELDTYPES

        ''' <summary>
        ''' Hydra/Script equis: p_DBFTYP_NUMERIC         = 2,  
        ''' </summary>
        DBFTYP_NUMERIC = 2

        ''' <summary>
        ''' Hydra/Script equivalent is: p_DBFTYP_STRING          = 3,    
        ''' </summary>
        DBFTYP_STRING = 3

        ''' <summary>
        ''' Hydra/Script equivalent is: p_DBFTYP_VID             = 9,     /* vehicle id field */
        ''' </summary>
        DBFTYP_VID = 9

        ''' <summary>
        ''' Hydra/Script equivalent is: p_DBFTYP_ALERTNO         = 21,    
        ''' </summary>
        DBFTYP_ALERTNO = 21

        ''' <summary>
        ''' decode error in firmware warning
        ''' DBFTYP_EXT_SELECTION_INDEX = ADI (Automatic Data Input) , check file modul_alert.h in firmware
        ''' Script name: p_DBFTYP_EXT_SELECTION_INDEX,
        ''' </summary>
        DBFTYP_EXT_SELECTION_INDEX = &H33

        ''' <summary>
        ''' Hydra/Script equivalent is: p_DBFTYP_EXT_SELECTION_STRING,
        ''' </summary>
        DBFTYP_EXT_SELECTION_STRING = &H34

        ''' <summary>
        ''' Hydra/Script equivalent is:  p_DBFTYP_EXT_SELECTION_DOWNLOAD
        ''' </summary>
        DBFTYP_EXT_SELECTION_DOWNLOAD = &H35

    End Enum


End Class
