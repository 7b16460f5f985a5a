Imports System.Threading

Namespace ErrorHandling
	Public Class DisplayError

		''' <summary>
		''' Logs first, then shows the dialog, so the error is recorded even if the dialog cannot be
		''' shown. Both exc and parentForm must be set, because exc.ToString and
		''' parentForm.InvokeRequired are called unguarded.
		''' </summary>
		Public Shared Sub ShowError(ByVal appTitle As String, ByVal appVersion As String, ByVal heading As String, ByVal message As String, ByVal exc As Exception, ByVal parentForm As Form)
			If heading = "" Then
				heading = "An unexpected error has occurred."
			End If

			' For heading "Save failed" the details read "Save failed:: System.IO.IOException:
			' ..." followed by the stack trace.
			Dim details As String = heading & ":: " & exc.ToString
			Log.logEvent(details)

			Dim args As New FeedbackFormArgs
			args.appTitle = appTitle
			args.appVersion = appVersion
			args.heading = heading
			args.message = message
			args.details = details
			args.showDetails = True
			args.exc = exc
			args.parentForm = parentForm

			DisplayFeedbackForm(Thread.CurrentThread, args)
		End Sub

		Public Shared Sub ShowSimpleError()

		End Sub

		Public Shared Sub ShowWebError()

		End Sub

		Public Shared Sub ShowWarning()

		End Sub

#Region "     Delegate methods for process-wide Control updates"
		''' <summary>
		''' Invoke blocks the calling thread until the dialog is closed, because ShowDialog runs
		''' inside the marshalled call.
		''' </summary>
		Private Shared Sub DisplayFeedbackForm(ByVal sender As Object, ByVal e As FeedbackFormArgs)
			'Ensure the Control is not on a different thread
			'If it is, this sub will run again, but on the thread the control was created on
			If e.parentForm.InvokeRequired Then
				Dim d As New DisplayFeedbackFormDel(AddressOf DisplayFeedbackForm)
				e.parentForm.Invoke(d, New Object() {sender, e})
			Else
				Dim frm As New FeedbackForm
				' Owner keeps the dialog above the parent form.
				frm.Owner = e.parentForm
				frm.Text = e.appTitle & " Error"

				frm.AppVersion = e.appVersion
				frm.AppName = e.appTitle
				frm.ErrorHeading = e.heading
				frm.ErrorMessage = e.message
				frm.ErrorDetails = e.details
				frm.ShowDetailsBttn = e.showDetails
				frm.ShowDialog()
				frm.Dispose()
			End If
		End Sub

		Private Shared Sub DisplayMessageBox(ByVal sender As Object, ByVal e As MessageBoxArgs)
			'Ensure the Control is not on a different thread
			'If it is, this sub will run again, but on the thread the control was created on
			If e.parentForm.InvokeRequired Then
				Dim d As New DisplayMessageBoxDel(AddressOf DisplayMessageBox)
				e.parentForm.Invoke(d, New Object() {sender, e})
			Else
				MsgBox(e.message, MsgBoxStyle.Exclamation, e.title)
			End If
		End Sub

#End Region

#Region "     Utility Classes"

		Private Delegate Sub DisplayFeedbackFormDel(ByVal sender As Object, ByVal e As FeedbackFormArgs)
		Private Class FeedbackFormArgs
			Public appTitle As String
			Public appVersion As String
			Public heading As String
			Public message As String
			Public details As String
			Public showDetails As Boolean
			Public exc As Exception
			Public parentForm As Form
		End Class

		Private Delegate Sub DisplayMessageBoxDel(ByVal sender As Object, ByVal e As MessageBoxArgs)
		Private Class MessageBoxArgs
			Public title As String
			Public message As String
			Public parentForm As Form
		End Class

#End Region

	End Class
End Namespace
