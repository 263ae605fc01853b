Partial Class AeroWizardUpdatePage
    Inherits AeroWizardPage

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblStatus = New System.Windows.Forms.Label
        Me.clbUpdates = New System.Windows.Forms.CheckedListBox
        Me.SuspendLayout()
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStatus.Location = New System.Drawing.Point(16, 10)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(529, 30)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "The following updates are available. Select the updates to install and click Next to download them."
        '
        'clbUpdates
        '
        Me.clbUpdates.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbUpdates.CheckOnClick = True
        Me.clbUpdates.IntegralHeight = False
        Me.clbUpdates.Location = New System.Drawing.Point(16, 45)
        Me.clbUpdates.Name = "clbUpdates"
        Me.clbUpdates.Size = New System.Drawing.Size(529, 105)
        Me.clbUpdates.TabIndex = 1
        '
        'AeroWizardUpdatePage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.clbUpdates)
        Me.Controls.Add(Me.lblStatus)
        Me.Name = "AeroWizardUpdatePage"
        Me.Size = New System.Drawing.Size(560, 160)
        Me.Title = "Updates"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents clbUpdates As System.Windows.Forms.CheckedListBox
End Class
