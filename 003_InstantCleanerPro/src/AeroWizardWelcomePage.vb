''' <summary>
''' Welcome page that saves its hide checkbox to ShowWelcomePage when leaving and, on reload,
''' restores it, skipping ahead at once when hidden and IsFirstTime holds.
''' </summary>
Class AeroWizardWelcomePage

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides Function GetNextPage() As AeroWizardPage
        If (cbHide.Checked) Then
            Settings.WriteInteger(Settings.ShowWelcomePage, Settings.DoNot)
        Else
            Settings.WriteInteger(Settings.ShowWelcomePage, Settings.Always)
        End If

        Return New AeroWizardTaskPage()
    End Function


    Public Overrides Sub Reload()
        ' Any stored value other than Always or DoNot matches no case, leaving cbHide unchanged.
        Select Case Settings.ReadInteger(Settings.ShowWelcomePage)
            Case Settings.Always
                cbHide.Checked = False

            Case Settings.DoNot
                cbHide.Checked = True
                If IsFirstTime Then
                    Wizard.CenterToScreen = True
                    Wizard.GoForward()
                End If
        End Select

        MyBase.Reload()
    End Sub
End Class
