''' <summary>
''' Win32 declarations shared by callers of the advapi32 service functions.
''' </summary>
Public Module modAPI
    Public Structure SERVICE_STATUS
        Public dwServiceType As Integer
        Public dwCurrentState As Integer
        Public dwControlsAccepted As Integer
        Public dwWin32ExitCode As Integer
        Public dwServiceSpecificExitCode As Integer
        Public dwCheckPoint As Integer
        Public dwWaitHint As Integer
    End Structure
End Module
