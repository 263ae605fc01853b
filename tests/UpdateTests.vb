Imports System.IO
Imports System.Linq
Imports Microsoft.Win32
Imports Xunit

' The update check against the stand-in server on 127.0.0.1:$ICP_UPDATE_PORT, which the program
' reaches through http_proxy; each test hosts the update pages in a wizard on a form of its own.
Public Class UpdateTests
   Implements IDisposable

   Private Shared ReadOnly s_extDir As String = Path.Combine(Settings.ApplicationDirectory, "Extensions")
   Private ReadOnly m_updates As String = Path.Combine(Path.GetTempPath(), "t5server", "history", "updates")
   Private ReadOnly m_temp As String() = Directory.GetFileSystemEntries(Path.GetTempPath())
   Private ReadOnly m_server As New UpdateServer.Server
   Private ReadOnly m_form As New Form
   Private ReadOnly m_wizard As New AeroWizardContainer With {.Dock = DockStyle.Fill}

   Public Sub New()
      EnsureFirstStart()
      Registry.CurrentUser.DeleteSubKeyTree("Software\InstantCleaner Pro\Extensions", False)
      ExtensionSupport.Initialize()
      ExtensionSupport.LoadExtensions()
      Directory.CreateDirectory(m_updates)
      ' The built Google plug-in, served as a newer version by the feeds below.
      File.Copy(Path.Combine(s_extDir, "ToolbarsPluginGoogle.DLL"), Path.Combine(m_updates, "ToolbarsPluginGoogle.DLL"))
      m_server.Start(Path.Combine(Path.GetTempPath(), "t5server"), CInt(Environment.GetEnvironmentVariable("ICP_UPDATE_PORT")))
      m_form.Controls.Add(m_wizard)
      m_form.Show()
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      m_server.Stop()
      m_form.Dispose()
      ' The downloads and the feed's temporary copies.
      For Each entry As String In Directory.GetFileSystemEntries(Path.GetTempPath()).Except(m_temp)
         If Directory.Exists(entry) Then Directory.Delete(entry, True) Else File.Delete(entry)
      Next
      Settings.AutoUpdate = False
      Settings.AutoUpdateMethod = 0
      Registry.CurrentUser.DeleteSubKeyTree("Software\InstantCleaner Pro\Extensions", False)
      ExtensionSupport.LoadExtensions()
   End Sub

   Private Sub Feed(ByVal entries As String)
      File.WriteAllText(Path.Combine(m_updates, "updates.xml"), "<updates>" & entries & "</updates>")
   End Sub

   Private Function Check() As AeroWizardUpdatePage
      m_wizard.Page = New AeroWizardUpdateProgressPage
      Assert.True(WaitFor(Function() TypeOf m_wizard.Page Is AeroWizardUpdatePage))
      Return CType(m_wizard.Page, AeroWizardUpdatePage)
   End Function

   Private Const GoogleUpdate As String = "<extension name=""Google Toolbar History"" version=""1.0.0.2""><file>http://www.updates.example/history/updates/ToolbarsPluginGoogle.DLL</file></extension>"

   <Fact>
   Public Sub ASelectedPluginUpdateIsInstalledAndReplacesTheOldDllAtTheNextStart()
      Dim google As String = Path.Combine(s_extDir, "ToolbarsPluginGoogle.DLL")
      Dim copy As String = Path.Combine(s_extDir, "Copy of ToolbarsPluginGoogle.DLL")
      ' Listed: the newer Google and Yahoo; not listed: Windows Live's installed version and a plug-in that is not installed.
      Feed(GoogleUpdate &
           "<extension name=""Yahoo Toolbar History"" version=""1.0.0.9""><file>http://www.updates.example/history/updates/ToolbarsPluginYahoo.DLL</file></extension>" &
           "<extension name=""Windows Live Toolbar History"" version=""1.0.0.1""><file>http://www.updates.example/history/updates/ToolbarsPluginWLive.DLL</file></extension>" &
           "<extension name=""Word History"" version=""9.0.0.0""><file>http://www.updates.example/history/updates/OfficePluginWord.DLL</file></extension>")
      Try
         Dim page As AeroWizardUpdatePage = Check()
         Assert.Equal({"Google Toolbar History 1.0.0.2", "Yahoo Toolbar History 1.0.0.9"}, page.clbUpdates.Items.Cast(Of Object).Select(Function(i) i.ToString()))
         page.clbUpdates.SetItemChecked(1, False)
         m_wizard.GoForward()
         Assert.True(WaitFor(Function() TypeOf m_wizard.Page Is AeroWizardTaskPage))

         ' Only the selected update is copied beside the old DLL, which is marked for uninstall.
         Assert.Equal(File.ReadAllBytes(Path.Combine(m_updates, "ToolbarsPluginGoogle.DLL")), File.ReadAllBytes(copy))
         Assert.True(Settings.ReadExtensionInfo(google).Uninstalling)
         Assert.Equal(7, Directory.GetFiles(s_extDir, "*.DLL").Length)
         Assert.False(Settings.ReadExtensionInfo(Path.Combine(s_extDir, "ToolbarsPluginYahoo.DLL")).Uninstalling)

         ' The next start, as Program.Main and frmMain run it.
         ExtensionSupport.Initialize()
         Assert.False(File.Exists(google))
         ExtensionSupport.LoadExtensions()
         Assert.Equal(copy, ExtensionSupport.Extensions.Single(Function(e) e.Name = "Google Toolbar History").Info.AssemblyPath)
      Finally
         File.Copy(Path.Combine(m_updates, "ToolbarsPluginGoogle.DLL"), google, True)
         File.Delete(copy)
      End Try
   End Sub

   <Fact>
   Public Sub ThePageSaysUpToDateOrShowsTheErrorOfAFailedDownloadOrOfAStoppedServer()
      Feed("<program name=""Instant Cleaner Pro"" version=""" & GetType(Settings).Assembly.GetName().Version.ToString() & """><file>http://www.updates.example/history/updates/Setup.exe</file></program>" &
           GoogleUpdate.Replace("1.0.0.2", "1.0.0.1"))
      Dim page As AeroWizardUpdatePage = Check()
      Assert.Equal("Instant Cleaner Pro is up to date.", page.lblStatus.Text)
      Assert.False(page.CanGoForward)

      ' A file the server does not have: the error is shown and nothing is installed.
      Feed(GoogleUpdate.Replace("updates/ToolbarsPluginGoogle.DLL", "updates/Missing.DLL"))
      page = Check()
      m_wizard.GoForward()
      Assert.True(WaitFor(Function() TypeOf m_wizard.Page Is AeroWizardUpdatePage AndAlso m_wizard.Page IsNot page))
      Assert.Contains("(404) Not Found", CType(m_wizard.Page, AeroWizardUpdatePage).lblStatus.Text)
      Assert.Equal(6, Directory.GetFiles(s_extDir, "*.DLL").Length)
      Assert.False(Settings.ReadExtensionInfo(Path.Combine(s_extDir, "ToolbarsPluginGoogle.DLL")).Uninstalling)

      m_server.Stop()
      page = Check()
      Assert.StartsWith("Instant Cleaner Pro could not check for updates: ", page.lblStatus.Text)
      Assert.False(page.CanGoForward)
   End Sub

   <Fact>
   Public Sub AnAutomatedCheckStopsAtTheNotifierForBothNotifyMethods()
      Feed(GoogleUpdate)
      Settings.AutoUpdate = True
      Dim notifier As Func(Of frmNotify) = Function() Application.OpenForms.OfType(Of frmNotify).FirstOrDefault()
      Dim copy As String = Path.Combine(s_extDir, "Copy of ToolbarsPluginGoogle.DLL")
      Try
         ' DownloadAndNotify: the notifier comes after the download; Install now installs it.
         Settings.AutoUpdateMethodType = AutoUpdateType.DownloadAndNotify
         m_wizard.IsAutomated = True
         m_wizard.Page = New AeroWizardUpdateProgressPage
         Assert.True(WaitFor(Function() notifier() IsNot Nothing))
         Assert.IsType(Of AeroWizardUpdateProgressPage)(m_wizard.Page)
         notifier().btnNext.PerformClick()
         Assert.IsType(Of AeroWizardTaskPage)(m_wizard.Page)
         Assert.True(File.Exists(copy))
         Assert.Null(notifier())
      Finally
         File.Delete(copy)
      End Try

      ' Notify: the notifier comes before the download; closing it (here as Alt+F4 does, after the
      ' code closed the first one) leaves the automated run for the welcome page, as Close does.
      Settings.AutoUpdateMethodType = AutoUpdateType.Notify
      m_wizard.IsAutomated = True
      m_wizard.Page = New AeroWizardUpdateProgressPage
      Assert.True(WaitFor(Function() notifier() IsNot Nothing))
      Assert.IsType(Of AeroWizardUpdatePage)(m_wizard.Page)
      notifier().Close()
      Assert.IsType(Of AeroWizardWelcomePage)(m_wizard.Page)
      Assert.False(m_wizard.IsAutomated)
      Assert.Null(notifier())
   End Sub

   <Fact>
   Public Sub AMajorUpdateIsDownloadedAndItsInstallerStartedAndTheProgramCloses()
      ' The installer's stand-in (Mono starts a .NET program) records its arguments in Setup.exe.log beside the download.
      File.Copy(Path.Combine(Settings.ApplicationDirectory, "Installer.exe"), Path.Combine(m_updates, "Setup.exe"))
      Feed("<program name=""Instant Cleaner Pro"" version=""99.0.0.0""><file>http://www.updates.example/history/updates/Setup.exe</file></program>")
      Dim closed As Boolean = False
      AddHandler m_wizard.RequestedClose, Sub(force) closed = force
      Dim page As AeroWizardUpdatePage = Check()
      Assert.Equal("Instant Cleaner Pro 99.0.0.0", Assert.Single(page.clbUpdates.Items).ToString())
      m_wizard.GoForward()
      Assert.True(WaitFor(Function() closed))
      Dim log As Func(Of String) = Function() Directory.GetFiles(Path.GetTempPath(), "Setup.exe.log", SearchOption.AllDirectories).Select(AddressOf File.ReadAllText).FirstOrDefault()
      Assert.True(WaitFor(Function() log() = "/SILENT"), log())
   End Sub
End Class
