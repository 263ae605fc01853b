' Holds the Google category, which is assigned at extension start-up, and the history file path
' before environment variables are expanded.
Imports InstantCleanerPro.Scanner

Friend Class ScannerShared

    'Google Toolbar History
    Public Shared GoogleItemCategory As InstantCleanerPro.Scanner.ItemCategory = Nothing
    Public Const GoogleHistoryPath As String = "%AppData%\Google\Local Search History\google%2Eweb.w"

End Class
