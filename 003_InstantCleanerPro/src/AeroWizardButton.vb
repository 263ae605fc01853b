''' <summary>
''' The small toggle of a slide panel: Expanded draws an arrow up, Collapsed
''' an arrow down.
''' </summary>
Public Class AeroWizardButton
    Inherits Control

    Public Enum ButtonTypes
        Expanded
        Collapsed
    End Enum

    Private m_type As ButtonTypes

    Public Sub New()
        ' ResizeRedraw repaints the control whenever it is resized, so the arrow stays centred.
        ' SupportsTransparentBackColor must be set before the next line, because WinForms refuses
        ' a transparent BackColor without it.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
        Cursor = Cursors.Hand
    End Sub

    Public Property ButtonType() As ButtonTypes
        Get
            Return m_type
        End Get
        Set(ByVal value As ButtonTypes)
            m_type = value
            ' Repaints at once, so the arrow flips as soon as the type changes.
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim r As Rectangle = ClientRectangle
        r.Inflate(-1, -1)
        ' The frame is inset by one pixel. The extra -1 is needed because DrawRectangle draws one
        ' pixel wider and taller than the given size.
        e.Graphics.DrawRectangle(Pens.SteelBlue, r.X, r.Y, r.Width - 1, r.Height - 1)
        Dim cx As Integer = Width \ 2, cy As Integer = Height \ 2
        Dim pts() As Point
        If m_type = ButtonTypes.Expanded Then
            ' On a 20 x 20 control, cx = cy = 10, giving the points (7,12), (13,12) and (10,8):
            ' the tip is above the base, so the arrow points up.
            pts = New Point() {New Point(cx - 3, cy + 2), New Point(cx + 3, cy + 2), New Point(cx, cy - 2)}
        Else
            pts = New Point() {New Point(cx - 3, cy - 2), New Point(cx + 3, cy - 2), New Point(cx, cy + 2)}
        End If
        e.Graphics.FillPolygon(Brushes.SteelBlue, pts)
    End Sub
End Class
