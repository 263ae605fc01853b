' Starts the application: on first run it stores trial-start values in the current user's
' registry, keeps only one process alive, reads command-line switches into shared flags and
' settings, then shows the main form under a shared ApplicationContext. A second launch never
' shows the UI. It adds any /SHRED paths to InterProcessHelper's shared mapping and broadcasts
' window messages so the first instance acts on them and comes to the front. A foreground polling
' thread ends the process once the uninstaller's window appears. Registry writes go through
' OpenRegKey and WriteHelper, which swallow their own exceptions.
Imports Microsoft.Win32
Imports System.Threading


Class Program

#Region " DllImports "


    ''' <summary>
    ''' Subkey under HKEY_CURRENT_USER whose Option value is the installed-before marker that
    ''' HasInstalledBefore reads and writes.
    ''' </summary>
    Private Const guidApp As String = "Software\Classes\{2395B1D6-B846-4982-AA3E-16CB21C8ECF0}"
    Private Shared s_bFrmIsClosed As Boolean = False
    Public Declare Auto Function FindWindow Lib "User32" Alias "FindWindow" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> ByVal lpszClass As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> ByVal lpszWindow As String) As IntPtr

    Private Shared appContext As New ApplicationContext()

#End Region

#Region " Variables "

    Friend Shared isBackground As Boolean = False
    Friend Shared isShred As Boolean = False

    ''' <summary>
    ''' The uninstall-check thread polls this. It is a foreground thread, so it keeps looping until
    ''' this is True.
    ''' </summary>
    Friend Shared Exiting As Boolean = False

#End Region

    <STAThread()> _
    Public Shared Sub Main(ByVal args As String())

        Try
            'Set the first use date for the free trial.
            If Not HasInstalledBefore Then
                If WriteHelper("ScanPrefsData", Date.UtcNow, True) = True Then
                    WriteHelper("AutoUpdateConfig", Date.UtcNow, False)
                    WriteHelper("AutoUpdateLastRun", 6551)
                    HasInstalledBefore = True
                End If
            End If
        Catch
        End Try

        Try
            If EnsureSingleInstance(args) = False Then
                Return
            End If

            Application.EnableVisualStyles()

            If CanDoFileIO() Then
                'Main Entry Point
                Dim arg As String
                Dim argUpper As String
                ' Switches match case-insensitively. Anything else, such as the paths that follow
                ' /SHRED, is ignored here.
                For Each arg In args
                    argUpper = arg.ToUpper
                    If argUpper = "/BACKGROUND" Then
                        isBackground = True
                    ElseIf argUpper = "/SHRED" Then
                        isShred = True
                    ElseIf argUpper = "/FA" Then 'Full Shell Intergration yes
                        Settings.IntegrateExplorer = True
                    ElseIf argUpper = "/-FA" Then 'Full Shell Intergration no
                        Settings.IntegrateExplorer = False
                    ElseIf argUpper = "/SW" Then 'Start With Windows yes
                        Settings.StartWithWindows = True
                    ElseIf argUpper = "/-SW" Then 'Start With Windows no
                        Settings.StartWithWindows = False
                    End If
                Next

                ExtensionSupport.Initialize()
                ' Example: 0 days and 1 clean remaining gives CanTry True, while -1 days or 0
                ' cleans gives False. Registered copies leave CanTry untouched.
                If Not Settings.IsRegistered Then
                    Settings.CanTry = (Settings.DaysRemaining >= 0 AndAlso Settings.CleansRemaining > 0)
                End If

                Application.EnableVisualStyles()
                Application.DoEvents()

                Dim uninstallThread As New Thread(AddressOf StartUninstallCheckThread)
                uninstallThread.Start()

                appContext.MainForm = New AlphaBlendedForm()
                appContext.MainForm.Show()

                Application.Run(appContext)
            Else
                MessageBox.Show("Running the application from a network share is not supported. Please run the application from the local hard disk drive.", "Instant Cleaner Pro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ShowGenericError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The error report for a failure that ends the program, shared by Main and the splashes.
    ''' </summary>
    Public Shared Sub ShowGenericError(ByVal ex As Exception)
        MessageBox.Show("A generic error has occurred. Please contact product support." & vbNewLine & vbNewLine & ex.ToString, "Instant Cleaner Pro", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Public Shared Function CanDoFileIO() As Boolean
        'Need to ensure that current user has write rights to directory
        'Also need to verify that application is not being run off network share

        Try
            ' Under code access security, code running with less than full trust, as from a
            ' network share, fails this demand with a SecurityException. Other exceptions reach
            ' Main's handler.
            Dim permissions As New Security.PermissionSet(Security.Permissions.PermissionState.Unrestricted)
            permissions.Demand()
        Catch ex As Security.SecurityException
            Return False
        End Try

        Return True
    End Function

    Public Shared Function EnsureSingleInstance(ByVal args As String()) As Boolean
        Try
            Dim Created As Boolean

            ' initiallyOwned is True, and Created reports whether this call made the named mutex.
            ' Only the first process sees Created True and sets up the shared mapping.
            InterProcessHelper.PingMutex = New System.Threading.Mutex(True, "ICP_SingleInstance", Created)
            If Created Then
                InterProcessHelper.EnsureMapping()
            End If

            If args.Length > 1 AndAlso args(0).ToUpper = "/SHRED" Then
                ' An empty path after /SHRED is replaced with a fixed shell path before it is
                ' stored.
                If args(1).Length = 0 Then args(1) = "::{645FF040-5081-101B-9F08-00AA002F954E}"
                'Get previously selected files to shred (they are appended))
                Dim previous As String() = InterProcessHelper.GetSelectedFiles()
                'The following updates Native Mapping
                'to contain a list of files to shred.
                Dim final(previous.Length + args.Length - 2) As String
                ' final skips the /SHRED switch. With 2 stored paths and args {"/SHRED","a","b"},
                ' the upper bound is 2 + 3 - 2 = 3, giving four slots: the old paths, then a and
                ' b. The first instance runs this too, so its own paths also reach the mapping.
                Array.Copy(previous, 0, final, 0, previous.Length)
                Array.Copy(args, 1, final, previous.Length, args.Length - 1)
                InterProcessHelper.SetSelectedFiles(final)
                If Created = False Then
                    'Send the reopen message
                    'detailing that new files
                    'to shred are in the mapping.
                    NativeMethods.SendMessage(NativeMethods.HWND_BROADCAST, NativeMethods.WM_STARTERASEPRCSS, 0, 0)
                End If
            End If

            ' SendNotifyMessage does not wait for other windows to handle the message, unlike the
            ' blocking SendMessage broadcast above.
            If Created = False Then
                'Send the show/restore message for the original application to surface.
                NativeMethods.SendNotifyMessage(NativeMethods.HWND_BROADCAST, NativeMethods.WM_SHOWHIDEMAINWND, 0, 0)
                Return False 'We want the current instance to go away
            Else
                'This is the original instance
                Return True
            End If
        Catch ex As Exception
            'return true to carry on.
            Return True 'Error recovery
        End Try
    End Function

#Region " Uninstall "

    ''' <summary>
    ''' Polls once a second for a top-level window with the uninstaller's exact caption. When one is
    ''' found, it ends the whole process with exit code 0, whatever forms are open. Any exception,
    ''' including abort or interrupt, ends only this loop.
    ''' </summary>
    Private Shared Sub StartUninstallCheckThread()
        Try
            While Exiting = False
                If FindWindow(vbNullString, "Instant Cleaner Pro Uninstall").Equals(IntPtr.Zero) = False Then
                    Environment.Exit(0)
                End If
                Thread.Sleep(1000)
            End While
        Catch ex As ThreadAbortException
            Return
        Catch ex As ThreadInterruptedException
            Return
        Catch
        End Try
    End Sub

#End Region

#Region " Registry Related "
    ''' <summary>
    ''' Opens the per-user key writable and creates it when missing. The caller owns the returned
    ''' key and must Close it, as both WriteHelper overloads do.
    ''' </summary>
    Public Shared Function OpenRegKey() As Microsoft.Win32.RegistryKey
        Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\InstantCleaner Pro", True)
        If regKey Is Nothing Then
            'create registry entries if they do not exist
            regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\InstantCleaner Pro")
        End If
        Return regKey
    End Function


    ''' <summary>
    ''' Always returns True, because any exception from opening or writing is swallowed.
    ''' </summary>
    Public Shared Function WriteHelper(ByVal entry As String, ByVal value As Integer) As Boolean
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = OpenRegKey() 'opens the root key I defined above.
            regKey.SetValue(entry, value)
            regKey.Close()
            'Simply set the value as an integer.
        Catch
        End Try
        Return True
    End Function

    ''' <summary>
    ''' With returnIfExists True, an existing value is left alone and False is returned. Otherwise
    ''' the date is encoded and True is returned, even if the write threw.
    ''' </summary>
    Public Shared Function WriteHelper(ByVal entry As String, ByVal value As Date, ByVal returnIfExists As Boolean) As Boolean
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = OpenRegKey() 'opens the root key I defined above.
            If returnIfExists Then
                If regKey.GetValue(entry) Is Nothing = False Then
                    regKey.Close()
                    Return False
                End If
            End If
            ' The UTC file time's 8 bytes become 12 Base64 characters, each of those ASCII bytes
            ' is XORed with 175, and the 12 results are Base64-encoded again into a 16-character
            ' string. A reader must undo these steps in reverse order.
            Dim buffer As Byte() = BitConverter.GetBytes(value.ToFileTimeUtc)
            Dim str As String = System.Convert.ToBase64String(buffer)
            Dim bBase64 As Byte() = Text.Encoding.ASCII.GetBytes(str)
            Dim lint As Integer
            For lint = 0 To bBase64.Length - 1
                bBase64(lint) = Convert.ToByte(bBase64(lint) Xor 175)
            Next
            str = Convert.ToBase64String(bBase64)
            regKey.SetValue(entry, str)
            regKey.Close()
        Catch
        End Try
        Return True
    End Function
#End Region


#Region " Properties "

    ''' <summary>
    ''' The getter is True when guidApp holds an Option value; a missing key or any error gives
    ''' False. Setting the property creates the key if needed, stores Value, and, if that write
    ''' succeeded, resets Settings.CleansRemaining to 14 whatever Value is.
    ''' </summary>
    Public Shared Property HasInstalledBefore() As Boolean
        'keeps track of whether the appliction has been installed before
        Get
            Try
                Dim result As Boolean = False
                Dim regKey As Microsoft.Win32.RegistryKey
                regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(guidApp)

                If Not regKey Is Nothing Then
                    result = Not (regKey.GetValue("Option", Nothing) = Nothing)
                    regKey.Close()
                End If

                Return result
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Try
                Dim regKey As Microsoft.Win32.RegistryKey
                regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(guidApp, True)

                If regKey Is Nothing Then
                    regKey = Registry.CurrentUser.CreateSubKey(guidApp)
                End If


                regKey.SetValue("Option", Value)
                regKey.Close()

                Settings.CleansRemaining = 14

            Catch ex As Exception
            End Try
        End Set
    End Property

#End Region

End Class
