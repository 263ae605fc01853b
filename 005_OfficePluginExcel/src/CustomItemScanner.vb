' Scans the current user's registry for Office recent-file history and adds each entry it finds to
' the caller's list. Scan chooses product names from the category it is handed. ScanOfficeMRU then
' lists the Office version subkeys and, for each version, builds four key paths from the
' ScannerShared formats. Three of those keys are read value by value as recent-file lists, and the
' fourth only reports whether a Settings value exists. Registry errors are swallowed, so a missing
' or unreadable key adds no items and raises no error.
Imports System.IO
Imports System.Collections.Generic
Imports InstantCleanerPro
Imports InstantCleanerPro.Scanner
Imports Microsoft.Win32

Friend Class CustomItemScanner : Inherits ItemScanner

    Public Overrides Sub Scan(ByVal list As BasicItemList, ByVal category As ItemCategory)
        ' Categories are tested in this order, and only the first one that passes Check2 is
        ' scanned; the other category covers both InfoPath and Access.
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

    Private Function GetOfficeVersions() As String()
        Try
            ' Every subkey name is used as a version string; when a path built from it does not
            ' exist, OpenSubKey returns Nothing and nothing is added.
            Using officeKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ScannerShared.OfficeVersionsKey)
                If Not officeKey Is Nothing Then
                    Return officeKey.GetSubKeyNames()
                End If
            End Using
        Catch
        End Try

        ' A missing key or any exception gives an empty array, so ScanOfficeMRU loops zero times.
        Return New String() {}
    End Function

    Private Sub ScanOfficeMRU(ByVal list As BasicItemList, ByVal category As ItemCategory, ByVal productName As String)
        Dim versions() As String = GetOfficeVersions()
        Dim version As String

        For Each version In versions
            ' The formats put the version in {0} and the product in {1}, so version "12.0" and
            ' product "Excel" open Software\Microsoft\Office\12.0\Excel\File MRU.
            ScanOfficeMRUHelperNew(list, category, ScannerShared.OfficeFileMRUKeyFormat, productName, version)
            ScanOfficeMRUHelperNew(list, category, ScannerShared.OfficeRecentFilesKeyFormat, productName, version)
            ScanOfficeMRUHelperNew(list, category, ScannerShared.OfficeRecentFileListKeyFormat, productName, version)
            ScanOfficeMRUHelperOld(list, category, ScannerShared.OfficeDataKeyFormat, productName, version)
        Next
    End Sub

    Private Sub ScanOfficeMRUHelper(ByVal list As BasicItemList, ByVal category As ItemCategory, ByVal strRegKey As String)
        Try
            Using regMRU As RegistryKey = Registry.CurrentUser.OpenSubKey(strRegKey)
                If Not regMRU Is Nothing Then
                    Dim valueNames() As String = regMRU.GetValueNames()
                    Dim value As String
                    Dim index As Integer
                    Dim valueName As String

                    For Each valueName In valueNames
                        ' Missing values default to empty and are skipped after trimming; a value
                        ' that cannot be cast to a string throws, and the catch ends the scan of
                        ' this whole key.
                        value = CType(regMRU.GetValue(valueName, ""), String).Trim

                        If value.Length > 0 Then
                            ' Only the text after the first asterisk is kept, so "abc*C:\x.xls"
                            ' becomes "C:\x.xls"; a value without an asterisk is used whole.
                            index = value.IndexOf("*"c)

                            If index >= 0 Then
                                value = value.Substring(index + 1)
                            End If

                            ' The item stores the full key name and the value name alongside the
                            ' cleaned display text.
                            list.Add(New RegistryItem(value, regMRU.Name, valueName, category))

                            Statistics.RegistryEntriesDetected += 1
                        End If
                    Next
                End If
            End Using
        Catch
        End Try
    End Sub


    '
    ' Helper function to scan MRU lists.
    '
    Private Sub ScanOfficeMRUHelperNew(ByVal list As BasicItemList, ByVal category As ItemCategory, ByVal keyName As String, ByVal productName As String, ByVal strVersion As String)
        ScanOfficeMRUHelper(list, category, String.Format(keyName, strVersion, productName))
    End Sub

    '
    ' Helper function to detect the file history settings value.
    '
    Private Sub ScanOfficeMRUHelperOld(ByVal list As BasicItemList, ByVal category As ItemCategory, ByVal keyName As String, ByVal productName As String, ByVal strVersion As String)
        Dim strRegKey As String

        strRegKey = String.Format(keyName, strVersion, productName)

        Try
            Dim valueName As String = "Settings"
            Dim itemName As String

            Using regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(strRegKey)
                itemName = String.Format("""{0}"" File History", productName)

                ' Only the presence of Settings is checked and its content is ignored; the item is
                ' labelled by product, for example "Excel" File History.
                If Not regKey Is Nothing AndAlso regKey.GetValue(valueName, Nothing) IsNot Nothing Then
                    list.Add(New RegistryItem(itemName, regKey.Name, valueName, category))

                    Statistics.RegistryEntriesDetected += 1
                End If
            End Using
        Catch
        End Try
    End Sub

End Class
