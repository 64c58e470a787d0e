''' <summary>
''' abTrace in the window, where each level raises its own event.
''' </summary>
Public Class TraceTests

    <Fact>
    Public Sub EachLevelRaisesItsOwnEventAndNothingBelowTheLevel()
        Dim raised As New List(Of String)
        Dim onMessage As abTrace.abTraceMessageEventHandler = Sub(text) raised.Add("message " & text)
        Dim onWarning As abTrace.abTraceWarningEventHandler = Sub(text) raised.Add("warning " & text)
        Dim onError As abTrace.abTraceErrorEventHandler = Sub(text) raised.Add("error " & text)
        AddHandler abTrace.abTraceMessage, onMessage
        AddHandler abTrace.abTraceWarning, onWarning
        AddHandler abTrace.abTraceError, onError
        Try
            ' Level 4 passes info, warning and error, while level 1 passes only error. That gives
            ' four entries, in the order they were written.
            For Each level As Integer In {4, 1}
                abTrace.abTraceLevel = level
                abTrace.WriteLineInfo("at " & level)
                abTrace.WriteLineWarning("at " & level)
                abTrace.WriteLineError("at " & level)
            Next
            Assert.Equal({"message at 4", "warning at 4", "error at 4", "error at 1"}, raised)
        Finally
            ' The events and the level are shared static state, so the handlers are detached and
            ' the level reset even when an assertion fails.
            RemoveHandler abTrace.abTraceMessage, onMessage
            RemoveHandler abTrace.abTraceWarning, onWarning
            RemoveHandler abTrace.abTraceError, onError
            abTrace.abTraceLevel = 0
        End Try
    End Sub

End Class
