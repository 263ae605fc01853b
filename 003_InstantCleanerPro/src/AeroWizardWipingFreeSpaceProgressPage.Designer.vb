Partial Class AeroWizardWipingFreeSpaceProgressPage
    Inherits InstantCleanerPro.AeroWizardPage

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents cbShutdown As System.Windows.Forms.CheckBox
    Friend WithEvents tmrTime As System.Windows.Forms.Timer
    Friend WithEvents lblTime As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblStatus = New System.Windows.Forms.Label
        Me.pbStatus = New System.Windows.Forms.ProgressBar
        Me.lblProgress = New System.Windows.Forms.Label
        Me.cbShutdown = New System.Windows.Forms.CheckBox
        Me.lblTime = New System.Windows.Forms.Label
        Me.tmrTime = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStatus.Location = New System.Drawing.Point(16, 120)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(529, 15)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "Instant Cleaner Pro is currently wiping the free disk space on  {PLACEHOLDER}."
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pbStatus
        '
        Me.pbStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbStatus.Location = New System.Drawing.Point(98, 139)
        Me.pbStatus.Maximum = 10000
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(373, 16)
        Me.pbStatus.TabIndex = 1
        '
        'lblProgress
        '
        Me.lblProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProgress.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblProgress.Location = New System.Drawing.Point(16, 162)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(529, 15)
        Me.lblProgress.TabIndex = 3
        Me.lblProgress.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cbShutdown
        '
        Me.cbShutdown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbShutdown.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbShutdown.Location = New System.Drawing.Point(11, 280)
        Me.cbShutdown.Name = "cbShutdown"
        Me.cbShutdown.Size = New System.Drawing.Size(544, 20)
        Me.cbShutdown.TabIndex = 29
        Me.cbShutdown.Text = "&Shutdown when completed"
        '
        'lblTime
        '
        Me.lblTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTime.Location = New System.Drawing.Point(16, 180)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(529, 15)
        Me.lblTime.TabIndex = 30
        Me.lblTime.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tmrTime
        '
        Me.tmrTime.Enabled = True
        Me.tmrTime.Interval = 1000
        '
        'AeroWizardWipingFreeSpaceProgressPage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.cbShutdown)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.pbStatus)
        Me.Controls.Add(Me.lblStatus)
        Me.Name = "AeroWizardWipingFreeSpaceProgressPage"
        Me.Title = "Please wait..."
        Me.ResumeLayout(False)

    End Sub

End Class
