Namespace Scanner
   ''' <summary>
   ''' A registry value found by a scan; keyPath is the full key name with its hive
   ''' (RegistryKey.Name). Deleting removes the value.
   ''' </summary>
   Public Class RegistryItem
      Inherits BasicItem

      Private m_strKeyPath As String
      Private m_strValueName As String

      ''' <summary>
      ''' Details holds the key path, so a "contains" exclusion matches either the caption or the
      ''' key path.
      ''' </summary>
      Public Sub New(ByVal text As String, ByVal keyPath As String, ByVal valueName As String, ByVal category As ItemCategory)
         OriginalString = valueName
         m_strKeyPath = keyPath
         m_strValueName = valueName
         Information = text
         Details = keyPath
         Me.Category = category
         CategoryIcon = ItemCategoryIcon.Key
         LogFound()
      End Sub

      ''' <summary>
      ''' Only Reg exclusions apply; RegEntry has the same value.
      ''' </summary>
      Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean
         Return exclusionCategory = ExclusionType.Reg
      End Function

      Public Overrides Function Matches(ByVal exclusions As IEnumerator) As Boolean
         Return MatchesInternal(exclusions)
      End Function

      Protected Overrides Function DeleteInternal() As Boolean
         ' When the key cannot be opened, the result is False and RegistryEntriesRemoved is left
         ' unchanged.
         Dim key As Microsoft.Win32.RegistryKey = Helper.OpenRegistryKey(m_strKeyPath)
         If key Is Nothing Then Return False
         ' False means a value that is already gone raises no exception, yet it is still counted
         ' below.
         key.DeleteValue(m_strValueName, False)
         key.Close()
         Statistics.RegistryEntriesRemoved += 1
         Return True
      End Function
   End Class
End Namespace
