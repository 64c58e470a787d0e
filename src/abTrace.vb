''' <summary>
''' Represents the trace functions and events while using this library.
''' </summary>
''' <remarks>
''' To process the trace events use handles for example:
''' AddHandler abTrace.abTraceError, AddressOf TrackError
''' </remarks>
Public Class abTrace

	''' <summary>
	''' Represents the method that will handle the <see cref="abTraceMessage"/> events.
	''' </summary>
	''' <param name="message">The message to be processed.</param>
	''' <remarks>
	''' To process the trace events use handles for example:
	''' AddHandler abTrace.abTraceMessage, AddressOf ServiceMessage
	''' </remarks>
	Public Delegate Sub abTraceMessageEventHandler(ByVal message As String)
	''' <summary>
	''' Represents the method that will handle the <see cref="abTraceWarning"/> events.
	''' </summary>
	''' <param name="message">The message to be processed.</param>
	''' <remarks>
	''' To process the trace events use handles for example:
	''' AddHandler abTrace.abTraceWarning, AddressOf TrackWarning
	''' </remarks>
	Public Delegate Sub abTraceWarningEventHandler(ByVal message As String)
	''' <summary>
	''' Represents the method that will handle the <see cref="abTraceError"/> events.
	''' </summary>
	''' <param name="message">The message to be processed.</param>
	''' <remarks>
	''' To process the trace events use handles for example:
	''' AddHandler abTrace.abTraceError, AddressOf TrackError
	''' </remarks>
	Public Delegate Sub abTraceErrorEventHandler(ByVal message As String)

	''' <summary>
	''' Occurs when a non-error message needs to be traced.
	''' </summary>
	''' <param name="message">The message to be processed.</param>
	''' <remarks>You can trace the 
	''' information that is not required by the final user by handling this event. Not handling this event
	''' has not effect on the non error trace.
	''' </remarks>
	Public Shared Event abTraceMessage As abTraceMessageEventHandler
	''' <summary>
	''' Occurs when a non-error warning message needs to be traced.
	''' </summary>
	''' <param name="message">The message to be processed.</param>
	''' <remarks>You can trace the 
	''' information that is not required by the final user by handling this event. Not handling this event
	''' has not effect on the warning trace.
	''' </remarks>
	Public Shared Event abTraceWarning As abTraceWarningEventHandler
	''' <summary>
	''' Occurs when a error warning message needs to be traced.
	''' </summary>
	''' <param name="message">The message to be processed.</param>
	''' <remarks>You can trace the 
	''' information that is not required by the final user by handling this event. Not handling this event
	''' has not effect on the error trace.
	''' </remarks>
	Public Shared Event abTraceError As abTraceErrorEventHandler

	''' <summary>
	''' 0 traces nothing; 1 error, 2 warning, 3 info, 4 verbose. Each level also enables every lower
	''' one, through the &gt;= tests below.
	''' </summary>
	Private Shared m_tracelevel As Integer = 0 ' = no debug

    ''' <summary>
    '''     <example> This sample sets the tracelevel to verbose, and handles the trace events.
    ''' <code>
    ''' Imports ABridge
    ''' Module Module1
    '''     Sub Main()
    '''         abTrace.abTraceLevel = 4 'verbose
    '''         AddHandler abTrace.abTraceMessage, AddressOf trackMessage
    '''     End Sub
    '''     Private Sub trackMessage(ByVal message As String)
    '''         System.Diagnostics.Trace.WriteLine(message)
    '''     End Sub
    ''' End Module
    ''' </code>
    ''' </example>
    ''' <see cref="ABridge.abTrace" />
    ''' </summary>
	Public Shared Property abTraceLevel() As Integer
		Get
			Return m_tracelevel
		End Get
		Set(ByVal value As Integer)
			' Not range-checked: negative values behave like 0 and values above 4 behave like 4.
			m_tracelevel = value
		End Set
	End Property

	''' <summary>
	''' Gated on info, so level 3 and above show it.
	''' </summary>
	Friend Shared Sub WriteLineInfo(ByVal text As String)
		'wird in aller Regel durch einen Event empfangen
		If Not IsLogLevelInfo() Then Exit Sub

		' When bCommandMode is set, text goes to cout and no event is raised, so handlers receive
		' nothing.
		If bCommandMode Then
			cout.WriteLine(text)
		Else
			' Raising an event with no handlers attached does nothing.
			RaiseEvent abTraceMessage(text)
		End If
	End Sub
	Friend Shared Sub WriteLineInfo(ByVal format As String, ByVal ParamArray a() As String)
		If Not IsLogLevelInfo() Then Exit Sub

		' The String array is passed as String.Format's object array, so {0} and {1} take its
		' first and second elements.
		WriteLineInfo(String.Format(format, a))
	End Sub
	Friend Shared Sub WriteInfo(ByVal text As String)
		If Not IsLogLevelInfo() Then Exit Sub

		If bCommandMode Then
			' Raises the same event as WriteLineInfo, so event handlers cannot tell a partial line
			' from a full one.
			cout.Write(text)
		Else
			RaiseEvent abTraceMessage(text)
		End If
	End Sub
	Friend Shared Sub WriteLineError(ByVal text As String)
		If Not IsLogLevelError() Then Exit Sub

		If bCommandMode Then
			' The "error: " prefix is added only in command mode; the event gets the bare text.
			cout.WriteLine("error: " & text)
		Else
			RaiseEvent abTraceError(text)
		End If
	End Sub
	Friend Shared Sub WriteLineError(ByVal format As String, ByVal ParamArray a() As String)
		If Not IsLogLevelError() Then Exit Sub

		WriteLineError(String.Format(format, a))
	End Sub
	Friend Shared Sub WriteErrorFileNotFound(ByVal file As String)
		' The doubled quotes become literal quotes. For the file C:\x.csv the message is File not
		' found: "C:\x.csv".
		WriteLineError("File not found: ""{0}""", file)
	End Sub

	Friend Shared Sub WriteLineWarning(ByVal text As String)
		If Not IsLogLevelWarning() Then Exit Sub

		If bCommandMode Then
			' The "warning: " prefix is added only in command mode.
			cout.WriteLine("warning: " & text)
		Else
			RaiseEvent abTraceWarning(text)
		End If
	End Sub
	Friend Shared Sub WriteLineWarning(ByVal format As String, ByVal ParamArray a() As String)
		If Not IsLogLevelWarning() Then Exit Sub

		WriteLineWarning(String.Format(format, a))
	End Sub
	Friend Shared Function IsLogLevelError() As Boolean
		Return abTraceLevel >= 1 'error
	End Function
	Friend Shared Function IsLogLevelWarning() As Boolean
		Return abTraceLevel >= 2 'warning
	End Function
	Friend Shared Function IsLogLevelInfo() As Boolean
		Return abTraceLevel >= 3 'info
	End Function
	Friend Shared Function IsLogLevelVerbose() As Boolean
		Return abTraceLevel >= 4 'verbose
	End Function

End Class
