Imports InstantCleanerPro.Scanner

''' <summary>
''' Lists the items found in the given categories, one group per category label. Unchecking an item
''' excludes it from erasing; Back or Next returns to the results page, which recounts.
''' </summary>
Friend Class AeroWizardDetailsPage

    Public Sub New(ByVal list As BasicItemList, ByVal title As String, ByVal labels As String(), ByVal categories As ItemCategory())
        InitializeComponent()
        Me.Title = title.Replace("&", "")

        Dim groups(labels.Length - 1) As ListViewGroup
        For i As Integer = 0 To labels.Length - 1
            groups(i) = lvItems.Groups.Add(labels(i), labels(i))
        Next

        lvItems.BeginUpdate()
        For Each item As BasicItem In list
            For i As Integer = 0 To categories.Length - 1
                If ItemCategory.Check(item.Category, categories(i)) Then
                    Dim lvi As New ListViewItem(New String() {item.Information, item.Details, FileSize.GetFileSize(item.Size)}, groups(i))
                    lvi.Checked = Not item.Excluded
                    lvi.Tag = item
                    lvItems.Items.Add(lvi)
                End If
            Next
        Next
        lvItems.EndUpdate()
    End Sub

    Private Sub OnItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles lvItems.ItemChecked
        CType(e.Item.Tag, BasicItem).Excluded = Not e.Item.Checked
    End Sub

    Public Overrides Function GetNextPage() As AeroWizardPage
        Wizard.GoBack()
        Return Nothing
    End Function

    ''' <summary>
    ''' Not kept, so Back from whatever follows the results page skips this page.
    ''' </summary>
    Public Overrides ReadOnly Property KeepInHistory() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
