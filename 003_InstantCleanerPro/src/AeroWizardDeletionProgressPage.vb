' Deletes each non-excluded item of a scanned list on a background STA thread, shows a running
' item count or a per-file erase percentage, then moves the wizard on to a finish page. The worker
' sends progress-bar, label and navigation updates to the UI thread through Invoke. The shared
' Instance lets the static progress methods, which take no page reference, reach the page. A
' shutdown checkbox and DeferredShutdown update each other, with a flag that stops the updates
' from bouncing back. The thread starts on Load, and the finish page is told whether any deletion
' threw.
Imports System.Threading
Imports System.Windows.Forms
Imports System.ComponentModel

Friend Class AeroWizardDeletionProgressPage
    Inherits AeroWizardPage

    Public Delegate Sub UpdateProgressTextDelegate(ByVal increment As Long)
    Public Delegate Sub UpdateProgressTextExDelegate(ByVal pass As Long, ByVal passCount As Long, ByVal bytesWritten As Long, ByVal byteCount As Long)
    Public Delegate Sub UpdateProgressBarDelegate()
    Public Delegate Sub NavigateAwayDelegate()

    ''' <summary>
    ''' Each new page overwrites this, so the static progress methods always reach the most recently
    ''' constructed page.
    ''' </summary>
    Private Shared Instance As AeroWizardDeletionProgressPage

    Private m_list As Scanner.BasicItemList
    Private m_cDeletedItems As Long = 0
    ''' <summary>
    ''' Counts what UpdateProgressText reported during one item's Delete, so the worker's statistics
    ''' delta is not counted twice: if Delete removes 5 and reports 3 itself, the worker adds 5 - 3
    ''' = 2, for a total of 5.
    ''' </summary>
    Private m_cDeletedMeanwhile As Long = 0
    Private m_thread As Thread
    Private m_bShredUi As Boolean = False
    Private m_bResult As Boolean = True
    ''' <summary>
    ''' Set while the checkbox and DeferredShutdown are updating each other, so the change event
    ''' this causes does not call back the other way.
    ''' </summary>
    Private m_bIgnore As Boolean = False

    Public Sub New(ByVal list As Scanner.BasicItemList, ByVal shredUi As Boolean)
        MyBase.New()
        Instance = Me

        InitializeComponent()

        Me.m_list = list
        Me.m_bShredUi = shredUi

        Me.cbShutdown.Checked = DeferredShutdown.IsShutdownQueued()

        AddHandler DeferredShutdown.OnShutdownQueued, AddressOf Me.OnShutdownQueued
    End Sub

    ''' <summary>
    ''' A page that leaves the wizard does not come back (it is not kept in history), so it stops
    ''' listening to the shared event, which would keep it alive and call it.
    ''' </summary>
    Private Sub OnPageParentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ParentChanged
        If Parent Is Nothing Then RemoveHandler DeferredShutdown.OnShutdownQueued, AddressOf Me.OnShutdownQueued
    End Sub

    Private Sub OnPageLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Excluded items count here too, because UpdateProgressBar runs once for every item,
        ' whether it is excluded or not.
        pbStatus.Maximum = m_list.Count

        m_thread = New Thread(New ThreadStart(AddressOf ThreadProc))
        ' The apartment state has to be set before Start.
        m_thread.ApartmentState = Threading.ApartmentState.STA
        m_thread.Start()
    End Sub

    Public Sub OnLabelPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblProgress.Paint
        Dim g As Drawing.Graphics = e.Graphics
        Dim rectf As New Drawing.RectangleF(0, 0, Me.lblProgress.Width, Me.lblProgress.Height)
        ' GenericDefault returns a new StringFormat, so disposing it below does not affect other
        ' users.
        Dim format As Drawing.StringFormat = Drawing.StringFormat.GenericDefault

        format.Alignment = Drawing.StringAlignment.Center

        ' Clears the whole label and draws its text centred across the full label width.
        g.Clear(Me.lblProgress.BackColor)
        g.DrawString(Me.lblProgress.Text, Me.lblProgress.Font, Drawing.SystemBrushes.ControlText, rectf, format)
        format.Dispose()
    End Sub

    Private Sub OnShutdownQueued()
        Try
            If Not Me.m_bIgnore Then
                Me.m_bIgnore = True
                Me.cbShutdown.Checked = DeferredShutdown.IsShutdownQueued()
                Me.m_bIgnore = False
            End If
        Catch
        End Try
    End Sub

    Private Sub OnShutdownCheckBoxChecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbShutdown.CheckedChanged
        If Not Me.m_bIgnore Then
            Me.m_bIgnore = True
            ' Checking the box queues a shutdown and unchecking it clears the queue.
            If Me.cbShutdown.Checked Then
                DeferredShutdown.QueueShutdown()
            Else
                DeferredShutdown.Clear()
            End If
            Me.m_bIgnore = False
        End If
    End Sub

    Public Overrides Sub CancelOperations()
        MyBase.CancelOperations()

        Dim worker As Thread = m_thread
        If worker IsNot Nothing Then
            ' The abort raises ThreadAbortException in ThreadProc, which catches it and ends
            ' quietly, skipping the CleansRemaining decrement and navigation; clearing m_thread
            ' lets CanGoForward return true.
            worker.Abort()
            m_thread = Nothing
        End If
    End Sub

    Private Sub ThreadProc()
        Try
            ' Waits one second before the first deletion and 1.5 seconds after the last one,
            ' before navigating.
            Thread.Sleep(1000)

            For Each item As Scanner.BasicItem In m_list
                If Not item.Excluded Then
                    m_cDeletedMeanwhile = 0
                    ' Statistics are read before and after Delete, so the difference is the number
                    ' of files plus registry entries that this item removed.
                    Dim removedBefore As Long = Statistics.FilesRemoved + Statistics.RegistryEntriesRemoved
                    Try
                        item.Delete()
                    Catch ex As Exception
                        ' A failed item does not stop the loop; it only makes the finish page
                        ' report failure.
                        m_bResult = False
                    End Try
                    Dim removedAfter As Long = Statistics.FilesRemoved + Statistics.RegistryEntriesRemoved

                    ' Passes on only the part of the delta that Delete did not already report.
                    UpdateProgressText(removedAfter - removedBefore - m_cDeletedMeanwhile)
                End If

                UpdateProgressBar()
            Next

            ' Only a run that finishes lowers this; an aborted run skips it.
            Settings.CleansRemaining -= 1

            Thread.Sleep(1500)
            ' Cleared before navigating, so CanGoForward is already true when the wizard is asked
            ' to go forward.
            m_thread = Nothing
            NavigateAway()
        Catch ex As ThreadAbortException
        End Try
    End Sub

    Private Sub UpdateProgressBar()
        If InvokeRequired Then
            ' Invoke blocks the worker until the UI thread has stepped the bar.
            Invoke(New UpdateProgressBarDelegate(AddressOf UpdateProgressBar))
        Else
            pbStatus.Value += 1
        End If
    End Sub

    Friend Shared Sub UpdateProgressText(ByVal increment As Long)
        If Instance IsNot Nothing Then
            If Instance.InvokeRequired Then
                Instance.Invoke(New UpdateProgressTextDelegate(AddressOf UpdateProgressText), increment)
            Else
                ' In shred mode the label belongs to UpdateProgressTextEx, so the count is neither
                ' shown nor added up.
                If Not Instance.m_bShredUi Then
                    Instance.m_cDeletedItems += increment
                    Instance.m_cDeletedMeanwhile += increment
                    Instance.lblProgress.Text = _
                        String.Format("{0} item{1} erased...", Instance.m_cDeletedItems, _
                                      IIf(Instance.m_cDeletedItems <> 1, "s", ""))
                End If
            End If
        End If
    End Sub

    Friend Shared Sub UpdateProgressTextEx(ByVal pass As Long, ByVal passCount As Long, ByVal bytesWritten As Long, ByVal byteCount As Long)
        If Instance IsNot Nothing Then
            If Instance.InvokeRequired Then
                Instance.Invoke(New UpdateProgressTextExDelegate(AddressOf UpdateProgressTextEx), pass, passCount, bytesWritten, byteCount)
            Else
                If Instance.m_bShredUi Then
                    ' A single pass shows only the percentage; with several passes, pass 2 of 3 at
                    ' 512 of 1024 bytes shows "Pass 2 of 3: 50%".
                    If passCount = 1 Then
                        Instance.lblProgress.Text = _
                            String.Format("Erasing file... {1:N0}%...", Instance.m_cDeletedItems + 1, CSng(bytesWritten) / CSng(byteCount) * 100.0F)
                    Else
                        Instance.lblProgress.Text = _
                            String.Format("Erasing file... Pass {1} of {2}: {3:N0}%...", Instance.m_cDeletedItems + 1, pass, passCount, CSng(bytesWritten) / CSng(byteCount) * 100.0F)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub NavigateAway()
        If InvokeRequired Then
            Invoke(New NavigateAwayDelegate(AddressOf NavigateAway))
        Else
            ' Wizard may be Nothing if the page has already left the wizard.
            If Wizard IsNot Nothing Then
                Wizard.GoForward()
            End If
        End If
    End Sub

    Public Overrides Function GetNextPage() As AeroWizardPage
        ' The finish page is told whether every deletion succeeded.
        Return New AeroWizardFinishPage(Me.m_bResult, False, Nothing)
    End Function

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
            ' Forward is possible only once the worker has finished or been cancelled.
            Return m_thread Is Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property KeepInHistory() As Boolean
        Get
            ' Not kept in history, which is why OnPageParentChanged unsubscribes when the page
            ' leaves.
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property AllowResizing() As Boolean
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
            ' The page blocks the screensaver and shutdown for as long as it is shown.
            Return True
        End Get
    End Property
End Class
