''' <summary>
''' Presents the application's options on a wizard page, loading them from Settings in Reload and
''' writing them back in GetNextPage. Reload fills the controls and records the loaded pagefile and
''' Explorer-integration values, then sets m_bLoaded. From then on, toggling either checkbox turns
''' the shield on the main form's Next button on or off, depending on whether either value now
''' differs from what was loaded. GetNextPage writes every value, reads each one back to confirm it
''' was stored, and warns and returns Nothing on a mismatch. On success it saves plug-in settings,
''' notifies the main form, stores section expansion states and exclusions, then either goes back or
''' returns a new task page.
''' </summary>
Class AeroWizardOptionsPage
    Inherits AeroWizardPage

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        cmbScheduleDay.SelectedIndex = 0
        ' Each combo gets index 0 so it holds a valid selection until Reload applies the stored
        ' index.
        cmbAutoupdate.SelectedIndex = 0
        cmbLog.SelectedIndex = 0
        cmbShred.SelectedIndex = 0
        lblShred.Enabled = False
        cmbShred.Enabled = False
        txtShred.Enabled = False
        cbIntegrate.Enabled = False
        cbPagefile.Enabled = False
        cbClearHistory.Enabled = False
        cbRecycleKey.Enabled = False
        cbGlobalKey.Enabled = False

        ' On Vista or later the item at index 2 is removed, so a stored AutoUpdateMethod of 2
        ' would make Reload's SelectedIndex assignment throw ArgumentOutOfRangeException there.
        If Helper.IsMinWindowsVista() Then
            cmbAutoupdate.Items.RemoveAt(2)
        End If

        ' General's height is fixed first so its content height comes from 334; with a 24-pixel
        ' toggle strip that gives 310.
        awspGeneral.Height = 334
        awspGeneral.ContentHeight = awspGeneral.Height - awspGeneral.pnlToggle.Height
        awspSched.ContentHeight = awspSched.Height - awspSched.pnlToggle.Height
        awspExcl.ContentHeight = awspExcl.Height - awspExcl.pnlToggle.Height
        awspExt.ContentHeight = awspExt.Height - awspExt.pnlToggle.Height
        awspGeneral.BackColor = Color.FromArgb(238, 243, 250)
        awspSched.BackColor = Color.FromArgb(238, 243, 250)
        awspExcl.BackColor = Color.FromArgb(238, 243, 250)
        awspExt.BackColor = Color.FromArgb(238, 243, 250)
    End Sub

    ''' <summary>
    ''' This runs only when Checked actually changes, so the schedule inputs track the checkbox from
    ''' the first change onward.
    ''' </summary>
    Private Sub OnScheduleCheckedUnchecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSchedule.CheckedChanged
        txtScheduleAt.Enabled = cbSchedule.Checked
        cmbScheduleDay.Enabled = cbSchedule.Checked
        dtpScheduleTime.Enabled = cbSchedule.Checked
        cbShutdown.Enabled = cbSchedule.Checked
    End Sub

    Private Sub OnAutoupdateCheckedUnchecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAutoupdate.CheckedChanged
        cmbAutoupdate.Enabled = cbAutoupdate.Checked
    End Sub

    Private Sub OnRecycleBinHotkeyCheckedUnchecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRecycleKey.CheckedChanged
        tbRecycleKey.Enabled = cbRecycleKey.Checked
    End Sub

    Private Sub OnGlobalHotkeyCheckedUnchecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGlobalKey.CheckedChanged
        tbGlobalKey.Enabled = cbGlobalKey.Checked
    End Sub

    Private Sub OnShowLogClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowLog.Click
        Logger.OpenLogFile()
    End Sub

    ''' <summary>
    ''' The m_bLoaded guard skips the changes Reload makes itself. bEnable is True if either box
    ''' differs from its loaded value, so checking and then unchecking the pagefile box turns the
    ''' shield off again.
    ''' </summary>
    Private Sub OnAdvancedCheckedUnchecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPagefile.CheckedChanged, cbIntegrate.CheckedChanged
        If m_bLoaded Then
            Dim bEnable As Boolean = False

            bEnable = cbPagefile.Checked <> m_bClearPagefileOld
            bEnable = bEnable OrElse cbIntegrate.Checked <> m_bIntegrateOld

            Helper.ToggleShield(frmMain.s_frmInstance.btnNext, bEnable)
        End If
    End Sub

    ''' <summary>
    ''' Hold the values Reload read, so handlers and GetNextPage can tell whether the user changed
    ''' them.
    ''' </summary>
    Private m_bClearPagefileOld As Boolean = False
    Private m_bIntegrateOld As Boolean = False
    Private m_bLoaded As Boolean = False
    Public Overrides Function GetNextPage() As AeroWizardPage
        Settings.StartWithWindows = cbStart.Checked
        Settings.MinimizeToTray = cbMinimize.Checked
        Settings.ClearHistoryOnClose = cbClearHistory.Checked
        Settings.CheckBeforeScans = cbCheck.Checked

        ' These two are written only when changed, so an unchanged value is never rewritten.
        If m_bClearPagefileOld <> cbPagefile.Checked Then
            Settings.ClearPagefile = cbPagefile.Checked
        End If

        If m_bIntegrateOld <> cbIntegrate.Checked Then
            Settings.IntegrateExplorer = cbIntegrate.Checked
        End If

        ' A hotkey is stored as a two-element array: key at index 0, modifiers at index 1,
        ' matching the reads at 112 and in Reload.
        Dim hkRecycleBin() As Keys = {tbRecycleKey.Hotkey, tbRecycleKey.HotkeyModifiers}
        Settings.RecycleBinHotkey = hkRecycleBin

        Dim hkGlobal() As Keys = {tbGlobalKey.Hotkey, tbGlobalKey.HotkeyModifiers}
        Settings.GlobalHotkey = hkGlobal

        Settings.ScheduleScans = cbSchedule.Checked
        Settings.AutoShutdown = cbShutdown.Checked
        Settings.ScheduleScansDay = cmbScheduleDay.SelectedIndex
        Settings.ScheduleScansTime = dtpScheduleTime.Value
        Settings.AutoUpdate = cbAutoupdate.Checked
        Settings.AutoUpdateMethod = cmbAutoupdate.SelectedIndex
        Settings.ShredderMethod = cmbShred.SelectedIndex
        Settings.LoggingMethod = cmbLog.SelectedIndex

        ' Each setting is read back and compared with its control; AndAlso stops comparing after
        ' the first mismatch, and any mismatch makes bOK False.
        Dim bOK As Boolean = True
        bOK = bOK AndAlso Settings.StartWithWindows = cbStart.Checked
        bOK = bOK AndAlso Settings.MinimizeToTray = cbMinimize.Checked
        bOK = bOK AndAlso Settings.ClearHistoryOnClose = cbClearHistory.Checked
        bOK = bOK AndAlso Settings.CheckBeforeScans = cbCheck.Checked
        bOK = bOK AndAlso Settings.ClearPagefile = cbPagefile.Checked
        bOK = bOK AndAlso Settings.IntegrateExplorer = cbIntegrate.Checked

        hkRecycleBin = Settings.RecycleBinHotkey
        bOK = bOK AndAlso tbRecycleKey.Hotkey = hkRecycleBin(0)
        bOK = bOK AndAlso tbRecycleKey.HotkeyModifiers = hkRecycleBin(1)

        hkGlobal = Settings.GlobalHotkey
        bOK = bOK AndAlso tbGlobalKey.Hotkey = hkGlobal(0)
        bOK = bOK AndAlso tbGlobalKey.HotkeyModifiers = hkGlobal(1)

        bOK = bOK AndAlso Settings.ScheduleScans = cbSchedule.Checked
        bOK = bOK AndAlso Settings.AutoShutdown = cbShutdown.Checked
        bOK = bOK AndAlso Settings.ScheduleScansDay = cmbScheduleDay.SelectedIndex
        bOK = bOK AndAlso Settings.ScheduleScansTime = dtpScheduleTime.Value
        bOK = bOK AndAlso Settings.AutoUpdate = cbAutoupdate.Checked
        bOK = bOK AndAlso Settings.AutoUpdateMethod = cmbAutoupdate.SelectedIndex
        bOK = bOK AndAlso Settings.ShredderMethod = cmbShred.SelectedIndex
        bOK = bOK AndAlso Settings.LoggingMethod = cmbLog.SelectedIndex

        ' If the pagefile setting changed, success shows the restart notice. Failure shows the
        ' same warning as below and returns Nothing.
        If m_bClearPagefileOld <> cbPagefile.Checked Then
            If bOK Then
                MessageBox.Show("The ""Clear Windows pagefile on system shutdown"" setting will take effect " + _
                            "the next time you start Windows.", "Instant Cleaner Pro", MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
            Else
                MessageBox.Show("One or more settings could not be saved. " + _
                                "Please run the application with Administrative (elevated) privileges " + _
                                "or revert the options to their original states.", "Instant Cleaner Pro", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
                Return Nothing
            End If
        Else
            If Not bOK Then
                MessageBox.Show("One or more settings could not be saved. " + _
                                "Please run the application with Administrative (elevated) privileges " + _
                                "or revert the options to their original states.", "Instant Cleaner Pro", MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
                Return Nothing
            End If
        End If

        ' The main form's reload of the plug-ins reads their settings, so those are written first.
        pnlExt.SaveSettings()

        ' Runs after every value above is stored and plug-in settings are saved, so the main form
        ' sees the new state.
        frmMain.s_frmInstance.SettingsUpdated()

        ' Each section's expanded state is stored under its control Name, the same key Reload
        ' reads to restore it.
        Settings.WriteTernaryPreference(awspGeneral.Name, awspGeneral.ContentVisible)
        Settings.WriteTernaryPreference(awspSched.Name, awspSched.ContentVisible)
        Settings.WriteTernaryPreference(awspExcl.Name, awspExcl.ContentVisible)
        Settings.WriteTernaryPreference(awspExt.Name, awspExt.ContentVisible)

        pnlExclusions.SaveExclusions()

        ' When a previous page exists the wizard returns to it and nothing new is opened;
        ' otherwise the task page follows.
        If Wizard.CanGoBack Then
            Wizard.GoBack()
            Return Nothing
        End If

        Return New AeroWizardTaskPage
    End Function

    Public Overrides Sub Reload()
        cbStart.Checked = Settings.StartWithWindows
        cbMinimize.Checked = Settings.MinimizeToTray
        cbClearHistory.Checked = Settings.ClearHistoryOnClose
        cbCheck.Checked = Settings.CheckBeforeScans
        ' The old value is recorded before the checkbox is set, so on a later Reload, with
        ' m_bLoaded already True, the handler compares against the fresh value and the shield is
        ' turned off.
        m_bClearPagefileOld = Settings.ClearPagefile
        cbPagefile.Checked = m_bClearPagefileOld
        m_bIntegrateOld = Settings.IntegrateExplorer
        cbIntegrate.Checked = m_bIntegrateOld

        Dim hkStored() As Keys = Settings.RecycleBinHotkey
        tbRecycleKey.Hotkey = hkStored(0)
        tbRecycleKey.HotkeyModifiers = hkStored(1)
        ' The hotkey checkbox is checked only when a key other than Keys.None is stored, which
        ' also sets the textbox's Enabled through its handler.
        cbRecycleKey.Checked = hkStored(0) <> Keys.None
        hkStored = Settings.GlobalHotkey
        tbGlobalKey.Hotkey = hkStored(0)
        tbGlobalKey.HotkeyModifiers = hkStored(1)
        cbGlobalKey.Checked = hkStored(0) <> Keys.None

        cbSchedule.Checked = Settings.ScheduleScans
        cbShutdown.Checked = Settings.AutoShutdown

        ' With scheduling off, today's day is preselected; DayOfWeek converts to 0 for Sunday
        ' through 6 for Saturday, so a Wednesday gives index 3.
        If Settings.ScheduleScans Then cmbScheduleDay.SelectedIndex = Settings.ScheduleScansDay Else cmbScheduleDay.SelectedIndex = DateTime.Now.DayOfWeek

        ' UnixEpoch marks that no time was stored, in which case the picker shows the current
        ' time.
        If Settings.ScheduleScansTime = Settings.UnixEpoch Then
            dtpScheduleTime.Value = DateTime.Now
        Else
            dtpScheduleTime.Value = Settings.ScheduleScansTime
        End If

        cbAutoupdate.Checked = Settings.AutoUpdate
        cmbAutoupdate.SelectedIndex = Settings.AutoUpdateMethod

        cmbShred.SelectedIndex = Settings.ShredderMethod
        cmbLog.SelectedIndex = Settings.LoggingMethod

        ' Set only after every control is filled, so the CheckedChanged events raised above skip
        ' the shield logic.
        m_bLoaded = True

        ' Toggle flips a section's state, and it is called only for sections whose stored
        ' preference is ToggledOn.
        If Settings.ReadTernaryPreference(awspGeneral.Name) = Helper.TernaryPref.ToggledOn Then awspGeneral.Toggle()
        If Settings.ReadTernaryPreference(awspSched.Name) = Helper.TernaryPref.ToggledOn Then awspSched.Toggle()
        If Settings.ReadTernaryPreference(awspExcl.Name) = Helper.TernaryPref.ToggledOn Then awspExcl.Toggle()
        If Settings.ReadTernaryPreference(awspExt.Name) = Helper.TernaryPref.ToggledOn Then awspExt.Toggle()
        ' Exclusions and plug-in settings load last, just before the base page's Reload.
        pnlExclusions.LoadExclusions()
        pnlExt.LoadSettings()

        MyBase.Reload()
    End Sub

    ''' <summary>
    ''' Back navigation is accepted on this page.
    ''' </summary>
    Public Overrides ReadOnly Property AcceptsBack() As Boolean
        Get
            Return True
        End Get
    End Property

End Class
