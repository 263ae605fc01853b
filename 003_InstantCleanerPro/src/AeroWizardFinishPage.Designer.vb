Partial Class AeroWizardFinishPage
    Inherits AeroWizardPage

    Friend WithEvents lblContent As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblContent = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblContent
        '
        Me.lblContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblContent.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblContent.Location = New System.Drawing.Point(0, 0)
        Me.lblContent.Name = "lblContent"
        Me.lblContent.Padding = New System.Windows.Forms.Padding(10, 7, 10, 7)
        Me.lblContent.Size = New System.Drawing.Size(560, 120)
        Me.lblContent.TabIndex = 0
        '
        'AeroWizardFinishPage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblContent)
        Me.Name = "AeroWizardFinishPage"
        Me.Size = New System.Drawing.Size(560, 120)
        Me.Title = "The task has been completed"
        Me.ResumeLayout(False)

    End Sub
End Class
