' Stands in for Windows' Registry Editor's silent import (regedit /s <file>): imports a .reg file
' (REGEDIT5 text: [key] creates a key, [-key] deletes it with its subkeys, @="..." and
' "name"="..." set string values, with \\ and \" escapes) into Mono's registry.
' Usage: regedit.exe [/s] <file>
Imports System.IO
Imports Microsoft.Win32

Module Program
	Sub Main(ByVal args As String())
		Dim key As RegistryKey = Nothing
		For Each line As String In File.ReadAllLines(args(args.Length - 1))
			line = line.Trim()
			If line.StartsWith("[") Then
				If key IsNot Nothing Then key.Close()
				key = Nothing
				Dim path As String = line.Trim("["c, "]"c, "-"c)
				Dim root As RegistryKey = HiveOf(path)
				path = path.Substring(path.IndexOf("\"c) + 1)
				If line.StartsWith("[-") Then root.DeleteSubKeyTree(path, False) Else key = root.CreateSubKey(path)
			ElseIf key IsNot Nothing AndAlso (line.StartsWith("@=""") OrElse line.StartsWith("""")) Then
				Dim i As Integer = 1
				Dim name As String = If(line(0) = "@"c, "", Unquote(line, i))
				i += 2
				If line.Length > i - 1 AndAlso line(i - 1) = """"c Then key.SetValue(name, Unquote(line, i))
			End If
		Next
		If key IsNot Nothing Then key.Close()
	End Sub

	''' <summary>Reads a quoted string whose text starts at i; i ends after the closing quote.</summary>
	Private Function Unquote(ByVal s As String, ByRef i As Integer) As String
		Dim sb As New Text.StringBuilder
		Do While s(i) <> """"c
			If s(i) = "\"c Then i += 1
			sb.Append(s(i))
			i += 1
		Loop
		i += 1
		Return sb.ToString()
	End Function

	Private Function HiveOf(ByVal path As String) As RegistryKey
		Select Case path.Split("\"c)(0).ToUpperInvariant()
			Case "HKEY_CLASSES_ROOT" : Return Registry.ClassesRoot
			Case "HKEY_CURRENT_USER" : Return Registry.CurrentUser
			Case "HKEY_LOCAL_MACHINE" : Return Registry.LocalMachine
			Case "HKEY_USERS" : Return Registry.Users
			Case Else : Return Registry.CurrentConfig
		End Select
	End Function
End Module
