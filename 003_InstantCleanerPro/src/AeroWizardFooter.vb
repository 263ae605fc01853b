''' <summary>
''' The grey strip at the bottom of the dialogs that holds their buttons, with a light line on top.
''' </summary>
Public Class AeroWizardFooter
    Inherits Panel

    Public Sub New()
        BackColor = Color.FromArgb(240, 240, 240)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.DrawLine(SystemPens.ControlLight, 0, 0, Width, 0)
    End Sub
End Class
