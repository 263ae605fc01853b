Imports System.IO
Imports Microsoft.Win32
Imports Xunit

' The pages are Windows Forms controls driven from one message loop, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestSupport
   ''' <summary>Pumps the message loop until the condition holds; False when the time runs out.</summary>
   Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30) As Boolean
      Dim deadline As Date = Date.Now.AddSeconds(seconds)
      Do Until condition()
         If Date.Now > deadline Then Return False
         Application.DoEvents()
         Threading.Thread.Sleep(20)
      Loop
      Return True
   End Function

   ''' <summary>A user's click: only on a button that is shown and enabled.</summary>
   Public Sub Click(ByVal c As Control)
      Assert.True(c.Visible AndAlso c.Enabled, c.Name & " cannot be clicked")
      GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {EventArgs.Empty})
      Application.DoEvents()
   End Sub

   ''' <summary>Starts the built program with the arguments as a process of its own.</summary>
   Public Function StartProgram(ByVal args As String) As Process
      Dim exe As String = Path.Combine(Settings.ApplicationDirectory, "InstantCleanerPro.exe")
      Return Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & args) With {.UseShellExecute = False})
   End Function

   ''' <summary>Starts the built program with the arguments and ends it once done holds.</summary>
   Public Sub StartProgramUntil(ByVal args As String, ByVal done As Func(Of Boolean))
      Using program As Process = StartProgram(args)
         Try
            Assert.True(WaitFor(done), args)
         Finally
            program.Kill()
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Whether a first start recorded the trial: HasInstalledBefore, and the cleans, which it writes
   ''' after both dates (stored with an offset, never 0 once written). Mono writes a new key
   ''' (HasInstalledBefore's) at once but a changed one 3 s later, so a program ended at
   ''' HasInstalledBefore alone can leave a trial without its cleans. The raw values are read:
   ''' CanTry and DaysRemaining end a trial whose dates they miss. Both close their key each time:
   ''' Mono keeps the values of a key that stays open, and would not see the program's writes.
   ''' </summary>
   Public Function TrialRecorded() As Boolean
      Return Program.HasInstalledBefore AndAlso Settings.ReadInteger(Settings.CleansRemainingEntry) <> 0
   End Function

   ''' <summary>
   ''' A new machine: the program's keys are gone, so its next start records a new trial. Mono writes
   ''' a changed key 3 s after the change, so this waits first: a later write of this process's
   ''' values would bring the old trial back over the new one.
   ''' </summary>
   Public Sub NewMachine()
      Threading.Thread.Sleep(3500)
      Registry.CurrentUser.DeleteSubKeyTree("Software\InstantCleaner Pro", False)
      Registry.CurrentUser.DeleteSubKeyTree("Software\Classes\{2395B1D6-B846-4982-AA3E-16CB21C8ECF0}", False)
   End Sub

   ''' <summary>
   ''' frmMain shown as the splash's StartICPThread shows it. The tests dispose the window: its own
   ''' close ends the thread's message loop (Application.ExitThread), which later tests on this thread
   ''' still need.
   ''' </summary>
   Public Function StartMain() As frmMain
      ExtensionSupport.Initialize()
      Dim f As New frmMain
      f.ShowDialogEx(False, False)
      Assert.True(WaitFor(Function() f.wizard.Page IsNot Nothing))
      Return f
   End Function

   ''' <summary>
   ''' The tests begin behind the trial, which the program's first start records: each test class
   ''' calls this first, as a page that reads the trial before that start (About, a plug-in's scan
   ''' through CanTry) finds no dates and ends it.
   ''' </summary>
   Public Sub EnsureFirstStart()
      If Not TrialRecorded() Then StartProgramUntil("", AddressOf TrialRecorded)
   End Sub
End Module
