' Stand-in for the Windows Protected Storage (pstorec.dll), where Internet Explorer keeps its
' AutoComplete passwords. The store is the folder named by the environment variable ICP_PSTORE:
' one folder per type GUID (named as given, e.g. "{E161255A-37C3-11D2-BCAA-00C04FD929DB}"), one
' file per item in it, named Uri.EscapeDataString(itemName); the file holds the item's data.
Imports System.IO

Public Class ProtectStore
   Public Sub DeleteItem(ByVal typeGuid As String, ByVal itemName As String)
      Dim root As String = Environment.GetEnvironmentVariable("ICP_PSTORE")
      If String.IsNullOrEmpty(root) Then Return
      File.Delete(Path.Combine(Path.Combine(root, typeGuid), Uri.EscapeDataString(itemName)))
   End Sub
End Class
