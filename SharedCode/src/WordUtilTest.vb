' Checks that the Word process count goes from 0 to 1 to 2 as COM instances start, and back to 0
' after KillWordApplications returns True. setUp and teardown kill every Word process, so the test
' starts and ends with none running.
Imports NUnit.Framework

<TestFixture()> Public Class WordUtilTest
    Dim _wordApplication As Object
    ''' <summary>
    ''' Makes the ProgID "Word.Application.11".
    ''' </summary>
    Private wordVersion As Short = 11

    <Test()> Public Sub testGetWordsRunningAndNumber()

        Assert.AreEqual(0, WordUtil.getNumberOfWordsRunning())
        Assert.IsFalse(WordUtil.AreAnyWordsRunning)

        _wordApplication = CreateObject("Word.Application." & CStr(wordVersion))
        Assert.AreEqual(1, WordUtil.getNumberOfWordsRunning)
        Assert.IsTrue(WordUtil.AreAnyWordsRunning)
        _wordApplication = CreateObject("Word.Application." & CStr(wordVersion))
        Assert.AreEqual(2, WordUtil.getNumberOfWordsRunning)
        Assert.IsTrue(WordUtil.AreAnyWordsRunning)

        Assert.IsTrue(WordUtil.KillWordApplications())

        Assert.AreEqual(0, WordUtil.getNumberOfWordsRunning)
        Assert.IsFalse(WordUtil.AreAnyWordsRunning)
    End Sub

    <SetUp()> Public Sub setUp()
        WordUtil.KillWordApplications()
    End Sub

    <TearDown()> Public Sub teardown()
        WordUtil.KillWordApplications()
    End Sub

End Class
