Imports System.Threading

Class Form1
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Declared WithEvents so that the log_ handlers below receive its error, message and warning
    ''' events and forward them to the log pane.
    ''' </summary>
    Private WithEvents myTrace As New abTrace
    ''' <summary>
    ''' Last CSV path that was imported successfully; it prefills the open dialog the next time.
    ''' </summary>
    Private myCsvFileName As String = ""
    Private myReader As New abReader
    ''' <summary>
    ''' Stays Nothing until an import or download succeeds; the File, Edit and Reader drop-downs
    ''' test it to enable the items that need a database.
    ''' </summary>
    Private myDataBase As abDataBase
    ''' <summary>
    ''' Keeps the last chosen database number, which also seeds the selection dialog on its next
    ''' use.
    ''' </summary>
    Private myDataBaseNumber As Integer

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim v As System.Version = My.Application.Info.Version
        ' The title shows the minor version as two digits, so version 2.5 reads "ABridge 2.05".
        Me.Text = String.Format("ABridge {0}.{1:D2}", v.Major, v.Minor)

        ' The log pane wrapper must exist before any menu handler or trace event writes to it, and
        ' Load runs before the user can reach the menus.
        myLog = New CLog(RichTextBox1)

        ' abTraceLevel is set through the type, so this level applies to every abTrace check in
        ' the handlers below.
        abTrace.abTraceLevel = 4

        ' With Options hidden, the Multi DB mode item cannot be clicked, so getDatabaseNumber
        ' keeps choosing database 0 for every reader operation.
        MenuOptions.Visible = False

        MenuItemListDatabases.Visible = False

    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Setting bCancel first makes a running waitForDrive loop give up even when the close
        ' itself is refused.
        bCancel = True
        ' A disabled menu strip marks a reader operation in progress, so closing is refused until
        ' guiEnable runs; otherwise bClosing tells any polling loop to stop.
        If Not MenuStrip1.Enabled Then
            e.Cancel = True
        Else
            bClosing = True
            bCancel = True
        End If
    End Sub

    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is on, so Esc reaches the form even while a child control has focus;
        ' waitForDrive only sees the flag because it pumps messages.
        If e.KeyCode = Keys.Escape Then bCancel = True
    End Sub

    Private Sub importDataBaseFromDisk(ByVal file As String)

        Dim myDialog As New OpenFileDialog
        With myDialog
            .Title = "Open csv database"
            .Filter = "txt files (*.txt)|*.txt|csv files (*.csv)|*.csv|All files (*.*)|*.*"
            .FilterIndex = 2
            ' The given path only prefills the dialog when that file exists; otherwise the dialog
            ' opens with its defaults.
            If My.Computer.FileSystem.FileExists(file) Then
                .InitialDirectory = IO.Path.GetDirectoryName(file)
                .FileName = file
            End If
        End With

        If myDialog.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        file = myDialog.FileName

        myLog.Clear()

        Try
            myDataBase = abDataBase.LoadDataBaseFromCSV(file)
            ' The table name comes from the file name without its extension, so "C:\data\tags.csv"
            ' becomes "tags".
            myDataBase.Name = IO.Path.GetFileNameWithoutExtension(file)
            UcDataTable1.DataBase = myDataBase
            ' The path is stored only after the load succeeds, so a failed import keeps the
            ' previous prefill.
            myCsvFileName = file
        Catch ex As Exception
            show_exception(ex)
        End Try


    End Sub

    Private Sub saveDataBaseToDisk(ByVal file As String)

        Dim myDialog As New SaveFileDialog
        With myDialog
            .Title = "Save csv database"
            .Filter = "txt files (*.txt)|*.txt|csv files (*.csv)|*.csv|All files (*.*)|*.*"
            .FilterIndex = 2
            If My.Computer.FileSystem.FileExists(file) Then

                .InitialDirectory = IO.Path.GetDirectoryName(file)

                .FileName = file
            End If
        End With

        If myDialog.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If


        Try
            ' myDataBase is not Nothing here because the export item is enabled only when a
            ' database is loaded.
            myDataBase.SaveCSV(myDialog.FileName)
        Catch ex As Exception
            show_exception(ex)
        End Try


    End Sub


    Private Sub menuItemLoadDatabaseFromDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemImportDatabaseFromCSV.Click
        importDataBaseFromDisk(myCsvFileName)
    End Sub

    Private Sub uploadDatabaseToReader(ByVal dbNumber0 As Integer)

        myLog.Clear()

        ' Clearing the flag first keeps an Esc pressed earlier from aborting this wait at once.
        bCancel = False

        If Not waitForDrive() Then
            Exit Sub
        End If

        Try

            myReader.WriteDataBaseToReader(dbNumber0, myDataBase)

            If abTrace.IsLogLevelVerbose() Then
                abTrace.WriteLineInfo("database uploaded successfully")
            End If
        Catch ex As Exception
            show_exception(ex)
        End Try

    End Sub

    Private Function downloadDatabaseFromReader(ByVal dbNumber0 As Integer) As Boolean

        myLog.Clear()

        bCancel = False

        If Not waitForDrive() Then
            ' Exit Function returns the Boolean default, False, so a cancelled wait reports as a
            ' failure to the caller.
            Exit Function
        End If

        Try
            If abTrace.IsLogLevelVerbose() Then
                abTrace.WriteLineInfo("downloading database from reader...")
            End If

            myDataBase = myReader.ReadDataBaseFromReader(dbNumber0)

            If abTrace.IsLogLevelVerbose() Then
                abTrace.WriteLineInfo("showing data table...")
            End If

            ' The grid shows the database only after the whole read succeeded; an exception leaves
            ' the previous database and grid in place.
            UcDataTable1.DataBase = myDataBase

            If abTrace.IsLogLevelVerbose() Then
                abTrace.WriteLineInfo("database downloaded successfully")
            End If
            Return True
        Catch ex As Exception
            show_exception(ex)
        End Try

    End Function

    Private Sub copyDataGridToClipboardCsv()
        Try
            ' The text is built from the grid control rather than from myDataBase, so it copies
            ' what the grid currently shows.
            Dim s As String = DataGridToCsv(UcDataTable1.DataGridView1, ",")
            Clipboard.Clear()
            Clipboard.SetText(s)
            MsgBox(s.Length & " characters copied to clipboard")
        Catch ex As Exception
            show_exception(ex)
        End Try
    End Sub

    Private Sub log_LogError(ByVal message As String) Handles myTrace.abTraceError
        myLog.LogError(message)
    End Sub

    Private Sub log_LogMessage(ByVal message As String) Handles myTrace.abTraceMessage
        myLog.Log(message)
    End Sub

    Private Sub log_LogWarning(ByVal message As String) Handles myTrace.abTraceWarning
        myLog.LogWarning(message)
    End Sub


    Private Sub MenuItemFile_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemFile.DropDownOpening
        MenuItemExportDatabaseAsCSV.Enabled = (myDataBase IsNot Nothing)
    End Sub

    Private Sub MenuItemExportDatabaseAsCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemExportDatabaseAsCSV.Click
        saveDataBaseToDisk("C:\Priretra\apc-ascii\db\a.csv")
    End Sub

    ''' <summary>
    ''' Returns True once the reader's drive is ready, asking the reader to switch to disk mode
    ''' first if needed; returns False when the user cancels or the form is closing.
    ''' </summary>
    Private Function waitForDrive() As Boolean
        If myReader.isDriveReady() Then
            Return True
        End If

        myReader.SwitchReaderToMsdMode()

        myLog.Log("waiting for drive...")
        ' Polls every 10 ms and pumps messages after each sleep so Esc and close requests can set
        ' bCancel or bClosing, which are checked after each pump.
        While Not myReader.isDriveReady()
            Thread.Sleep(10)
            myDoEvents()
            If bClosing Then
                Return False
            End If
            If bCancel Then
                If abTrace.IsLogLevelWarning() Then
                    myLog.LogWarning("cancelled by user")
                End If
                Return False
            End If
        End While

        myLog.Log("detected: " + myReader.GetDriveName())
        Return True
    End Function


    Private Sub MenuItemExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemExit.Click
        Me.Close()
    End Sub

    Private Sub MenuEdit_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEdit.DropDownOpening
        menuItemCopyToClipboardCSV.Enabled = (myDataBase IsNot Nothing)
    End Sub

    Private Sub menuItemCopyToClipboardCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuItemCopyToClipboardCSV.Click
        guiDisable()
        copyDataGridToClipboardCsv()
        guiEnable()
    End Sub

    Private Sub MenuItemEject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemEject.Click

        myLog.Clear()

        guiDisable()

        myReader.EjectReaderDrive()

        ' After the eject, a drive that still reports ready is logged as "failed".
        If abTrace.IsLogLevelInfo() Then abTrace.WriteLineInfo(If(myReader.isDriveReady(), "failed", "ok"))

        guiEnable()
    End Sub


    Private Sub MenuItemMultiDbMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemMultiDbMode.Click
        MenuItemMultiDbMode.Checked = Not MenuItemMultiDbMode.Checked
    End Sub

    Public Sub listDatabasesOnReader()

        myLog.Clear()

        bCancel = False

        If Not waitForDrive() Then
            Exit Sub
        End If

        Dim s As New System.Text.StringBuilder
        Try
            Dim databases() As KeyValuePair(Of String, Integer) = myReader.ListDatabasesOnReader()

            ' The loop runs 1-based for the on-screen number and indexes with j; entries whose Key
            ' is Nothing are skipped, so with three entries and the second empty the box shows
            ' "#1" and "#3".
            For i As Integer = 1 To databases.Length
                Dim j As Integer = i - 1
                If databases(j).Key IsNot Nothing Then
                    s.AppendLine(String.Format("#{0}: {1} ({2})", i, databases(j).Key, databases(j).Value))
                End If
            Next

            If s.Length > 0 Then
                MsgBox(s.ToString(), MsgBoxStyle.Information, "List of databases")
            Else
                MsgBox("no databases", MsgBoxStyle.Information, "List of databases")
            End If

        Catch ex As Exception
            show_exception(ex)
        End Try
    End Sub

    Private Sub MenuItemListDatabases_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemListDatabases.Click
        guiDisable()
        listDatabasesOnReader()
        guiEnable()
    End Sub

    ''' <summary>
    ''' Returns True when the caller may go on, with the chosen number in myDataBaseNumber; it
    ''' returns False only when the selection dialog is not confirmed with OK.
    ''' </summary>
    Public Function getDatabaseNumber(ByVal [text] As String, ByVal caption As String) As Boolean

        If Not MenuItemMultiDbMode.Checked Then
            ' Without Multi DB mode, no dialog is shown and the number is forced to 0.
            myDataBaseNumber = 0
            Return True
        End If

        Dim result As Boolean = False

        Dim myFrm As New FormSelectDb
        With myFrm
            .Text = [text]
            .Caption = caption
            .DatabaseNumber = myDataBaseNumber

            If .ShowDialog = DialogResult.OK Then
                myDataBaseNumber = .DatabaseNumber
                result = True
            End If
        End With

        Return result
    End Function

    Private Sub MenuItemEraseDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemEraseDatabase.Click

        ' The database number is chosen before the confirmation box, and the reader is touched
        ' only after both succeed.
        If Not getDatabaseNumber("Erase database on device", "Erase database") Then
            Exit Sub
        End If

        If MsgBox("Do you really want to erase the database in the reader?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        ' The menu is disabled around the operation so that FormClosing refuses to close while the
        ' drive wait or the erase runs.
        guiDisable()
        eraseDatabaseOnReader(myDataBaseNumber)
        guiEnable()
    End Sub

    Public Sub eraseDatabaseOnReader(ByVal dbNumber0 As Integer)

        myLog.Clear()

        bCancel = False

        If Not waitForDrive() Then
            Exit Sub
        End If

        Try
            myReader.EraseDataBaseOnReader(dbNumber0)
        Catch ex As Exception
            show_exception(ex)
        End Try

    End Sub

    Private Sub MenuItemDownloadDatabaseFromReader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDownloadDatabaseFromReader.Click

        If Not getDatabaseNumber("Download database from device", "Download database") Then
            Exit Sub
        End If

        guiDisable()
        ' The result is False both after an exception and after a cancelled wait, so either case
        ' leads to the failure message.
        Dim result As Boolean = downloadDatabaseFromReader(myDataBaseNumber)
        guiEnable()


        If Not result Then
            MsgBox("failed to download database", MsgBoxStyle.Critical)
        End If

    End Sub

    Private Sub MenuItemUploadDatabaseToReader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemUploadDatabaseToReader.Click

        If Not getDatabaseNumber("Upload database to device", "Upload database") Then
            Exit Sub
        End If

        guiDisable()
        uploadDatabaseToReader(myDataBaseNumber)
        guiEnable()

    End Sub

    Private Sub MenuItemSwitchReaderToDiskMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemSwitchReaderToDiskMode.Click
        myLog.Clear()

        guiDisable()

        myReader.SwitchReaderToMsdMode()

        guiEnable()
    End Sub

    ''' <summary>
    ''' Only the menu strip is switched; its Enabled state is also the busy flag that FormClosing
    ''' reads.
    ''' </summary>
    Private Sub SetGuiEnable(ByVal enable As Boolean)
        MenuStrip1.Enabled = enable
    End Sub

    Private Sub guiEnable()
        SetGuiEnable(True)
    End Sub


    Private Sub guiDisable()
        SetGuiEnable(False)
    End Sub

    Private Sub MenuReader_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuReader.DropDownOpening
        MenuItemUploadDatabaseToReader.Enabled = (myDataBase IsNot Nothing)
        ' Eject is offered only while the drive currently reports ready.
        MenuItemEject.Enabled = myReader.isDriveReady()
    End Sub

    Private Sub show_exception(ByVal ex As System.Exception)
        ' The message first goes through abTrace, whose error event puts it in the log pane, and
        ' then the full exception is handed to its own form.
        abTrace.WriteLineError(ex.Message)

        Dim myFrm As New Form_ShowException
        myFrm.Start(ex)
    End Sub

End Class
