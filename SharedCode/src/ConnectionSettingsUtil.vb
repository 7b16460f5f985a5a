''' <summary>
''' Where the servers are. JezebelClusterURL is the update server's base URL, the JezebelClusterURL
''' setting in the ConnectionSettings section of program.ini, read through Config.
''' </summary>
Public Class ConnectionSettingsUtil
    Public Shared ReadOnly Property JezebelClusterURL() As String
        Get
            Return Config.getSetting("ConnectionSettings", "JezebelClusterURL")
        End Get
    End Property
End Class
