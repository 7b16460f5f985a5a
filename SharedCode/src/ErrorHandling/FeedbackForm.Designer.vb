Namespace ErrorHandling
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FeedbackForm
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents lblHeading As System.Windows.Forms.Label
	Friend WithEvents lblMessage As System.Windows.Forms.Label
	Friend WithEvents lblApplication As System.Windows.Forms.Label
	Friend WithEvents txtDetails As System.Windows.Forms.TextBox
	Friend WithEvents cmdDetails As System.Windows.Forms.Button
	Friend WithEvents cmdClose As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.lblHeading = New System.Windows.Forms.Label
		Me.lblMessage = New System.Windows.Forms.Label
		Me.lblApplication = New System.Windows.Forms.Label
		Me.txtDetails = New System.Windows.Forms.TextBox
		Me.cmdDetails = New System.Windows.Forms.Button
		Me.cmdClose = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'lblHeading
		'
		Me.lblHeading.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
		Me.lblHeading.Location = New System.Drawing.Point(12, 12)
		Me.lblHeading.Name = "lblHeading"
		Me.lblHeading.Size = New System.Drawing.Size(376, 20)
		Me.lblHeading.TabIndex = 0
		'
		'lblMessage
		'
		Me.lblMessage.Location = New System.Drawing.Point(12, 36)
		Me.lblMessage.Name = "lblMessage"
		Me.lblMessage.Size = New System.Drawing.Size(376, 48)
		Me.lblMessage.TabIndex = 1
		'
		'lblApplication
		'
		Me.lblApplication.Location = New System.Drawing.Point(12, 92)
		Me.lblApplication.Name = "lblApplication"
		Me.lblApplication.Size = New System.Drawing.Size(210, 23)
		Me.lblApplication.TabIndex = 2
		Me.lblApplication.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'cmdDetails
		'
		Me.cmdDetails.Location = New System.Drawing.Point(232, 92)
		Me.cmdDetails.Name = "cmdDetails"
		Me.cmdDetails.Size = New System.Drawing.Size(74, 24)
		Me.cmdDetails.TabIndex = 4
		Me.cmdDetails.Text = "&Details"
		Me.cmdDetails.Visible = False
		'
		'cmdClose
		'
		Me.cmdClose.Location = New System.Drawing.Point(314, 92)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(74, 24)
		Me.cmdClose.TabIndex = 3
		Me.cmdClose.Text = "&Close"
		'
		'txtDetails
		'
		Me.txtDetails.Location = New System.Drawing.Point(12, 124)
		Me.txtDetails.Multiline = True
		Me.txtDetails.Name = "txtDetails"
		Me.txtDetails.ReadOnly = True
		Me.txtDetails.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtDetails.Size = New System.Drawing.Size(376, 150)
		Me.txtDetails.TabIndex = 5
		Me.txtDetails.Visible = False
		Me.txtDetails.WordWrap = False
		'
		'FeedbackForm
		'
		Me.AcceptButton = Me.cmdClose
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(400, 124)
		Me.Controls.Add(Me.lblHeading)
		Me.Controls.Add(Me.lblMessage)
		Me.Controls.Add(Me.lblApplication)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdDetails)
		Me.Controls.Add(Me.txtDetails)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FeedbackForm"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Error"
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
