Partial Class AeroWizardScanPage
    Inherits AeroWizardPage

    Friend WithEvents pnlSections As System.Windows.Forms.Panel
    Friend WithEvents toolTip As System.Windows.Forms.ToolTip

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlSections = New System.Windows.Forms.Panel
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'pnlSections
        '
        Me.pnlSections.AutoScroll = True
        Me.pnlSections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSections.Location = New System.Drawing.Point(0, 0)
        Me.pnlSections.Name = "pnlSections"
        Me.pnlSections.Size = New System.Drawing.Size(560, 300)
        Me.pnlSections.TabIndex = 0
        '
        'AeroWizardScanPage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pnlSections)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Name = "AeroWizardScanPage"
        Me.Size = New System.Drawing.Size(560, 300)
        Me.Title = "Which traces do you want to look for?"
        Me.ResumeLayout(False)

    End Sub
End Class
