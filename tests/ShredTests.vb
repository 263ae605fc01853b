Imports System.IO
Imports Microsoft.Win32
Imports Xunit
Imports InstantCleanerPro.Scanner
Imports InstantCleanerPro.Shredding

''' <summary>
''' Shredding, the shred queue, /SHRED, the recycle bin, the IE URL cache, the shutdown countdown
''' and the free-space wiper, through the program's own classes and the Windows stand-in.
''' </summary>
Public Class ShredTests
   Implements IDisposable

   ''' <summary>
   ''' Each instance gets a folder under HOME named with a fresh GUID, so tests never share files
   ''' and Dispose can drop the whole tree at once.
   ''' </summary>
   Private ReadOnly m_folder As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "shred-" & Guid.NewGuid().ToString("N"))

   ''' <summary>
   ''' EnsureFirstStart comes first because pages that read the trial before it is recorded would
   ''' find no dates and end it; the folder is then made empty for NewFile.
   ''' </summary>
   Public Sub New()
      EnsureFirstStart()
      Directory.CreateDirectory(m_folder)
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      ' The recursive delete also takes the hard-link folder and nested subfolders; the Exists
      ' check covers a folder that is already gone.
      If Directory.Exists(m_folder) Then Directory.Delete(m_folder, True)
   End Sub

   ''' <summary>
   ''' Missing parent folders of a relative name such as folder/sub/c.bin are created first; the
   ''' 0xAB fill differs from the zeros of a Normal pass, so an overwrite is visible.
   ''' </summary>
   Private Function NewFile(ByVal name As String, ByVal length As Integer) As String
      Dim fileName As String = Path.Combine(m_folder, name)
      Directory.CreateDirectory(Path.GetDirectoryName(fileName))
      File.WriteAllBytes(fileName, Enumerable.Repeat(CByte(&HAB), length).ToArray())
      Return fileName
   End Function

   <Fact>
   Public Sub TaskPageShredsFilesAndAFolderWithTheMethodOfTheOptions()
      ' Shredding from the task page needs a live trial; the message names that cause instead of a
      ' later, vaguer failure.
      Assert.True(Settings.CanTry, "The trial has ended in this sandbox.")
      Dim a As String = NewFile("a.doc", 100000)
      Dim b As String = NewFile("b.txt", 70000)
      Dim folder As String = Path.Combine(m_folder, "folder")
      NewFile(Path.Combine("folder", "sub", "c.bin"), 80000)
      ' The method is saved here and restored in Finally, so the NSA choice does not carry into
      ' later tests.
      Dim oldMethod As Integer = Settings.ShredderMethod
      Settings.ShredderMethod = ShredderType.NSA
      Dim frm As New frmMain
      Try
         frm.Show()
         ' Welcome page forward to the task page, its Shred button to the shred welcome page; the
         ' shared list set next is read on the step to the details page, which lists the two files
         ' and the folder as three rows.
         frm.wizard.GoForward()
         DirectCast(frm.wizard.Page, AeroWizardTaskPage).btnShred.PerformClick()
         Assert.IsType(Of AeroWizardWelcomeShredPage)(frm.wizard.Page)
         InterProcessHelper.SetSelectedFiles(New String() {a, b, folder})
         frm.wizard.GoForward()
         Assert.Equal(3, DirectCast(frm.wizard.Page, AeroWizardShredDetailsPage).lvItems.Items.Count)

         ' A listed file deleted by other means before Next is left out; the others are shredded.
         File.Delete(b)
         ' With b gone, only a and the folder are shredded, and the run must still reach the
         ' finish page.
         frm.wizard.GoForward()
         Dim progress As AeroWizardDeletionProgressPage = DirectCast(frm.wizard.Page, AeroWizardDeletionProgressPage)
         Dim texts As New List(Of String)
         ' Every label change is recorded so intermediate progress can be checked once the run is
         ' over; WaitFor pumps messages for up to 60 seconds meanwhile.
         AddHandler progress.lblProgress.TextChanged, Sub() texts.Add(progress.lblProgress.Text)
         Assert.True(WaitFor(Function() TypeOf frm.wizard.Page Is AeroWizardFinishPage, 60))

         ' NSA runs seven passes, so this text can only appear during the last one.
         Assert.Contains("Erasing file... Pass 7 of 7: 66%...", texts)
         Assert.Equal("The task has been completed", frm.wizard.Page.Title)
         Assert.False(File.Exists(a) OrElse File.Exists(b) OrElse Directory.Exists(folder))
         ' The nested sub folder and c.bin are gone too, leaving the test folder with no entries
         ' at all.
         Assert.Empty(Directory.GetFileSystemEntries(m_folder))

         ' Back lists the shredded paths again; with none of them left, Next stays and takes no clean.
         Dim cleans As Integer = Settings.CleansRemaining
         ' Click fails unless Back is shown and enabled, as a user would need.
         Click(frm.btnBack)
         Dim details As AeroWizardShredDetailsPage = Assert.IsType(Of AeroWizardShredDetailsPage)(frm.wizard.Page)
         Click(frm.btnNext)
         ' Nothing is left to shred, so the wizard keeps the same page instance instead of
         ' starting a run.
         Assert.Same(details, frm.wizard.Page)
         Assert.Empty(details.lvItems.Items)
         Assert.False(frm.btnNext.Visible AndAlso frm.btnNext.Enabled)
         ' An unchanged count shows that an empty run uses up no clean of the trial.
         Assert.Equal(cleans, Settings.CleansRemaining)
      Finally
         frm.Dispose()
         Settings.ShredderMethod = oldMethod
      End Try
   End Sub

   ''' <summary>
   ''' A hard link keeps the shredded data readable, so the passes' bytes can be checked; the
   ''' renames are seen by a watcher of the file's folder.
   ''' </summary>
   <Theory>
   <InlineData(ShredderType.Normal, "Erasing file... 100%...")>
   <InlineData(ShredderType.DoD5520, "Erasing file... Pass 3 of 3: 100%...")>
   <InlineData(ShredderType.NSA, "Erasing file... Pass 7 of 7: 100%...")>
   <InlineData(ShredderType.Gutmann, "Erasing file... Pass 35 of 35: 100%...")>
   Public Sub EachMethodOverwritesInPlaceWithItsPassesThenRenamesTheFileInItsFolder(ByVal kind As Integer, ByVal lastProgress As String)
      ' 65536 bytes are enough for the last random pass to yield well over 200 distinct byte
      ' values.
      Dim fileName As String = NewFile("ab.dat", 65536)
      Dim link As String = Path.Combine(m_folder, "link", "ab.dat")
      Directory.CreateDirectory(Path.GetDirectoryName(link))
      ' WaitForExit matters: the link must exist before SecureDelete removes the file's only other
      ' name, or the data could not be read back.
      Process.Start("ln", """" & fileName & """ """ & link & """").WaitForExit()
      ' The assertions below rely on SecureDelete reporting to this page's label, which is why its
      ' texts are recorded.
      Dim page As New AeroWizardDeletionProgressPage(New BasicItemList, True)
      Dim texts As New List(Of String)
      AddHandler page.lblProgress.TextChanged, Sub() texts.Add(page.lblProgress.Text)
      Dim renames As New Concurrent.ConcurrentQueue(Of String)
      Using watcher As New FileSystemWatcher(m_folder)
         ' Watcher events arrive on other threads, hence the concurrent queue; Created is recorded
         ' too, so the name counts whichever event carries it.
         AddHandler watcher.Renamed, Sub(sender, e) renames.Enqueue(e.Name)
         AddHandler watcher.Created, Sub(sender, e) renames.Enqueue(e.Name)
         watcher.EnableRaisingEvents = True

         ' The InlineData value arrives as Integer and is cast back to the enum.
         Shredder.SecureDelete(fileName, CType(kind, ShredderType))

         Assert.False(File.Exists(fileName))
         Assert.Equal(lastProgress, texts.Last())
         Dim data As Byte() = File.ReadAllBytes(link)
         ' The length is unchanged, so the passes overwrote the data in place rather than
         ' truncating it.
         Assert.Equal(65536, data.Length)
         If kind = ShredderType.Normal Then
            ' Normal's single pass writes zeros over every original 0xAB byte.
            Assert.All(data, Sub(x) Assert.Equal(0, x))
         Else
            ' The last pass of the others is random.
            Assert.True(data.Distinct().Count() > 200)
         End If
         ' Up to 5 seconds are allowed for the watcher; on failure the message lists every name it
         ' saw.
         Assert.True(WaitFor(Function() renames.Contains("ZZ.ZZZ"), 5), String.Join(", ", renames))
      End Using
      ' The page is disposed only after the watcher, once its label is no longer written.
      page.Dispose()
   End Sub

   <Fact>
   Public Sub ALockedFileIsQueuedAndABackgroundStartShredsIt()
      Dim locked As String = NewFile("locked.txt", 1000)
      ' FileShare.None keeps SecureDelete from opening the file while this stream is held.
      Using holder As New FileStream(locked, FileMode.Open, FileAccess.Read, FileShare.None)
         Shredder.AlertDeleting()
         Shredder.SecureDelete(locked, ShredderType.DoD5520)
         ' The open file cannot be erased, so it is counted as queued and is still there after the
         ' stream closes.
         Assert.Equal(1, Shredder.FilesQueued)
      End Using
      Assert.True(File.Exists(locked))
      Using queue As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\InstantCleaner Pro\Queue")
         ' The queue keeps each file's full path as a value name with the value 1.
         Assert.Equal("1", queue.GetValue(locked))
      End Using

      ' isBackground together with ShowDialogEx(True, False) imitates a background start, which
      ' must shred the queued file and empty the queue; Finally resets the flag.
      Program.isBackground = True
      Dim frm As New frmMain
      Try
         frm.ShowDialogEx(True, False)
         Assert.False(File.Exists(locked))
         Using queue As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\InstantCleaner Pro\Queue")
            Assert.Empty(queue.GetValueNames())
         End Using
      Finally
         frm.Dispose()
         Program.isBackground = False
      End Try
   End Sub

   <Fact>
   Public Sub ShredStartOpensTheShredPagesWithItsFiles()
      Dim a As String = NewFile("a.txt", 10)
      Dim b As String = NewFile("b b.txt", 10)
      Dim c As String = NewFile("c.txt", 10)
      ' True means this is the only instance; the paths after /SHRED become the list the page
      ' shows.
      Assert.True(Program.EnsureSingleInstance(New String() {"/SHRED", a, b}))
      ' This first mutex is kept so it can be released and disposed in Finally, after the one the
      ' second start leaves in PingMutex is disposed.
      Dim running As Threading.Mutex = InterProcessHelper.PingMutex
      Dim frm As New frmMain
      Try
         frm.ShowDialogEx(False, True)
         Assert.True(WaitFor(Function() TypeOf frm.wizard.Page Is AeroWizardWelcomeShredPage))
         frm.wizard.GoForward()
         Dim details As AeroWizardShredDetailsPage = DirectCast(frm.wizard.Page, AeroWizardShredDetailsPage)
         ' b b.txt checks that a path containing a space stays a single entry.
         Assert.Equal(New String() {a, b}, details.lvItems.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))

         ' A second start hands its files to the running copy and goes away; the running copy
         ' adds them to the page it shows (WM_STARTERASEPRCSS).
         Assert.False(Program.EnsureSingleInstance(New String() {"/SHRED", c}))
         InterProcessHelper.PingMutex.Dispose()
         ' The running window adds c to the details page it already shows rather than building a
         ' new one.
         frm.ShowShreddingPages()
         Assert.Same(details, frm.wizard.Page)
         Assert.Equal(New String() {a, b, c}, details.lvItems.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
      Finally
         frm.Dispose()
         running.ReleaseMutex()
         running.Dispose()
      End Try
   End Sub

   <Fact>
   Public Sub AShredListLargerThanTheSharedViewKeepsTheFilesThatFit()
      ' 4 + 2 * 200 bytes a file: 10 of them fit in the 4096-byte view after its 4-byte count.
      Dim files As String() = Enumerable.Range(0, 40).Select(Function(i) i.ToString("D3") & New String("x"c, 197)).ToArray()
      Try
         InterProcessHelper.SetSelectedFiles(files)
         ' Only the first ten names, in order, come back; the rest are dropped without an error.
         Assert.Equal(files.Take(10), InterProcessHelper.GetSelectedFiles())
      Finally
         ' The list is emptied so later tests do not read these 40 names.
         InterProcessHelper.SetSelectedFiles(New String() {})
      End Try
   End Sub

   <Fact>
   Public Sub TheTrashIsOneRecycleBinItemAndErasingEmptiesIt()
      ' The trash uses the XDG layout: contents under files and a matching .trashinfo per
      ' top-level entry under info.
      Dim trash As String = Path.Combine(Environment.GetEnvironmentVariable("XDG_DATA_HOME"), "Trash")
      Directory.CreateDirectory(Path.Combine(trash, "files", "dir"))
      Directory.CreateDirectory(Path.Combine(trash, "info"))
      File.WriteAllBytes(Path.Combine(trash, "files", "a.txt"), New Byte(99) {})
      File.WriteAllBytes(Path.Combine(trash, "files", "dir", "b.txt"), New Byte(49) {})
      File.WriteAllText(Path.Combine(trash, "info", "a.txt.trashinfo"), "[Trash Info]" & vbLf & "Path=/a.txt" & vbLf)
      File.WriteAllText(Path.Combine(trash, "info", "dir.trashinfo"), "[Trash Info]" & vbLf & "Path=/dir" & vbLf)

      Dim list As New BasicItemList
      ItemHelper.GetRecycledItems(list)
      Dim bin As RecycleBinItem = DirectCast(Assert.Single(list), RecycleBinItem)
      ' a.txt and dir are the two top-level entries, while the size adds nested files: 100 + 50 =
      ' 150 bytes.
      Assert.Equal(2, bin.Items)
      Assert.Equal(150, bin.Size)

      bin.Delete()
      ' Erasing must clear the info entries as well as the contents.
      Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(trash, "files")))
      Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(trash, "info")))
   End Sub

   <Fact>
   Public Sub UrlCacheEntriesAreFoundByCategoryAndErasedOnesAreGone()
      ' ICP_URLCACHE names the folder the cache entries are read from.
      Dim cache As String = Environment.GetEnvironmentVariable("ICP_URLCACHE")
      Dim cookie As String = Path.Combine(cache, "c1.txt")
      Dim visited As String = Path.Combine(cache, "v1")
      Dim cached As String = Path.Combine(cache, "logo.png")
      File.WriteAllText(cookie, "Cookie:user@example.com/" & vbLf & "id=1" & vbLf)
      File.WriteAllText(visited, "Visited: user@http://example.com/a" & vbLf)
      File.WriteAllText(cached, "http://example.com/logo.png" & vbLf & "PNGDATA")
      Try
         Dim cookies As New BasicItemList, urls As New BasicItemList, files As New BasicItemList
         ' True, False asks for cookies, False, True for visited URLs, and False, False for cached
         ' files.
         ItemHelper.GetInternetExplorerCacheItems(cookies, True, False)
         ItemHelper.GetInternetExplorerCacheItems(urls, False, True)
         ItemHelper.GetInternetExplorerCacheItems(files, False, False)
         ' The cookie's Information is its host, without the user@ prefix and the trailing slash.
         Assert.Equal("example.com", Assert.Single(cookies).Information)
         Assert.Same(ItemCategories.InternetExplorerCookies, cookies(0).Category)
         Assert.Equal("http://example.com/a", Assert.Single(urls).Information)
         Assert.Same(ItemCategories.InternetExplorerVisitedURLs, urls(0).Category)
         Assert.Equal("http://example.com/logo.png", Assert.Single(files).Information)
         ' A cached entry's size is the length of the whole file, its URL line included.
         Assert.Equal(New FileInfo(cached).Length, files(0).Size)

         cookies(0).Delete()
         urls(0).Delete()
         Assert.False(File.Exists(cookie) OrElse File.Exists(visited))
         ' Deleting the cookie and the visited entry leaves the cached file alone.
         Assert.True(File.Exists(cached))
      Finally
         File.Delete(cookie)
         File.Delete(visited)
         File.Delete(cached)
      End Try
   End Sub

   <Fact>
   Public Sub ShutdownWhenCompletedEndsInTheCountdownWhoseShutdownIsOnlyRecorded()
      Assert.True(Settings.CanTry, "The trial has ended in this sandbox.")
      Dim log As String = Environment.GetEnvironmentVariable("ICP_SHUTDOWN_LOG")
      ' The log is deleted first so only this test's shutdown request can match.
      File.Delete(log)
      Dim list As New BasicItemList
      ' One Temp file gives the run something to delete so it can complete.
      list.Add(New FileItem(NewFile("trace.tmp", 10), ItemCategories.Temp))
      Dim frm As New frmMain
      Try
         frm.Show()
         Dim progress As New AeroWizardDeletionProgressPage(list, False)
         frm.wizard.Page = progress
         ' The check box must lie inside the page, where a user could reach it; the bounds are
         ' shown on failure.
         Assert.True(progress.ClientRectangle.Contains(progress.cbShutdown.Bounds), progress.cbShutdown.Bounds.ToString())
         progress.cbShutdown.Checked = True
         Assert.True(WaitFor(Function() Application.OpenForms.OfType(Of frmShuttingDown).Any()))
         Dim countdown As frmShuttingDown = Application.OpenForms.OfType(Of frmShuttingDown).Single()
         Assert.Contains("shut down in 30 seconds", countdown.lblInfo.Text)
         ' While the countdown runs, no deferred shutdown is queued yet.
         Assert.False(DeferredShutdown.IsShutdownQueued())

         countdown.btnShutdown.PerformClick()
         Assert.True(countdown.IsDisposed)
         ' The click closes the countdown, and the shutdown request is only written to the log.
         Assert.Contains("ExitWindowsEx flags=0x1", File.ReadAllText(log))
      Finally
         ' Resetting to the welcome page before Dispose takes the progress page out of the wizard;
         ' Clear drops any queued shutdown.
         frm.wizard.Reset(New AeroWizardWelcomePage)
         frm.Dispose()
         DeferredShutdown.Clear()
         File.Delete(log)
      End Try
   End Sub

   <Fact>
   Public Sub WipeFreeSpaceListsTheDrivesAndRefusesToFillThem()
      Dim page As New AeroWizardWipeFreeSpacePage
      ' A page built on its own lists one AeroWizardDrive per drive, and the root / must be among
      ' them.
      Dim drives As String() = page.pnlDrives.Controls.OfType(Of AeroWizardDrive).Select(Function(d) d.Drive).ToArray()
      Assert.Contains("/", drives)
      For Each drive As String In drives
         ' Every listed drive refuses the wipe with InvalidOperationException and leaves no
         ' ICPWIPE folder behind.
         Assert.Throws(Of InvalidOperationException)(Sub() FreeDiskSpaceWiper.WipeFreeSpace(drive))
         Assert.False(Directory.Exists(Path.Combine(drive, "ICPWIPE")))
      Next
      page.Dispose()
   End Sub
End Class
