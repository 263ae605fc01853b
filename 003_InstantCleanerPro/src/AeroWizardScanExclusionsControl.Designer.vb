<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AeroWizardScanExclusionsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents chCategory As System.Windows.Forms.ColumnHeader
    Friend WithEvents chInformation As System.Windows.Forms.ColumnHeader
    Friend WithEvents chCondition As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lvExclusions As System.Windows.Forms.ListView
    Friend WithEvents rbCookie As System.Windows.Forms.RadioButton
    Friend WithEvents rbWeb As System.Windows.Forms.RadioButton
    Friend WithEvents rbFile As System.Windows.Forms.RadioButton
    Friend WithEvents rbReg As System.Windows.Forms.RadioButton
    Friend WithEvents rbOther As System.Windows.Forms.RadioButton
    Friend WithEvents lblExclude As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cmbCondition As System.Windows.Forms.ComboBox
    Friend WithEvents tbCondition As System.Windows.Forms.TextBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lvExclusions = New System.Windows.Forms.ListView
        Me.chCategory = New System.Windows.Forms.ColumnHeader
        Me.chCondition = New System.Windows.Forms.ColumnHeader
        Me.chInformation = New System.Windows.Forms.ColumnHeader
        Me.rbCookie = New System.Windows.Forms.RadioButton
        Me.rbWeb = New System.Windows.Forms.RadioButton
        Me.rbFile = New System.Windows.Forms.RadioButton
        Me.rbReg = New System.Windows.Forms.RadioButton
        Me.rbOther = New System.Windows.Forms.RadioButton
        Me.lblExclude = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        Me.cmbCondition = New System.Windows.Forms.ComboBox
        Me.tbCondition = New System.Windows.Forms.TextBox
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblInfo.Location = New System.Drawing.Point(18, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(502, 32)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "The &following types of items will be skipped when performing scans, and thus wil" & _
            "l not be erased:"
        '
        'lvExclusions
        '
        Me.lvExclusions.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lvExclusions.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvExclusions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chCategory, Me.chCondition, Me.chInformation})
        Me.lvExclusions.FullRowSelect = True
        Me.lvExclusions.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvExclusions.HideSelection = False
        Me.lvExclusions.Location = New System.Drawing.Point(18, 32)
        Me.lvExclusions.Name = "lvExclusions"
        Me.lvExclusions.Size = New System.Drawing.Size(502, 94)
        Me.lvExclusions.TabIndex = 1
        Me.lvExclusions.View = System.Windows.Forms.View.Details
        '
        'chCategory
        '
        Me.chCategory.Text = "Category"
        Me.chCategory.Width = 115
        '
        'chCondition
        '
        Me.chCondition.Text = "Condition"
        Me.chCondition.Width = 120
        '
        'chInformation
        '
        Me.chInformation.Text = "Information"
        Me.chInformation.Width = 240
        '
        'rbCookie
        '
        Me.rbCookie.Enabled = False
        Me.rbCookie.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbCookie.Location = New System.Drawing.Point(280, 136)
        Me.rbCookie.Name = "rbCookie"
        Me.rbCookie.Size = New System.Drawing.Size(70, 19)
        Me.rbCookie.TabIndex = 5
        Me.rbCookie.Text = "&Cookie"
        '
        'rbWeb
        '
        Me.rbWeb.Enabled = False
        Me.rbWeb.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbWeb.Location = New System.Drawing.Point(360, 136)
        Me.rbWeb.Name = "rbWeb"
        Me.rbWeb.Size = New System.Drawing.Size(70, 19)
        Me.rbWeb.TabIndex = 6
        Me.rbWeb.Text = "&Web site"
        '
        'rbFile
        '
        Me.rbFile.Checked = True
        Me.rbFile.Enabled = False
        Me.rbFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbFile.Location = New System.Drawing.Point(72, 136)
        Me.rbFile.Name = "rbFile"
        Me.rbFile.Size = New System.Drawing.Size(96, 19)
        Me.rbFile.TabIndex = 3
        Me.rbFile.TabStop = True
        Me.rbFile.Text = "&File or folder"
        '
        'rbReg
        '
        Me.rbReg.Enabled = False
        Me.rbReg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbReg.Location = New System.Drawing.Point(176, 136)
        Me.rbReg.Name = "rbReg"
        Me.rbReg.Size = New System.Drawing.Size(96, 19)
        Me.rbReg.TabIndex = 4
        Me.rbReg.Text = "&Registry entry"
        '
        'rbOther
        '
        Me.rbOther.Enabled = False
        Me.rbOther.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbOther.Location = New System.Drawing.Point(440, 136)
        Me.rbOther.Name = "rbOther"
        Me.rbOther.Size = New System.Drawing.Size(80, 19)
        Me.rbOther.TabIndex = 7
        Me.rbOther.Text = "&Other"
        '
        'lblExclude
        '
        Me.lblExclude.Enabled = False
        Me.lblExclude.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblExclude.Location = New System.Drawing.Point(18, 163)
        Me.lblExclude.Name = "lblExclude"
        Me.lblExclude.Size = New System.Drawing.Size(54, 15)
        Me.lblExclude.TabIndex = 8
        Me.lblExclude.Text = "&Exclude"
        '
        'lblType
        '
        Me.lblType.Enabled = False
        Me.lblType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblType.Location = New System.Drawing.Point(16, 137)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(54, 15)
        Me.lblType.TabIndex = 2
        Me.lblType.Text = "&Type:"
        '
        'cmbCondition
        '
        Me.cmbCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCondition.Enabled = False
        Me.cmbCondition.Items.AddRange(New Object() {"all", "if contains"})
        Me.cmbCondition.Location = New System.Drawing.Point(72, 160)
        Me.cmbCondition.Name = "cmbCondition"
        Me.cmbCondition.Size = New System.Drawing.Size(112, 23)
        Me.cmbCondition.TabIndex = 9
        '
        'tbCondition
        '
        Me.tbCondition.Enabled = False
        Me.tbCondition.Location = New System.Drawing.Point(192, 160)
        Me.tbCondition.Name = "tbCondition"
        Me.tbCondition.Size = New System.Drawing.Size(172, 23)
        Me.tbCondition.TabIndex = 10
        Me.tbCondition.Text = ""
        Me.tbCondition.Visible = False
        '
        'btnApply
        '
        Me.btnApply.Enabled = False
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApply.Location = New System.Drawing.Point(372, 158)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(67, 23)
        Me.btnApply.TabIndex = 11
        Me.btnApply.Text = "&Apply"
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDelete.Location = New System.Drawing.Point(448, 158)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(67, 23)
        Me.btnDelete.TabIndex = 12
        Me.btnDelete.Text = "&Delete"
        '
        'AeroWizardScanExclusionsControl
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.tbCondition)
        Me.Controls.Add(Me.cmbCondition)
        Me.Controls.Add(Me.lblExclude)
        Me.Controls.Add(Me.lvExclusions)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.rbFile)
        Me.Controls.Add(Me.rbReg)
        Me.Controls.Add(Me.rbOther)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.rbCookie)
        Me.Controls.Add(Me.rbWeb)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Name = "AeroWizardScanExclusionsControl"
        Me.Size = New System.Drawing.Size(528, 192)
        Me.ResumeLayout(False)

    End Sub

End Class
