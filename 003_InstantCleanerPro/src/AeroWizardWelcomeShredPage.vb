''' <summary>
''' Shred welcome page that saves its hide checkbox to ShowWelcomeShredPage before moving to the
''' shred details page and, on reload, restores it and skips ahead when hidden and IsFirstTime
''' holds.
''' </summary>
Class AeroWizardWelcomeShredPage

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Overrides Function GetNextPage() As AeroWizardPage
        If cbHide.Checked Then
            Settings.WriteInteger(Settings.ShowWelcomeShredPage, Settings.DoNot)
        Else
            Settings.WriteInteger(Settings.ShowWelcomeShredPage, Settings.Always)
        End If

        Return New AeroWizardShredDetailsPage()
    End Function

    Public Overrides Sub Reload()
        Select Case Settings.ReadInteger(Settings.ShowWelcomeShredPage)
            Case Settings.Always
                cbHide.Checked = False

            Case Settings.DoNot
                cbHide.Checked = True
                If IsFirstTime Then
                    ' Unlike the main welcome page, the wizard is not recentered before skipping.
                    Wizard.GoForward()
                End If

        End Select

        MyBase.Reload()
    End Sub
End Class
