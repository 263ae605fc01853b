''' <summary>Static class holding information about whether 
''' an Instant Cleaner Pro restart or shutdown was queued 
''' while it was running</summary>
Friend Class DeferredShutdown
   Private Shared m_fQueuedShutdown As Boolean = False

   ''' <summary>
   ''' The flag is set before the event fires, so handlers already see IsShutdownQueued = True.
   ''' </summary>
   Public Shared Sub QueueShutdown()
      ' Remember that a shutdown was queued
      m_fQueuedShutdown = True
      ' Fire the event that the shutdown is queued
      Try
         ' An exception in a handler is swallowed and stops any later handlers. The flag stays set
         ' either way.
         RaiseEvent OnShutdownQueued()
      Catch
      End Try
   End Sub

   Public Shared Function IsShutdownQueued() As Boolean
      Return m_fQueuedShutdown
   End Function

   Public Shared Sub Clear()
      ' Forget that a shutdown was queued
      m_fQueuedShutdown = False
      ' Fire the event that the shutdown is cleared
      Try
         ' Both Clear and QueueShutdown raise the same event, so handlers must read
         ' IsShutdownQueued to tell them apart.
         RaiseEvent OnShutdownQueued()
      Catch
      End Try
	End Sub

	Public Shared Event OnShutdownQueued()
End Class
