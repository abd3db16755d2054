''' <summary>
''' Generic list wrapper that can be used only through IGWCollection(Of T). Each member is Private
''' and bound to the interface, and the private constructor leaves GetInstance as the way to create
''' one.
''' </summary>
<Serializable()> _
Public Class GWCollection(Of T)
    Implements IGWCollection(Of T)

    Private _itemList As List(Of T)

    Private Sub New()
        _itemList = New List(Of T)
    End Sub
    Public Shared Function GetInstance() As IGWCollection(Of T)
        Return New GWCollection(Of T)
    End Function
    Private Property item(ByVal index As Integer) As T Implements IGWCollection(Of T).item
        Get
            Return _itemList(index)
        End Get
        Set(ByVal Value As T)
            _itemList(index) = Value
        End Set
    End Property

    Private Sub add(ByVal Item As T) Implements IGWCollection(Of T).add
        _itemList.Add(Item)
    End Sub
    Private Sub Clear() Implements IGWCollection(Of T).clear
        _itemList.Clear()
    End Sub
    Private Function Count() As Integer Implements IGWCollection(Of T).count
        Return _itemList.Count
    End Function
    ''' <summary>
    ''' List.Remove drops the first equal item and does nothing when none matches; removeAt throws
    ''' ArgumentOutOfRangeException for an index outside 0 to count minus one.
    ''' </summary>
    Private Sub Remove(ByVal Item As T) Implements IGWCollection(Of T).Remove
        _itemList.Remove(Item)
    End Sub
    Private Sub removeAt(ByVal index As Integer) Implements IGWCollection(Of T).removeAt
        _itemList.RemoveAt(index)
    End Sub
    Private Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Adding or removing items while this enumerator is in use makes its next MoveNext throw
        ' InvalidOperationException.
        Return _itemList.GetEnumerator

    End Function

End Class
