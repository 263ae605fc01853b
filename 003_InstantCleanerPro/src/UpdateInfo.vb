Imports System.Collections.Generic
Imports System.Xml
Imports InstantCleanerPro.Extensibility

''' <summary>
''' One element of the update feed's /updates root: &lt;program&gt; (a major update, its installer)
''' or &lt;extension&gt; (a new DLL of the installed plug-in of that name), each with name and
''' version attributes and a &lt;file&gt; child holding each file's URL.
''' </summary>
Friend Class UpdateInfo
   Public ReadOnly Property Name As String
   Public ReadOnly Property Version As System.Version
   Public ReadOnly Property Files As New StringList
   ''' <summary>Where each of Files was downloaded to (filled by the download).</summary>
   Public ReadOnly Property LocalFiles As String()
   Public ReadOnly Property IsMajorUpdate As Boolean
   Public ReadOnly Property IsExtension As Boolean
   ''' <summary>True when Version is newer than the installed program or plug-in.</summary>
   Public ReadOnly Property IsNewer As Boolean
   ''' <summary>For a plug-in update, the installed IExtension it replaces.</summary>
   Public Property Tag As Object
   Public Property Selected As Boolean

   Public Sub New(ByVal node As XmlNode)
      Name = node.Attributes("name").Value
      Version = New System.Version(node.Attributes("version").Value)
      For Each file As XmlNode In node.SelectNodes("file")
         Files.Add(file.InnerText.Trim())
      Next
      LocalFiles = New String(Files.Count - 1) {}

      Select Case node.Name
         Case "program"
            IsMajorUpdate = True
            IsNewer = Version > GetType(UpdateInfo).Assembly.GetName().Version
         Case "extension"
            IsExtension = True
            For Each ext As IExtension In ExtensionSupport.Extensions
               If ext.Name = Name Then Tag = ext
            Next
            IsNewer = Tag IsNot Nothing AndAlso Version > CType(Tag, IExtension).Version
      End Select
   End Sub

   ''' <summary>The downloaded installer of a major update.</summary>
   Public ReadOnly Property LocalFile As String
      Get
         Return LocalFiles(0)
      End Get
   End Property

   Public Overrides Function ToString() As String
      Return Name & " " & Version.ToString()
   End Function
End Class

''' <summary>
''' The entries of the update feed, and the error of the check or download (Nothing on success).
''' </summary>
Friend Class UpdateInfoList
   Inherits List(Of UpdateInfo)

   Public Property [Error] As Exception
End Class
