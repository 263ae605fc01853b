Namespace Scanner
   ''' <summary>
   ''' One scan category (one check box of the scan page). Categories are compared by reference.
   ''' </summary>
   Public Class ItemCategory
      Private m_strText As String
      Private m_strName As String
      Private m_scanner As ItemScanner
      Private m_bShowInConsole As Boolean = True

      Public Sub New()
      End Sub

      ''' <param name="text">check box caption, with its mnemonic, e.g. "&amp;PowerPoint"</param>
      ''' <param name="name">check box Name, e.g. "cbOfficePp"</param>
      Public Sub New(ByVal text As String, ByVal name As String, ByVal scanner As ItemScanner)
         m_strText = text
         m_strName = name
         m_scanner = scanner
      End Sub

      ''' <param name="showInConsole">ShowInConsole, as the toolbar plug-ins note it.</param>
      Public Sub New(ByVal text As String, ByVal name As String, ByVal scanner As ItemScanner, ByVal showInConsole As Boolean)
         Me.New(text, name, scanner)
         m_bShowInConsole = showInConsole
      End Sub

      Public ReadOnly Property Text() As String
         Get
            Return m_strText
         End Get
      End Property

      Public ReadOnly Property Name() As String
         Get
            Return m_strName
         End Get
      End Property

      ''' <summary>
      ''' Nothing for the built-in categories, which ItemHelper scans.
      ''' </summary>
      Public ReadOnly Property Scanner() As ItemScanner
         Get
            Return m_scanner
         End Get
      End Property

      ''' <summary>
      ''' The 4-argument constructor's flag (True otherwise).
      ''' </summary>
      Public ReadOnly Property ShowInConsole() As Boolean
         Get
            Return m_bShowInConsole
         End Get
      End Property

      ''' <summary>
      ''' True for the built-in Internet Explorer and FireFox categories.
      ''' </summary>
      Public ReadOnly Property AffectsInternetBrowsers() As Boolean
         Get
            Return Check(Me, ItemCategories.FireFoxCache, ItemCategories.FireFoxCookies, ItemCategories.FireFoxDownloads, _
               ItemCategories.FireFoxHistory, ItemCategories.FireFoxPasswords, ItemCategories.FireFoxSavedForms, _
               ItemCategories.InternetExplorerAddressBarHistory, ItemCategories.InternetExplorerAutoComplete, _
               ItemCategories.InternetExplorerCache, ItemCategories.InternetExplorerCookies, ItemCategories.InternetExplorerVisitedURLs)
         End Get
      End Property

      ''' <summary>
      ''' True if category is one of categories; a Nothing category matches nothing.
      ''' </summary>
      Public Shared Function Check(ByVal category As ItemCategory, ByVal ParamArray categories As ItemCategory()) As Boolean
         Return category IsNot Nothing AndAlso categories IsNot Nothing AndAlso Array.IndexOf(categories, category) >= 0
      End Function

      Public Function Check2(ByVal ParamArray categories As ItemCategory()) As Boolean
         Return Check(Me, categories)
      End Function
   End Class
End Namespace
