Namespace ErrorHandling
''' <summary>
''' Error dialog opened by DisplayError: the heading and message, and the details behind the
''' Details button when ShowDetailsBttn is set.
''' </summary>
Public Class FeedbackForm
	Private _appName As String
	Private _appVersion As String

	Public WriteOnly Property AppName() As String
		Set(ByVal Value As String)
			_appName = Value
			lblApplication.Text = _appName & " " & _appVersion
		End Set
	End Property

	Public WriteOnly Property AppVersion() As String
		Set(ByVal Value As String)
			_appVersion = Value
			lblApplication.Text = _appName & " " & _appVersion
		End Set
	End Property

	Public WriteOnly Property ErrorHeading() As String
		Set(ByVal Value As String)
			lblHeading.Text = Value
		End Set
	End Property

	Public WriteOnly Property ErrorMessage() As String
		Set(ByVal Value As String)
			lblMessage.Text = Value
		End Set
	End Property

	Public WriteOnly Property ErrorDetails() As String
		Set(ByVal Value As String)
			txtDetails.Text = Value
		End Set
	End Property

	Public WriteOnly Property ShowDetailsBttn() As Boolean
		Set(ByVal Value As Boolean)
			cmdDetails.Visible = Value
		End Set
	End Property

	Private Sub cmdDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDetails.Click
		' The details open once below the buttons; the button is then no longer needed.
		cmdDetails.Visible = False
		txtDetails.Visible = True
		Me.ClientSize = New Size(Me.ClientSize.Width, txtDetails.Bottom + 12)
	End Sub

	Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub

End Class
End Namespace
