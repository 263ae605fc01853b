''' <summary>
''' Counters of the current session, shared with the plug-ins.
''' </summary>
Public Class Statistics
   Public Shared TotalScans As Long
   Public Shared FilesRemoved As Long
   Public Shared RegistryEntriesRemoved As Long
   Public Shared FilesDetected As Long
   Public Shared RegistryEntriesDetected As Long
End Class
