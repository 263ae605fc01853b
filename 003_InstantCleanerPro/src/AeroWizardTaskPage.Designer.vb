Partial Class AeroWizardTaskPage
    Inherits AeroWizardPage
    Friend WithEvents btnScan As System.Windows.Forms.Button
    Friend WithEvents lblScan As System.Windows.Forms.Label
    Friend WithEvents btnShred As System.Windows.Forms.Button
    Friend WithEvents lblShred As System.Windows.Forms.Label
    Friend WithEvents btnWipe As System.Windows.Forms.Button
    Friend WithEvents lblWipe As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnScan = New System.Windows.Forms.Button
        Me.lblScan = New System.Windows.Forms.Label
        Me.btnShred = New System.Windows.Forms.Button
        Me.lblShred = New System.Windows.Forms.Label
        Me.btnWipe = New System.Windows.Forms.Button
        Me.lblWipe = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnScan
        '
        Me.btnScan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnScan.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnScan.FlatAppearance.BorderSize = 0
        Me.btnScan.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.btnScan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnScan.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnScan.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnScan.Location = New System.Drawing.Point(16, 10)
        Me.btnScan.Name = "btnScan"
        Me.btnScan.Size = New System.Drawing.Size(528, 30)
        Me.btnScan.TabIndex = 0
        Me.btnScan.Text = "&Scan for traces of your activity"
        Me.btnScan.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblScan
        '
        Me.lblScan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblScan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScan.ForeColor = System.Drawing.Color.DimGray
        Me.lblScan.Location = New System.Drawing.Point(24, 40)
        Me.lblScan.Name = "lblScan"
        Me.lblScan.Size = New System.Drawing.Size(520, 18)
        Me.lblScan.TabIndex = 1
        Me.lblScan.Text = "Find the histories that browsers, Windows and other programs keep, and erase them."
        '
        'btnShred
        '
        Me.btnShred.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShred.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShred.FlatAppearance.BorderSize = 0
        Me.btnShred.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.btnShred.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShred.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnShred.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnShred.Location = New System.Drawing.Point(16, 68)
        Me.btnShred.Name = "btnShred"
        Me.btnShred.Size = New System.Drawing.Size(528, 30)
        Me.btnShred.TabIndex = 2
        Me.btnShred.Text = "S&hred files and folders"
        Me.btnShred.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblShred
        '
        Me.lblShred.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblShred.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblShred.ForeColor = System.Drawing.Color.DimGray
        Me.lblShred.Location = New System.Drawing.Point(24, 98)
        Me.lblShred.Name = "lblShred"
        Me.lblShred.Size = New System.Drawing.Size(520, 18)
        Me.lblShred.TabIndex = 3
        Me.lblShred.Text = "Erase files and folders so that they cannot be recovered."
        '
        'btnWipe
        '
        Me.btnWipe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnWipe.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnWipe.FlatAppearance.BorderSize = 0
        Me.btnWipe.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.btnWipe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWipe.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnWipe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnWipe.Location = New System.Drawing.Point(16, 126)
        Me.btnWipe.Name = "btnWipe"
        Me.btnWipe.Size = New System.Drawing.Size(528, 30)
        Me.btnWipe.TabIndex = 4
        Me.btnWipe.Text = "&Wipe free disk space"
        Me.btnWipe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWipe
        '
        Me.lblWipe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWipe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWipe.ForeColor = System.Drawing.Color.DimGray
        Me.lblWipe.Location = New System.Drawing.Point(24, 156)
        Me.lblWipe.Name = "lblWipe"
        Me.lblWipe.Size = New System.Drawing.Size(520, 18)
        Me.lblWipe.TabIndex = 5
        Me.lblWipe.Text = "Overwrite the data of deleted files that is still on a disk."
        '
        'AeroWizardTaskPage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.btnScan)
        Me.Controls.Add(Me.lblScan)
        Me.Controls.Add(Me.btnShred)
        Me.Controls.Add(Me.lblShred)
        Me.Controls.Add(Me.btnWipe)
        Me.Controls.Add(Me.lblWipe)
        Me.Name = "AeroWizardTaskPage"
        Me.Size = New System.Drawing.Size(560, 185)
        Me.Title = "What do you want to do?"
        Me.ResumeLayout(False)

    End Sub
End Class
