Imports System.Runtime.InteropServices
Imports System.Windows.Forms.SendKeys
Imports System.IO
Imports System.Threading

Module modCommandMode

    ''' <summary>
    ''' Switches are written with a leading - or / and compared without it and without regard to
    ''' case, so -RDB2 and /rdb2 both select rdb2.
    ''' </summary>
    Private Const O_QUIET_MODE As String = "q"
    Private Const O_SHOW_VERSION As String = "v"
    Private Const O_OUTPUT_FILE As String = "o"
    Private Const O_COMMAND_EJECT As String = "eject"
    Private Const O_EID_FORMAT_ISO_LONG As String = "eidIL"
    Private Const O_EID_FORMAT_ASCII_15 As String = "eidA15"
    Private Const O_EID_FORMAT_SHORT_ASCII_15 As String = "eidSA15"
    Private Const O_EID_FORMAT_ASCII_16 As String = "eidA16"
    Private Const O_EID_FORMAT_SHORT_ASCII_16 As String = "eidSA16"
    Private Const O_EID_FORMAT_NLIS As String = "eidNLIS"
    Private Const O_EID_FORMAT_ISO24631 As String = "eid24631"
    Private Const O_EID_FORMAT_HEX As String = "eidHEX"
    Private Const O_READ_DATABASE As String = "rdb"
    Private Const O_READ_DATABASE_0 As String = "rdb0"
    Private Const O_READ_DATABASE_1 As String = "rdb1"
    Private Const O_READ_DATABASE_2 As String = "rdb2"
    Private Const O_READ_DATABASE_3 As String = "rdb3"
    Private Const O_READ_DATABASE_4 As String = "rdb4"
    Private Const O_READ_DATABASE_5 As String = "rdb5"
    Private Const O_READ_DATABASE_6 As String = "rdb6"
    Private Const O_READ_DATABASE_7 As String = "rdb7"
    Private Const O_READ_DATABASE_8 As String = "rdb8"
    Private Const O_READ_DATABASE_9 As String = "rdb9"
    Private Const O_WRITE_DATABASE As String = "wdb"
    Private Const O_WRITE_DATABASE_0 As String = "wdb0"
    Private Const O_WRITE_DATABASE_1 As String = "wdb1"
    Private Const O_WRITE_DATABASE_2 As String = "wdb2"
    Private Const O_WRITE_DATABASE_3 As String = "wdb3"
    Private Const O_WRITE_DATABASE_4 As String = "wdb4"
    Private Const O_WRITE_DATABASE_5 As String = "wdb5"
    Private Const O_WRITE_DATABASE_6 As String = "wdb6"
    Private Const O_WRITE_DATABASE_7 As String = "wdb7"
    Private Const O_WRITE_DATABASE_8 As String = "wdb8"
    Private Const O_WRITE_DATABASE_9 As String = "wdb9"

    ''' <summary>
    ''' isValidOption scans every group through allOptions. commandInterpreter tests eidOptions,
    ''' rdbOptions and wdbOptions as groups and the command switches one name at a time.
    ''' </summary>
    Private ReadOnly commandOptions() As String = _
        { _
        O_QUIET_MODE, _
        O_SHOW_VERSION, _
        O_OUTPUT_FILE, _
        O_COMMAND_EJECT _
        }

    ''' <summary>
    ''' These are matched in both passes of commandInterpreter. setEidFormat maps the A15/SA15 and
    ''' A16/SA16 spellings to the same two formats.
    ''' </summary>
    Private ReadOnly eidOptions() As String = _
        { _
        O_EID_FORMAT_ISO_LONG, _
        O_EID_FORMAT_ASCII_15, _
        O_EID_FORMAT_SHORT_ASCII_15, _
        O_EID_FORMAT_ASCII_16, _
        O_EID_FORMAT_SHORT_ASCII_16, _
        O_EID_FORMAT_NLIS, _
        O_EID_FORMAT_ISO24631, _
        O_EID_FORMAT_HEX _
        }

    ''' <summary>
    ''' The bare switch and its digit forms differ only in database number, which getDbNumber reads
    ''' from the switch text: rdb selects database 0 and rdb4 selects 4. wdbOptions follows the same
    ''' pattern.
    ''' </summary>
    Private ReadOnly rdbOptions() As String = _
        { _
        O_READ_DATABASE, _
        O_READ_DATABASE_0, _
        O_READ_DATABASE_1, _
        O_READ_DATABASE_2, _
        O_READ_DATABASE_3, _
        O_READ_DATABASE_4, _
        O_READ_DATABASE_5, _
        O_READ_DATABASE_6, _
        O_READ_DATABASE_7, _
        O_READ_DATABASE_8, _
        O_READ_DATABASE_9 _
        }

    Private ReadOnly wdbOptions() As String = _
        { _
        O_WRITE_DATABASE, _
        O_WRITE_DATABASE_0, _
        O_WRITE_DATABASE_1, _
        O_WRITE_DATABASE_2, _
        O_WRITE_DATABASE_3, _
        O_WRITE_DATABASE_4, _
        O_WRITE_DATABASE_5, _
        O_WRITE_DATABASE_6, _
        O_WRITE_DATABASE_7, _
        O_WRITE_DATABASE_8, _
        O_WRITE_DATABASE_9 _
        }

    ''' <summary>
    ''' ral and wal switches are listed only in these arrays and allOptions, so isValidOption
    ''' refuses them as filenames. commandInterpreter's second pass has no case for them, so they
    ''' end processing with -11.
    ''' </summary>
    Private ReadOnly ralOptions() As String = _
        { _
        "ral", _
        "ral0", _
        "ral1", _
        "ral2", _
        "ral3", _
        "ral4", _
        "ral5", _
        "ral6", _
        "ral7", _
        "ral8", _
        "ral9" _
        }

    Private ReadOnly walOptions() As String = _
        { _
        "wal", _
        "wal0", _
        "wal1", _
        "wal2", _
        "wal3", _
        "wal4", _
        "wal5", _
        "wal6", _
        "wal7", _
        "wal8", _
        "wal9" _
        }

    ''' <summary>
    ''' Scanned by isValidOption. A switch missing from every group here would be accepted as the
    ''' filename after rdb or wdb.
    ''' </summary>
    Private ReadOnly allOptions()() As String = _
        { _
        commandOptions, _
        eidOptions, _
        rdbOptions, _
        wdbOptions, _
        ralOptions, _
        walOptions _
        }

    Private bRedirect As Boolean = False
    Private fileRedirect As String = ""
    Private dbNumberDefault As Integer = 0
    ''' <summary>
    ''' Written by getWorkFileName on success and read right afterwards by the readDb or writeDb
    ''' wrapper. On failure it keeps its previous value.
    ''' </summary>
    Private workFileName As String = ""
    ''' <summary>
    ''' Set for each argument in both loops and read by showInfoExecuting for its log line.
    ''' </summary>
    Private strCurrentArgument As String = ""
    ''' <summary>
    ''' Set in the first pass and acted on only after commandInterpreter returns, so ejection
    ''' follows all reads and writes whatever their result.
    ''' </summary>
    Private bEjectDrive As Boolean = False
    ''' <summary>
    ''' Set in the first pass. The version line is written after all first-pass settings, so it goes
    ''' to a file given with -o, &gt; or &gt;&gt;.
    ''' </summary>
    Private bShowVersion As Boolean = False

    ' -- to open the console
    Public Declare Function AttachConsole Lib "kernel32.dll" (ByVal dwProcessId As Integer) As Boolean

    ' -- to close the console
    Public Declare Function FreeConsole Lib "kernel32.dll" () As Boolean


    ''' <summary>
    ''' Attaches to the parent process console (-1 is ATTACH_PARENT_PROCESS) so trace output reaches
    ''' the shell, runs the interpreter and returns its code. The console is detached only if the
    ''' attach succeeded.
    ''' </summary>
    Public Function commandMode() As Integer

        modGlobal.bCommandMode = True

        Dim consoleAttached As Boolean = AttachConsole(-1)

        ' Verbose level 4 is set before parsing so that -q, handled in the first pass, can lower
        ' it to 2.
        abTrace.abTraceLevel = 4

        commandMode = commandInterpreter()

        If consoleAttached Then
            ' SendWait presses Enter in the active window and waits for it to be handled. This
            ' happens only when a console was attached, just before detaching.
            SendWait("{ENTER}")
            FreeConsole()
        End If

        ' Runs even when commandInterpreter returned an error code, and also after the no-argument
        ' syntax dialog.
        If bEjectDrive Then ejectDrive()

    End Function

    ''' <summary>
    ''' Makes two passes over the arguments. The first applies settings wherever they appear: EID
    ''' format, eject, quiet, version and output redirection. The second runs rdb and wdb commands
    ''' left to right and stops at the first non-zero code, which it returns; 0 means every command
    ''' succeeded.
    ''' </summary>
    Public Function commandInterpreter() As Integer
        Dim currentRetCode As Integer
        Dim currentIndex As Integer = 0
        Dim showSyntaxForm As FormShowSyntax

        ' With no arguments, a modal syntax dialog is shown and -10 is returned without any other
        ' processing.
        If My.Application.CommandLineArgs.Count = 0 Then
            showSyntaxForm = New FormShowSyntax
            showSyntaxForm.ShowDialog()
            commandInterpreter = ERR_CODE.NO_ARGUMENTS
            Exit Function
        End If

        ' -- for all arguments
        For currentIndex = 0 To My.Application.CommandLineArgs.Count - 1
            ' -- remember current argument
            strCurrentArgument = My.Application.CommandLineArgs.Item(currentIndex)

            Select Case True
                Case isOption(strCurrentArgument, eidOptions)
                    setEidFormat(strCurrentArgument)

                Case isOption(strCurrentArgument, O_COMMAND_EJECT)
                    bEjectDrive = True

                Case isOption(strCurrentArgument, O_QUIET_MODE)
                    abTrace.abTraceLevel = 2

                Case isOption(strCurrentArgument, O_SHOW_VERSION)
                    bShowVersion = True

                Case isOption(strCurrentArgument, O_OUTPUT_FILE)
                    ' Each redirection overwrites currentRetCode, so the check after this loop
                    ' sees the code of the last redirection argument. The ERR_CODE value is
                    ' converted to its integer.
                    currentRetCode = setRedirection(currentIndex, False)

                ' > and >> are matched literally, without a - or / prefix, and the next argument
                ' is taken as the target file.
                Case strCurrentArgument = ">"
                    currentRetCode = setRedirection(currentIndex, False)

                Case strCurrentArgument = ">>"
                    currentRetCode = setRedirection(currentIndex, True)

            End Select

        Next

        If bShowVersion Then cout.WriteLine(appVersionString())

        ' -- if failed, quit
        If currentRetCode <> 0 Then
            commandInterpreter = currentRetCode
            Exit Function
        End If

        ' -- reset current index
        currentIndex = 0

        ' -- for all arguments
        Do While currentIndex < My.Application.CommandLineArgs.Count

            ' If a case leaves currentIndex unchanged while returning 0, the check at the end of
            ' the loop moves it on by one, so the loop always advances.
            Dim backupIndex As Integer = currentIndex

            ' -- remember current argument
            strCurrentArgument = My.Application.CommandLineArgs.Item(currentIndex)

            Select Case True
                Case isOption(strCurrentArgument, eidOptions)
                    ' -- already handled
                    currentIndex += 1

                Case isOption(strCurrentArgument, O_COMMAND_EJECT)
                    ' -- already handled
                    currentIndex += 1

                Case isOption(strCurrentArgument, O_QUIET_MODE)
                    currentIndex += 1

                Case isOption(strCurrentArgument, O_SHOW_VERSION)
                    currentIndex += 1

                ' Skips the switch and its filename. A missing filename was already reported by
                ' the first pass, which returned before this loop.
                Case isOption(strCurrentArgument, O_OUTPUT_FILE), _
                    strCurrentArgument = ">", _
                    strCurrentArgument = ">>"
                    ' -- already handled
                    currentIndex += 2

                Case isOption(strCurrentArgument, wdbOptions)
                    showInfoExecuting()
                    ' writeDb takes currentIndex ByRef and, on success only, moves it 2 ahead,
                    ' past the switch and its filename.
                    currentRetCode = writeDb(currentIndex)

                Case isOption(strCurrentArgument, rdbOptions)
                    showInfoExecuting()
                    currentRetCode = readDb(currentIndex)

                Case Else
                    ' Any argument not matched above stops processing with -11. This includes a
                    ' plain word not consumed as a filename and the ral and wal switches.
                    abTrace.WriteLineWarning("unknown argument ""{0}""", strCurrentArgument)
                    currentRetCode = ERR_CODE.UNKNOWN_PARAMETER

            End Select

            ' -- remember first error code
            If currentRetCode <> 0 Then
                ' -- return on error
                Exit Do
            End If

            ' -- if index has not been increased then increase it now
            If currentIndex = backupIndex Then currentIndex += 1

        Loop

        commandInterpreter = currentRetCode

    End Function

    Private Sub showInfoExecuting()
        abTrace.WriteLineInfo("executing command: " & strCurrentArgument)
    End Sub

    ''' <summary>
    ''' The first pass calls this for each EID switch in order, so the last one on the command line
    ''' wins. An unrecognised switch leaves the format unchanged.
    ''' </summary>
    Private Sub setEidFormat(ByVal strOption As String)

        Select Case True
            Case isOption(strOption, O_EID_FORMAT_ISO_LONG)
                abApplication.EidFormat = abApplication.enumEIDFormat.ISO_long
            Case isOption(strOption, O_EID_FORMAT_ASCII_15), isOption(strOption, O_EID_FORMAT_SHORT_ASCII_15)
                abApplication.EidFormat = abApplication.enumEIDFormat.ShortASCII15
            Case isOption(strOption, O_EID_FORMAT_ASCII_16), isOption(strOption, O_EID_FORMAT_SHORT_ASCII_16)
                abApplication.EidFormat = abApplication.enumEIDFormat.ShortASCII16
            Case isOption(strOption, O_EID_FORMAT_NLIS)
                abApplication.EidFormat = abApplication.enumEIDFormat.NLIS
            Case isOption(strOption, O_EID_FORMAT_ISO24631)
                abApplication.EidFormat = abApplication.enumEIDFormat.ISO24631
            Case isOption(strOption, O_EID_FORMAT_HEX)
                abApplication.EidFormat = abApplication.enumEIDFormat.Hex
            Case Else
                ' -- nothing to do 
        End Select

    End Sub

    ''' <summary>
    ''' Stores the argument after optionIndex in workFileName, takes the database number from the
    ''' switch text, and calls the two-argument overload. optionIndex is advanced by 2 only on
    ''' success.
    ''' </summary>
    Private Function writeDb(ByRef optionIndex As Integer) As Integer
        Dim dbnumber As Integer
        Dim retCode As Integer

        ' -- get file to read from
        retCode = getWorkFileName(optionIndex)
        If retCode <> 0 Then
            ' -- no file name
            Return retCode
        End If

        ' -- get database
        dbnumber = getDbNumber(optionIndex)

        ' -- write database
        retCode = writeDb(dbnumber, workFileName)
        If retCode <> 0 Then
            ' return on error
            Return retCode
        End If

        ' -- avoid inspection of filename
        optionIndex += 2

        Return 0

    End Function

    ''' <summary>
    ''' Uploads a CSV file as database dbnumber. Return codes: -13 empty name, -22 file missing, -32
    ''' InvalidDataException while loading, -23 other load error, -20 drive not ready, -26 upload
    ''' error, 0 success. The file is loaded before the reader is touched.
    ''' </summary>
    Public Function writeDb(ByVal dbnumber As Integer, ByVal fileCSV As String) As Integer
        ' -- writes database from csv 
        Dim myDatabase As abDataBase
        Dim i As Integer

        ' -- file to read from
        If fileCSV.Length < 1 Then
            abTrace.WriteLineWarning("missing parameter (expected filename)")
            Return ERR_CODE.MISSING_PARAMETER
        End If

        ' -- does file exist
        If Not File.Exists(fileCSV) Then
            abTrace.WriteLineError("input file not found ""{0}""", fileCSV)
            Return ERR_CODE.FILE_NOT_FOUND
        End If

        ' -- read database
        Try
            abTrace.WriteLineInfo("importing file ""{0}""", fileCSV)
            myDatabase = abDataBase.LoadDataBaseFromCSV(fileCSV)
        Catch ex As InvalidDataException
            abTrace.WriteLineError(ex.Message)
            Return ERR_CODE.INVALID_DATA
        Catch ex As Exception
            abTrace.WriteLineError(ex.Message)
            Return ERR_CODE.FAILED_TO_READ_FILE
        End Try

        Try
            ' -- create reader object
            Dim myReader As New abReader()

            ' -- if not ready
            If Not myReader.isDriveReady Then
                ' -- switch reader use, 
                If myReader.SwitchReaderToMsdMode Then
                    ' -- wait at most 5000 ms
                    For i = 1 To 50
                        ' Polls every 100 ms, at most 50 times (about 5 s), and leaves as soon as
                        ' the drive is ready. If SwitchReaderToMsdMode returned False, there is no
                        ' wait.
                        Thread.Sleep(100)
                        If myReader.isDriveReady Then
                            Exit For
                        End If
                    Next i
                End If
            End If

            ' Checked again whether or not a switch or wait took place, so a drive that is still
            ' not ready gives -20.
            If Not myReader.isDriveReady Then
                abTrace.WriteLineError("reader drive not ready")
                Return ERR_CODE.DRIVE_NOT_FOUND
            End If

            ' -- write database to reader
            myReader.WriteDataBaseToReader(dbnumber, myDatabase)

        Catch ex As Exception
            ' Any exception while creating the reader, switching or writing maps to -26.
            abTrace.WriteLineError(ex.Message)
            Return ERR_CODE.FAILED_TO_WRITE_FILE
        End Try

        abTrace.WriteLineInfo("database uploaded successfully")

        Return 0

    End Function

    ''' <summary>
    ''' Works like the writeDb wrapper: on success optionIndex moves past the switch and its output
    ''' filename.
    ''' </summary>
    Private Function readDb(ByRef optionIndex As Integer) As Integer
        Dim dbnumber As Integer
        Dim retCode As Integer

        ' -- get filename to write to
        retCode = getWorkFileName(optionIndex)
        If retCode <> 0 Then
            ' -- no file name
            Return retCode
        End If

        ' -- read database
        dbnumber = getDbNumber(optionIndex)

        ' -- write database
        retCode = readDb(dbnumber, workFileName)
        If retCode <> 0 Then
            ' return on error
            Return retCode
        End If

        ' -- avoid inspection of filename
        optionIndex += 2

        Return 0

    End Function

    ''' <summary>
    ''' Downloads database dbnumber into a CSV file. Return codes: -20 drive not ready, -31
    ''' CrcException, -22 FileNotFoundException, -23 other read error, -26 save failure, 0 success.
    ''' The file is written only after a complete read, so a failed read leaves any existing file
    ''' unchanged.
    ''' </summary>
    Public Function readDb(ByVal dbnumber As Integer, ByVal fileCSV As String) As Integer
        Dim myDatabase As abDataBase

        Try
            ' -- create reader object
            Dim myReader As New abReader()

            ' -- if not ready
            If Not myReader.isDriveReady Then
                ' -- switch reader use, 
                If myReader.SwitchReaderToMsdMode Then
                    ' -- wait at most 5000 ms
                    For i = 1 To 50
                        Thread.Sleep(100)
                        If myReader.isDriveReady Then
                            Exit For
                        End If
                    Next i
                End If
            End If

            If Not myReader.isDriveReady Then
                abTrace.WriteLineError("reader drive not ready")
                Return ERR_CODE.DRIVE_NOT_FOUND
            End If

            ' -- read database from reader
            myDatabase = myReader.ReadDataBaseFromReader(dbnumber)

        Catch ex As modException.CrcException
            ' -- CRC error
            abTrace.WriteLineError(ex.Message)
            ' CrcException is caught ahead of the general handler so CRC failures get their own
            ' code.
            Return ERR_CODE.CRC_FAILURE

        Catch ex As FileNotFoundException
            ' -- file not found (should not happen)
            abTrace.WriteLineError(ex.Message)
            Return ERR_CODE.FILE_NOT_FOUND

        Catch ex As Exception
            ' -- other error
            abTrace.WriteLineError(ex.Message)
            Return ERR_CODE.FAILED_TO_READ_FILE

        End Try

        ' -- save database to .csv file
        Try
            abTrace.WriteLineInfo("exporting file ""{0}""", fileCSV)
            ' Any exception from SaveCSV, such as a missing folder or a locked file, returns -26.
            myDatabase.SaveCSV(fileCSV)

        Catch ex As Exception
            abTrace.WriteLineError(ex.Message)
            Return ERR_CODE.FAILED_TO_WRITE_FILE

        End Try

        abTrace.WriteLineInfo("database downloaded successfully")

        Return 0

    End Function

    ''' <summary>
    ''' optionIndex is ByVal here, so the +2 below is not seen by the caller. On success the
    ''' function returns the Integer default, 0.
    ''' </summary>
    Private Function writeAl(ByVal optionIndex As Integer) As Integer
        Dim ret As Integer

        ' -- file to read from
        ret = getWorkFileName(optionIndex)
        If ret <> 0 Then Return ret

        ' -- avoid inspection of filename
        optionIndex += 2

    End Function

    ''' <summary>
    ''' Returns getWorkFileName's code through the function name. On success the ByRef optionIndex
    ''' is advanced by 2 for the caller.
    ''' </summary>
    Private Function readAl(ByRef optionIndex As Integer) As Integer

        ' -- file to write to
        readAl = getWorkFileName(optionIndex)
        If readAl <> 0 Then Exit Function

        ' -- avoid inspection of filename
        optionIndex += 2

    End Function

    ''' <summary>
    ''' An option needs a leading - or /, and the rest must equal the name whole, ignoring case. For
    ''' example, /RDB3 matches rdb3, but -rdb3x and plain rdb3 do not. An empty string fails the
    ''' Like test and gives False.
    ''' </summary>
    Friend Function isOption( _
        ByVal optionToCheck As String, _
        ByVal optionToCompare As String _
        ) As Boolean
        ' -- checks if given option is a particular option

        If optionToCheck Like "[-/]*" Then
            Return (StrComp(optionToCheck.Substring(1), optionToCompare, CompareMethod.Text) = 0)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' True as soon as any entry matches. An empty array gives False.
    ''' </summary>
    Friend Function isOption( _
        ByVal optionToCheck As String, _
        ByVal optionsToCompare() As String _
        ) As Boolean
        ' -- checks if provided argument is an option 

        For Each optionToCompare In optionsToCompare
            If isOption(optionToCheck, optionToCompare) Then
                Return True
            End If
        Next optionToCompare

        Return False

    End Function

    ''' <summary>
    ''' getWorkFileName uses this to refuse known switches as filenames. A string starting with - or
    ''' / that is not a known option still passes as a filename.
    ''' </summary>
    Friend Function isValidOption( _
        ByVal optionToCheck As String _
        ) As Boolean
        ' -- checks if provided argument is a valid option

        Dim i As Integer

        For i = 0 To UBound(allOptions)
            If isOption(optionToCheck, allOptions(i)) Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Takes character index 4 of the switch as the database digit, counting the prefix. For -rdb7
    ''' the characters are -, r, d, b, 7, giving 7; -rdb has length 4 and gives 0.
    ''' </summary>
    Private Function getDbNumber(ByVal optionIndex As Integer) As Integer
        Dim dbNumberString As String
        Dim retValue As Integer = 0

        ' -- get database number
        dbNumberString = My.Application.CommandLineArgs.Item(optionIndex)
        If dbNumberString.Length > 4 Then
            retValue = CInt(dbNumberString.Substring(4, 1))
        End If

        Return retValue

    End Function

    ''' <summary>
    ''' Returns -13 when no argument follows optionIndex and -12 when the next argument is a known
    ''' option. Otherwise it stores the argument in workFileName and returns 0.
    ''' </summary>
    Private Function getWorkFileName(ByVal optionIndex As Integer) As Integer
        ' -- get valid filename if provided
        ' -- otherwise return error code

        ' -- next index 
        Dim nextIndex As Integer = optionIndex + 1
        Dim fileNameString As String

        ' -- in range ?
        If nextIndex >= My.Application.CommandLineArgs.Count Then
            abTrace.WriteLineWarning("missing parameter (filename expected)")
            Return ERR_CODE.MISSING_PARAMETER
        End If

        ' -- get filename, must not be an option
        fileNameString = My.Application.CommandLineArgs.Item(nextIndex)
        If isValidOption(fileNameString) Then
            abTrace.WriteLineWarning("invalid parameter: """ & fileNameString & """ (expected filename)")
            Return ERR_CODE.INVALID_PARAMETER
        End If

        workFileName = fileNameString

        Return 0

    End Function

    ''' <summary>
    ''' The eject is attempted only when the reader's drive is ready; otherwise nothing happens.
    ''' </summary>
    Private Sub ejectDrive()
        Dim myReader As New abReader()

        If myReader.isDriveReady Then
            ' -- reader operation drive
            myReader.EjectReaderDrive()
        End If
    End Sub

    ''' <summary>
    ''' Makes the argument after optionIndex the cout target. It fails when optionIndex is the last
    ''' index; with 3 arguments, an option at index 2 has no filename. A name without a folder skips
    ''' the directory test. Unless appending, the file is emptied now, so output starts from an
    ''' empty file.
    ''' </summary>
    Private Function _setRedirection( _
            ByVal optionIndex As Integer, _
            ByVal append As Boolean _
            ) As ERR_CODE
        ' -- sets redirection pipe to cout from given options at optionIndex
        Dim fileName As String
        Dim dirName As String

        ' -- test if filename exists
        If optionIndex >= My.Application.CommandLineArgs.Count - 1 Then
            abTrace.WriteLineWarning("missing parameter (expected filename)")
            Return ERR_CODE.MISSING_PARAMETER
        End If

        ' -- get file name and path
        fileName = My.Application.CommandLineArgs.Item(optionIndex + 1)
        dirName = Path.GetDirectoryName(fileName)

        ' -- is there a path given ?
        If Not String.IsNullOrEmpty(dirName) Then
            ' -- yes, does it exist ?
            If Not Directory.Exists(dirName) Then
                abTrace.WriteLineWarning("path not found ""{0}""", dirName)
                Return ERR_CODE.PATH_NOT_FOUND
            End If
        End If

        ' Set before the file is emptied. If WriteAllText then throws, cout already names the file
        ' and the wrapper returns REDIRECTION_FAILED.
        cout.Filename = fileName

        ' -- delete document at first redirection (if exists)
        If Not append Then My.Computer.FileSystem.WriteAllText(fileName, "", False)

        Return ERR_CODE.OK

    End Function

    ''' <summary>
    ''' Logs any exception from _setRedirection, such as invalid path characters or denied access,
    ''' and returns REDIRECTION_FAILED instead of letting it propagate.
    ''' </summary>
    Private Function setRedirection( _
        ByVal optionIndex As Integer, _
        ByVal append As Boolean _
        ) As ERR_CODE
        ' -- wrapper around _setRedirection

        setRedirection = ERR_CODE.OK

        ' -- try/catch block
        Try
            setRedirection = _setRedirection(optionIndex, append)
        Catch ex As Exception
            abTrace.WriteLineError(ex.Message)
            Return ERR_CODE.REDIRECTION_FAILED
        End Try

    End Function


End Module
