' Represents one history entry, keeping its text as Information and the history file path as
' Details. It matches only the History exclusion type. Deleting rewrites the whole file: it
' rescans all entries, recreates the file, and writes back every entry whose text differs from
' this one. Each entry is preceded by a UTF-16 line feed, so ScanGoogle can read the file again.
Imports InstantCleanerPro
Imports InstantCleanerPro.Scanner
Imports System.IO

Friend Class GoogleItem
    Inherits BasicItem

    Sub New(ByVal name As String, ByVal filePath As String, ByVal category As ItemCategory)
        Me.OriginalString = name
        Me.Information = name
        Me.Details = filePath 'fullPath
        Me.Category = category
        Me.CategoryIcon = ItemCategoryIcon.Nothing
        Me.LogFound()
    End Sub

    Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean
        Return (exclusionCategory = ExclusionType.History)
    End Function

    Public Overrides Function Matches(ByVal exclusions As IEnumerator) As Boolean
        Return Me.MatchesInternal(exclusions)
    End Function

    Protected Overrides Function DeleteInternal() As Boolean
        Return Me.DeleteItem()
    End Function

    Private Function DeleteItem() As Boolean
        Try
            'If target file not exists, break...
            If Not IO.File.Exists(Details) Then Exit Function

            Dim scanner As New CustomItemScanner
            Dim scanResult As New BasicItemList


            ' Counting is off so the rescan does not raise FilesDetected. The rescan must finish
            ' before File.Create truncates the file.
            scanner.ScanGoogle(scanResult, False)

            Dim searchListBinaryWriter As New BinaryWriter(IO.File.Create(Details))

            Dim defSplitStringByte As Byte() = System.Text.UnicodeEncoding.Unicode.GetBytes(vbLf)

            Dim strLine As Byte()

            Dim ScanItem As GoogleItem

            For Each ScanItem In scanResult
                ' Entries are compared by text, so every duplicate of this entry is dropped too.
                If Not ScanItem.Information = Information Then
                    searchListBinaryWriter.Write(defSplitStringByte)
                    strLine = System.Text.UnicodeEncoding.Unicode.GetBytes(ScanItem.Information)
                    searchListBinaryWriter.Write(strLine)
                End If
            Next
            searchListBinaryWriter.Close()

            'Increase statistics counter
            Statistics.FilesRemoved += 1
            Return True
        Catch
        End Try
    End Function

End Class
