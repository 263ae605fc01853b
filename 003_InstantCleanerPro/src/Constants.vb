''' <summary>
''' Collects the fixed registry key paths, file and folder names, string prefixes, identifiers and
''' numeric values the cleaner refers to, grouped under headings for the areas that use them. Every
''' member is shared or constant, so callers read it through the class name without an instance;
''' ExtensionSupport.FindExtensions, for example, joins ExtensionsDirectory to the application
''' directory.
''' </summary>
Friend Class Constants
	'Browsers
	Public Shared BasePStoreProviderGuid As Guid = _
		New Guid("{8a078c30-3755-11d0-a0bd-00aa0061426a}")
	''' <summary>
	''' Held as a String Const, unlike the shared Guid field above, because a Visual Basic Const
	''' cannot be of type Guid.
	''' </summary>
	Public Const InternetExplorerPStoreGuid As String _
	  = "{E161255A-37C3-11D2-BCAA-00C04FD929DB}"
	Public Const PST_CF_NONE As Integer = 1
	Public Const PST_PF_NEVER_SHOW As Integer = 2
   ''' <summary>
   ''' Both suffixes begin with a space so they can follow a count directly, giving text such as "1
   ''' item" or "3 items".
   ''' </summary>
   Public Const RecycledItem As String = " item"
   Public Const RecycledItems As String = " items"
   Public Const CookieStringPrefix As String = "Cookie:"
   Public Const UrlStringPrefix As String = "Visited:"

	'ShellExt
   Public Const DocumentHistoryRegKey As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\RecentDocs"

	'ClsClean
   Public Const RunMRURegKey As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\RunMRU"
   ''' <summary>
   ''' The registry paths here carry no hive name, so they must be opened beneath a hive root;
   ''' Helper.OpenRegistryKey would treat the text before the first backslash ("Software") as the
   ''' hive and throw.
   ''' </summary>
   Public Const SearchAssistRegKey As String = "Software\Microsoft\Search Assistant\ACMru\5603"
   Public Const SearchWin98DocRegKey As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\Doc Find Spec MRU"
   Public Const SearchWin98CompRegKey As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\FindComputerMRU"
   ''' <summary>
   ''' Written with %WinDir% environment-variable syntax, so the text has to be expanded before it
   ''' can be used as a file system path.
   ''' </summary>
   Public Const WinTempPath As String = "%WinDir%\Temp"

   'Program Execution History
   Public Const StartMenuClickHistoryRegKey As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\UserAssist\{75048700-EF1F-11D0-9888-006097DEACF9}\Count"
   Public Const StartMenuItemsOrderRegKey As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\UserAssist\{5E6AB780-7743-11CF-A12B-00AA004AE837}\Count"

   'MRUCollection
   Public Const NamedCollectionRegValPrefix As String = "File"
   Public Const PaintFileList As String = "Software\Microsoft\Windows\CurrentVersion\Applets\Paint\Recent File List"
   Public Const WordPadFileList As String = "Software\Microsoft\Windows\CurrentVersion\Applets\Wordpad\Recent File List"
   Public Const MediaPlayerFileList As String = "Software\Microsoft\MediaPlayer\Player\RecentFileList"
   Public Const MediaPlayerUrlList As String = "Software\Microsoft\MediaPlayer\Player\RecentURLList"
   ''' <summary>
   ''' Relative folder paths with no drive or root, meant to be joined to an application data
   ''' folder.
   ''' </summary>
   Public Const MediaPlayerLocalAppDataFormat As String = "Microsoft\Media Player"
   Public Const MediaPlayerCommonAppDataFormat As String = "Microsoft\Media Index"

   'UrlCollection
   Public Const UrlCollectionRegValPrefix As String = "url"
   Public Const InternetExplorerTypedUrlRegKey As String = "Software\Microsoft\Internet Explorer\TypedURLs"
   Public Const InternetExplorerStorage1RegKey As String = "Software\Microsoft\Internet Explorer\IntelliForms\Storage1"
	Public Const InternetExplorerStorage2RegKey As String = "Software\Microsoft\Internet Explorer\IntelliForms\Storage2"
	Public Const InternetExplorerStorage2Guid As String = "abe2869f-9b47-4cd9-a358-c22904dba7f7"
   'Additional IE history entries
   Public Const WinInetPrefix As String = "Microsoft_WinInet_"

   'FireFox
   Public Const FireFoxSavedFormHistory As String = "Saved Form History"
   ''' <summary>
   ''' Also relative to an application data root; the file names that follow include both the older
   ''' text, .rdf and .dat files and their .sqlite counterparts.
   ''' </summary>
   Public Const FireFoxDirFormat As String = "Mozilla\Firefox\Profiles"
   Public Const FireFoxCookieFile As String = "cookies.txt"
   Public Const FireFoxDownloadsFile As String = "downloads.rdf"
   Public Const FireFoxFormHistoryFile As String = "formhistory.dat"
   Public Const FireFoxHistoryFile As String = "history.dat"
   Public Const FireFoxCacheDirectory As String = "Cache"
   Public Const FireFoxSignOnsFile1 As String = "signons.txt"
	Public Const FireFoxSignOnsFile2 As String = "signons2.txt"
	Public Const FireFoxSignOnsFile3 As String = "signons3.txt"
	Public Const FireFoxSignOnsFile4 As String = "signons4.txt"
	Public Const FireFoxCookieSQLFile As String = "cookies.sqlite"
	Public Const FireFoxDownloadsSQLFile As String = "downloads.sqlite"
	Public Const FireFoxFormHistorySQLFile As String = "formhistory.sqlite"
	Public Const FireFoxHistorySQLFile As String = "places.sqlite"

	'Activation Info
	Public Const InstallationDateXorValue As Byte = &HAF

   ''' <summary>
   ''' The two hotkey identifiers differ, so each registration has its own number.
   ''' </summary>
   Public Const RecycleBinHotkeyId As Integer = &H1001
	Public Const GlobalHotkeyId As Integer = &H1002

	'ShellCleaner
	Public Const QueueRegKey As String = "Software\InstantCleaner Pro\Queue"
	Public Const ShredRecycleBin As String = "::{645FF040-5081-101B-9F08-00AA002F954E}"
	''' <summary>
	''' Folder under Settings.ApplicationDirectory that FindExtensions searches for *.DLL extension
	''' assemblies.
	''' </summary>
	Public Const ExtensionsDirectory As String = "Extensions"
End Class
