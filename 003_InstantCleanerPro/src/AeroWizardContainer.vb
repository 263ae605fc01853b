''' <summary>
''' Hosts one AeroWizardPage at a time, keeps the history for Back and tells the main form what
''' the shown page allows.
''' </summary>
Public Class AeroWizardContainer
    Inherits UserControl

    Public Event PageChanged(ByVal page As AeroWizardPage)
    Public Event PageTitleChanged(ByVal page As AeroWizardPage)
    Public Event CanGoForwardChanged(ByVal canGoForward As Boolean)
    Public Event CanGoBackChanged(ByVal canGoBack As Boolean)
    Public Event ForwardButtonNecessaryChanged(ByVal isNecessary As Boolean)
    Public Event CanCloseChanged(ByVal canClose As Boolean)
    Public Event RequestedClose(ByVal force As Boolean)

    Private Shared s_instance As AeroWizardContainer
    Private m_page As AeroWizardPage
    Private m_history As New Stack(Of AeroWizardPage)
    Private m_isAutomated As Boolean
    Private m_centerToScreen As Boolean

    Public Sub New()
        s_instance = Me
    End Sub

    Public Shared ReadOnly Property GlobalInstance() As AeroWizardContainer
        Get
            Return s_instance
        End Get
    End Property

    Public Property Page() As AeroWizardPage
        Get
            Return m_page
        End Get
        Set(ByVal value As AeroWizardPage)
            Navigate(value, True)
        End Set
    End Property

    Public Property IsAutomated() As Boolean
        Get
            Return m_isAutomated
        End Get
        Set(ByVal value As Boolean)
            m_isAutomated = value
        End Set
    End Property

    ''' <summary>Setting it to True centres the parent form on its screen.</summary>
    Public Property CenterToScreen() As Boolean
        Get
            Return m_centerToScreen
        End Get
        Set(ByVal value As Boolean)
            m_centerToScreen = value
            Dim f As Form = FindForm()
            If value AndAlso f IsNot Nothing Then
                Dim area As Rectangle = Screen.FromControl(f).WorkingArea
                f.Location = New Point(area.Left + (area.Width - f.Width) \ 2, area.Top + (area.Height - f.Height) \ 2)
            End If
        End Set
    End Property

    Public ReadOnly Property CanClose() As Boolean
        Get
            Return m_page Is Nothing OrElse m_page.CanClose
        End Get
    End Property

    Public ReadOnly Property IsBusy() As Boolean
        Get
            Dim p As AeroWizardPage = m_page
            Return p IsNot Nothing AndAlso p.IsBusy
        End Get
    End Property

    Public ReadOnly Property CanGoBack() As Boolean
        Get
            Return m_history.Count > 0
        End Get
    End Property

    ''' <summary>Moves to the page the shown page names; Nothing keeps the wizard where it is.</summary>
    Public Sub GoForward()
        If m_page Is Nothing OrElse Not m_page.CanGoForward Then Exit Sub
        Dim nextPage As AeroWizardPage = m_page.GetNextPage()
        If nextPage IsNot Nothing Then Navigate(nextPage, True)
    End Sub

    Public Sub GoBack()
        If m_history.Count > 0 Then Navigate(m_history.Pop(), False)
    End Sub

    Public Sub Reset(ByVal page As AeroWizardPage)
        m_history.Clear()
        Navigate(page, False)
    End Sub

    ''' <summary>Forgets the pages kept for Back.</summary>
    Public Sub ClearHistory()
        m_history.Clear()
    End Sub

    Public Sub ForceClose()
        RaiseEvent RequestedClose(True)
    End Sub

    Public Sub CanCloseChange(ByVal canClose As Boolean)
        RaiseEvent CanCloseChanged(canClose)
    End Sub

    Public Sub ForwardButtonNecessaryChange(ByVal isNecessary As Boolean)
        RaiseEvent ForwardButtonNecessaryChanged(isNecessary)
    End Sub

    Friend Sub OnPageTitleChanged(ByVal page As AeroWizardPage)
        If page Is m_page Then RaiseEvent PageTitleChanged(page)
    End Sub

    ''' <summary>
    ''' The state events and PageChanged go out before the page's Reload, so what Reload pushes
    ''' wins, and a handler that navigates elsewhere (frmMain's reset) is not undone.
    ''' </summary>
    Private Sub Navigate(ByVal page As AeroWizardPage, ByVal keepOld As Boolean)
        Dim old As AeroWizardPage = m_page
        If old IsNot Nothing Then
            If old.IsBusy Then old.CancelOperations()
            If keepOld AndAlso old.KeepInHistory Then m_history.Push(old)
            Controls.Remove(old)
        End If

        m_page = page
        page.Attach(Me)
        page.Dock = DockStyle.Fill
        Controls.Add(page)
        page.Visible = True

        RaiseEvent PageTitleChanged(page)
        RaiseEvent CanGoBackChanged(CanGoBack)
        RaiseEvent CanCloseChanged(page.CanClose)
        RaiseEvent CanGoForwardChanged(page.CanGoForward)
        RaiseEvent ForwardButtonNecessaryChanged(page.ForwardButtonNecessary AndAlso page.CanGoForward)

        RaiseEvent PageChanged(page)
        If page IsNot m_page Then Exit Sub
        page.DoReload()
        ' An automated run (scheduled scan, "Clean" hotkey, update check) goes on by itself.
        If m_isAutomated AndAlso page Is m_page Then GoForward()
    End Sub

    ''' <summary>The wizard starts on the welcome page when nobody gave it one before it is shown.</summary>
    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        If m_page Is Nothing Then Page = New AeroWizardWelcomePage
    End Sub
End Class
