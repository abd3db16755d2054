''' <summary>
''' Describes one stretch of wall. It holds the span in an owned Segment, the kind of bracing the
''' stretch takes, the panels placed on it, the parts left unbraced, and the end that panels start
''' from. The two center-distance functions use the segment type and start side to give how far a
''' placed panel's center lies from each end of the stretch, taking the panel length from their
''' arguments. Panel collections and the unbraced list start empty for each instance. WallSegments
''' reads the panels through IWallSegment to find the outermost ones.
''' </summary>
Public Class WallSegment
    Implements IWallSegment

    Private _segment As ISegment = Segment.getInstance
    Private _IRCStandardbracingPanels As IRCStandardBracingPanels = IRCStandardBracingPanels.getInstance
    Private _alternatebracingPanels As AlternateBracingPanels = AlternateBracingPanels.getInstance
    Private _unbracedWalls As IGWCollection(Of ISegment)

    Private _wallSegmentType As TypeOfWallSegment

    Private _allowAlternateBracing As Boolean
    ''' <summary>
    ''' Stored alternate panel length. In the center-distance functions below, the
    ''' AlternatePanelLength argument hides this property, so this stored value is not read there.
    ''' </summary>
    Private _alternatePanelLength As Integer
    Private _alternatePanelApplied As Boolean
    Private _IRCBracingPanelApplied As Boolean
    ''' <summary>
    ''' Stays None until a method is chosen; both applied flags start False.
    ''' </summary>
    Private _alternateBracingMethod As BracingMethods = BracingMethods.None
    Private _bracingPanelStartSide As PanelStartSide

    Private Sub New()
        _unbracedWalls = GWCollection(Of ISegment).GetInstance()
    End Sub

    Public Shared Function getInstance() As IWallSegment
        Return New WallSegment
    End Function

    Friend Property StartX() As Single Implements IWallSegment.StartX
        Get
            Return _segment.StartX
        End Get
        Set(ByVal Value As Single)
            _segment.StartX = Value
        End Set
    End Property
    Friend Property EndX() As Single Implements IWallSegment.EndX
        Get
            Return _segment.EndX
        End Get
        Set(ByVal Value As Single)
            _segment.EndX = Value
        End Set
    End Property

    Friend Function CenterX() As Single Implements ISegment.CenterX
        Return _segment.CenterX
    End Function

    Friend Function Length() As Single Implements ISegment.Length
        Return _segment.Length

    End Function

    Friend Property WallSegmentType() As TypeOfWallSegment Implements IWallSegment.WallSegmentType
        Get
            Return _wallSegmentType
        End Get
        Set(ByVal Value As TypeOfWallSegment)
            _wallSegmentType = Value
        End Set
    End Property

    Friend Property StandardIRCBracingPanels() As IRCStandardBracingPanels Implements IWallSegment.StandardIRCBracingPanels
        Get
            Return _IRCStandardbracingPanels
        End Get
        Set(ByVal Value As IRCStandardBracingPanels)
            _IRCStandardbracingPanels = Value
        End Set
    End Property
    ''' <summary>
    ''' AlternateBracingPanels and UnbracedWalls are Private but bound to IWallSegment, so they can
    ''' be reached only through that interface, as WallSegments does when it scans panels.
    ''' </summary>
    Private Property AlternateBracingPanels() As AlternateBracingPanels Implements IWallSegment.AlternateBracingPanels
        Get
            Return _alternatebracingPanels
        End Get
        Set(ByVal Value As AlternateBracingPanels)
            _alternatebracingPanels = Value
        End Set
    End Property
    Private Property UnbracedWalls() As IGWCollection(Of ISegment) Implements IWallSegment.UnbracedWalls
        Get
            Return _unbracedWalls
        End Get
        Set(ByVal Value As IGWCollection(Of ISegment))
            _unbracedWalls = Value
        End Set
    End Property
    Friend Property AlternatePanelLength() As Integer Implements IWallSegment.AlternatePanelLength
        Get
            Return _alternatePanelLength
        End Get
        Set(ByVal Value As Integer)
            _alternatePanelLength = Value
        End Set
    End Property
    Friend Property AlternatePanelApplied() As Boolean Implements IWallSegment.AlternatePanelApplied
        Get
            Return _alternatePanelApplied
        End Get
        Set(ByVal Value As Boolean)
            _alternatePanelApplied = Value
        End Set
    End Property

    Friend Property IRCBracingPanelApplied() As Boolean Implements IWallSegment.IRCBracingPanelApplied
        Get
            Return _IRCBracingPanelApplied
        End Get
        Set(ByVal Value As Boolean)
            _IRCBracingPanelApplied = Value
        End Set
    End Property
    Public Property AlternateBracingMethod() As BracingMethods Implements IWallSegment.AlternateBracingMethod
        Get
            Return _alternateBracingMethod
        End Get
        Set(ByVal Value As BracingMethods)
            _alternateBracingMethod = Value
        End Set
    End Property
    Public Property BracingPanelStartSide() As PanelStartSide Implements IWallSegment.BracingPanelStartSide
        Get
            Return _bracingPanelStartSide
        End Get
        Set(ByVal Value As PanelStartSide)
            _bracingPanelStartSide = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the distance from the segment's left end to the center of a panel placed flush
    ''' against the start side. For a standard segment 20 long with a minimum panel of 4, Left gives
    ''' 2 and Right gives 20 minus 2, which is 18. A start side other than Left or Right is handled
    ''' as Left.
    ''' </summary>
    Friend Function BracingPanelCenterToLeftSegmentEnd(ByVal minimumLengthIRCPanel As Single, _
                                            ByVal AlternatePanelLength As Integer) As Single Implements IWallSegment.BracingPanelCenterToLeftSegmentEnd
        If _wallSegmentType = TypeOfWallSegment.IRCStandard Then
            If _bracingPanelStartSide = PanelStartSide.Left Then
                Return 0.5 * minimumLengthIRCPanel
            ElseIf _bracingPanelStartSide = PanelStartSide.Right Then
                Return _segment.Length - 0.5 * minimumLengthIRCPanel
            Else
                Return 0.5 * minimumLengthIRCPanel
            End If
        ElseIf _wallSegmentType = TypeOfWallSegment.AlternatePanel Then
            If _bracingPanelStartSide = PanelStartSide.Left Then
                Return 0.5 * AlternatePanelLength
            ElseIf _bracingPanelStartSide = PanelStartSide.Right Then
                Return _segment.Length - 0.5 * AlternatePanelLength
            Else
                Return 0.5 * AlternatePanelLength
            End If
        Else
            Return _segment.Length
        End If

    End Function
    ''' <summary>
    ''' Mirror of the left-end function. Left gives Length minus half a panel and Right gives half a
    ''' panel, so length 20 with panel 4 gives 18 and 2. For Left and Right the two functions add up
    ''' to the segment length. Any other start side also gives half a panel here.
    ''' </summary>
    Friend Function BracingPanelCenterToRightSegmentEnd(ByVal minimumLengthIRCPanel As Single, _
                                            ByVal AlternatePanelLength As Integer) As Single Implements IWallSegment.BracingPanelCenterToRightSegmentEnd
        If _wallSegmentType = TypeOfWallSegment.IRCStandard Then
            If _bracingPanelStartSide = PanelStartSide.Left Then
                Return _segment.Length - 0.5 * minimumLengthIRCPanel
            ElseIf _bracingPanelStartSide = PanelStartSide.Right Then
                Return 0.5 * minimumLengthIRCPanel
            Else
                Return 0.5 * minimumLengthIRCPanel
            End If
        ElseIf _wallSegmentType = TypeOfWallSegment.AlternatePanel Then
            If _bracingPanelStartSide = PanelStartSide.Left Then
                Return _segment.Length - 0.5 * AlternatePanelLength
            ElseIf _bracingPanelStartSide = PanelStartSide.Right Then
                Return 0.5 * AlternatePanelLength
            Else
                Return 0.5 * AlternatePanelLength
            End If
        Else
            Return _segment.Length
        End If
    End Function

End Class
