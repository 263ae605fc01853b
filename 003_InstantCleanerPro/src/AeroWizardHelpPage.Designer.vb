Partial Class AeroWizardHelpPage
    Inherits AeroWizardPage

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblTrial As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblTrial = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblName.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblName.Location = New System.Drawing.Point(10, 7)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(540, 26)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Instant Cleaner Pro"
        '
        'lblVersion
        '
        Me.lblVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblVersion.Location = New System.Drawing.Point(10, 36)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(540, 20)
        Me.lblVersion.TabIndex = 1
        '
        'lblTrial
        '
        Me.lblTrial.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTrial.Location = New System.Drawing.Point(10, 66)
        Me.lblTrial.Name = "lblTrial"
        Me.lblTrial.Size = New System.Drawing.Size(540, 20)
        Me.lblTrial.TabIndex = 2
        '
        'AeroWizardHelpPage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblTrial)
        Me.Name = "AeroWizardHelpPage"
        Me.Size = New System.Drawing.Size(560, 100)
        Me.Title = "About Instant Cleaner Pro"
        Me.ResumeLayout(False)

    End Sub
End Class
