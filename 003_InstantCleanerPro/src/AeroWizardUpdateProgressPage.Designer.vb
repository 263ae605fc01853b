Partial Class AeroWizardUpdateProgressPage
    Inherits AeroWizardPage

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblStatusCheck = New System.Windows.Forms.Label
        Me.pbStatus = New System.Windows.Forms.ProgressBar
        Me.lblStatusDownload = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblStatusCheck
        '
        Me.lblStatusCheck.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatusCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStatusCheck.Location = New System.Drawing.Point(16, 10)
        Me.lblStatusCheck.Name = "lblStatusCheck"
        Me.lblStatusCheck.Size = New System.Drawing.Size(529, 15)
        Me.lblStatusCheck.TabIndex = 0
        Me.lblStatusCheck.Text = "Instant Cleaner Pro is checking for updates..."
        Me.lblStatusCheck.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblStatusCheck.Visible = False
        '
        'pbStatus
        '
        Me.pbStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbStatus.Location = New System.Drawing.Point(98, 29)
        Me.pbStatus.Maximum = 1
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(373, 16)
        Me.pbStatus.TabIndex = 1
        '
        'lblStatusDownload
        '
        Me.lblStatusDownload.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatusDownload.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStatusDownload.Location = New System.Drawing.Point(16, 10)
        Me.lblStatusDownload.Name = "lblStatusDownload"
        Me.lblStatusDownload.Size = New System.Drawing.Size(529, 15)
        Me.lblStatusDownload.TabIndex = 0
        Me.lblStatusDownload.Text = "Instant Cleaner Pro is downloading the available update..."
        Me.lblStatusDownload.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblStatusDownload.Visible = False
        '
        'AeroWizardUpdateProgressPage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblStatusDownload)
        Me.Controls.Add(Me.pbStatus)
        Me.Controls.Add(Me.lblStatusCheck)
        Me.Name = "AeroWizardUpdateProgressPage"
        Me.Size = New System.Drawing.Size(560, 60)
        Me.Title = "Please wait..."
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblStatusCheck As System.Windows.Forms.Label
    Friend WithEvents pbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatusDownload As System.Windows.Forms.Label
End Class
