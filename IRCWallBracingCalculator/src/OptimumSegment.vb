''' <summary>
''' Holds one piece of a wall: its position lives in a wrapped Segment, and this class adds
''' per-piece bracing state. That state covers whether a standard or alternate panel sits on the
''' piece, the alternate panel's length and method, the piece's type, its indices, and its distances
''' to the member and segment ends. StartX and EndX read and write the wrapped Segment, and Length
''' and CenterX are read from it, so no geometry is computed here. Every member is Private and
''' implements IOptimumSegment, so callers reach them only through that interface, and the other
''' properties store whatever they are given.
''' </summary>
Friend Class OptimumSegment
    Implements IOptimumSegment

    ''' <summary>
    ''' Each instance gets its own Segment from the factory, and StartX, EndX, Length and CenterX
    ''' all go through that one object.
    ''' </summary>
    Private _segment As ISegment = Segment.getInstance
    Private _inputWallSegmentIndex As Integer
    Private _sequentialIndex As Integer
    Private _subSegmentType As TypeOfSubSegment
    Private _IRCStandardPanelApplied As Boolean
    ''' <summary>
    ''' Each instance starts with its own collection from the factory; a caller can replace it
    ''' through the AlternatebracingPanels setter.
    ''' </summary>
    Private _alternatebracingPanels As AlternateBracingPanels = IRCWallBracingCalculator.AlternateBracingPanels.getInstance
    Private _alternatePanelApplied As Boolean
    Private _alternatePanelLength As Integer
    ''' <summary>
    ''' Stays None until a method is assigned through the interface.
    ''' </summary>
    Private _alternateBracingMethod As BracingMethods = BracingMethods.None
    Private _alternateMust As Boolean
    ''' <summary>
    ''' The four distance fields are only stored; nothing in this class derives them or checks them
    ''' against StartX and EndX.
    ''' </summary>
    Private _distanceToMemberLeftEnd As Single
    Private _distanceToMemberRightEnd As Single
    Private _distanceToSegmentLeftEnd As Single
    Private _distanceToSegmentRightEnd As Single

    ''' <summary>
    ''' Private so that instances come only from getInstance, which returns them typed as
    ''' IOptimumSegment.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Function getInstance() As IOptimumSegment
        Return New OptimumSegment
    End Function


    ''' <summary>
    ''' Private properties that implement interface members can only be reached through an
    ''' IOptimumSegment reference; their setters accept any value without checks.
    ''' </summary>
    Private Property InputWallSegmentIndex() As Integer Implements IOptimumSegment.InputWallSegmentIndex
        Get
            Return _inputWallSegmentIndex
        End Get
        Set(ByVal value As Integer)
            _inputWallSegmentIndex = value
        End Set
    End Property

    Private Property SequentialIndex() As Integer Implements IOptimumSegment.SequentialIndex
        Get
            Return _sequentialIndex
        End Get
        Set(ByVal value As Integer)
            _sequentialIndex = value
        End Set
    End Property

    Private Property SubSegmentType() As TypeOfSubSegment Implements IOptimumSegment.SubSegmentType
        Get
            Return _subSegmentType
        End Get
        Set(ByVal value As TypeOfSubSegment)
            _subSegmentType = value
        End Set
    End Property

    ''' <summary>
    ''' OptimumWallSegment reads and sets this flag to mark the pieces under a standard panel, and
    ''' it drives the length sums and the regrouping there.
    ''' </summary>
    Private Property IRCStandardPanelApplied() As Boolean Implements IOptimumSegment.IRCStandardPanelApplied
        Get
            Return _IRCStandardPanelApplied
        End Get
        Set(ByVal value As Boolean)
            _IRCStandardPanelApplied = value
        End Set
    End Property

    Private Property AlternatebracingPanels() As AlternateBracingPanels Implements IOptimumSegment.AlternatebracingPanels
        Get
            Return _alternatebracingPanels
        End Get
        Set(ByVal value As AlternateBracingPanels)
            _alternatebracingPanels = value
        End Set
    End Property

    Private Property AlternatePanelApplied() As Boolean Implements IOptimumSegment.AlternatePanelApplied
        Get
            Return _alternatePanelApplied
        End Get
        Set(ByVal value As Boolean)
            _alternatePanelApplied = value
        End Set
    End Property

    Private Property AlternatePanelLength() As Integer Implements IOptimumSegment.AlternatePanelLength
        Get
            Return _alternatePanelLength
        End Get
        Set(ByVal value As Integer)
            _alternatePanelLength = value
        End Set
    End Property

    Private Property AlternateBracingMethod() As BracingMethods Implements IOptimumSegment.AlternateBracingMethod
        Get
            Return _alternateBracingMethod
        End Get
        Set(ByVal value As BracingMethods)
            _alternateBracingMethod = value
        End Set
    End Property

    Private Property AlternateMust() As Boolean Implements IOptimumSegment.AlternateMust
        Get
            Return _alternateMust
        End Get
        Set(ByVal value As Boolean)
            _alternateMust = value
        End Set
    End Property

    ''' <summary>
    ''' Has no state of its own and returns whatever the wrapped Segment reports for its centre.
    ''' </summary>
    Private Function CenterX() As Single Implements IOptimumSegment.CenterX
        Return _segment.CenterX
    End Function


    Private Property DistanceToMemberLeftEnd() As Single Implements IOptimumSegment.DistanceToMemberLeftEnd
        Get
            Return _distanceToMemberLeftEnd
        End Get
        Set(ByVal value As Single)
            _distanceToMemberLeftEnd = value
        End Set
    End Property

    Private Property DistanceToMemberRightEnd() As Single Implements IOptimumSegment.DistanceToMemberRightEnd
        Get
            Return _distanceToMemberRightEnd
        End Get
        Set(ByVal value As Single)
            _distanceToMemberRightEnd = value
        End Set
    End Property

    Private Property DistanceToSegmentLeftEnd() As Single Implements IOptimumSegment.DistanceToSegmentLeftEnd
        Get
            Return _distanceToSegmentLeftEnd
        End Get
        Set(ByVal value As Single)
            _distanceToSegmentLeftEnd = value
        End Set
    End Property

    Private Property DistanceToSegmentRightEnd() As Single Implements IOptimumSegment.DistanceToSegmentRightEnd
        Get
            Return _distanceToSegmentRightEnd
        End Get
        Set(ByVal value As Single)
            _distanceToSegmentRightEnd = value
        End Set
    End Property

    ''' <summary>
    ''' Writes go straight to the wrapped Segment, the same object that Length and CenterX read
    ''' from.
    ''' </summary>
    Private Property EndX() As Single Implements IOptimumSegment.EndX
        Get
            Return _segment.EndX
        End Get
        Set(ByVal value As Single)
            _segment.EndX = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only here; the length can only change through StartX and EndX on the wrapped Segment.
    ''' </summary>
    Private Function Length() As Single Implements IOptimumSegment.Length
        Return _segment.Length
    End Function

    Private Property StartX() As Single Implements IOptimumSegment.StartX
        Get
            Return _segment.StartX
        End Get
        Set(ByVal value As Single)
            _segment.StartX = value
        End Set
    End Property
End Class
