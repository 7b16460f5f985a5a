' NUnit tests for the version rules in UpdateAgentUtil. They check that isPatchNeeded refuses
' patches across major versions and accepts newer ones within a major. They also check that
' calculateLong keeps each version part in order, including builds in the thousands. setUp runs
' before every test and rebuilds three small line lists as UTF-16 bytes.
Imports System.Text
Imports NUnit.Framework

<TestFixture()> Public Class UpdateAgentUtilTest
    Private applicationListFile As Byte()
    Private touchTypeVersionFile As Byte()
    Private slingShotVersionFile As Byte()

    <Test()> Public Sub testIsPatchNeeded()
        Dim installedVersion As String
        Dim patchVersion As String

        'make sure version number is smaller
        installedVersion = "0.0.0"
        patchVersion = "0.0.1"
        Assert.IsTrue(UpdateAgentUtil.isPatchNeeded(installedVersion, patchVersion))

        'make sure version number is smaller even if different position number
        patchVersion = "0.0.0"
        installedVersion = "0.1.0"
        ' The arguments go in swapped, so "0.0.0" is the installed version and "0.1.0" the patch:
        ' 0 < 1,000,000 gives True.
        Assert.IsTrue(UpdateAgentUtil.isPatchNeeded(patchVersion, installedVersion))

        'make sure version number is smaller even if there are two differneces
        patchVersion = "0.0.0"
        installedVersion = "0.1.1"
        ' Again swapped: 0 against 1,000,001.
        Assert.IsTrue(UpdateAgentUtil.isPatchNeeded(patchVersion, installedVersion))

        'major versions (position 1) differ - no automatic patch
        patchVersion = "0.0.0"
        installedVersion = "1.0.0"
        ' Installed "0.0.0" and patch "1.0.0" have majors "0" and "1", so False comes back before
        ' any numeric check.
        Assert.IsFalse(UpdateAgentUtil.isPatchNeeded(patchVersion, installedVersion))
    End Sub

    <Test()> Public Sub testCalculateLong()
        ' Declared As Object to match calculateLong's ByRef Object parameter; the string literals
        ' are passed as temporary copies.
        Dim versionString1 As Object
        Dim versionString2 As Object

        'first the last position
        versionString1 = "0.0.0"
        Assert.IsTrue(UpdateAgentUtil.calculateLong(versionString1) < UpdateAgentUtil.calculateLong("0.0.1"))
        versionString1 = "1.0.0"
        Assert.IsTrue(UpdateAgentUtil.calculateLong(versionString1) < UpdateAgentUtil.calculateLong("1.0.1"))

        'then the middle position
        versionString1 = "1.0.0"
        Assert.IsTrue(UpdateAgentUtil.calculateLong(versionString1) < UpdateAgentUtil.calculateLong("1.1.0"))
        versionString1 = "1.0.0"
        ' 1,000,000,000 against 1,001,000,001.
        Assert.IsTrue(UpdateAgentUtil.calculateLong(versionString1) < UpdateAgentUtil.calculateLong("1.1.1"))

        'then the first position
        versionString1 = "1.0.0"
        Assert.IsTrue(UpdateAgentUtil.calculateLong(versionString1) < UpdateAgentUtil.calculateLong("2.0.0"))
        versionString1 = "1.1.1"
        ' 1,001,000,001 < 2,002,000,002.
        Assert.IsTrue(UpdateAgentUtil.calculateLong(versionString1) < UpdateAgentUtil.calculateLong("2.2.2"))
        versionString1 = "3.0.0"
        Assert.IsTrue(UpdateAgentUtil.calculateLong(versionString1) < UpdateAgentUtil.calculateLong("3.1.0"))

        versionString1 = "1.0.101"
        Assert.IsTrue(UpdateAgentUtil.calculateLong(versionString1) < UpdateAgentUtil.calculateLong("1.0.102"))
        versionString1 = "1.0.501"
        Assert.IsTrue(UpdateAgentUtil.calculateLong(versionString1) < UpdateAgentUtil.calculateLong("1.0.502"))
        versionString1 = "1.0.1000"
        ' 1,000,001,000 against 1,000,001,001; a build past 999 still stays inside the build slot
        ' below 1,000,000.
        Assert.IsTrue(UpdateAgentUtil.calculateLong(versionString1) < UpdateAgentUtil.calculateLong("1.0.1001"))
        versionString1 = "1.1.1000"
        Assert.IsTrue(UpdateAgentUtil.calculateLong(versionString1) < UpdateAgentUtil.calculateLong("1.1.1001"))
    End Sub

    <SetUp()> Public Sub setUp()
        'setup fakey update server
        Dim encoding As New UnicodeEncoding
        ' UnicodeEncoding writes two bytes per character, so each file holds two lines plus their
        ' line breaks in UTF-16.
        applicationListFile = encoding.GetBytes("TouchType" + vbCrLf + "SlingShot" + vbCrLf)
        touchTypeVersionFile = encoding.GetBytes("1.2.0" + vbCrLf + "1.2.20" + vbCrLf)
        slingShotVersionFile = encoding.GetBytes("1.2.0" + vbCrLf + "1.2.1" + vbCrLf)
    End Sub

End Class
