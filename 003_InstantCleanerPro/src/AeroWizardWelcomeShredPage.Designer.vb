<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AeroWizardWelcomeShredPage
    Inherits AeroWizardPage

    Friend WithEvents pbImage As System.Windows.Forms.PictureBox
    Friend WithEvents lblContent As System.Windows.Forms.Label
    Friend WithEvents cbHide As System.Windows.Forms.CheckBox
    Friend WithEvents pbImage2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblCaution As System.Windows.Forms.Label
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents pbCaution As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the WinForms Designer
    'It can be modified using the WinForms Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AeroWizardWelcomeShredPage))
        Me.pbImage = New System.Windows.Forms.PictureBox
        Me.lblContent = New System.Windows.Forms.Label
        Me.cbHide = New System.Windows.Forms.CheckBox
        Me.pbImage2 = New System.Windows.Forms.PictureBox
        Me.lblNote = New System.Windows.Forms.Label
        Me.pbCaution = New System.Windows.Forms.PictureBox
        Me.lblCaution = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'pbImage
        '
        Me.pbImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbImage.Image = CType(resources.GetObject("pbImage.Image"), System.Drawing.Image)
        Me.pbImage.Location = New System.Drawing.Point(429, 7)
        Me.pbImage.Name = "pbImage"
        Me.pbImage.Size = New System.Drawing.Size(128, 128)
        Me.pbImage.TabIndex = 4
        Me.pbImage.TabStop = False
        Me.pbImage.Visible = False
        '
        'lblContent
        '
        Me.lblContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblContent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblContent.Location = New System.Drawing.Point(10, 7)
        Me.lblContent.Name = "lblContent"
        Me.lblContent.Size = New System.Drawing.Size(413, 89)
        Me.lblContent.TabIndex = 0
        Me.lblContent.Text = "Instant Cleaner Pro allows you to permanently erase information stored on your co" & _
            "mputer using some of the most sophisticated shredder techniques." & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "The shredding proc" & _
            "ess might take some time to complete depending of the number and size of the sel" & _
            "ected files or folders."
        '
        'cbHide
        '
        Me.cbHide.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbHide.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbHide.Location = New System.Drawing.Point(13, 140)
        Me.cbHide.Name = "cbHide"
        Me.cbHide.Size = New System.Drawing.Size(544, 20)
        Me.cbHide.TabIndex = 1
        Me.cbHide.Text = "&Don't show this page again"
        '
        'pbImage2
        '
        Me.pbImage2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbImage2.Image = CType(resources.GetObject("pbImage2.Image"), System.Drawing.Image)
        Me.pbImage2.Location = New System.Drawing.Point(429, 7)
        Me.pbImage2.Name = "pbImage2"
        Me.pbImage2.Size = New System.Drawing.Size(128, 128)
        Me.pbImage2.TabIndex = 5
        Me.pbImage2.TabStop = False
        '
        'lblNote
        '
        Me.lblNote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblNote.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(5, Byte), Integer))
        Me.lblNote.Location = New System.Drawing.Point(112, 104)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(312, 32)
        Me.lblNote.TabIndex = 10
        Me.lblNote.Text = "After you permanently erase files, they will NOT be recoverable."
        '
        'pbCaution
        '
        Me.pbCaution.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbCaution.Image = CType(resources.GetObject("pbCaution.Image"), System.Drawing.Image)
        Me.pbCaution.Location = New System.Drawing.Point(35, 101)
        Me.pbCaution.Name = "pbCaution"
        Me.pbCaution.Size = New System.Drawing.Size(16, 16)
        Me.pbCaution.TabIndex = 8
        Me.pbCaution.TabStop = False
        '
        'lblCaution
        '
        Me.lblCaution.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCaution.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCaution.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblCaution.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(5, Byte), Integer))
        Me.lblCaution.Location = New System.Drawing.Point(57, 104)
        Me.lblCaution.Name = "lblCaution"
        Me.lblCaution.Size = New System.Drawing.Size(56, 19)
        Me.lblCaution.TabIndex = 9
        Me.lblCaution.Text = "Caution:"
        '
        'AeroWizardWelcomeShredPage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.pbCaution)
        Me.Controls.Add(Me.lblCaution)
        Me.Controls.Add(Me.pbImage2)
        Me.Controls.Add(Me.cbHide)
        Me.Controls.Add(Me.pbImage)
        Me.Controls.Add(Me.lblContent)
        Me.Name = "AeroWizardWelcomeShredPage"
        Me.Size = New System.Drawing.Size(560, 170)
        Me.Title = "Permanently erase files"
        Me.ResumeLayout(False)

    End Sub

End Class
