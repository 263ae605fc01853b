''' <summary>
''' Base of every wizard page. The container shows one page at a time and asks it what it allows.
''' </summary>
Public Class AeroWizardPage
    Inherits UserControl

    Private m_title As String = ""
    Private m_firstTime As Boolean = True
    Private m_usualSize As Size
    Friend m_wizard As AeroWizardContainer

    ''' <summary>
    ''' A page taller than the window (Options) scrolls. The pages whose designer sets no size (the
    ''' progress pages) are laid out for 560 x 300, so their anchored controls stay on the page.
    ''' </summary>
    Public Sub New()
        AutoScroll = True
        Size = New Size(560, 300)
    End Sub

    Public Property Title() As String
        Get
            Return m_title
        End Get
        Set(ByVal value As String)
            m_title = value
            If m_wizard IsNot Nothing Then m_wizard.OnPageTitleChanged(Me)
        End Set
    End Property

    Public ReadOnly Property Wizard() As AeroWizardContainer
        Get
            Return m_wizard
        End Get
    End Property

    ''' <summary>True while the first Reload of this page runs.</summary>
    Public ReadOnly Property IsFirstTime() As Boolean
        Get
            Return m_firstTime
        End Get
    End Property

    ''' <summary>The size the page was designed with (before the container docks it).</summary>
    Public ReadOnly Property UsualSize() As Size
        Get
            Return m_usualSize
        End Get
    End Property

    Public Function GetParentForm() As Form
        Return FindForm()
    End Function

    ''' <summary>Called by the container when it takes the page, before docking.</summary>
    Friend Sub Attach(ByVal wizard As AeroWizardContainer)
        If m_usualSize.IsEmpty Then m_usualSize = Size
        m_wizard = wizard
    End Sub

    Friend Sub DoReload()
        Reload()
        m_firstTime = False
    End Sub

    Public Overridable Function GetNextPage() As AeroWizardPage
        Return Nothing
    End Function

    Public Overridable Sub Reload()
    End Sub

    Public Overridable Sub CancelOperations()
    End Sub

    Public Overridable ReadOnly Property IsBusy() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property CanClose() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property CanGoForward() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property ForwardButtonNecessary() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property KeepInHistory() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property ShouldPreventScreensaverAndShutdown() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property AllowResizing() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property IsFinishedTask() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property AcceptsBack() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property RequiresElevated() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
