Imports Xunit

''' <summary>
''' A first start on a freshly cleared machine must record a trial of 7 days and 14 cleans, which
''' the help page then reports.
''' </summary>
Public Class StartTests
   <Fact>
   Public Sub FirstStartRecordsTheTrialThatAboutReports()
      NewMachine()

      StartProgramUntil("", AddressOf TrialRecorded)

      Assert.Equal(7, Settings.DaysRemaining)
      Assert.Equal(14, Settings.CleansRemaining)
      Assert.Contains("7 days and 14 cleans", New AeroWizardHelpPage().lblTrial.Text)
   End Sub
End Class
