Partial Class AeroWizardScanProgressPage

    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents cbShutdown As System.Windows.Forms.CheckBox
    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' This method is required for Windows Form Designer support.
    ' Do not change the method contents inside the source code editor. The Forms designer might
    ' not be able to load this method if it was changed manually.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblStatus = New System.Windows.Forms.Label
        Me.pbStatus = New System.Windows.Forms.ProgressBar
        Me.lblProgress = New System.Windows.Forms.Label
        Me.cbShutdown = New System.Windows.Forms.CheckBox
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
        Me.lblStatus.Text = "Instant Cleaner Pro is currently scanning your computer for the selected items."
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pbStatus
        '
        Me.pbStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbStatus.Location = New System.Drawing.Point(98, 139)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(373, 16)
        Me.pbStatus.TabIndex = 1
        '
        'lblProgress
        '
        Me.lblProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProgress.Location = New System.Drawing.Point(16, 162)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(529, 15)
        Me.lblProgress.TabIndex = 2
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
        Me.cbShutdown.TabIndex = 30
        Me.cbShutdown.Text = "&Shutdown when completed"
        '
        'AeroWizardScanProgressPage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.cbShutdown)
        Me.Controls.Add(Me.pbStatus)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblProgress)
        Me.Name = "AeroWizardScanProgressPage"
        Me.Title = "Please wait..."
        Me.ResumeLayout(False)

    End Sub

End Class
