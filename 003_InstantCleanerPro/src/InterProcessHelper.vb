Imports System.Runtime.InteropServices

''' <summary>
''' Passes file paths between processes through the named 4096-byte mapping "ICP_ShredderSupport".
''' Layout: an Int32 count, then for each file an Int32 byte length followed by UTF-16 bytes with no
''' terminator. Example: {"C:\a"} takes 4 + 4 + 8 = 16 bytes.
''' </summary>
Friend Class InterProcessHelper
   Private Const MappingSize As Integer = &H1000
   Private Const MappingName As String = "ICP_ShredderSupport"
   Private Const g_cbInt As Integer = 4
   Private Const g_iOffData As Integer = 4

   Public Shared PingMutex As Threading.Mutex
   Private Shared g_hMap As IntPtr = IntPtr.Zero
   Private Shared g_pData As IntPtr = IntPtr.Zero

   Public Shared Function EnsureMapping() As Boolean
      ' The mapping handle is kept for the life of the process. A new view is mapped on every
      ' call, and each public method unmaps it at the end.
      If g_hMap.Equals(IntPtr.Zero) Then
         'PAGE_READWRITE
         g_hMap = NativeMethods.CreateFileMapping(NativeMethods.InvalidHandleValue, IntPtr.Zero, 4, 0, MappingSize, MappingName)
      End If
      If g_hMap.Equals(IntPtr.Zero) Then
         g_pData = IntPtr.Zero
      Else
         'FILE_MAP_ALL_ACCESS
         g_pData = NativeMethods.MapViewOfFile(g_hMap, &HF001F, 0, 0, MappingSize)
      End If
      Return g_pData.Equals(IntPtr.Zero) = False
   End Function

   Public Shared Sub SetSelectedFiles(ByVal args As String())
      Dim ptr As IntPtr
      Dim buffer As Byte()
      Dim i As Integer

      ' If the mapping cannot be created or mapped, nothing is written.
      If EnsureMapping() = False Then Return

      Marshal.WriteInt32(g_pData, args.Length) 'For the number of files

      'Set iOffData to the end of our header (aka the first 4 bytes)
      ptr = New IntPtr(g_pData.ToInt64() + g_iOffData)

      'Loop through the array, setting strings in our data block
      For i = 0 To args.Length - 1
         buffer = System.Text.Encoding.Unicode.GetBytes(args(i))
         ' A file whose length and name would run past the view is left out, with those after it.
         If ptr.ToInt64() - g_pData.ToInt64() + g_cbInt + buffer.Length > MappingSize Then Exit For
         'Copy the length of the array at this pointer
         Marshal.WriteInt32(ptr, buffer.Length)
         '+ 4 for the size we just wrote
         ptr = New IntPtr(ptr.ToInt64() + g_cbInt)
         'Copy the array at this pointer
         Marshal.Copy(buffer, 0, ptr, buffer.Length)
         '+ buffer.Length for the size we just wrote
         ptr = New IntPtr(ptr.ToInt64() + buffer.Length)
      Next i
      ' The count holds only the files written.
      Marshal.WriteInt32(g_pData, i)

      NativeMethods.UnmapViewOfFile(g_pData)
   End Sub

   Public Shared Function GetSelectedFiles() As String()
      Dim ptr As IntPtr
      Dim i As Integer
      Dim buffer As Byte()

      If EnsureMapping() = False Then Return New String() {}

      'The first 4 bytes hold how many files this block is holding
      Dim cFiles As Integer = Marshal.ReadInt32(g_pData)
      ' (4096 - 4) \ 4 = 1023 is the most entries that can fit, which happens when every string is
      ' empty.
      If cFiles < 0 OrElse cFiles > (MappingSize - g_iOffData) \ g_cbInt Then
         NativeMethods.UnmapViewOfFile(g_pData)
         Return New String() {}
      End If

      Dim arr(cFiles - 1) As String
      Dim offset As Integer = g_iOffData

      ptr = New IntPtr(g_pData.ToInt64() + g_iOffData)
      Dim sLength As Integer

      For i = 0 To arr.Length - 1
         ' Each length prefix must lie fully inside the 4096 bytes. Otherwise the whole result is
         ' discarded.
         If offset > MappingSize - g_cbInt Then
            NativeMethods.UnmapViewOfFile(g_pData)
            Return New String() {}
         End If
         'Get the length of the string
         sLength = Marshal.ReadInt32(ptr)
         '+ 4 for the size we just got
         ptr = New IntPtr(ptr.ToInt64() + g_cbInt)
         offset += g_cbInt
         ' A string must fit in the bytes that remain. Any bad value returns an empty array rather
         ' than partial data.
         If sLength < 0 OrElse sLength > MappingSize - offset Then
            NativeMethods.UnmapViewOfFile(g_pData)
            Return New String() {}
         End If
         'Redim this array to the length of the string
         ReDim buffer(sLength - 1)
         Marshal.Copy(ptr, buffer, 0, sLength)
         'Copy the string back to the array
         arr(i) = System.Text.Encoding.Unicode.GetString(buffer)
         '+ sLength for the size we just read
         ptr = New IntPtr(ptr.ToInt64() + sLength)
         offset += sLength
      Next i

      NativeMethods.UnmapViewOfFile(g_pData)

      Return arr
   End Function
End Class
