' Deletes files and folders by first overwriting their contents with one of four pass schemes,
' then renaming them through a run of letter names, and finally deleting them. An item that cannot
' be processed is recorded in a registry queue so that ProcessQueue can retry it later. The
' shredder classes share a SecureOverwrite contract: write Length bytes from the stream's current
' position, seeking back by Length before each further pass, and return False on any exception.
' They report progress to the deletion wizard page. FreeDiskSpaceWiper reuses the same shredders
' to fill a drive's free space with temporary files. Pass buffers are filled lazily on first use
' and kept in shared fields for later calls.
Namespace Shredding
 Friend Class Shredder
  ''' <summary>
  ''' Counters are shared across all calls; AlertDeleting resets them before a new run.
  ''' </summary>
  Public Shared FilesRemoved As Integer = 0
  Public Shared FilesQueued As Integer = 0

  Public Shared Sub AlertDeleting()
   FilesRemoved = 0
   FilesQueued = 0
  End Sub
  ''' <summary>
  ''' Uses the shredding method from Settings when the caller does not name one.
  ''' </summary>
  Public Shared Sub SecureDeleteRecursive(ByVal FolderName As String, Optional ByVal QueueIfLocked As Boolean = True)
   SecureDeleteRecursive(FolderName, Settings.ShredderMethodType, QueueIfLocked)
  End Sub

  ''' <summary>
  ''' Shreds all files first, then recurses into subfolders, then renames and removes the
  ''' now-emptied folder. Any exception from listing the folder, or from any other step not caught
  ''' by an inner Try, sends the whole folder to the queue when QueueIfLocked is set.
  ''' </summary>
  Public Shared Sub SecureDeleteRecursive(ByVal FolderName As String, ByVal ShredderKind As ShredderType, Optional ByVal QueueIfLocked As Boolean = True)
   Try
    Dim strFile As String
    Dim strFolder As String
    Dim strNewFolderName As String = Nothing
    Dim files As String() = System.IO.Directory.GetFiles(FolderName)
    For Each strFile In files
     SecureDelete(strFile, ShredderKind, QueueIfLocked)
    Next

    Dim folders As String() = System.IO.Directory.GetDirectories(FolderName)
    For Each strFolder In folders
     SecureDeleteRecursive(strFolder, ShredderKind, QueueIfLocked)
    Next

    ' OverwriteFileName returns the folder's last successful name through strNewFolderName. If the
    ' first rename fails, that name is the original path.
    OverwriteFileName(FolderName, strNewFolderName, True)
    Try
     ' This recursive delete also removes anything the per-file pass left behind, such as files
     ' that were only queued.
     System.IO.Directory.Delete(strNewFolderName, True)
    Catch
     ' If the delete fails, the folder is moved back to its original name so that a queued entry
     ' still points at an existing path.
     Try
      'Fallback
      System.IO.Directory.Move(strNewFolderName, FolderName)
     Catch
     End Try
    End Try
   Catch
    If QueueIfLocked Then
     QueueDeletion(FolderName, ShredderKind)
    End If
   End Try
  End Sub


  Public Shared Sub SecureDelete(ByVal FileName As String, Optional ByVal QueueIfLocked As Boolean = True)
   SecureDelete(FileName, Settings.ShredderMethodType, QueueIfLocked)
  End Sub

  ''' <summary>
  ''' A path that does not exist is ignored silently. A zero handle also returns silently, without
  ''' queueing.
  ''' </summary>
  Public Shared Sub SecureDelete(ByVal FileName As String, ByVal ShredderKind As ShredderType, Optional ByVal QueueIfLocked As Boolean = True)
   Dim fileStr As System.IO.FileStream
   Dim strNewFilename As String = Nothing
   fileStr = Nothing
   Try
    If System.IO.File.Exists(FileName) Then
     Dim handle As IntPtr
     Dim fileLength As Long
     Dim fileOK As Boolean = False

     handle = NativeMethods.CreateFile(FileName, &H40000000, 3, IntPtr.Zero, 3, &H80000000, IntPtr.Zero)
     If handle.Equals(IntPtr.Zero) Then
      Return
     End If

     ' The stream wraps the native handle with write access and takes ownership of it, so closing
     ' the stream also closes the handle.
     fileStr = New System.IO.FileStream(handle, System.IO.FileAccess.Write, True)
     fileLength = fileStr.Length()

     ' Empty files skip the content passes and go straight to renaming and deletion.
     If fileLength > 0 Then
      'Shred contents
      Select Case ShredderKind
       Case ShredderType.Normal
        fileOK = NormalShredder.SecureOverwrite(fileStr, fileLength)
       Case ShredderType.DoD5520
        fileOK = DoD5520Shredder.SecureOverwrite(fileStr, fileLength)
       Case ShredderType.NSA
        fileOK = NSAShredder.SecureOverwrite(fileStr, fileLength)
       Case ShredderType.Gutmann
        fileOK = GutmannShredder.SecureOverwrite(fileStr, fileLength)
      End Select

      If Not fileOK Then
       fileStr.Close()

       If QueueIfLocked Then
        QueueDeletion(FileName, ShredderKind)
       End If

       Return
      End If
     End If

     ' The stream must be closed before the file is renamed and deleted.
     fileStr.Close()

     ' Shred filename
     OverwriteFileName(FileName, strNewFilename)

     Try
      ' Only the renamed file is deleted. FilesRemoved and the wizard progress change only after
      ' the deletion succeeds.
      System.IO.File.Delete(strNewFilename)
      FilesRemoved += 1
      AeroWizardDeletionProgressPage.UpdateProgressText(1)
     Catch
      ' On a failed delete, the file is moved back to its original name, and nothing is counted or
      ' queued.
      Try
       'Fallback
       System.IO.File.Move(strNewFilename, FileName)
      Catch
      End Try

      Return
     End Try
    End If
   Catch
    ' fileStr is Nothing when the failure happened before the stream was created, for example in
    ' File.Exists.
    If Not fileStr Is Nothing Then
     fileStr.Close()
    End If
    If QueueIfLocked Then
     QueueDeletion(FileName, ShredderKind)
    End If
   End Try
  End Sub

  ''' <summary>
  ''' Renames the item up to 26 times. Each time, every character after the last directory separator
  ''' except a dot becomes the same letter, "A" on the first round through "Z" on the last. For
  ''' "C:\t\ab.txt" the names run "C:\t\AA.AAA", "C:\t\BB.BBB" and so on to "C:\t\ZZ.ZZZ". The first
  ''' failed move stops the loop, and LastFileName keeps the last name that worked.
  ''' </summary>
  Private Shared Sub OverwriteFileName(ByVal FileName As String, ByRef LastFileName As String, Optional ByVal IsFolder As Boolean = False)
   LastFileName = FileName

   Dim strLetters As System.Text.StringBuilder = New System.Text.StringBuilder()
   ' The separator position is found once, so the folder part of the path is copied unchanged in
   ' every round.
   Dim lastSlash As Integer = LastFileName.LastIndexOf(IO.Path.DirectorySeparatorChar)
   Dim strChars() As Char = FileName.ToCharArray()

   Dim i As Integer = 0
   Do

    ' Clears the builder so each round starts from the original characters.
    strLetters.Remove(0, strLetters.Length)
    Dim p As Integer
    For p = 0 To FileName.Length - 1
     Dim ch As Char = strChars(p)

     If p > lastSlash Then
      If strChars(p) <> "."c Then
       ch = Chr(Asc("A"c) + i)
      End If
     End If

     strLetters.Append(ch)
    Next

    Dim strOutput As String = strLetters.ToString()
    Try
     If IsFolder Then
      System.IO.Directory.Move(LastFileName, strOutput)
     Else
      System.IO.File.Move(LastFileName, strOutput)
     End If
    Catch ex As Exception
     ' Any exception, for example a name clash or a locked file, ends the renaming, and no error
     ' is passed on.
     Exit Do
    End Try

    LastFileName = strOutput
    i += 1
   Loop While i <= 25
  End Sub

  ''' <summary>
  ''' Opens the queue key under HKEY_CURRENT_USER for writing and creates it if missing. It returns
  ''' Nothing if both attempts fail, and callers then do nothing.
  ''' </summary>
  Private Shared Function OpenQueueKey() As Microsoft.Win32.RegistryKey
   Dim k As Microsoft.Win32.RegistryKey = Nothing
   Try
    k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Constants.QueueRegKey, True)
    If k Is Nothing Then
     k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(Constants.QueueRegKey)
    End If
   Catch
   End Try

   Return k
  End Function

  Public Shared Sub QueueDeletion(ByVal FilePath As String, ByVal ShredderKind As ShredderType)
   Try
    Dim k As Microsoft.Win32.RegistryKey = OpenQueueKey()
    If Not k Is Nothing Then
     ' The path is the value name and the shredder kind is stored as its integer text, so queueing
     ' the same path again overwrites the earlier entry.
     k.SetValue(FilePath, CStr(CInt(ShredderKind)))
     k.Close()

     ' The counter rises only after the value was written.
     FilesQueued += 1
    End If
   Catch
   End Try
  End Sub

  ''' <summary>
  ''' Each entry is deleted from the key before it is shredded, and QueueIfLocked is False, so an
  ''' item that fails again is dropped rather than queued a second time. Paths that no longer exist
  ''' are removed without further action.
  ''' </summary>
  Public Shared Sub ProcessQueue()
   Try
    Dim k As Microsoft.Win32.RegistryKey = OpenQueueKey()
    If Not k Is Nothing Then
     Dim strEntries As String()
     strEntries = k.GetValueNames()

     Dim strFile As String
     Dim typeKind As ShredderType
     Dim strTypeKind As String
     For Each strFile In strEntries
      ' Entries without data fall back to the current Settings.ShredderMethod.
      strTypeKind = CType(k.GetValue(strFile, CStr(Settings.ShredderMethod)), String)

      ' Data that is not numeric makes CInt throw. The outer Catch then ends the pass, leaving the
      ' later entries in the key.
      typeKind = CType(CInt(strTypeKind), ShredderType)

      k.DeleteValue(strFile, False)
      If System.IO.File.Exists(strFile) Then
       SecureDelete(strFile, typeKind, False)
      ElseIf System.IO.Directory.Exists(strFile) Then
       SecureDeleteRecursive(strFile, typeKind, False)
      End If
     Next

     k.Close()
    End If
   Catch
   End Try
  End Sub
 End Class

 ''' <summary>
 ''' Seven passes, each writing its own 64 KiB buffer of pseudo-random bytes. The buffers are
 ''' generated once and then reused for every file.
 ''' </summary>
 Friend Class NSAShredder
  Private Shared cleanBuffer(6)() As Byte
  Private Shared buffersAlloced As Boolean = False
  Public Shared Function SecureOverwrite(ByVal FileHandle As IO.FileStream, ByVal Length As Long) As Boolean
   If Not buffersAlloced Then
    Dim i As Integer
    For i = 0 To cleanBuffer.Length - 1
     ReDim cleanBuffer(i)(65535)
     Dim x As Integer
     For x = 0 To 65535
      cleanBuffer(i)(x) = ShredderConst.s_rand.Next() And 255
     Next
    Next
    buffersAlloced = True
   End If

   Try
    Dim fnum As Integer
    ' The outer loop runs once, so its Seek never executes.
    For fnum = 0 To 0

     If fnum > 0 Then FileHandle.Seek(-Length, IO.SeekOrigin.Current)

     Dim i As Integer
     Dim offset As Long
     Dim bytesWritten As Integer
     Dim arrLen As Integer = cleanBuffer.Length

     For i = 0 To arrLen - 1
      ' Each pass after the first seeks back by Length to rewrite the same region.
      If i > 0 Then FileHandle.Seek(-Length, IO.SeekOrigin.Current)

      offset = 0
      Do While offset < Length
       ' Relies on NextWriteSize returning a positive count no larger than the 65536-byte buffer.
       ' Otherwise Write throws, or the loop never ends.
       bytesWritten = ShredderConst.NextWriteSize(Length - offset)

       FileHandle.Write(cleanBuffer(i), 0, bytesWritten)
       offset += bytesWritten

       ' Progress is reported only when offset lands on a 64 KiB multiple. For Length 100000, it
       ' reports at 65536 only.
       If offset Mod 65536 = 0 Then
        ' Reports pass number, pass count and bytes written so far within this pass.
        AeroWizardDeletionProgressPage.UpdateProgressTextEx(i + 1, arrLen, offset, Length)
       End If
      Loop
     Next i
    Next fnum

    Return True
   Catch
    Return False
   End Try
  End Function
 End Class

 ''' <summary>
 ''' A single pass of zeros. The buffer is a fresh Byte array and is never filled, so it holds only
 ''' zero bytes.
 ''' </summary>
 Friend Class NormalShredder
  Private Shared cleanBuffer() As Byte
  Private Shared buffersAlloced As Boolean = False
  Public Shared Function SecureOverwrite(ByVal FileHandle As IO.FileStream, ByVal Length As Long) As Boolean

   If Not buffersAlloced Then
    ReDim cleanBuffer(65535)
    buffersAlloced = True
   End If

   Try
    Dim fnum As Integer
    For fnum = 0 To 0
     If fnum > 0 Then FileHandle.Seek(-Length, IO.SeekOrigin.Current)

     Dim offset As Long = 0
     Dim bytesWritten As Integer

     Do While offset < Length
      bytesWritten = ShredderConst.NextWriteSize(Length - offset)

      FileHandle.Write(cleanBuffer, 0, bytesWritten)
      offset += bytesWritten

      If offset Mod 65536 = 0 Then
       ' Always reports pass 1 of 1.
       AeroWizardDeletionProgressPage.UpdateProgressTextEx(1, 1, offset, Length)
      End If
     Loop
    Next fnum

    Return True
   Catch
    Return False
   End Try
  End Function
 End Class

 ''' <summary>
 ''' Thirty-five passes. Passes whose one-based number is 5 through 31 use fixed three-byte patterns
 ''' from bufferPattern; the first four and last four passes use random bytes.
 ''' </summary>
 Friend Class GutmannShredder
  Private Shared cleanBuffer(34)() As Byte
  Private Shared buffersAlloced As Boolean = False

  ''' <summary>
  ''' Indexed by zero-based pass. Entries for random passes are never read, because IsRandomPass
  ''' selects those passes first.
  ''' </summary>
  Private Shared bufferPattern() As Integer = New Integer() { _
   &H0, _
   &H0, _
   &H0, _
   &H0, _
   &H555555, _
   &HAAAAAA, _
   &H924924, _
   &H492492, _
   &H249249, _
   &H0, _
   &H111111, _
   &H222222, _
   &H333333, _
   &H444444, _
   &H555555, _
   &H666666, _
   &H777777, _
   &H888888, _
   &H999999, _
   &HAAAAAA, _
   &HBBBBBB, _
   &HCCCCCC, _
   &HDDDDDD, _
   &HEEEEEE, _
   &HFFFFFF, _
   &H924924, _
   &H492492, _
   &H249249, _
   &H6DB6DB, _
   &HB6DB6D, _
   &HDB6DB6, _
   &H0, _
   &H0, _
   &H0, _
   &H0 _
  }
  ''' <summary>
  ''' Takes a zero-based pass index and converts it to one-based before testing. For example, index
  ''' 4 becomes 5, which is a pattern pass, and index 31 becomes 32, which is random.
  ''' </summary>
  Private Shared Function IsRandomPass(ByVal pass As Integer) As Boolean
   pass += 1

   If pass >= 5 AndAlso pass <= 31 Then
    Return False
   Else
    Return True
   End If
  End Function

  ''' <summary>
  ''' Repeats the low three bytes of pattern across the buffer, most significant byte first.
  ''' </summary>
  Private Shared Sub FillWithPattern(ByVal clBuffer() As Byte, ByVal pattern As Integer)
   Dim bPattern() As Byte
   bPattern = BitConverter.GetBytes(pattern)

   Dim bytesLeft As Integer
   Dim shiftBy As Integer = 3

   ' On a little-endian machine, reversing gives big-endian order. Index 0 then holds the unused
   ' high byte, which is why the copy starts at index 1. For &H924924 the buffer becomes 92 49 24
   ' 92 49 24 and so on.
   Array.Reverse(bPattern)

   bytesLeft = clBuffer.Length

   Dim baseIndex As Integer = 0
   Do While bytesLeft > 0
    ' 65536 is not a multiple of 3, so the final copy is shortened to the single byte that is
    ' left.
    If baseIndex + shiftBy > clBuffer.Length Then
     shiftBy = clBuffer.Length - baseIndex
    End If

    Buffer.BlockCopy(bPattern, 1, clBuffer, baseIndex, shiftBy)
    bytesLeft -= shiftBy
    baseIndex += shiftBy
   Loop
  End Sub

  Public Shared Function SecureOverwrite(ByVal FileHandle As IO.FileStream, ByVal Length As Long) As Boolean

   If Not buffersAlloced Then
    Dim i As Integer
    For i = 0 To cleanBuffer.Length - 1
     ReDim cleanBuffer(i)(65535)

     If IsRandomPass(i) Then
      Dim x As Integer
      For x = 0 To 65535
       cleanBuffer(i)(x) = ShredderConst.s_rand.Next() And 255
      Next
     Else
      FillWithPattern(cleanBuffer(i), bufferPattern(i))
     End If
    Next
    buffersAlloced = True
   End If

   Try
    Dim fnum As Integer
    For fnum = 0 To 0

     If fnum > 0 Then FileHandle.Seek(-Length, IO.SeekOrigin.Current)

     Dim i As Integer
     Dim offset As Long
     Dim bytesWritten As Integer
     Dim arrLen As Integer = cleanBuffer.Length

     For i = 0 To arrLen - 1
      If i > 0 Then FileHandle.Seek(-Length, IO.SeekOrigin.Current)

      offset = 0
      Do While offset < Length
       bytesWritten = ShredderConst.NextWriteSize(Length - offset)

       FileHandle.Write(cleanBuffer(i), 0, bytesWritten)
       offset += bytesWritten

       If offset Mod 65536 = 0 Then
        AeroWizardDeletionProgressPage.UpdateProgressTextEx(i + 1, arrLen, offset, Length)
       End If
      Loop

      ' Marks the pass as finished with a full 1-of-1 fraction, because the in-loop report fires
      ' only on 64 KiB boundaries.
      AeroWizardDeletionProgressPage.UpdateProgressTextEx(i + 1, arrLen, 1, 1)
     Next i
    Next fnum

    Return True
   Catch
    Return False
   End Try
  End Function
 End Class

 ''' <summary>
 ''' Fills a drive's free space with two temporary files overwritten by the configured shredder,
 ''' then removes them.
 ''' </summary>
 Friend Class FreeDiskSpaceWiper
  Public Shared Sub WipeFreeSpace(ByVal Drive As String)
   Dim SectorsPerCluster As Integer
   Dim BytesPerSector As Integer

   Dim FreeBytesAvailable As Long
   Dim WriteSize As Long
   Dim TotalBytes As Long

   Dim BytesLeft As Long
   Dim TotalClustersLeft As Integer

   Dim strFilePath As String
   Dim fileStr As System.IO.FileStream

   Dim strFilePath1 As String
   Dim fileStr1 As System.IO.FileStream

   Dim hFile As IntPtr
   Dim hFile1 As IntPtr

   Dim TotalBytesWritten As Long = 0

   Dim dwBytesReturned As Integer

   Dim dwStartTicks As Long
   Dim dwLastTicks As Long

   Dim oldPercent As Double = 0
   Dim newPercent As Double

   Dim bSuccess As Boolean

   ' Only paths starting with a drive letter and colon are accepted, for example "D:" or "D:\x".
   ' UNC paths are rejected.
   If Drive.Length < 2 OrElse Drive(1) <> ":" Then
    Throw New InvalidOperationException("The type of drive '" & Drive & "' is not supported.")
   End If

   Drive = System.IO.Path.GetPathRoot(Drive)

   ' The cluster geometry is needed both for the fallback free-space figure and for the write
   ' sizes below.
   If NativeMethods.GetDiskFreeSpace(Drive, SectorsPerCluster, BytesPerSector, TotalClustersLeft, 0) = 0 Then
    Throw New InvalidOperationException("Could not obtain required information about drive " & Drive & ".")
   End If

   Try
    NativeMethods.GetDiskFreeSpaceEx(Drive, FreeBytesAvailable, TotalBytes, BytesLeft)
   Catch
    ' Fallback figure: clusters left times sectors per cluster times bytes per sector.
    FreeBytesAvailable = SectorsPerCluster * TotalClustersLeft * BytesPerSector
    BytesLeft = FreeBytesAvailable
   End Try

   ' When the space free to this user differs from the total free space on the drive, a quota is
   ' limiting what can be written, so the wipe stops before creating any file.
   If FreeBytesAvailable <> BytesLeft Then
    Throw New InvalidOperationException("Your disk quota prevents your from wiping free space on drive " & Drive & ".")
   End If

   ' A hidden working folder is used when it can be created. Otherwise the files go directly into
   ' the drive root.
   Dim tempFolder = System.IO.Path.Combine(Drive, "ICPWIPE")

   Try
    Dim di As System.IO.DirectoryInfo = System.IO.Directory.CreateDirectory(tempFolder)
    Try
     di.Attributes = di.Attributes Or System.IO.FileAttributes.Hidden
    Catch
    End Try
   Catch
    tempFolder = Drive
   End Try

   strFilePath = System.IO.Path.Combine(tempFolder, "WIPETEMP")
   hFile = NativeMethods.CreateFile(strFilePath, &HC0000000, 3, IntPtr.Zero, 2, &H2C000002, IntPtr.Zero)

   ' Both a zero handle and the invalid-handle value count as failure here.
   If hFile.Equals(IntPtr.Zero) OrElse hFile.Equals(NativeMethods.InvalidHandleValue) Then
    Throw New InvalidOperationException("Could not create free space cleanup file.")
   End If

   fileStr = New System.IO.FileStream(hFile, IO.FileAccess.ReadWrite)

   Dim compressionFormat As Short = 0

   NativeMethods.DeviceIoControl(hFile, 639040, compressionFormat, System.Runtime.InteropServices.Marshal.SizeOf(compressionFormat), IntPtr.Zero, 0, dwBytesReturned, IntPtr.Zero)

   ' Starts at 128 clusters per write. With 8 sectors of 512 bytes, a cluster is 4096 bytes and a
   ' write is 524288 bytes.
   WriteSize = SectorsPerCluster * BytesPerSector * 128
   Dim shredderKind = Settings.ShredderMethodType
   bSuccess = False

   dwStartTicks = DateTime.Now.Ticks

   ' Keeps appending blocks until a write fails, then shrinks the block by one cluster. The loop
   ' ends once the block is no bigger than one cluster, so in the example the last size tried is
   ' 8192 and WriteSize leaves the loop at 4096.
   While WriteSize > SectorsPerCluster * BytesPerSector

    Select Case shredderKind
     Case ShredderType.Normal
      bSuccess = NormalShredder.SecureOverwrite(fileStr, WriteSize)
     Case ShredderType.DoD5520
      bSuccess = DoD5520Shredder.SecureOverwrite(fileStr, WriteSize)
     Case ShredderType.NSA
      bSuccess = NSAShredder.SecureOverwrite(fileStr, WriteSize)
     Case ShredderType.Gutmann
      bSuccess = GutmannShredder.SecureOverwrite(fileStr, WriteSize)
    End Select

    dwLastTicks = DateTime.Now.Ticks()

    If bSuccess Then
     TotalBytesWritten += WriteSize
     ' Percentage of the free space, rounded to two decimals and capped at 100. The page is
     ' updated only when the value changes, and elapsed time is given in DateTime ticks.
     newPercent = Math.Round((TotalBytesWritten * 100) / BytesLeft, 2)
     If newPercent > 100 Then
      newPercent = 100
     End If

     If newPercent <> oldPercent Then
      AeroWizardWipingFreeSpaceProgressPage.UpdateProgressTextEx(newPercent, TotalBytesWritten, BytesLeft, dwLastTicks - dwStartTicks)
      oldPercent = newPercent
     End If
    Else
     WriteSize -= SectorsPerCluster * BytesPerSector
    End If
   End While

   AeroWizardWipingFreeSpaceProgressPage.UpdateProgressText("Finishing process...")

   strFilePath1 = System.IO.Path.Combine(tempFolder, "WIPETEMP1")
   ' A second file, opened with no sharing, takes the last partial cluster: the starting size is
   ' tried, then shrunk by one byte after each failure until a write succeeds or the size reaches
   ' zero.
   hFile1 = NativeMethods.CreateFile(strFilePath1, &HC0000000, 0, IntPtr.Zero, 2, &H2C000002, IntPtr.Zero)
   If hFile1.Equals(IntPtr.Zero) OrElse hFile1.Equals(NativeMethods.InvalidHandleValue) Then
    ' The first file, which holds the drive's free space, is closed and so deleted.
    fileStr.Close()
    Throw New InvalidOperationException("Could not create free space cleanup file.")
   End If

   fileStr1 = New System.IO.FileStream(hFile1, IO.FileAccess.ReadWrite)

   Do While WriteSize > 0
    Select Case shredderKind
     Case ShredderType.Normal
      bSuccess = NormalShredder.SecureOverwrite(fileStr1, WriteSize)
     Case ShredderType.DoD5520
      bSuccess = DoD5520Shredder.SecureOverwrite(fileStr1, WriteSize)
     Case ShredderType.NSA
      bSuccess = NSAShredder.SecureOverwrite(fileStr1, WriteSize)
     Case ShredderType.Gutmann
      bSuccess = GutmannShredder.SecureOverwrite(fileStr1, WriteSize)
    End Select

    If Not bSuccess Then
     WriteSize = WriteSize - 1
     Continue Do
    End If

    Exit Do
   Loop

   ' If closing a stream throws, the raw handles are closed directly instead.
   Try
    fileStr.Close()
    fileStr1.Close()
   Catch
    NativeMethods.CloseHandle(hFile)
    NativeMethods.CloseHandle(hFile1)
   End Try

   Try
    ' The path length excludes a bare root such as "D:\", which has three characters, so only the
    ' working folder is removed. Directory.Delete without recursion fails, silently, when the
    ' folder is not empty.
    If tempFolder.Length > 3 Then
     System.IO.Directory.Delete(tempFolder)
    End If
   Catch
   End Try
  End Sub
 End Class

 ''' <summary>
 ''' Three passes: zeros, then bytes of 255, then random bytes. The buffers are built once and kept
 ''' for later calls.
 ''' </summary>
 Friend Class DoD5520Shredder
  Private Shared cleanBuffer(2)() As Byte
  Private Shared buffersAlloced As Boolean = False
  Public Shared Function SecureOverwrite(ByVal FileHandle As IO.FileStream, ByVal Length As Long) As Boolean
   If Not buffersAlloced Then
    Dim bufPass As Integer
    For bufPass = 0 To cleanBuffer.Length - 1
     ReDim cleanBuffer(bufPass)(65535)

     Select Case bufPass
      ' Case 0 is empty because a newly sized Byte array is already all zeros.
      Case 0
      Case 1
       Dim i As Integer
       For i = 0 To 65535
        cleanBuffer(bufPass)(i) = Byte.MaxValue
       Next
      Case 2
       Dim i As Integer
       For i = 0 To 65535
        cleanBuffer(bufPass)(i) = ShredderConst.s_rand.Next() And 255
       Next
     End Select
    Next
    buffersAlloced = True
   End If

   Try
    Dim pass As Integer
    For pass = 0 To 0

     If pass > 0 Then FileHandle.Seek(-Length, IO.SeekOrigin.Current)

     Dim bufPass As Integer
     Dim bPlace As Long
     Dim amount As Integer
     Dim buflen As Integer = cleanBuffer.Length

     For bufPass = 0 To buflen - 1
      ' Each pass after the first seeks back by Length so that all three passes cover the same
      ' bytes.
      If bufPass > 0 Then FileHandle.Seek(-Length, IO.SeekOrigin.Current)

      bPlace = 0
      Do While bPlace < Length
       amount = ShredderConst.NextWriteSize(Length - bPlace)
       FileHandle.Write(cleanBuffer(bufPass), 0, amount)
       bPlace += amount

       If bPlace Mod 65536 = 0 Then
        AeroWizardDeletionProgressPage.UpdateProgressTextEx(bufPass + 1, buflen, bPlace, Length)
       End If
      Loop
     Next bufPass
    Next pass
    Return True
   Catch
    Return False
   End Try
  End Function
 End Class
End Namespace
