Partial Class AeroWizardScanPageHelperDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents awFooter As InstantCleanerPro.AeroWizardFooter
    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnClose = New System.Windows.Forms.Button
        Me.awFooter = New InstantCleanerPro.AeroWizardFooter
        Me.awFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(136, 7)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(67, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "&Close"
        '
        'awFooter
        '
        Me.awFooter.Controls.Add(Me.btnClose)
        Me.awFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.awFooter.Font = New System.Drawing.Font("Segoe UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.awFooter.Location = New System.Drawing.Point(0, 267)
        Me.awFooter.Name = "awFooter"
        Me.awFooter.Size = New System.Drawing.Size(215, 41)
        Me.awFooter.TabIndex = 4
        Me.awFooter.Text = "AeroWizardFooter"
        '
        'AeroWizardScanPageHelperDialog
        '
        Me.AcceptButton = Me.btnClose
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(215, 308)
        Me.Controls.Add(Me.awFooter)
        Me.Font = New System.Drawing.Font("Segoe UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AeroWizardScanPageHelperDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.awFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
