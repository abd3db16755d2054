''' <summary>
''' Typed collection of wall segments built on a Segments list. Two scans find how close the nearest
''' bracing panel, standard or alternate, comes to the left and right ends of the whole wall line.
''' </summary>
Public Class WallSegments
    Implements IEnumerable
    Private _wallSegments As Segments = Segments.GetInstance
    Private Sub New()

    End Sub

    Public Shared Function getInstance() As WallSegments
        Return New WallSegments
    End Function
    Default Public Property item(ByVal index As Integer) As IWallSegment
        Get
            ' Items are cast to the concrete WallSegment class, so only objects from
            ' WallSegment.getInstance can be read back.
            Return CType(_wallSegments.item(index), WallSegment)
        End Get
        Set(ByVal Value As IWallSegment)
            _wallSegments.item(index) = Value
        End Set
    End Property
    Public Sub add(ByVal Item As IWallSegment)
        _wallSegments.add(Item)
    End Sub
    Public Sub clear()
        _wallSegments.clear()
    End Sub
    Public Function count() As Integer
        Return _wallSegments.count
    End Function
    Public Sub remove(ByVal Item As IWallSegment)
        _wallSegments.remove(Item)
    End Sub
    Public Sub removeAt(ByVal index As Integer)
        _wallSegments.removeAt(index)
    End Sub
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _wallSegments.GetEnumerator
    End Function
    Public Function TotalLength() As Single
        Return _wallSegments.TotalLength()
    End Function
    Friend Function DistanceToLeftMostPanel() As Single
        ' This large starting value is returned unchanged when no wall holds any panel, so an
        ' empty line gives 1000000000 rather than an error.
        Dim minDistance As Single = 1000000000
        ' StartX values are compared directly, which treats them as measured from the left end of
        ' the wall line; panels at 3 to 7 and 12 to 16 give 3.
        For Each wall As IWallSegment In _wallSegments
            For Each panel As IIRCStandardBracingPanel In wall.StandardIRCBracingPanels
                If panel.StartX < minDistance Then
                    minDistance = panel.StartX
                End If
            Next
            For Each panel As IAlternateBracingPanel In wall.AlternateBracingPanels
                If panel.StartX < minDistance Then
                    minDistance = panel.StartX
                End If
            Next
        Next
        Return minDistance
    End Function
    Friend Function DistanceToRightMostPanel(ByVal totalWallLength As Single) As Single
        Dim minDistance As Single = 1000000000
        Dim distance As Single
        For Each wall As IWallSegment In _wallSegments
            For Each panel As IIRCStandardBracingPanel In wall.StandardIRCBracingPanels
                distance = totalWallLength - panel.EndX
                If distance < minDistance Then
                    minDistance = distance
                End If
            Next
            For Each panel As IAlternateBracingPanel In wall.AlternateBracingPanels
                distance = totalWallLength - panel.EndX
                If distance < minDistance Then
                    minDistance = distance
                End If
            Next
        Next
        Return minDistance
    End Function
End Class
