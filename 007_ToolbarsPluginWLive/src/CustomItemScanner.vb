' Finds Windows Live Toolbar search-box history in the current user's registry and adds one
' WindowsLiveItem per stored string to the caller's list. Scan is the entry point and calls
' ScanWindowsLive only when the requested category matches the shared Windows Live category, so
' ToolbarsExtension must have created that category first.
Imports InstantCleanerPro
Imports InstantCleanerPro.Scanner
Imports Microsoft.Win32

#Region "Scanners"
Class CustomItemScanner
    Inherits ItemScanner

    Public Overrides Sub Scan(ByVal list As BasicItemList, _
       ByVal category As ItemCategory)
        If (category.Check2(New ItemCategory() {ScannerShared.WindowsLiveItemCategory})) Then
            ScanWindowsLive(list)
        End If
    End Sub

#Region "Custom Item Scanners"
    Friend Sub ScanWindowsLive(ByVal list As BasicItemList)
        Try

            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(ScannerShared.MsnSearchBoxKey)

                If Not key Is Nothing Then
                    Dim entries() As String = New String() {}
                    ' When the History value is absent, the empty array passed as default comes
                    ' back, so no items are added; the value is read as a multi-string, i.e. a
                    ' String array.
                    entries = CType(key.GetValue(ScannerShared.MsnSearchBoxEntry, entries), String())

                    Dim value As String
                    For Each value In entries
                        list.Add(New WindowsLiveItem(value, key.Name, ScannerShared.MsnSearchBoxEntry, ScannerShared.WindowsLiveItemCategory))
                        ' The detection counter grows by exactly one per item added to the list.
                        Statistics.RegistryEntriesDetected = Statistics.RegistryEntriesDetected + 1
                    Next

                    key.Close()
                End If
            End Using

        Catch
        End Try
    End Sub
#End Region
End Class
#End Region
