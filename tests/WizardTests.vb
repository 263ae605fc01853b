Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' The main window's wizard as a user drives it: frmMain created and shown as the splash's
''' StartICPThread does, its buttons clicked; and the start options that change Windows' settings.
''' </summary>
Public Class WizardTests
   Implements IDisposable

   ''' <summary>
   ''' The per-user Windows Run key that RunValue reads, where the program's start-with-Windows
   ''' entry lives.
   ''' </summary>
   Private Const RunKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"
   ''' <summary>
   ''' xUnit builds a new instance for each test, so this snapshot of %TEMP% is taken just before
   ''' that test runs.
   ''' </summary>
   Private ReadOnly m_temp As String() = Directory.GetFiles(Path.GetTempPath())

   Public Sub New()
      EnsureFirstStart()
   End Sub

   ''' <summary>The program leaves its .reg imports and update checks in %TEMP%, where later tests' scans look.</summary>
   Public Sub Dispose() Implements IDisposable.Dispose
      ' Except keeps only names absent from the snapshot, so files that already existed survive
      ' and only those created during the test are deleted.
      For Each temp As String In Directory.GetFiles(Path.GetTempPath()).Except(m_temp)
         File.Delete(temp)
      Next
   End Sub

   <Fact>
   Public Sub HeaderButtonsAndHomeOpenTheirPagesAndBackReturnsAlongTheHistory()
      ' History built by the header clicks: Welcome, then Scan, Options, Update and Help, ending
      ' on the task page.
      Dim f As frmMain = StartMain()
      Try
         Click(f.btnCleanNow)
         Assert.IsType(Of AeroWizardScanPage)(f.wizard.Page)
         Click(f.btnOptions)
         Assert.IsType(Of AeroWizardOptionsPage)(f.wizard.Page)
         ' The check runs on the progress page, which is left out of the history; without a server
         ' the update page shows the error.
         Click(f.btnUpdates)
         ' Update is reached only after the progress page finishes, so the test polls for it
         ' instead of asserting once.
         Assert.True(WaitFor(Function() TypeOf f.wizard.Page Is AeroWizardUpdatePage))
         Click(f.btnAbout)
         Assert.IsType(Of AeroWizardHelpPage)(f.wizard.Page)
         Click(f.pbIcon)
         Dim home As AeroWizardTaskPage = Assert.IsType(Of AeroWizardTaskPage)(f.wizard.Page)

         ' The home page's doors, each one Back to home.
         For Each door As KeyValuePair(Of Button, Type) In {New KeyValuePair(Of Button, Type)(home.btnScan, GetType(AeroWizardScanPage)),
                                                           New KeyValuePair(Of Button, Type)(home.btnShred, GetType(AeroWizardWelcomeShredPage)),
                                                           New KeyValuePair(Of Button, Type)(home.btnWipe, GetType(AeroWizardWipeFreeSpacePage))}
            ' Each door and its Back must leave the history as it was, or the five Backs below
            ' would meet a different sequence.
            Click(door.Key)
            Assert.IsType(door.Value, f.wizard.Page)
            Click(f.btnBack)
            Assert.Same(home, f.wizard.Page)
         Next

         ' Walks the history in reverse: from home, Back gives Help, Update, Options, Scan and
         ' finally Welcome, the first page.
         For Each expected As Type In {GetType(AeroWizardHelpPage), GetType(AeroWizardUpdatePage), GetType(AeroWizardOptionsPage), GetType(AeroWizardScanPage), GetType(AeroWizardWelcomePage)}
            Click(f.btnBack)
            Assert.IsType(expected, f.wizard.Page)
         Next
         ' On Welcome the history is empty, so Back is disabled.
         Assert.False(f.btnBack.Enabled)
      Finally
         f.Dispose()
      End Try
   End Sub

   <Fact>
   Public Sub OptionsSavedByNextShowTheSavedValuesWhenReopened()
      Dim f As frmMain = StartMain()
      Try
         Click(f.btnCleanNow)
         Click(f.btnOptions)
         Dim page As AeroWizardOptionsPage = Assert.IsType(Of AeroWizardOptionsPage)(f.wizard.Page)
         ' The schedule section starts expanded, matching the True that Finally writes back to its
         ' preference.
         Assert.True(page.awspSched.ContentVisible)
         page.cbStart.Checked = True
         page.cbMinimize.Checked = False
         page.cbCheck.Checked = True
         page.cbAutoupdate.Checked = True
         page.cmbAutoupdate.SelectedIndex = 1
         page.cmbLog.SelectedIndex = 2
         ' The page is taller than the window: the hotkey box at the bottom of General scrolls into view.
         page.AutoScrollPosition = New Point(0, HotkeyBox(page).Top)
         Assert.True(page.ClientRectangle.Contains(HotkeyBox(page)))
         ' OnKeyDown is protected, so reflection calls it to type Ctrl+Shift+K into the box as a
         ' key press would.
         GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(page.tbGlobalKey, {New KeyEventArgs(Keys.Control Or Keys.Shift Or Keys.K)})
         Assert.Equal("Ctrl + Shift + K", page.tbGlobalKey.Text)
         ' Collapsing the section is saved as a preference, and the reopened page must still show
         ' it collapsed.
         Click(page.awspSched.pnlToggle.btnToggle)
         Assert.False(page.awspSched.ContentVisible)

         ' Saved, the wizard goes back to where Options was opened from, whose logos outlive the
         ' plug-ins' reload.
         Click(f.btnNext)
         Dim scan As AeroWizardScanPage = Assert.IsType(Of AeroWizardScanPage)(f.wizard.Page)
         ' A PictureBox with no image would throw here, so every logo must still have an image of
         ' non-zero width.
         Assert.All(scan.pnlSections.Controls.OfType(Of PictureBox), Sub(pb) Assert.True(pb.Image.Width > 0))

         Click(f.btnOptions)
         page = Assert.IsType(Of AeroWizardOptionsPage)(f.wizard.Page)
         Assert.True(page.cbStart.Checked)
         Assert.False(page.cbMinimize.Checked)
         Assert.True(page.cbCheck.Checked)
         Assert.True(page.cbAutoupdate.Checked)
         Assert.Equal(1, page.cmbAutoupdate.SelectedIndex)
         Assert.Equal(2, page.cmbLog.SelectedIndex)
         ' The hotkey comes back split into key and modifiers, and cbGlobalKey is expected ticked
         ' although the test never ticked it.
         Assert.Equal(Keys.K, page.tbGlobalKey.Hotkey)
         Assert.Equal(Keys.Control Or Keys.Shift, page.tbGlobalKey.HotkeyModifiers)
         Assert.True(page.cbGlobalKey.Checked)
         Assert.False(page.awspSched.ContentVisible)
         Assert.True(page.awspGeneral.ContentVisible)
      Finally
         ' Settings outlive this instance, so whether or not an assertion failed, fixed values are
         ' written back; {None, None} clears both key and modifiers.
         f.Dispose()
         Settings.StartWithWindows = False
         Settings.MinimizeToTray = True
         Settings.CheckBeforeScans = False
         Settings.AutoUpdate = False
         Settings.AutoUpdateMethod = 0
         Settings.LoggingMethod = 0
         Settings.GlobalHotkey = {Keys.None, Keys.None}
         Settings.WriteTernaryPreference("awspSched", True)
      End Try
   End Sub

   <Fact>
   Public Sub WelcomePageComesFirstAndNextShowsTheTaskPageUntilTheUserHidesIt()
      Dim f As frmMain = StartMain()
      Try
         Dim welcome As AeroWizardWelcomePage = Assert.IsType(Of AeroWizardWelcomePage)(f.wizard.Page)
         welcome.cbHide.Checked = True
         Click(f.btnNext)
         Assert.IsType(Of AeroWizardTaskPage)(f.wizard.Page)
         ' The first form goes away before the second starts, so the second can only see the
         ' hidden welcome page through the saved setting.
         f.Dispose()

         f = StartMain()
         Assert.IsType(Of AeroWizardTaskPage)(f.wizard.Page)
      Finally
         f.Dispose()
         ' Writing 1 makes later tests start on the welcome page again.
         Settings.WriteInteger("ShowWelcomePage", 1)
      End Try
   End Sub

   <Fact>
   Public Sub StartOptionsSWAndMinusSWWriteAndRemoveTheRunValue()
      Try
         ' Each lambda is the condition the started program is waited on; /SW must create the
         ' value and /-SW must remove it.
         StartProgramUntil("/SW", Function() RunValue() IsNot Nothing)
         Assert.Equal(Settings.ExecutablePath, RunValue())
         StartProgramUntil("/-SW", Function() RunValue() Is Nothing)
      Finally
         Settings.StartWithWindows = False
      End Try
   End Sub

   <Fact>
   Public Sub IntegrateExplorerImportsTheShredVerbWithRegeditAndRemovesIt()
      Try
         Settings.IntegrateExplorer = True
         Assert.True(Settings.IntegrateExplorer)
         For Each type As String In {"*", "Folder"}
            ' Both "*" (every file) and "Folder" get the same shred verb with its command subkey.
            Using verb As RegistryKey = Registry.ClassesRoot.OpenSubKey(type & "\shell\shred"), command As RegistryKey = verb.OpenSubKey("command")
               Assert.Equal("&Erase permanently...", verb.GetValue(""))
               ' For an executable at C:\x\a.exe the expected command is "C:\x\a.exe" /shred "%1",
               ' with the doubled quotes in the literal becoming single quotes.
               Assert.Equal("""" & Settings.ExecutablePathClean & """ /shred ""%1""", command.GetValue(""))
            End Using
         Next
      Finally
         Settings.IntegrateExplorer = False
      End Try
      ' Runs after Finally, so turning integration off must delete both verb keys.
      Assert.False(Settings.IntegrateExplorer)
      Assert.Null(Registry.ClassesRoot.OpenSubKey("*\shell\shred"))
      Assert.Null(Registry.ClassesRoot.OpenSubKey("Folder\shell\shred"))
   End Sub

   Private Shared Function HotkeyBox(ByVal page As AeroWizardOptionsPage) As Rectangle
      ' Converting through screen coordinates gives the box's rectangle relative to the page's
      ' visible client area, which already reflects the scroll offset.
      Return page.RectangleToClient(page.tbGlobalKey.RectangleToScreen(page.tbGlobalKey.ClientRectangle))
   End Function


   Private Shared Function RunValue() As Object
      Using run As RegistryKey = Registry.CurrentUser.OpenSubKey(RunKey)
         ' GetValue returns Nothing when the entry is absent, which the /-SW wait relies on.
         Return run.GetValue("InstantCleanerPro")
      End Using
   End Function
End Class
