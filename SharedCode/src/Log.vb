''' <summary>
''' Static front over a single LogFile: every logging and setting member forwards to currentLog, and
''' setFilename swaps in a new LogFile for a new path. The path is also kept here, so FilePath and
''' fileSize report on the file without asking the LogFile.
''' </summary>
Public Class Log
  Private Shared filename As String = AppDomain.CurrentDomain.BaseDirectory & "\logs\logfile.txt"
  Private Shared currentLog As LogFile = New LogFile(filename)

  Public Shared Property autoClean() As Integer
    Get
      Return currentLog.AutoClean
    End Get
    Set(ByVal Value As Integer)
      currentLog.AutoClean = Value
    End Set
  End Property

  Public Shared ReadOnly Property fileSize() As Integer
    Get
      Return FileUtil.FileSize(filename)
    End Get
  End Property

  Public Shared Property MaxSize() As Integer
    Get
      Return currentLog.MaxSize
    End Get
    Set(ByVal Value As Integer)
      currentLog.MaxSize = Value
    End Set
  End Property

  Public Shared ReadOnly Property FilePath() As String
    Get
      Return filename
    End Get
  End Property

  ''' <summary>
  ''' Replaces the LogFile that all calls go to, and the path that FilePath and fileSize read.
  ''' </summary>
  Public Shared Sub setFilename(ByVal filename As String)
    Log.filename = filename
    currentLog = New LogFile(filename)
  End Sub

  Public Shared Sub logEvent(ByVal text As String, ByVal requiredLevel As LogFile.LogLevel)
    currentLog.logEvent(text, requiredLevel)
  End Sub

  Public Shared Sub logEvent(ByVal text As String)
    ' Essential entries are written whatever Level is set, so this overload always logs.
    currentLog.logEvent(text, LogFile.LogLevel.Essential)
  End Sub

  ''' <summary>
  ''' The entry keeps the LogFile that is current when it is created, so after setFilename it still
  ''' writes to the old file.
  ''' </summary>
  Public Shared Function createLogEntry(ByVal text As String) As LogEntry
    Return New LogEntry(currentLog, text)
  End Function

  Public Shared Property Level() As LogFile.LogLevel
    Get
      Return currentLog.Level
    End Get
    Set(ByVal Value As LogFile.LogLevel)
      currentLog.Level = Value
    End Set
  End Property

  Public Shared Sub clean()
    currentLog.Clean()
  End Sub

End Class
