Namespace Extensibility
   ''' <summary>
   ''' Implemented by the public extension class of each plug-in DLL in the Extensions folder.
   ''' </summary>
   Public Interface IExtension
      Sub Initialize(ByVal isEnabled As Boolean)
      Sub Destroy()
      ReadOnly Property Name() As String
      ReadOnly Property Version() As System.Version
      ReadOnly Property Sections() As Scanner.ScanSectionList
      Property Info() As ExtensionInfo
   End Interface
End Namespace
