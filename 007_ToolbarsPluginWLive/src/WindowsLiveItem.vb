' Represents one search-box history string found in the registry and knows how to remove it. The
' constructor keeps the string as both original text and displayed information, plus a "key -->
' entry" detail line. Deletion rewrites the whole History multi-string without that string, and
' exclusions are matched only as registry-entry exclusions.
Imports InstantCleanerPro
Imports InstantCleanerPro.Scanner
Imports Microsoft.Win32
Imports System.Collections
Imports InstantCleanerPro.Extensibility

#Region "Scanner"
Class WindowsLiveItem
    Inherits BasicItem

    Public Sub New(ByVal name As String, ByVal key As String, ByVal entry As String, ByVal category As ItemCategory)
        MyBase.New()
        Me.OriginalString = name
        Me.Information = name
        Me.Details = String.Format("{0} --> {1}", key, entry)
        Me.Category = category
        Me.CategoryIcon = ItemCategoryIcon.ApplicationIcon
        LogFound()
    End Sub

    ' 28/04/2006: Make approximative exclusions
    Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean
        ' Only registry-entry exclusions can apply to this item; every other exclusion type is
        ' reported as not matching.
        Return exclusionCategory = ExclusionType.RegEntry
    End Function

    Public Overrides Function Matches(ByVal exclusions As IEnumerator) As Boolean
        Return MatchesInternal(exclusions)
    End Function

    Protected Overrides Function DeleteInternal() As Boolean
        Return DeleteItem()
    End Function

    Private Function DeleteItem() As Boolean
        ' Any exception, including the Nothing key returned when the subkey is missing, lands in
        ' the empty Catch and the function returns its default False.
        Try

            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(ScannerShared.MsnSearchBoxKey, True)

            Dim entries() As String = New String() {}
            Dim newValues As ArrayList = New ArrayList()
            entries = CType(key.GetValue(ScannerShared.MsnSearchBoxEntry, entries), String())

            Dim value As String
            For Each value In entries
                ' Every copy equal to Information is dropped, so duplicates go together: {a, b, a}
                ' minus a is written back as {b}.
                If (value <> Information) Then
                    newValues.Add(value)
                End If
            Next

            Dim newEntries() As String = CType(newValues.ToArray(GetType(String)), String())
            key.SetValue(ScannerShared.MsnSearchBoxEntry, newEntries)

            key.Close()

            Statistics.RegistryEntriesRemoved = Statistics.RegistryEntriesRemoved + 1
            Return True
        Catch
        End Try
    End Function

End Class
#End Region
