' Holds the registry location of the search-box history and the category object shared by
' extension, scanner and items.
Imports InstantCleanerPro.Scanner

Friend Class ScannerShared

    Public Shared WindowsLiveItemCategory As ItemCategory = Nothing

    ' Windows Live Search Box
    Public Const MsnSearchBoxKey As String = "Software\Microsoft\MSN Apps\SearchBox"
    Public Const MsnSearchBoxEntry As String = "History"
End Class
