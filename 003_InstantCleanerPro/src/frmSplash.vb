Imports System,
        System.ComponentModel,
        System.Drawing,
        System.Drawing.Imaging,
        System.Windows.Forms,
        System.Threading,
        System.Runtime.InteropServices


Partial Class frmSplash
    ''' <summary>
    ''' Opening until the first tick fades the form in, then Open for the rest of its life.
    ''' </summary>
    Private Enum FormStatus
        Open = &H1
        Opening = &H2
    End Enum

    ''' <summary>
    ''' Used as Timer.Interval, which is in milliseconds, so this is one second.
    ''' </summary>
    Private Const ShowFormInterval As Integer = 1000

    Private m_mainForm As frmMain = Nothing
    Private m_formStatus As FormStatus = FormStatus.Opening


    Private m_shownMainForm As Boolean = False
    Private m_img As Image = Nothing

    Public Sub New()
        ' This call is required by the Win Form Designer.
        InitializeComponent()

        Me.SetStyle(ControlStyles.DoubleBuffer _
                    Or ControlStyles.ResizeRedraw _
                    Or ControlStyles.UserPaint, True)

        FormFader.InitializeFadeIn(Me)
        ' Without DWM the border is removed entirely. With DWM, glass fills the window instead.
        If Not Helper.IsDwmEnabled Then
            Me.FormBorderStyle = FormBorderStyle.None
        End If

        ' If no image loads, the form keeps its designer size of 544 x 284.
        m_img = Helper.LoadImageState("splash", "icp")

        If Not (m_img Is Nothing) Then
            Me.Width = m_img.Width()
            Me.Height = m_img.Height()
        End If

    End Sub  'New

    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        MyBase.OnHandleCreated(e)

        If Not (Me.DesignMode) Then
            If Helper.IsDwmEnabled Then
                ' Margins of -1 extend the glass frame over the whole client area.
                Dim margins As New NativeMethods.MARGINS(-1)
                NativeMethods.DwmExtendFrameIntoClientArea(Me.Handle, margins)
            End If
        End If

    End Sub 'OnHandleCreated


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        If Helper.IsDwmEnabled Then
            ' With the glass extended, black paints as glass, so only the image shows.
            e.Graphics.FillRectangle(Brushes.Black, Me.ClientRectangle)
        End If

        If Not (m_img Is Nothing) Then
            Dim imageSize As New RectangleF(0, 0, m_img.Width, m_img.Height)
            ' Centers the image. A 500 x 250 image in a 544 x 284 client area is drawn at (22,
            ' 17).
            Dim myBounds As New RectangleF((Me.ClientSize.Width - imageSize.Width) / 2, _
                                           (Me.ClientSize.Height - imageSize.Height) / 2, _
                            imageSize.Width, imageSize.Height)
            e.Graphics.DrawImage(m_img, myBounds, imageSize, GraphicsUnit.Pixel)
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' &H84 is WM_NCHITTEST. Answering HTCAPTION lets the borderless window be dragged from any
        ' point.
        If (m.Msg = &H84) Then
            m.Result = NativeMethods.HTCAPTION
        Else
            MyBase.WndProc(m)
        End If
    End Sub 'WndProc

    Private Sub OnFormLoaded(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        Me.Visible = True
        splashTimer.Enabled = True

    End Sub 'OnFormLoaded

    ''' <summary>
    ''' The first tick fades in. The second sets the 1000 ms interval. The third starts the main
    ''' form thread. Later ticks close the splash once the main form is opaque. The Interval test
    ''' works only while the designer interval is not 1000.
    ''' </summary>
    Private Sub OnTimerTick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles splashTimer.Tick

        ' Stopped during handling so that a slow fade does not queue another tick.
        splashTimer.Stop()

        If (m_formStatus = FormStatus.Opening) Then
            ' Fade in the form when we first show it.
            If Not (Program.isBackground) Then
                FormFader.FadeIn(Me)
            End If
            m_formStatus = FormStatus.Open

        ElseIf (m_formStatus = FormStatus.Open) Then
            ' If this is the first time we're called, we need to set the Timer
            ' interval.  Otherwise, we need to check if it's time to show the
            ' next form.
            If (splashTimer.Interval = ShowFormInterval) Then
                ' If already showed thte next form, check if the next form is displayed on
                ' screen.  If it's displayed, we need to close this splash form.
                If (m_shownMainForm) Then
                    If (Not (m_mainForm Is Nothing)) Then
                        If (FormFader.IsOpaque(m_mainForm)) Then
                            ' Make sure we don't enter the Tick event handler again.
                            splashTimer.Enabled = False
                            splashTimer.Dispose()

                            ' Close this form.
                            If Not (Program.isBackground) Then
                                FormFader.InitializeFadeOut(Me)
                                FormFader.FadeOut(Me)
                            End If
                            Me.Close()
                            Return
                        End If
                    End If

                    ' Else, this is the first time we are called.
                Else
                    ' We need to preload the next form.  In this case, we'll try to preload
                    ' frmMain as soon as possible.  We do this by spinning off a thread
                    ' which will create the form.
                    m_shownMainForm = True
                    splashTimer.Start()
                    Dim thrdMainForm As New System.Threading.Thread(AddressOf StartICPThread)
                    ' Windows Forms needs an STA thread to host a form and its message loop.
                    thrdMainForm.ApartmentState = System.Threading.ApartmentState.STA
                    thrdMainForm.Start()
                    Return
                End If
            Else
                ' We need to set the Interval of the Timer for the splash form to wait so 
                ' that the user sees it.  This helps improves the User Interface experience.
                splashTimer.Interval = ShowFormInterval
            End If
        End If

        ' Start the Timer again.
        splashTimer.Start()

    End Sub 'OnTimerTick

    ''' <summary>
    ''' Runs on its own thread with its own message loop through Application.Run. The splash timer
    ''' checks m_mainForm from the UI thread.
    ''' </summary>
    Private Sub StartICPThread()
        Try
            m_mainForm = New frmMain()

            Dim applicationContext As New ApplicationContext()

            applicationContext.MainForm = m_mainForm
            Application.EnableVisualStyles()
            Application.DoEvents()
            m_mainForm.ShowDialogEx(Program.isBackground, Program.isShred)

            ' The splash belongs to the UI thread, so its owner is set there.
            Try
                BeginInvoke(New MethodInvoker(Sub() Me.Owner = applicationContext.MainForm))
            Catch exception As InvalidOperationException
                ' The splash has already closed: there is nothing left to own.
            End Try
            Application.Run(applicationContext)

        Catch exception As Exception
            ' Without its main form the program cannot go on, and the splash would wait for it
            ' forever: the error is shown and the program ends.
            Program.ShowGenericError(exception)
            Program.Exiting = True
            Application.Exit()
        End Try

    End Sub 'StartICPThread

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams

            If Helper.IsDwmEnabled Then
                ' Remove the window drop shadow from the title bar.
                cp.Style = cp.Style And Not (NativeMethods.WS_DLGFRAME Or NativeMethods.WS_BORDER)
            End If

            Return cp
        End Get
    End Property
End Class 'frmSplash
