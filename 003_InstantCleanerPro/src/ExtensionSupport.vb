' Finds, loads and tracks plug-in assemblies in the Extensions folder beside the application.
' Initialize installs the interop handle and deletes assemblies flagged for uninstalling.
' LoadExtensions then destroys the current extensions, asks FindExtensions for each public,
' non-abstract class implementing IExtension, creates and initializes each one, and keeps those
' that succeed. SortScanSections merges the extensions' scan sections by name and orders them
' alphabetically; ScanSections stays Nothing until it has run.
Imports System.IO
Imports System.Reflection

Imports InstantCleanerPro.Extensibility
Imports InstantCleanerPro.Scanner
Friend Class ExtensionSupport
	''' <summary>
	''' Starts as an empty array rather than Nothing, so the first LoadExtensions can loop over it
	''' safely.
	''' </summary>
	Private Shared s_extensions() As IExtension = New IExtension() {}
   Private Shared s_sections As ScanSectionList

	Shared Sub Initialize()
		Extensibility.Interop.Handle = New InteropClass

		'Uninstall extensions marked for uninstallation
		UninstallMarked()
	End Sub

   Shared Sub LoadExtensions()
		For Each ext As IExtension In s_extensions
			ext.Destroy()
		Next
      Array.Clear(s_extensions, 0, s_extensions.Length)
		s_extensions = New IExtension() {}

      Logger.AppendLine("Looking for extensions")
      Dim arlExtensions As ArrayList = New ArrayList
		' An extension whose class cannot be created, or whose Initialize throws, is logged and
		' left out.
		For Each info As ExtensionInfo In FindExtensions()
			Dim ext As IExtension = InitializeExtension(info)
			If ext Is Nothing Then
				Logger.AppendLine("Failed to initialize extension: {0}", info.AssemblyPath)
				Continue For
			End If
			ext.Info = info
			arlExtensions.Add(ext)
		Next

		' An upper bound of Count - 1 yields a zero-length array when nothing was found, e.g. 0
		' extensions gives New IExtension(-1) {}.
		s_extensions = New IExtension(arlExtensions.Count - 1) {}
		arlExtensions.CopyTo(s_extensions)

		Logger.AppendLine("Initialized {0} extensions", arlExtensions.Count)
      SortScanSections()
   End Sub

	Shared Sub UninstallMarked()
      Dim arlUninstalledExtensions As ArrayList = New ArrayList
		' In the includeMarked pass, FindExtensions only reads settings and never calls
		' Assembly.LoadFrom, so no DLL is loaded here before File.Delete runs on it.
		For Each info As ExtensionInfo In FindExtensions(True)
			If Not info.Uninstalling Then
				Continue For
			End If

			Try
				' If the delete throws, the settings update is skipped, so the entry stays marked
				' and is retried the next time this runs.
				File.Delete(info.AssemblyPath)
            arlUninstalledExtensions.Add(info)
            info.Uninstalling = False
            info.Enabled = True
            Settings.WriteExtensionInfo(info)
         Catch
         End Try
      Next

      If arlUninstalledExtensions.Count > 0 Then
			Logger.AppendLine("Uninstalled {0} extensions", arlUninstalledExtensions.Count)
		End If
   End Sub

	Shared Function FindExtensions(Optional ByVal includeMarked As Boolean = False) _
	As ExtensionInfo()
      Dim extDirectory As String = Path.Combine(Settings.ApplicationDirectory, Constants.ExtensionsDirectory)
		Dim arlFound As ArrayList = New ArrayList

      'If the directory doesn't exist, no point in searching
      If Directory.Exists(extDirectory) Then

         'Get each assembly formatted
			Dim strExtensionInterface As String = GetType(IExtension).FullName
			' Each DLL is handled on its own, so one that fails to load or read is skipped by the
			' empty Catch.
			Dim strAssemblies() As String = Directory.GetFiles(extDirectory, "*.DLL")

         For Each strAssembly As String In strAssemblies
            Try
					If includeMarked Then
						Dim info As ExtensionInfo = Settings.ReadExtensionInfo(strAssembly)
						If info.Uninstalling Then
							arlFound.Add(info)
						End If

						Continue For
					End If

					Dim extensionAssembly As Assembly = Assembly.LoadFrom(strAssembly)
					CheckAvailability(extensionAssembly, strAssembly, strExtensionInterface, arlFound)
				Catch ex As Exception
				End Try
         Next strAssembly
		End If

		Dim foundInfos(arlFound.Count - 1) As ExtensionInfo
		arlFound.CopyTo(foundInfos)
		Return foundInfos
	End Function

	Private Shared Sub CheckAvailability(ByVal assemblyDll As Assembly, ByVal assemblyDllPath As String, ByVal strInterface As String, ByVal extensions As ArrayList)
		For Each typeClass As Type In assemblyDll.GetTypes()
         If Not typeClass.IsPublic OrElse typeClass.IsAbstract Then
            Continue For
         End If
			Dim implementedInterface As Type = typeClass.GetInterface(strInterface, True)
			If implementedInterface Is Nothing Then
				Continue For
			End If

			' Settings are read once per matching class, so a DLL with two implementing classes
			' yields two entries that share an AssemblyPath.
			Dim info As ExtensionInfo = Settings.ReadExtensionInfo(assemblyDllPath)
			info.ClassName = typeClass.FullName

			If info.Uninstalling Then
				Continue For
			End If

			extensions.Add(info)
			Logger.AppendLine("Found extension: {0}", info.AssemblyPath)
		Next
	End Sub

	Private Shared Function InitializeExtension(ByVal info As ExtensionInfo) As IExtension
		Dim ext As IExtension = Nothing

		Try
			Dim extensionAssembly As Assembly = Assembly.LoadFrom(info.AssemblyPath)

			'Create the instance
			' If the class is not found, CreateInstance returns Nothing and the Initialize call
			' throws. The Catch turns that into Nothing.
			ext = CType(extensionAssembly.CreateInstance(info.ClassName), IExtension)
			' The stored Enabled flag is passed in, so disabled extensions are still created and
			' kept.
			ext.Initialize(info.Enabled)
      Catch ex As Exception
         'Configuration or initialization failed
         ext = Nothing
      End Try

		Return ext
	End Function

   Public Shared Sub SortScanSections()
      s_sections = New ScanSectionList
      ' Sections with the same Name merge: the first one seen is kept, and later ones add their
      ' categories to it, e.g. two "Browsers" sections become one entry holding both category
      ' lists.
      For Each ext As IExtension In Extensions
         For Each section As ScanSection In ext.Sections
            Dim current As ScanSection = Nothing
            For Each existing As ScanSection In s_sections
               If section.Name <> existing.Name Then
                  Continue For
               End If

               current = existing
               Exit For
            Next existing

            If current Is Nothing Then
               s_sections.Add(section)
               Continue For
            End If

            For Each category As ItemCategory In section.Categories
               current.Categories.Add(category)
            Next category
         Next section
      Next ext

      Try
         ' Exchange sort over every pair, comparing names with "&" removed, so "&Windows" sorts as
         ' "Windows".
         For i As Integer = 0 To s_sections.Count - 2
            For c As Integer = i + 1 To s_sections.Count - 1
               If s_sections(i).Name.Replace("&", "").CompareTo(s_sections(c).Name.Replace("&", "")) > 0 Then
                  Dim scnTemp As ScanSection = s_sections(i)
                  s_sections(i) = s_sections(c)
                  s_sections(c) = scnTemp
               End If
            Next
         Next
      Catch ex As Exception
      End Try
   End Sub

	Public Shared ReadOnly Property Extensions() As IExtension()
		Get
			Return s_extensions
		End Get
	End Property

	Public Shared ReadOnly Property ScanSections() As ScanSectionList
		Get
         Return s_sections
      End Get
   End Property
End Class
