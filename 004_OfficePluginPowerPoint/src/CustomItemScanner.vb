' Finds Office recently-used-file entries in the current user's registry and adds each one to the
' scan list as a RegistryItem. Scan picks product names from the category. ScanOfficeMRU treats
' the subkeys under the Office key as versions, and for each version the helpers build key paths
' from the ScannerShared format strings and read them. Every registry read is wrapped in Try, so a
' missing or unreadable key just yields no items, and each added item increments
' Statistics.RegistryEntriesDetected.
Option Strict On
Option Explicit On

Imports InstantCleanerPro
Imports InstantCleanerPro.Scanner
Imports Microsoft.Win32

Friend Class CustomItemScanner
    Inherits ItemScanner

    ''' <summary>
    ''' Only the first branch whose Check2 call returns True runs, so one call scans at most one
    ''' product group; the last group covers both InfoPath and Access.
    ''' </summary>
    Public Overrides Sub Scan(ByVal list As BasicItemList, ByVal category As ItemCategory)
        If category.Check2(ScannerShared.WordItemCategory) Then
            ScanOfficeMRU(list, category, "Word")
        ElseIf category.Check2(ScannerShared.ExcelItemCategory) Then
            ScanOfficeMRU(list, category, "Excel")
        ElseIf category.Check2(ScannerShared.PowerPointItemCategory) Then
            ScanOfficeMRU(list, category, "PowerPoint")
        ElseIf category.Check2(ScannerShared.OtherItemCategory) Then
            ScanOfficeMRU(list, category, "InfoPath")
            ScanOfficeMRU(list, category, "Access")
        End If
    End Sub

#Region "Scan Office MRU: Word, Excel, PowerPoint, InfoPath, Access"
    ''' <summary>
    ''' Every subkey name under the Office key is treated as a version; an absent key or any error
    ''' gives an empty array, which makes ScanOfficeMRU do nothing.
    ''' </summary>
    Private Function GetOfficeVersions() As String()
        Try
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(ScannerShared.OfficeVersionsKey)
                If key IsNot Nothing Then
                    Return key.GetSubKeyNames()
                End If
            End Using
        Catch
        End Try

        Return New String() {}
    End Function

    Private Sub ScanOfficeMRU(ByVal list As BasicItemList, ByVal category As ItemCategory, ByVal productName As String)
        Dim versions As String() = GetOfficeVersions()

        ' Each version leads to three per-file key lookups plus one Settings-value lookup; paths
        ' that do not exist are passed over because OpenSubKey returns Nothing for them.
        For Each strVersion As String In versions
            ScanOfficeMRUHelperNew(list, category, ScannerShared.OfficeFileMRUKeyFormat, productName, strVersion)
            ScanOfficeMRUHelperNew(list, category, ScannerShared.OfficeRecentFilesKeyFormat, productName, strVersion)
            ScanOfficeMRUHelperNew(list, category, ScannerShared.OfficeRecentFileListKeyFormat, productName, strVersion)
            ScanOfficeMRUHelperOld(list, category, ScannerShared.OfficeDataKeyFormat, productName, strVersion)
        Next
    End Sub

    Private Sub ScanOfficeMRUHelper(ByVal list As BasicItemList, ByVal category As ItemCategory, ByVal strRegKey As String)
        Try
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(strRegKey)
                If key IsNot Nothing Then
                    Dim names As String() = key.GetValueNames()
                    Dim value As String
                    Dim i As Integer

                    ' Any exception inside this loop ends the scan of this key silently, and items
                    ' already added stay in the list.
                    For Each valueName As String In names
                        value = CType(key.GetValue(valueName, ""), String).Trim()

                        If value.Length > 0 Then
                            ' Only the text after the first asterisk is kept, so "abc*C:\x.pptx"
                            ' becomes "C:\x.pptx" and "a*b*c" becomes "b*c"; a value without an
                            ' asterisk is stored whole.
                            i = value.IndexOf("*"c)

                            If i >= 0 Then
                                value = value.Substring(i + 1)
                            End If

                            list.Add(New RegistryItem(value, key.Name, valueName, category))
                            Statistics.RegistryEntriesDetected += 1
                        End If
                    Next
                End If
            End Using
        Catch
        End Try
    End Sub

    Private Sub ScanOfficeMRUHelperNew(ByVal list As BasicItemList, ByVal category As ItemCategory, ByVal keyName As String, ByVal productName As String, ByVal strVersion As String)
        ' The version fills {0} and the product fills {1}, so "16.0" and "PowerPoint" give
        ' "Software\Microsoft\Office\16.0\PowerPoint\File MRU".
        ScanOfficeMRUHelper(list, category, String.Format(keyName, strVersion, productName))
    End Sub

    Private Sub ScanOfficeMRUHelperOld(ByVal list As BasicItemList, ByVal category As ItemCategory, ByVal keyName As String, ByVal productName As String, ByVal strVersion As String)
        Dim strRegKey As String = String.Format(keyName, strVersion, productName)

        Try
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(strRegKey)
                Dim valueName As String = "Settings"
                Dim itemName As String = String.Format("""{0}"" File History", productName)

                ' Adds a single item for the whole Settings value, labelled for example
                ' "PowerPoint" File History, rather than one item per file.
                If key IsNot Nothing AndAlso key.GetValue(valueName, Nothing) IsNot Nothing Then
                    list.Add(New RegistryItem(itemName, key.Name, valueName, category))
                    Statistics.RegistryEntriesDetected += 1
                End If
            End Using
        Catch
        End Try
    End Sub
#End Region
End Class
