Imports System.Drawing
Imports InstantCleanerPro.Extensibility
Imports InstantCleanerPro.Scanner

Public Class ToolbarsExtension
    Implements IExtension

    Private m_sections As New ScanSectionList
    Private m_info As ExtensionInfo

#Region "Initialize/Destroy"
    ''' <summary>
    ''' When disabled, Sections stays empty, so Destroy has nothing to dispose.
    ''' </summary>
    Public Sub Initialize(ByVal isEnabled As Boolean) Implements IExtension.Initialize
        'Only initialize if the extension is enabled
        If isEnabled Then
            'Create a new item scanner
            Dim scanner As New CustomItemScanner

            'Create a new scan section
            Dim section As ScanSection

            'Load logo from manifest resources
            Dim logo As IO.Stream = GetType(ToolbarsExtension).Assembly.GetManifestResourceStream("ToolbarsPluginGoogle.Logo.png")

            'Create a new scan section
            section = New ScanSection("&Toolbar History")
            ' Image.FromStream needs the stream kept open for the life of the image, so it is not
            ' closed here. Destroy disposes the image instead.
            section.Logo = Image.FromStream(logo)

            ' The scanner and every GoogleItem use this shared instance, so it must be set before
            ' any scan runs. It stays Nothing while the extension is disabled.
            ScannerShared.GoogleItemCategory = New ItemCategory("&Google Toolbar", "cbToolbarGoogle", scanner, False)

            section.Categories.Add(ScannerShared.GoogleItemCategory)

            'Add section to list
            m_sections.Add(section)
        End If
    End Sub

    Public Sub Destroy() Implements IExtension.Destroy
        'Destroy loaded images in all scan sections
        Dim section As ScanSection

        ' Every section added in Initialize has a Logo, so Dispose never meets Nothing here.
        For Each section In Sections
            section.Logo.Dispose()
            section.Logo = Nothing
        Next

        'Clear sections list
        Sections.Clear()
    End Sub
#End Region

#Region "Extension info"
    Public ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "Google Toolbar History"
        End Get
    End Property

    Public ReadOnly Property Version() As System.Version Implements IExtension.Version
        Get
            Return New System.Version(1, 0, 0, 1)
        End Get
    End Property
#End Region

    'Lists scan sections 
    Public ReadOnly Property Sections() As ScanSectionList Implements IExtension.Sections
        Get
            Return m_sections
        End Get
    End Property

    'Extension info
    Public Property Info() As ExtensionInfo Implements IExtension.Info
        Get
            Return Me.m_info
        End Get
        Set(ByVal Value As ExtensionInfo)
            Me.m_info = Value
        End Set
    End Property

End Class
