<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShuttingDown
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Protected Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents awFooter As AeroWizardFooter
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents pbIcon As System.Windows.Forms.PictureBox
    Friend WithEvents btnShutdown As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents timerShutDown As System.Windows.Forms.Timer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmShuttingDown))
        Me.lblInfo = New System.Windows.Forms.Label
        Me.pbIcon = New System.Windows.Forms.PictureBox
        Me.btnShutdown = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.awFooter = New InstantCleanerPro.AeroWizardFooter
        Me.timerShutDown = New System.Windows.Forms.Timer(Me.components)
        Me.awFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblInfo.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.lblInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.lblInfo.Location = New System.Drawing.Point(43, 8)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(270, 53)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "The process is completed. Windows will shut down in {seconds}."
        '
        'pbIcon
        '
        Me.pbIcon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbIcon.Image = CType(resources.GetObject("pbIcon.Image"), System.Drawing.Image)
        Me.pbIcon.Location = New System.Drawing.Point(4, 6)
        Me.pbIcon.Name = "pbIcon"
        Me.pbIcon.Size = New System.Drawing.Size(32, 53)
        Me.pbIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbIcon.TabIndex = 5
        Me.pbIcon.TabStop = False
        '
        'btnShutdown
        '
        Me.btnShutdown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShutdown.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnShutdown.Location = New System.Drawing.Point(128, 7)
        Me.btnShutdown.Name = "btnShutdown"
        Me.btnShutdown.Size = New System.Drawing.Size(112, 23)
        Me.btnShutdown.TabIndex = 0
        Me.btnShutdown.Text = "&Shutdown now"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(246, 7)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        '
        'awFooter
        '
        Me.awFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.awFooter.Controls.Add(Me.btnShutdown)
        Me.awFooter.Controls.Add(Me.btnCancel)
        Me.awFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.awFooter.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.awFooter.Location = New System.Drawing.Point(0, 65)
        Me.awFooter.Name = "awFooter"
        Me.awFooter.Size = New System.Drawing.Size(325, 41)
        Me.awFooter.TabIndex = 1
        Me.awFooter.Text = "AeroWizardFooter"
        '
        'timerShutDown
        '
        Me.timerShutDown.Enabled = True
        Me.timerShutDown.Interval = 1000
        '
        'frmShuttingDown
        '
        Me.AcceptButton = Me.btnShutdown
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(325, 106)
        Me.Controls.Add(Me.pbIcon)
        Me.Controls.Add(Me.awFooter)
        Me.Controls.Add(Me.lblInfo)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmShuttingDown"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Instant Cleaner Pro"
        Me.TopMost = True
        Me.awFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
