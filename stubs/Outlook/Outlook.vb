' Stands in for the Outlook primary interop assembly (Microsoft.Office.Interop.Outlook), with only
' the members OutlookExtension calls. Outlook cannot run here, so its mail stores are a folder tree
' on disk: the folder named by the environment variable ICP_OUTLOOK_STORES holds one subfolder per
' store, nested subfolders are the MAPI folders and each file in a folder is one item. Without the
' variable, New Application fails as it does where Outlook is not installed.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class Application
   Private m_ns As [NameSpace]

   Public Sub New()
      Dim root As String = Environment.GetEnvironmentVariable("ICP_OUTLOOK_STORES")
      ' REGDB_E_CLASSNOTREG, as COM answers for a class that is not registered.
      If String.IsNullOrEmpty(root) Then Throw New COMException("Class not registered", &H80040154)
      m_ns = New [NameSpace](root)
   End Sub

   Public ReadOnly Property Session() As [NameSpace]
      Get
         Return m_ns
      End Get
   End Property

   Public Function GetNamespace(ByVal Type As String) As [NameSpace]
      Return m_ns
   End Function
End Class

Public Class [NameSpace]
   Private m_root As String

   Friend Sub New(ByVal root As String)
      m_root = root
   End Sub

   Public Sub Logoff()
   End Sub

   Public ReadOnly Property Folders() As Folders
      Get
         ' A store's top folder has the NameSpace as its Parent, as in Outlook.
         Return New Folders(m_root, Me)
      End Get
   End Property
End Class

Public Class Folders
   Implements IEnumerable

   Private m_path As String
   Private m_parent As Object

   Friend Sub New(ByVal path As String, ByVal parent As Object)
      m_path = path
      m_parent = parent
   End Sub

   Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Dim dirs() As String = Directory.GetDirectories(m_path)
      Array.Sort(dirs, StringComparer.Ordinal)
      Dim list As New ArrayList()
      For Each d As String In dirs
         list.Add(New MAPIFolder(d, m_parent))
      Next
      Return list.GetEnumerator()
   End Function
End Class

Public Class MAPIFolder
   Private m_path As String
   Private m_parent As Object

   Friend Sub New(ByVal path As String, ByVal parent As Object)
      m_path = path
      m_parent = parent
   End Sub

   Public ReadOnly Property Name() As String
      Get
         Return Path.GetFileName(m_path)
      End Get
   End Property

   Public ReadOnly Property Parent() As Object
      Get
         Return m_parent
      End Get
   End Property

   Public ReadOnly Property Folders() As Folders
      Get
         Return New Folders(m_path, Me)
      End Get
   End Property

   Public ReadOnly Property Items() As Items
      Get
         Return New Items(m_path)
      End Get
   End Property
End Class

Public Class Items
   Private m_path As String

   Friend Sub New(ByVal path As String)
      m_path = path
   End Sub

   Private Function Files() As String()
      Dim list() As String = Directory.GetFiles(m_path)
      Array.Sort(list, StringComparer.Ordinal)
      Return list
   End Function

   Public ReadOnly Property Count() As Integer
      Get
         Return Files().Length
      End Get
   End Property

   ''' <summary>Deletes the item at Index, counted from 1 as in Outlook.</summary>
   Public Sub Remove(ByVal Index As Integer)
      File.Delete(Files()(Index - 1))
   End Sub
End Class
