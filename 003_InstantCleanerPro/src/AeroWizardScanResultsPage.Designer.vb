Imports System.Diagnostics.CodeAnalysis
Partial Class AeroWizardScanResultsPage
    Inherits AeroWizardPage

    <SuppressMessage("Microsoft.Usage", "CA2213:DisposableFieldsShouldBeDisposed", MessageId:="components")> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

    Private components As System.ComponentModel.IContainer

	<DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AeroWizardScanResultsPage))
        Me.pnlItems = New System.Windows.Forms.Panel
        Me.pnlInfo = New System.Windows.Forms.Panel
        Me.lblInfoClose = New System.Windows.Forms.Label
        Me.lblInfo = New System.Windows.Forms.Label
        Me.pbInfo = New System.Windows.Forms.PictureBox
        Me.pnlSeparator = New System.Windows.Forms.Panel
        Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlItems
        '
        Me.pnlItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlItems.Location = New System.Drawing.Point(0, 45)
        Me.pnlItems.Name = "pnlItems"
        Me.pnlItems.Size = New System.Drawing.Size(560, 255)
        Me.pnlItems.TabIndex = 1
        '
        'pnlInfo
        '
        Me.pnlInfo.BackColor = System.Drawing.SystemColors.Info
        Me.pnlInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlInfo.Controls.Add(Me.lblInfoClose)
        Me.pnlInfo.Controls.Add(Me.lblInfo)
        Me.pnlInfo.Controls.Add(Me.pbInfo)
        Me.pnlInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(560, 41)
        Me.pnlInfo.TabIndex = 0
        Me.pnlInfo.Visible = False
        '
        'lblInfoClose
        '
        Me.lblInfoClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfoClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblInfoClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblInfoClose.Location = New System.Drawing.Point(530, -1)
        Me.lblInfoClose.Name = "lblInfoClose"
        Me.lblInfoClose.Size = New System.Drawing.Size(29, 41)
        Me.lblInfoClose.TabIndex = 1
        Me.lblInfoClose.Text = "×"
        Me.lblInfoClose.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblInfo.Location = New System.Drawing.Point(26, 4)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(498, 33)
        Me.lblInfo.TabIndex = 0
        '
        'pbInfo
        '
        Me.pbInfo.Enabled = False
        Me.pbInfo.Image = CType(resources.GetObject("pbInfo.Image"), System.Drawing.Image)
        Me.pbInfo.Location = New System.Drawing.Point(4, 3)
        Me.pbInfo.Name = "pbInfo"
        Me.pbInfo.Size = New System.Drawing.Size(16, 16)
        Me.pbInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbInfo.TabIndex = 0
        Me.pbInfo.TabStop = False
        '
        'pnlSeparator
        '
        Me.pnlSeparator.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSeparator.Location = New System.Drawing.Point(0, 41)
        Me.pnlSeparator.Name = "pnlSeparator"
        Me.pnlSeparator.Size = New System.Drawing.Size(560, 4)
        Me.pnlSeparator.TabIndex = 6
        Me.pnlSeparator.Visible = False
        '
        'AeroWizardScanResultsPage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pnlItems)
        Me.Controls.Add(Me.pnlSeparator)
        Me.Controls.Add(Me.pnlInfo)
        Me.Name = "AeroWizardScanResultsPage"
        Me.Title = "Select items to erase"
        Me.pnlInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlItems As System.Windows.Forms.Panel
    Friend WithEvents toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents pnlSeparator As System.Windows.Forms.Panel
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents pbInfo As System.Windows.Forms.PictureBox
    Friend WithEvents lblInfoClose As System.Windows.Forms.Label
End Class
