' Defines two scan-result items for Internet Explorer data: saved credentials kept in Protected
' Storage, and the browsing history as a whole. Each constructor fills the display fields
' inherited from BasicItem and then calls LogFound. Exclusion matching is handed to the base
' class. When the item is deleted, DeleteInternal removes the data: a credential by deleting the
' two PStore entries keyed on its resource name, the history by asking a COM history store to
' clear itself.
Namespace Scanner

#Region "Passwords"

#Region "Classes: InternetExplorerPasswordItem"

 Friend Class InternetExplorerPasswordItem
  Inherits BasicItem

#Region "Constructors: InternetExplorerPasswordItem"

  ''' <summary>
  ''' Overload for entries without a password; it passes Nothing, so Details shows only the
  ''' username.
  ''' </summary>
  Public Sub New(ByVal resourceName As String, ByVal username As String, ByVal timeInserted As Date, ByVal category As ItemCategory)
   Me.New(resourceName, username, Nothing, timeInserted, category)
  End Sub

  Public Sub New(ByVal resourceName As String, ByVal username As String, ByVal password As String, ByVal timeInserted As Date, ByVal category As ItemCategory)
   ' OriginalString and m_strResource both keep the resource name, and DeleteInternal later builds
   ' the PStore entry names from it.
   OriginalString = resourceName
   Me.Category = category
   CategoryIcon = ItemCategoryIcon.Internet_Password
   m_strResource = resourceName
   m_strUsername = username
   m_strPassword = password
   m_dtTimeInserted = timeInserted
   MyBase.Information = m_strResource
   ' A null or empty password leaves Details as the bare username; otherwise both appear, for
   ' example "Username: bob Password: x1".
   If password Is Nothing OrElse password.Length = 0 Then
    MyBase.Details = username
   Else
    MyBase.Details = String.Format("Username: {0} Password: {1}", username, password)
   End If
   ' LogFound runs last, after Information and Details are set.
   MyBase.LogFound()
  End Sub

#End Region

#Region "Properties: InternetExplorerPasswordItem"

  Public ReadOnly Property Resource() As String
   Get
    Return m_strResource
   End Get
  End Property

  Public ReadOnly Property Username() As String
   Get
    Return m_strUsername
   End Get
  End Property

  Public ReadOnly Property Password() As String
   Get
    Return m_strPassword
   End Get
  End Property

  Public ReadOnly Property TimeInserted() As Date
   Get
    Return m_dtTimeInserted
   End Get
  End Property

#End Region

#Region "Methods: Scanning"

  ''' <summary>
  ''' Both the Internet Explorer and the Search exclusion categories apply to credential entries.
  ''' </summary>
  Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean
   Return (exclusionCategory = ExclusionType.InternetExplorer OrElse exclusionCategory = ExclusionType.Search)
  End Function

  Public Overrides Function Matches(ByVal exclusions As IEnumerator) As Boolean
   Return MyBase.MatchesInternal(exclusions)
  End Function

#End Region

#Region "Methods: Deleting"

  Protected Overrides Function DeleteInternal() As Boolean
   ' Each call creates its own ProtectStore, so no store state is kept between deletions.
   Dim ps As New PStore.ProtectStore()
   ' The same resource name addresses two PStore entries, told apart by the ":StringData" and
   ' ":StringIndex" suffixes.
   ps.DeleteItem(Constants.InternetExplorerPStoreGuid, Resource & ":StringData")
   ps.DeleteItem(Constants.InternetExplorerPStoreGuid, Resource & ":StringIndex")
   ' Both deletions together count as a single removed registry entry.
   Statistics.RegistryEntriesRemoved += 1
  End Function

#End Region

#Region "Fields: InternetExplorerPasswordItem"

  Private m_strResource As String
  Private m_strUsername As String
  Private m_strPassword As String
  Private m_dtTimeInserted As Date

#End Region
 End Class

#End Region

#End Region

#Region "History"

#Region "Classes: InternetExplorerHistoryItem"

 Friend Class InternetExplorerHistoryItem
  Inherits BasicItem

#Region "Constructors: InternetExplorerHistoryItem"
  ''' <summary>
  ''' No resource or OriginalString is stored, because the item stands for the entire history rather
  ''' than single URLs.
  ''' </summary>
  Public Sub New(ByVal category As ItemCategory)
   Me.Category = category
   CategoryIcon = ItemCategoryIcon.Internet_History
   MyBase.Information = "Internet Explorer History"
   MyBase.LogFound()
  End Sub
#End Region

#Region "Methods: Scanning"
  ''' <summary>
  ''' Same exclusion categories as the credential item.
  ''' </summary>
  Public Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean
   Return (exclusionCategory = ExclusionType.InternetExplorer OrElse exclusionCategory = ExclusionType.Search)
  End Function
  Public Overrides Function Matches(ByVal exclusions As IEnumerator) As Boolean
   Return MyBase.MatchesInternal(exclusions)
  End Function
#End Region

#Region "Methods: Deleting"
  Protected Overrides Function DeleteInternal() As Boolean
   Try
    Dim history As NativeMethods.IUrlHistoryStg2

    ' The CLSID is resolved to a COM type, instantiated, and cast to IUrlHistoryStg2. With
    ' throwOnError set to True, a type that cannot be loaded raises an exception.
    Dim id As Guid = New Guid("3C374A40-BAE4-11CF-BF7D-00AA006946EE")
    Dim t As Type = Type.GetTypeFromCLSID(id, True)
    history = CType(Activator.CreateInstance(t), NativeMethods.IUrlHistoryStg2)

    ' If the COM object cannot be created or cast, or ClearHistory fails, the empty Catch swallows
    ' the error and the counter below is not raised.
    history.ClearHistory()
    ' The whole history clear counts as one removed file, however many entries it held.
    Statistics.FilesRemoved += 1
   Catch
   End Try
  End Function
#End Region

 End Class

#End Region

#End Region

End Namespace
