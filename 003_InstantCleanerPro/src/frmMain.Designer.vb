Imports InstantCleanerPro.Framework

Partial Class frmMain
    Inherits System.Windows.Forms.Form

    ' Overriden to clean up the components list
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

#Region "Form Designer Variables"

    Friend WithEvents mnuContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents btnNext As FrameworkButton
    Friend WithEvents notifyIcon As NotifyIcon
    Friend WithEvents miExit As MenuItem
    Friend WithEvents btnHelp As FrameworkCaptionButton
    Friend WithEvents btnClose As FrameworkCaptionButton
    Friend WithEvents fwHeader As FrameworkHeader
    Friend WithEvents pnlHeaderButtons As System.Windows.Forms.Panel
    Friend WithEvents btnOptions As FrameworkButton
    Friend WithEvents btnUpdates As FrameworkButton
    Friend WithEvents btnAbout As FrameworkButton
    Friend WithEvents btnCleanNow As FrameworkButton
    Friend WithEvents pnlContent As FrameworkContent
    Friend WithEvents fwHeaderFlow As FrameworkHeaderFlow
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents miSep As System.Windows.Forms.MenuItem
    Friend WithEvents miShowHide As System.Windows.Forms.MenuItem
    Friend WithEvents miOptions As System.Windows.Forms.MenuItem
    Friend WithEvents pbIcon As FrameworkCaptionButton
    Friend WithEvents btnBack As FrameworkCaptionButton
    Friend WithEvents miUpdates As System.Windows.Forms.MenuItem
    Friend WithEvents toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents wizard As AeroWizardContainer

#End Region

#Region "Form Designer Code"
    ' Required to keep designer happy - notepad it!
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        fwHeader = New Framework.FrameworkHeader()
        pbIcon = New Framework.FrameworkCaptionButton()
        btnBack = New Framework.FrameworkCaptionButton()
        pnlRight = New System.Windows.Forms.Panel()
        btnHelp = New Framework.FrameworkCaptionButton()
        btnClose = New Framework.FrameworkCaptionButton()
        pnlHeaderButtons = New System.Windows.Forms.Panel()
        btnAbout = New Framework.FrameworkButton()
        btnUpdates = New Framework.FrameworkButton()
        btnOptions = New Framework.FrameworkButton()
        btnCleanNow = New Framework.FrameworkButton()
        fwHeaderFlow = New Framework.FrameworkHeaderFlow()
        pnlContent = New Framework.FrameworkContent()
        btnNext = New Framework.FrameworkButton()
        mnuContextMenu = New System.Windows.Forms.ContextMenu()
        miShowHide = New System.Windows.Forms.MenuItem()
        miOptions = New System.Windows.Forms.MenuItem()
        miUpdates = New System.Windows.Forms.MenuItem()
        miSep = New System.Windows.Forms.MenuItem()
        miExit = New System.Windows.Forms.MenuItem()
        notifyIcon = New System.Windows.Forms.NotifyIcon(components)
        wizard = New AeroWizardContainer()
        toolTip = New System.Windows.Forms.ToolTip(components)
        fwHeader.SuspendLayout()
        pnlRight.SuspendLayout()
        pnlHeaderButtons.SuspendLayout()
        pnlContent.SuspendLayout()
        Me.SuspendLayout()
        '
        'fwHeader
        '
        fwHeader.Controls.Add(pbIcon)
        fwHeader.Controls.Add(btnBack)
        fwHeader.Controls.Add(pnlRight)
        fwHeader.Controls.Add(pnlHeaderButtons)
        fwHeader.Dock = System.Windows.Forms.DockStyle.Top
        fwHeader.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        fwHeader.Location = New System.Drawing.Point(0, 0)
        fwHeader.Name = "fwHeader"
        fwHeader.Size = New System.Drawing.Size(625, 36)
        fwHeader.TabIndex = 0
        '
        'pbIcon
        '
        pbIcon.ButtonState = ControlState.Normal
        pbIcon.ButtonType = ButtonTypes.Title
        pbIcon.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        pbIcon.Location = New System.Drawing.Point(32, 0)
        pbIcon.Name = "pbIcon"
        pbIcon.Size = New System.Drawing.Size(160, 36)
        pbIcon.TabIndex = 1
        toolTip.SetToolTip(pbIcon, "Go to home")
        '
        'btnBack
        '
        btnBack.ButtonState = ControlState.Normal
        btnBack.ButtonType = ButtonTypes.CaptionIcon
        btnBack.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        btnBack.Location = New System.Drawing.Point(8, 0)
        btnBack.Name = "btnBack"
        btnBack.Size = New System.Drawing.Size(24, 36)
        btnBack.TabIndex = 0
        toolTip.SetToolTip(btnBack, "Back")
        '
        'pnlRight
        '
        pnlRight.BackColor = System.Drawing.Color.White
        pnlRight.Controls.Add(btnHelp)
        pnlRight.Controls.Add(btnClose)
        pnlRight.Dock = System.Windows.Forms.DockStyle.Right
        pnlRight.Location = New System.Drawing.Point(585, 0)
        pnlRight.Name = "pnlRight"
        pnlRight.Size = New System.Drawing.Size(40, 36)
        pnlRight.TabIndex = 3
        '
        'btnHelp
        '
        btnHelp.ButtonState = ControlState.Normal
        btnHelp.ButtonType = ButtonTypes.Help
        btnHelp.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        btnHelp.Location = New System.Drawing.Point(0, 0)
        btnHelp.Name = "btnHelp"
        btnHelp.Size = New System.Drawing.Size(20, 36)
        btnHelp.TabIndex = 0
        toolTip.SetToolTip(btnHelp, "Help")
        '
        'btnClose
        '
        btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        btnClose.ButtonState = ControlState.Normal
        btnClose.ButtonType = ButtonTypes.Close
        btnClose.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        btnClose.Location = New System.Drawing.Point(20, 0)
        btnClose.Name = "btnClose"
        btnClose.Size = New System.Drawing.Size(20, 36)
        btnClose.TabIndex = 1
        toolTip.SetToolTip(btnClose, "Close/Hide")
        '
        'pnlHeaderButtons
        '
        pnlHeaderButtons.Controls.Add(btnAbout)
        pnlHeaderButtons.Controls.Add(btnUpdates)
        pnlHeaderButtons.Controls.Add(btnOptions)
        pnlHeaderButtons.Controls.Add(btnCleanNow)
        pnlHeaderButtons.Location = New System.Drawing.Point(192, 0)
        pnlHeaderButtons.Name = "pnlHeaderButtons"
        pnlHeaderButtons.Size = New System.Drawing.Size(376, 38)
        pnlHeaderButtons.TabIndex = 2
        '
        'btnAbout
        '
        btnAbout.ButtonState = ControlState.Normal
        btnAbout.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        btnAbout.Icon = CType(resources.GetObject("btnAbout.Icon"), System.Drawing.Image)
        btnAbout.IsHeaderButton = True
        btnAbout.IsRed = False
        btnAbout.Location = New System.Drawing.Point(292, 0)
        btnAbout.Name = "btnAbout"
        btnAbout.Size = New System.Drawing.Size(84, 38)
        btnAbout.TabIndex = 3
        btnAbout.Text = "&About"
        btnAbout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnUpdates
        '
        btnUpdates.ButtonState = ControlState.Normal
        btnUpdates.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        btnUpdates.Icon = CType(resources.GetObject("btnUpdates.Icon"), System.Drawing.Image)
        btnUpdates.IsHeaderButton = True
        btnUpdates.IsRed = False
        btnUpdates.Location = New System.Drawing.Point(200, 0)
        btnUpdates.Name = "btnUpdates"
        btnUpdates.Size = New System.Drawing.Size(96, 38)
        btnUpdates.TabIndex = 2
        btnUpdates.Text = "&Updates"
        btnUpdates.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOptions
        '
        btnOptions.BackColor = System.Drawing.Color.Transparent
        btnOptions.ButtonState = ControlState.Normal
        btnOptions.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        btnOptions.Icon = CType(resources.GetObject("btnOptions.Icon"), System.Drawing.Image)
        btnOptions.IsHeaderButton = True
        btnOptions.IsRed = False
        btnOptions.Location = New System.Drawing.Point(108, 0)
        btnOptions.Name = "btnOptions"
        btnOptions.Size = New System.Drawing.Size(96, 38)
        btnOptions.TabIndex = 1
        btnOptions.Text = "&Options"
        btnOptions.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCleanNow
        '
        btnCleanNow.ButtonState = ControlState.Normal
        btnCleanNow.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        btnCleanNow.Icon = CType(resources.GetObject("btnCleanNow.Icon"), System.Drawing.Image)
        btnCleanNow.IsHeaderButton = True
        btnCleanNow.IsRed = False
        btnCleanNow.Location = New System.Drawing.Point(0, 0)
        btnCleanNow.Name = "btnCleanNow"
        btnCleanNow.Size = New System.Drawing.Size(112, 38)
        btnCleanNow.TabIndex = 0
        btnCleanNow.Text = "&Scan Now"
        btnCleanNow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'fwHeaderFlow
        '
        fwHeaderFlow.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(250, Byte), Integer))
        fwHeaderFlow.BackgroundImage = CType(resources.GetObject("fwHeaderFlow.BackgroundImage"), System.Drawing.Image)
        fwHeaderFlow.Dock = System.Windows.Forms.DockStyle.Top
        fwHeaderFlow.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        fwHeaderFlow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer))
        fwHeaderFlow.Location = New System.Drawing.Point(0, 36)
        fwHeaderFlow.Name = "fwHeaderFlow"
        fwHeaderFlow.Size = New System.Drawing.Size(625, 45)
        fwHeaderFlow.TabIndex = 2
        toolTip.SetToolTip(Me.fwHeaderFlow, "Content")
        '
        'pnlContent
        '
        pnlContent.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(250, Byte), Integer))
        pnlContent.Controls.Add(btnNext)
        pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        pnlContent.Location = New System.Drawing.Point(0, 81)
        pnlContent.Name = "pnlContent"
        pnlContent.Size = New System.Drawing.Size(625, 259)
        pnlContent.TabIndex = 3
        '
        'btnNext
        '
        btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        btnNext.ButtonState = ControlState.Normal
        btnNext.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        btnNext.Icon = CType(resources.GetObject("btnNext.Icon"), System.Drawing.Image)
        btnNext.IsHeaderButton = False
        btnNext.IsRed = False
        btnNext.Location = New System.Drawing.Point(520, 213)
        btnNext.Name = "btnNext"
        btnNext.Size = New System.Drawing.Size(88, 38)
        btnNext.TabIndex = 1
        btnNext.Text = "&Next"
        btnNext.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mnuContextMenu
        '
        Me.mnuContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {miShowHide, miOptions, miUpdates, miSep, miExit})
        '
        'miShowHide
        '
        Me.miShowHide.DefaultItem = True
        Me.miShowHide.Index = 0
        Me.miShowHide.Text = "{Show/Hide} Internet History Cleaner"
        '
        'miOptions
        '
        Me.miOptions.Index = 1
        Me.miOptions.Text = "&Options"
        '
        'miUpdates
        '
        Me.miUpdates.Index = 2
        Me.miUpdates.Text = "Check for &updates"
        '
        'miSep
        '
        Me.miSep.Index = 3
        Me.miSep.Text = "-"
        '
        'miExit
        '
        Me.miExit.Index = 4
        Me.miExit.Text = "E&xit"
        '
        'notifyIcon
        '
        Me.notifyIcon.Text = ""
        Me.notifyIcon.Visible = True
        '
        'wizard
        '
        Me.wizard.AccessibleDescription = ""
        Me.wizard.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wizard.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.wizard.CenterToScreen = False
        Me.wizard.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.wizard.IsAutomated = False
        Me.wizard.Location = New System.Drawing.Point(26, 88)
        Me.wizard.Name = "wizard"
        Me.wizard.Size = New System.Drawing.Size(573, 200)
        Me.wizard.TabIndex = 4
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(625, 340)
        Me.Controls.Add(wizard)
        Me.Controls.Add(pnlContent)
        Me.Controls.Add(fwHeaderFlow)
        Me.Controls.Add(fwHeader)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Instant Cleaner Pro"
        fwHeader.ResumeLayout(False)
        pnlRight.ResumeLayout(False)
        pnlHeaderButtons.ResumeLayout(False)
        pnlContent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
