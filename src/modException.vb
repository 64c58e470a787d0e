Module modException

    ''' <summary>
    ''' This type only forwards the message and inner exception to Exception.
    ''' </summary>
    <Serializable()> _
    Public Class ProblemException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        ' A constructor is needed for serialization when an
        ' exception propagates from a remoting server to the client. 
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                       ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <exception cref="CrcException">CrcException is thrown when a CRC error occurs</exception>
    <Serializable()> _
    Public Class CrcException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        ' A constructor is needed for serialization when an
        ' exception propagates from a remoting server to the client. 
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                       ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <exception cref="FileEmptyException">FileFmptyException is thrown when a file is read but is empty</exception>
    <Serializable()> _
    Public Class FileEmptyException
        Inherits System.IO.FileNotFoundException

        ''' <summary>
        ''' Because this class derives from FileNotFoundException, a handler for
        ''' FileNotFoundException or IOException also catches an empty file; fileName ends up in the
        ''' FileName property.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal fileName As String)
            MyBase.New(message, fileName)
        End Sub
    End Class

    ''' <exception cref="FileFormatErrorException">FileFormatErrorException is thrown when a file is read but its format is not consistent</exception>
    <Serializable()> _
    Public Class FileFormatErrorException
        Inherits System.IO.FileNotFoundException

        ''' <summary>
        ''' This has the same base class as FileEmptyException, so FileNotFoundException handlers
        ''' catch format errors too.
        ''' </summary>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal fileName As String)
            MyBase.New(message, fileName)
        End Sub
    End Class

    ''' <summary>
    ''' Holds the last exception given to show_exception, so its details can still be shown after
    ''' the message box closes.
    ''' </summary>
    Private m_ex As Exception

    Sub show_exception(ByVal ex As Exception)
        m_ex = ex
        ' MsgBoxHelp adds a Help button to the critical box, which shows only the message and not
        ' the stack trace.
        MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.MsgBoxHelp, Nothing)
    End Sub

    Sub show_exception_ex()
        ' Shows the exception stored by the last show_exception call; before any such call m_ex is
        ' Nothing.
        show_exception_ex(m_ex)
    End Sub

    Sub show_exception_ex(ByVal ex As Exception)
        ' Displays the full ToString text of ex, including exception type and stack trace.
        MsgBox(ex.ToString, MsgBoxStyle.Information, Nothing)
    End Sub

End Module
