Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Appends coloured lines to a RichTextBox that is used as a log, with normal text in the box's own
''' foreground colour and warnings and errors in red. With no box set, every call does nothing.
''' </summary>
Friend Class CLog

    Private m_text As RichTextBox
    Private m_backColor = SystemColors.Window
    Private m_foreColor As Color = SystemColors.WindowText

    Public Property LogDestination() As RichTextBox
        Get
            Return m_text
        End Get
        Set
            m_text = Value
            If m_text Is Nothing Then Return
            m_backColor = m_text.BackColor
            ' Captured when the box is assigned, so later colour changes on the box do not affect
            ' normal log lines.
            m_foreColor = m_text.ForeColor
        End Set
    End Property

    Private Sub Log(ByVal s As String, ByVal col As Color)
        If Not (m_text Is Nothing) Then

            With m_text
                ' The caret goes to the end first, so the line is appended in that colour whatever
                ' the user has clicked or selected.
                .SelectionStart = .TextLength
                .SelectionLength = 0
                .SelectionColor = col
                .SelectedText = s & vbNewLine

                ' Keeps the newest line visible and repaints at once, even while the UI thread is
                ' busy.
                .ScrollToCaret()
                .Refresh()
            End With
        End If
    End Sub

    Public Sub Log(ByVal str As String)
        Log(str, m_foreColor)
    End Sub

    Public Sub LogWarning(ByVal str As String)
        Log(str, Color.Red)
    End Sub

    Public Sub LogError(ByVal str As String)
        Log(str, Color.Red)
    End Sub

    Public Sub Clear()
        If Not (m_text Is Nothing) Then m_text.Clear()
    End Sub

    Public Sub New(ByVal newLogDestination As RichTextBox)
        LogDestination = newLogDestination
    End Sub


End Class
