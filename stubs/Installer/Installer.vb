' Stands in for the installer of a major update, which the update server serves and the program
' starts with /SILENT before it closes. It installs nothing: it writes the arguments it was started
' with into <its own path>.log and ends.
Imports System.IO

Module Program
	Sub Main(ByVal args As String())
		File.WriteAllText(Reflection.Assembly.GetEntryAssembly().Location & ".log", String.Join(" ", args))
	End Sub
End Module
