<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AeroWizardWelcomePage
    Inherits AeroWizardPage

    Friend WithEvents pbImage As System.Windows.Forms.PictureBox
    Friend WithEvents cbHide As System.Windows.Forms.CheckBox
    Friend WithEvents lblContent As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the WinForms Designer
    'It can be modified using the WinForms Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AeroWizardWelcomePage))
        Me.pbImage = New System.Windows.Forms.PictureBox
        Me.lblContent = New System.Windows.Forms.Label
        Me.cbHide = New System.Windows.Forms.CheckBox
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
        '
        'lblContent
        '
        Me.lblContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblContent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblContent.Location = New System.Drawing.Point(10, 7)
        Me.lblContent.Name = "lblContent"
        Me.lblContent.Size = New System.Drawing.Size(413, 154)
        Me.lblContent.TabIndex = 0
        Me.lblContent.Text = resources.GetString("lblContent.Text")
        '
        'cbHide
        '
        Me.cbHide.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbHide.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbHide.Location = New System.Drawing.Point(13, 164)
        Me.cbHide.Name = "cbHide"
        Me.cbHide.Size = New System.Drawing.Size(544, 20)
        Me.cbHide.TabIndex = 1
        Me.cbHide.Text = "&Don't show this page again"
        '
        'AeroWizardWelcomePage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.cbHide)
        Me.Controls.Add(Me.pbImage)
        Me.Controls.Add(Me.lblContent)
        Me.Name = "AeroWizardWelcomePage"
        Me.Size = New System.Drawing.Size(560, 200)
        Me.Title = "Protect your privacy on the Internet"
        Me.ResumeLayout(False)

    End Sub

End Class
