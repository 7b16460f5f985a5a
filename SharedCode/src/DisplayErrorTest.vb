Imports System.IO
Imports NUnit.Framework

<TestFixture()> Public Class DisplayErrorTest

	<Test(), Timeout(20000)> Public Sub showErrorLogsAndShowsTheError()
		Dim parent As New Form
		Dim shown As ErrorHandling.FeedbackForm = Nothing
		Dim detailsShown As Boolean
		' Reads the dialog once it is open, then closes it as a user would.
		Dim closer As New Timer
		closer.Interval = 500
		AddHandler closer.Tick, Sub()
									' The timer is stopped first so the handler runs only once.
									closer.Stop()
									' The dialog is found as the parent's first owned form, which
									' only works because ShowError is given parent as its owner.
									shown = CType(parent.OwnedForms(0), ErrorHandling.FeedbackForm)
									shown.cmdDetails.PerformClick()
									detailsShown = shown.txtDetails.Visible
									shown.cmdClose.PerformClick()
								End Sub
		closer.Start()

		' This call returns only after the Tick handler has clicked Close.
		ErrorHandling.DisplayError.ShowError("SharedCode", "1.0", "Save failed", "The disk is full.", New IOException("disk full"), parent)

		Assert.AreEqual("Save failed", shown.lblHeading.Text)
		Assert.AreEqual("The disk is full.", shown.lblMessage.Text)
		' The details begin with the heading, then "::", then the exception's type and message.
		StringAssert.StartsWith("Save failed:: System.IO.IOException: disk full", shown.txtDetails.Text)
		Assert.IsTrue(detailsShown)
		Assert.IsTrue(shown.IsDisposed)
		' The same details text is also appended to the log file.
		StringAssert.Contains("Save failed:: System.IO.IOException: disk full", File.ReadAllText(Log.FilePath))
	End Sub
End Class
