''' <summary>
''' One fixed drive on the wipe-free-space page, with its free space. A click anywhere on it
''' selects it.
''' </summary>
Friend Class AeroWizardDrive

    Private m_strDrive As String
    Private m_bSystem As Boolean

    Public Event OnDriveSelected(ByVal sender As AeroWizardDrive)

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A root such as C:\ from Environment.GetLogicalDrives.
    ''' </summary>
    Public Property Drive() As String
        Get
            Return m_strDrive
        End Get
        Set(ByVal value As String)
            m_strDrive = value
            Dim free, total, totalFree As Long
            ' Fills free and total for the label below. For example, 1536 free bytes show as "1.5
            ' KB".
            NativeMethods.GetDiskFreeSpaceEx(value, free, total, totalFree)
            ' Must follow the assignment to m_strDrive, because DriveLabel reads that field.
            lblName.Text = DriveLabel
            lblSpace.Text = String.Format("{0} free of {1}", FileSize.GetFileSize(free), FileSize.GetFileSize(total))
        End Set
    End Property

    Public ReadOnly Property DriveLabel() As String
        Get
            ' Strips only the trailing backslash, so "C:\" gives "Local Disk (C:)".
            Return String.Format("Local Disk ({0})", m_strDrive.TrimEnd("\"c))
        End Get
    End Property

    Public Property IsSystemDrive() As Boolean
        Get
            Return m_bSystem
        End Get
        Set(ByVal value As Boolean)
            m_bSystem = value
            ' Showing or hiding the label keeps it in step with the flag.
            lblSystem.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' The labels cover most of the control and take their own clicks, so each label's Click also
    ''' raises the selection.
    ''' </summary>
    Private Sub OnClicked(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click, lblName.Click, lblSpace.Click, lblSystem.Click
        RaiseEvent OnDriveSelected(Me)
    End Sub

    Private Sub OnMouseEntered(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter, lblName.MouseEnter, lblSpace.MouseEnter, lblSystem.MouseEnter
        ' Also handles the labels, so the highlight is set again when the pointer moves off the
        ' control onto one of them.
        BackColor = Color.FromArgb(229, 243, 251)
    End Sub

    Private Sub OnMouseLeft(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave, lblName.MouseLeave, lblSpace.MouseLeave, lblSystem.MouseLeave
        BackColor = Color.White
    End Sub
End Class
