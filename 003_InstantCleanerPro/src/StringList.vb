' Wraps an ArrayList to give a string-indexed list that For Each can walk.
Imports System.Collections
Friend Class StringList
    Implements Collections.IEnumerable

    Private m_list As New ArrayList

    Public Function Add(ByVal item As String) As Integer
        Return m_list.Add(item)
    End Function

    ''' <summary>
    ''' Element types are not checked here; the indexer converts each element with CStr when it is
    ''' read.
    ''' </summary>
    Public Sub AddRange(ByVal c As ICollection)
        m_list.AddRange(c)
    End Sub

    ''' <summary>
    ''' Removes only the first equal item and does nothing if none matches.
    ''' </summary>
    Public Sub Remove(ByVal item As String)
        m_list.Remove(item)
    End Sub

    Public Sub RemoveAt(ByVal index As Integer)
        m_list.RemoveAt(index)
    End Sub

    Public Sub Clear()
        m_list.Clear()
    End Sub

    Public Function Contains(ByVal item As String) As Boolean
        Return m_list.Contains(item)
    End Function

    Public Sub CopyTo(ByVal array As Array)
        m_list.CopyTo(array)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return m_list.Count
        End Get
    End Property

    Default Public Property Item(ByVal index As Integer) As String
        Get
            Return CStr(m_list(index))
        End Get
        Set(ByVal value As String)
            m_list(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the ArrayList's own enumerator, so changing the list during For Each makes the next
    ''' step throw.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator Implements Collections.IEnumerable.GetEnumerator
        Return m_list.GetEnumerator
    End Function

End Class
