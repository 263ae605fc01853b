Imports System.Collections.ObjectModel

Namespace Scanner
   ''' <summary>
   ''' The items a scan found. Add marks an item Excluded when it matches a saved exclusion (read
   ''' once per list, again after Clear) and raises ItemAdded, on the scanning thread.
   ''' </summary>
   Public Class BasicItemList
      Inherits Collection(Of BasicItem)

      Private m_exclusions As ExclusionInfo()

      Public Event ItemAdded(ByVal item As BasicItem)

      Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As BasicItem)
         If m_exclusions Is Nothing Then m_exclusions = ExclusionInfo.GetExclusionInformation()
         item.Excluded = item.Matches(m_exclusions.GetEnumerator())
         MyBase.InsertItem(index, item)
         RaiseEvent ItemAdded(item)
      End Sub

      Protected Overrides Sub ClearItems()
         m_exclusions = Nothing
         MyBase.ClearItems()
      End Sub
   End Class
End Namespace
