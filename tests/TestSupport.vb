Imports Xunit

' The pages are Windows Forms controls driven from one message loop, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestSupport
   ''' <summary>Pumps the message loop until the condition holds; False when the time runs out.</summary>
   Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30) As Boolean
      Dim deadline As Date = Date.Now.AddSeconds(seconds)
      Do Until condition()
         If Date.Now > deadline Then Return False
         Application.DoEvents()
         Threading.Thread.Sleep(20)
      Loop
      Return True
   End Function
End Module
