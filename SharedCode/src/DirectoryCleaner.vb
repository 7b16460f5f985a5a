''' <summary>
''' Deletes files from one directory on a background thread once their last write is at least a
''' given number of whole days old. Directory and MaxAgeDays must be set first. Then start launches
''' the thread, which purges about every ten seconds, and stop clears the running flag that the loop
''' checks.
''' </summary>
Public Class DirectoryCleaner

    ''' <summary>
    ''' An empty string and -1 mean unset, and start refuses to run with either; the MaxAgeDays
    ''' setter can never put -1 back.
    ''' </summary>
    Private _directory As String = ""
    Private _maxAgeDays As Integer = -1
    Private _directoryCleanerThread As System.Threading.Thread
    Private _directoryCleanerRunning As Boolean = False

    Public Property MaxAgeDays() As Object
        Get
            Return _maxAgeDays
        End Get
        Set(ByVal Value As Object)
            ' Zero is allowed and makes every file old enough to delete.
            If (Value < 0) Then Throw New ArgumentException("MaxAgeDays cannot be less than zero.")
            _maxAgeDays = CType(Value, Integer)
        End Set
    End Property

    Public Property Directory() As Object
        Get
            Return _directory
        End Get
        Set(ByVal Value As Object)
            If Not IO.Directory.Exists(CType(Value, String)) Then
                Throw New IO.DirectoryNotFoundException()
            End If
            _directory = CType(Value, String)
        End Set
    End Property

    Public Property DirectoryCleanerRunning() As Boolean
        Get
            Return _directoryCleanerRunning
        End Get
        Set(ByVal Value As Boolean)
            _directoryCleanerRunning = Value
        End Set
    End Property

    Public Sub start()
        ' A start while the flag is set returns without creating another thread.
        If _directoryCleanerRunning Then Exit Sub
        If _directory.Equals("") Then Throw New System.NullReferenceException("Directory property must be set prior to start.")
        If _maxAgeDays = -1 Then Throw New System.NullReferenceException("MaxAgeDays must be set prior to start.")
        _directoryCleanerRunning = True

        _directoryCleanerThread = New System.Threading.Thread(AddressOf Me.watchFolder)
        _directoryCleanerThread.Name = "Directory Cleaner"
        ' As a background thread it does not keep the process alive at exit.
        _directoryCleanerThread.IsBackground = True
        _directoryCleanerThread.Start()
    End Sub

    Public Sub [stop]()
        ' The thread sees this only when its current sleep ends, up to ten seconds later.
        _directoryCleanerRunning = False
    End Sub

    Private Sub watchFolder()
        Do While _directoryCleanerRunning
            System.Threading.Thread.Sleep(10000)
            ' After a stop and a new start during the sleep, the new thread does the work.
            If _directoryCleanerThread IsNot System.Threading.Thread.CurrentThread Then Exit Do
            ' A file or folder that cannot be purged now is tried again on the next round; an
            ' exception left to end this thread would end the whole process.
            Try
                purgeFolder(_directory, _maxAgeDays)
            Catch ex As Exception
                Log.logEvent("Unable to purge " & _directory & ": " & ex.Message)
            End Try
        Loop
    End Sub

    Protected Friend Sub purgeFolder(ByVal folderPath As String, ByVal days As Integer)
        ' Only files directly in the folder are examined; subfolders and their contents are left
        ' alone.
        Dim filesInDirectory As String() = IO.Directory.GetFiles(folderPath)
        Dim fileInFolder As String
        For Each fileInFolder In filesInDirectory
            ' TimeSpan.Days drops the partial day: a file written 36 hours ago has age 1 and is
            ' deleted when days is 1, while one written 23 hours ago has age 0 and stays.
            Dim age As Integer = Now.Subtract(IO.File.GetLastWriteTime(fileInFolder)).Days
            If age >= days Then
                IO.File.Delete(fileInFolder)
                Log.logEvent("deleted " & fileInFolder)
            End If
        Next
    End Sub

End Class
