Namespace Extensibility
   ''' <summary>
   ''' Host services for plug-ins, reached through Interop.Handle.
   ''' </summary>
   Public Interface IInterop
      Sub DeleteFileSystemItem(ByVal fullPath As String, ByVal isFolder As Boolean)
      Function OpenRegistryKey(ByVal keyPath As String) As Microsoft.Win32.RegistryKey
      Function IsMinWindowsXP() As Boolean
      Function IsAutomated() As Boolean
      ReadOnly Property LoggingMethod() As Integer
   End Interface
End Namespace
