' Windows helpers for listing installed printers, starting and stopping services, naming the OS
' release, trimming the process working set, and finding or killing processes by name. Printer
' names and refused service requests are written through Log.logEvent. killProcessByName drives
' killProcess, which waits up to the shared KILL_TIMEOUT for each process to exit.
Imports System.Management
Imports System.Drawing.Printing
Imports System.ServiceProcess
Imports System.Runtime.InteropServices

Public Class WindowsUtil
    ''' <summary>
    ''' Milliseconds passed to WaitForExit; as a Short it cannot exceed 32767, and changing it
    ''' affects every later kill.
    ''' </summary>
    Public Shared KILL_TIMEOUT As Short = 10000

    Public Shared Function getPrinterNames() As ArrayList
        Dim myPrinterArrayList As New ArrayList
        For Each printer As String In PrinterSettings.InstalledPrinters
            Log.logEvent("loading windows printer - " + printer)
            myPrinterArrayList.Add(printer)
        Next
        Return myPrinterArrayList
    End Function

    Public Shared Sub startService(ByVal serviceName As String)
        ' With no MachineName set, the controller targets the local machine; reading Status throws
        ' if no service has this name.
        Dim myService As New ServiceController

        myService.ServiceName = serviceName

        If myService.Status = ServiceControllerStatus.Stopped Then
            ' Start only sends the request and returns without waiting for the Running state.
            myService.Start()
        Else
            Log.logEvent("Cannot start " + serviceName + ", it is not stopped: " & myService.Status)
        End If
        myService.Dispose()
    End Sub

    Public Shared Sub stopService(ByVal serviceName As String)
        Dim myService As New ServiceController

        myService.ServiceName = serviceName

        If myService.Status = ServiceControllerStatus.Running Then
            ' Any state other than Running, such as Stopping or Paused, is logged instead of
            ' stopped.
            myService.Stop()
        Else
            Log.logEvent("Cannot stop " + serviceName + ", it is not running: " & myService.Status)
        End If
        myService.Dispose()
    End Sub

    '    Windows 2000 = NT 5.0
    '    Windows XP = NT 5.1
    '    Windows Server 2003 family = NT 5.2x
    Public Shared Function OS_Version() As String
        Dim OS As OperatingSystem = Environment.OSVersion
        Dim osName As String
        Dim buildAndServicePack As String

        ' A platform or version not listed, such as NT major 6, leaves osName unset, and the
        ' function returns Nothing.
        Select Case OS.Platform
            Case PlatformID.Win32Windows
                ' Win32Windows covers the 9x family, told apart by minor version 0, 10 and 90.
                Select Case OS.Version.Minor
                    Case 0
                        osName = "Windows 95"
                    Case 10
                        ' Second Edition is build 2222, the low word of the build number, with "A" as
                        ' its service pack text.
                        buildAndServicePack = (OS.Version.Build And &HFFFF).ToString & OS.ServicePack.Trim
                        If buildAndServicePack = "2222A" Then
                            osName = "Windows 98 Second Edition"
                        Else
                            osName = "Windows 98"
                        End If
                    Case 90
                        osName = "Windows Me"
                End Select
            Case PlatformID.Win32NT
                Select Case OS.Version.Major
                    Case 3
                        osName = "Windows NT 3.51"
                    Case 4
                        osName = "Windows NT 4.0"
                    Case 5
                        ' Minor 0, 1 and 2 match the releases listed above the function; any other
                        ' 5.x release gets the generic name.
                        If OS.Version.Minor = 0 Then
                            osName = "Windows 2000"
                        ElseIf OS.Version.Minor = 1 Then
                            osName = "Windows XP"
                        ElseIf OS.Version.Minor = 2 Then
                            osName = "Windows Server 2003"
                        Else
                            osName = "Unknown Windows Version"
                        End If
                End Select
        End Select

        Return osName
    End Function

    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As IntPtr, _
        ByVal dwMinimumWorkingSetSize As Int32, ByVal dwMaximumWorkingSetSize As Int32) As Int32
    Public Shared Function SaveMemory() As Int32
        ' Passing -1 for both sizes asks Windows to remove as many pages as possible from the
        ' working set; the result is nonzero on success.
        SaveMemory = SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess().Handle, -1, -1)
    End Function

    Public Shared Function isProcessRunning(ByVal processName As String) As Boolean
        ' GetProcessesByName expects the name without ".exe" and searches the local machine only.
        Return (System.Diagnostics.Process.GetProcessesByName(processName).Length > 0)
    End Function

    Public Shared Function getNumberOfProcessesRunning(ByVal processName As String) As Short
        Return System.Diagnostics.Process.GetProcessesByName(processName).Length
    End Function

    Public Shared Function killProcessByName(ByVal processName As String) As Boolean
        Dim myProcesses As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName(processName)
        Dim i As Short
        ' True when every matching process was killed.
        killProcessByName = True
        ' With no matching process the loop does nothing and the result stays True.
        For i = 0 To myProcesses.Length - 1
            Try
                If Not killProcess(myProcesses(i)) Then killProcessByName = False
            Catch ex As Exception
            End Try
            ' Each Process object is disposed whether or not its kill succeeded.
            myProcesses(i).Dispose()
        Next i
    End Function

    Public Shared Function killProcess(ByRef myProcess As System.Diagnostics.Process) As Boolean
        Try
            myProcess.Kill()
            ' Kill only starts termination, so WaitForExit reports whether the process ended
            ' within KILL_TIMEOUT; Kill on a process that has already exited throws, which gives
            ' False.
            Return myProcess.WaitForExit(KILL_TIMEOUT)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
