Module modMain

    ''' <summary>
    ''' Windows Forms needs the single-threaded apartment.
    ''' </summary>
    <STAThread()> _
    Function Main(ByVal args As String()) As Integer
        Dim exitCode As Integer

        For Each argument As String In My.Application.CommandLineArgs
            ' The first argument that isOption accepts as "gui" starts the form and returns 0 once
            ' it closes; without one, command mode runs and its result becomes the exit code.
            If isOption(argument, "gui") Then
                System.Windows.Forms.Application.EnableVisualStyles()
                System.Windows.Forms.Application.Run(New Form1())
                Return 0
            End If
        Next

        exitCode = commandMode()

        Return exitCode

    End Function
End Module
