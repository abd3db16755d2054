''' <summary>
''' ArrayList of ISegment objects with an indexer, add, remove, count and enumeration, plus sorting
''' by start position and a total length that the panel and wall collections pass through.
''' </summary>
Public Class Segments
        Implements IEnumerable

    Private _segmentList As New ArrayList
    Private Sub New()
        _segmentList = New ArrayList

    End Sub

    Public Shared Function GetInstance() As Segments
        Return New Segments
    End Function
    Friend Sub SortSegments()
        ' ArrayList.Sort is not stable, so segments with equal StartX may swap places.
        _segmentList.Sort(New SegmentsSort)
        Reset()
    End Sub

    Default Public Property item(ByVal index As Integer) As ISegment
        Get
            Return _segmentList(index)
        End Get
        Set(ByVal value As ISegment)
            _segmentList(index) = value
        End Set
    End Property
    Public Sub add(ByVal Item As ISegment)
        _segmentList.Add(Item)
    End Sub
    Public Sub clear()
        _segmentList.Clear()
    End Sub
    Public Function count() As Integer
        Return _segmentList.Count
    End Function
    Public Sub remove(ByVal Item As ISegment)
        _segmentList.Remove(Item)
    End Sub
    Public Sub removeAt(ByVal index As Integer)
        _segmentList.RemoveAt(index)
    End Sub
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _segmentList.GetEnumerator

    End Function

    Public Function TotalLength() As Single
        ' Each item is cast to ISegment. Gaps between segments are not counted, so spans 0 to 4
        ' and 10 to 16 give 10, and an empty list gives 0.
        Dim wallLength As Single = 0
        Dim i As Integer
        For i = 0 To _segmentList.Count - 1
            wallLength = wallLength + CType(_segmentList(i), ISegment).Length
        Next
        Return wallLength
    End Function

End Class
