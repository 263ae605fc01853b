Namespace Framework

    ''' <summary>
    ''' Mouse states tracked by FrameworkButtonBase. Normal is the enum's zero value, so a new
    ''' button starts without a highlight.
    ''' </summary>
    Public Enum ControlState
        Normal
        Hover
        Pressed
    End Enum

    ''' <summary>What a FrameworkCaptionButton shows.</summary>
    Public Enum ButtonTypes
        ''' <summary>
        ''' Title is the zero value, so a FrameworkCaptionButton whose ButtonType is never set shows
        ''' the form's caption. The other members draw a fixed glyph or character.
        ''' </summary>
        Title
        CaptionIcon
        Help
        Close
    End Enum

    ''' <summary>
    ''' Base of the owner-drawn buttons: follows the mouse in ButtonState and repaints on changes.
    ''' </summary>
    Public MustInherit Class FrameworkButtonBase
        Inherits Control

        ''' <summary>
        ''' Starts as Normal. It is written only through ButtonState, so every change of state also
        ''' repaints.
        ''' </summary>
        Private m_state As ControlState

        Protected Sub New()
            ' With UserPaint, AllPaintingInWmPaint and OptimizedDoubleBuffer, the subclasses draw
            ' everything in OnPaint into a buffer without flicker. ResizeRedraw repaints the whole
            ' control on a resize, so centred content stays centred. SupportsTransparentBackColor
            ' lets a Transparent BackColor show the parent behind the button.
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
            ' Not selectable, so a click does not move the focus to the button and Tab passes over
            ' it.
            SetStyle(ControlStyles.Selectable, False)
        End Sub

        ''' <summary>
        ''' The setter repaints even when the new value equals the old one.
        ''' </summary>
        Public Property ButtonState() As ControlState
            Get
                Return m_state
            End Get
            Set(ByVal value As ControlState)
                m_state = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
            MyBase.OnMouseEnter(e)
            ButtonState = ControlState.Hover
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            ButtonState = ControlState.Normal
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            ' Only the left button shows the pressed look; other buttons keep the hover look.
            If e.Button = MouseButtons.Left Then ButtonState = ControlState.Pressed
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            ' After a release the pointer may have been dragged off. Outside the bounds the button
            ' goes back to Normal; inside, it goes back to Hover because the pointer is still over
            ' it.
            ButtonState = If(ClientRectangle.Contains(e.Location), ControlState.Hover, ControlState.Normal)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            ' Subclasses draw Text themselves, so a changed text needs a repaint.
            Invalidate()
        End Sub

        ''' <summary>A disabled button gets no MouseLeave, so it drops its highlight here.</summary>
        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            MyBase.OnEnabledChanged(e)
            ButtonState = ControlState.Normal
        End Sub

        ''' <summary>The hover/pressed highlight behind the content.</summary>
        Protected Sub PaintHighlight(ByVal g As Graphics)
            ' A disabled button, or one in the Normal state, draws nothing here, leaving the
            ' background as painted.
            If Not Enabled OrElse m_state = ControlState.Normal Then Exit Sub
            ' One blue at two strengths, blended over what is behind: alpha 80 for pressed and
            ' alpha 40 for hover.
            Dim c As Color = If(m_state = ControlState.Pressed, Color.FromArgb(80, 0, 102, 204), Color.FromArgb(40, 0, 102, 204))
            Using b As New SolidBrush(c)
                g.FillRectangle(b, ClientRectangle)
            End Using
        End Sub
    End Class

    ''' <summary>Flat command button: Icon on the left, Text beside it.</summary>
    Public Class FrameworkButton
        Inherits FrameworkButtonBase

        Private m_icon As Image
        Private m_isHeaderButton As Boolean
        Private m_isRed As Boolean
        ''' <summary>
        ''' MiddleLeft by default, so the text sits vertically centred to the right of the icon.
        ''' </summary>
        Private m_textAlign As ContentAlignment = ContentAlignment.MiddleLeft

        Public Property Icon() As Image
            Get
                Return m_icon
            End Get
            Set(ByVal value As Image)
                m_icon = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Header buttons have no frame; the others (Next) are framed.</summary>
        Public Property IsHeaderButton() As Boolean
            Get
                Return m_isHeaderButton
            End Get
            Set(ByVal value As Boolean)
                m_isHeaderButton = value
                Invalidate()
            End Set
        End Property

        Public Property IsRed() As Boolean
            Get
                Return m_isRed
            End Get
            Set(ByVal value As Boolean)
                m_isRed = value
                Invalidate()
            End Set
        End Property

        Public Property TextAlign() As ContentAlignment
            Get
                Return m_textAlign
            End Get
            Set(ByVal value As ContentAlignment)
                m_textAlign = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            ' The highlight comes first, so the frame, icon and text are drawn over it.
            PaintHighlight(g)
            If Not m_isHeaderButton Then
                ' Width - 1 and Height - 1 are used because DrawRectangle's outline reaches one
                ' pixel past the given size. At full size the right and bottom edges would fall
                ' outside the control.
                g.DrawRectangle(If(Enabled, Pens.SteelBlue, SystemPens.GrayText), 0, 0, Width - 1, Height - 1)
            End If

            Dim x As Integer = 6
            If m_icon IsNot Nothing Then
                ' The icon is square, at most 24 px, leaving 4 px above and below. For example,
                ' Height 40 gives 24. Height 20 gives 12, placed at y = (20 - 12) \ 2 = 4.
                Dim s As Integer = Math.Min(24, Height - 8)
                Dim r As New Rectangle(x, (Height - s) \ 2, s, s)
                g.DrawImage(m_icon, r)
                ' The text starts 4 px right of the icon. With a 24 px icon that is 6 + 24 + 4 =
                ' 34; without an icon it starts at 6.
                x = r.Right + 4
            End If

            ' Disabled takes precedence over IsRed. Otherwise red buttons use firebrick and all
            ' others use dark blue.
            Dim fore As Color = If(Not Enabled, SystemColors.GrayText, If(m_isRed, Color.Firebrick, Color.FromArgb(0, 51, 153)))
            ' The text box stops 4 px before the right edge. AlignFlags turns TextAlign into the
            ' flags TextRenderer understands.
            TextRenderer.DrawText(g, Text, Font, New Rectangle(x, 0, Width - x - 4, Height), fore, AlignFlags(m_textAlign))
        End Sub

        ''' <summary>
        ''' Builds the flags in two passes, vertical then horizontal, always as a single line with
        ''' an ellipsis when the text is too long. For example, BottomRight gives Bottom Or Right,
        ''' while MiddleLeft gives VerticalCenter and no horizontal flag, since left is
        ''' TextRenderer's zero default.
        ''' </summary>
        Private Shared Function AlignFlags(ByVal a As ContentAlignment) As TextFormatFlags
            Dim f As TextFormatFlags = TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis
            Select Case a
                Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                    f = f Or TextFormatFlags.Top
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                    f = f Or TextFormatFlags.Bottom
                ' The middle row, and any value not listed above, is centred vertically.
                Case Else
                    f = f Or TextFormatFlags.VerticalCenter
            End Select
            Select Case a
                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                    f = f Or TextFormatFlags.HorizontalCenter
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    f = f Or TextFormatFlags.Right
            End Select
            Return f
        End Function
    End Class

    ''' <summary>
    ''' Caption-bar button: the product title (home), Back, Help or Close, drawn as text or a glyph.
    ''' </summary>
    Public Class FrameworkCaptionButton
        Inherits FrameworkButtonBase

        Private m_type As ButtonTypes

        Public Property ButtonType() As ButtonTypes
            Get
                Return m_type
            End Get
            Set(ByVal value As ButtonTypes)
                m_type = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            PaintHighlight(g)
            ' Caption buttons have no red variant and use the same dark blue as FrameworkButton
            ' text.
            Dim fore As Color = If(Enabled, Color.FromArgb(0, 51, 153), SystemColors.GrayText)
            ' The centre point for the glyphs. Integer division rounds down for odd sizes, so a 25
            ' px width gives cx = 12.
            Dim cx As Integer = Width \ 2, cy As Integer = Height \ 2
            ' Affects the triangle and the cross drawn through Graphics, not the TextRenderer
            ' calls.
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            Select Case m_type
                Case ButtonTypes.Title
                    ' The form's Text is read at paint time, so the caption only shows a new title
                    ' when this button repaints. A button not yet on a form shows nothing.
                    Dim f As Form = FindForm()
                    TextRenderer.DrawText(g, If(f Is Nothing, "", f.Text), Font, ClientRectangle, fore, TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis)
                Case ButtonTypes.CaptionIcon
                    Using b As New SolidBrush(fore)
                        ' A left-pointing triangle with its tip 5 px left of centre and its base 3
                        ' px right of centre, 12 px tall.
                        g.FillPolygon(b, New Point() {New Point(cx - 5, cy), New Point(cx + 3, cy - 6), New Point(cx + 3, cy + 6)})
                    End Using
                Case ButtonTypes.Help
                    TextRenderer.DrawText(g, "?", Font, ClientRectangle, fore, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                Case ButtonTypes.Close
                    Using p As New Pen(fore, 2)
                        ' Two 8 px diagonals crossing at the centre, each 2 px wide, form the X.
                        g.DrawLine(p, cx - 4, cy - 4, cx + 4, cy + 4)
                        g.DrawLine(p, cx - 4, cy + 4, cx + 4, cy - 4)
                    End Using
            End Select
        End Sub
    End Class

    ''' <summary>The white caption strip at the top of the main window.</summary>
    Public Class FrameworkHeader
        Inherits Panel

        Public Sub New()
            BackColor = Color.White
        End Sub

        ''' <summary>
        ''' The caption buttons keep their designed pixel sizes when the form scales to its font (as
        ''' Mono does), so the form's SizeChanged handler centres the header buttons with their final
        ''' sizes.
        ''' </summary>
        Protected Overrides Sub ScaleCore(ByVal dx As Single, ByVal dy As Single)
            ' Only the panel's own size is scaled and its location is left alone. For example, dx
            ' = dy = 1.25 turns a 400×40 header into 500×50.
            Size = New Size(CInt(Width * dx), CInt(Height * dy))
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' A one-pixel separator on the last visible row, y = Height - 1.
            e.Graphics.DrawLine(SystemPens.ControlLight, 0, Height - 1, Width, Height - 1)
        End Sub
    End Class

    ''' <summary>The band under the header that shows the page title (Text).</summary>
    Public Class FrameworkHeaderFlow
        Inherits Control

        Public Sub New()
            ' Double-buffered and fully repainted on resize, like the buttons, but without
            ' transparent back colour support.
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' The text box starts 26 px in and ends 6 px before the right edge (26 + Width - 32 =
            ' Width - 6). NoPrefix shows an & as written instead of as an underline marker.
            TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(26, 0, Width - 32, Height), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
        End Sub
    End Class

    ''' <summary>The area behind the wizard that holds the Next button.</summary>
    Public Class FrameworkContent
        Inherits Panel
    End Class

End Namespace
