' Shows one shared notification window near the bottom-right of the screen's working area when an
' automated wizard reaches an update page and the auto-update setting matches. CreateNotify and
' CreateDownloadAndNotify each check the configured method, then Create builds at most one
' instance and ties it to the page's wizard and owner form. Next moves the wizard forward. Close
' takes the wizard out of automation and resets it to a welcome page. Any wizard page change
' destroys the window, and outside close attempts are cancelled and handled like the Close button.
Imports System.ComponentModel

''' <summary>
''' frmNotify notifies the user that a new update is available
''' </summary>
Friend Class frmNotify
    Inherits System.Windows.Forms.Form

#Region "Fields"
    Private Shared s_frm As frmNotify
    ''' <summary>
    ''' True only while Destroy is closing the form, so OnFormClosing lets that close go ahead
    ''' instead of cancelling it.
    ''' </summary>
    Private Shared s_fDestroying As Boolean = False

    ''' <summary>
    ''' WithEvents lets the wizard's PageChanged event reach OnWizardPageChanged once Create assigns
    ''' this field.
    ''' </summary>
    Private WithEvents wizard As AeroWizardContainer

#End Region


#Region "Methods"

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Creates and shows new frmNotify
    ''' </summary>
    ''' <returns>True is a new frmNotify was created, otherwise false</returns>
    '''-----------------------------------------------------------------------------
    Public Shared Function CreateNotify(ByVal page As AeroWizardPage) As Boolean

        If Settings.AutoUpdate AndAlso Settings.AutoUpdateMethodType = AutoUpdateType.Notify Then
            Return Create(page)
        End If

        Return False

    End Function

    Public Shared Function CreateDownloadAndNotify(ByVal page As AeroWizardPage) As Boolean

        If Settings.AutoUpdate AndAlso Settings.AutoUpdateMethodType = AutoUpdateType.DownloadAndNotify Then
            Return Create(page)
        End If

        Return False

    End Function

    Private Shared Function Create(ByVal page As AeroWizardPage) As Boolean
        ' Returns False when the wizard is not automated or an instance already exists, so
        ' repeated calls never stack windows.
        If page.Wizard.IsAutomated AndAlso s_frm Is Nothing Then

            s_frm = New frmNotify
            s_frm.Owner = page.GetParentForm
            s_frm.wizard = page.Wizard
            s_frm.Show()

            NativeMethods.SetForegroundWindow(s_frm.Handle)

            Return True

        End If

        Return False

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Destroys the frmNotify
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Public Shared Sub Destroy()
        If s_frm IsNot Nothing Then
            ' The flag must be set before Close and cleared after, and s_frm is reset last so that
            ' a later Create can build a fresh window.
            s_fDestroying = True
            s_frm.Close()
            s_fDestroying = False
            s_frm = Nothing
        End If
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Triggers when the Next button is clicked
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Private Sub OnNextClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click, btnNext2.Click
        ' With no wizard attached, the button only removes the window.
        If wizard Is Nothing Then
            frmNotify.Destroy()
        Else
            wizard.GoForward()
        End If
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Triggers when the close button is clicked
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Private Sub OnCloseClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        If wizard Is Nothing Then
            frmNotify.Destroy()
        Else
            ' Turning automation off makes later Create calls for this wizard return False until
            ' it is automated again.
            wizard.IsAutomated = False

            wizard.Reset(New AeroWizardWelcomePage)
        End If
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Triggers when the page changes
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Public Sub OnWizardPageChanged(ByVal page As AeroWizardPage) Handles wizard.PageChanged
        frmNotify.Destroy()
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Triggers when the form is closed
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Private Sub OnFormClosing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' A close not started by Destroy, such as from the title bar, is cancelled and handled
        ' like the Close button, so the window never goes away while s_frm still points to it.
        If Not s_fDestroying Then
            e.Cancel = True
            OnCloseClicked(sender, EventArgs.Empty)
        End If
    End Sub

#End Region


#Region "Constructor"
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
        With position
            ' For example, a 1920x1040 working area and a 300x120 form give a location of (1612,
            ' 912), which leaves an 8-pixel gap from the right and bottom edges.
            .X = SystemInformation.WorkingArea.Width
            .X -= Width + 8
            .Y = SystemInformation.WorkingArea.Height
            .Y -= Height + 8
        End With

        Location = position

        'hide and show components
        If Settings.AutoUpdateMethodType = AutoUpdateType.Notify Then
            Me.lblInfo.Visible = False
            Me.btnNext.Visible = False

            Me.lblInfo2.Visible = True
            Me.btnNext2.Visible = True

            ' The elevation shield is shown only on Windows Vista or later.
            Helper.ToggleShield(Me.btnNext2, Helper.IsMinWindowsVista)

            ' The two method types lead to separate layouts. If neither matches, the designer's
            ' visibility settings stay as they are.
            Exit Sub

        End If

        If Settings.AutoUpdateMethodType = AutoUpdateType.DownloadAndNotify Then
            Me.lblInfo.Visible = True
            Me.btnNext.Visible = True

            Me.lblInfo2.Visible = False
            Me.btnNext2.Visible = False

            Helper.ToggleShield(Me.btnNext, Helper.IsMinWindowsVista)

            Exit Sub

        End If


    End Sub
#End Region

End Class
