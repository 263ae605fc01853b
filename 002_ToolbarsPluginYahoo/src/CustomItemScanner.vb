' Finds the current user's Yahoo companion search-history registry values and adds each one as a
' deletable item, but only when the requested category matches the one the extension registered.
' ScannerShared holds the key path and the category that the scanner, the item and the extension
' all share. The category stays Nothing until the extension's Initialize creates it.
Option Strict On
Option Explicit On
Imports InstantCleanerPro.Extensibility
Imports InstantCleanerPro.Scanner
Imports Microsoft.Win32

Friend Class ScannerShared
    Public Const YahooKey As String = "Software\Yahoo\Companion\SearchHistory"

    Public Shared YahooItemCategory As ItemCategory = Nothing
End Class

Class CustomItemScanner
    Inherits ItemScanner

    Public Sub New()
    End Sub

    Public Overrides Sub Scan(ByVal list As BasicItemList, ByVal category As ItemCategory)
        If category.Check2(ScannerShared.YahooItemCategory) Then
            ScanYahoo(list)
        End If
    End Sub

    Friend Sub ScanYahoo(ByVal list As BasicItemList)
        ' Any exception ends the scan silently, and items already added stay in the list.
        Try
            Dim regkey As RegistryKey = _
                Registry.CurrentUser.OpenSubKey(ScannerShared.YahooKey)

            If Not regkey Is Nothing Then
                For Each valueName As String In regkey.GetValueNames()
                    Dim value As String = CType(regkey.GetValue(valueName, String.Empty), String)
                    If value.Length > 1 Then
                        ' Text is cut at the first ChrW(1), so "abc" & ChrW(1) & "x" becomes
                        ' "abc".
                        value = value.Split(Microsoft.VisualBasic.ChrW(1))(0)
                        If value.Length > 0 Then
                            list.Add(New YahooItem(value, regkey.Name, valueName, ScannerShared.YahooItemCategory))
                            InstantCleanerPro.Statistics.RegistryEntriesDetected += 1
                        End If
                    End If
                Next
                regkey.Close()
            End If
        Catch
        End Try
    End Sub
End Class
