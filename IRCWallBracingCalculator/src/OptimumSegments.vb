''' <summary>
''' Typed wrapper over Segments. Index order matches position along the member only after
''' SortOptimumSegments has run.
''' </summary>
Public Class OptimumSegments
    Implements IEnumerable

    Dim _optiSegments As Segments = Segments.GetInstance

    Private Sub New()
    End Sub

    Public Shared Function getInstance() As OptimumSegments
        Return New OptimumSegments
    End Function

    'Default Property, so that, you can access the internal collection via collectionname(index)
    'instead of collectionname.item(index)
    Default Public Property item(ByVal index As Integer) As IOptimumSegment
        Get
            ' Only OptimumSegment instances can be read back through this getter. The setter and
            ' add accept any IOptimumSegment, but another implementation fails this cast.
            Return CType(_optiSegments(index), OptimumSegment)
        End Get
        Set(ByVal value As IOptimumSegment)
            _optiSegments(index) = value
        End Set
    End Property

    Public Sub add(ByVal Item As IOptimumSegment)
        _optiSegments.add(Item)
    End Sub

    Public Sub clear()
        _optiSegments.clear()
    End Sub

    Public Function count() As Integer
        Return _optiSegments.count
    End Function

    Public Sub remove(ByVal Item As IOptimumSegment)
        _optiSegments.remove(Item)
    End Sub

    Public Sub removeAt(ByVal index As Integer)
        _optiSegments.removeAt(index)
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        'In our class we are delegating the GetEnumerator function to _optiSegments (Segments Class)
        Return _optiSegments.GetEnumerator
    End Function

    Public Function TotalLength() As Single
        Return _optiSegments.TotalLength()
    End Function

    Friend Sub SortOptimumSegments()
        _optiSegments.SortSegments() 'sort segment in the order of its position along the length of the member
    End Sub
End Class
