' Holds registry path constants and category fields shared by the extension and the scanner; in
' the format strings {0} is the Office version and {1} is the product name.
Option Strict On
Option Explicit On

Imports InstantCleanerPro.Scanner

Friend Class ScannerShared
    Public Const OfficeVersionsKey As String = "Software\Microsoft\Office"

    Public Const OfficeFileMRUKeyFormat As String = "Software\Microsoft\Office\{0}\{1}\File MRU"
    Public Const OfficeRecentFilesKeyFormat As String = "Software\Microsoft\Office\{0}\{1}\Recent Files"
    Public Const OfficeRecentFileListKeyFormat As String = "Software\Microsoft\Office\{0}\{1}\Recent File List"
    Public Const OfficeDataKeyFormat As String = "Software\Microsoft\Office\{0}\{1}\Data"

    ''' <summary>
    ''' OfficeExtension.Initialize sets only PowerPointItemCategory; the other three start as
    ''' Nothing.
    ''' </summary>
    Public Shared WordItemCategory As ItemCategory = Nothing
    Public Shared ExcelItemCategory As ItemCategory = Nothing
    Public Shared PowerPointItemCategory As ItemCategory = Nothing
    Public Shared OtherItemCategory As ItemCategory = Nothing
End Class
