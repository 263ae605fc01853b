' Represents one Yahoo search-history registry value. It shows the value's text, with the key path
' and value name as details. Deleting it removes that named value from the key under
' HKEY_CURRENT_USER. Exclusion matching is delegated to the base class, and the item only matches
' the file-type-history category.
Option Strict On
Option Explicit On
Imports InstantCleanerPro.Scanner
Imports Microsoft.Win32

Friend Class YahooItem
    Inherits BasicItem


#Region "Private Variables"

    Private m_strEntry As String

#End Region

#Region "Public Subs"

    Public Sub New(ByVal name As String, ByVal key As String, ByVal entry As String, ByVal category As ItemCategory)
        OriginalString = name
        Information = name
        ' The key is the full registry name, so the result looks like
        ' "HKEY_CURRENT_USER\Software\Yahoo\Companion\SearchHistory --> q1".
        Details = String.Format("{0} --> {1}", key, entry)


        Me.Category = category
        CategoryIcon = ItemCategoryIcon.ApplicationData


        m_strEntry = entry
        LogFound()
    End Sub

    Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean
        Return exclusionCategory = ExclusionType.FileTypeHistory
    End Function


    Public Overloads Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean
        Return MyBase.MatchesInternal(exclusions)
    End Function
#End Region

#Region "Protected Functions"
    Protected Overrides Function DeleteInternal() As Boolean
        Return DeleteItem()
    End Function


#End Region

#Region "Private Functions"
    Private Function DeleteItem() As Boolean
        ' If the key is missing, or the value is gone (DeleteValue is told to throw), control
        ' falls to the empty Catch. The function then returns its default False, and the removal
        ' is not counted.
        Try
            Using regkey As RegistryKey = Registry.CurrentUser.OpenSubKey(ScannerShared.YahooKey, True)
                regkey.DeleteValue(m_strEntry, True)
                regkey.Close()
            End Using
            InstantCleanerPro.Statistics.RegistryEntriesRemoved += 1
            Return True
        Catch
        End Try
    End Function


#End Region

End Class
