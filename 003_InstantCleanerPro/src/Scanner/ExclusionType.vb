Namespace Scanner
   ''' <summary>
   ''' Kind of a scan exclusion. The first five are what the user stores (Options); the other
   ''' names are the ones the items test in MatchesCategory and share the value of the stored kind
   ''' they belong to, so a stored exclusion reaches those items. The values are persisted: keep
   ''' them.
   ''' </summary>
   Public Enum ExclusionType
      File = 0
      Reg = 1
      Cookie = 2
      Web = 3
      Other = 4

      RegEntry = Reg
      WebCookie = Cookie
      WebCacheStrict = Web
      WebCacheTemp = Web
      Search = Other
      InternetExplorer = Other
      History = Other
      FileTypeHistory = Other
   End Enum

   Public Enum ItemCategoryIcon
      [Nothing]
      [Single]
      File
      Key
      Cookie
      Url
      RecycleBin
      Internet_Password
      Internet_History
      ApplicationData
      ApplicationIcon
   End Enum
End Namespace
