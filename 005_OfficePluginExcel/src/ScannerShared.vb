' Holds the registry path templates and category slots shared by the extension and its scanner.
Imports System.IO
Imports System.Collections.Generic
Imports InstantCleanerPro.Scanner

Friend Class ScannerShared

    Public Const OfficeVersionsKey As String = "Software\Microsoft\Office"
    ''' <summary>
    ''' Each format takes the Office version in {0} and the product name in {1}, and the scanner
    ''' opens the result under Registry.CurrentUser.
    ''' </summary>
    Public Const OfficeFileMRUKeyFormat As String = "Software\Microsoft\Office\{0}\{1}\File MRU"
    Public Const OfficeRecentFilesKeyFormat As String = "Software\Microsoft\Office\{0}\{1}\Recent Files"
    Public Const OfficeRecentFileListKeyFormat As String = "Software\Microsoft\Office\{0}\{1}\Recent File List"
    Public Const OfficeDataKeyFormat As String = "Software\Microsoft\Office\{0}\{1}\Data"

    ''' <summary>
    ''' These stay Nothing until an extension assigns a category; the shown extension fills only
    ''' ExcelItemCategory.
    ''' </summary>
    Public Shared WordItemCategory As ItemCategory = Nothing
    Public Shared ExcelItemCategory As ItemCategory = Nothing
    Public Shared PowerPointItemCategory As ItemCategory = Nothing
    Public Shared OtherItemCategory As ItemCategory = Nothing

End Class
