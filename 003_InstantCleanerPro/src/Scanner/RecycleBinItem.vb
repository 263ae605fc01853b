' Represents one drive's Recycle Bin as a scan result. It records the drive, the number of items
' and their total size for display, then logs the find. Deleting the item empties that drive's bin
' through the shell and adds the stored item count to the removed-files statistics.
Namespace Scanner

 Friend Class RecycleBinItem
  Inherits BasicItem

  Public Sub New(ByVal drive As String, ByVal itemCount As Long, ByVal itemSize As Long, ByVal category As ItemCategory)
   OriginalString = drive
   Me.Category = category
   CategoryIcon = ItemCategoryIcon.RecycleBin
   m_strDrive = drive
   m_lItems = itemCount
   MyBase.Size = itemSize
   ' Information shows only the drive root, for example "C:\" when drive is "C:\folder".
   MyBase.Information = IO.Path.GetPathRoot(drive)
   ' A count of exactly 1 takes the singular suffix; every other count, including 0, takes the
   ' plural.
   If itemCount = 1 Then
    MyBase.Details = String.Format("{0}, {1}", itemCount & Constants.RecycledItem, FileSize.GetFileSize(itemSize))
   Else
    MyBase.Details = String.Format("{0}, {1}", itemCount & Constants.RecycledItems, FileSize.GetFileSize(itemSize))
   End If
   MyBase.LogFound()
  End Sub

  ''' <summary>
  ''' Only the Search exclusion category applies, unlike the Internet Explorer items.
  ''' </summary>
  Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean
   Return (exclusionCategory = ExclusionType.Search)
  End Function

  Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean
   Return MyBase.MatchesInternal(exclusions)
  End Function

#Region "Properties"
  Public ReadOnly Property Drive() As String
   Get
    Return m_strDrive
   End Get
  End Property

  Public ReadOnly Property Items() As Long
   Get
    Return m_lItems
   End Get
  End Property

#End Region

#Region "Methods: Deleting"

  Protected Overrides Function DeleteInternal() As Boolean
   ' Empties the bin of the stored drive with shell flags 7. The return value of SHEmptyRecycleBin
   ' is not checked.
   NativeMethods.SHEmptyRecycleBin(IntPtr.Zero, Drive, 7)
   ' Adds the count captured at scan time, not a recount of what the shell actually removed.
   Statistics.FilesRemoved += m_lItems
  End Function

#End Region
  Private m_strDrive As String
  Private m_lItems As Long
 End Class

End Namespace
