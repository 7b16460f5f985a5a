' Word process checks, each delegating to WindowsUtil with the process name WINWORD.
Option Explicit On
Option Strict On

Public Class WordUtil
    ''' <summary>
    ''' Read at each call, so reassigning this shared field redirects all three methods.
    ''' </summary>
    Public Shared WORD_PROCESS_NAME As String = "WINWORD"

    Public Shared Function AreAnyWordsRunning() As Boolean
        Return WindowsUtil.isProcessRunning(WORD_PROCESS_NAME)
    End Function

    Public Shared Function getNumberOfWordsRunning() As Short
        Return WindowsUtil.getNumberOfProcessesRunning(WORD_PROCESS_NAME)
    End Function

    Public Shared Function KillWordApplications() As Boolean
        Return WindowsUtil.killProcessByName(WORD_PROCESS_NAME)
    End Function
End Class
