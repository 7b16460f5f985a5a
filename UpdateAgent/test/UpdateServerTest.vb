Imports NUnit.Framework
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' Base fixture: serves a new temporary folder with the update server stand-in on 127.0.0.1 and
''' points Config's JezebelClusterURL at it, as program.ini does for UpdateAgent.
''' </summary>
Public Class UpdateServerTest
    Protected serverFolder As String
    Protected serverURL As String
    Private server As UpdateServer.Server

    <TestFixtureSetUp()> Public Sub startServer()
        serverFolder = Path.Combine(Path.GetTempPath(), "UpdateServerTest" & DateTime.Now.Ticks)
        Directory.CreateDirectory(serverFolder)
        ' A port that is free now, found by letting the system choose one.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        server = New UpdateServer.Server(serverFolder, "http://127.0.0.1:" & port & "/")
        server.Start()
        serverURL = "http://127.0.0.1:" & port & "/jezebel/"
        Config.setFilename(Path.Combine(serverFolder, "program.ini"))
        Config.SetSetting("ConnectionSettings", "JezebelClusterURL", serverURL)
    End Sub

    <TestFixtureTearDown()> Public Sub stopServer()
        server.Stop()
    End Sub

    Protected Sub serveFile(ByVal name As String, ByVal text As String)
        File.WriteAllText(Path.Combine(serverFolder, name), text)
    End Sub

    ''' <summary>
    ''' Serves a patch zip; entries are given as pairs of name and text.
    ''' </summary>
    Protected Sub servePatch(ByVal name As String, ByVal ParamArray entries() As String)
        Using zip As New ZipOutputStream(File.Create(Path.Combine(serverFolder, name)))
            For i As Integer = 0 To entries.Length - 1 Step 2
                zip.PutNextEntry(New ZipEntry(entries(i)))
                Dim bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(entries(i + 1))
                zip.Write(bytes, 0, bytes.Length)
            Next
        End Using
    End Sub
End Class
