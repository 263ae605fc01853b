''' <summary>
''' The home page: the doors to the jobs that have no other way in.
''' </summary>
Friend Class AeroWizardTaskPage

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub OnScanClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnScan.Click
        Wizard.Page = New AeroWizardScanPage
    End Sub

    Private Sub OnShredClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnShred.Click
        Wizard.Page = New AeroWizardWelcomeShredPage
    End Sub

    Private Sub OnWipeClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnWipe.Click
        Wizard.Page = New AeroWizardWipeFreeSpacePage
    End Sub

    ''' <summary>
    ''' Each job starts from its own link, so Next has nothing to do here.
    ''' </summary>
    Public Overrides ReadOnly Property ForwardButtonNecessary() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
