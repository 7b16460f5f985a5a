Imports System.IO
Imports NUnit.Framework

<TestFixture()> Public Class LogTest
	Inherits IxneLiaTest

	Private logPath As String

	<SetUp()> Public Overrides Sub SetUp()
		MyBase.SetUp()
		' Each test starts with no log file at this path.
		logPath = Path.Combine(TemporaryDirectory, "LogTest.txt")
		File.Delete(logPath)
	End Sub

	<Test()> Public Sub entriesFollowTheLevel()
		Dim theLog As New LogFile(logPath)
		' At Essential level a Verbose entry is dropped. Written entries appear after "] - ", so a
		' bracketed prefix comes before each text.
		theLog.Level = LogFile.LogLevel.Essential
		theLog.logEvent("verbose entry", LogFile.LogLevel.Verbose)
		theLog.logEvent("essential entry", LogFile.LogLevel.Essential)
		StringAssert.Contains("] - essential entry", File.ReadAllText(logPath))
		StringAssert.DoesNotContain("verbose entry", File.ReadAllText(logPath))

		theLog.Level = LogFile.LogLevel.Verbose
		theLog.logEvent("verbose entry", LogFile.LogLevel.Verbose)
		StringAssert.Contains("] - verbose entry", File.ReadAllText(logPath))
	End Sub

	<Test()> Public Sub cleanKeepsTheLast30000Bytes()
		' The file is 45,000 bytes long. i Mod 251 keeps every value within a byte while still
		' varying along the file.
		Dim bytes(44999) As Byte
		For i As Integer = 0 To bytes.Length - 1
			bytes(i) = i Mod 251
		Next
		File.WriteAllBytes(logPath, bytes)

		' Clean keeps only the last 30,000 bytes: 45,000 − 30,000 = 15,000, so kept(0) is
		' bytes(15000) and kept(29999) is bytes(44999).
		Call New LogFile(logPath).Clean()

		Dim kept As Byte() = File.ReadAllBytes(logPath)
		Assert.AreEqual(30000, kept.Length)
		Assert.AreEqual(bytes(15000), kept(0))
		Assert.AreEqual(bytes(44999), kept(29999))
		Assert.IsFalse(File.Exists(logPath & ".archive"))
	End Sub

	<Test()> Public Sub logEntryFlushWritesItsTextAndTheElapsedTime()
		Dim entry As New LogEntry(New LogFile(logPath), "copying")
		entry.Append(" 3 files")
		' Flush writes the constructor text, then the appended text, then its own text, followed
		' by the elapsed time as bracketed two-digit groups separated by colons.
		entry.Flush(", done")
		StringAssert.IsMatch("copying 3 files, done \[\d\d:\d\d:\d\d", File.ReadAllText(logPath))
	End Sub
End Class
