Partial Class AeroWizardToggler
    Inherits UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then components.Dispose()
                If Not (m_bshLine Is Nothing) Then m_bshLine.Dispose() : m_bshLine = Nothing
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents btnToggle As AeroWizardButton
    Friend WithEvents lblFailSafe As System.Windows.Forms.Label
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnToggle = New InstantCleanerPro.AeroWizardButton
        Me.lblFailSafe = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnToggle
        '
        Me.btnToggle.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnToggle.ButtonType = InstantCleanerPro.AeroWizardButton.ButtonTypes.Expanded
        Me.btnToggle.Location = New System.Drawing.Point(324, 4)
        Me.btnToggle.Name = "btnToggle"
        Me.btnToggle.Size = New System.Drawing.Size(15, 15)
        Me.btnToggle.TabIndex = 1
        Me.btnToggle.Text = "&Toggle"
        '
        'lblFailSafe
        '
        Me.lblFailSafe.AutoSize = True
        Me.lblFailSafe.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFailSafe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.lblFailSafe.Location = New System.Drawing.Point(8, 3)
        Me.lblFailSafe.Name = "lblFailSafe"
        Me.lblFailSafe.Size = New System.Drawing.Size(27, 19)
        Me.lblFailSafe.TabIndex = 0
        Me.lblFailSafe.Text = ""
        '
        'AeroWizardToggler
        '
        Me.Controls.Add(Me.lblFailSafe)
        Me.Controls.Add(Me.btnToggle)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Name = "AeroWizardToggler"
        Me.Size = New System.Drawing.Size(344, 23)
        Me.ResumeLayout(False)

    End Sub

End Class

Partial Class AeroWizardSlidePanel
    Inherits UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents pnlToggle As AeroWizardToggler
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlContent = New System.Windows.Forms.Panel
        Me.pnlToggle = New AeroWizardToggler
        Me.SuspendLayout()
        '
        'pnlContent
        '
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.Location = New System.Drawing.Point(0, 23)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(456, 145)
        Me.pnlContent.TabIndex = 3
        '
        'pnlToggle
        '
        Me.pnlToggle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlToggle.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.pnlToggle.Location = New System.Drawing.Point(0, 0)
        Me.pnlToggle.Name = "pnlToggle"
        Me.pnlToggle.Size = New System.Drawing.Size(456, 23)
        Me.pnlToggle.TabIndex = 2
        Me.pnlToggle.Text = "Sample Text"
        '
        'AeroWizardSlidePanel
        '
        Me.BackColor = System.Drawing.Color.White
        MyBase.Controls.Add(Me.pnlContent)
        MyBase.Controls.Add(Me.pnlToggle)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Name = "AeroWizardSlidePanel"
        Me.Size = New System.Drawing.Size(456, 168)
        Me.ResumeLayout(False)

    End Sub

End Class
