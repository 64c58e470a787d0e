Imports ABridge.abColumnHeader.enumFIELDTYPE

Public Class abDataBase

    Private m_dataTable As DataTable
    ''' <summary>
    ''' The Name setter keeps this at most 20 characters.
    ''' </summary>
    Private m_dataBaseName As String = ""

    Public Sub New()
        m_dataTable = New DataTable
    End Sub
    Public Sub New(ByVal name As String)
        Me.New()
        Me.Name = name
    End Sub

    ''' <summary>
    ''' Creates a new empty database.
    ''' </summary>
    ''' <param name="name">The name of the database</param>
    ''' <param name="dataTable">An ADO.net datatable with the header already applied.</param>
    Public Sub New(ByVal name As String, ByVal dataTable As DataTable)
        ' Does not chain to New(), so a Nothing dataTable stays Nothing instead of being replaced
        ' by an empty table.
        Me.Name = name
        Me.DataTable = dataTable
    End Sub

    ''' <summary>
    ''' Creates a new database and reads the content from the specified file.
    ''' </summary>
    ''' <param name="name">The name for the database</param>
    ''' <param name="fileCSV">Comma separated file path that stores the database content.</param>
    Public Sub New(ByVal name As String, ByVal fileCSV As String)
        ' The name is set before the file is read. If it is empty, the file's base name is used
        ' instead, so "C:\data\Cows.csv" becomes "Cows", truncated to 20 characters.
        Me.Name = name
        Me.DataTable = ReadCSV(fileCSV)
        If Me.Name = "" Then
            Me.Name = IO.Path.GetFileNameWithoutExtension(fileCSV)
        End If
    End Sub

    ''' <summary>
    ''' Gets or sets the name of the database.
    ''' </summary>
    Public Property Name() As String
        Get
            Return m_dataBaseName
        End Get
        Set(ByVal value As String)
            ' A Nothing value throws NullReferenceException here.
            If value.Length > 20 Then
                value = value.Substring(0, 20)
            End If
            m_dataBaseName = value
        End Set
    End Property

    Public Property DataTable() As DataTable
        Get
            Return m_dataTable
        End Get
        Set(ByVal value As DataTable)
            m_dataTable = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the database table from the specified comma separated file,
    ''' including the header information in first line.
    ''' </summary>
    ''' <param name="file">File path.</param>
    ''' <remarks>See modDb.ReadCSV for details.</remarks>
    Public Sub LoadCSV(ByVal file As String)
        ' Replaces the table object rather than filling the existing one. A grid bound to the old
        ' table keeps showing the old rows.
        Me.DataTable = ReadCSV(file)
    End Sub
    Public Shared Function LoadDataBaseFromCSV(ByVal file As String) As abDataBase
        Return load_database(file)
    End Function

    ''' <summary>
    ''' Writes the table to the specified file as comma separated text file.
    ''' The header information is stored in the first line.
    ''' </summary>
    ''' <param name="file">File path.</param>
    Public Sub SaveCSV(ByVal file As String)
        ' The separator is always a comma.
        save_database(Me, file, ",")
    End Sub
    Public Shared Sub SaveDataBaseToCSV(ByVal database As abDataBase, ByVal file As String)
        save_database(database, file, ",")
    End Sub
    Default Public Property Column(ByVal index As Integer) As abColumnHeader
        Get
            ' Returns a new header holding only the column's ToString text, truncated to 20
            ' characters, with length 20, flags 0 and type DBFTYP_DEFAULT. The caption is not
            ' parsed back, and changing the returned object leaves the table untouched.
            Return New abColumnHeader(Me.DataTable.Columns.Item(index).ToString)
        End Get
        Set(ByVal value As abColumnHeader)
            ' Renames the column to the full caption, for example "Weight:6:EH:2:1". A caption
            ' already used by another column makes DataColumnCollection throw
            ' DuplicateNameException.
            Me.DataTable.Columns(index).ColumnName = value.GetCaption()
        End Set
    End Property
End Class
