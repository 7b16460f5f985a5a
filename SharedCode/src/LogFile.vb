' Appends timestamped lines, each tagged with the thread name, to one text file, and keeps that
' file bounded in size. Level, MaxSize and AutoClean start from Config settings, and setting
' MaxSize or AutoClean writes back to Config. logEvent holds a lock on the instance while it
' applies the level filter, checks the file size from time to time and calls Clean, then opens,
' appends to and closes the file for each entry. Clean moves the file to a .archive copy, rewrites
' the file with only its last _minSize bytes and deletes the archive; if a step fails, it moves
' the archive back.
Imports System.IO
Public Class LogFile
	Private _fileLoc As String
	Private _autoClean As Config.YesNoOption = Config.YesNoOption.Undefined
	Private _logLevel As LogLevel
	Private _file As File
	Private _maxSize As Integer
	''' <summary>
	''' Both the amount of tail that Clean keeps and the size below which Clean leaves a file
	''' unchanged.
	''' </summary>
	Private _minSize As Integer = 30000 '# ~30KB
	Private _writer As StreamWriter
	Private _ignoreCleanupCounter As Integer

	Public Sub New(ByVal filePath As String)
		' Creates the log folder up front so the first AppendText does not fail on a missing
		' directory.
		If FileUtil.FolderExists(FileUtil.GetFilePath(filePath)) = False Then
			Directory.CreateDirectory(FileUtil.GetFilePath(filePath))
		End If
		_fileLoc = filePath
		_logLevel = CType(Config.getEnumSetting("LogFile", "Level", GetType(LogLevel), LogLevel.Verbose), LogLevel)
		_autoClean = Config.getYesNoSetting("LogFile", "AutoClean", Config.YesNoOption.Yes)
	End Sub

	''' <summary>
	''' A failed size read falls through the empty Catch and returns 0, which never exceeds MaxSize,
	''' so no cleaning happens.
	''' </summary>
	Private ReadOnly Property FileSize() As Integer
		Get
			Try
				Return FileUtil.GetFileSize(_fileLoc)
			Catch ex As Exception
			End Try
		End Get
	End Property

	Private Sub ShowError(ByVal message As String)
		MsgBox(message, MsgBoxStyle.Exclamation, "Log File Error")
	End Sub

	Public Sub Delete()
		Try
			File.Delete(_fileLoc)
		Catch ex As Exception
			Throw New Exception("Unable to delete log file. " & ex.Message, ex)
		End Try
	End Sub

	Public Sub Clean()
		'This will archive the existing log file and create a new version with the last part of its contents.
		Dim writer As BinaryWriter
		Dim fstream As FileStream
		Dim reader As BinaryReader
		Dim rstream As FileStream

		Dim bytes() As Byte
		Dim originalSize As Integer

		'--- Read in the last of the log file
		Try
			originalSize = FileUtil.GetFileSize(_fileLoc)
			' Files under 30000 bytes are left as they are.
			If originalSize < _minSize Then Exit Sub
		Catch ex As Exception
			ShowError("Unable to determine the size of the current log file. " & ex.Message & vbCrLf & "Log file was not cleaned.")
			Exit Sub
		End Try

		'--- Archive log file
		Try
			If FileUtil.FileExists(_fileLoc & ".archive") Then
				File.Delete(_fileLoc & ".archive")
			End If
			File.Move(_fileLoc, _fileLoc & ".archive")
		Catch ex As Exception
			ShowError("Unable to archive of the current log file. " & ex.Message & vbCrLf & "Log file was not cleaned.")
			Exit Sub
		End Try

		Try
			rstream = New FileStream(_fileLoc & _
			 ".archive", FileMode.Open)

			' Keeps the tail: for a 100000-byte file this seeks to 70000 and reads the last 30000
			' bytes.
			rstream.Seek(originalSize - _minSize, SeekOrigin.Begin)
			reader = New BinaryReader(rstream)

			bytes = reader.ReadBytes(_minSize)

		Catch ex As Exception
			Try
				' Puts the archive back only when no new log file has been created in its place.
				If FileUtil.FileExists(_fileLoc & ".archive") And Not FileUtil.FileExists(_fileLoc) Then
					File.Move(_fileLoc & ".archive", _fileLoc)
				End If
			Catch ex2 As Exception
				ShowError("Unable to recover archived log file. The archived log file might have been lost. " & ex2.Message & vbCrLf & vbCrLf & "This will not affect your use of TouchType. A new log file will be created for you.")
				Exit Sub
			End Try
			ShowError("Error while archiving log file. " & ex.Message & vbCrLf & "The log file was not modified.")
			Exit Sub
		Finally
			If Not (rstream Is Nothing) Then rstream.Close()
			If Not (reader Is Nothing) Then reader.Close()
		End Try

		'--- Start fresh log file with last contents
		Try
			fstream = New FileStream(_fileLoc, FileMode.Create, FileAccess.Write)
			writer = New BinaryWriter(fstream)
			writer.Seek(0, SeekOrigin.Begin)
			writer.Write(bytes)

			' The archive is deleted only after the kept bytes are written, so a failure before
			' this point still leaves it there for recovery.
			If FileUtil.FileExists(_fileLoc & ".archive") Then
				File.Delete(_fileLoc & ".archive")
			End If

		Catch ex As Exception
			Try
				If FileUtil.FileExists(_fileLoc & ".archive") And Not FileUtil.FileExists(_fileLoc) Then
					File.Move(_fileLoc & ".archive", _fileLoc)
				End If
			Catch ex2 As Exception
				ShowError("Unable to recover archived log file. The archived log file might have been lost. " & ex2.Message & vbCrLf & vbCrLf & "This will not affect your use of TouchType. A new log file will be created for you.")
				Exit Sub
			End Try
			ShowError("Unable to save the last few entries of the archived log file into the new log file. " & ex.Message & vbCrLf & vbCrLf & "This will not affect your use of TouchType.")
			Exit Sub
		Finally
			If Not (fstream Is Nothing) Then fstream.Close()
			If Not (writer Is Nothing) Then writer.Close()
		End Try

	End Sub

	Public Enum LogLevel
		Essential
		Verbose
	End Enum

	Public Property Level() As LogLevel
		Get
			Return _logLevel
		End Get
		Set(ByVal Value As LogLevel)
			' The change notice is logged as Essential and before _logLevel changes, so it is
			' written for a change in either direction.
			If (Value = LogLevel.Essential) And _logLevel = LogLevel.Verbose Then
				logEvent("LOG MODE CHANCED TO ESSENTIAL", LogLevel.Essential)
			End If

			If (Value = LogLevel.Verbose) And _logLevel = LogLevel.Essential Then
				logEvent("LOG MODE CHANCED TO VERBOSE", LogLevel.Essential)
			End If

			_logLevel = Value
		End Set
	End Property

	Public Property MaxSize() As Integer
		Get
			' MaxSize is in thousands of bytes. A value of 0, or one below 30 (_minSize/1000), is
			' replaced by the Config setting, whose default is 1500, about 1.5 MB.
			If (_maxSize = 0) Or (_maxSize < _minSize / 1000) Then
				_maxSize = Config.getIntegerSetting("LogFile", "MaxSize", 1500)
			End If
			Return _maxSize
		End Get
		Set(ByVal Value As Integer)
			_maxSize = Value
			Config.SetSetting("LogFile", "MaxSize", Value.ToString)
		End Set
	End Property

	Public Property AutoClean() As Boolean
		Get
			Return Config.YesNoOptionToBoolean(_autoClean)
		End Get
		Set(ByVal Value As Boolean)
			_autoClean = Config.BooleanToYesNoOption(Value)
			Config.SetSetting("LogFile", "AutoClean", _autoClean.ToString)
		End Set
	End Property

	Public Property Path() As String
		Get
			Return _fileLoc
		End Get
		Set(ByVal Value As String)
			_fileLoc = Value
		End Set
	End Property

	Public Sub logEvent(ByVal [text] As String, ByVal requiredLevel As LogLevel)
		SyncLock Me

			Dim canLog As Boolean = False

			' Essential entries always pass; Verbose entries pass only while the level is Verbose.
			If (requiredLevel = LogLevel.Verbose) And _logLevel = LogLevel.Verbose Then
				canLog = True
			ElseIf requiredLevel = LogLevel.Essential Then
				canLog = True
			End If


			'########### Clean log file if too big ###########
			_ignoreCleanupCounter += 1
			' The counter resets only after a clean, so the first five calls skip the size check
			' and every later call checks until the file is cleaned. For example, a 1600000-byte
			' file gives 1600 > 1500 and triggers Clean.
			If _ignoreCleanupCounter > 5 Then
				If MaxSize > 0 Then
					If FileSize() / 1000 > MaxSize Then
						Debug.WriteLine("AUTOMATICALLY CLEANING LOG FILE")

						Threading.Thread.Sleep(500)
						Clean()
						_ignoreCleanupCounter = 0
					End If
				End If
			End If
			'########### Clean done ##########################


			If canLog Then
				Dim threadName As String = Threading.Thread.CurrentThread.Name
				' An unnamed thread has a Nothing name, which compares equal to an empty string in
				' VB, so both are tagged NoName.
				If threadName = "" Then
					threadName = "NoName"
				End If

				Try
					_writer = File.AppendText(_fileLoc)
					' Argument 0, the current time, fills both fields: the date is right-aligned
					' in 10 characters and the 12-hour time with AM/PM in 12, followed by the
					' thread tag and the text.
					_writer.WriteLine("{0,10:MM/dd/yyyy}{0,12:hh:mm:ss tt}{1,1}", Now, " [" & threadName & "] - " & [text])

				Catch ex As Exception
					ShowError("Unable to add entry to log file. " & ex.Message)
				Finally
					If Not (_writer Is Nothing) Then

						_writer.Close()
						Debug.WriteLine(Now.ToLongTimeString & " [" & threadName & "] - " & [text])
					End If
				End Try
			End If


		End SyncLock

	End Sub

End Class
