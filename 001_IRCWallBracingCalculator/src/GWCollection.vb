''' <summary>
''' Generic wrapper over List(Of T). Every member is Private and reachable only through
''' IGWCollection(Of T). Serializing it also needs T to be serializable.
''' </summary>
<Serializable()> _
Public Class GWCollection(Of T)
    Implements IGWCollection(Of T)

    Private _paeList As List(Of T)

    Private Sub New()
        _paeList = New List(Of T)
    End Sub
    Public Shared Function GetInstance() As IGWCollection(Of T)
        Return New GWCollection(Of T)
    End Function
    Private Property item(ByVal index As Integer) As T Implements IGWCollection(Of T).item
        Get
            ' An index outside 0 to Count - 1 throws ArgumentOutOfRangeException.
            Return _paeList(index)
        End Get
        Set(ByVal Value As T)
            _paeList(index) = Value
        End Set
    End Property

    Private Sub add(ByVal Item As T) Implements IGWCollection(Of T).add
        _paeList.Add(Item)
    End Sub
    Private Sub Clear() Implements IGWCollection(Of T).clear
        _paeList.Clear()
    End Sub
    Private Function Count() As Integer Implements IGWCollection(Of T).count
        Return _paeList.Count
    End Function
    Private Sub Remove(ByVal Item As T) Implements IGWCollection(Of T).Remove
        ' Removes only the first item equal to Item. An absent item is ignored.
        _paeList.Remove(Item)
    End Sub
    Private Sub removeAt(ByVal index As Integer) Implements IGWCollection(Of T).removeAt
        _paeList.RemoveAt(index)
    End Sub
    Private Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _paeList.GetEnumerator

    End Function

End Class
