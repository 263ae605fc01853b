' When enabled, registers one scan section holding a single Yahoo category, with a logo loaded
' from an embedded resource. Initialize must run before any scan, because it sets the shared
' category that CustomItemScanner.Scan checks against. Destroy releases each section's logo and
' empties the list.
Imports InstantCleanerPro.Extensibility
Imports System.Drawing
Imports InstantCleanerPro.Scanner

Public Class ToolbarsExtension
    Implements IExtension

    Private m_sections As New ScanSectionList()
    Private m_info As ExtensionInfo

    Public Sub Initialize(ByVal isEnabled As Boolean) Implements IExtension.Initialize
        If isEnabled Then
            Dim scanner As New CustomItemScanner()
            Dim logoStream As IO.Stream = GetType(ToolbarsExtension).Assembly.GetManifestResourceStream("ToolbarsPluginYahoo.Logo.png")
            Dim section As ScanSection = New ScanSection("&Toolbar History")
            section.Logo = Bitmap.FromStream(logoStream)

            ' The same instance is stored in the shared field and added to the section, so the
            ' scanner's Check2 compares against exactly this object, and the category is given the
            ' scanner that serves it.
            ScannerShared.YahooItemCategory = New ItemCategory("&Yahoo Toolbar", "cbYah", scanner, True)

            section.Categories.Add(ScannerShared.YahooItemCategory)

            m_sections.Add(section)
        End If
    End Sub

    Public Sub Destroy() Implements IExtension.Destroy
        Dim section As ScanSection
        ' If Initialize ran with isEnabled False, the list is empty and this loop does nothing.
        For Each section In Sections
            section.Logo.Dispose()
            section.Logo = Nothing
        Next
        Sections.Clear()
    End Sub

    Public ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "Yahoo Toolbar History"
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
