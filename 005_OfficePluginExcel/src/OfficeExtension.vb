' Adds an Excel history section to the extensibility host. When enabled, Initialize loads an
' embedded logo and builds one section with a single Excel category backed by a CustomItemScanner.
' It also publishes that category through ScannerShared.ExcelItemCategory, which the scanner's
' Scan method compares against. Destroy disposes each logo and empties the section list.
Imports System.IO
Imports System.Drawing
Imports InstantCleanerPro.Extensibility
Imports InstantCleanerPro.Scanner

Public Class OfficeExtension
    Implements IExtension

    Private m_sections As New ScanSectionList

    Private m_info As ExtensionInfo

    Public Sub Initialize(ByVal isEnabled As Boolean) Implements IExtension.Initialize
        If isEnabled Then
            Dim scanner As New CustomItemScanner

            Dim section As ScanSection
            Dim stream As Stream

            stream = GetType(OfficeExtension).Assembly.GetManifestResourceStream("OfficePluginExcel.Logo.png")
            section = New ScanSection("Microsoft &Office History")
            section.Logo = Image.FromStream(stream)

            ' This shared field must be set before any scan, because CustomItemScanner compares
            ' incoming categories against it; the Word, PowerPoint and other fields stay unset
            ' here.
            ScannerShared.ExcelItemCategory = New ItemCategory("&Excel", "cbOfficeExc", scanner)
            section.Categories.Add(ScannerShared.ExcelItemCategory)

            m_sections.Add(section)
        End If
    End Sub

    Public Sub Destroy() Implements IExtension.Destroy
        ' If Initialize ran with isEnabled false, the list is empty and nothing is disposed.
        For Each section As ScanSection In Sections
            section.Logo.Dispose()
            section.Logo = Nothing
        Next

        Sections.Clear()
    End Sub

    Public ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "Microsoft Office Excel History"
        End Get
    End Property

    Public ReadOnly Property Version() As System.Version Implements IExtension.Version
        Get
            Return New System.Version(1, 0, 0, 0)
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
