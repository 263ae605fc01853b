Namespace Scanner
   ''' <summary>
   ''' Scanner of plug-in categories: the scan progress page calls Scan for each checked category
   ''' whose Scanner is set.
   ''' </summary>
   Public MustInherit Class ItemScanner
      Public MustOverride Sub Scan(ByVal list As BasicItemList, ByVal category As ItemCategory)
   End Class
End Namespace
