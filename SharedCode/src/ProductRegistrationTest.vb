Imports NUnit.Framework

<TestFixture()> Public Class ProductRegistrationTest
	Inherits IxneLiaTest

	<Test(), Timeout(20000)> Public Sub okSavesNameAndCompany()
		Dim registration As New ProductRegistration.Form
		' The fields are filled and OK is clicked from Shown, so ShowDialog returns OK with no
		' user involved.
		AddHandler registration.Shown, Sub()
										   registration.txtName.Text = "Ada Lovelace"
										   registration.txtCompany.Text = "Analytical Engines"
										   registration.cmdOK.PerformClick()
									   End Sub
		Assert.AreEqual(DialogResult.OK, registration.ShowDialog())
		' OK stores both fields under the Registration section of the ini that Config points at.
		Assert.AreEqual("Ada Lovelace", Config.getSetting("Registration", "Name"))
		Assert.AreEqual("Analytical Engines", Config.getSetting("Registration", "Company"))

		' The next dialog opens with the saved values; Cancel leaves them.
		Dim shownName As String = Nothing
		' A new form opens with the saved values; shownName captures the name it shows before that
		' name is overwritten.
		registration = New ProductRegistration.Form
		AddHandler registration.Shown, Sub()
										   shownName = registration.txtName.Text
										   registration.txtName.Text = "Someone Else"
										   ' Cancel throws away the edited name, so
										   ' RegistrationInfo.Name still gives the saved one.
										   registration.cmdCancel.PerformClick()
									   End Sub
		Assert.AreEqual(DialogResult.Cancel, registration.ShowDialog())
		Assert.AreEqual("Ada Lovelace", shownName)
		Assert.AreEqual("Ada Lovelace", ProductRegistration.RegistrationInfo.Name)
	End Sub

	''' <summary>
	''' The Ignore setter writes "Yes" through Config. Fresh RegistrationInfo instances read that
	''' value back, so it is kept in the file rather than in the instance.
	''' </summary>
	<Test()> Public Sub ignoreRoundTrip()
		Dim info As New ProductRegistration.RegistrationInfo
		info.Ignore = True
		Assert.AreEqual("Yes", Config.getSetting("Registration", "Ignore"))
		Assert.IsTrue(New ProductRegistration.RegistrationInfo().Ignore)
		info.Ignore = False
		Assert.IsFalse(New ProductRegistration.RegistrationInfo().Ignore)
	End Sub
End Class
