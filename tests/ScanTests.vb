Imports System.IO
Imports System.Linq
Imports Microsoft.Win32
Imports Xunit
Imports InstantCleanerPro.Scanner

''' <summary>
''' Scan Now, results, details, exclusions and erase through frmMain's own wizard, on traces made by
''' hand in the sandbox.
''' </summary>
Public Class ScanTests
   Implements IDisposable

   ''' <summary>
   ''' Registry keys that the constructor fills and Dispose deletes, both under HKEY_CURRENT_USER.
   ''' </summary>
   Private Const RunMRU As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\RunMRU"
   Private Const TypedURLs As String = "Software\Microsoft\Internet Explorer\TypedURLs"

   Private ReadOnly m_temp As String = Environment.GetEnvironmentVariable("TEMP")
   Private ReadOnly m_winTemp As String = Path.Combine(Environment.GetEnvironmentVariable("WINDIR"), "Temp")
   ''' <summary>
   ''' A file in the folder named by ICP_URLCACHE; the scan reports it under IE visited and erase
   ''' deletes it.
   ''' </summary>
   Private ReadOnly m_visited As String = Path.Combine(Environment.GetEnvironmentVariable("ICP_URLCACHE"), "t4-visited")
   ''' <summary>
   ''' A Firefox profile built by hand, holding the cookies, downloads, saved password and history
   ''' that the Firefox categories scan.
   ''' </summary>
   Private ReadOnly m_profile As String = Path.Combine(Environment.GetEnvironmentVariable("APPDATA"), "Mozilla", "Firefox", "Profiles", "t4.default")
   Private ReadOnly m_main As frmMain

   ''' <summary>
   ''' xUnit makes a new instance for each test and calls Dispose after it, so every test starts
   ''' from these same traces and a new main window.
   ''' </summary>
   Public Sub New()
      EnsureFirstStart()

      ' New Byte(n) holds n+1 bytes: 1536 here and 512 in each of the next two files, so the Temp
      ' row totals 2560 bytes, shown as 2.5 KB.
      File.WriteAllBytes(Path.Combine(m_temp, "t4-a.tmp"), New Byte(1535) {})
      File.WriteAllBytes(Path.Combine(m_temp, "t4-keep.tmp"), New Byte(511) {})
      File.WriteAllBytes(Path.Combine(Directory.CreateDirectory(Path.Combine(m_temp, "t4-dir")).FullName, "inner.txt"), New Byte(511) {})
      Directory.CreateDirectory(m_winTemp)
      ' These 100 bytes are the whole Windows Temp row.
      File.WriteAllBytes(Path.Combine(m_winTemp, "t4-win.log"), New Byte(99) {})
      ' This text is 36 bytes long, the size the IE visited row reports.
      File.WriteAllText(m_visited, "Visited: t4@http://visited.example/" & vbLf)
      Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(RunMRU)
         key.SetValue("a", "notepad\1")
         key.SetValue("b", "calc\1")
         ' MRUList holds the order and is not a trace: the scan finds only a and b, and erase
         ' leaves MRUList behind.
         key.SetValue("MRUList", "ba")
      End Using
      Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(TypedURLs)
         key.SetValue("url1", "http://typed.example/")
      End Using

      Directory.CreateDirectory(m_profile)
      File.WriteAllLines(Path.Combine(m_profile, "cookies.txt"), New String() {"# Netscape HTTP Cookie File",
         ".gone.example" & vbTab & "TRUE" & vbTab & "/" & vbTab & "FALSE" & vbTab & "0" & vbTab & "id" & vbTab & "1",
         ".keep.example" & vbTab & "TRUE" & vbTab & "/" & vbTab & "FALSE" & vbTab & "0" & vbTab & "id" & vbTab & "2"})
      File.WriteAllText(Path.Combine(m_profile, "downloads.rdf"),
         "<?xml version=""1.0""?>" & vbLf &
         "<RDF:RDF xmlns:NC=""http://home.netscape.com/NC-rdf#"" xmlns:RDF=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"">" & vbLf &
         "  <RDF:Seq RDF:about=""NC:DownloadsRoot""><RDF:li RDF:resource=""/home/u/setup.exe""/></RDF:Seq>" & vbLf &
         "  <RDF:Description RDF:about=""/home/u/setup.exe"" NC:Name=""setup.exe""/>" & vbLf &
         "</RDF:RDF>")
      ' A saved password whose record, the last, ends the file without a closing "." line.
      File.WriteAllLines(Path.Combine(m_profile, "signons.txt"), New String() {"#2c", ".", "https://gone.example:443", "user", "~u"})
      ' New=True creates places.sqlite; its two moz_places rows are the two Firefox history items.
      Dim conn As New Finisar.SQLite.SQLiteConnection("Data Source=" & Path.Combine(m_profile, "places.sqlite") & ";New=True;Version=3")
      conn.Open()
      For Each sql As String In New String() {"CREATE TABLE moz_places (id INTEGER PRIMARY KEY, url TEXT)",
            "INSERT INTO moz_places (url) VALUES ('https://one.example/')", "INSERT INTO moz_places (url) VALUES ('https://two.example/')"}
         Call New Finisar.SQLite.SQLiteCommand(sql, conn).ExecuteNonQuery()
      Next
      conn.Close()

      m_main = New frmMain()
      m_main.Show()
      ' Tests begin once the window shows its welcome page.
      WaitFor(Function() TypeOf m_main.wizard.Page Is AeroWizardWelcomePage)
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      m_main.Dispose()
      ' Exclusions are saved settings, so any exclusions a test set are cleared before the next
      ' test scans.
      ExclusionInfo.SetExclusionInformation(New ExclusionInfo() {})
      For Each name As String In New String() {"t4-a.tmp", "t4-keep.tmp"}
         File.Delete(Path.Combine(m_temp, name))
      Next
      File.Delete(Path.Combine(m_winTemp, "t4-win.log"))
      File.Delete(m_visited)
      ' t4-dir is gone after a test that erased it, hence the check; File.Delete needs none, since
      ' it does nothing for a missing file.
      If Directory.Exists(Path.Combine(m_temp, "t4-dir")) Then Directory.Delete(Path.Combine(m_temp, "t4-dir"), True)
      Directory.Delete(m_profile, True)
      Registry.CurrentUser.DeleteSubKeyTree(RunMRU, False)
      Registry.CurrentUser.DeleteSubKeyTree(TypedURLs, False)
   End Sub


   ''' <summary>Scan Now (unless the scan page shows) with only the named category boxes checked, then Next; waits for the results.</summary>
   Private Function Scan(ByVal ParamArray names As String()) As AeroWizardScanResultsPage
      ' A test may already be on the scan page, for example after Options returned to it; Clean
      ' Now is then not clicked again.
      If Not TypeOf m_main.wizard.Page Is AeroWizardScanPage Then Click(m_main.btnCleanNow)
      Dim page As AeroWizardScanPage = DirectCast(m_main.wizard.Page, AeroWizardScanPage)
      For Each cb As CheckBox In page.pnlSections.Controls.OfType(Of CheckBox)()
         ' Only boxes tagged with a category are set, each checked exactly when its name was
         ' passed; the panel's other boxes are left as they are.
         If TypeOf cb.Tag Is ItemCategory Then cb.Checked = names.Contains(cb.Name)
      Next
      ' Asserted so that a disabled Next fails here, not later as a wait for the results page that
      ' never ends.
      Assert.True(m_main.btnNext.Enabled)
      Click(m_main.btnNext)
      Assert.True(WaitFor(Function() TypeOf m_main.wizard.Page Is AeroWizardScanResultsPage))
      Return DirectCast(m_main.wizard.Page, AeroWizardScanResultsPage)
   End Function

   ''' <summary>The check box of a results row and the count and size beside it, e.g. "2 items, 2 KB".</summary>
   Private Shared Function Row(ByVal page As AeroWizardScanResultsPage, ByVal name As String) As String
      Dim cb As CheckBox = page.pnlItems.Controls.OfType(Of CheckBox)().Single(Function(c) c.Name = name)
      ' Joins the labels at the box's Top from left to right, e.g. "2 items" and "2 KB".
      Return String.Join(", ", page.pnlItems.Controls.OfType(Of Label)().Where(Function(l) l.Top = cb.Top).OrderBy(Function(l) l.Left).Select(Function(l) l.Text))
   End Function

   <Fact>
   Public Sub ScanListsEachTraceUnderItsCategoryWithCountAndSize()
      Dim page As AeroWizardScanResultsPage = Scan("cbTemp", "cbWindowsTemp", "cbRun", "cbIEAddressBar", "cbIEVisited", "cbFFCookies", "cbFFHistory", "cbFFDownloads", "cbPaint")

      ' Three items: the two files and t4-dir, whose one 512-byte file adds to the size.
      Assert.Equal("3 items, 2.5 KB", Row(page, "cbTemp"))
      Assert.Equal("1 item, 100 bytes", Row(page, "cbWindowsTemp"))
      ' The values a and b; registry entries count no bytes.
      Assert.Equal("2 items, 0 bytes", Row(page, "cbRun"))
      Assert.Equal("1 item, 0 bytes", Row(page, "cbIEAddressBar"))
      ' The visited URL and the history store (CUrlHistory) as a whole.
      Assert.Equal("2 items, 36 bytes", Row(page, "cbIEVisited"))
      ' One item per cookie line; the header line is not one.
      Assert.Equal("2 items, 0 bytes", Row(page, "cbFFCookies"))
      Assert.Equal("2 items, 0 bytes", Row(page, "cbFFHistory"))
      Assert.Equal("1 item, 0 bytes", Row(page, "cbFFDownloads"))
      ' Paint found nothing: its section shows as a plain caption with "No items found".
      Dim labels As String() = page.pnlItems.Controls.OfType(Of Label)().Select(Function(l) l.Text).ToArray()
      Assert.Contains("&Applications", labels)
      ' Paint is the only checked category that finds nothing, so exactly one "No items found"
      ' caption shows.
      Assert.Equal(1, labels.Count(Function(t) t = "No items found"))
      ' A category with no finds gets no box on the results page, and Next still stays enabled.
      Assert.DoesNotContain(page.pnlItems.Controls.OfType(Of CheckBox)(), Function(c) c.Name = "cbPaint")
      Assert.True(m_main.btnNext.Enabled)
   End Sub

   <Fact>
   Public Sub DetailsListTheTracesAndUncheckingOneLeavesItOut()
      Dim page As AeroWizardScanResultsPage = Scan("cbTemp", "cbRun")
      ' The first item of the category box's context menu opens the details page.
      page.pnlItems.Controls.OfType(Of CheckBox)().Single(Function(c) c.Name = "cbTemp").ContextMenu.MenuItems(0).PerformClick()

      Dim details As AeroWizardDetailsPage = Assert.IsType(Of AeroWizardDetailsPage)(m_main.wizard.Page)
      ' Name and size column, sorted so the assertion does not rest on the listing order.
      Dim rows As String() = details.lvItems.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & " " & i.SubItems(2).Text).OrderBy(Function(t) t).ToArray()
      Assert.Equal(New String() {"t4-a.tmp 1.5 KB", "t4-dir 512 bytes", "t4-keep.tmp 512 bytes"}, rows)
      details.lvItems.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "t4-keep.tmp").Checked = False

      Click(m_main.btnBack)
      Assert.Same(page, m_main.wizard.Page)
      ' Unchecking t4-keep.tmp leaves 1536 + 512 = 2048 bytes, shown as 2 KB, and Back returns to
      ' the same results page object.
      Assert.Equal("2 items, 2 KB", Row(page, "cbTemp"))
      ' Categories other than the edited one keep their counts.
      Assert.Equal("2 items, 0 bytes", Row(page, "cbRun"))
   End Sub

   <Fact>
   Public Sub AnExclusionMadeInOptionsKeepsItsMatches()
      Click(m_main.btnOptions)
      Dim options As AeroWizardOptionsPage = Assert.IsType(Of AeroWizardOptionsPage)(m_main.wizard.Page)
      Dim excl As AeroWizardScanExclusionsControl = options.pnlExclusions
      ' The exclusions panel is toggled only when it is collapsed, since Toggle would otherwise
      ' close it.
      If Not options.awspExcl.ContentVisible Then options.awspExcl.Toggle()
      excl.lvExclusions.Items(excl.lvExclusions.Items.Count - 1).Selected = True
      excl.rbFile.Checked = True
      excl.cmbCondition.SelectedItem = "if contains"
      ' Upper case on purpose: the match ignores case, so t4-keep.tmp is kept.
      excl.tbCondition.Text = "KEEP"
      excl.btnApply.PerformClick()
      ' Next on Options saves and returns to the page Options was opened from, here the welcome
      ' page.
      Click(m_main.btnNext)
      Assert.IsType(Of AeroWizardWelcomePage)(m_main.wizard.Page)

      Dim page As AeroWizardScanResultsPage = Scan("cbTemp")
      ' 1536 + 512 bytes without t4-keep.tmp, which is left out of the count but still listed,
      ' unchecked, in the details.
      Assert.Equal("2 items, 2 KB", Row(page, "cbTemp"))
      page.pnlItems.Controls.OfType(Of CheckBox)().Single(Function(c) c.Name = "cbTemp").ContextMenu.MenuItems(0).PerformClick()
      Dim details As AeroWizardDetailsPage = DirectCast(m_main.wizard.Page, AeroWizardDetailsPage)
      Assert.False(details.lvItems.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "t4-keep.tmp").Checked)
   End Sub

   <Fact>
   Public Sub EraseRemovesExactlyTheCheckedTracesThatNoExclusionKeeps()
      ' Condition 1 is "if contains": the File exclusion keeps t4-keep.tmp and the Cookie
      ' exclusion keeps the .keep.example line.
      ExclusionInfo.SetExclusionInformation(New ExclusionInfo() {
         New ExclusionInfo With {.Category = ExclusionType.File, .Condition = 1, .ConditionValue = "keep"},
         New ExclusionInfo With {.Category = ExclusionType.Cookie, .Condition = 1, .ConditionValue = "keep.example"}})
      Dim page As AeroWizardScanResultsPage = Scan("cbTemp", "cbWindowsTemp", "cbRun", "cbIEAddressBar", "cbIEVisited", "cbFFCookies", "cbFFHistory", "cbFFDownloads", "cbFFPasswords")
      ' The address bar history is left out on the results page.
      page.pnlItems.Controls.OfType(Of CheckBox)().Single(Function(c) c.Name = "cbIEAddressBar").Checked = False
      ' Read before the erase, which uses one of the trial's cleans.
      Dim cleans As Integer = Settings.CleansRemaining

      ' Erase asks for confirmation; the user says Yes.
      Dim confirm As New Timer With {.Interval = 100}
      ' Click returns only after the erase is confirmed, so a timer running meanwhile presses Yes
      ' on any open confirmation dialog.
      AddHandler confirm.Tick, Sub()
                                  ' ToArray copies the open forms first, because pressing Yes
                                  ' closes a dialog and so changes Application.OpenForms.
                                  For Each dialog As AeroWizardScanPageConfimationDialog In Application.OpenForms.OfType(Of AeroWizardScanPageConfimationDialog)().ToArray()
                                     dialog.btnYes.PerformClick()
                                  Next
                               End Sub
      confirm.Start()
      Click(m_main.btnNext)
      confirm.Stop()
      Assert.True(WaitFor(Function() TypeOf m_main.wizard.Page Is AeroWizardFinishPage))

      Assert.Equal("The selected items have been erased successfully.", DirectCast(m_main.wizard.Page, AeroWizardFinishPage).lblContent.Text)
      Assert.Equal(cleans - 1, Settings.CleansRemaining)
      Assert.False(File.Exists(Path.Combine(m_temp, "t4-a.tmp")))
      Assert.False(Directory.Exists(Path.Combine(m_temp, "t4-dir")))
      Assert.True(File.Exists(Path.Combine(m_temp, "t4-keep.tmp")))
      Assert.False(File.Exists(Path.Combine(m_winTemp, "t4-win.log")))
      ' The IE visited file is deleted as a whole.
      Assert.False(File.Exists(m_visited))
      Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RunMRU)
         ' a and b are gone; MRUList is not a trace and stays.
         Assert.Equal(New String() {"MRUList"}, key.GetValueNames())
      End Using
      Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(TypedURLs)
         ' url1 stays because its category was unchecked on the results page.
         Assert.Equal(New String() {"url1"}, key.GetValueNames())
      End Using
      ' The first field of each line: only the header and the excluded cookie remain.
      Assert.Equal(New String() {"# Netscape HTTP Cookie File", ".keep.example"}, File.ReadAllLines(Path.Combine(m_profile, "cookies.txt")).Select(Function(l) l.Split(ControlChars.Tab)(0)).ToArray())
      Assert.Equal(0, SQLiteHelper.Select(Path.Combine(m_profile, "places.sqlite"), "moz_places", "id").Rows.Count)
      Assert.DoesNotContain("setup.exe", File.ReadAllText(Path.Combine(m_profile, "downloads.rdf")))
      ' Only the header line is left; the record that lacks a closing "." is erased too.
      Assert.Equal(New String() {"#2c"}, File.ReadAllLines(Path.Combine(m_profile, "signons.txt")))
   End Sub

   <Fact>
   Public Sub ThePagesThatOptionsGoesBackToScanAndEraseThroughTheReloadedPlugins()
      Dim google As String = Path.Combine(Environment.GetEnvironmentVariable("AppData"), "Google", "Local Search History", "google%2Eweb.w")
      Directory.CreateDirectory(Path.GetDirectoryName(google))
      File.WriteAllBytes(google, Text.Encoding.Unicode.GetBytes("one" & vbLf & "two"))
      Dim confirmation As Integer = Settings.ReadInteger(Settings.ShowConfirmationDialog)
      ' 2 turns the confirmation off, so Next on the results page erases at once.
      Settings.WriteInteger(Settings.ShowConfirmationDialog, 2)
      Try
         ' Options > Next reloads the plug-ins, then goes back to the page Options was opened from.
         Click(m_main.btnCleanNow)
         Click(m_main.btnOptions)
         Click(m_main.btnNext)
         Assert.IsType(Of AeroWizardScanPage)(m_main.wizard.Page)
         ' The Google file written above gives two items through the reloaded plug-in's category.
         Dim page As AeroWizardScanResultsPage = Scan("cbToolbarGoogle")
         Assert.StartsWith("2 items", Row(page, "cbToolbarGoogle"))

         Click(m_main.btnOptions)
         Click(m_main.btnNext)
         ' Options opened from the results page returns to that same page object, whose Next then
         ' erases.
         Assert.Same(page, m_main.wizard.Page)
         Click(m_main.btnNext)
         Assert.True(WaitFor(Function() TypeOf m_main.wizard.Page Is AeroWizardFinishPage))
         ' Erasing both entries leaves the file empty rather than deleting it.
         Assert.Equal(0, New FileInfo(google).Length)
      Finally
         ' The confirmation setting and the Google folder are restored even if an assertion fails.
         Settings.WriteInteger(Settings.ShowConfirmationDialog, confirmation)
         Directory.Delete(Path.Combine(Environment.GetEnvironmentVariable("AppData"), "Google"), True)
      End Try
   End Sub

   <Fact>
   Public Sub TheCleanHotkeyErasesTheRememberedCategoriesByItself()
      ' Only cbTemp is remembered, so the hotkey clean covers Temp and leaves Windows Temp alone.
      Settings.WriteString(Settings.RememberScanPrefs, "cbTemp")
      Dim cleans As Integer = Settings.CleansRemaining

      ' WM_HOTKEY with the id of the global "Clean" hotkey, as Windows sends it.
      Dim hotkey As Message = Message.Create(m_main.Handle, 786, New IntPtr(4098), IntPtr.Zero)
      ' WndProc is not public, so it is called through reflection, as the message loop would call
      ' it.
      GetType(frmMain).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(m_main, New Object() {hotkey})

      ' The clean runs as an automated wizard; once it stops, the window is back on the welcome
      ' page.
      Assert.True(WaitFor(Function() Not m_main.wizard.IsAutomated))
      Assert.IsType(Of AeroWizardWelcomePage)(m_main.wizard.Page)
      Assert.Equal(cleans - 1, Settings.CleansRemaining)
      ' This test sets no exclusion, so even t4-keep.tmp is erased.
      Assert.False(File.Exists(Path.Combine(m_temp, "t4-keep.tmp")))
      Assert.True(File.Exists(Path.Combine(m_winTemp, "t4-win.log")))
   End Sub

   <Fact>
   Public Sub WithTheTrialsCleansUsedUpNextShowsThePurchasePanelAndErasesNothing()
      Try
         ' Each erase uses one of the trial's cleans.
         Do While Settings.CleansRemaining > 0
            ' An empty deletion run uses up a clean without erasing anything.
            m_main.wizard.Page = New AeroWizardDeletionProgressPage(New BasicItemList, False)
            Assert.True(WaitFor(Function() TypeOf m_main.wizard.Page Is AeroWizardFinishPage))
         Loop
         ' Without the confirmation, so a trial that went on would erase at once.
         Settings.WriteInteger(Settings.ShowConfirmationDialog, 2)
         Dim page As AeroWizardScanResultsPage = Scan("cbTemp")
         Click(m_main.btnNext)
         ' With no cleans left, Next keeps the results page and shows its info panel instead of
         ' erasing.
         Assert.Same(page, m_main.wizard.Page)
         Assert.True(page.pnlInfo.Visible)
         Assert.True(File.Exists(Path.Combine(m_temp, "t4-a.tmp")))
      Finally
         ' A new trial for the later tests, once the window whose pages read the trial is gone.
         m_main.Dispose()
         NewMachine()
         EnsureFirstStart()
      End Try
   End Sub

   <Fact>
   Public Sub AnExclusionKeepsTheItemsOfItsKindThatMeetItsCondition()
      ExclusionInfo.SetExclusionInformation(New ExclusionInfo() {
         New ExclusionInfo With {.Category = ExclusionType.Reg, .Condition = 0},
         New ExclusionInfo With {.Category = ExclusionType.Web, .Condition = 1, .ConditionValue = "https://KEEP.example"}})
      Dim list As New BasicItemList
      ' "all" registry entries; "if contains", ignoring case, a value with a colon; a file, which neither is for.
      list.Add(New RegistryItem("notepad", "HKEY_CURRENT_USER\" & RunMRU, "a", ItemCategories.Run))
      list.Add(New FireFoxHistorySQLItem("1", "https://keep.example/page", Path.Combine(m_profile, "places.sqlite"), ItemCategories.FireFoxHistory))
      list.Add(New FireFoxHistorySQLItem("2", "https://two.example/", Path.Combine(m_profile, "places.sqlite"), ItemCategories.FireFoxHistory))
      list.Add(New FileItem(Path.Combine(m_temp, "t4-keep.tmp"), ItemCategories.Temp))
      Assert.Equal(New Boolean() {True, True, False, False}, list.Select(Function(i) i.Excluded).ToArray())
   End Sub
End Class
