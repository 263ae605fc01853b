Namespace Extensibility
   Public Class Interop
      ''' <summary>
      ''' Set once at start-up by ExtensionSupport.Initialize.
      ''' </summary>
      Public Shared Property Handle As IInterop
   End Class
End Namespace
