Option Explicit On

Friend Class AeroWizardScanPageHelperDialog

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Forms Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private m_list As New ArrayList

    Public Sub PopulateItems(ByVal al As ArrayList)
        Dim la, c As CheckBox
        Dim nTopOffset As Integer = 19
        Dim nItemOffset As Integer = 3
        Dim nMargin As Integer = 12
        Dim p As New Point(nMargin, nMargin)
        For Each la In al
            c = New CheckBox
            c.Text = la.Text
            c.Font = la.Font
            c.Checked = la.Checked
            c.Tag = la
            c.FlatStyle = la.FlatStyle
            c.Size = New Size(Width - p.X, nTopOffset)
            c.Location = p
            p.Offset(0, c.Height + nItemOffset)
            c.Visible = True
            Me.Controls.Add(c)
            Me.m_list.Add(c)

        Next

        ' Height fits the stacked boxes, footer and margin. For example, three items give 12 + 3 ×
        ' 22 = 78, plus 41 + 12 = 131.
        Me.ClientSize = New Size(ClientSize.Width, p.Y + awFooter.Height + nMargin)

        Helper.SetAccessible(Me)
    End Sub

    Private Sub OnCloseClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Dim c As CheckBox
        For Each c In Me.m_list
            ' Tag holds the source checkbox. Choices copy back only through Close or Escape;
            ' closing from the title bar leaves the sources unchanged.
            CType(c.Tag, CheckBox).Checked = c.Checked
        Next

        Me.Close()
    End Sub

End Class

Friend Class AeroWizardScanPageConfimationDialog

    Public Sub New(ByVal p As Point)
        MyBase.New()

        ' This call is required by the Windows Forms Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Location = p
    End Sub

    Private Sub OnYesClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        If Me.cbDoNotAsk.Checked Then
            ' No writes nothing, so the stored value stays as it was.
            Settings.WriteInteger("ShowConfirmationDialog", 2)
        Else
            Settings.WriteInteger("ShowConfirmationDialog", 1)
        End If
        Me.Close()
    End Sub

    Private Sub OnNoClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        Me.Close()
    End Sub
End Class
