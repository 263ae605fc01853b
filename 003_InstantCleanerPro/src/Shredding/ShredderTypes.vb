Namespace Shredding
 ''' <summary>
 ''' The overwrite methods, in the order of the Options list (Settings.ShredderMethod is its index).
 ''' </summary>
 Friend Enum ShredderType
  Normal = 0
  DoD5520 = 1
  NSA = 2
  Gutmann = 3
 End Enum

 Friend Class ShredderConst
  Public Shared s_rand As New Random()

  ''' <summary>
  ''' Size of the next write: what remains, at most one 65536-byte pass buffer.
  ''' </summary>
  Public Shared Function NextWriteSize(ByVal remaining As Long) As Integer
   Return CInt(Math.Min(remaining, 65536))
  End Function
 End Class
End Namespace
