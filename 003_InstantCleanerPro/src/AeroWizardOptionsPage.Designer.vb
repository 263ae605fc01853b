Partial Class AeroWizardOptionsPage
    Inherits AeroWizardPage

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cbStart = New System.Windows.Forms.CheckBox()
        Me.cbCheck = New System.Windows.Forms.CheckBox()
        Me.cbPagefile = New System.Windows.Forms.CheckBox()
        Me.txtPagefile = New System.Windows.Forms.Label()
        Me.cbMinimize = New System.Windows.Forms.CheckBox()
        Me.lblShred = New System.Windows.Forms.Label()
        Me.cmbShred = New System.Windows.Forms.ComboBox()
        Me.cbSchedule = New System.Windows.Forms.CheckBox()
        Me.cmbScheduleDay = New System.Windows.Forms.ComboBox()
        Me.txtScheduleAt = New System.Windows.Forms.Label()
        Me.dtpScheduleTime = New System.Windows.Forms.DateTimePicker()
        Me.lblLog = New System.Windows.Forms.Label()
        Me.cmbLog = New System.Windows.Forms.ComboBox()
        Me.cmbAutoupdate = New System.Windows.Forms.ComboBox()
        Me.cbAutoupdate = New System.Windows.Forms.CheckBox()
        Me.txtShred = New System.Windows.Forms.Label()
        Me.cbClearHistory = New System.Windows.Forms.CheckBox()
        Me.cbShutdown = New System.Windows.Forms.CheckBox()
        Me.btnShowLog = New System.Windows.Forms.Button()
        Me.cbIntegrate = New System.Windows.Forms.CheckBox()
        Me.cbRecycleKey = New System.Windows.Forms.CheckBox()
        Me.tbRecycleKey = New InstantCleanerPro.AeroWizardHotkeyControl()
        Me.cbGlobalKey = New System.Windows.Forms.CheckBox()
        Me.tbGlobalKey = New InstantCleanerPro.AeroWizardHotkeyControl()
        Me.pnlExclusions = New InstantCleanerPro.AeroWizardScanExclusionsControl()
        Me.awspGeneral = New InstantCleanerPro.AeroWizardSlidePanel()
        Me.awspSched = New InstantCleanerPro.AeroWizardSlidePanel()
        Me.awspExcl = New InstantCleanerPro.AeroWizardSlidePanel()
        Me.awspExt = New InstantCleanerPro.AeroWizardSlidePanel()
        Me.pnlExt = New InstantCleanerPro.AeroWizardExtensionsControl()
        Me.awspGeneral.SuspendLayout()
        Me.awspSched.SuspendLayout()
        Me.awspExcl.SuspendLayout()
        Me.awspExt.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbStart
        '
        Me.cbStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbStart.Location = New System.Drawing.Point(18, 8)
        Me.cbStart.Name = "cbStart"
        Me.cbStart.Size = New System.Drawing.Size(539, 19)
        Me.cbStart.TabIndex = 0
        Me.cbStart.Text = "Start Instant Cleaner Pro with &Windows"
        '
        'cbCheck
        '
        Me.cbCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbCheck.Location = New System.Drawing.Point(18, 74)
        Me.cbCheck.Name = "cbCheck"
        Me.cbCheck.Size = New System.Drawing.Size(539, 19)
        Me.cbCheck.TabIndex = 3
        Me.cbCheck.Text = "Check if any target applications are running before performing scans or erasing files"
        '
        'cbPagefile
        '
        Me.cbPagefile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbPagefile.Location = New System.Drawing.Point(18, 97)
        Me.cbPagefile.Name = "cbPagefile"
        Me.cbPagefile.Size = New System.Drawing.Size(539, 19)
        Me.cbPagefile.TabIndex = 4
        Me.cbPagefile.Text = "Clear Windows &pagefile on system shutdown"
        '
        'txtPagefile
        '
        Me.txtPagefile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.txtPagefile.ForeColor = System.Drawing.Color.Silver
        Me.txtPagefile.Location = New System.Drawing.Point(35, 120)
        Me.txtPagefile.Name = "txtPagefile"
        Me.txtPagefile.Size = New System.Drawing.Size(522, 15)
        Me.txtPagefile.TabIndex = 5
        Me.txtPagefile.Text = "This helps protect your privacy by clearing all data from the virtual memory."
        '
        'cbMinimize
        '
        Me.cbMinimize.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbMinimize.Location = New System.Drawing.Point(18, 30)
        Me.cbMinimize.Name = "cbMinimize"
        Me.cbMinimize.Size = New System.Drawing.Size(539, 19)
        Me.cbMinimize.TabIndex = 1
        Me.cbMinimize.Text = "&Minimize to system tray instead of closing"
        '
        'lblShred
        '
        Me.lblShred.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblShred.Location = New System.Drawing.Point(18, 178)
        Me.lblShred.Name = "lblShred"
        Me.lblShred.Size = New System.Drawing.Size(140, 15)
        Me.lblShred.TabIndex = 9
        Me.lblShred.Text = "S&hredder method:"
        '
        'cmbShred
        '
        Me.cmbShred.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShred.Items.AddRange(New Object() {"Zeroes (1 pass, Fastest)", "DOD 5220 22-M (3 passes, Optimal)", "NSA (7 passes)", "Gutmann (35 passes, Slowest)"})
        Me.cmbShred.Location = New System.Drawing.Point(164, 175)
        Me.cmbShred.Name = "cmbShred"
        Me.cmbShred.Size = New System.Drawing.Size(240, 23)
        Me.cmbShred.TabIndex = 10
        '
        'cbSchedule
        '
        Me.cbSchedule.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbSchedule.Location = New System.Drawing.Point(18, 8)
        Me.cbSchedule.Name = "cbSchedule"
        Me.cbSchedule.Size = New System.Drawing.Size(140, 15)
        Me.cbSchedule.TabIndex = 0
        Me.cbSchedule.Text = "Perform scans &every"
        '
        'cmbScheduleDay
        '
        Me.cmbScheduleDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScheduleDay.Enabled = False
        Me.cmbScheduleDay.Items.AddRange(New Object() {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"})
        Me.cmbScheduleDay.Location = New System.Drawing.Point(164, 4)
        Me.cmbScheduleDay.Name = "cmbScheduleDay"
        Me.cmbScheduleDay.Size = New System.Drawing.Size(137, 23)
        Me.cmbScheduleDay.TabIndex = 1
        '
        'txtScheduleAt
        '
        Me.txtScheduleAt.Enabled = False
        Me.txtScheduleAt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.txtScheduleAt.Location = New System.Drawing.Point(307, 6)
        Me.txtScheduleAt.Name = "txtScheduleAt"
        Me.txtScheduleAt.Size = New System.Drawing.Size(26, 15)
        Me.txtScheduleAt.TabIndex = 2
        Me.txtScheduleAt.Text = "&at"
        Me.txtScheduleAt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'dtpScheduleTime
        '
        Me.dtpScheduleTime.Enabled = False
        Me.dtpScheduleTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpScheduleTime.Location = New System.Drawing.Point(339, 4)
        Me.dtpScheduleTime.Name = "dtpScheduleTime"
        Me.dtpScheduleTime.ShowUpDown = True
        Me.dtpScheduleTime.Size = New System.Drawing.Size(128, 23)
        Me.dtpScheduleTime.TabIndex = 3
        '
        'lblLog
        '
        Me.lblLog.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLog.Location = New System.Drawing.Point(18, 147)
        Me.lblLog.Name = "lblLog"
        Me.lblLog.Size = New System.Drawing.Size(140, 15)
        Me.lblLog.TabIndex = 6
        Me.lblLog.Text = "&Logging:"
        '
        'cmbLog
        '
        Me.cmbLog.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLog.Items.AddRange(New Object() {"Don't keep logs", "Normal log files", "Detailed log files"})
        Me.cmbLog.Location = New System.Drawing.Point(164, 144)
        Me.cmbLog.Name = "cmbLog"
        Me.cmbLog.Size = New System.Drawing.Size(137, 23)
        Me.cmbLog.TabIndex = 7
        '
        'cmbAutoupdate
        '
        Me.cmbAutoupdate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAutoupdate.Enabled = False
        Me.cmbAutoupdate.Items.AddRange(New Object() {"Notify me when updates are available", "Notify me when updates are ready to be installed", "Download and install updates automatically"})
        Me.cmbAutoupdate.Location = New System.Drawing.Point(164, 53)
        Me.cmbAutoupdate.Name = "cmbAutoupdate"
        Me.cmbAutoupdate.Size = New System.Drawing.Size(303, 23)
        Me.cmbAutoupdate.TabIndex = 6
        '
        'cbAutoupdate
        '
        Me.cbAutoupdate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbAutoupdate.Location = New System.Drawing.Point(18, 56)
        Me.cbAutoupdate.Name = "cbAutoupdate"
        Me.cbAutoupdate.Size = New System.Drawing.Size(140, 15)
        Me.cbAutoupdate.TabIndex = 5
        Me.cbAutoupdate.Text = "Automatic &updating:"
        '
        'txtShred
        '
        Me.txtShred.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.txtShred.ForeColor = System.Drawing.Color.Silver
        Me.txtShred.Location = New System.Drawing.Point(35, 222)
        Me.txtShred.Name = "txtShred"
        Me.txtShred.Size = New System.Drawing.Size(522, 32)
        Me.txtShred.TabIndex = 11
        Me.txtShred.Text = "Shredding ensures that files are securely erased from your hard disk. The higher the pass count (and thus the shredding level), the harder it is for specialists to recover the deleted data."
        '
        'cbClearHistory
        '
        Me.cbClearHistory.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbClearHistory.Location = New System.Drawing.Point(18, 52)
        Me.cbClearHistory.Name = "cbClearHistory"
        Me.cbClearHistory.Size = New System.Drawing.Size(539, 19)
        Me.cbClearHistory.TabIndex = 2
        Me.cbClearHistory.Text = "Clear &Internet Explorer and FireFox history as soon as all windows are closed down"
        '
        'cbShutdown
        '
        Me.cbShutdown.Enabled = False
        Me.cbShutdown.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbShutdown.Location = New System.Drawing.Point(34, 30)
        Me.cbShutdown.Name = "cbShutdown"
        Me.cbShutdown.Size = New System.Drawing.Size(539, 19)
        Me.cbShutdown.TabIndex = 4
        Me.cbShutdown.Text = "&Shutdown the computer when completed"
        '
        'btnShowLog
        '
        Me.btnShowLog.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnShowLog.Location = New System.Drawing.Point(307, 144)
        Me.btnShowLog.Name = "btnShowLog"
        Me.btnShowLog.Size = New System.Drawing.Size(97, 23)
        Me.btnShowLog.TabIndex = 8
        Me.btnShowLog.Text = "Show lo&g file..."
        '
        'cbIntegrate
        '
        Me.cbIntegrate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbIntegrate.Location = New System.Drawing.Point(34, 201)
        Me.cbIntegrate.Name = "cbIntegrate"
        Me.cbIntegrate.Size = New System.Drawing.Size(539, 19)
        Me.cbIntegrate.TabIndex = 12
        Me.cbIntegrate.Text = "Integrate shredder support into &Windows Explorer"
        '
        'cbRecycleKey
        '
        Me.cbRecycleKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbRecycleKey.Location = New System.Drawing.Point(18, 257)
        Me.cbRecycleKey.Name = "cbRecycleKey"
        Me.cbRecycleKey.Size = New System.Drawing.Size(212, 19)
        Me.cbRecycleKey.TabIndex = 13
        Me.cbRecycleKey.Text = "&Empty Recycle Bin with a hotkey"
        '
        'tbRecycleKey
        '
        Me.tbRecycleKey.Enabled = False
        Me.tbRecycleKey.Hotkey = System.Windows.Forms.Keys.None
        Me.tbRecycleKey.HotkeyModifiers = System.Windows.Forms.Keys.None
        Me.tbRecycleKey.Location = New System.Drawing.Point(230, 254)
        Me.tbRecycleKey.Name = "tbRecycleKey"
        Me.tbRecycleKey.Size = New System.Drawing.Size(174, 23)
        Me.tbRecycleKey.TabIndex = 14
        Me.tbRecycleKey.Text = "None"
        '
        'cbGlobalKey
        '
        Me.cbGlobalKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbGlobalKey.Location = New System.Drawing.Point(18, 287)
        Me.cbGlobalKey.Name = "cbGlobalKey"
        Me.cbGlobalKey.Size = New System.Drawing.Size(212, 19)
        Me.cbGlobalKey.TabIndex = 15
        Me.cbGlobalKey.Text = "&Global ""Clean"" hotkey"
        '
        'tbGlobalKey
        '
        Me.tbGlobalKey.Enabled = False
        Me.tbGlobalKey.Hotkey = System.Windows.Forms.Keys.None
        Me.tbGlobalKey.HotkeyModifiers = System.Windows.Forms.Keys.None
        Me.tbGlobalKey.Location = New System.Drawing.Point(230, 284)
        Me.tbGlobalKey.Name = "tbGlobalKey"
        Me.tbGlobalKey.Size = New System.Drawing.Size(174, 23)
        Me.tbGlobalKey.TabIndex = 16
        Me.tbGlobalKey.Text = "None"
        '
        'pnlExclusions
        '
        Me.pnlExclusions.BackColor = System.Drawing.Color.FromArgb(238, 243, 250)
        Me.pnlExclusions.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.pnlExclusions.Location = New System.Drawing.Point(0, 0)
        Me.pnlExclusions.Name = "pnlExclusions"
        Me.pnlExclusions.Size = New System.Drawing.Size(528, 200)
        Me.pnlExclusions.TabIndex = 0
        '
        'awspGeneral
        '
        Me.awspGeneral.BackColor = System.Drawing.Color.FromArgb(238, 243, 250)
        Me.awspGeneral.ContentHeight = 281
        Me.awspGeneral.Controls.Add(Me.txtPagefile)
        Me.awspGeneral.Controls.Add(Me.cbPagefile)
        Me.awspGeneral.Controls.Add(Me.cbClearHistory)
        Me.awspGeneral.Controls.Add(Me.cbCheck)
        Me.awspGeneral.Controls.Add(Me.cbMinimize)
        Me.awspGeneral.Controls.Add(Me.cbStart)
        Me.awspGeneral.Controls.Add(Me.btnShowLog)
        Me.awspGeneral.Controls.Add(Me.cmbLog)
        Me.awspGeneral.Controls.Add(Me.lblLog)
        Me.awspGeneral.Controls.Add(Me.cmbShred)
        Me.awspGeneral.Controls.Add(Me.lblShred)
        Me.awspGeneral.Controls.Add(Me.txtShred)
        Me.awspGeneral.Controls.Add(Me.cbIntegrate)
        Me.awspGeneral.Controls.Add(Me.cbRecycleKey)
        Me.awspGeneral.Controls.Add(Me.tbRecycleKey)
        Me.awspGeneral.Controls.Add(Me.cbGlobalKey)
        Me.awspGeneral.Controls.Add(Me.tbGlobalKey)
        Me.awspGeneral.Dock = System.Windows.Forms.DockStyle.Top
        Me.awspGeneral.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.awspGeneral.Location = New System.Drawing.Point(0, 0)
        Me.awspGeneral.Margin = 0
        Me.awspGeneral.Name = "awspGeneral"
        Me.awspGeneral.Size = New System.Drawing.Size(543, 354)
        Me.awspGeneral.TabIndex = 0
        Me.awspGeneral.Tag = CType(223, Object)
        Me.awspGeneral.Title = "General"
        '
        'awspSched
        '
        Me.awspSched.BackColor = System.Drawing.Color.FromArgb(238, 243, 250)
        Me.awspSched.ContentHeight = 81
        Me.awspSched.Controls.Add(Me.cbAutoupdate)
        Me.awspSched.Controls.Add(Me.dtpScheduleTime)
        Me.awspSched.Controls.Add(Me.txtScheduleAt)
        Me.awspSched.Controls.Add(Me.cmbAutoupdate)
        Me.awspSched.Controls.Add(Me.cbSchedule)
        Me.awspSched.Controls.Add(Me.cmbScheduleDay)
        Me.awspSched.Controls.Add(Me.cbShutdown)
        Me.awspSched.Dock = System.Windows.Forms.DockStyle.Top
        Me.awspSched.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.awspSched.Location = New System.Drawing.Point(0, 354)
        Me.awspSched.Margin = 0
        Me.awspSched.Name = "awspSched"
        Me.awspSched.Size = New System.Drawing.Size(543, 104)
        Me.awspSched.TabIndex = 1
        Me.awspSched.Tag = CType(152, Object)
        Me.awspSched.Title = "Scheduling"
        '
        'awspExcl
        '
        Me.awspExcl.BackColor = System.Drawing.Color.FromArgb(238, 243, 250)
        Me.awspExcl.ContentHeight = 200
        Me.awspExcl.Controls.Add(Me.pnlExclusions)
        Me.awspExcl.Dock = System.Windows.Forms.DockStyle.Top
        Me.awspExcl.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.awspExcl.Location = New System.Drawing.Point(0, 458)
        Me.awspExcl.Margin = 0
        Me.awspExcl.Name = "awspExcl"
        Me.awspExcl.Size = New System.Drawing.Size(543, 223)
        Me.awspExcl.TabIndex = 4
        Me.awspExcl.Tag = CType(223, Object)
        Me.awspExcl.Title = "Global Scan Exclusions"
        '
        'pnlExt
        '
        Me.pnlExt.BackColor = System.Drawing.Color.FromArgb(238, 243, 250)
        Me.pnlExt.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.pnlExt.Location = New System.Drawing.Point(0, 0)
        Me.pnlExt.Name = "pnlExt"
        Me.pnlExt.Size = New System.Drawing.Size(528, 202)
        Me.pnlExt.TabIndex = 0
        '
        'awspExt
        '
        Me.awspExt.BackColor = System.Drawing.Color.FromArgb(238, 243, 250)
        Me.awspExt.ContentHeight = 155
        Me.awspExt.Controls.Add(Me.pnlExt)
        Me.awspExt.Dock = System.Windows.Forms.DockStyle.Top
        Me.awspExt.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.awspExt.Location = New System.Drawing.Point(0, 631)
        Me.awspExt.Margin = 0
        Me.awspExt.Name = "awspExt"
        Me.awspExt.Size = New System.Drawing.Size(543, 228)
        Me.awspExt.TabIndex = 5
        Me.awspExt.Tag = CType(178, Object)
        Me.awspExt.Title = "Extensions"
        '
        'AeroWizardOptionsPage
        '
        Me.BackColor = System.Drawing.Color.FromArgb(238, 243, 250)
        Me.Controls.Add(Me.awspExt)
        Me.Controls.Add(Me.awspExcl)
        Me.Controls.Add(Me.awspSched)
        Me.Controls.Add(Me.awspGeneral)
        Me.Name = "AeroWizardOptionsPage"
        Me.Title = "Configuration"
        Me.awspGeneral.ResumeLayout(False)
        Me.awspSched.ResumeLayout(False)
        Me.awspExcl.ResumeLayout(False)
        Me.awspExt.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cbStart As System.Windows.Forms.CheckBox
    Friend WithEvents cbCheck As System.Windows.Forms.CheckBox
    Friend WithEvents cbPagefile As System.Windows.Forms.CheckBox
    Friend WithEvents txtPagefile As System.Windows.Forms.Label
    Friend WithEvents cbMinimize As System.Windows.Forms.CheckBox
    Friend WithEvents lblShred As System.Windows.Forms.Label
    Friend WithEvents cmbShred As System.Windows.Forms.ComboBox
    Friend WithEvents cbSchedule As System.Windows.Forms.CheckBox
    Friend WithEvents cmbScheduleDay As System.Windows.Forms.ComboBox
    Friend WithEvents dtpScheduleTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents cbShutdown As System.Windows.Forms.CheckBox
    Friend WithEvents txtScheduleAt As System.Windows.Forms.Label
    Friend WithEvents lblLog As System.Windows.Forms.Label
    Friend WithEvents cmbLog As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAutoupdate As System.Windows.Forms.ComboBox
    Friend WithEvents cbAutoupdate As System.Windows.Forms.CheckBox
    Friend WithEvents txtShred As System.Windows.Forms.Label
    Friend WithEvents cbClearHistory As System.Windows.Forms.CheckBox
    Friend WithEvents btnShowLog As System.Windows.Forms.Button
    Friend WithEvents cbIntegrate As System.Windows.Forms.CheckBox
    Friend WithEvents tbRecycleKey As InstantCleanerPro.AeroWizardHotkeyControl
    Friend WithEvents cbRecycleKey As System.Windows.Forms.CheckBox
    Friend WithEvents cbGlobalKey As System.Windows.Forms.CheckBox
    Friend WithEvents tbGlobalKey As InstantCleanerPro.AeroWizardHotkeyControl
    Friend WithEvents pnlExclusions As InstantCleanerPro.AeroWizardScanExclusionsControl
    Friend WithEvents awspGeneral As InstantCleanerPro.AeroWizardSlidePanel
    Friend WithEvents awspSched As InstantCleanerPro.AeroWizardSlidePanel
    Friend WithEvents awspExcl As InstantCleanerPro.AeroWizardSlidePanel
    Friend WithEvents pnlExt As InstantCleanerPro.AeroWizardExtensionsControl
    Friend WithEvents awspExt As InstantCleanerPro.AeroWizardSlidePanel
End Class
