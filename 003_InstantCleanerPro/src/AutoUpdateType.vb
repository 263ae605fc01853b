''' <summary>
''' How the automated update check goes on, in the order of the Options list (cmbAutoupdate).
''' </summary>
Friend Enum AutoUpdateType
   Notify = 0
   DownloadAndNotify = 1
   DownloadAndInstall = 2
End Enum
