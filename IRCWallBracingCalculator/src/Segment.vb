''' <summary>
''' Basic span along a wall between StartX and EndX, from which the panel and wall types take their
''' length and midpoint; created only through getInstance.
''' </summary>
Public Class Segment
    Implements ISegment

    Private _startX As Single
    Private _endX As Single

    Private Sub New()
    End Sub

    Friend Property StartX() As Single Implements ISegment.StartX
        Get
            Return _startX
        End Get
        Set(ByVal Value As Single)
            _startX = Value
        End Set
    End Property
    Friend Property EndX() As Single Implements ISegment.EndX
        Get
            Return _endX
        End Get
        Set(ByVal Value As Single)
            _endX = Value
        End Set
    End Property

    Friend Function CenterX() As Single Implements ISegment.CenterX
        Return 0.5 * (_endX + _startX)
    End Function

    ''' <summary>
    ''' No order between the ends is enforced, so EndX below StartX gives a negative length; start
    ''' 10 and end 30 give length 20 and center 20.
    ''' </summary>
    Friend Function Length() As Single Implements ISegment.Length
        Return _endX - _startX
    End Function
    Public Shared Function getInstance() As ISegment

        Return New Segment

    End Function
End Class
