Namespace Scanner

 ''' <summary>
 ''' Each field holds a separate instance created once, when the class is first used. Being
 ''' ReadOnly, the references never change afterwards, so code can compare against these fields for
 ''' the life of the process.
 ''' </summary>
 Friend Class ItemCategories
  ''' <summary>
  ''' No argument reaches the ItemCategory constructor, so nothing passed in tells these fields
  ''' apart; code that must distinguish categories relies on which instance it holds, that is, on
  ''' reference identity.
  ''' </summary>
  Public Shared ReadOnly Documents As ItemCategory = New ItemCategory()

  Public Shared ReadOnly RecycleBin As ItemCategory = New ItemCategory()

  ''' <summary>
  ''' Shared field initializers run in declaration order when the class is first touched, so every
  ''' field here is assigned before any other code can read one of them.
  ''' </summary>
  Public Shared ReadOnly Run As ItemCategory = New ItemCategory()
  Public Shared ReadOnly Search As ItemCategory = New ItemCategory()
  Public Shared ReadOnly Temp As ItemCategory = New ItemCategory()
  Public Shared ReadOnly WindowsTemp As ItemCategory = New ItemCategory()

  Public Shared ReadOnly StartMenuClick As ItemCategory = New ItemCategory()
  Public Shared ReadOnly StartMenuOrder As ItemCategory = New ItemCategory()

  Public Shared ReadOnly Clipboard As ItemCategory = New ItemCategory()
  Public Shared ReadOnly Paint As ItemCategory = New ItemCategory()
  Public Shared ReadOnly WordPad As ItemCategory = New ItemCategory()
  Public Shared ReadOnly MediaPlayerHistory As ItemCategory = New ItemCategory()
  Public Shared ReadOnly MediaPlayerLists As ItemCategory = New ItemCategory()
  ''' <summary>
  ''' Like every other field, each of the five InternetExplorer entries gets its own instance, so
  ''' two fields never share a reference even when their names overlap.
  ''' </summary>
  Public Shared ReadOnly InternetExplorerVisitedURLs As ItemCategory = New ItemCategory()
  Public Shared ReadOnly InternetExplorerAddressBarHistory As ItemCategory = New ItemCategory()
  Public Shared ReadOnly InternetExplorerCookies As ItemCategory = New ItemCategory()
  Public Shared ReadOnly InternetExplorerCache As ItemCategory = New ItemCategory()
  Public Shared ReadOnly InternetExplorerAutoComplete As ItemCategory = New ItemCategory()

  Public Shared ReadOnly FireFoxHistory As ItemCategory = New ItemCategory()
  Public Shared ReadOnly FireFoxCookies As ItemCategory = New ItemCategory()
  Public Shared ReadOnly FireFoxCache As ItemCategory = New ItemCategory()
  Public Shared ReadOnly FireFoxSavedForms As ItemCategory = New ItemCategory()
  Public Shared ReadOnly FireFoxPasswords As ItemCategory = New ItemCategory()
  Public Shared ReadOnly FireFoxDownloads As ItemCategory = New ItemCategory()

  ''' <summary>
  ''' A new category needs its own New ItemCategory() field; pointing it at an existing field would
  ''' make code treat both names as one category.
  ''' </summary>
  Public Shared ReadOnly ShreddedFiles As ItemCategory = New ItemCategory()
 End Class

End Namespace
