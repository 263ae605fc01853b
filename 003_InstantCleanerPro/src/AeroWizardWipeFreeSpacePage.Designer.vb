Partial Class AeroWizardWipeFreeSpacePage
    Inherits AeroWizardPage

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents pbCaution As System.Windows.Forms.PictureBox
    Friend WithEvents pbImage As System.Windows.Forms.PictureBox
    Friend WithEvents pnlDrives As System.Windows.Forms.Panel
    Friend WithEvents lblNoDrives As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AeroWizardWipeFreeSpacePage))
        Me.pbImage = New System.Windows.Forms.PictureBox()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.pbCaution = New System.Windows.Forms.PictureBox()
        Me.pnlDrives = New System.Windows.Forms.Panel()
        Me.lblNoDrives = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'pbImage
        '
        Me.pbImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbImage.Image = CType(resources.GetObject("pbImage.Image"), System.Drawing.Image)
        Me.pbImage.Location = New System.Drawing.Point(429, 7)
        Me.pbImage.Name = "pbImage"
        Me.pbImage.Size = New System.Drawing.Size(128, 128)
        Me.pbImage.TabIndex = 5
        Me.pbImage.TabStop = False
        '
        'lblNote
        '
        Me.lblNote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNote.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblNote.ForeColor = System.Drawing.Color.Silver
        Me.lblNote.Location = New System.Drawing.Point(56, 136)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(496, 36)
        Me.lblNote.TabIndex = 6
        Me.lblNote.Text = "Depending on the amount of space to be wiped, the process might take some time."
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbCaution
        '
        Me.pbCaution.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbCaution.Image = CType(resources.GetObject("pbCaution.Image"), System.Drawing.Image)
        Me.pbCaution.Location = New System.Drawing.Point(35, 146)
        Me.pbCaution.Name = "pbCaution"
        Me.pbCaution.Size = New System.Drawing.Size(16, 16)
        Me.pbCaution.TabIndex = 7
        Me.pbCaution.TabStop = False
        '
        'pnlDrives
        '
        Me.pnlDrives.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlDrives.AutoScroll = True
        Me.pnlDrives.Location = New System.Drawing.Point(16, 4)
        Me.pnlDrives.Name = "pnlDrives"
        Me.pnlDrives.Size = New System.Drawing.Size(400, 132)
        Me.pnlDrives.TabIndex = 10
        '
        'lblNoDrives
        '
        Me.lblNoDrives.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNoDrives.ForeColor = System.Drawing.Color.Silver
        Me.lblNoDrives.Location = New System.Drawing.Point(0, 0)
        Me.lblNoDrives.Name = "lblNoDrives"
        Me.lblNoDrives.Size = New System.Drawing.Size(560, 170)
        Me.lblNoDrives.TabIndex = 11
        Me.lblNoDrives.Text = "No drives detected"
        Me.lblNoDrives.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNoDrives.Visible = False
        '
        'AeroWizardWipeFreeSpacePage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pnlDrives)
        Me.Controls.Add(Me.pbCaution)
        Me.Controls.Add(Me.pbImage)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.lblNoDrives)
        Me.Name = "AeroWizardWipeFreeSpacePage"
        Me.Size = New System.Drawing.Size(560, 170)
        Me.Title = "Which drive do you want to wipe free space from?"
        Me.ResumeLayout(False)

    End Sub
End Class
