Imports System.IO
Imports NUnit.Framework

<TestFixture()> Public Class ConfigTest
	Inherits IxneLiaTest

	''' <summary>
	''' This path sits in the fixture's temporary directory and is rebuilt before each test.
	''' </summary>
	Private iniFile As String

	<SetUp()> Public Overrides Sub SetUp()
		MyBase.SetUp()
		iniFile = Path.Combine(TemporaryDirectory, "ConfigTest.ini")
		' Deleting the file first means each test starts from an empty ini. setFilename then sends
		' every later Config call to that file.
		File.Delete(iniFile)
		Config.setFilename(iniFile)
	End Sub

	<Test()> Public Sub settingsReadBackFromTheIniFile()
		Config.SetSetting("Section", "Name", "value")
		Assert.AreEqual("value", Config.getSetting("Section", "Name"))
		' Reading through a separate IniFile shows that SetSetting wrote the value to disk, not
		' only into Config.
		Assert.AreEqual("value", New IniFile(iniFile).getIniParameter("Section", "Name"))
		Assert.AreEqual("default", Config.getSetting("Section", "Missing", "default"))

		' Every later call reads the other file.
		Config.setFilename(TestDataDirectory & "\program.ini")
		Assert.AreEqual("Verbose", Config.getSetting("LogFile", "Level"))
		' The key written earlier lives only in the first file, so after the switch it reads as
		' Nothing.
		Assert.IsNull(Config.getSetting("Section", "Name"))
	End Sub

	<Test()> Public Sub typedSettingsFallBackToTheDefault()
		Config.SetSetting("Typed", "Boolean", "true")
		Config.SetSetting("Typed", "Integer", "42")
		Config.SetSetting("Typed", "YesNo", "yes")
		Config.SetSetting("Typed", "Bad", "maybe")

		Assert.IsTrue(Config.getBooleanSetting("Typed", "Boolean", False))
		' "maybe" parses as none of the types, so each typed getter returns its default: False, 7
		' and No.
		Assert.IsFalse(Config.getBooleanSetting("Typed", "Bad", False))
		Assert.AreEqual(42, Config.getIntegerSetting("Typed", "Integer", 7))
		Assert.AreEqual(7, Config.getIntegerSetting("Typed", "Bad", 7))
		Assert.AreEqual(Config.YesNoOption.Yes, Config.getYesNoSetting("Typed", "YesNo", Config.YesNoOption.No))
		Assert.AreEqual(Config.YesNoOption.No, Config.getYesNoSetting("Typed", "Bad", Config.YesNoOption.No))
		' getEnumSetting takes the enum's Type and, for a missing key, returns the given default.
		Assert.AreEqual(LogFile.LogLevel.Essential, Config.getEnumSetting("Typed", "Missing", GetType(LogFile.LogLevel), LogFile.LogLevel.Essential))
	End Sub
End Class
