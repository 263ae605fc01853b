Friend Class FileSize
   ''' <summary>
   ''' Formats a byte count as bytes, KB, MB or GB, e.g. 1536 gives "1.5 KB".
   ''' </summary>
   Public Shared Function GetFileSize(ByVal size As Long) As String
      If size < 1024 Then Return String.Format("{0} bytes", size)
      If size < 1024L * 1024 Then Return String.Format("{0:0.#} KB", size / 1024)
      If size < 1024L * 1024 * 1024 Then Return String.Format("{0:0.#} MB", size / (1024L * 1024))
      Return String.Format("{0:0.##} GB", size / (1024L * 1024 * 1024))
   End Function
End Class
