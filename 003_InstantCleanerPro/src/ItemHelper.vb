Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml
Imports Microsoft.Win32
Imports InstantCleanerPro.Scanner

''' <summary>
''' The scanners of the built-in categories. Each fills the given list with the traces it finds in
''' the place its name says and counts them in Statistics; a scanner that fails stops quietly, as
''' the scan thread runs them one after another.
''' </summary>
Friend Class ItemHelper

#Region "Helpers"

   ''' <summary>
   ''' Used by the file-like scanners. It adds the item and counts one detected file, whereas
   ''' registry items go to RegistryEntriesDetected instead.
   ''' </summary>
   Private Shared Sub Found(ByVal list As BasicItemList, ByVal item As BasicItem)
      list.Add(item)
      Statistics.FilesDetected += 1
   End Sub

   ''' <summary>
   ''' Adds every file and folder directly inside the folder.
   ''' </summary>
   Private Shared Sub AddFolderEntries(ByVal list As BasicItemList, ByVal folder As String, ByVal category As ItemCategory)
      ' A missing folder yields no items rather than an exception.
      If Not Directory.Exists(folder) Then Return
      ' Only one level is read: each subfolder becomes one item and its contents are not listed.
      For Each entry As String In Directory.GetFileSystemEntries(folder)
         ' An entry whose item cannot be built is skipped without ending the loop over the others.
         Try
            Found(list, New FileItem(entry, category))
         Catch
         End Try
      Next
   End Sub

   ''' <summary>
   ''' Adds one RegistryItem per value of the HKCU key whose name starts with prefix (any name for
   ''' ""), leaving out the MRUList/MRUListEx order values. getText makes the shown text from the
   ''' value's name and data; by default the data is shown.
   ''' </summary>
   Private Shared Sub AddRegistryValues(ByVal list As BasicItemList, ByVal keyPath As String, ByVal prefix As String, ByVal category As ItemCategory, Optional ByVal getText As Func(Of String, Object, String) = Nothing)
      ' Opened read-only. A missing key returns Nothing and yields no items.
      Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(keyPath)
      If key Is Nothing Then Return
      For Each name As String In key.GetValueNames()
         ' Every name starts with "", so an empty prefix keeps all values. The MRUList test is
         ' case-sensitive and covers both MRUList and MRUListEx.
         If name.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) AndAlso Not name.StartsWith("MRUList") Then
            Dim data As Object = key.GetValue(name)
            ' The item keeps the shown text, the key's full name including its HKEY_CURRENT_USER
            ' root, and the value name.
            list.Add(New RegistryItem(If(getText Is Nothing, ValueText(data), getText(name, data)), key.Name, name, category))
            Statistics.RegistryEntriesDetected += 1
         End If
      Next
      key.Close()
   End Sub

   ''' <summary>
   ''' Binary values (RecentDocs) start with the name in UTF-16, ended by a null.
   ''' </summary>
   Private Shared Function ValueText(ByVal data As Object) As String
      ' Decodes the whole array as UTF-16 and keeps the part before the first null. For example,
      ' "a.txt", a null, then other bytes gives "a.txt". Any other data goes through CStr.
      If TypeOf data Is Byte() Then Return Text.Encoding.Unicode.GetString(DirectCast(data, Byte())).Split(ChrW(0))(0)
      Return CStr(data)
   End Function

   ''' <summary>
   ''' UserAssist value names are ROT13-encoded.
   ''' </summary>
   Private Shared Function Rot13(ByVal name As String) As String
      Dim chars() As Char = name.ToCharArray()
      For i As Integer = 0 To chars.Length - 1
         ' The Like pattern matches only ASCII letters, so digits, punctuation and other letters
         ' pass through unchanged.
         If chars(i) Like "[A-Za-z]" Then
            Dim first As Integer = If(Char.IsUpper(chars(i)), AscW("A"c), AscW("a"c))
            ' Rotates within the 26 letters of the same case. For 'n', 13 - 0 + 13 = 26 and 26 Mod
            ' 26 = 0, giving 'a'. Applying the function twice returns the input.
            chars(i) = ChrW((AscW(chars(i)) - first + 13) Mod 26 + first)
         End If
      Next
      Return New String(chars)
   End Function

   ''' <summary>
   ''' The files or folders of that name in every FireFox profile under root (%AppData% or
   ''' %LocalAppData%).
   ''' </summary>
   Private Shared Function FireFoxFiles(ByVal root As String, ByVal name As String) As ArrayList
      Dim files As New ArrayList
      ' The profiles folder is built under the unexpanded root and then expanded as a whole.
      Dim profiles As String = Environment.ExpandEnvironmentVariables(root & "\" & Constants.FireFoxDirFormat)
      If Directory.Exists(profiles) Then
         ' Every direct subfolder is treated as a profile, and only its top level is checked for
         ' the name.
         For Each profile As String In Directory.GetDirectories(profiles)
            Dim fileName As String = Path.Combine(profile, name)
            ' Accepts a file or a folder, so the same helper serves data files and the cache
            ' folders.
            If File.Exists(fileName) OrElse Directory.Exists(fileName) Then files.Add(fileName)
         Next
      End If
      Return files
   End Function

   ''' <summary>
   ''' Runs the action on a single-threaded apartment thread, as the clipboard needs, and waits for
   ''' it; an exception of the action is dropped.
   ''' </summary>
   Friend Shared Sub RunOnStaThread(ByVal action As ThreadStart)
      ' Join blocks the caller until the action ends. Values the action writes to captured
      ' variables can therefore be read right after this returns, as GetClipboardItems does.
      Dim worker As New Thread(Sub()
                                  Try
                                     action()
                                  Catch
                                  End Try
                               End Sub)
      ' The apartment state has to be set before Start; setting it on a running thread fails.
      worker.SetApartmentState(ApartmentState.STA)
      worker.Start()
      worker.Join()
   End Sub

#End Region

#Region "Windows"

   ''' <summary>
   ''' RecentDocs (with its per-extension subkeys) and the shortcuts of the Recent folder.
   ''' </summary>
   Public Shared Sub GetDocumentHistory(ByVal list As BasicItemList)
      Try
         ' The top-level values of the key come first, then those of each subkey below.
         AddRegistryValues(list, Constants.DocumentHistoryRegKey, "", ItemCategories.Documents)
         Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(Constants.DocumentHistoryRegKey)
         If key IsNot Nothing Then
            ' One level of subkeys, each read with the same rules and category.
            For Each subKey As String In key.GetSubKeyNames()
               AddRegistryValues(list, Constants.DocumentHistoryRegKey & "\" & subKey, "", ItemCategories.Documents)
            Next
            key.Close()
         End If
         ' The Recent folder's own entries only, not the contents of its subfolders.
         AddFolderEntries(list, Environment.ExpandEnvironmentVariables("%AppData%\Microsoft\Windows\Recent"), ItemCategories.Documents)
      Catch
      End Try
   End Sub

   Public Shared Sub GetRecycledItems(ByVal list As BasicItemList)
      Try
         For Each drive As String In Environment.GetLogicalDrives()
            ' cbSize must hold the structure's size before the call, since the API checks it.
            Dim info As New NativeMethods.SHQUERYRBINFO
            info.cbSize = Marshal.SizeOf(info)
            ' 0 is S_OK, and drives with no bin or an empty bin are skipped. One item stands for a
            ' drive's whole bin, yet FilesDetected grows by its item count.
            If NativeMethods.SHQueryRecycleBin(drive, info) = 0 AndAlso info.i64NumItems > 0 Then
               list.Add(New RecycleBinItem(drive, info.i64NumItems, info.i64Size, ItemCategories.RecycleBin))
               Statistics.FilesDetected += info.i64NumItems
            End If
         Next
      Catch
      End Try
   End Sub

   ''' <summary>
   ''' The commands typed into Run; each value ends in "\1", which is not shown.
   ''' </summary>
   Public Shared Sub GetRunHistory(ByVal list As BasicItemList)
      Try
         ' The pattern matches a backslash and 1 only at the very end, so "cmd\1" shows "cmd". The
         ' value name is not used.
         AddRegistryValues(list, Constants.RunMRURegKey, "", ItemCategories.Run, Function(name, data) Regex.Replace(ValueText(data), "\\1$", ""))
      Catch
      End Try
   End Sub

   Public Shared Sub GetSearchedItems(ByVal list As BasicItemList)
      Try
         ' Three keys share one category. A missing key adds nothing and does not stop the next
         ' one.
         AddRegistryValues(list, Constants.SearchAssistRegKey, "", ItemCategories.Search)
         AddRegistryValues(list, Constants.SearchWin98DocRegKey, "", ItemCategories.Search)
         AddRegistryValues(list, Constants.SearchWin98CompRegKey, "", ItemCategories.Search)
      Catch
      End Try
   End Sub

   Public Shared Sub GetWindowsTemporaryItems(ByVal list As BasicItemList)
      Try
         AddFolderEntries(list, Environment.ExpandEnvironmentVariables(Constants.WinTempPath), ItemCategories.WindowsTemp)
      Catch
      End Try
   End Sub

   Public Shared Sub GetTemporaryItems(ByVal list As BasicItemList)
      Try
         AddFolderEntries(list, Environment.ExpandEnvironmentVariables("%TEMP%"), ItemCategories.Temp)
      Catch
      End Try
   End Sub

   Public Shared Sub GetStartMenuClickHistory(ByVal list As BasicItemList)
      Try
         ' The shown text is the decoded value name; the value's data is ignored.
         AddRegistryValues(list, Constants.StartMenuClickHistoryRegKey, "", ItemCategories.StartMenuClick, Function(name, data) Rot13(name))
      Catch
      End Try
   End Sub

   Public Shared Sub GetStartMenuItemsOrder(ByVal list As BasicItemList)
      Try
         ' Same rules as the click history, with a different key and category.
         AddRegistryValues(list, Constants.StartMenuItemsOrderRegKey, "", ItemCategories.StartMenuOrder, Function(name, data) Rot13(name))
      Catch
      End Try
   End Sub

   Public Shared Sub GetClipboardItems(ByVal list As BasicItemList)
      Try
         ' Stays Nothing if the clipboard gives no data object or the STA action fails.
         Dim formats As String() = Nothing
         RunOnStaThread(Sub()
                           Dim data As IDataObject = Clipboard.GetDataObject()
                           If data IsNot Nothing Then formats = data.GetFormats()
                        End Sub)
         ' One item for the whole clipboard, carrying its list of formats. An empty clipboard adds
         ' nothing.
         If formats IsNot Nothing AndAlso formats.Length > 0 Then Found(list, New ClipboardItem(formats, ItemCategories.Clipboard))
      Catch
      End Try
   End Sub

   Public Shared Sub GetPaintItems(ByVal list As BasicItemList)
      Try
         ' Only value names starting with the prefix are taken; other values under the key are
         ' skipped.
         AddRegistryValues(list, Constants.PaintFileList, Constants.NamedCollectionRegValPrefix, ItemCategories.Paint)
      Catch
      End Try
   End Sub

   Public Shared Sub GetWordPadItems(ByVal list As BasicItemList)
      Try
         AddRegistryValues(list, Constants.WordPadFileList, Constants.NamedCollectionRegValPrefix, ItemCategories.WordPad)
      Catch
      End Try
   End Sub

   ''' <summary>
   ''' The files and addresses the player opened lately.
   ''' </summary>
   Public Shared Sub GetMediaPlayerItems(ByVal list As BasicItemList)
      Try
         ' Files and addresses come from two keys with different name prefixes but land in one
         ' category.
         AddRegistryValues(list, Constants.MediaPlayerFileList, Constants.NamedCollectionRegValPrefix, ItemCategories.MediaPlayerHistory)
         AddRegistryValues(list, Constants.MediaPlayerUrlList, Constants.UrlCollectionRegValPrefix, ItemCategories.MediaPlayerHistory)
      Catch
      End Try
   End Sub

   ''' <summary>
   ''' The player's library and index folders.
   ''' </summary>
   Public Shared Sub GetMediaPlayerListItems(ByVal list As BasicItemList)
      Try
         ' The per-user and the machine-wide folder are read in turn, direct entries only.
         AddFolderEntries(list, Environment.ExpandEnvironmentVariables("%LocalAppData%\" & Constants.MediaPlayerLocalAppDataFormat), ItemCategories.MediaPlayerLists)
         AddFolderEntries(list, Environment.ExpandEnvironmentVariables("%ProgramData%\" & Constants.MediaPlayerCommonAppDataFormat), ItemCategories.MediaPlayerLists)
      Catch
      End Try
   End Sub

#End Region

#Region "Internet Explorer"

   Public Shared Sub GetAddressBarHistory(ByVal list As BasicItemList)
      Try
         AddRegistryValues(list, Constants.InternetExplorerTypedUrlRegKey, Constants.UrlCollectionRegValPrefix, ItemCategories.InternetExplorerAddressBarHistory)
      Catch
      End Try
   End Sub

   ''' <summary>
   ''' Walks the WinINet URL cache: cookies are the "Cookie:" entries, visited URLs the "Visited:"
   ''' ones, the cache all others.
   ''' </summary>
   Public Shared Sub GetInternetExplorerCacheItems(ByVal list As BasicItemList, ByVal cookies As Boolean, ByVal visitedUrls As Boolean)
      ' One 64 KB buffer is reused for every entry and freed in the Finally block, including on
      ' the early Return.
      Const bufferSize As Integer = 65536
      Dim buffer As IntPtr = Marshal.AllocHGlobal(bufferSize)
      Try
         Dim size As Integer = bufferSize
         ' Nothing as the pattern enumerates every entry. A zero handle means there is nothing to
         ' list, or the call failed.
         Dim handle As IntPtr = NativeMethods.FindFirstUrlCacheEntry(Nothing, buffer, size)
         If handle.Equals(IntPtr.Zero) Then Return
         Do
            ' The structure sits at the start of the buffer. Both strings are read before the next
            ' call refills it.
            Dim entry As NativeMethods.INTERNET_CACHE_ENTRY_INFO = CType(Marshal.PtrToStructure(buffer, GetType(NativeMethods.INTERNET_CACHE_ENTRY_INFO)), NativeMethods.INTERNET_CACHE_ENTRY_INFO)
            Dim name As String = Marshal.PtrToStringAuto(entry.lpszSourceUrlName)
            Dim localFile As String = Marshal.PtrToStringAuto(entry.lpszLocalFileName)
            ' The two 32-bit halves are joined; masking the low half stops a negative Integer from
            ' sign-extending over the high bits. For example, high 1 and low -1 give 4294967296 +
            ' 4294967295 = 8589934591.
            Dim entrySize As Long = (CLng(entry.dwSizeHigh) << 32) Or (entry.dwSizeLow And &HFFFFFFFFL)
            Dim isCookie As Boolean = name.StartsWith(Constants.CookieStringPrefix)
            Dim isVisited As Boolean = name.StartsWith(Constants.UrlStringPrefix)
            ' The flags pick one kind per call, cookies first. With cookies, only cookie entries
            ' are listed; else with visitedUrls, only visited ones; with both False, all entries
            ' that are neither.
            If cookies Then
               If isCookie Then Found(list, New InternetExplorerCookieItem(name, localFile, entrySize, ItemCategories.InternetExplorerCookies))
            ElseIf visitedUrls Then
               If isVisited Then Found(list, New InternetExplorerCacheItem(name, localFile, entrySize, ItemCategories.InternetExplorerVisitedURLs))
            ElseIf Not isCookie AndAlso Not isVisited Then
               Found(list, New InternetExplorerCacheItem(name, localFile, entrySize, ItemCategories.InternetExplorerCache))
            End If
            ' size is in/out: the API writes the entry length into it, so it is reset to the full
            ' buffer before each next call.
            size = bufferSize
         Loop While NativeMethods.FindNextUrlCacheEntry(handle, buffer, size)
         NativeMethods.FindCloseUrlCache(handle)
      Catch
      Finally
         Marshal.FreeHGlobal(buffer)
      End Try
   End Sub

   ''' <summary>
   ''' AutoComplete: the form entries of IntelliForms\Storage1 as one item, and each saved
   ''' password value of Storage2 (named by a hash of its address) as one item.
   ''' </summary>
   Public Shared Sub GetInternetExplorerData(ByVal list As BasicItemList)
      Try
         ' All Storage1 values are counted into one item. For example, 12 values give the text
         ' "AutoComplete form entries (12)" and add 12 to RegistryEntriesDetected.
         Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(Constants.InternetExplorerStorage1RegKey)
         If key IsNot Nothing Then
            If key.ValueCount > 0 Then
               list.Add(New InternetExplorer7Storage1Item(String.Format("AutoComplete form entries ({0})", key.ValueCount), key.Name, ItemCategories.InternetExplorerAutoComplete))
               Statistics.RegistryEntriesDetected += key.ValueCount
            End If
            key.Close()
         End If
         key = Registry.CurrentUser.OpenSubKey(Constants.InternetExplorerStorage2RegKey)
         If key IsNot Nothing Then
            For Each name As String In key.GetValueNames()
               ' The value name serves as both the text and the name. The two other fields are
               ' passed as Nothing.
               list.Add(New InternetExplorer7PasswordItem(name, name, Nothing, Nothing, ItemCategories.InternetExplorerAutoComplete))
               Statistics.RegistryEntriesDetected += 1
            Next
            key.Close()
         End If
      Catch
      End Try
   End Sub

#End Region

#Region "FireFox"

   ''' <summary>
   ''' history.dat is a Mork file: the column dictionary "&lt; &lt;(a=c)&gt; (82=URL) ...&gt;" names
   ''' the columns, later dictionaries "&lt;(8A=http://...)&gt;" hold the values, tables
   ''' "{1:^80 ...}" hold rows "[8A(^82^8A)(^84=literal)]" whose cells refer to both.
   ''' </summary>
   Public Shared Sub GetFireFoxHistory(ByVal list As BasicItemList)
      Try
         For Each fileName As String In FireFoxFiles("%AppData%", Constants.FireFoxHistoryFile)
            Dim content As String = File.ReadAllText(fileName)
            ' Finds the end of the column dictionary. From "< <", the first '>' closes the inner
            ' "<(a=c)>" and the second closes the dictionary itself.
            Dim head As Integer = content.IndexOf("< <")
            head = content.IndexOf(">", head + 1)
            head = content.IndexOf(">", head + 1)
            ' Looks only in that header for the column named URL, so "(82=URL)" gives "82".
            Dim urlColumn As String = Regex.Match(content.Substring(0, head), "\((\w+)=URL\)").Groups(1).Value
            Dim body As String = content.Substring(head)
            Dim atoms As New Hashtable
            ' Every "(hexid=value)" pair in the body becomes an atom, with backslash escapes kept
            ' as written; a later pair with the same id replaces the earlier one. Cells begin with
            ' '^', so they do not match here.
            For Each atom As Match In Regex.Matches(body, "\(([0-9A-Fa-f]+)=((?:\\.|[^)\\])*)\)", RegexOptions.Singleline)
               atoms(atom.Groups(1).Value) = atom.Groups(2).Value
            Next
            ' Table heads such as "{1:^80" give the id "1" and the kind "^80".
            Dim tables As MatchCollection = Regex.Matches(body, "\{(-?[0-9A-Fa-f]+):(\^?\w+)")
            Dim rowIds As New Hashtable
            ' A row is '[', an id, an optional ":scope", then cells and spaces up to ']'. For
            ' "[8A(^82^8A)]" this gives the id "8A" and the cells "(^82^8A)".
            For Each row As Match In Regex.Matches(body, "\[(-?[0-9A-Fa-f]+)(?::[^(\]]*)?((?:\((?:\\.|[^)\\])*\)|\s)*)\]", RegexOptions.Singleline)
               Dim dict As New Hashtable
               Dim keys As New ArrayList
               ' Each cell has a column, then '^' for an atom reference or '=' for a literal.
               ' "(^82^8A)" looks up atom 8A for column 82, while "(^84=literal)" keeps "literal".
               For Each cell As Match In Regex.Matches(row.Groups(2).Value, "\(\^(\w+)([\^=])((?:\\.|[^)\\])*)\)", RegexOptions.Singleline)
                  Dim value As String = cell.Groups(3).Value
                  ' Referenced atom ids are kept in keys, in order, and passed to the item with
                  ' the row.
                  If cell.Groups(2).Value = "^" Then keys.Add(value) : value = CStr(atoms(value))
                  If cell.Groups(1).Value = urlColumn Then dict("URL") = value
               Next
               ' A row written again later (an update) is the same entry.
               Dim rowId As String = row.Groups(1).Value.TrimStart("-"c).ToUpperInvariant()
               ' Rows without a URL cell are skipped and do not reserve their id.
               If dict("URL") IsNot Nothing AndAlso Not rowIds.Contains(rowId) Then
                  rowIds(rowId) = True
                  dict("id") = row.Groups(1).Value
                  dict("keys") = DirectCast(keys.ToArray(GetType(String)), String())
                  For Each table As Match In tables
                     ' Matches come in order of position, so the last table head before the row is
                     ' kept.
                     If table.Index < row.Index Then dict("table") = table.Groups(1).Value : dict("entrytable") = table.Groups(2).Value
                  Next
                  Found(list, New FireFoxHistoryItem(dict, fileName, ItemCategories.FireFoxHistory))
               End If
            Next
         Next
      Catch
      End Try
   End Sub

   Public Shared Sub GetFireFoxHistorySQL(ByVal list As BasicItemList)
      Try
         For Each fileName As String In FireFoxFiles("%AppData%", Constants.FireFoxHistorySQLFile)
            ' Only id and url are read. A Nothing table skips this file and moves on to the next
            ' profile.
            Dim table As DataTable = SQLiteHelper.Select(fileName, "moz_places", "id", "url")
            If table Is Nothing Then Continue For
            For Each row As DataRow In table.Rows
               Found(list, New FireFoxHistorySQLItem(row("id").ToString(), row("url").ToString(), fileName, ItemCategories.FireFoxHistory))
            Next
         Next
      Catch
      End Try
   End Sub

   ''' <summary>
   ''' cookies.txt: one item per site (first tab-separated field), as deleting one removes all
   ''' lines of its site.
   ''' </summary>
   Public Shared Sub GetFireFoxCookieItems(ByVal list As BasicItemList)
      Try
         For Each fileName As String In FireFoxFiles("%AppData%", Constants.FireFoxCookieFile)
            Dim sites As New Hashtable
            For Each line As String In File.ReadAllLines(fileName)
               ' The text before the first tab; a line without a tab is used whole.
               Dim site As String = line.Split(ControlChars.Tab)(0)
               ' Blank lines and '#' lines are skipped. The set of seen sites starts empty for
               ' each file, so a site stored in two profiles appears once per profile.
               If line.Trim().Length > 0 AndAlso Not line.Trim().StartsWith("#") AndAlso Not sites.Contains(site) Then
                  sites(site) = True
                  Found(list, New FireFoxCookieItem(site, fileName, ItemCategories.FireFoxCookies))
               End If
            Next
         Next
      Catch
      End Try
   End Sub

   ''' <summary>
   ''' The Cache folder of each profile, which newer versions keep under %LocalAppData%.
   ''' </summary>
   Public Shared Sub GetFireFoxCacheItems(ByVal list As BasicItemList)
      Try
         ' Both roots are searched, since the cache folder may sit under either.
         For Each root As String In New String() {"%AppData%", "%LocalAppData%"}
            For Each folder As String In FireFoxFiles(root, Constants.FireFoxCacheDirectory)
               AddFolderEntries(list, folder, ItemCategories.FireFoxCache)
            Next
         Next
      Catch
      End Try
   End Sub

   ''' <summary>
   ''' formhistory.dat as a whole; formhistory.sqlite when its moz_formhistory table has rows.
   ''' </summary>
   Public Shared Sub GetFireFoxSavedFormItems(ByVal list As BasicItemList)
      Try
         For Each fileName As String In FireFoxFiles("%AppData%", Constants.FireFoxFormHistoryFile)
            ' One item per file, whatever the file holds.
            Found(list, New FireFoxSavedFormItem(fileName, ItemCategories.FireFoxSavedForms))
         Next
         For Each fileName As String In FireFoxFiles("%AppData%", Constants.FireFoxFormHistorySQLFile)
            Dim table As DataTable = SQLiteHelper.Select(fileName, "moz_formhistory", "id")
            ' Only id is selected, which is enough to tell whether the table has rows.
            If table IsNot Nothing AndAlso table.Rows.Count > 0 Then Found(list, New FireFoxSavedFormSQLItem(fileName, ItemCategories.FireFoxSavedForms))
         Next
      Catch
      End Try
   End Sub

   ''' <summary>
   ''' signons*.txt: after the never-save list, each record opens with a "." line followed by
   ''' its site.
   ''' </summary>
   Public Shared Sub GetFireFoxSavedPasswords(ByVal list As BasicItemList)
      Try
         For Each name As String In New String() {Constants.FireFoxSignOnsFile1, Constants.FireFoxSignOnsFile2, Constants.FireFoxSignOnsFile3, Constants.FireFoxSignOnsFile4}
            For Each fileName As String In FireFoxFiles("%AppData%", name)
               Dim lines() As String = File.ReadAllLines(fileName)
               ' The loop stops one line short of the end, so lines(i + 1) is always in range. A
               ' "." as the very last line adds nothing.
               For i As Integer = 0 To lines.Length - 2
                  If lines(i) = "." AndAlso lines(i + 1).Length > 0 Then Found(list, New FireFoxPasswordItem(lines(i + 1), fileName, ItemCategories.FireFoxPasswords))
               Next
            Next
         Next
      Catch
      End Try
   End Sub

   ''' <summary>
   ''' downloads.rdf: one item per RDF:Description, named by its RDF:about (the downloaded file).
   ''' </summary>
   Public Shared Sub GetFireFoxDownloadHistory(ByVal list As BasicItemList)
      Try
         For Each fileName As String In FireFoxFiles("%AppData%", Constants.FireFoxDownloadsFile)
            Dim doc As New XmlDocument()
            ' With no resolver, Load fetches no external DTD or entity the file refers to.
            doc.XmlResolver = Nothing
            doc.Load(fileName)
            Dim namespaceManager As New XmlNamespaceManager(doc.NameTable)
            ' Binds the RDF prefix used in the XPath below; without it SelectNodes cannot resolve
            ' "RDF:".
            namespaceManager.AddNamespace("RDF", "http://www.w3.org/1999/02/22-rdf-syntax-ns#")
            For Each node As XmlNode In doc.SelectNodes("/RDF:RDF/RDF:Description", namespaceManager)
               ' The lookup is by the qualified name as written, so the attribute is found only
               ' when the file spells its prefix RDF.
               Dim about As XmlAttribute = node.Attributes("RDF:about")
               If about IsNot Nothing Then Found(list, New FireFoxDownloadHistoryItem(about.Value, fileName, ItemCategories.FireFoxDownloads))
            Next
         Next
      Catch
      End Try
   End Sub

   Public Shared Sub GetFireFoxDownloadHistorySQL(ByVal list As BasicItemList)
      Try
         For Each fileName As String In FireFoxFiles("%AppData%", Constants.FireFoxDownloadsSQLFile)
            ' The item keeps the row's id, target and source along with the file it came from.
            Dim table As DataTable = SQLiteHelper.Select(fileName, "moz_downloads", "id", "target", "source")
            If table Is Nothing Then Continue For
            For Each row As DataRow In table.Rows
               Found(list, New FireFoxDownloadHistorySQLItem(row("id").ToString(), row("target").ToString(), row("source").ToString(), fileName, ItemCategories.FireFoxDownloads))
            Next
         Next
      Catch
      End Try
   End Sub

#End Region

End Class
