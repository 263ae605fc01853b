Imports InstantCleanerPro.Extensibility

''' <summary>
''' frmShuttingDown counts down the time before the windows is shutdown
''' </summary>
Friend Class frmShuttingDown
    Inherits System.Windows.Forms.Form

#Region "Fields"
    Private Shared s_frm As frmShuttingDown
    Private Const s_iTimeOut = 30

    Private m_iCounter As Integer = 0
    Private m_fLastChoice As Boolean = True

#End Region

#Region "Methods"

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Creates and shows new frmShuttingDown
    ''' </summary>
    ''' <returns>True is a new frmShuttingDown was created, otherwise false</returns>
    '''-----------------------------------------------------------------------------
    Public Shared Function Create(ByVal page As AeroWizardPage) As Boolean

        ' The form is shown only for an automated run or a queued shutdown. Otherwise this returns
        ' False and does nothing.
        If Not page.Wizard.IsAutomated AndAlso Not DeferredShutdown.IsShutdownQueued Then
            Return False
        End If

        ' At most one form exists at a time; a second call returns False.
        If s_frm Is Nothing Then

            DeferredShutdown.Clear()

            s_frm = New frmShuttingDown
            s_frm.Owner = page.GetParentForm
            s_frm.Show()
            ' Runs the first tick at once so the label shows 30 seconds instead of the designer
            ' text. The counter then reads 1 when the timer first fires.
            s_frm.OnTimerTick(s_frm, EventArgs.Empty)
            NativeMethods.SetForegroundWindow(s_frm.Handle)

            Return True

        End If

        Return False

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Destroys the frmShuttingDown
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Public Shared Sub Destroy()
        If s_frm IsNot Nothing Then
            s_frm = Nothing
        End If
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Shuts down the computer
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Public Sub Shutdown(ByVal cancel As Boolean, Optional ByVal ignoreClose As Boolean = False)
        ' The default True means a close from the title bar, before any choice, cancels the
        ' shutdown.
        m_fLastChoice = cancel

        ' Stopped first so no later tick starts the shutdown again.
        timerShutDown.Enabled = False
        timerShutDown.Stop()

        If Not cancel Then
            NativeMethods.ShutdownWindows()
        End If

        frmShuttingDown.Destroy()

        ' OnFormClosing passes True because the form is already closing.
        If Not ignoreClose Then
            Close()
        End If
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Triggers when the Shutdown button is clicked
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Private Sub OnShutdownClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnShutdown.Click
        Shutdown(False)
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Triggers when the Cancel button is clicked
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Private Sub OnCancelClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Shutdown(True)
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Triggers when the form is closed
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Private Sub OnFormClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Only a close before any choice (the timer still counts) makes one; after Shutdown the
        ' request is not made twice.
        If timerShutDown.Enabled Then Shutdown(m_fLastChoice, True)
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Triggers every second
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Private Sub OnTimerTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timerShutDown.Tick

        ' The counter grows by one on each 1000 ms tick, so the tick that finds it at 30 comes
        ' about 30 seconds after Create.
        If m_iCounter >= s_iTimeOut Then
            Shutdown(False)
            Return
        End If

        Dim iSecondsLeft As Integer = s_iTimeOut - m_iCounter
        ' A count of 1 reads "1 second"; a count of 2 or more reads "seconds".
        lblInfo.Text = "The process is completed. Windows will shut down in " _
        & iSecondsLeft.ToString & " second" & CStr(IIf(iSecondsLeft > 1, "s", "")) & "."
        m_iCounter += 1

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)

        'Add any initialization after the InitializeComponent() call.
        Helper.SetAccessible(Me)

        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle

        'Manually position the form
        Dim position As New Point
        ' Places the form in the bottom-right corner of the working area with an 8 pixel margin.
        ' It is measured after the border style is set, so Width and Height are final. For an area
        ' 1920 wide and a form 331 wide, X is 1581.
        With position
            .X = SystemInformation.WorkingArea.Width
            .X -= Width + 8
            .Y = SystemInformation.WorkingArea.Height
            .Y -= Height + 8
        End With

        Location = position

    End Sub

#End Region

End Class
