' Main window of the cleaner. It hosts a wizard whose pages do the scanning, shredding, updating
' and options work, and it routes buttons, tray menu items, hotkeys and window messages to those
' pages. SettingsUpdated applies the settings: it arms one-shot timers for the weekly scheduled
' scan and the auto update, starts a browser-watching thread, registers two global hotkeys and
' reloads extensions. The timer callbacks run off the UI thread and reach the wizard through
' Invoke. Closing is steered by m_bClose: unless it is set, minimize-to-tray turns a close into a
' minimize, and session-end messages can put shutdown off until the current page finishes.
Option Strict On
Option Explicit On 
Option Infer On

Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO

Imports InstantCleanerPro.Scanner
Imports InstantCleanerPro.Shredding
Imports InstantCleanerPro.Framework

Partial Class frmMain

    ''' <summary>
    ''' Set in the constructor before InitializeComponent, so shared access to the form already
    ''' works while its controls are being built.
    ''' </summary>
    Public Shared s_frmInstance As frmMain = Nothing

    Public Sub New()
        Application.EnableVisualStyles()

        s_frmInstance = Me
        InitializeComponent()

        ' The form paints itself double-buffered and repaints fully on resize, which suits the
        ' frameless window drawn through BorderHelper in WndProc.
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        ' The suffix is added before OnFormLoaded copies Text into the tray icon tooltip, so the
        ' tooltip carries it too.
        Text = Text & " Trial"
        Helper.SetAccessible(Me)
        ' Positions the header buttons once by hand, because SizeChanged on the header may not
        ' fire before the form is first shown.
        OnHeaderResized(Me, EventArgs.Empty)
        Application.EnableVisualStyles()

    End Sub

    Friend Shared m_hTheme As IntPtr

    ''' <summary>
    ''' Set in OnActivated and OnDeactivate to whether the form holds focus; UpdateUI is called
    ''' after each change.
    ''' </summary>
    Private m_lastActiveState As Boolean = False

    Private m_clrActive As Color = Color.White
    Private m_clrInactive As Color = Color.White
    Private m_clrTransparent As Color = Color.FromArgb(0)
    Private m_clrBackground As Color = Color.FromArgb(240, 240, 240)

    Public Sub UpdateUI(ByVal dwmChange As Boolean, Optional ByVal themeChange As Boolean = False)
    End Sub

    ''' <summary>
    ''' When True, OnFormClosing lets the close go through even with minimize-to-tray on. It is set
    ''' by RequestedClose with force and by the session-end messages.
    ''' </summary>
    Private m_bClose As Boolean = False
    ''' <summary>
    ''' Becomes True in OnFormLoaded. Until then shredding requests are only flagged, and
    ''' OnSizeChanged does not hide the window.
    ''' </summary>
    Private m_fLoaded As Boolean = False
    ''' <summary>
    ''' Holds a shredding request made before load; OnFormLoaded then opens the shred welcome page.
    ''' </summary>
    Private m_fShredding As Boolean = False
    ''' <summary>
    ''' Set by a background start, so the first show request in WndProc gives the never-shown window
    ''' a usable size.
    ''' </summary>
    Private m_fFirst As Boolean = False
    Private m_thread As Thread = Nothing

    Public Delegate Sub ParameterlessSubDelegate()

    ''' <summary>
    ''' Timer callbacks run on a thread-pool thread, so the call re-enters itself on the UI thread
    ''' through Invoke before it touches the wizard. Marking the wizard automated makes
    ''' OnWizardPageChanged return to the welcome page once the task finishes.
    ''' </summary>
    Private Sub StartScheduledScan()
        If Me.InvokeRequired Then
            Dim d As New ParameterlessSubDelegate(AddressOf StartScheduledScan)
            Me.Invoke(d)
        Else
            wizard.IsAutomated = True

            wizard.Page = New AeroWizardScanPage
        End If
    End Sub

    ''' <summary>
    ''' Same marshalling pattern as StartScheduledScan, but it opens the update page.
    ''' </summary>
    Private Sub StartAutoUpdate()
        If Me.InvokeRequired Then
            Dim d As New ParameterlessSubDelegate(AddressOf StartAutoUpdate)
            Me.Invoke(d)
        Else
            wizard.IsAutomated = True

            wizard.Page = New AeroWizardUpdateProgressPage
        End If
    End Sub

    ''' <summary>
    ''' Set to Settings.AutoShutdown by a scheduled scan and cleared by a hotkey clean.
    ''' OnWizardPageChanged reads it to decide whether to show the shutdown window on the finish
    ''' page.
    ''' </summary>
    Private m_fShutdown As Boolean = False


#Region "Timers"

    Private m_tmrScan As Threading.Timer
    Private m_tmrUpdate As Threading.Timer

    ''' <summary>
    ''' Always disposes the old timer first, so calling it again re-arms rather than stacking
    ''' timers; with disposing True it only stops the timer.
    ''' </summary>
    Private Sub UpdateScanTimer(ByVal disposing As Boolean)
        If m_tmrScan IsNot Nothing Then
            m_tmrScan.Dispose()
            m_tmrScan = Nothing
        End If

        If Not disposing Then
            If Settings.ScheduleScans Then
                Dim startAt As Date = Settings.ScheduleScansTime

                Dim NOW As Date = Date.Now
                Dim scanDOW As Integer = 0
                Dim todayDOW As Integer = CInt(Date.Now.DayOfWeek)

                ' Remaps Sunday from 0 to 7 so that days run Monday 1 to Sunday 7 and a plain
                ' subtraction gives days ahead.
                If todayDOW = 0 Then todayDOW = 7 '// Crazy Americans

                scanDOW = Settings.ScheduleScansDay

                If scanDOW = 0 Then scanDOW = 7 '// Crazy Americans

                ' Example: today Sunday (7), scan day Wednesday (3): 3 - 7 = -4, plus 7 gives 3
                ' days ahead.
                Dim daysToAdd As Integer = scanDOW - todayDOW

                If daysToAdd < 0 Then
                    daysToAdd += 7
                End If

                Dim nextScan As Date = New Date(NOW.Year, NOW.Month, NOW.Day, startAt.Hour, startAt.Minute, startAt.Second)

                nextScan = nextScan.AddDays(daysToAdd)

                ' When the scan day is today but the time has passed, daysToAdd is 0 and nextScan
                ' lies in the past, so it moves on one week.
                If nextScan < NOW Then
                    nextScan = nextScan.AddDays(7)
                End If

                Dim diff As TimeSpan = nextScan.Subtract(Date.Now)

                ' A period of zero makes the timer fire once; ScanTimerCallBack re-arms it for the
                ' following week.
                m_tmrScan = New Threading.Timer(AddressOf ScanTimerCallBack, Nothing, diff, TimeSpan.Zero)
            End If
        End If
    End Sub

    Private Sub UpdateAutoUpdateTimer(ByVal disposing As Boolean)
        If m_tmrUpdate IsNot Nothing Then
            m_tmrUpdate.Dispose()
            m_tmrUpdate = Nothing
        End If

        If Not disposing Then
            If Settings.AutoUpdate Then
                ' Fires once, 1.5 hours after arming; AutoUpdateTimerCallBack re-arms it after
                ' each run.
                m_tmrUpdate = New Threading.Timer(AddressOf AutoUpdateTimerCallBack, Nothing, TimeSpan.FromHours(1.5), TimeSpan.Zero)
            End If
        End If
    End Sub

    Private Sub UpdateTimers(Optional ByVal disposing As Boolean = False)
        UpdateAutoUpdateTimer(disposing)
        UpdateScanTimer(disposing)
    End Sub

    ''' <summary>
    ''' Stops any running watcher before deciding whether to start a new one, so at most one watcher
    ''' thread belongs to the form.
    ''' </summary>
    Private Sub UpdateMonitoringThread(Optional ByVal disposing As Boolean = False)
        If m_thread IsNot Nothing Then
            m_thread.Abort()
            m_thread = Nothing
        End If

        If Not disposing Then
            If Settings.ClearHistoryOnClose Then
                m_thread = New Thread(AddressOf MonitoringThreadProc)
                m_thread.Start()
            End If
        End If
    End Sub

    Private Sub UpdateHotkey(Optional ByVal disposing As Boolean = False)
        ' Both ids are unregistered first, so new key combinations replace the old ones; with
        ' disposing True that is all it does.
        Call NativeMethods.UnregisterHotKey(Me.Handle, Constants.RecycleBinHotkeyId)
        Call NativeMethods.UnregisterHotKey(Me.Handle, Constants.GlobalHotkeyId)

        If Not disposing Then
            ' Element 0 is the key and element 1 holds the modifier flags; Keys.None in element 0
            ' leaves that hotkey off.
            Dim hotkey As Keys() = Settings.RecycleBinHotkey

            If hotkey(0) <> Keys.None Then
                Dim nVK As Integer = CType(hotkey(0), Integer)
                Dim fMod As Integer = 0

                ' Maps Keys.Alt, Shift and Control to the RegisterHotKey modifier bits 1, 4 and 2.
                ' Example: Ctrl+Shift gives 2 Or 4 = 6.
                If (CInt(hotkey(1)) And Keys.Alt) = Keys.Alt Then
                    fMod = fMod Or 1
                End If

                If (CInt(hotkey(1)) And Keys.Shift) = Keys.Shift Then
                    fMod = fMod Or 4
                End If

                If (CInt(hotkey(1)) And Keys.Control) = Keys.Control Then
                    fMod = fMod Or 2
                End If

                Call NativeMethods.RegisterHotKey(Me.Handle, Constants.RecycleBinHotkeyId, fMod, nVK)
            End If

            hotkey = Settings.GlobalHotkey

            If hotkey(0) <> Keys.None Then
                Dim nVK As Integer = CType(hotkey(0), Integer)
                Dim fMod As Integer = 0

                If (CInt(hotkey(1)) And Keys.Alt) = Keys.Alt Then
                    fMod = fMod Or 1
                End If

                If (CInt(hotkey(1)) And Keys.Shift) = Keys.Shift Then
                    fMod = fMod Or 4
                End If

                If (CInt(hotkey(1)) And Keys.Control) = Keys.Control Then
                    fMod = fMod Or 2
                End If

                Call NativeMethods.RegisterHotKey(Me.Handle, Constants.GlobalHotkeyId, fMod, nVK)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-applies every setting-driven piece: timers, the tray menu text, the watcher thread, the
    ''' hotkeys and the extensions. OnFormLoaded calls it once.
    ''' </summary>
    Public Sub SettingsUpdated()
        UpdateTimers()

        OnContextMenuPopup(Me, EventArgs.Empty)
        UpdateMonitoringThread()
        UpdateHotkey()
        Call InstantCleanerPro.ExtensionSupport.LoadExtensions()
    End Sub

#End Region

    ''' <summary>
    ''' In background mode OnLoad is raised without showing the form, so the Load handler runs and
    ''' the form starts minimized. The shredding queue is then processed directly.
    ''' </summary>
    Public Sub ShowDialogEx(ByVal isBackground As Boolean, ByVal isShred As Boolean)
        If isBackground Then
            m_fFirst = True
            OnLoad(EventArgs.Empty)
            Me.WindowState = FormWindowState.Minimized

            Call InstantCleanerPro.Shredding.Shredder.ProcessQueue()
        Else
            If isShred Then
                ShowShreddingPages()
            End If

            FormFader.InitializeFadeIn(Me)
            Me.Show()
        End If
    End Sub

    ''' <summary>
    ''' Automated runs are left alone. If the details page is already open the new items are
    ''' appended; otherwise the shred welcome page opens, or the request waits for OnFormLoaded.
    ''' </summary>
    Public Sub ShowShreddingPages()
        If Not wizard.IsAutomated Then
            If m_fLoaded Then
                If wizard.Page.GetType Is GetType(AeroWizardShredDetailsPage) Then
                    AeroWizardShredDetailsPage.Instance.AppendItems()
                Else
                    wizard.Page = New AeroWizardWelcomeShredPage
                End If
            Else
                m_fShredding = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A Nothing page means go back, which is how the Back button uses it. While the wizard cannot
    ''' close, the user is asked before the current operation is left.
    ''' </summary>
    Private Sub SafeNavigate(ByVal page As AeroWizardPage)
        If wizard IsNot Nothing Then
            If wizard.CanClose Then
                If page Is Nothing Then
                    wizard.GoBack()
                Else
                    wizard.Page = page
                End If
            Else
                If Windows.Forms.MessageBox.Show("The current operation is not completed yet. Are you sure you want to cancel it?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                    If Not wizard.CanClose Then
                        If page Is Nothing Then
                            wizard.GoBack()
                        Else
                            wizard.Page = page
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#Region "Form Handlers"

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim params As CreateParams = MyBase.CreateParams
            ' Removes the standard dialog frame and border bits, so the window has no system
            ' frame; WndProc lets the client area stand in for the title bar.
            params.Style = params.Style And Not (NativeMethods.WS_DLGFRAME Or NativeMethods.WS_BORDER)

            Return params
        End Get
    End Property

    Private Sub OnFormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Not Program.isBackground Then
            Me.Visible = True
            Me.Focus()
        End If

        ' Allows a width only 20 pixels below the designed width and a height down to 200.
        Me.MinimumSize = New Size(Me.Width - 20, 200)

        m_fLoaded = True

        If m_fShredding Then
            wizard.Page = New AeroWizardWelcomeShredPage
        End If

        notifyIcon.ContextMenu = mnuContextMenu
        notifyIcon.Icon = Me.Icon
        notifyIcon.Text = Me.Text

        ' UpdateUI is called with both the DWM change and the theme change set.
        UpdateUI(True, True)

        SettingsUpdated()

        If Not Program.isBackground Then
            FormFader.FadeIn(Me)
        End If
    End Sub

    ''' <summary>
    ''' Order matters: an unfinished wizard cancels first, then minimize-to-tray can turn the close
    ''' into a minimize. Only a close still not cancelled marks the program as exiting and ends the
    ''' UI thread.
    ''' </summary>
    Private Sub OnFormClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Not wizard.CanClose Then
            e.Cancel = True

            If Windows.Forms.MessageBox.Show("The current operation is not completed yet. Are you sure you want to cancel it?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                If Not wizard.CanClose Then
                    wizard.GoBack()
                End If
            End If
        End If

        If Not m_bClose Then
            If Settings.MinimizeToTray Then
                e.Cancel = True

                Me.WindowState = FormWindowState.Minimized
            End If
        End If

        If Not e.Cancel Then
            Program.Exiting = True

            notifyIcon.Visible = False

            Application.ExitThread()
            Me.Dispose(True)
        End If

        If Not e.Cancel Then
            FormFader.InitializeFadeOut(Me)
            FormFader.FadeOut(Me)
        End If

        If Not e.Cancel Then
            Program.Exiting = True
        End If
    End Sub

    ''' <summary>
    ''' Centers the button panel in the space between the icon's right edge and the right panel.
    ''' Example: width 640, pnlRight 100, icon right 60 gives 480; with 280 of buttons the offset is
    ''' 100, so x = 160. CInt rounds half to even.
    ''' </summary>
    Private Sub OnHeaderResized(ByVal sender As Object, ByVal e As System.EventArgs) Handles fwHeader.SizeChanged
        Dim leftEdge As Integer = Me.pbIcon.Right
        Dim remainderWidth As Integer = Me.fwHeader.ClientSize.Width - pnlRight.Width - leftEdge
        Dim buttonsWidth As Integer = Me.pnlHeaderButtons.Width
        Dim offset As Integer = CInt((remainderWidth - buttonsWidth) / 2)

        Me.pnlHeaderButtons.Location = New Point(leftEdge + offset, 0)
    End Sub

    Private Sub OnWizardPageChanged(ByVal page As AeroWizardPage) Handles wizard.PageChanged
        Call Helper.ToggleShield(btnNext, page.RequiresElevated)

        ' AndAlso binds tighter than OrElse, so this reads: (automated and finished) or (shutdown
        ' queued and finished).
        If wizard.IsAutomated AndAlso page.IsFinishedTask OrElse DeferredShutdown.IsShutdownQueued() AndAlso page.IsFinishedTask Then
            If m_fShutdown OrElse DeferredShutdown.IsShutdownQueued() Then
                If page.GetType Is GetType(AeroWizardFinishPage) Then
                    frmShuttingDown.Create(page)
                End If
            End If

            ' Automation is cleared before Reset, so the return to the welcome page does not
            ' trigger a second reset.
            wizard.IsAutomated = False

            wizard.Reset(New AeroWizardWelcomePage)
        End If
    End Sub

    Private Sub OnWizardPageTitleChanged(ByVal page As AeroWizardPage) Handles wizard.PageTitleChanged
        fwHeaderFlow.Text = page.Title
    End Sub

    Private Sub OnWizardCanGoForwardChanged(ByVal canGoForward As Boolean) Handles wizard.CanGoForwardChanged
        btnNext.Enabled = canGoForward
    End Sub

    Private Sub OnWizardForwardButtonNecessaryChanged(ByVal isNecessary As Boolean) Handles wizard.ForwardButtonNecessaryChanged
        ' Shares btnNext.Enabled with OnWizardCanGoForwardChanged, so whichever event fires last
        ' decides the button state.
        btnNext.Enabled = isNecessary
    End Sub

    Private Sub OnWizardCanCloseChanged(ByVal canClose As Boolean) Handles wizard.CanCloseChanged
        If canClose Then
            btnClose.Text = "&Close"
        Else
            btnClose.Text = "&Cancel"
        End If
    End Sub

    ''' <summary>
    ''' force decides m_bClose, so a forced close skips the minimize-to-tray rule in OnFormClosing.
    ''' </summary>
    Private Sub OnWizardRequestedClose(ByVal force As Boolean) Handles wizard.RequestedClose
        m_bClose = force
        OnCloseClicked(Me, EventArgs.Empty)
    End Sub

#End Region

#Region "Button Handlers"

    Private Sub OnCloseClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        ' If Close throws, the whole application exits instead.
        Try
            Me.Close()
        Catch ex As Exception
            Application.Exit()
        End Try
    End Sub

    Private Sub OnHelpClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        Call InstantCleanerPro.Helper.OpenPage("http://www.supportdesk.example/start/contact.aspx?p=InstantCleanerPro")
    End Sub

    Private Sub OnNextClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        wizard.GoForward()
    End Sub

    Public Sub OnWizardCanGoBackChanged(ByVal canGoBack As Boolean) Handles wizard.CanGoBackChanged
        btnBack.Enabled = canGoBack
    End Sub

#End Region

    Public Sub OnBackClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
        SafeNavigate(Nothing)
    End Sub

    ''' <summary>
    ''' Clicking the header icon returns to the task page through the confirmation in SafeNavigate,
    ''' unless that page is already open.
    ''' </summary>
    Public Sub OnHomeClicked(ByVal sender As Object, ByVal e As EventArgs) Handles pbIcon.Click
        If wizard IsNot Nothing Then
            If wizard.Page.GetType IsNot GetType(AeroWizardTaskPage) Then
                SafeNavigate(New AeroWizardTaskPage)
            End If
        End If
    End Sub

#Region "Custom Code"
    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        MyBase.OnActivated(e)

        ' ContainsFocus is used instead of True, so activation without focus inside the form
        ' counts as inactive.
        m_lastActiveState = Me.ContainsFocus
        UpdateUI(False, False)
    End Sub

    Protected Overrides Sub OnDeactivate(ByVal e As EventArgs)
        MyBase.OnDeactivate(e)

        m_lastActiveState = False
        UpdateUI(False, False)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Handle border repainting. When BorderHelper has already handled the message, the base
        ' WndProc must not process it again.
        If BorderHelper.OnNonClientAreaPaint(m, Me) Then Exit Sub

        Select Case m.Msg
            Case 132
                ' The message carries screen coordinates in LParam. A point inside the client
                ' rectangle answers HTCAPTION, so dragging anywhere in the client area moves the
                ' window.
                Dim pos As Point = New Point(CInt(m.LParam.ToInt64()))
                pos = Me.PointToClient(pos)

                If Me.ClientRectangle.Contains(pos) Then
                    m.Result = NativeMethods.HTCAPTION
                    Exit Sub
                End If

            Case 798, 799, 794
                ' Ignore

            Case NativeMethods.WM_SHOWHIDEMAINWND
                ' A background start never showed the window, so it may still have the minimized
                ' width. It then gets width 641 and a height that fits the page's usual size: form
                ' 480, page 380, usual 400 gives 500.
                If m_fFirst Then
                    WindowState = FormWindowState.Normal

                    If Size.Width <= SystemInformation.MinimizedWindowSize.Width Then
                        Width = 641

                        If wizard.Page IsNot Nothing Then
                            If wizard.Page.UsualSize.Height > 0 Then
                                Height = Me.Height - wizard.Page.Height + wizard.Page.UsualSize.Height
                            End If
                        End If
                    End If

                    Me.Show()

                    m_fFirst = False
                Else
                    Me.Show()
                    WindowState = FormWindowState.Normal
                End If

                ' The window is brought to the front after each show request, whether or not it is
                ' the first.
                NativeMethods.SetForegroundWindow(Me.Handle)

            Case NativeMethods.WM_STARTERASEPRCSS
                ShowShreddingPages()

            Case 786
                ' WParam carries the id given to RegisterHotKey in UpdateHotkey: RecycleBinHotkeyId
                ' empties the recycle bin and GlobalHotkeyId cleans everything.
                If m.WParam.ToInt64 = Constants.RecycleBinHotkeyId Then
                    StartEmptyRecycleBin()
                End If

                If m.WParam.ToInt64 = Constants.GlobalHotkeyId Then
                    StartCleanEverything()
                End If

                ' Handle screensavers and shutdown
            Case NativeMethods.WM_QUERYENDSESSION
                ' Returning zero refuses the session end while the page asks for it. The shutdown
                ' is queued so that OnWizardPageChanged shows the shutdown window when the task
                ' finishes.
                If wizard.Page IsNot Nothing Then
                    If wizard.Page.ShouldPreventScreensaverAndShutdown Then
                        DeferredShutdown.QueueShutdown()

                        m.Result = IntPtr.Zero
                        Exit Sub
                    End If
                End If

                ' If no shutdown was queued, the next close skips the tray rule so the session can
                ' end; a queued shutdown keeps the window alive.
                m_bClose = Not DeferredShutdown.IsShutdownQueued()
            Case NativeMethods.WM_ENDSESSION
                m_bClose = True

            Case NativeMethods.WM_SYSCOMMAND
                If wizard.Page IsNot Nothing Then
                    ' The screensaver command is swallowed, not passed to the base WndProc, while
                    ' the current page asks to prevent it.
                    If m.WParam.ToInt64 = NativeMethods.SC_SCREENSAVE Then
                        If wizard.Page.ShouldPreventScreensaverAndShutdown Then
                            m.Result = IntPtr.Zero
                            Exit Sub
                        End If
                    End If
                End If
        End Select

        MyBase.WndProc(m)
    End Sub

#End Region

#Region "Background Events"

    ''' <summary>
    ''' Runs on a thread-pool thread and polls every 500 ms until the wizard is neither automated
    ''' nor busy, so a scheduled scan never breaks into running work.
    ''' </summary>
    Private Sub ScanTimerCallBack(ByVal state As Object)
        Do While wizard.IsAutomated OrElse wizard.IsBusy
            Threading.Thread.Sleep(500)
        Loop

        m_fShutdown = Settings.AutoShutdown

        StartScheduledScan()

        ' Re-arms the one-shot timer for the following week's slot.
        UpdateScanTimer(False)
    End Sub

    Private Sub AutoUpdateTimerCallBack(ByVal state As Object)
        Do While wizard.IsAutomated OrElse wizard.IsBusy
            Threading.Thread.Sleep(500)
        Loop

        StartAutoUpdate()

        UpdateAutoUpdateTimer(False)
    End Sub

    ''' <summary>
    ''' Checks every 5 seconds whether the browsers run. When one goes from running to stopped, a
    ''' scan is counted and its history items are collected and deleted. Any exception outside the
    ''' per-item catch ends the loop and the thread.
    ''' </summary>
    Private Sub MonitoringThreadProc()
        Try
            Dim bIERunning As Boolean
            Dim bFFRunning As Boolean
            Dim bIEWasRunning As Boolean = Helper.IsInternetExplorerRunning()
            Dim bFFWasRunning As Boolean = Helper.IsFireFoxRunning()
            Dim ITEMLIST As New BasicItemList

            While True
                bIERunning = Helper.IsInternetExplorerRunning()
                bFFRunning = Helper.IsFireFoxRunning()

                ' Only the running-to-stopped change collects items; a browser starting just
                ' updates the saved state.
                If bIEWasRunning <> bIERunning Then
                    If bIEWasRunning Then
                        Statistics.TotalScans += 1

                        InstantCleanerPro.ItemHelper.GetAddressBarHistory(ITEMLIST)
                        InstantCleanerPro.ItemHelper.GetInternetExplorerCacheItems(ITEMLIST, False, True)
                    End If

                    bIEWasRunning = bIERunning
                End If

                If bFFWasRunning <> bFFRunning Then
                    If bFFWasRunning Then
                        Statistics.TotalScans += 1

                        InstantCleanerPro.ItemHelper.GetFireFoxHistory(ITEMLIST)
                    End If

                    bFFWasRunning = bFFRunning
                End If

                If ITEMLIST.Count > 0 Then
                    For Each ITEM As BasicItem In ITEMLIST
                        ' An item that fails is skipped, so the monitoring goes on.
                        Try
                            ITEM.Delete()
                        Catch ex As Exception
                        End Try
                    Next

                    ' The list is cleared after each pass, so items are not deleted twice on later
                    ' passes.
                    ITEMLIST.Clear()
                End If

                Thread.Sleep(5000)
            End While
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Called from the hotkey message, so it runs on the UI thread and deletes the recycled items
    ''' at once, without the wizard.
    ''' </summary>
    Private Sub StartEmptyRecycleBin()
        Statistics.TotalScans += 1

        Dim COLL As New BasicItemList

        InstantCleanerPro.ItemHelper.GetRecycledItems(COLL)

        For Each ITEM As BasicItem In COLL
            ITEM.Delete()
        Next

        COLL.Clear()
    End Sub

    Private Sub StartCleanEverything()
        ' A hotkey clean never shuts the machine down, whatever Settings.AutoShutdown says.
        m_fShutdown = False
        StartScheduledScan()
    End Sub

#End Region

#Region "Foreground Events"

#Region "Tray Handlers"

    Private Sub OnNotifyIconDoubleClicked(ByVal sender As Object, ByVal e As EventArgs) Handles notifyIcon.DoubleClick
        OnMenuItemShowHideClicked(sender, e)
    End Sub

    Private Sub OnMenuItemShowHideClicked(ByVal sender As Object, ByVal e As EventArgs) Handles miShowHide.Click
        ' With minimize-to-tray on, a visible window is closed, which OnFormClosing turns into a
        ' minimize. Otherwise the show message is broadcast to all top-level windows, and this
        ' form's WndProc handles it too.
        If Settings.MinimizeToTray AndAlso WindowState <> FormWindowState.Minimized Then
            Close()
        Else
            NativeMethods.SendNotifyMessage(NativeMethods.HWND_BROADCAST, NativeMethods.WM_SHOWHIDEMAINWND, 0, 0)
        End If
    End Sub

    Private Sub OnMenuItemOptionsClicked(ByVal sender As Object, ByVal e As EventArgs) Handles miOptions.Click
        If WindowState = FormWindowState.Minimized Then
            OnMenuItemShowHideClicked(sender, e)
        End If

        ' Navigates directly, with no confirmation; the tray item is disabled while the wizard is
        ' busy or automated.
        wizard.Page = New AeroWizardOptionsPage
    End Sub

    Private Sub OnMenuItemExitClicked(ByVal sender As Object, ByVal e As EventArgs) Handles miExit.Click
        wizard.ForceClose()
    End Sub

    Private Sub OnMenuItemUpdatesClicked(ByVal sender As Object, ByVal e As EventArgs) Handles miUpdates.Click
        If WindowState = FormWindowState.Minimized Then
            OnMenuItemShowHideClicked(sender, e)
        End If

        wizard.Page = New AeroWizardUpdateProgressPage
    End Sub

    ''' <summary>
    ''' Also called from SettingsUpdated, so the menu text follows a change to MinimizeToTray even
    ''' before the menu opens.
    ''' </summary>
    Private Sub OnContextMenuPopup(ByVal sender As Object, ByVal e As EventArgs) Handles mnuContextMenu.Popup
        miOptions.Enabled = Not wizard.IsBusy AndAlso Not wizard.IsAutomated

        If Settings.MinimizeToTray Then
            If WindowState <> FormWindowState.Minimized Then
                miShowHide.Text = "&Minimize"
            Else
                miShowHide.Text = "&Restore"
            End If
        Else
            miShowHide.Text = "&Launch"
        End If
    End Sub

    ''' <summary>
    ''' A window shrunk to the minimized width is hidden, leaving only the tray icon. The m_fLoaded
    ''' check keeps it from hiding before the Load handler has run.
    ''' </summary>
    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)

        If Settings.MinimizeToTray AndAlso m_fLoaded Then
            If Size.Width <= SystemInformation.MinimizedWindowSize.Width Then
                Hide()
            End If
        End If
    End Sub

#End Region

    Private Sub OnOptionsClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnOptions.Click
        SafeNavigate(New AeroWizardOptionsPage())
    End Sub

    Private Sub OnUpdatesClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdates.Click
        SafeNavigate(New AeroWizardUpdateProgressPage())
    End Sub

    Private Sub OnCleanNowClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnCleanNow.Click
        SafeNavigate(New AeroWizardScanPage)
    End Sub

#End Region

    Private Sub btnAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAbout.Click
        SafeNavigate(New AeroWizardHelpPage)
    End Sub
End Class
