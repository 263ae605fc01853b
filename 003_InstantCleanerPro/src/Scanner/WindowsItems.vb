Imports System.IO

Namespace Scanner
   ''' <summary>
   ''' A file, or a folder with everything in it, found by a scan (temporary files, recent
   ''' documents, caches); erased through the shredder.
   ''' </summary>
   Friend Class FileItem
      Inherits BasicItem

      Private m_strPath As String

      ''' <summary>
      ''' For a folder, Size is the sum of every file beneath it, e.g. files of 100 and 250 bytes
      ''' give 350; an empty folder gives 0.
      ''' </summary>
      Public Sub New(ByVal itemPath As String, ByVal category As ItemCategory)
         OriginalString = itemPath
         m_strPath = itemPath
         Me.Category = category
         CategoryIcon = ItemCategoryIcon.File
         ' A path ending in a separator yields an empty Information, and Details still holds the
         ' full path.
         Information = Path.GetFileName(itemPath)
         Details = itemPath
         If Directory.Exists(itemPath) Then
            ' AllDirectories takes in the files of every subfolder, not only the top level.
            For Each fileName As String In Directory.GetFiles(itemPath, "*", SearchOption.AllDirectories)
               Size += New FileInfo(fileName).Length
            Next
         Else
            Size = New FileInfo(itemPath).Length
         End If
         LogFound()
      End Sub

      Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean
         Return exclusionCategory = ExclusionType.File
      End Function

      Public Overrides Function Matches(ByVal exclusions As IEnumerator) As Boolean
         Return MatchesInternal(exclusions)
      End Function

      Protected Overrides Function DeleteInternal() As Boolean
         Shredding.Shredder.AlertDeleting()
         ' The folder-or-file test is repeated at delete time, so a path that changed kind since
         ' the scan follows its current kind.
         If Directory.Exists(m_strPath) Then
            Shredding.Shredder.SecureDeleteRecursive(m_strPath)
         Else
            Shredding.Shredder.SecureDelete(m_strPath)
         End If
         ' Adds the shredder's own count rather than 1, so a folder adds its shredder count of
         ' removed files.
         Statistics.FilesRemoved += Shredding.Shredder.FilesRemoved
      End Function
   End Class

   ''' <summary>
   ''' The clipboard's contents, one item when it holds data; Details lists its formats.
   ''' </summary>
   Friend Class ClipboardItem
      Inherits BasicItem

      ''' <summary>
      ''' For example, formats {"Text", "UnicodeText"} give Details "Text, UnicodeText", so an
      ''' exclusion can match a format name or "Clipboard".
      ''' </summary>
      Public Sub New(ByVal formats As String(), ByVal category As ItemCategory)
         Me.Category = category
         CategoryIcon = ItemCategoryIcon.Single
         Information = "Clipboard"
         Details = String.Join(", ", formats)
         LogFound()
      End Sub

      Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean
         ' Only Other exclusions apply, which also stand for Search, History and the other kinds
         ' sharing that value.
         Return exclusionCategory = ExclusionType.Other
      End Function

      Public Overrides Function Matches(ByVal exclusions As IEnumerator) As Boolean
         Return MatchesInternal(exclusions)
      End Function

      Protected Overrides Function DeleteInternal() As Boolean
         ' The Windows Forms clipboard needs an STA thread, which the scanning thread need not be.
         ItemHelper.RunOnStaThread(AddressOf Clipboard.Clear)
         ' The cleared clipboard is counted as one removed file.
         Statistics.FilesRemoved += 1
      End Function
   End Class
End Namespace
