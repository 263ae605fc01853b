Imports System.Runtime.InteropServices

''' <summary>
''' The Windows API calls, constants and types the program uses. Under Mono the DLL names are mapped
''' by the dllmap entries of InstantCleanerPro.exe.config to the stand-in stubs/native/winapi.c.
''' </summary>
Friend Class NativeMethods
   ''' <summary>
   ''' Given as hWnd to SendMessage or SendNotifyMessage, Windows delivers the message to every
   ''' top-level window, so the private messages below also reach the windows of other running
   ''' copies.
   ''' </summary>
   Public Shared ReadOnly HWND_BROADCAST As New IntPtr(&HFFFF)
   ''' <summary>
   ''' CreateFile's failure result. Given as the hFile of CreateFileMapping, it makes the mapping
   ''' backed by the paging file instead of a disk file.
   ''' </summary>
   Public Shared ReadOnly InvalidHandleValue As New IntPtr(-1)
   ''' <summary>
   ''' Hit-test code for the title bar. A window that answers WM_NCHITTEST with it lets Windows
   ''' treat that point as the caption, so the window can be dragged from there.
   ''' </summary>
   Public Shared ReadOnly HTCAPTION As New IntPtr(2)

   ' Application-defined messages (WM_APP + n), the same in every copy of the program.
   Public Const WM_STARTERASEPRCSS As Integer = &H8001
   Public Const WM_SHOWHIDEMAINWND As Integer = &H8002

   ''' <summary>
   ''' Together with WS_BORDER this bit makes WS_CAPTION (&amp;HC00000); a window with both cleared
   ''' has no title bar.
   ''' </summary>
   Public Const WS_DLGFRAME As Integer = &H400000
   Public Const WS_BORDER As Integer = &H800000
   ''' <summary>
   ''' Sent when the session ends: first the query, whose zero answer asks Windows to wait, then
   ''' WM_ENDSESSION with the outcome in wParam.
   ''' </summary>
   Public Const WM_QUERYENDSESSION As Integer = &H11
   Public Const WM_ENDSESSION As Integer = &H16
   ''' <summary>
   ''' A WM_SYSCOMMAND whose wParam is SC_SCREENSAVE is the request to start the screen saver.
   ''' Windows uses the low four bits of wParam itself, so they are masked off before comparing.
   ''' </summary>
   Public Const WM_SYSCOMMAND As Integer = &H112
   Public Const SC_SCREENSAVE As Integer = &HF140

   ''' <summary>
   ''' Waits until the target window has handled the message and returns its result.
   ''' </summary>
   <DllImport("user32", CharSet:=CharSet.Auto)> _
   Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
   End Function

   ''' <summary>
   ''' For windows of other threads this returns at once without waiting, so a hung window cannot
   ''' block a broadcast the way it can with SendMessage.
   ''' </summary>
   <DllImport("user32", CharSet:=CharSet.Auto)> _
   Public Shared Function SendNotifyMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Boolean
   End Function

   ''' <summary>
   ''' WM_HOTKEY with this id is then posted to hWnd. The call fails when the key combination is
   ''' already registered, and it is released with UnregisterHotKey using the same hWnd and id.
   ''' </summary>
   <DllImport("user32")> _
   Public Shared Function RegisterHotKey(ByVal hWnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal vk As Integer) As Boolean
   End Function

   <DllImport("user32")> _
   Public Shared Function UnregisterHotKey(ByVal hWnd As IntPtr, ByVal id As Integer) As Boolean
   End Function

   <DllImport("user32")> _
   Public Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
   End Function

   <DllImport("user32")> _
   Public Shared Function GetForegroundWindow() As IntPtr
   End Function

   ''' <summary>
   ''' Nothing for either name matches any value; IntPtr.Zero comes back when no window matches.
   ''' </summary>
   <DllImport("user32", CharSet:=CharSet.Auto)> _
   Public Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
   End Function

   ''' <summary>
   ''' Returns an HRESULT, 0 on success; enabled is the composition state.
   ''' </summary>
   <DllImport("dwmapi")> _
   Public Shared Function DwmIsCompositionEnabled(ByRef enabled As Boolean) As Integer
   End Function

   ''' <summary>
   ''' Margins of -1 on all sides extend the frame over the whole client area.
   ''' </summary>
   <DllImport("dwmapi")> _
   Public Shared Function DwmExtendFrameIntoClientArea(ByVal hWnd As IntPtr, ByRef margins As MARGINS) As Integer
   End Function

   ''' <summary>
   ''' Also succeeds when a mapping of that name already exists; SetLastError lets
   ''' Marshal.GetLastWin32Error tell that case apart. IntPtr.Zero on failure.
   ''' </summary>
   <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Public Shared Function CreateFileMapping(ByVal hFile As IntPtr, ByVal lpAttributes As IntPtr, ByVal flProtect As Integer, ByVal dwMaximumSizeHigh As Integer, ByVal dwMaximumSizeLow As Integer, ByVal lpName As String) As IntPtr
   End Function

   ''' <summary>
   ''' Each view it returns is released with UnmapViewOfFile, and the mapping handle is released
   ''' with CloseHandle.
   ''' </summary>
   <DllImport("kernel32", SetLastError:=True)> _
   Public Shared Function MapViewOfFile(ByVal hFileMappingObject As IntPtr, ByVal dwDesiredAccess As Integer, ByVal dwFileOffsetHigh As Integer, ByVal dwFileOffsetLow As Integer, ByVal dwNumberOfBytesToMap As Integer) As IntPtr
   End Function

   <DllImport("kernel32")> _
   Public Shared Function UnmapViewOfFile(ByVal lpBaseAddress As IntPtr) As Boolean
   End Function

   ''' <summary>
   ''' A pszRootPath of Nothing empties the recycle bins of every drive. The result is an HRESULT.
   ''' </summary>
   <DllImport("shell32", CharSet:=CharSet.Auto)> _
   Public Shared Function SHEmptyRecycleBin(ByVal hwnd As IntPtr, ByVal pszRootPath As String, ByVal dwFlags As Integer) As Integer
   End Function

   ''' <summary>
   ''' cbSize of the structure must hold Marshal.SizeOf(SHQUERYRBINFO) before the call.
   ''' </summary>
   <DllImport("shell32", CharSet:=CharSet.Auto)> _
   Public Shared Function SHQueryRecycleBin(ByVal pszRootPath As String, ByRef pSHQueryRBInfo As SHQUERYRBINFO) As Integer
   End Function

   <DllImport("wininet", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Public Shared Function DeleteUrlCacheEntry(ByVal lpszUrlName As String) As Boolean
   End Function

   ''' <summary>
   ''' With a buffer that is too small this fails with ERROR_INSUFFICIENT_BUFFER and writes the size
   ''' it needs into lpcbCacheEntryInfo, so the caller can grow the buffer and call again. It
   ''' returns IntPtr.Zero on failure.
   ''' </summary>
   <DllImport("wininet", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Public Shared Function FindFirstUrlCacheEntry(ByVal lpszUrlSearchPattern As String, ByVal lpFirstCacheEntryInfo As IntPtr, ByRef lpcbCacheEntryInfo As Integer) As IntPtr
   End Function

   ''' <summary>
   ''' Follows the same buffer-size protocol; False with ERROR_NO_MORE_ITEMS marks the end of the
   ''' enumeration.
   ''' </summary>
   <DllImport("wininet", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Public Shared Function FindNextUrlCacheEntry(ByVal hEnumHandle As IntPtr, ByVal lpNextCacheEntryInfo As IntPtr, ByRef lpcbCacheEntryInfo As Integer) As Boolean
   End Function

   ''' <summary>
   ''' Closes the handle from FindFirstUrlCacheEntry.
   ''' </summary>
   <DllImport("wininet", SetLastError:=True)> _
   Public Shared Function FindCloseUrlCache(ByVal hEnumHandle As IntPtr) As Boolean
   End Function

   <DllImport("advapi32", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Public Shared Function CredDelete(ByVal target As String, ByVal type As Integer, ByVal flags As Integer) As Boolean
   End Function

   ''' <summary>
   ''' Fails with InvalidHandleValue, not IntPtr.Zero. The handle it returns is released with
   ''' CloseHandle.
   ''' </summary>
   <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Public Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
   End Function

   ''' <summary>
   ''' Cluster size is sectors per cluster times bytes per sector, e.g. 8 × 512 = 4096 bytes.
   ''' </summary>
   <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Public Shared Function GetDiskFreeSpace(ByVal lpRootPathName As String, ByRef lpSectorsPerCluster As Integer, ByRef lpBytesPerSector As Integer, ByRef lpNumberOfFreeClusters As Integer, ByRef lpTotalNumberOfClusters As Integer) As Integer
   End Function

   ''' <summary>
   ''' Byte counts are 64-bit here. lpFreeBytesAvailable honours the caller's disk quota, so it can
   ''' be smaller than lpTotalNumberOfFreeBytes.
   ''' </summary>
   <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Public Shared Function GetDiskFreeSpaceEx(ByVal lpDirectoryName As String, ByRef lpFreeBytesAvailable As Long, ByRef lpTotalNumberOfBytes As Long, ByRef lpTotalNumberOfFreeBytes As Long) As Boolean
   End Function

   ''' <summary>
   ''' The input buffer is passed as one 16-bit value, which is 2 bytes.
   ''' </summary>
   <DllImport("kernel32", SetLastError:=True)> _
   Public Shared Function DeviceIoControl(ByVal hDevice As IntPtr, ByVal dwIoControlCode As Integer, ByRef lpInBuffer As Short, ByVal nInBufferSize As Integer, ByVal lpOutBuffer As IntPtr, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Boolean
   End Function

   <DllImport("kernel32", SetLastError:=True)> _
   Public Shared Function CloseHandle(ByVal hObject As IntPtr) As Boolean
   End Function

   ''' <summary>
   ''' Takes a root with a trailing backslash, e.g. "C:\", and returns a DRIVE_ code, e.g. 3 for a
   ''' fixed disk.
   ''' </summary>
   <DllImport("kernel32", CharSet:=CharSet.Auto)> _
   Public Shared Function GetDriveType(ByVal lpRootPathName As String) As Integer
   End Function

   ''' <summary>
   ''' Returns a pseudo handle that does not need closing.
   ''' </summary>
   <DllImport("kernel32")> _
   Private Shared Function GetCurrentProcess() As IntPtr
   End Function

   <DllImport("advapi32", SetLastError:=True)> _
   Private Shared Function OpenProcessToken(ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As Integer, ByRef TokenHandle As IntPtr) As Boolean
   End Function

   <DllImport("advapi32", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Private Shared Function LookupPrivilegeValue(ByVal lpSystemName As String, ByVal lpName As String, ByRef lpLuid As Long) As Boolean
   End Function

   <DllImport("advapi32", SetLastError:=True)> _
   Private Shared Function AdjustTokenPrivileges(ByVal TokenHandle As IntPtr, ByVal DisableAllPrivileges As Boolean, ByRef NewState As TOKEN_PRIVILEGES, ByVal BufferLength As Integer, ByVal PreviousState As IntPtr, ByVal ReturnLength As IntPtr) As Boolean
   End Function

   <DllImport("user32", SetLastError:=True)> _
   Private Shared Function ExitWindowsEx(ByVal uFlags As Integer, ByVal dwReason As Integer) As Boolean
   End Function

   ''' <summary>
   ''' Pack 4 puts the 64-bit Luid at offset 4, right after PrivilegeCount, which matches the native
   ''' LUID_AND_ATTRIBUTES of two 32-bit halves. Default packing would move it to offset 8.
   ''' </summary>
   <StructLayout(LayoutKind.Sequential, Pack:=4)> _
   Private Structure TOKEN_PRIVILEGES
      Public PrivilegeCount As Integer
      Public Luid As Long
      Public Attributes As Integer
   End Structure

   ''' <summary>
   ''' Enables the shutdown privilege of this process, then asks Windows to shut down.
   ''' </summary>
   Public Shared Sub ShutdownWindows()
      Dim hToken As IntPtr
      Dim tp As TOKEN_PRIVILEGES
      'TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY
      OpenProcessToken(GetCurrentProcess(), &H28, hToken)
      ' Exactly one LUID/attributes entry follows inline, which is what this structure holds.
      tp.PrivilegeCount = 1
      'SE_PRIVILEGE_ENABLED
      tp.Attributes = 2
      ' Nothing as the system name looks the privilege up on the local machine, and the result is
      ' written straight into tp.Luid.
      LookupPrivilegeValue(Nothing, "SeShutdownPrivilege", tp.Luid)
      ' Only the listed privilege changes. BufferLength 0 with a null PreviousState means the
      ' earlier state is not returned. ExitWindowsEx needs this privilege enabled in order to shut
      ' down.
      AdjustTokenPrivileges(hToken, False, tp, 0, IntPtr.Zero, IntPtr.Zero)
      ' The privilege change belongs to the process token, so closing this handle before
      ' ExitWindowsEx keeps it enabled.
      CloseHandle(hToken)
      'EWX_SHUTDOWN
      ExitWindowsEx(1, 0)
   End Sub

   ''' <summary>
   ''' Bits for LVM_SETEXTENDEDLISTVIEWSTYLE. LabelTip shows a tooltip for a truncated label, and
   ''' DoubleBuffer paints through an off-screen buffer to cut flicker.
   ''' </summary>
   <Flags()> _
   Public Enum ListViewExtendedStyle As Integer
      LabelTip = &H4000
      DoubleBuffer = &H10000
   End Enum

   ''' <summary>
   ''' The field order Left, Right, Top, Bottom is the native order, not the order of Windows Forms
   ''' Padding.
   ''' </summary>
   <StructLayout(LayoutKind.Sequential)> _
   Public Structure MARGINS
      Public Left As Integer
      Public Right As Integer
      Public Top As Integer
      Public Bottom As Integer

      ''' <summary>
      ''' Sets the same width on all four sides; New(-1) gives the whole-window case of
      ''' DwmExtendFrameIntoClientArea.
      ''' </summary>
      Public Sub New(ByVal value As Integer)
         Left = value
         Right = value
         Top = value
         Bottom = value
      End Sub
   End Structure

   <StructLayout(LayoutKind.Sequential)> _
   Public Structure SHQUERYRBINFO
      Public cbSize As Integer
      ''' <summary>
      ''' Total bytes and item count of the recycle bins queried.
      ''' </summary>
      Public i64Size As Long
      Public i64NumItems As Long
   End Structure

   ''' <summary>
   ''' The leading members of INTERNET_CACHE_ENTRY_INFO, all that the URL-cache scan reads.
   ''' </summary>
   <StructLayout(LayoutKind.Sequential)> _
   Public Structure INTERNET_CACHE_ENTRY_INFO
      Public dwStructSize As Integer
      ''' <summary>
      ''' These pointers are IntPtr, so the field offsets follow the bitness of the process; the
      ''' strings are read with Marshal.PtrToStringAuto.
      ''' </summary>
      Public lpszSourceUrlName As IntPtr
      Public lpszLocalFileName As IntPtr
      Public CacheEntryType As Integer
      Public dwUseCount As Integer
      Public dwHitRate As Integer
      ''' <summary>
      ''' The entry size is dwSizeHigh × 2^32 + dwSizeLow, with the low half masked by
      ''' &amp;HFFFFFFFFL because it arrives as a signed Integer. For example, high 1 and low 0 give
      ''' 4294967296.
      ''' </summary>
      Public dwSizeLow As Integer
      Public dwSizeHigh As Integer
   End Structure

   ''' <summary>
   ''' The URL history store of CUrlHistory; the methods are in the order of the COM vtable.
   ''' </summary>
   <ComImport(), Guid("AFA0DC11-C313-11D0-831A-00C04FD5AE38"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
   Public Interface IUrlHistoryStg2
      Sub AddUrl(<MarshalAs(UnmanagedType.LPWStr)> ByVal pocsUrl As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal pocsTitle As String, ByVal dwFlags As Integer)
      Sub DeleteUrl(<MarshalAs(UnmanagedType.LPWStr)> ByVal pocsUrl As String, ByVal dwFlags As Integer)
      Sub QueryUrl(<MarshalAs(UnmanagedType.LPWStr)> ByVal pocsUrl As String, ByVal dwFlags As Integer, ByVal lpSTATURL As IntPtr)
      Sub BindToObject(<MarshalAs(UnmanagedType.LPWStr)> ByVal pocsUrl As String, ByRef riid As Guid, ByRef ppvOut As IntPtr)
      ''' <summary>
      ''' Returns the URL enumerator as a plain Object, since its interface is not declared here.
      ''' </summary>
      Function EnumUrls() As Object
      Sub AddUrlAndNotify(<MarshalAs(UnmanagedType.LPWStr)> ByVal pocsUrl As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal pocsTitle As String, ByVal dwFlags As Integer, ByVal fWriteHistory As Integer, ByVal poctNotify As IntPtr, ByVal punkISFolder As IntPtr)
      ''' <summary>
      ''' Empties the whole history store in one call.
      ''' </summary>
      Sub ClearHistory()
   End Interface

   ''' <summary>
   ''' Copies files through SHFileOperation.
   ''' </summary>
   Public Class ShellFileOperation
      ''' <summary>
      ''' FO_COPY is the only operation declared.
      ''' </summary>
      Public Enum FileOperations As Integer
         FO_COPY = 2
      End Enum

      <Flags()> _
      Public Enum ShellFileOperationFlags As Short
         ''' <summary>
         ''' MULTIDESTFILES pairs each source with its own destination, RENAMEONCOLLISION gives the
         ''' copy a new name when the target exists, and NOCONFIRMMKDIR creates missing folders
         ''' without asking. The enum is Short because the native flags field is 16-bit.
         ''' </summary>
         FOF_MULTIDESTFILES = &H1
         FOF_RENAMEONCOLLISION = &H8
         FOF_NOCONFIRMMKDIR = &H200
      End Enum

      ' Unicode: the name lists hold NULs, which only a UTF-16 string keeps under Mono.
      <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
      Private Structure SHFILEOPSTRUCT
         Public hwnd As IntPtr
         Public wFunc As FileOperations
         Public pFrom As String
         Public pTo As String
         Public fFlags As ShellFileOperationFlags
         ''' <summary>
         ''' The shell writes this back through the ByRef structure when the user cancels.
         ''' </summary>
         Public fAnyOperationsAborted As Boolean
         Public hNameMappings As IntPtr
         Public lpszProgressTitle As String
      End Structure

      <DllImport("shell32", CharSet:=CharSet.Unicode)> _
      Private Shared Function SHFileOperation(ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
      End Function

      Public Operation As FileOperations
      Public OperationFlags As ShellFileOperationFlags
      Public OwnerWindow As IntPtr
      Public SourceFiles As String()
      Public DestFiles As String()

      ''' <summary>
      ''' Both arrays must be set before the call, since String.Join throws on Nothing.
      ''' </summary>
      Public Function DoOperation() As Boolean
         Dim op As New SHFILEOPSTRUCT
         op.hwnd = OwnerWindow
         op.wFunc = Operation
         ' Both lists are double-null-terminated.
         op.pFrom = String.Join(vbNullChar, SourceFiles) & vbNullChar
         op.pTo = String.Join(vbNullChar, DestFiles) & vbNullChar
         op.fFlags = OperationFlags
         ' With one destination, every source goes into it; with several, e.g. sources {a, b} and
         ' destinations {x, y}, a is copied to x and b to y.
         If DestFiles.Length > 1 Then op.fFlags = op.fFlags Or ShellFileOperationFlags.FOF_MULTIDESTFILES
         ' Success needs a zero result and no user cancel. The cancel flag is read from op after
         ' the ByRef call has returned.
         Return SHFileOperation(op) = 0 AndAlso Not op.fAnyOperationsAborted
      End Function
   End Class
End Class
