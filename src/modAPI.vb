Friend Module modAPI

    ''' <summary>
    ''' The field order follows the Win32 MSG record, because it is passed by reference to the
    ''' user32 functions below and marshalled field by field; wParam and lParam are pointer-sized
    ''' there, so they are IntPtr here.
    ''' </summary>
    Friend Structure MSG
        Public hWnd As IntPtr
        Public message As Integer
        Public wParam As IntPtr
        Public lParam As IntPtr
        Public time As Integer
        Public pt As Point
    End Structure

    Private Declare Auto Function PeekMessage Lib "user32.dll" (ByRef lpMsg As MSG, ByVal hWnd As IntPtr, ByVal wMsgFilterMin As Integer, ByVal wMsgFilterMax As Integer, ByVal wRemoveMsg As Integer) As Boolean
    Private Declare Function TranslateMessage Lib "user32.dll" (ByRef lpMsg As MSG) As Integer
    Private Declare Auto Function DispatchMessage Lib "user32.dll" (ByRef lpMsg As MSG) As Integer

    ''' <summary>
    ''' allow user to abort, but don't freeze the controller-library
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub myDoEvents()
        ' Each call handles at most one message, which PM_REMOVE takes off the queue, so the loop
        ' doing the long work must call this again and again to keep the window responsive.
        Dim currentMsg As New MSG
        Const PM_REMOVE As Integer = &H1
        ' A zero window handle and a 0 to 0 filter range accept any message for any window of this
        ' thread; if the queue is empty the thread sleeps briefly instead of spinning.
        If PeekMessage(currentMsg, IntPtr.Zero, 0, 0, PM_REMOVE) Then
            Call TranslateMessage(currentMsg)
            Call DispatchMessage(currentMsg)
        Else
            'suppress 100% CPU-load
            System.Threading.Thread.Sleep(1) '0 does not work!
        End If
    End Sub

End Module
