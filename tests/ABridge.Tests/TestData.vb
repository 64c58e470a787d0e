' The tests share static settings (trace level, EID format) and the window system.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The herd CSV the jobs load, with a row whose EID is empty, and temporary folders, one of
''' which stands in for the reader's drive.
''' </summary>
Friend Module TestData

    Friend Const HerdCsv As String =
        "EID,Name:10:E:S,Alarm::E:A,Weight:6:E:N:2" & vbCrLf &
        "982000123456789,Bella,-3,450" & vbCrLf &
        ",Nobody,1,1" & vbCrLf &
        "982000123456790,""Di """"D"""", Jr"",70000,512" & vbCrLf

    Friend Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "abridge-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Friend Function WriteFile(ByVal folder As String, ByVal name As String, ByVal text As String) As String
        Dim fileName As String = Path.Combine(folder, name)
        File.WriteAllText(fileName, text)
        Return fileName
    End Function

    Friend Function CsvLines(ByVal ParamArray lines() As String) As String
        Return String.Join(Environment.NewLine, lines)
    End Function

End Module
