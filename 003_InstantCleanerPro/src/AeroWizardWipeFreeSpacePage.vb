' Lists each fixed drive as a clickable entry and turns a click into the wizard's forward step.
' The constructor fills the panel once. A click stores the entry in m_ctlClickedControl and calls
' Wizard.GoForward. GetNextPage builds the wiping progress page for that drive only when Settings
' reports a registered or trial run; otherwise it offers the purchase page and gives no next page.
Imports System.Runtime.InteropServices
Imports System.IO

Friend Class AeroWizardWipeFreeSpacePage
    Inherits AeroWizardPage

    Private m_strMsgReg As String = "Please purchase Instant Cleaner Pro in order to be able to wipe free disk space." & vbNewLine & vbNewLine & "Do you want to purchase it now?" ' Do not change

    ''' <summary>
    ''' Stays Nothing until a drive entry is clicked, which keeps CanGoForward false.
    ''' </summary>
    Private m_ctlClickedControl As AeroWizardDrive = Nothing

    Public Sub New()
        InitializeComponent()
        PopulateDrives()
    End Sub

    Private Sub OnDriveSelected(ByVal sender As AeroWizardDrive)
        m_ctlClickedControl = sender
        Wizard.GoForward()
    End Sub

    ''' <summary>
    ''' After the message box the function ends without a Return, so it yields Nothing whatever the
    ''' user answers.
    ''' </summary>
    Public Overrides Function GetNextPage() As AeroWizardPage
        If Settings.IsRegistered OrElse Settings.CanTry Then
            If m_ctlClickedControl Is Nothing Then
                Return Nothing
            Else
                Return New AeroWizardWipingFreeSpaceProgressPage(m_ctlClickedControl.Drive, m_ctlClickedControl.DriveLabel)
            End If
        Else
            Dim dr As DialogResult = MessageBox.Show(m_strMsgReg, "Instant Cleaner Pro", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If dr = DialogResult.Yes Then
                If Not (Wizard Is Nothing) Then
                    Helper.OpenPage("http://www.vendor.example")
                End If
            End If
        End If
    End Function
    Private Sub PopulateDrives()

        Me.pnlDrives.Controls.Clear()

        Dim ctl As AeroWizardDrive = Nothing
        Dim count As Integer
        Dim pt As Point
        Dim itemsCount As Integer, maxCount As Integer, verticalMargin As Integer
        ' For example "C:\Windows" gives "C:\", the same form GetLogicalDrives returns, so the
        ' comparison below can mark the system drive.
        Dim systemRoot As String = Path.GetPathRoot(Environment.ExpandEnvironmentVariables("%WinDir%"))
        count = 0
        pt = New Point(0, 0)
        verticalMargin = 13

        For Each driveRoot As String In Environment.GetLogicalDrives()

            ' this bit checks the drive type, and will restrict the scan to only been available for hard drives.
            If NativeMethods.GetDriveType(driveRoot) = DriveType.Fixed Then

                ctl = New AeroWizardDrive
                ctl.Drive = driveRoot
                ctl.IsSystemDrive = (ctl.Drive = systemRoot)

                ctl.Location = pt
                ctl.Width = Me.pnlDrives.Width
                ctl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                pt.Offset(0, ctl.Height + verticalMargin)
                Me.pnlDrives.Controls.Add(ctl)
                AddHandler ctl.OnDriveSelected, AddressOf OnDriveSelected
                count += 1
            End If
        Next


        ' adjust the layout:

        maxCount = 6

        itemsCount = Math.Min(count, maxCount)

        If (itemsCount > 3) Then

            ' With five entries of height 40, the client height grows by 5*40 + 4*13 = 252 minus
            ' the panel's current height, and is then capped at 300. ctl is the last entry added,
            ' and it is set here because count exceeds three.
            Dim newHeight As Integer = Me.ClientSize.Height - Me.pnlDrives.Height + itemsCount * ctl.Height + (itemsCount - 1) * verticalMargin

            newHeight = Math.Min(newHeight, 300)

            Me.ClientSize = New Size(Me.ClientSize.Width, newHeight)

        End If

        ' With no fixed drive, the hint label moves from the page into the emptied panel.
        If count = 0 Then
            Me.Controls.Remove(Me.lblNoDrives)
            Me.pnlDrives.Controls.Add(Me.lblNoDrives)
            Me.lblNoDrives.Visible = True
        End If

    End Sub


    Public Overrides ReadOnly Property ForwardButtonNecessary() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanGoForward() As Boolean
        Get
            Return Not (m_ctlClickedControl Is Nothing)
        End Get
    End Property
End Class
