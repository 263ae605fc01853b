' Gives extension assemblies access to host services: ExtensionSupport.Initialize stores an
' instance in Extensibility.Interop.Handle, and each member forwards to Shredder, Helper, Settings
' or the wizard container. Deletions go through the secure shredder and add its count to
' Statistics.FilesRemoved. Registry keys are handed out only when the product is registered or may
' still be tried.
Imports System.IO

Namespace Extensibility
Friend Class InteropClass
   Implements IInterop

   Public Sub DeleteFileSystemItem(ByVal fullPath As String, ByVal isFolder As Boolean) _
   Implements IInterop.DeleteFileSystemItem
      ' AlertDeleting runs before either branch, even when the path turns out not to exist.
      InstantCleanerPro.Shredding.Shredder.AlertDeleting()
      If isFolder Then
         If Directory.Exists(fullPath) Then
            InstantCleanerPro.Shredding.Shredder.SecureDeleteRecursive(fullPath, True)
         End If
      ElseIf File.Exists(fullPath) Then
         InstantCleanerPro.Shredding.Shredder.SecureDelete(fullPath, True)
      End If
      InstantCleanerPro.Statistics.FilesRemoved += InstantCleanerPro.Shredding.Shredder.FilesRemoved
   End Sub

   Public Function OpenRegistryKey(ByVal keyPath As String) As Microsoft.Win32.RegistryKey _
   Implements IInterop.OpenRegistryKey
      ' Returns Nothing when the product is neither registered nor in trial, so callers must check
      ' for Nothing; keyPath must begin with a hive name, or Helper.OpenRegistryKey throws.
      If InstantCleanerPro.Settings.IsRegistered OrElse InstantCleanerPro.Settings.CanTry Then
         Return InstantCleanerPro.Helper.OpenRegistryKey(keyPath)
      End If
      Return Nothing
   End Function

   Public Function IsMinWindowsXP() As Boolean Implements IInterop.IsMinWindowsXP
      Return InstantCleanerPro.Helper.IsMinWindowsXP()
   End Function

   Public Function IsAutomated() As Boolean Implements IInterop.IsAutomated
      ' Before any wizard exists, the run counts as not automated.
      If InstantCleanerPro.AeroWizardContainer.GlobalInstance Is Nothing Then
         Return False
      End If
      Return InstantCleanerPro.AeroWizardContainer.GlobalInstance.IsAutomated
   End Function

   Public ReadOnly Property LoggingMethod() As Integer Implements IInterop.LoggingMethod
      Get
         Return InstantCleanerPro.Settings.LoggingMethod
      End Get
   End Property
End Class
End Namespace
