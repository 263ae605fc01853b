Option Strict On
Option Explicit On

Imports InstantCleanerPro.Scanner

Friend Class ScannerShared
    Public Const OfficeVersionsKey As String = "Software\Microsoft\Office"

    ''' <summary>
    ''' {0} is the version subkey and {1} the product, e.g. "16.0" and "PowerPoint" give
    ''' "Software\Microsoft\Office\16.0\PowerPoint\File MRU".
    ''' </summary>
    Public Const OfficeMRUFormat1Key As String = "Software\Microsoft\Office\{0}\{1}\File MRU"
    Public Const OfficeMRUFormat2Key As String = "Software\Microsoft\Office\{0}\{1}\Recent Files"
    Public Const OfficeMRUFormat3Key As String = "Software\Microsoft\Office\{0}\{1}\Recent File List"
    Public Const OfficeMRUFormat4Key As String = "Software\Microsoft\Office\{0}\{1}\Data"

    ''' <summary>
    ''' Shared so CustomItemScanner.Scan can tell which category it was given.
    ''' </summary>
    Public Shared WordItemCategory As ItemCategory = Nothing
    Public Shared ExcelItemCategory As ItemCategory = Nothing
    Public Shared PowerPointItemCategory As ItemCategory = Nothing
    Public Shared OtherItemCategory As ItemCategory = Nothing
End Class
