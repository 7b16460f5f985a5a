''' <summary>
''' Picture box that draws only its Icon at the top-left corner, in place of the base painting, when
''' Icon is set; with no icon it paints normally.
''' </summary>
Public Class PictureBoxEx

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Private mIcon As System.Drawing.Icon
	Public Property Icon() As System.Drawing.Icon
		Get
			Return mIcon
		End Get
		Set(ByVal Value As System.Drawing.Icon)
			mIcon = Value
		End Set
	End Property

	Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
		If (mIcon Is Nothing) Then
			MyBase.OnPaint(pe)
		Else
			pe.Graphics.DrawIcon(mIcon, 0, 0)
		End If
	End Sub

End Class
