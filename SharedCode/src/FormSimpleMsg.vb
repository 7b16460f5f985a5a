Public Class FormSimpleMsg
	Public WriteOnly Property Title() As String
		Set(ByVal Value As String)
			Me.Text = Value
		End Set
	End Property

	Public WriteOnly Property Message() As String
		Set(ByVal Value As String)
			lblMessage.Text = Value
		End Set
	End Property

	Private Sub FormSimpleMsg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Center on the owner only when there is one and it is not minimized. Otherwise center on
		' the screen.
		If Not Me.Owner Is Nothing AndAlso Me.Owner.WindowState <> FormWindowState.Minimized Then
			Me.CenterToParent()
		Else
			Me.CenterToScreen()
		End If
	End Sub

End Class
