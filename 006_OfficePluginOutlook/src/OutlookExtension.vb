' Finds Outlook "Deleted Items" folders that hold messages and offers them to the
' InstantCleanerPro host as removable history items. OfficeExtension.Initialize builds one scan
' section with an Outlook category bound to a CustomItemScanner, and stores that category in
' ScannerShared so the scanner and items can refer to it. When the host scans that category,
' ScanOffice opens Outlook's MAPI namespace and walks every folder recursively, wrapping each
' match in an OutlookHistoryItem. Deleting such an item removes the folder's messages from last to
' first. The shared category is Nothing until Initialize runs with isEnabled True.
Imports System
Imports System.IO
Imports InstantCleanerPro.Extensibility
Imports InstantCleanerPro.Scanner
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Class ScannerShared
    ''' <summary>
    ''' Assigned once by OfficeExtension.Initialize; CustomItemScanner compares against it and every
    ''' OutlookHistoryItem it creates is given it as its category.
    ''' </summary>
    Public Shared OutlookItemCategory As ItemCategory = Nothing
End Class

Class OutlookHistoryItem
    Inherits BasicItem

    Private m_innerFolder As Outlook.MAPIFolder

    Public Sub New( _
        ByVal folder As Outlook.MAPIFolder, _
        ByVal parent As Outlook.MAPIFolder, _
        ByVal category As ItemCategory)

        MyBase.OriginalString = String.Empty

        Dim messageCount As Integer = folder.Items.Count

        ' Parent is the outermost ancestor reached by WalkOutlookFolders, so a nested folder shows
        ' as "Ancestor: Deleted Items" while a folder with no distinct ancestor shows only its own
        ' name.
        If parent Is Nothing OrElse parent Is folder Then
            MyBase.Information = folder.Name
        Else
            MyBase.Information = String.Format("{0}: {1}", parent.Name, folder.Name)
        End If
        ' The word form follows the count, e.g. 1 gives "1 message" and 12 gives "12 messages".
        MyBase.Details = String.Format( _
            "{0} {1}", messageCount, IIf(messageCount = 1, "message", "messages"))

        m_innerFolder = folder
        MyBase.Size = -1
        MyBase.Category = category
        MyBase.CategoryIcon = ItemCategoryIcon.Single
        MyBase.LogFound()
    End Sub

    Public Overloads Overrides Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean
        Return exclusionCategory = ExclusionType.History
    End Function

    Public Overloads Overrides Function Matches(ByVal exclusions As System.Collections.IEnumerator) As Boolean
        Return MyBase.MatchesInternal(exclusions)
    End Function

    Protected Overrides Function DeleteInternal() As Boolean
        Return DeleteItem()
    End Function

    Private Function DeleteItem() As Boolean
        Try
            Dim index As Integer
            ' Outlook item indexes start at 1; removing from the highest index down keeps the
            ' remaining indexes valid, whereas counting up would shift items and skip every other
            ' one.
            For index = m_innerFolder.Items.Count To 1 Step -1
                m_innerFolder.Items.Remove(index)
            Next
            ' Counted once per emptied folder, not once per message.
            InstantCleanerPro.Statistics.FilesRemoved += 1
        Catch
        End Try
    End Function

    Private Shared s_askedConfirmation As Boolean = False
    Private Shared s_cancelOperation As Boolean = False
End Class

'Extension class, do not rename!
Public Class OfficeExtension
    Implements InstantCleanerPro.Extensibility.IExtension

    Private m_sections As New ScanSectionList()
    Private m_info As ExtensionInfo

    Public Sub Initialize(ByVal isEnabled As Boolean) Implements IExtension.Initialize
        If isEnabled Then
            Dim scanner As New CustomItemScanner()
            Dim section As ScanSection
            ' The logo is read from a resource embedded in this assembly under this exact name.
            Dim logoStream As Stream = _
                GetType(OfficeExtension).Assembly.GetManifestResourceStream("OfficePluginOutlook.Logo.png")

            section = New ScanSection("Microsoft &Office History")
            section.Logo = Image.FromStream(logoStream)

            ' Kept in ScannerShared so CustomItemScanner.Scan can recognise this category when the
            ' host asks it to scan.
            ScannerShared.OutlookItemCategory = New ItemCategory("O&utlook", "cbOfficeOutl", scanner)
            section.Categories.Add(ScannerShared.OutlookItemCategory)

            m_sections.Add(section)
        End If
    End Sub

    Public Sub Destroy() Implements IExtension.Destroy
        ' Only sections added by an enabled Initialize exist here, so a disabled extension has
        ' nothing to dispose.
        For Each section As ScanSection In Sections
            section.Logo.Dispose()
            section.Logo = Nothing
        Next
        Sections.Clear()
    End Sub

    Public ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "Microsoft Office Outlook History"
        End Get
    End Property

    Public ReadOnly Property Version() As System.Version Implements IExtension.Version
        Get
            Return New System.Version(1, 1, 0, 0)
        End Get
    End Property

    Public ReadOnly Property Sections() As ScanSectionList Implements IExtension.Sections
        Get
            Return m_sections
        End Get
    End Property

    Public Property Info() As ExtensionInfo Implements IExtension.Info
        Get
            Return m_info
        End Get
        Set(ByVal Value As ExtensionInfo)
            m_info = Value
        End Set
    End Property
End Class

''' <summary>Contains ScanOffice method, which scans for History items and adds them to the specified List.</summary>
Class CustomItemScanner
    Inherits ItemScanner

    Public Overrides Sub Scan(ByVal list As BasicItemList, ByVal category As ItemCategory)
        ' Any other category passed to this scanner is ignored.
        If category.Check2(ScannerShared.OutlookItemCategory) Then
            ScanOffice(list, category)
        End If
    End Sub

    Private Sub WalkOutlookFolders(ByVal list As BasicItemList, ByVal folders As Outlook.Folders)
        Dim folder As Outlook.MAPIFolder
        For Each folder In folders
            Dim parentFolder As Outlook.MAPIFolder = folder
            ' Follows Parent links until the current object's Parent is Nothing or reading Parent
            ' throws; whatever object was reached becomes the item's parent for its display name.
            Do
                Try
                    parentFolder = parentFolder.Parent
                Catch
                    Exit Do
                End Try
            Loop Until parentFolder.Parent Is Nothing

            ' The name comparison ignores case, and empty folders are skipped so only folders with
            ' something to delete are listed.
            If folder.Items.Count > 0 AndAlso String.Compare("DELETED ITEMS", folder.Name, True) = 0 Then
                list.Add(New OutlookHistoryItem(folder, parentFolder, ScannerShared.OutlookItemCategory))
                InstantCleanerPro.Statistics.FilesDetected += 1
            End If

            ' Subfolders are walked whether or not the current folder matched, so matches at any
            ' depth are found.
            WalkOutlookFolders(list, folder.Folders)
        Next
    End Sub

    Private Sub ScanOffice(ByVal list As BasicItemList, ByVal category As ItemCategory)
        ' Any failure while starting Outlook or walking folders ends the scan silently, keeping
        ' items already added to the list.
        Try
            Dim outlookApp As New Outlook.Application
            outlookApp.Session.Logoff()
            Dim outlookNs As Outlook.NameSpace = outlookApp.GetNamespace("MAPI")
            WalkOutlookFolders(list, outlookNs.Folders)
        Catch
        End Try
    End Sub
End Class
