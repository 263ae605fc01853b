Partial Class AeroWizardDetailsPage
    Inherits AeroWizardPage

    Friend WithEvents lvItems As System.Windows.Forms.ListView
    Friend WithEvents chInformation As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDetails As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSize As System.Windows.Forms.ColumnHeader

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvItems = New System.Windows.Forms.ListView
        Me.chInformation = New System.Windows.Forms.ColumnHeader
        Me.chDetails = New System.Windows.Forms.ColumnHeader
        Me.chSize = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'lvItems
        '
        Me.lvItems.CheckBoxes = True
        Me.lvItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chInformation, Me.chDetails, Me.chSize})
        Me.lvItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvItems.FullRowSelect = True
        Me.lvItems.Location = New System.Drawing.Point(0, 0)
        Me.lvItems.Name = "lvItems"
        Me.lvItems.Size = New System.Drawing.Size(560, 300)
        Me.lvItems.TabIndex = 0
        Me.lvItems.View = System.Windows.Forms.View.Details
        '
        'chInformation
        '
        Me.chInformation.Text = "Information"
        Me.chInformation.Width = 230
        '
        'chDetails
        '
        Me.chDetails.Text = "Details"
        Me.chDetails.Width = 220
        '
        'chSize
        '
        Me.chSize.Text = "Size"
        Me.chSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chSize.Width = 80
        '
        'AeroWizardDetailsPage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lvItems)
        Me.Name = "AeroWizardDetailsPage"
        Me.Size = New System.Drawing.Size(560, 300)
        Me.ResumeLayout(False)

    End Sub
End Class
