Partial Class AeroWizardShredDetailsPage
    Inherits AeroWizardPage

    Friend WithEvents lvItems As System.Windows.Forms.ListView
    Friend WithEvents chPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnAddFiles As System.Windows.Forms.Button
    Friend WithEvents btnAddFolder As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvItems = New System.Windows.Forms.ListView
        Me.chPath = New System.Windows.Forms.ColumnHeader
        Me.btnAddFiles = New System.Windows.Forms.Button
        Me.btnAddFolder = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvItems
        '
        Me.lvItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chPath})
        Me.lvItems.FullRowSelect = True
        Me.lvItems.HideSelection = False
        Me.lvItems.Location = New System.Drawing.Point(10, 7)
        Me.lvItems.Name = "lvItems"
        Me.lvItems.Size = New System.Drawing.Size(428, 170)
        Me.lvItems.TabIndex = 0
        Me.lvItems.View = System.Windows.Forms.View.Details
        '
        'chPath
        '
        Me.chPath.Text = "File or folder"
        Me.chPath.Width = 400
        '
        'btnAddFiles
        '
        Me.btnAddFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddFiles.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddFiles.Location = New System.Drawing.Point(448, 7)
        Me.btnAddFiles.Name = "btnAddFiles"
        Me.btnAddFiles.Size = New System.Drawing.Size(102, 23)
        Me.btnAddFiles.TabIndex = 1
        Me.btnAddFiles.Text = "Add &files..."
        '
        'btnAddFolder
        '
        Me.btnAddFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddFolder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddFolder.Location = New System.Drawing.Point(448, 36)
        Me.btnAddFolder.Name = "btnAddFolder"
        Me.btnAddFolder.Size = New System.Drawing.Size(102, 23)
        Me.btnAddFolder.TabIndex = 2
        Me.btnAddFolder.Text = "Add f&older..."
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemove.Location = New System.Drawing.Point(448, 65)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(102, 23)
        Me.btnRemove.TabIndex = 3
        Me.btnRemove.Text = "&Remove"
        '
        'AeroWizardShredDetailsPage
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lvItems)
        Me.Controls.Add(Me.btnAddFiles)
        Me.Controls.Add(Me.btnAddFolder)
        Me.Controls.Add(Me.btnRemove)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Name = "AeroWizardShredDetailsPage"
        Me.Size = New System.Drawing.Size(560, 185)
        Me.Title = "Which files and folders do you want to shred?"
        Me.ResumeLayout(False)

    End Sub
End Class
