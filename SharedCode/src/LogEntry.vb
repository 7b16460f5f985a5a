''' <summary>
''' Times one operation and logs it once. Construction records the start time and Append builds up
''' the text. Flush adds the elapsed time in brackets and passes the entry to its LogFile.
''' </summary>
Public Class LogEntry
	Private _text As String
	Private _startTime As Date
	Private _endTime As Date
	Private _timeSpan As TimeSpan
	''' <summary>
	''' Defaults to Verbose, so a flushed entry is dropped unless its LogFile is at Verbose level or
	''' this is set to Essential.
	''' </summary>
	Private _logLevel As LogFile.LogLevel = LogFile.LogLevel.Verbose
	Private _logObject As LogFile

	Public Property Text() As String
		Get
			Return _text
		End Get
		Set(ByVal Value As String)
			_text = Value
		End Set
	End Property

	Public Property LogLevel() As LogFile.LogLevel
		Get
			Return _logLevel
		End Get
		Set(ByVal Value As LogFile.LogLevel)
			_logLevel = Value
		End Set
	End Property

	Public Sub New(ByRef logObject As LogFile, Optional ByVal text As String = "")
		_logObject = logObject
		_text = text

		_startTime = Now
	End Sub

	Public Sub Append(ByVal text As String)
		_text &= text
	End Sub

	Public Sub Flush(Optional ByVal text As String = "")
		_endTime = Now
		_timeSpan = _endTime.Subtract(_startTime)

		_text &= text
		_logObject.logEvent(_text & " [" & _timeSpan.Duration.ToString & "]", _logLevel)
	End Sub
End Class
