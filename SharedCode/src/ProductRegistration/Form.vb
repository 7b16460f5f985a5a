' Registration dialog that shows the name and company stored in RegistrationInfo, lets the user
' edit them and writes them back. OK needs a non-empty name. DialogResult becomes OK only after
' both values are stored. Cancel or Escape returns Cancel.
Namespace ProductRegistration
Public Class Form
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Public WriteOnly Property ApplicationName() As String
        Set(ByVal Value As String)
            Me.Text = "Register " & Value
        End Set
    End Property

    Friend Property RegistrationName() As String
        Get
            Return txtName.Text
        End Get
        Set(ByVal Value As String)
            txtName.Text = Value
        End Set
    End Property

    Friend Property RegistrationCompany() As String
        Get
            Return txtCompany.Text
        End Get
        Set(ByVal Value As String)
            txtCompany.Text = Value
        End Set
    End Property


#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' An empty name keeps the dialog open; otherwise it closes even if saving failed, and in that
    ''' case DialogResult was never set to OK.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		If txtName.Text = "" Then
			MsgBox("Please fillout the Name field before you continue.", MsgBoxStyle.Exclamation)
		Else
			SaveRegistrationInfo()
			Me.Close()
		End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CancelButton = cmdCancel
        Me.AcceptButton = cmdOK
        Me.CenterToParent()

        Try
			' If reading the stored values fails, the error is only logged, and the dialog still
			' opens with whichever fields were already filled.
			txtName.Text = RegistrationInfo.Name
            txtCompany.Text = RegistrationInfo.Company
        Catch exc As Exception
            Log.logEvent("Registration ERROR while Reading fields:: " & exc.ToString)
        End Try

        txtName.Select()
        txtName.Focus()
    End Sub

    Private Sub SaveRegistrationInfo()
		Try
			RegistrationInfo.Name = txtName.Text
			RegistrationInfo.Company = txtCompany.Text

			Me.DialogResult = DialogResult.OK
		Catch exc As Exception
			MsgBox("An unexpected error while trying to save Registration information.")
		End Try
	End Sub

#End Region

End Class
End Namespace
