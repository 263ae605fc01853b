Imports InstantCleanerPro.Extensibility

''' <summary>
''' The Extensions panel of the Options page: the loaded plug-ins, checked while enabled, and a
''' mark on those to delete at the next start (ExtensionSupport.UninstallMarked).
''' </summary>
Friend Class AeroWizardExtensionsControl

    Private m_strUninstall As String = "Uninstalled at the next start"

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub LoadSettings()
        lvExtensions.Items.Clear()
        For Each ext As IExtension In ExtensionSupport.Extensions
            Dim lvi As New ListViewItem(New String() {ext.Name, ext.Version.ToString(), IIf(ext.Info.Uninstalling, m_strUninstall, "")})
            lvi.Checked = ext.Info.Enabled
            lvi.Tag = ext
            lvExtensions.Items.Add(lvi)
        Next
        OnSelectionChanged(Me, EventArgs.Empty)
    End Sub

    Public Sub SaveSettings()
        Dim changed As Boolean = False
        For Each lvi As ListViewItem In lvExtensions.Items
            Dim info As ExtensionInfo = CType(lvi.Tag, IExtension).Info
            Dim uninstalling As Boolean = lvi.SubItems(2).Text.Length > 0
            changed = changed OrElse info.Enabled <> lvi.Checked OrElse info.Uninstalling <> uninstalling
            info.Enabled = lvi.Checked
            info.Uninstalling = uninstalling
            Settings.WriteExtensionInfo(info)
        Next
        ' The main form reloads the plug-ins next: one switched on or off brings or takes away its
        ' categories at once, and a marked one is no longer loaded. The pages kept for Back show
        ' the old ones, so Options goes on to the task page instead.
        If changed Then AeroWizardContainer.GlobalInstance.ClearHistory()
    End Sub

    Private Sub OnUninstallClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnUninstall.Click
        Dim status As ListViewItem.ListViewSubItem = lvExtensions.SelectedItems(0).SubItems(2)
        status.Text = IIf(status.Text.Length = 0, m_strUninstall, "")
        OnSelectionChanged(sender, e)
    End Sub

    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvExtensions.SelectedIndexChanged
        btnUninstall.Enabled = lvExtensions.SelectedItems.Count = 1
        If btnUninstall.Enabled AndAlso lvExtensions.SelectedItems(0).SubItems(2).Text.Length > 0 Then
            btnUninstall.Text = "&Keep"
        Else
            btnUninstall.Text = "&Uninstall"
        End If
    End Sub
End Class
