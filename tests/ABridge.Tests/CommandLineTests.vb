''' <summary>
''' The command line as its users run it: the built ABridge.exe under mono, in a temporary
''' folder, with the Win32 stand-ins on the library path that the test run was given.
''' </summary>
Public Class CommandLineTests

    ''' <summary>
    ''' Each test instance gets a new temporary folder. Every run uses it as the working directory,
    ''' so relative names such as out.txt resolve there and tests never see each other's files.
    ''' </summary>
    Private ReadOnly folder As String = NewFolder()

    ''' <summary>
    ''' Returns the exit code as the program's negative number; what it prints goes to output.
    ''' </summary>
    Private Function Run(ByVal arguments As String, Optional ByRef output As String = Nothing) As Integer
        ' The exe is taken from the test assembly's base directory, next to the test binaries.
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ABridge.exe")
        ' The exe path is quoted so that a base directory containing spaces stays one argument to
        ' mono. The arguments are appended exactly as the test wrote them.
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & arguments) With {
            .WorkingDirectory = folder, .UseShellExecute = False, .RedirectStandardOutput = True}
        Using program As Process = Process.Start(info)
            ' Output is read to the end before WaitForExit, so the child never blocks on a full
            ' output pipe.
            output = program.StandardOutput.ReadToEnd()
            program.WaitForExit()
            ' Only the low byte is kept and then read as signed. For example, an exit status of
            ' 236 becomes 236 - 256 = -20, the form the tests compare against.
            Dim code As Integer = program.ExitCode And &HFF
            Return If(code > 127, code - 256, code)
        End Using
    End Function

    ''' <summary>
    ''' The expected line is built from abApplication in the test process, so it follows whatever
    ''' version that assembly reports.
    ''' </summary>
    Private ReadOnly versionLine As String = "Priretra Bridge " & abApplication.Version().ToString() & vbNewLine

    Private Function ReadOut() As String
        Return File.ReadAllText(Path.Combine(folder, "out.txt"))
    End Function

    <Fact>
    Public Sub VersionGoesToTheOutputFile()
        Assert.Equal(0, Run("-v -o out.txt"))
        Assert.Equal(versionLine, ReadOut())
    End Sub

    <Fact>
    Public Sub OutputFileIsEmptiedFirstOrAppendedTo()
        WriteFile(folder, "out.txt", "before" & vbNewLine)
        ' ">> out.txt" appends to the existing file instead of emptying it, even when it comes
        ' before -v.
        Assert.Equal(0, Run(">> out.txt -v"))
        Assert.Equal("before" & vbNewLine & versionLine, ReadOut())

        Assert.Equal(0, Run("-v -o out.txt"))
        Assert.Equal(versionLine, ReadOut())

        ' The folder "missing" does not exist, so the output file cannot be created and the run
        ' ends with -21.
        Assert.Equal(-21, Run("-v -o missing/out.txt"))
    End Sub

    <Fact>
    Public Sub QuietUploadLoadsTheCsvThenFindsNoReaderDrive()
        Dim output As String = Nothing
        WriteFile(folder, "herd.csv", HerdCsv)
        Assert.Equal(-20, Run("-q -wdb herd.csv", output))
        Assert.Equal("error: reader drive not ready", output.Trim())
    End Sub

    <Fact>
    Public Sub DownloadFindsNoReaderDriveAndWritesNoFile()
        Dim output As String = Nothing
        Assert.Equal(-20, Run("-eidIL -eject -rdb3 herd.csv", output))
        Assert.Contains("executing command: -rdb3", output)
        Assert.Contains("error: reader drive not ready", output)
        Assert.False(File.Exists(Path.Combine(folder, "herd.csv")))
    End Sub

    <Fact>
    Public Sub UploadRefusesMissingOrInvalidCsv()
        Assert.Equal(-22, Run("-o out.txt -wdb missing.csv"))
        Assert.Contains("error: input file not found ""missing.csv""", ReadOut())

        WriteFile(folder, "one.csv", "EID" & vbCrLf & "1" & vbCrLf)
        ' This file exists, but its header has one field, which the loader refuses. The run gives
        ' -32 instead of the -22 returned for a missing file.
        Assert.Equal(-32, Run("-wdb one.csv"))
    End Sub

    <Fact>
    Public Sub ArgumentErrorsEndWithTheirCodes()
        Assert.Equal(-13, Run("-o out.txt -rdb"))
        Assert.Contains("warning: missing parameter (filename expected)", ReadOut())
        Assert.Equal(-12, Run("-rdb -wdb"))
        Assert.Equal(-11, Run("-o out.txt herd"))
        Assert.Contains("warning: unknown argument ""herd""", ReadOut())
    End Sub

End Class
