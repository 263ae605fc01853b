Partial Class AlphaBlendedForm
	Inherits System.Windows.Forms.Form

	Private Sub InitializeComponent()
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 16)
		Me.ClientSize = New System.Drawing.Size(m_originalBitmap.Width, m_originalBitmap.Height)
		' Remove the control box so the form will only display an icon
		Me.ControlBox = False
		' This is a borderless form
		Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
		' The form won't show in the taskbar
		Me.ShowInTaskbar = False
		Me.StartPosition = Windows.Forms.FormStartPosition.CenterScreen
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.TopMost = True
		Me.Name = "AlphaBlendedForm"
	End Sub

End Class
