Imports System.IO
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' The windows the program deals with through the Windows stand-in: its own, reached by the tray's
''' broadcast; other programs', which FindWindow finds in the folder ICP_WINDOWS; and the shred list
''' of the named mapping, which stays with its own start.
''' </summary>
Public Class WindowTests
   Private ReadOnly m_windows As String = Environment.GetEnvironmentVariable("ICP_WINDOWS")

   Public Sub New()
      EnsureFirstStart()
   End Sub

   ''' <summary>Started with /BACKGROUND the window waits in the tray, minimized and hidden.</summary>
   Private Shared Function StartInTray() As frmMain
      ExtensionSupport.Initialize()
      Dim f As New frmMain
      f.ShowDialogEx(True, False)
      Assert.False(f.Visible)
      Return f
   End Function

   <Fact>
   Public Sub TrayRestoreAndOptionsShowTheWindowWaitingInTheTray()
      Program.isBackground = True
      Dim f As frmMain = StartInTray()
      Try
         f.miShowHide.PerformClick()
         Assert.True(WaitFor(Function() f.Visible))
         f.Dispose()

         f = StartInTray()
         f.miOptions.PerformClick()
         Assert.True(WaitFor(Function() f.Visible))
         Assert.IsType(Of AeroWizardOptionsPage)(f.wizard.Page)
      Finally
         f.Dispose()
         Program.isBackground = False
      End Try
   End Sub

   <Fact>
   Public Sub AddressBarHistoryIsClearedWhenInternetExplorerCloses()
      Const TypedURLs As String = "Software\Microsoft\Internet Explorer\TypedURLs"
      Dim window As String = Path.Combine(m_windows, "IEFrame")
      Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(TypedURLs)
         key.SetValue("url1", "http://example.com/")
      End Using
      File.WriteAllText(window, "Example - Internet Explorer")
      Settings.ClearHistoryOnClose = True
      Dim f As frmMain = StartMain()
      Try
         ' The monitor takes the browser's state when it starts, then polls every five seconds.
         Threading.Thread.Sleep(1000)
         File.Delete(window)
         Assert.True(WaitFor(Function()
                                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(TypedURLs)
                                   Return key.GetValueNames().Length = 0
                                End Using
                             End Function, 15))
      Finally
         ' Saved options stop the monitor, a foreground thread that would outlive the window.
         Settings.ClearHistoryOnClose = False
         f.SettingsUpdated()
         f.Dispose()
         File.Delete(window)
      End Try
   End Sub

   <Fact>
   Public Sub TheUninstallersWindowEndsTheRunningProgram()
      Dim window As String = Path.Combine(m_windows, "Uninstall")
      Using program As Process = StartProgram("")
         Try
            Assert.False(program.WaitForExit(3000))
            File.WriteAllText(window, "Instant Cleaner Pro Uninstall")
            Assert.True(program.WaitForExit(30000))
         Finally
            File.Delete(window)
            If Not program.HasExited Then program.Kill()
         End Try
      End Using
   End Sub

   <Fact>
   Public Sub AnotherCopysShredStartLeavesThisStartsShredListEmpty()
      InterProcessHelper.SetSelectedFiles(New String() {})
      If File.Exists(Logger.LogFilePath) Then File.Delete(Logger.LogFilePath)
      Settings.LoggingMethod = 1
      Try
         StartProgramUntil("/SHRED a b", Function() File.Exists(Logger.LogFilePath) AndAlso File.ReadAllText(Logger.LogFilePath).Contains("Initialized"))
         Assert.Empty(InterProcessHelper.GetSelectedFiles())
      Finally
         Settings.LoggingMethod = 0
      End Try
   End Sub
End Class
