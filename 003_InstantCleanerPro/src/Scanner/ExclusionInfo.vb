Imports Microsoft.Win32

Namespace Scanner
   ''' <summary>
   ''' One scan exclusion. They are stored under HKCU\Software\InstantCleaner Pro\Exclusions as
   ''' string values "0", "1", ... each holding "category:condition:value", e.g. "3:1:example.com".
   ''' </summary>
   Public Class ExclusionInfo
      ''' <summary>
      ''' This path is under HKEY_CURRENT_USER, and both methods read or rewrite everything in it.
      ''' </summary>
      Private Const RegKey As String = "Software\InstantCleaner Pro\Exclusions"

      Public Property Category As ExclusionType
      ''' <summary>0 = all, 1 = if contains ConditionValue</summary>
      Public Property Condition As Integer
      Public Property ConditionValue As String = String.Empty

      ''' <summary>
      ''' Values are read by the names "0" to ValueCount-1; a name that is missing falls back to
      ''' "0:0:". With no key at all, an empty array comes back.
      ''' </summary>
      Public Shared Function GetExclusionInformation() As ExclusionInfo()
         Dim list As New ArrayList
         Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegKey)
         If key IsNot Nothing Then
            For i As Integer = 0 To key.ValueCount - 1
               Dim parts() As String = CStr(key.GetValue(CStr(i), "0:0:")).Split(New Char() {":"c}, 3)
               Dim info As New ExclusionInfo
               info.Category = CType(CInt(parts(0)), ExclusionType)
               info.Condition = CInt(parts(1))
               info.ConditionValue = parts(2)
               list.Add(info)
            Next
            key.Close()
         End If
         Return DirectCast(list.ToArray(GetType(ExclusionInfo)), ExclusionInfo())
      End Function

      Public Shared Sub SetExclusionInformation(ByVal exclusions As ExclusionInfo())
         ' The whole key is removed first (False: no error if it is absent), so older values
         ' beyond the new count cannot survive. Numbering then starts again at 0.
         Registry.CurrentUser.DeleteSubKeyTree(RegKey, False)
         Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegKey)
         For i As Integer = 0 To exclusions.Length - 1
            ' The category is stored as its integer, which GetExclusionInformation converts back.
            key.SetValue(CStr(i), String.Format("{0}:{1}:{2}", CInt(exclusions(i).Category), exclusions(i).Condition, exclusions(i).ConditionValue))
         Next
         key.Close()
      End Sub
   End Class
End Namespace
