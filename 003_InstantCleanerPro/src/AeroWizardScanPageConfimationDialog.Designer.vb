Partial Class AeroWizardScanPageConfimationDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents awFooter As InstantCleanerPro.AeroWizardFooter
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents lblPageTitle As Label
    Friend WithEvents btnYes As Button
    Friend WithEvents cbDoNotAsk As CheckBox
    Friend WithEvents txtText As Label
    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnNo = New System.Windows.Forms.Button
        Me.awFooter = New InstantCleanerPro.AeroWizardFooter
        Me.cbDoNotAsk = New System.Windows.Forms.CheckBox
        Me.btnYes = New System.Windows.Forms.Button
        Me.txtText = New System.Windows.Forms.Label
        Me.lblPageTitle = New System.Windows.Forms.Label
        Me.awFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnNo
        '
        Me.btnNo.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnNo.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btnNo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNo.Location = New System.Drawing.Point(347, 7)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(67, 23)
        Me.btnNo.TabIndex = 1
        Me.btnNo.Text = "&No"
        '
        'awFooter
        '
        Me.awFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.awFooter.Controls.Add(Me.cbDoNotAsk)
        Me.awFooter.Controls.Add(Me.btnNo)
        Me.awFooter.Controls.Add(Me.btnYes)
        Me.awFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.awFooter.Font = New System.Drawing.Font("Segoe UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.awFooter.Location = New System.Drawing.Point(0, 85)
        Me.awFooter.Name = "awFooter"
        Me.awFooter.Size = New System.Drawing.Size(426, 41)
        Me.awFooter.TabIndex = 0
        Me.awFooter.Text = "AeroWizardFooter"
        '
        'cbDoNotAsk
        '
        Me.cbDoNotAsk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbDoNotAsk.Location = New System.Drawing.Point(8, 11)
        Me.cbDoNotAsk.Name = "cbDoNotAsk"
        Me.cbDoNotAsk.Size = New System.Drawing.Size(176, 19)
        Me.cbDoNotAsk.TabIndex = 2
        Me.cbDoNotAsk.Text = "&Don't ask me again"
        '
        'btnYes
        '
        Me.btnYes.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnYes.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnYes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnYes.Location = New System.Drawing.Point(272, 7)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(67, 23)
        Me.btnYes.TabIndex = 0
        Me.btnYes.Text = "&Yes"
        '
        'txtText
        '
        Me.txtText.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtText.Location = New System.Drawing.Point(16, 40)
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(400, 40)
        Me.txtText.TabIndex = 1
        Me.txtText.Text = "You are about to erase the selected items. Some or all of them might NOT be recov" & _
            "erable after this process."
        '
        'lblPageTitle
        '
        Me.lblPageTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPageTitle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPageTitle.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblPageTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.lblPageTitle.Location = New System.Drawing.Point(16, 8)
        Me.lblPageTitle.Name = "lblPageTitle"
        Me.lblPageTitle.Size = New System.Drawing.Size(400, 21)
        Me.lblPageTitle.TabIndex = 0
        Me.lblPageTitle.Text = "Are you sure you want to continue?"
        '
        'AeroWizardScanPageConfimationDialog
        '
        Me.AcceptButton = Me.btnYes
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnNo
        Me.ClientSize = New System.Drawing.Size(426, 126)
        Me.Controls.Add(Me.lblPageTitle)
        Me.Controls.Add(Me.txtText)
        Me.Controls.Add(Me.awFooter)
        Me.Font = New System.Drawing.Font("Segoe UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AeroWizardScanPageConfimationDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Instant Cleaner Pro"
        Me.TopMost = True
        Me.awFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
