Partial Class AeroWizardExtensionsControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents lvExtensions As System.Windows.Forms.ListView
    Friend WithEvents chName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chVersion As System.Windows.Forms.ColumnHeader
    Friend WithEvents chStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnUninstall As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvExtensions = New System.Windows.Forms.ListView
        Me.chName = New System.Windows.Forms.ColumnHeader
        Me.chVersion = New System.Windows.Forms.ColumnHeader
        Me.chStatus = New System.Windows.Forms.ColumnHeader
        Me.btnUninstall = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvExtensions
        '
        Me.lvExtensions.CheckBoxes = True
        Me.lvExtensions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chName, Me.chVersion, Me.chStatus})
        Me.lvExtensions.FullRowSelect = True
        Me.lvExtensions.HideSelection = False
        Me.lvExtensions.Location = New System.Drawing.Point(18, 8)
        Me.lvExtensions.MultiSelect = False
        Me.lvExtensions.Name = "lvExtensions"
        Me.lvExtensions.Size = New System.Drawing.Size(490, 110)
        Me.lvExtensions.TabIndex = 0
        Me.lvExtensions.View = System.Windows.Forms.View.Details
        '
        'chName
        '
        Me.chName.Text = "Extension"
        Me.chName.Width = 230
        '
        'chVersion
        '
        Me.chVersion.Text = "Version"
        Me.chVersion.Width = 70
        '
        'chStatus
        '
        Me.chStatus.Text = "Status"
        Me.chStatus.Width = 170
        '
        'btnUninstall
        '
        Me.btnUninstall.Enabled = False
        Me.btnUninstall.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUninstall.Location = New System.Drawing.Point(408, 124)
        Me.btnUninstall.Name = "btnUninstall"
        Me.btnUninstall.Size = New System.Drawing.Size(100, 23)
        Me.btnUninstall.TabIndex = 1
        Me.btnUninstall.Text = "&Uninstall"
        '
        'AeroWizardExtensionsControl
        '
        Me.Controls.Add(Me.lvExtensions)
        Me.Controls.Add(Me.btnUninstall)
        Me.Name = "AeroWizardExtensionsControl"
        Me.Size = New System.Drawing.Size(528, 155)
        Me.ResumeLayout(False)

    End Sub
End Class
