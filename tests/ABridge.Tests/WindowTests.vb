' Runs the main window and dialogs inside the test process. Each test creates the form, clicks
' menu items with PerformClick, and lets RunAsUser answer any modal dialog from a timer. A drive
' wait is detected from the disabled menu strip and the log text, and ended by PressEscape, which
' calls the protected OnKeyDown through reflection. Reflection also reads the text of Mono's
' message box. ShowMainWindow clears the shared bClosing flag before each new window.
Imports System.Reflection

''' <summary>
''' The main window and the dialogs, shown under the display the test run is given.
''' </summary>
Public Class WindowTests

    ''' <summary>
    ''' Runs action while a timer plays the user: each modal window that opens is handed once to
    ''' answer and closed with the result it returns; whileWaiting runs on each other tick.
    ''' </summary>
    Private Function RunAsUser(ByVal action As Action, ByVal answer As Func(Of Form, DialogResult),
                               Optional ByVal whileWaiting As Action = Nothing) As List(Of Form)
        Dim dialogs As New List(Of Form)
        ' A Windows Forms timer ticks on the UI thread through the message loop, so it keeps
        ' firing while action is blocked inside a modal dialog's loop. Disposing it when action
        ' returns stops the ticks.
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    ' Picks the first modal form that has not been handed out yet, so a dialog
                    ' that stays open for a few ticks is answered only once.
                    Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(
                        Function(f) f.Modal AndAlso Not dialogs.Contains(f))
                    If dialog IsNot Nothing Then
                        dialogs.Add(dialog)
                        ' Setting DialogResult on a modal form closes it, and ShowDialog returns
                        ' that value to the code that opened it.
                        dialog.DialogResult = answer(dialog)
                    ElseIf whileWaiting IsNot Nothing Then
                        whileWaiting()
                    End If
                End Sub
            timer.Start()
            action()
        End Using
        Return dialogs
    End Function

    Private Shared Sub PressEscape(ByVal form As Form)
        ' OnKeyDown is protected, so it is reached through reflection. This runs the form's own
        ' key handling for Esc without a real keyboard event.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(form, New Object() {New KeyEventArgs(Keys.Escape)})
    End Sub

    Private Shared Function ShowMainWindow() As Form1
        ' The shared flag is cleared before each new window is created.
        bClosing = False
        Dim form As New Form1()
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub MainWindowShowsVersionAndHidesOptionsAndList()
        Using form As Form1 = ShowMainWindow()
            Assert.Equal("ABridge 1.00", form.Text)
            Assert.False(form.MenuOptions.Available)
            Assert.False(form.MenuItemListDatabases.Available)
        End Using
    End Sub

    <Fact>
    Public Sub ReaderMenuOffersEjectOnlyWithDriveAndUploadOnlyWithDatabase()
        Using form As Form1 = ShowMainWindow()
            form.MenuReader.ShowDropDown()
            ' Both states are checked after the drop-down opens. There is no reader drive and no
            ' database loaded, so both items are disabled.
            Assert.False(form.MenuItemEject.Enabled)
            Assert.False(form.MenuItemUploadDatabaseToReader.Enabled)
            form.MenuReader.HideDropDown()
        End Using
    End Sub

    Private Shared Function WaitingForDrive(ByVal form As Form1) As Boolean
        ' The log keeps "waiting for drive..." after a cancel, so the "cancelled by user" check
        ' stops later ticks from counting a wait that has already ended.
        Return Not form.MenuStrip1.Enabled AndAlso form.RichTextBox1.Text.Contains("waiting for drive...") AndAlso
            Not form.RichTextBox1.Text.Contains("cancelled by user")
    End Function

    <Fact>
    Public Sub DownloadWaitsForDriveUntilEscapeOrACloseThatIsRefused()
        Dim form As Form1 = ShowMainWindow()
        ' PerformClick runs the menu handler synchronously, so RunAsUser's action returns only
        ' when the download handler ends.
        Dim download As Action = Sub() form.MenuItemDownloadDatabaseFromReader.PerformClick()

        ' Esc alone ends the wait; a close request after 2 s would end it too, and fail the test.
        Dim ticksWaiting As Integer = 0
        ' The single dialog before the wait is answered OK. At the end, ticksWaiting is 1, which
        ' shows that the Esc pressed on the first waiting tick ended the wait by the next check.
        Dim dialogs As List(Of Form) = RunAsUser(download, Function(dialog) DialogResult.OK,
            Sub()
                If Not WaitingForDrive(form) Then Return
                ticksWaiting += 1
                If ticksWaiting = 1 Then PressEscape(form)
                If ticksWaiting = 40 Then form.Close()
            End Sub)
        Assert.Equal(1, ticksWaiting)
        Assert.Contains("cancelled by user", form.RichTextBox1.Text)
        Assert.Single(dialogs)

        Dim closeRefused As Boolean = False
        ' The second run sends a close request during the wait. The form is still not disposed
        ' right after Close, which shows the close was refused, and the wait then ends as
        ' cancelled.
        RunAsUser(download, Function(dialog) DialogResult.OK,
            Sub()
                If Not WaitingForDrive(form) OrElse closeRefused Then Return
                form.Close()
                closeRefused = Not form.IsDisposed
            End Sub)
        Assert.True(closeRefused)
        Assert.Contains("cancelled by user", form.RichTextBox1.Text)

        ' Exit is accepted once nothing is waiting, and it disposes the form.
        form.MenuItemExit.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub EraseAndListWaitForDriveAfterAnEarlierEscape()
        Using form As Form1 = ShowMainWindow()
            ' The list item is hidden by default, as the first test shows, so it is made available
            ' before it is clicked.
            form.MenuItemListDatabases.Available = True
            For Each item As ToolStripMenuItem In {form.MenuItemEraseDatabase, form.MenuItemListDatabases}
                ' An Esc pressed while nothing waits leaves bCancel set for the next wait.
                PressEscape(form)
                Dim ticksWaiting As Integer = 0
                RunAsUser(Sub() item.PerformClick(), Function(dialog) DialogResult.Yes,
                    Sub()
                        If Not WaitingForDrive(form) Then Return
                        ticksWaiting += 1
                        If ticksWaiting = 2 Then PressEscape(form)
                    End Sub)
                ' Exactly two waiting ticks: the wait is still running at the first check and ends
                ' at the Esc pressed on the second.
                Assert.Equal(2, ticksWaiting)
                Assert.Contains("cancelled by user", form.RichTextBox1.Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub EraseAsksFirstAndMultiDbModeAsksForTheNumber()
        Using form As Form1 = ShowMainWindow()
            Dim dialogs As List(Of Form) = RunAsUser(
                Sub() form.MenuItemEraseDatabase.PerformClick(), Function(dialog) DialogResult.No)
            Assert.Single(dialogs)
            Assert.DoesNotContain("waiting for drive...", form.RichTextBox1.Text)

            ' In multi-database mode the first dialog is the database selector, and Cancel on it
            ' ends the erase.
            form.MenuItemMultiDbMode.PerformClick()
            dialogs = RunAsUser(Sub() form.MenuItemEraseDatabase.PerformClick(), Function(dialog) DialogResult.Cancel)
            Assert.IsType(Of FormSelectDb)(Assert.Single(dialogs))
        End Using
    End Sub

    <Fact>
    Public Sub ImportedDatabaseShowsInTheGridAndCopiesAsItsCsv()
        ' The last row is short: its alarm and weight cells hold DBNull.
        Dim herd As abDataBase = abDataBase.LoadDataBaseFromCSV(WriteFile(NewFolder(), "herd.csv", HerdCsv & "982000123456791,Short"))
        Using form As Form1 = ShowMainWindow()
            form.UcDataTable1.DataBase = herd
            ' The count of 4 includes the row without EID and the short row.
            Assert.Equal("herd - 4 datasets", form.UcDataTable1.LabelStatus.Text)
            ' Both sides go through comma-separated CSV conversion, so every grid cell must match
            ' its table cell, DBNull cells included.
            Assert.Equal(DataBaseToCsv(herd, ","), DataGridToCsv(form.UcDataTable1.DataGridView1, ","))
        End Using
    End Sub

    <Fact>
    Public Sub SyntaxDialogListsEveryOption()
        Using syntax As New FormShowSyntax()
            syntax.Show()
            ' The option name is taken as the text before the first space or tab on each line.
            Dim options = syntax.RichTextBox1.Lines.Select(Function(line) line.Split(" "c, vbTab(0))(0))
            For Each name As String In {"-rdb", "-wdb", "-eid24631", "-eidA15", "-eidA16", "-eidHEX", "-eidIL",
                                        "-eidNLIS", "-eject", "-q", "-v", "-o", "-gui"}
                Assert.Contains(name, options)
            Next
            Assert.Equal(appVersionString(), syntax.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SelectDbPreselectsItsNumberAndReturnsTheChosenOne()
        Using selectDb As New FormSelectDb With {.DatabaseNumber = 4}
            selectDb.Show()
            ' The property equals the combo index and the shown text is one higher. DatabaseNumber
            ' 4 shows as "5", and choosing index 6 (text "7") returns 6.
            Assert.Equal("5", selectDb.ComboBoxDbNumber.Text)
            selectDb.ComboBoxDbNumber.SelectedIndex = 6
            selectDb.OK_Button.PerformClick()
            Assert.Equal(DialogResult.OK, selectDb.DialogResult)
            Assert.Equal(6, selectDb.DatabaseNumber)
        End Using
    End Sub

    <Fact>
    Public Sub ExceptionWindowShowsMessageAndDetails()
        Dim shown As String = Nothing
        ' Start shows the window modally. The answer function reads the message button and the
        ' details box before closing it.
        RunAsUser(Sub() Call New Form_ShowException().Start(New InvalidOperationException("card full")),
                  Function(dialog)
                      Dim exceptionForm As Form_ShowException = CType(dialog, Form_ShowException)
                      shown = exceptionForm.ButtonMessage.Text & "|" & exceptionForm.TextBoxDetails.Text
                      Return DialogResult.OK
                  End Function)
        Assert.StartsWith("card full|System.InvalidOperationException: card full", shown)

        ' The message box of the details: Mono draws its text and keeps it in msgbox_text.
        RunAsUser(Sub() show_exception_ex(New InvalidOperationException("card full")),
                  Function(dialog)
                      shown = CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
                      Return DialogResult.OK
                  End Function)
        Assert.StartsWith("System.InvalidOperationException: card full", shown)
    End Sub

    <Fact>
    Public Sub LogWithoutBoxDoesNothing()
        ' The test passes if Log on a CLog built with Nothing raises no exception.
        Call New CLog(Nothing).Log("nowhere")
    End Sub

    <Fact>
    Public Sub MessageRecordOfThePumpHasTheNativeSize()
        ' The structure must match the native layout. On 64-bit: hwnd 8, message 4 plus 4 padding,
        ' wParam 8, lParam 8, time 4 and pt 8 give 44, padded to 48. On 32-bit: 4+4+4+4+4+8 gives
        ' 28.
        Assert.Equal(If(IntPtr.Size = 8, 48, 28), Runtime.InteropServices.Marshal.SizeOf(GetType(modAPI.MSG)))
    End Sub

End Class
