' Shared utilities for the rest of the program: OS version tests, native control tweaks, starting
' processes and web pages, detecting running browsers and Media Player, opening registry keys from
' a full path, making scratch folders and loading embedded PNG images. Feature checks go through
' IsMinWindowsXP or IsMinWindowsVista, so native calls that need newer Windows do nothing on older
' versions.
Imports System.IO
Imports System.Runtime.InteropServices

Friend Class Helper
   ''' <summary>
   ''' Read once when the class is first used; every version test below compares against this value.
   ''' </summary>
   Private Shared OSVersion As Version = System.Environment.OSVersion.Version

   Public Shared Function IsMinWindows2000() As Boolean
      If OSVersion.Major >= 5 Then Return True
      Return False
   End Function

   Public Shared Function IsMinWindowsXP() As Boolean
      ' Major.minor  
      ' 5.0          Win 2000  
      ' 5.1          Win XP  
      ' 5.2          Win 2003  
      ' 6.0          win vista
      If OSVersion.Major = 5 Then
         ' OSVersion.Major = 5  
         Return OSVersion.Minor >= 1
      ElseIf OSVersion.Major > 5 Then
         Return True
      Else
         Return False
      End If
   End Function

   ''' <summary>
   ''' Unlike IsMinWindowsXP, this is true only for 5.1 and 5.2, so Vista (6.0) returns False.
   ''' </summary>
   Public Shared Function IsWindowsXP() As Boolean
      ' Major.minor  
      ' 5.1          Win XP  
      ' 5.2          Win 2003
      Return Helper.OSVersion.Major = 5 AndAlso OSVersion.Minor = 1 OrElse _
          Helper.OSVersion.Major = 5 AndAlso OSVersion.Minor = 2
   End Function

   Public Shared Function IsMinWindowsVista() As Boolean
      ' Major.minor  
      ' 6.0          win vista
      Return OSVersion.Major >= 6
   End Function

   ''' <summary>
   ''' Reads a null-terminated UTF-16 string; IntPtr.Zero gives Nothing.
   ''' </summary>
   Public Shared Function CopyString(ByVal ptr As IntPtr) As String
      Return Marshal.PtrToStringUni(ptr)
   End Function

   Public Shared Sub SetExtendedListViewStyles(ByVal lv As ListView)
      ' Read, OR in the new flags, then write back, so extended styles already set are kept.
      If IsMinWindowsXP() = False Then Return
      'LVM_GETEXTENDEDLISTVIEWSTYLE
      Dim dwExStyle As NativeMethods.ListViewExtendedStyle = CType(NativeMethods.SendMessage(lv.Handle, &H1037, 0, 0), NativeMethods.ListViewExtendedStyle)
      dwExStyle = dwExStyle Or NativeMethods.ListViewExtendedStyle.DoubleBuffer Or NativeMethods.ListViewExtendedStyle.LabelTip
      'LVM_SETEXTENDEDLISTVIEWSTYLE
      NativeMethods.SendMessage(lv.Handle, &H1036, 0, CInt(dwExStyle))
   End Sub

   ''' <summary>Sets the accessibility of a control tree 
   ''' to the values of its text</summary>
   Public Shared Sub SetAccessible(ByVal ctl As Control)
      ctl.AccessibleDescription = ctl.Text
      For Each obj As Control In ctl.Controls
         SetAccessible(obj)
      Next obj
   End Sub

   ''' <summary>Opens url in the browser</summary>
   Public Shared Sub OpenPage(ByVal url As String)
      Try
         ' Process.Start passes the URL to the shell; any failure shows a warning instead of
         ' propagating.
         Process.Start(url)
      Catch
         MessageBox.Show("Unable to open the page " & url, "Instant Cleaner Pro", _
            MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End Try
   End Sub

   Public Shared Function RunElevated(ByVal appPath As String, ByVal appArgs As String, _
   ByVal waitForExit As Boolean, ByVal showHidden As Boolean) As Boolean
      Dim info As New ProcessStartInfo(appPath, appArgs)
      info.ErrorDialog = True
      info.ErrorDialogParentHandle = NativeMethods.GetForegroundWindow()

      If showHidden Then
         info.CreateNoWindow = True
         info.WindowStyle = ProcessWindowStyle.Hidden
      End If

      ' The "runas" verb is set only on Vista and later; earlier systems start the program without
      ' it.
      If IsMinWindowsVista() Then
         info.Verb = "runas"
      End If
      Try
         Dim newProcess As Process = Process.Start(info)
         If waitForExit Then newProcess.WaitForExit()
         Return True
      Catch
         Return False
      End Try
   End Function

   ''' <summary>Checks if IE is currently open</summary>
   Public Shared Function IsInternetExplorerRunning() As Boolean
      ' Detection is by top-level window class, so only an open browser window counts.
      Return (NativeMethods.FindWindow("IEFrame", Nothing).Equals(IntPtr.Zero) = False)
   End Function
   ''' <summary>Checks if FireFox is currently open</summary>
   Public Shared Function IsFireFoxRunning() As Boolean
      Return (NativeMethods.FindWindow("MozillaUIWindowClass", Nothing).Equals(IntPtr.Zero) = False)
   End Function
   ''' <summary>Checks if IE or FireFox is currently open</summary>
   Public Shared Function IsAnyBrowserRunning() As Boolean
      If IsInternetExplorerRunning() = False AndAlso _
         IsFireFoxRunning() = False Then
         Return False
      End If

      Return True
   End Function

   ''' <summary>Checks if Windows Media Player is currently open</summary>
   Public Shared Function IsMediaPlayerRunning() As Boolean
      Try
         ' Matches by process name without its extension; an error while listing processes counts
         ' as not running.
         Return Process.GetProcessesByName("wmplayer").Length > 0
      Catch
         Return False
      End Try
   End Function

   Public Shared Sub ToggleShield(ByVal ctl As Control, ByVal show As Boolean)
      If IsMinWindowsVista() = False Then Return
      'BCM_SETSHIELD
      NativeMethods.SendMessage(ctl.Handle, &H160C, _
         0, IIf(show, 1, 0))
   End Sub

   Public Shared Function OpenRegistryKey(ByVal keyPath As String) As Microsoft.Win32.RegistryKey
      Dim regKey As Microsoft.Win32.RegistryKey = Nothing
      ' keyPath must contain a backslash, or IndexOf returns -1 and Substring throws; e.g.
      ' "HKEY_CURRENT_USER\Software\X" splits into hive "HKEY_CURRENT_USER" and subkey
      ' "Software\X".
      Dim hive As String = keyPath.Substring(0, keyPath.IndexOf("\"c))
      'throw NIH at Microsoft for not making a public Registry.OpenRegistryKey(string);
      Select Case hive
         Case "HKEY_CURRENT_USER"
            regKey = Microsoft.Win32.Registry.CurrentUser
         Case "HKEY_LOCAL_MACHINE"
            regKey = Microsoft.Win32.Registry.LocalMachine
         Case "HKEY_CLASSES_ROOT"
            regKey = Microsoft.Win32.Registry.ClassesRoot
         Case "HKEY_CURRENT_CONFIG"
            regKey = Microsoft.Win32.Registry.CurrentConfig
      End Select

      If regKey Is Nothing Then Throw New InvalidOperationException(hive & " is not a supported registry hive!")
      ' Opened writable; OpenSubKey returns Nothing if the subkey does not exist.
      Return regKey.OpenSubKey(keyPath.Substring(hive.Length + 1), True)
   End Function

	Public Shared Function GetTempPath() As String
		Dim tempDir As String
		Dim counter As Integer = 0
		Dim root As String = Path.GetTempPath()

		' Probes ICPDownload~0, ~1 and so on, and creates the first name not present, e.g. with ~0
		' and ~1 taken it returns the ~2 folder.
		Do
			tempDir = Path.Combine(root, "ICPDownload~" & CStr(counter))
			counter += 1
		Loop While Directory.Exists(tempDir)

		Directory.CreateDirectory(tempDir)
		Return tempDir
	End Function

	Public Shared Sub DoEvents(ByVal ctl As Control)
      ' Messages are pumped only when DoResizing is True, that is, on Vista or later with a 2.0 or
      ' newer runtime.
      If DoResizing Then
         Application.DoEvents()
      End If
   End Sub

   Public Shared ReadOnly Property DoResizing() As Boolean
      Get
         'On < Vista, this constantly resizes me, and Runtime
         'versions less than 2.0 don't like this.
         If IsMinWindowsVista() = False OrElse _
            Environment.Version.Major <= 1 Then

            Return False
         End If

         Return True
      End Get
   End Property

   Public Shared Function LoadImageState(ByVal name As String, ByVal state As String) As Image
      Return LoadImage(name & "_" & state)
   End Function

   Public Shared Function LoadImage(ByVal name As String) As Image
      ' LoadImageState adds "_state", so ("Clean", "Hover") looks up
      ' "InstantCleanerPro.Clean_Hover.png"; a missing resource gives Nothing.
      Dim stream As Stream = GetType(Helper).Assembly.GetManifestResourceStream("InstantCleanerPro." & name & ".png")
      If stream Is Nothing Then Return Nothing
      Return Image.FromStream(stream)
   End Function

   Public Shared ReadOnly Property IsDwmEnabled() As Boolean
      Get
			Dim enabled As Boolean = False
			Try
				If IsMinWindowsVista() Then
					' Stays False before Vista or if the native call throws.
					NativeMethods.DwmIsCompositionEnabled(enabled)
				End If
			Catch
			End Try

			Return enabled
      End Get
   End Property

   Public Shared ReadOnly Property SupportsTransparency() As Boolean
      Get
         Return Helper.IsMinWindows2000()
      End Get
   End Property

   Public Shared ReadOnly Property UseAnimations() As Boolean
      Get
         ' Follows the system setting for showing window contents while dragging.
         Return SystemInformation.DragFullWindows
      End Get
   End Property
   ''' <summary>Stored state of a slide panel (Settings.WriteTernaryPreference): 0 expanded, 1 collapsed.</summary>
   Public Enum TernaryPref
      ToggledOn = 1
   End Enum
End Class
