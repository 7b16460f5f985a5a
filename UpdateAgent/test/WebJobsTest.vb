Imports NUnit.Framework

''' <summary>
''' SharedCode's web and update-server jobs against the update server stand-in.
''' </summary>
<TestFixture()> Public Class WebJobsTest
    Inherits UpdateServerTest

    ''' <summary>
    ''' getPatchList returns the lines of ListedApp.txt in order, counted from 1.
    ''' </summary>
    <Test()> Public Sub getPatchListAndIsPatchAvailable()
        serveFile("ListedApp.txt", "1.2.0" & vbCrLf & "1.2.20" & vbCrLf)
        Dim patchList As Collection = UpdateAgentUtil.getPatchList("ListedApp", serverURL)
        Assert.AreEqual(2, patchList.Count)
        Assert.AreEqual("1.2.20", patchList(2))
        ' isPatchAvailable is true for 1.2.0, which has a later entry in the list, and false for
        ' 1.2.20, the last entry.
        Assert.IsTrue(UpdateAgentUtil.isPatchAvailable("ListedApp", "1.2.0", serverURL))
        Assert.IsFalse(UpdateAgentUtil.isPatchAvailable("ListedApp", "1.2.20", serverURL))
    End Sub

    <Test()> Public Sub registerApplication()
        UpdateAgentUtil.registerApplication("RegisteredApp", "2.0.1")
        Assert.AreEqual("2.0.1", UpdateAgentUtil.getInstallationVersion("RegisteredApp"))
        ' registerApplication records the version, and as the directory it records the folder of
        ' the assembly that holds UpdateAgentUtil.
        Assert.AreEqual(FileUtil.GetFilePath(GetType(UpdateAgentUtil).Assembly.Location), UpdateAgentUtil.getInstallationDirectory("RegisteredApp"))
    End Sub

    <Test()> Public Sub getFileFromWebNeedsValidHeader()
        serveFile("page.html", "<html>page</html>")
        ' getFile succeeds where the plain URL below fails, so it must ask for the file in the
        ' cluster.jsp form, which the server answers with the "valid" header.
        Assert.AreEqual("<html>page</html>", System.Text.Encoding.ASCII.GetString(UpdateAgentUtil.getFile("page.html", serverURL)))
        ' Each refused answer gives its connection back, so the ones after it are not kept waiting.
        For i As Integer = 1 To 3
            ' The plain path is answered without the "valid" header, so GetFileFromWeb throws.
            StringAssert.StartsWith("Unable to retrieve file", Assert.Throws(Of Exception)(Sub() FileUtil.GetFileFromWeb(serverURL & "page.html", 5000)).Message)
        Next
    End Sub

    <Test()> Public Sub getHTTPPageAndHeader()
        serveFile("page.html", "<html>page</html>")
        Assert.AreEqual("<html>page</html>", WebUtil.GetHTTPPage(serverURL & "page.html"))
        ' Only the cluster.jsp form carries valid=true. A plain page has no such header, and
        ' GetHTTPHeader gives Nothing for it.
        Assert.AreEqual("true", WebUtil.GetHTTPHeader(serverURL & "cluster.jsp?appComponent=updateAgent&file=page.html", "valid"))
        Assert.IsNull(WebUtil.GetHTTPHeader(serverURL & "page.html", "valid"))

        ' A 404 comes back as a WebException headed "Unexpected Web Error" that wraps the original
        ' WebException. GetHTTPHeader also lets the 404 out as a WebException.
        Dim ex As Net.WebException = Assert.Throws(Of Net.WebException)(Sub() WebUtil.GetHTTPPage(serverURL & "missing.html"))
        StringAssert.StartsWith("Unexpected Web Error", ex.Message)
        Assert.IsInstanceOf(Of Net.WebException)(ex.InnerException)
        Assert.Throws(Of Net.WebException)(Sub() WebUtil.GetHTTPHeader(serverURL & "missing.html", "valid"))
    End Sub
End Class
