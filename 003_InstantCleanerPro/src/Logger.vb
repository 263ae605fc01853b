Imports System.IO

''' <summary>
''' Appends lines to the log file when Settings.LoggingMethod is 1 (normal) or 2 (detailed).
''' </summary>
Friend Class Logger
   Private Shared ReadOnly s_lock As New Object

   ''' <summary>
   ''' %LocalAppData%\InstantCleaner Pro\InstantCleanerPro.log
   ''' </summary>
   Public Shared ReadOnly Property LogFilePath() As String
      Get
         Return Path.Combine(If(Environment.GetEnvironmentVariable("LOCALAPPDATA"), Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)), "InstantCleaner Pro", "InstantCleanerPro.log")
      End Get
   End Property

   Public Shared Sub AppendLine(ByVal format As String, ByVal ParamArray args As Object())
      If Settings.LoggingMethod = 0 Then Return
      SyncLock s_lock
         Directory.CreateDirectory(Path.GetDirectoryName(LogFilePath))
         File.AppendAllText(LogFilePath, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}{2}", Date.Now, String.Format(format, args), Environment.NewLine))
      End SyncLock
   End Sub

   ''' <summary>Opens the log with the system's program for it; where there is none, says so, as Helper.OpenPage does.</summary>
   Public Shared Sub OpenLogFile()
      If Not File.Exists(LogFilePath) Then Return
      Try
         Process.Start(LogFilePath)
      Catch
         MessageBox.Show("Unable to open the log file " & LogFilePath, "Instant Cleaner Pro", _
            MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End Try
   End Sub
End Class
