' Runs the free-space wipe for one drive on a background thread while the page shows progress, an
' estimated remaining time and a shutdown-when-done checkbox. Loading the page starts ThreadProc.
' Progress reaches the controls through the shared UpdateProgressText and UpdateProgressTextEx,
' which marshal onto the UI thread of the most recently constructed page held in Instance. The
' timer turns the stored percent and elapsed ticks into a remaining-time label. When the wipe
' ends, the worker clears m_thread, which lets CanGoForward become true, and navigates to the
' finish page with the recorded result; CancelOperations aborts the worker instead.
Imports System.Threading
Imports InstantCleanerPro.Shredding

Friend Class AeroWizardWipingFreeSpaceProgressPage
    Inherits AeroWizardPage


    ''' <summary>
    ''' Written by each constructor, so only the newest page receives the shared progress updates.
    ''' </summary>
    Private Shared Instance As AeroWizardWipingFreeSpaceProgressPage
    Private m_strDrive As String
    Private m_thread As Thread
    ''' <summary>
    ''' Stays True unless WipeFreeSpace throws; in that case it becomes False and m_exResult holds
    ''' the exception, and both are passed to the finish page.
    ''' </summary>
    Private m_bResult As Boolean = True
    Private m_exResult As Exception


    ''' <summary>
    ''' Re-entrancy guard: setting cbShutdown.Checked in OnShutdownQueued raises CheckedChanged,
    ''' whose handler then does nothing instead of queueing or clearing the shutdown again.
    ''' </summary>
    Private m_bIgnore As Boolean = False

    Public Sub New(ByVal Drive As String, ByVal DriveLabel As String)
        Instance = Me

        InitializeComponent()

        m_strDrive = Drive

        lblStatus.Text = String.Format("Instant Cleaner Pro is currently wiping the free disk space on {0}.", DriveLabel)
        Me.cbShutdown.Checked = DeferredShutdown.IsShutdownQueued()
        AddHandler DeferredShutdown.OnShutdownQueued, AddressOf OnShutdownQueued

    End Sub

    ''' <summary>
    ''' A page that leaves the wizard does not come back (it is not kept in history), so it stops
    ''' listening to the shared event, which would keep it alive and call it.
    ''' </summary>
    Private Sub OnPageParentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ParentChanged
        If Parent Is Nothing Then RemoveHandler DeferredShutdown.OnShutdownQueued, AddressOf OnShutdownQueued
    End Sub


    Private Sub OnPageLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        m_thread = New Thread(AddressOf ThreadProc)
        ' The apartment state has to be set before Start; the worker runs in an STA.
        m_thread.ApartmentState = ApartmentState.STA
        m_thread.Start()
    End Sub

    Public Sub OnLabelPainting(ByVal sender As Object, ByVal e As PaintEventArgs) Handles lblProgress.Paint

        Dim g As Graphics = e.Graphics
        Dim ra As New RectangleF(0, 0, Me.lblProgress.Width, Me.lblProgress.Height)
        Dim sf As System.Drawing.StringFormat = System.Drawing.StringFormat.GenericDefault
        sf.Alignment = StringAlignment.Center
        g.Clear(lblProgress.BackColor)
        g.DrawString(lblProgress.Text, lblProgress.Font, System.Drawing.SystemBrushes.ControlText, ra, sf)
        sf.Dispose()

    End Sub

    Private Sub OnShutdownQueued()
        Try
            If Not m_bIgnore Then
                m_bIgnore = True
                Me.cbShutdown.Checked = DeferredShutdown.IsShutdownQueued()
                m_bIgnore = False
            End If
        Catch
        End Try
    End Sub


    Private Sub OnShutdownCheckBoxChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbShutdown.CheckedChanged
        If Not m_bIgnore Then
            m_bIgnore = True
            If Me.cbShutdown.Checked Then
                DeferredShutdown.QueueShutdown()
            Else
                DeferredShutdown.Clear()
            End If
            m_bIgnore = False
        End If
    End Sub

    Private m_dblPercent As Double
    Private m_cbTempSize As Long
    Private m_cbFreeBytes As Long
    Private m_iTimeInTicks As Long


    Private Sub OnTimerTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrTime.Tick

        Dim dblEstimatedSeconds As Double
        Dim ts As New TimeSpan(m_iTimeInTicks)
        ' Extrapolates from elapsed time. After 60 s at 25 percent, 60*100/25 - 60 = 180 s, which
        ' splits into 0 h, 3 min and 0 s and shows "3 mins remaining". At 0 percent the division
        ' yields infinity or NaN, and the label is cleared.
        dblEstimatedSeconds = (ts.TotalSeconds * 100) / m_dblPercent - ts.TotalSeconds

        If Double.IsNaN(dblEstimatedSeconds) OrElse Double.IsInfinity(dblEstimatedSeconds) Then
            Me.lblTime.Text = ""
        Else
            Dim rest As Long = CInt(dblEstimatedSeconds)
            Dim hours As Long, mins As Long, secs As Long
            secs = rest Mod 60L
            rest = Math.Floor(rest / 60)
            mins = rest Mod 60L
            rest = Math.Floor(rest / 60)
            hours = rest

            Dim str As String = ""
            If hours <> 0 Then str &= String.Format("{0} hour{1}", hours, IIf(hours = 1, "", "s")) & " "
            If mins <> 0 Then str &= String.Format("{0} min{1}", mins, IIf(mins = 1, "", "s")) & " "
            If secs <> 0 Then str &= String.Format("{0} sec{1}", secs, IIf(secs = 1, "", "s"))

            str = str.Trim()

            ' When all three parts are zero, meaning under one second is left, the label is left
            ' empty.
            If str.Length = 0 Then
                Me.lblTime.Text = ""
            Else
                Me.lblTime.Text = String.Format("{0} remaining", str)
            End If
        End If
    End Sub

    Public Overrides Sub CancelOperations()
        MyBase.CancelOperations()
        ' Read into a local once, since the worker also sets m_thread to Nothing when it finishes.
        Dim worker As Thread = m_thread
        If Not worker Is Nothing Then
            ' Abort raises ThreadAbortException inside ThreadProc. Even if the inner Catch takes
            ' it, the runtime rethrows it at the end of that block, so the outer handler ends the
            ' thread without decrementing the clean count or navigating.
            worker.Abort()
            m_thread = Nothing
        End If

        tmrTime.Stop()
        tmrTime.Enabled = False
    End Sub

    Private Sub ThreadProc()
        Try
            Thread.Sleep(1000)
            tmrTime.Enabled = True
            tmrTime.Start()

            Try
                FreeDiskSpaceWiper.WipeFreeSpace(m_strDrive)
                UpdateProgressBarFull()
            Catch ex As Exception
                m_bResult = False
                m_exResult = ex
            End Try

            ' Charged after every completed attempt, whether it succeeded or not; an aborted run
            ' never reaches this line.
            Settings.CleansRemaining = Settings.CleansRemaining - 1

            Thread.Sleep(1500)

            ' Cleared before navigating, so CanGoForward already reports true when GoForward runs.
            m_thread = Nothing

            NavigateAway()

        Catch ex As ThreadAbortException
        End Try
    End Sub

    Public Delegate Sub UpdateProgressBarFullDelegate()
    Private Sub UpdateProgressBarFull()
        ' Called from the worker; Invoke reruns this method on the UI thread, where the bar can be
        ' set.
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateProgressBarFullDelegate(AddressOf UpdateProgressBarFull))
        Else
            Me.pbStatus.Value = Me.pbStatus.Maximum
        End If
    End Sub

    Public Delegate Sub UpdateProgressTextDelegate(ByVal status As String)

    Friend Shared Sub UpdateProgressText(ByVal status As String)

        If Not Instance Is Nothing Then
            If Instance.InvokeRequired Then
                Instance.Invoke(New UpdateProgressTextDelegate(AddressOf UpdateProgressText), status)
            Else
                Instance.lblProgress.Text = status
            End If
        End If
    End Sub

    Public Delegate Sub UpdateProgressTextExDelegate(ByVal percent As Double, ByVal tempSize As Long, ByVal freeBytes As Long, ByVal timeInTicks As Long)

    Friend Shared Sub UpdateProgressTextEx(ByVal percent As Double, ByVal tempSize As Long, ByVal freeBytes As Long, ByVal timeInTicks As Long)

        If Not Instance Is Nothing Then
            If Instance.InvokeRequired Then
                Instance.Invoke(New UpdateProgressTextExDelegate(AddressOf UpdateProgressTextEx), percent, tempSize, freeBytes, timeInTicks)
            Else

                Instance.m_dblPercent = percent
                Instance.m_cbTempSize = tempSize
                Instance.m_cbFreeBytes = freeBytes
                Instance.m_iTimeInTicks = timeInTicks


                Instance.lblProgress.Text = String.Format("{0:N2}% completed", percent)
                ' The percent is scaled by 100, so 42.5 percent sets the bar to 4250.
                Instance.pbStatus.Value = percent * 100

            End If
        End If
    End Sub

    Private Sub NavigateAway()

        If Me.InvokeRequired Then
            Me.Invoke(New NavigateAwayDelegate(AddressOf NavigateAway))
        Else
            If Not Me.Wizard Is Nothing Then
                Me.Wizard.GoForward()
            End If
        End If
    End Sub

    Public Overrides Function GetNextPage() As AeroWizardPage
        Return New AeroWizardFinishPage(m_bResult, True, m_exResult)
    End Function

    Public Delegate Sub NavigateAwayDelegate()

    Public Overrides ReadOnly Property CanClose() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property ForwardButtonNecessary() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanGoForward() As Boolean
        Get
            ' True before the worker starts and again once it clears m_thread, so a running wipe
            ' blocks forward navigation.
            Return (m_thread Is Nothing)
        End Get
    End Property

    Public Overrides ReadOnly Property KeepInHistory() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsBusy() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property ShouldPreventScreensaverAndShutdown() As Boolean
        Get
            Return True
        End Get
    End Property
End Class
