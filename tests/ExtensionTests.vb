Imports System.IO
Imports System.Linq
Imports Microsoft.Win32
Imports Xunit
Imports InstantCleanerPro.Extensibility
Imports InstantCleanerPro.Scanner

''' <summary>
''' Tests that load the built plug-ins from the Extensions folder and check three things: their
''' merged scan sections, the traces their categories find and erase, and how Options disables or
''' uninstalls one. xUnit builds a new instance for each test, so the constructor resets the plug-in
''' settings and reloads before every test.
''' </summary>
Public Class ExtensionTests
   Private Shared ReadOnly s_extDir As String = Path.Combine(Settings.ApplicationDirectory, "Extensions")

   Public Sub New()
      EnsureFirstStart()
      ' Every plug-in enabled and none marked, as on a new machine; loaded as Program.Main and frmMain do.
      Registry.CurrentUser.DeleteSubKeyTree("Software\InstantCleaner Pro\Extensions", False)
      ' Initialize comes before LoadExtensions, as at a start; the uninstall test relies on
      ' Initialize being the step that deletes a DLL marked for uninstall.
      ExtensionSupport.Initialize()
      ExtensionSupport.LoadExtensions()
   End Sub

   ''' <summary>
   ''' Returns Nothing when no loaded plug-in supplies a section of that name.
   ''' </summary>
   Private Shared Function Section(ByVal name As String) As ScanSection
      Return ExtensionSupport.ScanSections.FirstOrDefault(Function(s) s.Name = name)
   End Function

   ''' <summary>
   ''' Searches the categories of all sections and returns Nothing when none has that caption; the
   ''' uninstall test relies on this to see Yahoo's category gone.
   ''' </summary>
   Private Shared Function Category(ByVal text As String) As ItemCategory
      Return ExtensionSupport.ScanSections.SelectMany(Function(s) s.Categories).FirstOrDefault(Function(c) c.Text = text)
   End Function

   <Fact>
   Public Sub AllSixPluginsLoadAndTheirSectionsMergeByName()
      Dim logging As Integer = Settings.LoggingMethod
      ' Logging is on only for this load so its log line can be read, and Finally puts the old
      ' method back even when the assertion fails.
      Settings.LoggingMethod = 1
      ' The log is deleted first, so the assertion reads only what this load writes.
      File.Delete(Logger.LogFilePath)
      Try
         ExtensionSupport.LoadExtensions()
         Assert.Contains("Initialized 6 extensions", File.ReadAllText(Logger.LogFilePath))
      Finally
         Settings.LoggingMethod = logging
      End Try

      ' Six plug-ins give only two sections, so sections that share a name are merged and their
      ' categories collected under one.
      Assert.Equal({"Microsoft &Office History", "&Toolbar History"}, ExtensionSupport.ScanSections.Select(Function(s) s.Name))
      ' Ordinal order puts "&Excel" and "&PowerPoint" before "O&utlook", because '&' has a lower
      ' code than any letter; the order the categories arrive in is not asserted.
      Assert.Equal({"&Excel", "&PowerPoint", "O&utlook"}, Section("Microsoft &Office History").Categories.Select(Function(c) c.Text).OrderBy(Function(t) t, StringComparer.Ordinal))
      Assert.Equal({"&Google Toolbar", "&Windows Live Toolbar", "&Yahoo Toolbar"}, Section("&Toolbar History").Categories.Select(Function(c) c.Text).OrderBy(Function(t) t))
   End Sub

   <Fact>
   Public Sub PluginCategoriesFindTheirTracesAndEraseThem()
      ' A UTF-16 file whose entries are separated by line feeds; its three entries become three
      ' items, in file order.
      Dim google As String = Path.Combine(Environment.GetEnvironmentVariable("AppData"), "Google", "Local Search History", "google%2Eweb.w")
      Directory.CreateDirectory(Path.GetDirectoryName(google))
      File.WriteAllBytes(google, Text.Encoding.Unicode.GetBytes("one" & vbLf & "two" & vbLf & "three"))
      Using k As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Yahoo\Companion\SearchHistory")
         k.SetValue("0", "cheap flights")
         ' The text after ChrW(1) is not part of the entry, so this value is found as "weather".
         k.SetValue("1", "weather" & ChrW(1) & "x")
      End Using
      Using k As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\MSN Apps\SearchBox")
         ' A multi-string value; each string is one item, and erase rewrites the value without the
         ' erased ones.
         k.SetValue("History", New String() {"alpha", "beta"})
      End Using
      Using k As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\12.0\PowerPoint\File MRU")
         k.SetValue("Item 1", "[F00000000][T01CB]*C:\Talks\deck.pptx")
      End Using
      Using k As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\12.0\PowerPoint\Data")
         k.SetValue("Settings", New Byte() {1, 2, 3})
      End Using
      Using k As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\12.0\Excel\Recent Files")
         k.SetValue("File1", "C:\Books\sums.xls")
      End Using
      ' The Outlook stub reads its stores from the folder in ICP_OUTLOOK_STORES, one subfolder per
      ' store, so this builds a store with one Inbox message and three deleted ones.
      Dim store As String = Path.Combine(Environment.GetEnvironmentVariable("ICP_OUTLOOK_STORES"), "Personal Folders")
      Dim deleted As String = Path.Combine(store, "Deleted Items")
      Directory.CreateDirectory(Path.Combine(store, "Inbox"))
      Directory.CreateDirectory(deleted)
      File.WriteAllText(Path.Combine(store, "Inbox", "1.msg"), "kept")
      For i As Integer = 1 To 3
         File.WriteAllText(Path.Combine(deleted, i & ".msg"), "gone")
      Next

      Try
         ' Scanned as AeroWizardScanProgressPage does for a category with its own Scanner.
         Dim found As New Dictionary(Of String, BasicItemList)
         For Each text As String In {"&Google Toolbar", "&Yahoo Toolbar", "&Windows Live Toolbar", "&PowerPoint", "&Excel", "O&utlook"}
            Dim cat As ItemCategory = Category(text)
            found(text) = New BasicItemList
            ' Each category fills its own list through its own Scanner, so the finds of each
            ' category can be checked apart.
            cat.Scanner.Scan(found(text), cat)
         Next
         Assert.Equal({"one", "two", "three"}, found("&Google Toolbar").Select(Function(i) i.Information))
         Assert.Equal({"cheap flights", "weather"}, found("&Yahoo Toolbar").Select(Function(i) i.Information).OrderBy(Function(t) t))
         Assert.Equal({"alpha", "beta"}, found("&Windows Live Toolbar").Select(Function(i) i.Information))
         Assert.Equal({"C:\Talks\deck.pptx", """PowerPoint"" File History"}, found("&PowerPoint").Select(Function(i) i.Information))
         Assert.Equal({"C:\Books\sums.xls"}, found("&Excel").Select(Function(i) i.Information))
         ' Outlook reports the Deleted Items folder as a single item, with its message count in
         ' Details; the Inbox is not listed.
         Dim outlook As BasicItem = Assert.Single(found("O&utlook"))
         Assert.Equal("Personal Folders: Deleted Items", outlook.Information)
         Assert.Equal("3 messages", outlook.Details)

         ' Erase all but two entries ("one", "three" of Google and "beta" of Windows Live).
         Dim toErase As New BasicItemList
         For Each list As BasicItemList In found.Values
            For Each item As BasicItem In list
               ' Items of every category go into one list, so a single deletion run erases across
               ' all six plug-ins.
               If item.Information <> "one" AndAlso item.Information <> "three" AndAlso item.Information <> "beta" Then toErase.Add(item)
            Next
         Next
         ' The deletion page runs inside a wizard container on a shown form, and the test waits
         ' until the wizard has moved on to the finish page.
         Using form As New Form
            Dim wizard As New AeroWizardContainer With {.Dock = DockStyle.Fill}
            form.Controls.Add(wizard)
            form.Show()
            wizard.Page = New AeroWizardDeletionProgressPage(toErase, False)
            Assert.True(WaitFor(Function() TypeOf wizard.Page Is AeroWizardFinishPage))
         End Using

         ' Google's file is rewritten with the other two entries.
         Dim rest As New BasicItemList
         Category("&Google Toolbar").Scanner.Scan(rest, Category("&Google Toolbar"))
         Assert.Equal({"one", "three"}, rest.Select(Function(i) i.Information))
         ' Both Yahoo values were erased; the key remains with no values.
         Assert.Empty(Registry.CurrentUser.OpenSubKey("Software\Yahoo\Companion\SearchHistory").GetValueNames())
         Assert.Equal({"beta"}, Registry.CurrentUser.OpenSubKey("Software\Microsoft\MSN Apps\SearchBox").GetValue("History"))
         Assert.Empty(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\12.0\PowerPoint\File MRU").GetValueNames())
         Assert.Empty(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\12.0\PowerPoint\Data").GetValueNames())
         Assert.Empty(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\12.0\Excel\Recent Files").GetValueNames())
         ' Erasing the Outlook item removes every file in Deleted Items and leaves the Inbox
         ' message.
         Assert.Empty(Directory.GetFiles(deleted))
         Assert.Single(Directory.GetFiles(Path.Combine(store, "Inbox")))
      Finally
         ' Cleanup runs even if an assertion fails; deleting Office\12.0 as a whole removes both
         ' the PowerPoint and the Excel keys.
         Directory.Delete(Path.Combine(Environment.GetEnvironmentVariable("AppData"), "Google"), True)
         Directory.Delete(store, True)
         Registry.CurrentUser.DeleteSubKeyTree("Software\Yahoo", False)
         Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\MSN Apps", False)
         Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\Office\12.0", False)
      End Try
   End Sub

   <Fact>
   Public Sub OptionsDisableAPluginAtOnceAndUninstallAMarkedOneAtTheNextStart()
      ' A copy of a plug-in to uninstall, so the built DLLs stay for later tests.
      Dim copy As String = Path.Combine(s_extDir, "UninstallMe.DLL")
      ' Overwrites any copy left behind; the copy is a seventh DLL, so Options lists seven
      ' plug-ins.
      File.Copy(Path.Combine(s_extDir, "ToolbarsPluginWLive.DLL"), copy, True)
      Dim main As New frmMain
      Try
         main.Show()
         Click(main.btnCleanNow)
         Click(main.btnOptions)
         Dim lv As ListView = CType(main.wizard.Page, AeroWizardOptionsPage).pnlExt.lvExtensions
         Assert.Equal(7, lv.Items.Count)
         For Each lvi As ListViewItem In lv.Items
            ' Selects the copy's row and deselects every other row, so Uninstall marks only the
            ' copy.
            lvi.Selected = CType(lvi.Tag, IExtension).Info.AssemblyPath = copy
         Next
         CType(main.wizard.Page, AeroWizardOptionsPage).pnlExt.btnUninstall.PerformClick()
         ' Going forward saves Options; the marked DLL stays on disk until the next Initialize.
         main.wizard.GoForward()

         ' The marked DLL is no longer loaded, so Options again does not offer it to be kept.
         Click(main.btnOptions)
         lv = CType(main.wizard.Page, AeroWizardOptionsPage).pnlExt.lvExtensions
         Assert.Equal(6, lv.Items.Count)
         For Each lvi As ListViewItem In lv.Items
            ' Unchecking a row disables that plug-in, here the Yahoo toolbar one.
            If CType(lvi.Tag, IExtension).Info.AssemblyPath.EndsWith("ToolbarsPluginYahoo.DLL") Then lvi.Checked = False
         Next
         main.wizard.GoForward()

         ' Saved: Yahoo's category is gone at once, so the page Options came from is not shown again
         ' and the next Scan Now does not offer it; the marked DLL goes at the next start.
         Click(DirectCast(main.wizard.Page, AeroWizardTaskPage).btnScan)
         Assert.DoesNotContain(DirectCast(main.wizard.Page, AeroWizardScanPage).pnlSections.Controls.OfType(Of CheckBox), Function(c) c.Text = "&Yahoo Toolbar")
         Assert.Null(Category("&Yahoo Toolbar"))
         Assert.Equal(2, Section("&Toolbar History").Categories.Count)
         Assert.True(File.Exists(copy))
         ' Initialize, the first step of a start, deletes the DLL marked for uninstall.
         ExtensionSupport.Initialize()
         Assert.False(File.Exists(copy))
         ExtensionSupport.LoadExtensions()
         ' These are the same six DLLs the first test loads with all enabled, so the disabled
         ' Yahoo plug-in still counts among the extensions.
         Assert.Equal(6, ExtensionSupport.Extensions.Length)
      Finally
         main.Dispose()
         File.Delete(copy)
         ' Deleting the plug-in settings enables Yahoo again, and the reload gives later tests all
         ' six plug-ins.
         Registry.CurrentUser.DeleteSubKeyTree("Software\InstantCleaner Pro\Extensions", False)
         ExtensionSupport.LoadExtensions()
      End Try
   End Sub
End Class
