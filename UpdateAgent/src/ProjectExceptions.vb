''' <summary>
''' The errors that Util raises while patching; each message names the application or entry.
''' </summary>
Namespace ProjectExceptions
    Public Class UnknownApp
        Inherits Exception
        Public Sub New(ByVal appTitle As String)
            MyBase.New("The update server has no application named " & appTitle & ".")
        End Sub
    End Class

    Public Class AppNotInstalled
        Inherits Exception
        Public Sub New(ByVal appTitle As String)
            MyBase.New(appTitle & " is not installed on this computer.")
        End Sub
    End Class

    Public Class ZipEntryNotFound
        Inherits Exception
        Public Sub New(ByVal entryName As String)
            MyBase.New("The patch does not hold " & entryName & ".")
        End Sub
    End Class
End Namespace
