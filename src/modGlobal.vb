''' <summary>
''' Holds program-wide shared state: the application name, a log object, and Boolean flags any code
''' can read or set.
''' </summary>
Module modGlobal

    Public Const APPNAME As String = "Priretra Bridge"
    Public myLog As CLog

    Public bCancel As Boolean
    Public bClosing As Boolean
    Public bCommandMode As Boolean

    Function appVersionString() As String
        With My.Application.Info.Version
            Return String.Format("{0} {1}.{2}.{3}.{4}", APPNAME, .Major, .Minor, .Build, .Revision)
        End With
    End Function

End Module
