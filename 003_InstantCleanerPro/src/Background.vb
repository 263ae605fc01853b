''' <summary>
''' Draws a collapsible section: a header that shows a title and a divider line, and a panel that
''' shows or hides its content under that header. AeroWizardToggler paints its label text and a
''' one-pixel line. Each click on btnToggle, or each call to Toggle, flips the button between
''' Expanded and Collapsed and raises Toggled. AeroWizardSlidePanel handles Toggled from its
''' pnlToggle and resizes itself. When collapsed it keeps only the header height plus Margin, and
''' when expanded it goes back to the height that ContentHeight saved in Tag.
''' </summary>
Friend Class AeroWizardToggler

#Region " Members "

    Dim m_clrLine As Color = Color.FromArgb(176, 191, 222)
    Dim m_bshLine As New SolidBrush(m_clrLine)

#End Region

#Region " Init "

    Public Sub New()
        InitializeComponent()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

#End Region

#Region " UI Control "

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        'http://msdn.microsoft.com/en-us/library/windows/desktop/bb773179(v=vs.85).aspx
        'http://msdn.microsoft.com/en-us/library/windows/desktop/bb773180(v=vs.85).aspx

        Dim loc As PointF = New PointF(lblFailSafe.Location.X, lblFailSafe.Location.Y)
        Dim sz As SizeF = New SizeF(lblFailSafe.Width, lblFailSafe.Height)
        Dim ltm As Single = 32
        Dim lineLeft, lineTop, lineWidth, lineHeight As Single

        ' The line starts just right of the label and sits at half the control's height; with a
        ' label 100 wide at X 0 and a client width of 400, it spans 268 pixels and ends 32 pixels
        ' short of the right edge.
        lineLeft = loc.X + sz.Width : lineTop = Me.Height / 2
        lineWidth = Me.ClientSize.Width - sz.Width - ltm : lineHeight = 1

        e.Graphics.FillRectangle(m_bshLine, lineLeft, lineTop, lineWidth, lineHeight)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        MyBase.OnTextChanged(e)
        lblFailSafe.Text = Me.Text
        Invalidate()
    End Sub

    ''' <summary>
    ''' hidden is True when the button shows Collapsed.
    ''' </summary>
    Public Event Toggled(ByVal sender As Object, ByVal hidden As Boolean)

    Private Sub OnToggleExtensions(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToggle.Click
        If Me.btnToggle.ButtonType = AeroWizardButton.ButtonTypes.Expanded Then
            Me.btnToggle.ButtonType = AeroWizardButton.ButtonTypes.Collapsed
        Else
            Me.btnToggle.ButtonType = AeroWizardButton.ButtonTypes.Expanded
        End If

        RaiseEvent Toggled(sender, Me.btnToggle.ButtonType = AeroWizardButton.ButtonTypes.Collapsed)
    End Sub

#End Region

#Region " Public Methods "

    Public Sub Toggle()
        OnToggleExtensions(Me, EventArgs.Empty)
    End Sub

#End Region

End Class

Friend Class AeroWizardSlidePanel

#Region " Initialization "

    Public Sub New()
        InitializeComponent()
        m_fLoaded = True
    End Sub

#End Region

#Region " Control Event Handlers "

    Private Sub OnToggled(ByVal sender As Object, ByVal hidden As Boolean) Handles pnlToggle.Toggled

        If hidden Then
            pnlContent.Visible = False
            Me.Height = pnlToggle.Height + Margin
        Else
            pnlContent.Visible = True
            ' Tag is filled only by the ContentHeight setter; if that was never set, CInt of
            ' Nothing gives 0 and the panel shrinks to zero height.
            Me.Height = CInt(Me.Tag)
        End If

    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property Controls() As System.Windows.Forms.Control.ControlCollection
        Get
            ' Controls added through this property go into the content panel, so they are hidden
            ' along with it.
            Return pnlContent.Controls
        End Get
    End Property

    Public ReadOnly Property ContentVisible() As Boolean
        Get
            Return pnlContent.Visible
        End Get
    End Property

    Public Property ContentHeight() As Integer
        Get
            Return pnlContent.Height
        End Get
        Set(ByVal value As Integer)
            Me.Height = pnlToggle.Height + value
            Me.Tag = Me.Height
        End Set
    End Property

    Public Property Title() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
            pnlToggle.Text = value
        End Set
    End Property

    Dim m_iMargin As Integer = 0
    Dim m_fLoaded As Boolean = False
    Public Property Margin() As Integer
        Get
            Return m_iMargin
        End Get
        Set(ByVal value As Integer)
            m_iMargin = value
        End Set
    End Property

#End Region

#Region " Methods "

    Public Sub Toggle()
        pnlToggle.Toggle()
    End Sub

#End Region

End Class
