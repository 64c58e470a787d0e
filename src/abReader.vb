Imports System.IO.Ports
''' <summary>
''' Represents the properties and methods for a single reader.
''' </summary>
Public Class abReader

	''' <summary>
	''' The like pattern to find the drive of the reader.
	''' </summary>
	''' <remarks>The default value is an emty string "". It is used if @see AutoDriveSelect is False.
	''' </remarks>
	Private m_searchPatternDriveName As String = ""
	''' <summary>
	''' The like pattern to find the volumelabel of the reader.
	''' </summary>
	''' <remarks>
	''' A typical volume label made from a DBF file would be "A0000000025", where
	''' 3 digits are the manufacturer code, followed by up to 12 digits
	''' for the serial number.
	'''
	''' Note: You will need a proper anti virus software to ensure secure work with removable
	''' devices (esp. the miniUSB to memory stick adapters).
	'''</remarks>
    Private m_searchPatternVolumeLabel As String = "a??##0_####"
	''' <summary>
	''' Matched by IsLike against each serial port's friendly name. The first match supplies the
	''' port used by SwitchReaderToMsdMode.
	''' </summary>
	Private m_searchPatternComport As String = "priretra a??##0*"
	Private m_driveAutoSelect As Boolean = True
	''' <summary>
	''' One SerialPort per reader object, reused by every SwitchReaderToMsdMode call. Each call
	''' opens it and closes it again.
	''' </summary>
	Private mySerialPort As New SerialPort

	''' <summary>
	''' Set by findComPortName. It is empty when no port matched.
	''' </summary>
	Private m_portname As String = ""

	Public Property SearchPatternDriveName() As String
		Get
			Return m_searchPatternDriveName
		End Get
		Set(ByVal value As String)
			m_searchPatternDriveName = value
		End Set
	End Property
	Public Property SearchPatternVolumeLabel() As String
		Get
			Return m_searchPatternVolumeLabel
		End Get
		Set(ByVal value As String)
			m_searchPatternVolumeLabel = value
		End Set
	End Property
	Public Property SearchPatternComport() As String
		Get
			Return m_searchPatternComport
		End Get
		Set(ByVal value As String)
			m_searchPatternComport = value
		End Set
	End Property
	''' <summary>
	''' False to find the specified drivename only by name.
	''' True to automatically select the removable drive of the reader by the volume label (the default).
	''' </summary>
	Public Property AutoDriveSelect() As Boolean
		Get
			Return m_driveAutoSelect
		End Get
		Set(ByVal value As Boolean)
			m_driveAutoSelect = value
		End Set
	End Property

	''' <summary>
    ''' Returns the drive of a connected reader or returns nothing if not found.
	''' </summary>
	''' <returns>The drive of a connected reader or returns nothing if not found.</returns>
    Public Function GetDrive() As IO.DriveInfo
		If Me.AutoDriveSelect Then
			' Each call searches the drives again, so isDriveReady, GetDriveName and
			' GetDriveVolumeLabel each do their own lookup. Removing the drive between calls
			' changes their results.
			Return CDrive.get_drive_from_volume_label(SearchPatternVolumeLabel)
		Else
            Return CDrive.get_drive_from_drive_name(SearchPatternDriveName)
		End If
	End Function

	''' <summary>
	''' Returns whether the drive of a connected reader can be accessed.
	''' </summary>
    Public Function isDriveReady() As Boolean
        Return Not GetDrive() Is Nothing
    End Function

	''' <summary>
	''' Returns the drivename of a connected reader.
	''' </summary>
    Public Function GetDriveName() As String
        Dim drive As IO.DriveInfo = GetDrive()
        ' Returns an empty string rather than Nothing when no drive is found, so callers receive
        ' "" as the drive name.
        Return If(drive Is Nothing, "", drive.Name)
    End Function

    ''' <summary>
    ''' Returns the volume label of a connected reader drive.
    ''' </summary>
    Public Function GetDriveVolumeLabel() As String
        Dim drive As IO.DriveInfo = GetDrive()
        Return If(drive Is Nothing, "", drive.VolumeLabel)
    End Function


	''' <summary>
	''' Ejects the reader drive.
	''' </summary>
    Public Sub EjectReaderDrive()
        If (abTrace.IsLogLevelVerbose()) Then abTrace.WriteLineInfo("ejecting drive...")
        If Not Me.isDriveReady Then
            If (abTrace.IsLogLevelWarning()) Then abTrace.WriteLineWarning("drive not ready")
        Else
            ' The drive name comes from a second lookup made after the readiness check.
            CRemovableDrive.EjectDrive(GetDriveName())
        End If
    End Sub

	''' <summary>
	''' Switches a reader to MSC mode.
    ''' Returns whether the reader acknowledged the switch.
	''' </summary>
    Public Function SwitchReaderToMsdMode() As Boolean
        Dim success As Boolean = False
        If abTrace.IsLogLevelInfo() Then abTrace.WriteLineInfo("searching comports...")
        ' Must run first: it clears m_portname and refills it only on a match, so a stale port
        ' from an earlier call is never reused.
        findComPortName()
        If (m_portname = "") Then
            If abTrace.IsLogLevelInfo() Then abTrace.WriteLineInfo("no reader found")
            Return False
        End If
        With mySerialPort
            Try
                ' SerialPort refuses a PortName change while the port is open. The Finally below
                ' closes the port so the next call can set the name.
                .PortName = m_portname
                If Not .IsOpen Then
                    .Open()
                End If
                If .IsOpen Then
                    If abTrace.IsLogLevelInfo() Then abTrace.WriteInfo("switching reader to msc mode...")
                    ' Sent with the SerialPort's default line settings, because none are
                    ' configured here.
                    mySerialPort.Write("[XRMSC]")
                    ' The wait is a fixed 100 ms. ReadExisting returns only what has arrived by
                    ' then, so a slower reply counts as failure.
                    Threading.Thread.Sleep(100)
                    Dim d As String = .ReadExisting
                    ' Every CR and LF is dropped, so the echo and the acknowledgement on lines of
                    ' their own, "[XRMSC]\r\n[XRMSCOK]\r\n", read as "[XRMSC][XRMSCOK]".
                    Dim s As String = d.Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, "")
                    success = (s = "[XRMSC][XRMSCOK]")
                End If
            Catch ex As Exception
                ' Exceptions are logged and swallowed, so open or write errors end as a False
                ' return instead of propagating.
                If abTrace.IsLogLevelError() Then abTrace.WriteLineError(ex.Message)
            Finally
                If .IsOpen Then
                    .Close()
                End If
            End Try
        End With

        If (success) Then
            If (abTrace.IsLogLevelInfo()) Then abTrace.WriteLineInfo("ok")
        Else
            If (abTrace.IsLogLevelWarning()) Then abTrace.WriteLineWarning("failed")
        End If
        Return success
    End Function
	''' <summary>
	''' Walks the ports in list order and stops at the first friendly name that matches.
	''' </summary>
	Private Sub findComPortName()
		Dim comportsList As ArrayList
		' Get a list of serial port names.
		m_portname = ""
		comportsList = getSerialPortlist(True)
		For Each port As Comport In comportsList
			If IsLike(port.FriendlyName, SearchPatternComport) Then
				m_portname = port.Portname
				If abTrace.IsLogLevelInfo() Then abTrace.WriteLineInfo("port detected: {0} ({1})", port.Portname, port.FriendlyName)
				Exit For
			End If
		Next port
	End Sub

	''' <summary>
	''' Reads an ABC database from a reader to determine the used fields and to fetch the data from the reader.
	''' </summary>
	''' <param name="dbNumber0">The databasenumber between 0 and 30.</param>
	''' <returns>A database object (in-memory database) for easy access.</returns>
	Public Function ReadDataBaseFromReader(ByVal dbNumber0 As Integer) As abDataBase
		' Throws DriveNotFoundException when no reader drive is found; otherwise the drive name is
		' looked up again for the read.
		Me.checkDriveReady()
		Return read_database(Me.GetDriveName, dbNumber0)
	End Function

	''' <summary>
	''' Writes an ABC database to the database in a reader with the specified number.
	''' </summary>
	''' <param name="dbNumber0">The databasenumber between 0 and 30.</param>
	''' <param name="database">The databasetable object to be written to the reader.</param>
	Public Sub WriteDataBaseToReader(ByVal dbNumber0 As Integer, ByVal database As abDataBase)
        ' Only the argument is checked; there is no drive check here as in the read, erase and
        ' list methods. With no drive found, an empty drive name is passed on.
        If database Is Nothing Then
            If abTrace.IsLogLevelError() Then abTrace.WriteLineError("parameter <database> is null")
            Throw New ArgumentNullException("database", "Specify a non-null argument.")
        End If
        write_database(Me.GetDriveName, dbNumber0, database)
    End Sub

	''' <summary>
	''' Erases the specified database on the reader.
	''' </summary>
	''' <param name="dbNumber0">The databasenumber between 0 and 30.</param>
	Public Sub EraseDataBaseOnReader(ByVal dbNumber0 As Integer)
		Me.checkDriveReady()
		erase_database(Me.GetDriveName, dbNumber0)
	End Sub

	''' <summary>
	''' Returns an array of the databases on the reader.
	''' </summary>
	''' <returns>An array of keyvaluepairs of name - number</returns>
    Public Function ListDatabasesOnReader() As KeyValuePair(Of String, Integer)()
		Me.checkDriveReady()
		Return list_databases(Me.GetDriveName)
	End Function

	''' <summary>
	''' Logs before throwing, so an error-level trace handler sees the message even if the caller
	''' catches the exception.
	''' </summary>
	Private Sub checkDriveReady()
		If Not Me.isDriveReady Then
			If abTrace.IsLogLevelError() Then abTrace.WriteLineError("reader drive not found")
			Throw New IO.DriveNotFoundException
		End If
	End Sub

End Class
