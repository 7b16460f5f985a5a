Imports NUnit.Framework

''' <summary>
''' The inherited fixture serves serverFolder as the update server, and each test places its
''' installations inside that same folder.
''' </summary>
<TestFixture()> Public Class UtilTest
    Inherits UpdateServerTest

    ''' <summary>
    ''' This holds the folder of the most recent install only; the assertions read the last app
    ''' installed.
    ''' </summary>
    Private installFolder As String

    ''' <summary>
    ''' Installs appTitle at version in a new folder, as its installer would.
    ''' </summary>
    Private Sub install(ByVal appTitle As String, ByVal version As String)
        ' Install folders sit inside serverFolder, so a "../outside.txt" copy from OutsideApp
        ' would land at serverFolder\outside.txt, which is the file checked later.
        installFolder = Path.Combine(serverFolder, appTitle)
        Directory.CreateDirectory(installFolder)
        UpdateAgentUtil.registerVersion(appTitle, version)
        ' Patching is expected to find the application's folder through this Directory value.
        RegistryUtil.SetValue("SOFTWARE\IxneLia\" & appTitle & "\Installation", "Directory", installFolder)
    End Sub

    <SetUp()> Public Sub setUp()
        ' Util keeps patchesApplied and its messages in shared state across calls, so both are
        ' reset before each test.
        Util.patchesApplied = False
        Util.clearMessages()
    End Sub

    <Test()> Public Sub patchApplication()
        ' applications.txt lists the known titles one per line. Title.txt lists the versions in
        ' order, and the patch for a version is served as Title-Version.zip.
        serveFile("applications.txt", "TouchType" & vbCrLf & "PatchedApp" & vbCrLf)
        serveFile("PatchedApp.txt", "1.2.0" & vbCrLf & "1.2.20" & vbCrLf)
        ' The zip's patch.sc holds a COPY line, and the named data.txt is an entry of the same
        ' zip.
        servePatch("PatchedApp-1.2.20.zip", "patch.sc", "COPY data.txt" & vbCrLf, "data.txt", "patched")
        ' Installing at 1.2.0, the first listed version, means only 1.2.20 has to be applied.
        install("PatchedApp", "1.2.0")

        Util.patchApplication("PatchedApp", New Label)

        Assert.AreEqual("patched", File.ReadAllText(Path.Combine(installFolder, "data.txt")))
        Assert.AreEqual("1.2.20", UpdateAgentUtil.getInstallationVersion("PatchedApp"))
        Assert.IsTrue(Util.patchesApplied)
        ' Checking, found, skipping 1.2.0, applying, downloading and copying 1.2.20.
        Assert.AreEqual(6, Util.getMessages.Count)
        ' Item 2 is the second message, so the message list counts from 1.
        Assert.AreEqual("Found version 1.2.0 of PatchedApp ...", Util.getMessages(2))
        Util.clearMessages()
        Assert.AreEqual(0, Util.getMessages.Count)
    End Sub

    <Test()> Public Sub patchApplicationErrors()
        serveFile("applications.txt", "NotInstalledApp" & vbCrLf & "NoScriptApp" & vbCrLf & "MissingFileApp" & vbCrLf & "OutsideApp" & vbCrLf & "UnregisteredApp" & vbCrLf)
        ' A title missing from applications.txt raises UnknownApp. A listed title with no
        ' installation raises AppNotInstalled.
        Assert.Throws(Of ProjectExceptions.UnknownApp)(Sub() Util.patchApplication("NoSuchApp"))
        Assert.Throws(Of ProjectExceptions.AppNotInstalled)(Sub() Util.patchApplication("NotInstalledApp"))

        ' Each app is installed at 1.0.0 with a single listed patch, 1.0.1, so each failure comes
        ' from that app's own zip.
        For Each appTitle As String In New String() {"NoScriptApp", "MissingFileApp", "OutsideApp", "UnregisteredApp"}
            install(appTitle, "1.0.0")
            serveFile(appTitle & ".txt", "1.0.1" & vbCrLf)
        Next
        ' A zip with no patch.sc raises ZipEntryNotFound.
        servePatch("NoScriptApp-1.0.1.zip", "data.txt", "patched")
        Assert.Throws(Of ProjectExceptions.ZipEntryNotFound)(Sub() Util.patchApplication("NoScriptApp"))

        ' A COPY line naming a file the zip lacks raises a plain Exception.
        servePatch("MissingFileApp-1.0.1.zip", "patch.sc", "COPY data.txt" & vbCrLf)
        StringAssert.EndsWith("was not found in patch.", Assert.Throws(Of Exception)(Sub() Util.patchApplication("MissingFileApp")).Message)

        servePatch("OutsideApp-1.0.1.zip", "patch.sc", "COPY ../outside.txt" & vbCrLf, "../outside.txt", "patched")
        StringAssert.EndsWith("is outside the installation folder.", Assert.Throws(Of Exception)(Sub() Util.patchApplication("OutsideApp")).Message)
        ' The copy is refused before anything is written outside the folder, and the version stays
        ' at 1.0.0.
        Assert.IsFalse(File.Exists(Path.Combine(serverFolder, "outside.txt")))
        Assert.AreEqual("1.0.0", UpdateAgentUtil.getInstallationVersion("OutsideApp"))

        ' regsvr32 fails on a file that is not there, and the version stays.
        servePatch("UnregisteredApp-1.0.1.zip", "patch.sc", "REGISTER missing.dll" & vbCrLf)
        ' regsvr32 returns 1 for a missing file, and the failed REGISTER line surfaces as an
        ' Exception.
        StringAssert.EndsWith("could not be registered.", Assert.Throws(Of Exception)(Sub() Util.patchApplication("UnregisteredApp")).Message)
        Assert.AreEqual("1.0.0", UpdateAgentUtil.getInstallationVersion("UnregisteredApp"))
    End Sub

    <Test()> Public Sub patchApplicationsPatchesOnlyInstalledOnes()
        ' AbsentApp is listed and has a version file but is never installed, so patchApplications
        ' has to skip it for the call to succeed.
        serveFile("applications.txt", "AbsentApp" & vbCrLf & "InstalledApp" & vbCrLf)
        serveFile("AbsentApp.txt", "1.0.1" & vbCrLf)
        serveFile("InstalledApp.txt", "1.0.1" & vbCrLf)
        servePatch("InstalledApp-1.0.1.zip", "patch.sc", "COPY data.txt" & vbCrLf, "data.txt", "patched")
        install("InstalledApp", "1.0.0")

        ' AbsentApp has no patch zip on the server, so patching it would fail.
        Util.patchApplications()

        Assert.AreEqual("1.0.1", UpdateAgentUtil.getInstallationVersion("InstalledApp"))
        Assert.AreEqual("patched", File.ReadAllText(Path.Combine(installFolder, "data.txt")))
        ' An application that is not installed reports its version as the empty string.
        Assert.AreEqual("", UpdateAgentUtil.getInstallationVersion("AbsentApp"))
    End Sub
End Class
