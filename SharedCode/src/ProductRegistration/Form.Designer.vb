Namespace ProductRegistration
Partial Class Form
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

    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.txtName = New System.Windows.Forms.TextBox
		Me.txtCompany = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdCancel.Location = New System.Drawing.Point(254, 92)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(74, 24)
		Me.cmdCancel.TabIndex = 105
		Me.cmdCancel.Text = "Ca&ncel"
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdOK.Location = New System.Drawing.Point(173, 92)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(74, 24)
		Me.cmdOK.TabIndex = 104
		Me.cmdOK.Text = "&OK"
		'
		'Label1
		'
		Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label1.Location = New System.Drawing.Point(3, 85)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(326, 2)
		Me.Label1.TabIndex = 106
		Me.Label1.Text = "Label1"
		'
		'txtName
		'
		Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtName.Location = New System.Drawing.Point(105, 18)
		Me.txtName.Name = "txtName"
		Me.txtName.Size = New System.Drawing.Size(201, 20)
		Me.txtName.TabIndex = 107
		Me.txtName.Text = ""
		'
		'txtCompany
		'
		Me.txtCompany.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtCompany.Location = New System.Drawing.Point(105, 48)
		Me.txtCompany.Name = "txtCompany"
		Me.txtCompany.Size = New System.Drawing.Size(201, 20)
		Me.txtCompany.TabIndex = 108
		Me.txtCompany.Text = ""
		'
		'Label2
		'
		Me.Label2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label2.Location = New System.Drawing.Point(6, 18)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(96, 23)
		Me.Label2.TabIndex = 109
		Me.Label2.Text = "Name:"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label3
		'
		Me.Label3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label3.Location = New System.Drawing.Point(6, 48)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(96, 23)
		Me.Label3.TabIndex = 110
		Me.Label3.Text = "Company:"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Form
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(333, 121)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.txtCompany)
		Me.Controls.Add(Me.txtName)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Form"
		Me.ShowInTaskbar = False
		Me.Text = "Register"
		Me.ResumeLayout(False)

	End Sub
End Class
End Namespace
