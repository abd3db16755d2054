''' <summary>
''' Orders two ISegment objects by ascending StartX for the ArrayList sort in Segments.
''' </summary>
Friend Class SegmentsSort
    Implements IComparer

    Friend Overridable Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return CType(x, ISegment).StartX().CompareTo(CType(y, ISegment).StartX())
    End Function

End Class
