' Tests the IniFile reader and writer through one shared instance that SetUp resets before every
' test. SetUp points it back at test.ini beside the running assembly and deletes that file, so
' each test starts with no file and no values. The section tests redirect the same instance to a
' fixture in the test data folder, or to a fresh file in the temporary folder.
Imports System.IO
Imports NUnit.Framework
<TestFixture()> Public Class IniFileTest
	Inherits IxneLiaTest

	Dim myTempDir As String
	Dim testRoot As String
	<SetUp()> Overrides Sub SetUp()
		MyBase.SetUp()

		' File.Delete does not throw when the file is missing. Tests that point the shared instance
		' at another file are undone here.
		testIni.filePath = filename
		File.Delete(filename)
		Assert.IsFalse(FileUtil.FileExists(filename))

		' Both folders come from the base SetUp, so MyBase.SetUp must run before these lines.
		myTempDir = TemporaryDirectory & "\SharedCode\IniFile\"
		testRoot = TestDataDirectory & "\SharedCode\IniFile\"

	End Sub

	''' <summary>
	''' Shared fields are set when the class loads, before any SetUp runs, so testIni is built once
	''' and reused by every test.
	''' </summary>
	Private Shared filename As String = AppDomain.CurrentDomain.BaseDirectory & "\test.ini"
	Private Shared testIni As New IniFile(filename)

	''' <summary>
	''' With no file on disk, a Nothing section or a Nothing name still returns the given default
	''' rather than failing.
	''' </summary>
	<Test()> Sub testGetNonExistingIniParameterWithDefault()
		Assert.AreEqual("def1", testIni.getIniParameter(Nothing, "parameter1", "def1"))
		Assert.AreEqual("def1", testIni.getIniParameter("section1", Nothing, "def1"))
		Assert.AreEqual("def1", testIni.getIniParameter("section1", "parameter1", "def1"))
	End Sub

	<Test()> Sub testGetNonExistingIniParameter()
		Assert.IsNull(testIni.getIniParameter(Nothing, "parameter1"))
		Assert.IsNull(testIni.getIniParameter("section1", Nothing))
		Assert.IsNull(testIni.getIniParameter("section1", "parameter1"))
	End Sub

	<Test()> Sub testSetIniParameter()
		testIni.setIniParameter("section1", "parameter1", "value1")
		Assert.AreEqual("value1", testIni.getIniParameter("section1", "parameter1"))

		testIni.setIniParameter("section1", "parameter1", "value2")
		Assert.AreEqual("value2", testIni.getIniParameter("section1", "parameter1"))
	End Sub

	<Test()> Sub testCreatesIniFile()
		testIni.setIniParameter("section1", "parameter1", "value1")
		Assert.IsTrue(FileUtil.FileExists(filename))
	End Sub

	<Test()> Sub GetIniSection()
		Dim myfile As String = Path.Combine(testRoot, "GetIniSection.ini")
		testIni.filePath = myfile
		' Reads an existing fixture file, so this test needs GetIniSection.ini in the test data
		' folder.
		Dim myHashTable As Hashtable = testIni.GetINISection("mysection")
		Assert.AreEqual("value1", myHashTable(("name1")))
		Assert.AreEqual("value2", myHashTable(("name2")))
	End Sub

	<Test()> Sub SetIniSection()

		Dim myfile As String = Path.Combine(TemporaryDirectory, "SetIniSection.ini")
		' Removes output from an earlier run, so the values checked below can only come from this
		' SetINISection call.
		File.Delete(myfile)
		testIni.filePath = myfile
		Dim myHashTable As New Hashtable
		myHashTable.Add("name1", "value1")
		myHashTable.Add("name2", "value2")
		testIni.SetINISection("mysection", myHashTable)

		Assert.AreEqual("value1", testIni.getIniParameter("mysection", "name1"))
		Assert.AreEqual("value2", testIni.getIniParameter("mysection", "name2"))
	End Sub

End Class
