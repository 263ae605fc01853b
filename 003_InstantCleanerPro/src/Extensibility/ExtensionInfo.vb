Namespace Extensibility
   ''' <summary>
   ''' State of one extension DLL, read and written by Settings.ReadExtensionInfo/WriteExtensionInfo.
   ''' </summary>
   Public Class ExtensionInfo
      Public Property AssemblyPath As String
      Public Property ClassName As String
      Public Property Enabled As Boolean
      Public Property Uninstalling As Boolean
   End Class
End Namespace
