' Defines scanner items that each wrap one piece of browser data found by a scan: URL cache and
' cookie entries, registry records, stored credentials, form history, history and download
' records, and cookie-file lines. Each item describes the data, decides whether an exclusion
' applies to it, and removes the data. Every constructor fills the shared BasicItem fields
' OriginalString, Category, CategoryIcon, Information and Details before calling LogFound. Every
' Matches first calls MatchesInternal; most then walk the same enumerator object themselves,
' testing a path or URL against each exclusion that MatchesCategory accepts. DeleteInternal
' removes the data through a native call, a registry edit, a text or XML rewrite, or SQLiteHelper,
' and adds to the shared Statistics counters.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Xml
Imports Microsoft.Win32

Namespace Scanner

    ''' <summary>
    ''' A cookie held in the system URL cache. It is removed by deleting the cache entry named by
    ''' the original cookie string, not by touching the local file.
    ''' </summary>
    Class InternetExplorerCookieItem : Inherits BasicItem

        ''' <summary>
        ''' Path of the cookie's file on disk. It is used only for display and for exclusion
        ''' matching, never for deletion.
        ''' </summary>
        Private m_strLocalPath As String


        Public Sub New(ByVal cookieString As String, ByVal localFilePath As String, ByVal size As Long, ByVal category As ItemCategory)
            ' Keeps the full cookie string because DeleteInternal passes it to DeleteUrlCacheEntry
            ' as the cache key.
            OriginalString = cookieString
            Me.Category = category
            CategoryIcon = ItemCategoryIcon.Cookie
            m_strLocalPath = localFilePath

            ' Size is stored even when the local path is empty, unlike the cache item, which only
            ' takes a size when it has a file path.
            Me.Size = size

            ' If the cookie has the format "Cookie:Username@DomainName/"
            ' Then set the information as "DomainName".
            ' Otherwise set the information as the cookie string itself
            If cookieString.StartsWith(Constants.CookieStringPrefix) Then
                Dim at As Integer = cookieString.IndexOf("@"c)
                ' A missing '@' (IndexOf gives -1) or an '@' at index 0 falls back to the whole
                ' string.
                If at > 0 Then
                    Information = cookieString.Substring(at + 1, cookieString.Length - at - 2)
                Else
                    Information = cookieString
                End If
            Else
                Information = cookieString
            End If

            Details = localFilePath

            LogFound()
        End Sub


        ''' <summary>
        ''' Only web-cookie exclusions apply to this item, so cache exclusions never spare it.
        ''' </summary>
        Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean

            Select Case exclusionCategory
                Case ExclusionType.WebCookie
                    Return True
                Case Else
                    Return False
            End Select

        End Function


        ''' <summary>
        ''' The loop starts wherever MatchesInternal left this same enumerator. It returns True as
        ''' soon as an accepted exclusion's ConditionValue occurs anywhere in the local path.
        ''' </summary>
        Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean

            If MyBase.MatchesInternal(exclusions) Then
                Return True
            End If

            Do While exclusions.MoveNext()
                ' DirectCast raises InvalidCastException if the enumerator yields anything other
                ' than an ExclusionInfo.
                Dim excl As ExclusionInfo = DirectCast(exclusions.Current, ExclusionInfo)
                If MatchesCategory(excl.Category) Then
                    ' InStr returns a 1-based position or 0, so "> 0" means the text was found.
                    ' CompareMethod.Text makes the test case-insensitive, so "COOKIES" matches a
                    ' path containing "cookies".
                    If InStr(LocalFilePath, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                End If
            Loop

            Return False

        End Function

        Protected Overrides Function DeleteInternal() As Boolean

            ' The native call's result is not checked, so the counter below goes up whether or not
            ' the entry was actually removed.
            NativeMethods.DeleteUrlCacheEntry(OriginalString)

            Statistics.FilesRemoved += 1

        End Function


        '''#<property name="LocalFilePath" type="string">Gets the local file path of the cookie.</property>
        Public ReadOnly Property LocalFilePath() As String
            Get
                Return m_strLocalPath
            End Get
        End Property

    End Class


    ''' <summary>
    ''' A URL cache entry, possibly backed by a local file. It is removed through the same native
    ''' cache call as cookies.
    ''' </summary>
    Class InternetExplorerCacheItem : Inherits BasicItem

        Private m_strLocalPath As String


        Public Sub New(ByVal urlString As String, ByVal localFilePath As String, ByVal size As Long, ByVal category As ItemCategory)
            OriginalString = urlString
            Me.Category = category
            CategoryIcon = ItemCategoryIcon.Url
            m_strLocalPath = localFilePath

            ' Size is left untouched for entries with no backing file, so URL-only entries add
            ' nothing to the reported size.
            If Not localFilePath Is Nothing AndAlso localFilePath.Length > 0 Then
                Me.Size = size
            End If

            ' If the url has the format "Visited:Username@DomainName"
            ' Then set the information as "DomainName".
            ' Otherwise set the information as the url itself
            If urlString.StartsWith(Constants.UrlStringPrefix) Then
                Dim at As Integer = urlString.IndexOf("@"c)
                If at > 0 Then
                    Information = urlString.Substring(at + 1)
                Else
                    Information = urlString
                End If
            Else
                Information = urlString
            End If

            Details = localFilePath

            LogFound()
        End Sub


        Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean

            Select Case exclusionCategory
                ' Both strict and temporary web-cache exclusions apply.
                Case ExclusionType.WebCacheStrict, ExclusionType.WebCacheTemp
                    Return True
                Case Else
                    Return False
            End Select

        End Function


        Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean
            ' Only the base exclusion rules are checked; there is no path-based test for cache
            ' entries.
            Return MyBase.MatchesInternal(exclusions)
        End Function

        Protected Overrides Function DeleteInternal() As Boolean
            ' The entry is addressed by its URL string, which is kept in OriginalString.
            NativeMethods.DeleteUrlCacheEntry(OriginalString)

            Statistics.FilesRemoved += 1
        End Function


        '''#<property name="LocalFilePath" type="string">Gets the local file path of the url.</property>
        Public ReadOnly Property LocalFilePath() As String
            Get
                Return m_strLocalPath
            End Get
        End Property

    End Class

    '''#<class name="InternetExplorer7Storage1Item" category="InternetExplorer7">Represents a record in the Internet Explorer 7 Storage1 registry key.</class>
    Class InternetExplorer7Storage1Item : Inherits BasicItem

        ''' <summary>
        ''' Registry key path of the record. It is also used as OriginalString and Details.
        ''' </summary>
        Private m_strKey As String


        Public Sub New(ByVal displayName As String, ByVal key As String, ByVal category As ItemCategory)
            OriginalString = key
            Me.Category = category
            CategoryIcon = ItemCategoryIcon.Key
            m_strKey = key

            Information = displayName
            Details = key

            LogFound()
        End Sub


        Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean

            Select Case exclusionCategory
                Case ExclusionType.WebCacheStrict, ExclusionType.WebCacheTemp
                    Return True
                Case Else
                    Return False
            End Select

        End Function


        Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean
            Return MyBase.MatchesInternal(exclusions)
        End Function

        Protected Overrides Function DeleteInternal() As Boolean

            ' Nothing is removed or counted when OpenRegistryKey yields Nothing. Otherwise every
            ' value under the key is deleted, while the key itself and any subkeys stay.
            Dim key As RegistryKey = Helper.OpenRegistryKey(KeyPath)
            If Not key Is Nothing Then
                ' The count is taken before deleting, so it records the number of values present
                ' when the key was opened.
                Dim numRemoved As Integer = key.GetValueNames().Length
                If numRemoved > 0 Then
                    Dim valueName As String
                    For Each valueName In key.GetValueNames()
                        ' Passing False to DeleteValue means a value that has already vanished
                        ' does not raise an exception.
                        key.DeleteValue(valueName, False)
                    Next
                End If

                ' Runs even when the key had no values, in which case it adds zero.
                Statistics.RegistryEntriesRemoved += numRemoved

                key.Close()
            End If

        End Function

        '''#<property name="KeyPath" type="string">Gets the path of the registry key this item represents.</property>
        Public ReadOnly Property KeyPath() As String
            Get
                Return m_strKey
            End Get
        End Property

    End Class

    '''#<class name="InternetExplorer7PasswordItem" category="InternetExplorer7">Represents a stored password entry of Internet Explorer 7.</class>
    Class InternetExplorer7PasswordItem : Inherits BasicItem

        Private m_strUrl As String
        Private m_strResource As String
        Private m_strUsername As String
        ''' <summary>
        ''' The password is kept as plain text and copied into Details by the two longer
        ''' constructors.
        ''' </summary>
        Private m_strPassword As String
        Private m_strDescription As String
        ''' <summary>
        ''' Keeps DateTime's default value unless the timeInserted constructor is used.
        ''' </summary>
        Private m_dtTimeInserted As DateTime


        ''' <summary>
        ''' The base constructor. The other two pass logIt = False so that LogFound runs only once,
        ''' after they have filled in Details.
        ''' </summary>
        Public Sub New(ByVal url As String, ByVal resourceName As String, ByVal username As String, ByVal password As String, ByVal category As ItemCategory, Optional ByVal logIt As Boolean = True)
            ' The resource name is the identity used for deletion, both as the registry value name
            ' and as the credential target.
            OriginalString = resourceName
            Me.Category = category
            CategoryIcon = ItemCategoryIcon.Key
            m_strUrl = url
            m_strResource = resourceName
            m_strUsername = username
            m_strPassword = password

            Information = url

            If logIt Then
                LogFound()
            End If

        End Sub

        Public Sub New(ByVal url As String, ByVal resourceName As String, ByVal username As String, _
                       ByVal password As String, ByVal description As String, ByVal category As ItemCategory)
            ' Delegates with logging turned off. LogFound is called below, once Details holds the
            ' description.
            Me.New(url, resourceName, username, password, category, False)
            m_strDescription = description

            ' With description "Site", username "u" and password "p", Details becomes "Site
            ' Username: u Password: p".
            Details = String.Format("{0} Username: {1} Password: {2}", description, username, _
                                    password)

            LogFound()
        End Sub

        Public Sub New(ByVal url As String, ByVal resourceName As String, ByVal username As String, _
                       ByVal password As String, ByVal timeInserted As DateTime, ByVal category As ItemCategory)
            Me.New(url, resourceName, username, password, category, False)
            ' Only this constructor sets the inserted time; its Details leaves out the time and
            ' has no description.
            m_dtTimeInserted = timeInserted

            Details = String.Format("Username: {0} Password: {1}", _
                    username, password)

            LogFound()
        End Sub


        Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean

            Select Case exclusionCategory
                Case ExclusionType.WebCacheStrict, ExclusionType.WebCacheTemp
                    Return True
                Case Else
                    Return False
            End Select

        End Function


        ''' <summary>
        ''' After the base rules, an exclusion spares the item when its ConditionValue occurs
        ''' case-insensitively in the resource name.
        ''' </summary>
        Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean

            If MyBase.MatchesInternal(exclusions) Then
                Return True
            End If

            Do While exclusions.MoveNext()
                Dim excl As ExclusionInfo = DirectCast(exclusions.Current, ExclusionInfo)
                If MatchesCategory(excl.Category) Then
                    If InStr(Resource, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                End If
            Loop

            Return False

        End Function


        Protected Overrides Function DeleteInternal() As Boolean

            ' Opens the storage key under the current user for writing (True). DeleteValue with
            ' False tolerates a missing value, and a missing key skips this step entirely.
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(Constants.InternetExplorerStorage2RegKey, True)
            If Not key Is Nothing Then
                key.DeleteValue(Resource, False)
                key.Close()
            End If

            ' Separately asks the platform credential store to remove an entry targeted by the
            ' same resource name. The two steps are independent, so either one may find nothing to
            ' remove.
            NativeMethods.CredDelete(Resource, 1, 0)

            ' Always counts exactly one registry entry, whatever the two steps above achieved.
            Statistics.RegistryEntriesRemoved += 1

        End Function


        '''#<property name="Description" type="string">Gets the description of this item.</property>
        Public ReadOnly Property Description() As String
            Get
                Return m_strDescription
            End Get
        End Property

        '''#<property name="Url" type="string">Gets the url of this item.</property>
        Public ReadOnly Property Url() As String
            Get
                Return m_strUrl
            End Get
        End Property

        '''#<property name="Resource" type="string">Gets the resource name this item represents.</property>
        Public ReadOnly Property Resource() As String
            Get
                Return m_strResource
            End Get
        End Property

        '''#<property name="Username" type="string">Gets the name of the user the password belongs to.</property>
        Public ReadOnly Property Username() As String
            Get
                Return m_strUsername
            End Get
        End Property

        '''#<property name="Password" type="string">Gets the password.</property>
        Public ReadOnly Property Password() As String
            Get
                Return m_strPassword
            End Get
        End Property

        '''#<property name="TimeInserted" type="DateTime">Gets the time the password was inserted.</property>
        Public ReadOnly Property TimeInserted() As DateTime
            Get
                Return m_dtTimeInserted
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A whole saved-form history file. It is removed by secure shredding rather than by editing
    ''' its contents.
    ''' </summary>
    Class FireFoxSavedFormItem : Inherits BasicItem

        Private m_strLocalPath As String

        Public Sub New(ByVal savedFormPath As String, ByVal category As ItemCategory)
            OriginalString = savedFormPath
            Me.Category = category
            CategoryIcon = ItemCategoryIcon.Key
            m_strLocalPath = savedFormPath

            ' Information is a fixed label, so every such item shows the same text and differs
            ' only by the path in Details.
            Information = Constants.FireFoxSavedFormHistory

            ' Reads the path through LocalFilePath, which relies on the field having been assigned
            ' above.
            Details = LocalFilePath

            LogFound()
        End Sub


        Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean

            Select Case exclusionCategory
                Case ExclusionType.WebCacheStrict, ExclusionType.WebCacheTemp
                    Return True
                Case Else
                    Return False
            End Select

        End Function


        Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean

            If MyBase.MatchesInternal(exclusions) Then
                Return True
            End If

            Do While exclusions.MoveNext()
                Dim excl As ExclusionInfo = DirectCast(exclusions.Current, ExclusionInfo)
                If MatchesCategory(excl.Category) Then
                    If InStr(LocalFilePath, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                End If
            Loop

            Return False

        End Function

        Protected Overrides Function DeleteInternal() As Boolean
            ' A missing file is skipped silently and changes no counter.
            If File.Exists(LocalFilePath) Then
                ' Signals the shredder before it runs. The count it then reports after
                ' SecureDelete is added to FilesRemoved.
                Shredding.Shredder.AlertDeleting()
                Shredding.Shredder.SecureDelete(LocalFilePath, True)
                Statistics.FilesRemoved += Shredding.Shredder.FilesRemoved
            End If
        End Function


        '''#<property name="LocalFilePath" type="string">Gets the local file path of the saved form history.</property>
        Public ReadOnly Property LocalFilePath() As String
            Get
                Return m_strLocalPath
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A form-history database. Its moz_formhistory table is emptied, while the database file
    ''' itself is kept.
    ''' </summary>
    Class FireFoxSavedFormSQLItem : Inherits BasicItem

        Private m_strLocalPath As String


        Public Sub New(ByVal savedFormPath As String, ByVal category As ItemCategory)
            OriginalString = savedFormPath
            Me.Category = category
            CategoryIcon = ItemCategoryIcon.Key
            m_strLocalPath = savedFormPath

            Information = Constants.FireFoxSavedFormHistory

            Details = LocalFilePath

            LogFound()
        End Sub


        Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean

            Select Case exclusionCategory
                Case ExclusionType.WebCacheStrict, ExclusionType.WebCacheTemp
                    Return True
                Case Else
                    Return False
            End Select

        End Function


        Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean

            If MyBase.MatchesInternal(exclusions) Then
                Return True
            End If

            Do While exclusions.MoveNext()
                Dim excl As ExclusionInfo = DirectCast(exclusions.Current, ExclusionInfo)
                If MatchesCategory(excl.Category) Then
                    If InStr(LocalFilePath, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                End If
            Loop

            Return False

        End Function

        Protected Overrides Function DeleteInternal() As Boolean

            If File.Exists(LocalFilePath) Then
                Try
                    ' Any error from the SQLite helper is swallowed, and the counter below still
                    ' increments because it sits outside the Try.
                    SQLiteHelper.DeleteAll(LocalFilePath, "moz_formhistory")
                Catch
                End Try

                Statistics.FilesRemoved += 1
            End If

        End Function


        '''#<property name="LocalFilePath" type="string">Gets the local file path of the saved form history database.</property>
        Public ReadOnly Property LocalFilePath() As String
            Get
                Return m_strLocalPath
            End Get
        End Property

    End Class

    '''#<class name="FireFoxPasswordItem" category="FireFox">Represents a password record stored in a FireFox secure store file.</class>
    Class FireFoxPasswordItem : Inherits BasicItem

        ''' <summary>
        ''' Path of the text file that holds the password records this item is removed from.
        ''' </summary>
        Private m_strLocalPath As String


        Public Sub New(ByVal url As String, ByVal localFilePath As String, ByVal category As ItemCategory)
            ' The URL is both OriginalString and Information. DeleteInternal compares each
            ' record's key line against Information.
            OriginalString = url
            Me.Category = category
            CategoryIcon = ItemCategoryIcon.Key
            m_strLocalPath = localFilePath

            Information = url
            Details = localFilePath

            LogFound()
        End Sub


        Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean

            Select Case exclusionCategory
                Case ExclusionType.WebCacheStrict, ExclusionType.WebCacheTemp
                    Return True
                Case Else
                    Return False
            End Select

        End Function


        Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean

            If MyBase.MatchesInternal(exclusions) Then
                Return True
            End If

            Do While exclusions.MoveNext()
                Dim excl As ExclusionInfo = DirectCast(exclusions.Current, ExclusionInfo)
                If MatchesCategory(excl.Category) Then
                    If InStr(LocalFilePath, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                End If
            Loop

            Return False

        End Function


        ''' <summary>
        ''' The file is read as records, each opened by a line that is exactly "." and followed by a
        ''' key line; lines before the first "." are copied unchanged. A record whose key equals
        ''' Information is dropped up to the next ".". For example, with lines "h", ".", "a", "x",
        ''' ".", "b", "y" and Information "a", the output is "h", ".", "b", "y". StreamReader raises
        ''' an exception if the file does not exist.
        ''' </summary>
        Protected Overrides Function DeleteInternal() As Boolean

            Dim line As String
            ' All kept lines are held in memory so that the same file can be reopened for writing
            ' once the reader is closed.
            Dim lines As New StringList()
            Dim reader As New StreamReader(LocalFilePath)
            line = reader.ReadLine()
            Do Until line Is Nothing
                ' The comparison is exact, so a "." with surrounding spaces is copied as an
                ' ordinary line.
                If line = "." Then
                    line = reader.ReadLine()
                    If Not line Is Nothing Then
                        If line = Information Then
                            Do Until line Is Nothing OrElse line = "."
                                line = reader.ReadLine()
                            Loop
                            ' line still holds the closing "." (or Nothing after the last record),
                            ' so skipping the ReadLine at the bottom lets that "." open the next
                            ' record instead of being lost.
                            Continue Do
                        Else
                            lines.Add(".")
                            lines.Add(line)
                        End If
                    Else
                        ' A "." on the last line has no key after it and is written back on its
                        ' own.
                        lines.Add(".")
                    End If
                Else
                    lines.Add(line)
                End If
                line = reader.ReadLine()
            Loop
            reader.Close()
            ' StreamWriter(path) truncates the file. Every line is rewritten with WriteLine, so
            ' line endings become Environment.NewLine and the text is written in the writer's
            ' default UTF-8 encoding.
            Dim writer As New StreamWriter(LocalFilePath)
            Dim i As Integer
            For i = 0 To lines.Count - 1
                writer.WriteLine(lines(i))
            Next
            writer.Close()

            Statistics.FilesRemoved += 1

        End Function


        '''#<property name="LocalFilePath" type="string">Gets the local file path of the password file.</property>
        Public ReadOnly Property LocalFilePath() As String
            Get
                Return m_strLocalPath
            End Get
        End Property

    End Class

    '''#<class name="FireFoxHistoryItem" category="FireFox">Represents a history record in FireFox's history file.</class>
    Class FireFoxHistoryItem : Inherits BasicItem

        ''' <summary>
        ''' The URL shown for this record. It is read from the "URL" entry of the constructor's
        ''' table.
        ''' </summary>
        Private m_strUrl As String
        Private m_strHistoryFile As String
        Private m_strId As String
        Private m_strTableId As String
        Private m_strEntryTableId As String
        ''' <summary>
        ''' Reference keys ("keys" entry). DeleteInternal uses them to cut matching cells from the
        ''' text file's content.
        ''' </summary>
        Private m_arrReferences As String()

        ''' <summary>
        ''' Reads the fields from fixed table keys. A key that is absent yields Nothing for its
        ''' field, and OriginalString is the history file path, not the URL.
        ''' </summary>
        Public Sub New(ByVal dict As Hashtable, ByVal historyFilePath As String, ByVal category As ItemCategory)
            OriginalString = historyFilePath
            Me.Category = category
            CategoryIcon = ItemCategoryIcon.Url
            m_strUrl = CType(dict("URL"), String)
            m_strHistoryFile = historyFilePath
            m_arrReferences = DirectCast(dict("keys"), String())
            m_strId = CType(dict("id"), String)
            m_strTableId = CType(dict("table"), String)
            m_strEntryTableId = CType(dict("entrytable"), String)
            Information = m_strUrl
            Details = historyFilePath
            LogFound()
        End Sub

        ''' <summary>
        ''' Removes every '-' and parses the rest as base 16, so the sign is lost: "-1A" gives 26.
        ''' Values above 7FFFFFFF come back negative because Convert.ToInt32 reads them as two's
        ''' complement.
        ''' </summary>
        Private Shared Function Hex2Dec(ByVal hex As String) As Integer
            Return Convert.ToInt32(hex.Replace("-", ""), 16)
        End Function

        ''' <summary>
        ''' Rebuilds uppercase hex text without leading zeros and puts the sign back in front. (26,
        ''' True) gives "-1A", so an ID of "-001a" is searched for as "-1A".
        ''' </summary>
        Private Shared Function Dec2Hex(ByVal number As Integer, ByVal isNeg As Boolean) As String
            If isNeg Then
                Return "-" + number.ToString("X")
            Else
                Return number.ToString("X")
            End If
        End Function

        Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean

            Select Case exclusionCategory
                Case ExclusionType.WebCacheStrict, ExclusionType.WebCacheTemp
                    Return True
                Case Else
                    Return False
            End Select

        End Function


        Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean

            If MyBase.MatchesInternal(exclusions) Then
                Return True
            End If

            Do While exclusions.MoveNext()
                Dim excl As ExclusionInfo = DirectCast(exclusions.Current, ExclusionInfo)
                If MatchesCategory(excl.Category) Then
                    ' Only the history file path is tested; the URL is not.
                    If InStr(HistoryFilePath, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                End If
            Loop

            Return False

        End Function


        ''' <summary>
        ''' Edits the history file as plain text. Cells named by References are cut out first, then
        ''' the record row for ID, and the whole content is written back. The file is counted once
        ''' whenever it exists, even if nothing matched.
        ''' </summary>
        Protected Overrides Function DeleteInternal() As Boolean

            If IO.File.Exists(HistoryFilePath) Then
                Dim reader As New StreamReader(HistoryFilePath)
                Dim content As String = reader.ReadToEnd()
                reader.Close()
                ' The sign is captured before Hex2Dec throws it away, so Dec2Hex can restore it
                ' later.
                Dim isNeg As Boolean = ID.StartsWith("-")
                Dim idNumber As Integer = Hex2Dec(ID)
                Dim fm As String = "[{0:X}("
                Dim fmNew As String = "[{0:X}:"
                Dim endMark As String = "]"
                ' Candidate spellings of a cell opening "(key", followed by a line break or "=".
                ' They are tried in order and the first hit wins; if none is found, idx ends at
                ' -1.
                Dim formats As String() = {"({0}" + vbLf, "({0}=", "({0}" + vbCr, _
                                              "({0}" + vbCr + vbLf, "({0}" + vbCr + vbLf}
                Dim keyEndMark As String = ")"
                Dim format As String
                Dim idx As Integer
                Dim endIdx As Integer
                ' Moves the search start past the header: first "< <", then past the next two ">"
                ' characters. Cell searches begin there, so a matching text inside the header is
                ' not taken.
                Dim headOffs As Integer = content.IndexOf("< <")
                headOffs = content.IndexOf(">", headOffs + 1)
                headOffs = content.IndexOf(">", headOffs + 1)
                Dim key As String
                For Each key In References
                    ' Compares the first and last positions of "^key". They are equal only when
                    ' "^key" occurs at most once, because an absent key gives -1 for both and also
                    ' passes the test.
                    If key.Length > 0 AndAlso content.IndexOf("^" + key) = content.LastIndexOf("^" + key) Then
                        ' duplicated keys or empty key are not deleted
                        For Each format In formats
                            idx = content.IndexOf(String.Format(format, key), headOffs)
                            If idx >= 0 Then
                                Exit For
                            End If
                        Next
                        If idx >= 0 Then
                            ' Backs over the whitespace before "(", including newlines, so the cut
                            ' also takes the cell's indentation and line break.
                            While Char.IsWhiteSpace(content.Chars(idx - 1))
                                idx -= 1
                            End While
                            endIdx = idx
                            Do
                                ' Looks for the closing ")". A ")" preceded by a backslash is
                                ' escaped, so Continue Do resumes the search after it. In "x\n
                                ' (A1=v\)w)" the cut runs from the newline to the final ")",
                                ' leaving "x".
                                endIdx = content.IndexOf(keyEndMark, endIdx + 1)
                                ' If no ")" is found, nothing is removed for this key.
                                If endIdx > 0 Then
                                    If content.Chars(endIdx - 1) = "\"c Then
                                        Continue Do
                                    End If
                                    endIdx += 1
                                    content = content.Remove(idx, endIdx - idx)
                                End If
                                Exit Do
                            Loop
                        End If
                    End If
                Next
                ' The ID text has no format specifier to apply, so the pattern is literal, for
                ' example "[-1A(" for ID "-1a". The "[id:" spelling is tried only when that
                ' pattern is absent.
                Dim idString As String = Dec2Hex(idNumber, isNeg)
                ' This search starts at offset 0, not after the header.
                idx = content.IndexOf(String.Format(fm, idString))
                If idx < 0 Then
                    idx = content.IndexOf(String.Format(fmNew, idString))
                End If
                If idx >= 0 Then
                    While Char.IsWhiteSpace(content.Chars(idx - 1))
                        idx -= 1
                    End While
                    ' The row is cut through the first "]" after it; unlike the cell search,
                    ' escapes are not checked here.
                    endIdx = content.IndexOf(endMark, idx)
                    If endIdx >= 0 Then
                        endIdx += 1
                        content = content.Remove(idx, endIdx - idx)
                    End If
                End If
                ' Overwrites the file with the edited content in the writer's default encoding.
                Dim writer As New StreamWriter(HistoryFilePath)
                writer.Write(content)
                writer.Close()

                Statistics.FilesRemoved += 1
            End If
        End Function

        '''#<property name="Url" type="string">Gets the url of this history item.</property>
        Public ReadOnly Property Url() As String
            Get
                Return m_strUrl
            End Get
        End Property

        '''#<property name="HistoryFilePath" type="string">Gets the path to this history item's data file.</property>
        Public ReadOnly Property HistoryFilePath() As String
            Get
                Return m_strHistoryFile
            End Get
        End Property

        '''#<property name="References" type="string[]">Gets the ItemMap key references to this history item.</property>
        Public ReadOnly Property [References]() As String()
            Get
                Return m_arrReferences
            End Get
        End Property

        '''#<property name="ID" type="string">Gets the id of this history item.</property>
        Public ReadOnly Property ID() As String
            Get
                Return m_strId
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A history row in an SQLite database, deleted by its ID from the moz_places table.
    ''' </summary>
    Class FireFoxHistorySQLItem : Inherits BasicItem

        Private m_strId As String
        Private m_strUrl As String
        Private m_strHistoryFile As String
        Private m_arrReferences As String()

        ''' <summary>
        ''' The ID is kept as text and passed unchanged to SQLiteHelper.Delete.
        ''' </summary>
        Public Sub New(ByVal id As String, ByVal url As String, ByVal historyFilePath As String, ByVal category As ItemCategory)
            OriginalString = historyFilePath
            Me.Category = category
            CategoryIcon = ItemCategoryIcon.Url
            m_strId = id
            m_strUrl = url
            m_strHistoryFile = historyFilePath
            Information = m_strUrl
            Details = historyFilePath
            LogFound()
        End Sub

        Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean

            Select Case exclusionCategory
                Case ExclusionType.WebCacheStrict, ExclusionType.WebCacheTemp
                    Return True
                Case Else
                    Return False
            End Select

        End Function


        Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean

            If MyBase.MatchesInternal(exclusions) Then
                Return True
            End If

            Do While exclusions.MoveNext()
                Dim excl As ExclusionInfo = DirectCast(exclusions.Current, ExclusionInfo)
                If MatchesCategory(excl.Category) Then
                    ' An exclusion spares the item if its text occurs case-insensitively in either
                    ' the database path or the URL.
                    If InStr(HistoryFilePath, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                    If InStr(Url, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                End If
            Loop

            Return False

        End Function


        Protected Overrides Function DeleteInternal() As Boolean

            If File.Exists(HistoryFilePath) Then
                Try
                    ' Failures are swallowed. The counter still increments whenever the file
                    ' existed, so a failed delete is counted too.
                    SQLiteHelper.Delete(HistoryFilePath, "moz_places", ID)
                Catch
                End Try

                Statistics.FilesRemoved += 1
            End If

        End Function

        '''#<property name="Url" type="string">Gets the url of this history item.</property>
        Public ReadOnly Property Url() As String
            Get
                Return m_strUrl
            End Get
        End Property

        '''#<property name="HistoryFilePath" type="string">Gets the path to this history item's data file.</property>
        Public ReadOnly Property HistoryFilePath() As String
            Get
                Return m_strHistoryFile
            End Get
        End Property

        '''#<property name="ID" type="string">Gets the id of this history item.</property>
        Public ReadOnly Property ID() As String
            Get
                Return m_strId
            End Get
        End Property

    End Class

    '''#<class name="FireFoxDownloadHistoryItem" category="FireFox">Represents a FireFox download history record.</class>
    Class FireFoxDownloadHistoryItem : Inherits BasicItem

        ''' <summary>
        ''' Path of the downloaded file. It is the key used to find the download record in the
        ''' history XML.
        ''' </summary>
        Private m_strDownloadedFile As String
        Private m_strDownloadHistoryFile As String


        Public Sub New(ByVal downloadedFilePath As String, ByVal downloadHistoryFilePath As String, ByVal category As ItemCategory)
            OriginalString = downloadedFilePath
            Me.Category = category
            CategoryIcon = ItemCategoryIcon.File
            m_strDownloadedFile = downloadedFilePath
            m_strDownloadHistoryFile = downloadHistoryFilePath

            ' Shows only the file name part, for example "a.zip" for "C:\d\a.zip". The full path
            ' stays in DownloadedFilePath.
            Information = Path.GetFileName(downloadedFilePath)
            Details = downloadHistoryFilePath

            LogFound()
        End Sub


        Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean

            Select Case exclusionCategory
                Case ExclusionType.WebCacheStrict, ExclusionType.WebCacheTemp
                    Return True
                Case Else
                    Return False
            End Select

        End Function


        Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean

            If MyBase.MatchesInternal(exclusions) Then
                Return True
            End If

            Do While exclusions.MoveNext()
                Dim excl As ExclusionInfo = DirectCast(exclusions.Current, ExclusionInfo)
                If MatchesCategory(excl.Category) Then
                    ' Either the history file path or the downloaded file path containing the
                    ' condition text, case-insensitively, excludes the item.
                    If InStr(DownloadHistoryFilePath, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                    If InStr(DownloadedFilePath, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                End If
            Loop

            Return False

        End Function


        ''' <summary>
        ''' Removes the download's entry from the RDF XML history: its Description element under the
        ''' root, and the matching li in the root's Seq. The document is then saved back over the
        ''' same file.
        ''' </summary>
        Protected Overrides Function DeleteInternal() As Boolean

            If File.Exists(DownloadHistoryFilePath) Then
                Dim doc As New XmlDocument()
                ' With no resolver, external DTDs or entities referenced by the file are not
                ' fetched while it loads.
                doc.XmlResolver = Nothing
                doc.Load(DownloadHistoryFilePath)

                Dim namespaceManager As New XmlNamespaceManager(doc.NameTable)
                ' Binds the "RDF" prefix used in the XPath queries to the RDF syntax namespace, so
                ' the queries work whatever prefix the file itself uses.
                namespaceManager.AddNamespace("RDF", "http://www.w3.org/1999/02/22-rdf-syntax-ns#")

                Dim descriptionList As XmlNodeList = doc.SelectNodes("/RDF:RDF/RDF:Description", namespaceManager)
                Dim seqList As XmlNodeList = doc.SelectNodes("/RDF:RDF/RDF:Seq/RDF:li", namespaceManager)

                Dim descriptionNode As XmlNode = Nothing
                Dim seqNode As XmlNode = Nothing

                Dim description As XmlNode
                Dim li As XmlNode
                For Each description In descriptionList
                    ' Attribute lookup here uses the qualified name as written, so the file must
                    ' spell the prefix "RDF". The comparison is exact and case-sensitive.
                    Dim descriptionStr As String = description.Attributes("RDF:about").Value
                    If descriptionStr = DownloadedFilePath Then
                        descriptionNode = description
                        For Each li In seqList
                            Dim seqStr As String = li.Attributes("RDF:resource").Value
                            ' The Seq entry that points back to this Description by the same
                            ' resource string is removed along with it. Only the first match of
                            ' each is taken.
                            If descriptionStr = seqStr Then
                                seqNode = li
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next

                ' Each removal is independent, so a Description without a Seq entry is still
                ' removed.
                If Not descriptionNode Is Nothing Then
                    descriptionNode.ParentNode.RemoveChild(descriptionNode)
                End If
                If Not seqNode Is Nothing Then
                    seqNode.ParentNode.RemoveChild(seqNode)
                End If

                doc.Save(DownloadHistoryFilePath)
            End If

            ' Sits outside the existence check, so the item is counted even when the history file
            ' is missing.
            Statistics.FilesRemoved += 1

        End Function


        '''#<property name="DownloadedFilePath" type="string">Gets the path to the downloaded file.</property>
        Public ReadOnly Property DownloadedFilePath() As String
            Get
                Return m_strDownloadedFile
            End Get
        End Property

        '''#<property name="DownloadHistoryFilePath" type="string">Gets the path to the file containing the download history.</property>
        Public ReadOnly Property DownloadHistoryFilePath() As String
            Get
                Return m_strDownloadHistoryFile
            End Get
        End Property


    End Class

    ''' <summary>
    ''' A download row in an SQLite database, deleted by its ID from the moz_downloads table.
    ''' </summary>
    Class FireFoxDownloadHistorySQLItem : Inherits BasicItem

        Private m_id As String
        Private m_strDownloadedFile As String
        Private m_strDownloadHistoryFile As String


        Public Sub New(ByVal id As String, ByVal target As String, ByVal source As String, ByVal downloadHistoryFilePath As String, ByVal category As ItemCategory)
            ' The target path serves as OriginalString and for exclusion matching, while the
            ' source value is what is displayed.
            OriginalString = target
            Me.Category = category
            CategoryIcon = ItemCategoryIcon.File
            m_id = id
            m_strDownloadedFile = target
            m_strDownloadHistoryFile = downloadHistoryFilePath

            Information = source
            Details = downloadHistoryFilePath

            LogFound()
        End Sub


        Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean

            Select Case exclusionCategory
                Case ExclusionType.WebCacheStrict, ExclusionType.WebCacheTemp
                    Return True
                Case Else
                    Return False
            End Select

        End Function


        Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean

            If MyBase.MatchesInternal(exclusions) Then
                Return True
            End If

            Do While exclusions.MoveNext()
                Dim excl As ExclusionInfo = DirectCast(exclusions.Current, ExclusionInfo)
                If MatchesCategory(excl.Category) Then
                    If InStr(DownloadHistoryFilePath, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                    If InStr(DownloadedFilePath, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                End If
            Loop

            Return False

        End Function


        Protected Overrides Function DeleteInternal() As Boolean
            If File.Exists(DownloadHistoryFilePath) Then
                Try
                    ' Errors are swallowed. As in the XML variant, the counter below runs whether
                    ' or not the file exists.
                    SQLiteHelper.Delete(DownloadHistoryFilePath, "moz_downloads", m_id)
                Catch
                End Try
            End If

            Statistics.FilesRemoved += 1

        End Function


        '''#<property name="DownloadedFilePath" type="string">Gets the path to the downloaded file.</property>
        Public ReadOnly Property DownloadedFilePath() As String
            Get
                Return m_strDownloadedFile
            End Get
        End Property

        '''#<property name="DownloadHistoryFilePath" type="string">Gets the path to the file containing the download history.</property>
        Public ReadOnly Property DownloadHistoryFilePath() As String
            Get
                Return m_strDownloadHistoryFile
            End Get
        End Property


    End Class

    ''' <summary>
    ''' A cookie stored as a line of a tab-separated text file. It is removed by rewriting the file
    ''' without it.
    ''' </summary>
    Class FireFoxCookieItem : Inherits BasicItem

        Private m_strLocalPath As String


        Public Sub New(ByVal cookieString As String, ByVal localFilePath As String, ByVal category As ItemCategory)
            OriginalString = cookieString
            Me.Category = category
            CategoryIcon = ItemCategoryIcon.Cookie
            m_strLocalPath = localFilePath

            Information = cookieString
            Details = localFilePath

            LogFound()
        End Sub


        Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean
            Select Case exclusionCategory
                ' Both cookie and temporary-cache exclusions apply to this item.
                Case ExclusionType.WebCookie, ExclusionType.WebCacheTemp
                    Return True
                Case Else
                    Return False
            End Select
        End Function


        Public Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean

            If MyBase.MatchesInternal(exclusions) Then
                Return True
            End If

            Do While exclusions.MoveNext()
                Dim excl As ExclusionInfo = DirectCast(exclusions.Current, ExclusionInfo)
                If MatchesCategory(excl.Category) Then
                    If InStr(LocalFilePath, excl.ConditionValue, CompareMethod.Text) > 0 Then
                        Return True
                    End If
                End If
            Loop

            Return False

        End Function

        ''' <summary>
        ''' Rewrites the cookie file, keeping blank lines and lines that begin with "#" once
        ''' trimmed. Every data line whose first tab-separated field equals Information is dropped,
        ''' so all lines sharing that first field go, not just one. The file is counted once if it
        ''' exists.
        ''' </summary>
        Protected Overrides Function DeleteInternal() As Boolean

            If IO.File.Exists(LocalFilePath) Then
                Dim line As String
                Dim trimmedLine As String
                Dim lines As New StringList()
                Dim reader As New StreamReader(LocalFilePath)
                line = reader.ReadLine()
                Do Until line Is Nothing
                    trimmedLine = line.Trim()
                    If trimmedLine.Length > 0 AndAlso Not trimmedLine.StartsWith("#") Then
                        ' The split uses the untrimmed line, so leading spaces stay part of the
                        ' first field and prevent a match.
                        Dim tokens() As String = line.Split(vbTab.ToCharArray())
                        If tokens(0) <> Information Then
                            lines.Add(line)
                        End If
                    Else
                        lines.Add(line)
                    End If
                    line = reader.ReadLine()
                Loop
                reader.Close()
                ' Truncates and rewrites the file with the kept lines, each ending in
                ' Environment.NewLine.
                Dim writer As New StreamWriter(LocalFilePath)
                Dim i As Integer
                For i = 0 To lines.Count - 1
                    writer.WriteLine(lines(i))
                Next
                writer.Close()

                Statistics.FilesRemoved += 1
            End If

        End Function


        '''#<property name="LocalFilePath" type="string">Gets the local file path of the cookie.</property>
        Public ReadOnly Property LocalFilePath() As String
            Get
                Return m_strLocalPath
            End Get
        End Property

    End Class

End Namespace
