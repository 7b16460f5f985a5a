Imports NUnit.Framework

<TestFixture()> Public Class RegistryUtilTest
	''' <summary>
	''' The same key is used in both hives and rewritten on every run, so values left from earlier
	''' runs are overwritten.
	''' </summary>
	Const key As String = "SOFTWARE\IxneLia\RegistryUtilTest"

	<Test()> Public Sub valuesInCurrentUserAndLocalMachine()
		RegistryUtil.SetValue(key, "Text", "user", RegistryUtil.AccessType.CurrentUser)
		RegistryUtil.SetValue(key, "Text", "machine", RegistryUtil.AccessType.LocalMachine)
		RegistryUtil.SetValue(key, "Number", 42, RegistryUtil.AccessType.CurrentUser)

		Assert.AreEqual("user", RegistryUtil.GetValue(key, "Text", Nothing, RegistryUtil.AccessType.CurrentUser))
		' When no access type is passed, GetValue reads the LocalMachine value ("machine") rather
		' than the CurrentUser one.
		Assert.AreEqual("machine", RegistryUtil.GetValue(key, "Text"))
		' The number is stored as 42 but comes back from GetValue as the text "42".
		Assert.AreEqual("42", RegistryUtil.GetValue(key, "Number", Nothing, RegistryUtil.AccessType.CurrentUser))
		' Integers are stored as numbers, not as text.
		Assert.AreEqual(42, Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key).GetValue("Number"))
	End Sub

	<Test()> Public Sub missingKeyOrValueGivesTheDefault()
		RegistryUtil.SetValue(key, "Text", "machine", RegistryUtil.AccessType.LocalMachine)
		Assert.AreEqual("default", RegistryUtil.GetValue(key, "Missing", "default", RegistryUtil.AccessType.LocalMachine))
		' A missing subkey gives the default in CurrentUser as well as in LocalMachine.
		Assert.AreEqual("default", RegistryUtil.GetValue(key & "\Missing", "Text", "default", RegistryUtil.AccessType.CurrentUser))
		' When no default is passed, a missing key gives the empty string, not Nothing.
		Assert.AreEqual("", RegistryUtil.GetValue(key & "\Missing", "Text"))
	End Sub
End Class
