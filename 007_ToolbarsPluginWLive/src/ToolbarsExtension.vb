' Plugs one "Toolbar History" scan section into the host through IExtension. Initialize builds the
' section, loads its embedded logo and creates the Windows Live category bound to a
' CustomItemScanner, storing that category in ScannerShared so scanning can recognise it. Destroy
' disposes each section's logo and empties the list. When Initialize gets False, Sections stays
' empty and no category is created.
Imports InstantCleanerPro.Scanner
Imports System.Drawing
Imports InstantCleanerPro.Extensibility

Public Class ToolbarsExtension
    Implements IExtension

    Dim m_sections As New ScanSectionList
    Private m_info As ExtensionInfo

    Public Sub Initialize(ByVal isEnabled As Boolean) Implements IExtension.Initialize
        If isEnabled Then
            Dim itemScanner As New CustomItemScanner
            ' The resource name must match the embedded logo's manifest name; a wrong name returns
            ' Nothing, leaving no image for FromStream to load.
            Dim logoStream As IO.Stream = GetType(ToolbarsExtension).Assembly.GetManifestResourceStream("ToolbarsPluginWLive.Logo.png")
            Dim section As New ScanSection("&Toolbar History")
            section.Logo = Bitmap.FromStream(logoStream)

            ' 28/04/06: [M] ShowInConsole=False  -Make section appear grayed-out in main window
            ScannerShared.WindowsLiveItemCategory = New ItemCategory("&Windows Live Toolbar", "cbLive", itemScanner, False)
            ' CustomItemScanner.Scan compares against this very instance, so it has to be assigned
            ' before any scan runs.
            section.Categories.Add(ScannerShared.WindowsLiveItemCategory)
            m_sections.Add(section)
        End If
    End Sub

    Public Sub Destroy() Implements IExtension.Destroy
        Dim section As ScanSection
        For Each section In Sections
            ' Every section here got a logo in Initialize, so no Nothing check is made before
            ' disposing the bitmap this extension created.
            section.Logo.Dispose()
            section.Logo = Nothing
        Next
        Sections.Clear()
    End Sub

    Public ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "Windows Live Toolbar History"
        End Get
    End Property

    Public ReadOnly Property Version() As System.Version Implements IExtension.Version
        Get
            Return New System.Version(1, 0, 0, 1)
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
