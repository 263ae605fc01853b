Imports Microsoft.Win32
Imports Xunit

Public Class StartTests
   <Fact>
   Public Sub FirstStartRecordsTheTrialThatAboutReports()
      Registry.CurrentUser.DeleteSubKeyTree("Software\InstantCleaner Pro", False)
      Registry.CurrentUser.DeleteSubKeyTree("Software\Classes\{2395B1D6-B846-4982-AA3E-16CB21C8ECF0}", False)

      StartProgramUntil("", AddressOf TrialRecorded)

      Assert.Equal(7, Settings.DaysRemaining)
      Assert.Equal(14, Settings.CleansRemaining)
      Assert.Contains("7 days and 14 cleans", New AeroWizardHelpPage().lblTrial.Text)
   End Sub
End Class
