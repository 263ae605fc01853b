' Registers a plug-in that, when enabled, adds one scan section holding a PowerPoint history
' category. Initialize builds the section, loads its logo from an embedded resource, and publishes
' the category in ScannerShared so that CustomItemScanner's Scan can match it. Destroy releases
' the logos and empties the section list.
Option Strict On
Option Explicit On

Imports InstantCleanerPro.Scanner
Imports InstantCleanerPro.Extensibility

Public Class OfficeExtension
    Implements IExtension

    #Region "Fields"

    Dim m_sections As New ScanSectionList
    Dim m_info As ExtensionInfo

    #End Region

    Sub Initialize(ByVal isEnabled As Boolean) Implements IExtension.Initialize

        If isEnabled Then
            Dim scanner As New CustomItemScanner

            Dim logoStream As IO.Stream = GetType(OfficeExtension).Assembly.GetManifestResourceStream("OfficePluginPowerPoint.Logo.png")
            Dim section As New ScanSection("Microsoft &Office History")
            section.Logo = System.Drawing.Image.FromStream(logoStream)

            ' This must be stored before any scan runs, because Scan compares incoming categories
            ' against this shared field; the same scanner instance backs the category.
            ScannerShared.PowerPointItemCategory = New ItemCategory("&PowerPoint", "cbOfficePp", scanner)
            section.Categories.Add(ScannerShared.PowerPointItemCategory)

            m_sections.Add(section)
        End If
    End Sub

    Sub Destroy() Implements IExtension.Destroy

        ' If Initialize ran with isEnabled False, the list is empty and nothing is disposed.
        For Each section As ScanSection In Me.Sections
            section.Logo.Dispose()
            section.Logo = Nothing
        Next

        Me.Sections.Clear()
    End Sub

    ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "Microsoft Office PowerPoint History"
        End Get
    End Property

    ReadOnly Property Version() As Version Implements IExtension.Version
        Get
            Return New Version(1, 0, 0, 0)
        End Get
    End Property

    ReadOnly Property Sections() As ScanSectionList Implements IExtension.Sections
        Get
            Return m_sections
        End Get
    End Property

    ''' <summary>
    ''' The value is only stored and returned here; nothing in this class reads it.
    ''' </summary>
    Property Info() As ExtensionInfo Implements IExtension.Info
        Get
            Return m_info
        End Get
        Set(ByVal Value As ExtensionInfo)
            m_info = Value
        End Set
    End Property

End Class
