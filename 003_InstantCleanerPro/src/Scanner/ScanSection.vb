Imports System.Collections.Generic

Namespace Scanner
   ''' <summary>
   ''' A group of categories shown under one logo on the scan page, e.g. "&amp;Toolbar History".
   ''' </summary>
   Public Class ScanSection
      Private m_strName As String
      Private m_categories As New List(Of ItemCategory)

      Public Sub New(ByVal name As String)
         m_strName = name
      End Sub

      Public ReadOnly Property Name() As String
         Get
            Return m_strName
         End Get
      End Property

      Public Property Logo As Image

      Public ReadOnly Property Categories() As List(Of ItemCategory)
         Get
            Return m_categories
         End Get
      End Property
   End Class

   Public Class ScanSectionList
      Inherits List(Of ScanSection)
   End Class
End Namespace
