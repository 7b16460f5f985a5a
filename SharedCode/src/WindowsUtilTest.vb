' Windows-only NUnit checks of WindowsUtil: printer names with the print spooler started or
' stopped, and counting and killing Word processes started through COM. The spooler is driven by
' name through ServiceController with its errors swallowed, so a service already in the wanted
' state fails nothing. setUp kills every Word process so counts start at zero, and teardown kills
' them again and restarts the spooler for later tests.
Imports NUnit.Framework

<Platform("Win")>
<TestFixture()> Public Class WindowsUtilTest
    Private numberOfWords As Short = 12
    Dim _wordApplication As Object
    ''' <summary>
    ''' Appended to the ProgID, giving "Word.Application.11"; that version must be registered for
    ''' the process tests to run.
    ''' </summary>
    Private wordVersion As Short = 11

    Private Declare Function StartService Lib "advapi32.dll" Alias "StartServiceA" (ByVal hService As Integer, ByVal dwNumServiceArgs As Integer, ByVal lpServiceArgVectors As Integer) As Integer
    Private Declare Function ControlService Lib "advapi32.dll" (ByVal hService As Integer, ByVal dwControl As Integer, ByRef lpServiceStatus As modAPI.SERVICE_STATUS) As Integer

    <Test()> Public Sub GetPrinterNames()
        Dim printerNames As System.Collections.ArrayList

        'Make sure the spooler service is running
        Dim controller As New System.ServiceProcess.ServiceController()
        controller.ServiceName = "spooler"
        Try
            ' ServiceController.Start throws when the service already runs; the empty Catch lets
            ' the test go on in that case.
            controller.Start()
        Catch ex As Exception

        End Try

        ' No assertion follows, so the test passes whenever this call does not throw.
        printerNames = WindowsUtil.getPrinterNames()
    End Sub

    ''' <summary>
    ''' Passes only if getPrinterNames raises Win32Exception once the spooler is down: the printer
    ''' list cannot be read then.
    ''' </summary>
    <Test(), ExpectedException(GetType(System.ComponentModel.Win32Exception))> Public Sub GetPrinterNames_SpoolerNotStarted()
        Dim printerNames As System.Collections.ArrayList

        'Stop the spooler service
        Dim controller As New System.ServiceProcess.ServiceController()
        controller.ServiceName = "spooler"
        Try
            ' Stop returns without waiting for the service to stop; teardown waits out StopPending
            ' before restarting it.
            controller.Stop()
        Catch ex As Exception

        End Try

        printerNames = WindowsUtil.getPrinterNames()
    End Sub


    <Test(), Ignore("This tests for an extremely rare scenario that is only sometimes reproduceable")> Public Sub testKillTimeout0()
        Log.logEvent("Testing kill timeout, test can take a while")

        Dim i As Short
        For i = 1 To numberOfWords
            ' The tests rely on each call starting its own Word process, which keeps running
            ' although only the last reference is held.
            _wordApplication = CreateObject("Word.Application." & CStr(wordVersion))
        Next

        'Set the timeout to 0 - an exception should be thrown
        WindowsUtil.KILL_TIMEOUT = 0
        'Kill the word processes
        Dim wordProcesses() As Process
        wordProcesses = Process.GetProcessesByName(WordUtil.WORD_PROCESS_NAME)
        Dim i2 As Short
        For i2 = 0 To wordProcesses.Length - 1
            Try
                WindowsUtil.killProcess(wordProcesses(i2))
            Catch ex As Exception

            End Try
        Next

        ' The test passes only if the zero timeout left at least one Word process alive.
        Assert.IsTrue((Process.GetProcessesByName(WordUtil.WORD_PROCESS_NAME).Length > 0))

    End Sub

    <Test()> Public Sub testKillTimeout10Seconds()
        Log.logEvent("Testing kill timeout, test can take a while")
        Dim i As Short
        For i = 1 To numberOfWords
            _wordApplication = CreateObject("Word.Application." & CStr(wordVersion))
        Next

        WindowsUtil.KILL_TIMEOUT = 10000
        'Kill the word processes
        Dim wordProcesses() As Process
        wordProcesses = Process.GetProcessesByName(WordUtil.WORD_PROCESS_NAME)
        Dim i2 As Short
        For i2 = 0 To wordProcesses.Length - 1
            Try
                ' The When filter lets AssertionException through, so a False from killProcess
                ' fails the test while any other exception is ignored.
                Assert.IsTrue(WindowsUtil.killProcess(wordProcesses(i2)))
            Catch ex As Exception When Not TypeOf ex Is AssertionException

            End Try
        Next

        ' Make sure no word processes are running
        Assert.AreEqual(0, Process.GetProcessesByName(WordUtil.WORD_PROCESS_NAME).Length)

    End Sub

    <Test()> Public Sub testGetNumberOfProcessesRunning()

        Assert.AreEqual(0, WindowsUtil.getNumberOfProcessesRunning(WordUtil.WORD_PROCESS_NAME))
        Assert.IsFalse(WindowsUtil.isProcessRunning(WordUtil.WORD_PROCESS_NAME))


        ' Each CreateObject is expected to add exactly one WINWORD process, taking the count from
        ' 0 to 1 and then to 2.
        _wordApplication = CreateObject("Word.Application." & CStr(wordVersion))
        Assert.AreEqual(1, WindowsUtil.getNumberOfProcessesRunning(WordUtil.WORD_PROCESS_NAME))
        Assert.IsTrue(WindowsUtil.isProcessRunning(WordUtil.WORD_PROCESS_NAME))

        _wordApplication = CreateObject("Word.Application." & CStr(wordVersion))
        Assert.AreEqual(2, WindowsUtil.getNumberOfProcessesRunning(WordUtil.WORD_PROCESS_NAME))
        Assert.IsTrue(WindowsUtil.isProcessRunning(WordUtil.WORD_PROCESS_NAME))

        WordUtil.KillWordApplications()
        Assert.AreEqual(0, WindowsUtil.getNumberOfProcessesRunning(WordUtil.WORD_PROCESS_NAME))
        Assert.IsFalse(WindowsUtil.isProcessRunning(WordUtil.WORD_PROCESS_NAME))

    End Sub

    <SetUp()> Public Sub setUp()
        WordUtil.KillWordApplications()
    End Sub

    <TearDown()> Public Sub teardown()
        WordUtil.KillWordApplications()

        'Make sure the spooler service is running
        Dim controller As New System.ServiceProcess.ServiceController()
        controller.ServiceName = "spooler"
        Try
            ' A spooler that is still stopping cannot be started until it has stopped.
            If controller.Status = ServiceProcess.ServiceControllerStatus.StopPending Then controller.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30))
            controller.Start()
        Catch ex As Exception

        End Try
    End Sub

End Class
