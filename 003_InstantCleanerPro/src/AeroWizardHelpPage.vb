''' <summary>
''' The About page: name, version and what is left of the trial.
''' </summary>
Friend Class AeroWizardHelpPage

    Public Sub New()
        InitializeComponent()

        lblVersion.Text = "Version " & GetType(AeroWizardHelpPage).Assembly.GetName().Version.ToString()
        If Settings.IsRegistered Then
            lblTrial.Text = "This copy is registered."
        Else
            ' DaysRemaining is -1 when the trial dates cannot be read or the clock was turned back.
            lblTrial.Text = String.Format("Trial version: {0} days and {1} cleans remaining.", _
                                          Math.Max(Settings.DaysRemaining, 0), Settings.CleansRemaining)
        End If
    End Sub

    Public Overrides ReadOnly Property ForwardButtonNecessary() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
