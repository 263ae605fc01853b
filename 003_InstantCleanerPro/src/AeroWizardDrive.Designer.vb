Partial Class AeroWizardDrive
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblSpace As System.Windows.Forms.Label
    Friend WithEvents lblSystem As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label
        Me.lblSpace = New System.Windows.Forms.Label
        Me.lblSystem = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.lblName.Location = New System.Drawing.Point(4, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(260, 22)
        Me.lblName.TabIndex = 0
        '
        'lblSpace
        '
        Me.lblSpace.ForeColor = System.Drawing.Color.DimGray
        Me.lblSpace.Location = New System.Drawing.Point(4, 22)
        Me.lblSpace.Name = "lblSpace"
        Me.lblSpace.Size = New System.Drawing.Size(260, 18)
        Me.lblSpace.TabIndex = 1
        '
        'lblSystem
        '
        Me.lblSystem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSystem.ForeColor = System.Drawing.Color.DimGray
        Me.lblSystem.Location = New System.Drawing.Point(270, 22)
        Me.lblSystem.Name = "lblSystem"
        Me.lblSystem.Size = New System.Drawing.Size(126, 18)
        Me.lblSystem.TabIndex = 2
        Me.lblSystem.Text = "System drive"
        Me.lblSystem.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblSystem.Visible = False
        '
        'AeroWizardDrive
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.lblSpace)
        Me.Controls.Add(Me.lblSystem)
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Name = "AeroWizardDrive"
        Me.Size = New System.Drawing.Size(400, 40)
        Me.ResumeLayout(False)

    End Sub
End Class
