''' <summary>
''' Wraps one wall segment and splits it into ordered sub-segments, each flagged when a standard
''' bracing panel covers it. Geometry and wall-level bracing state are forwarded to the wrapped
''' IWallSegment; only the sub-segment list and three cached lengths live here. Callers pick pieces
''' with the GetEnd, GetAdjacent and GetSurrounding searches or with CompleteFillIRCPanel, then
''' refresh the cached lengths with updateWallLine or UpdateWallLineRemoveBracing.
''' ReGroupIRCSubSegments recomputes those lengths and writes merged panels and unbraced walls back
''' into the wrapped segment, so it reads the flags as they stand when called.
''' </summary>
Friend Class OptimumWallSegment
    Implements IOptimumWallSegment

    ''' <summary>
    ''' Owns the wall's geometry and its panel and unbraced-wall collections; the forwarding members
    ''' and ReGroupIRCSubSegments all write into this object.
    ''' </summary>
    Private _wallSegment As IWallSegment = WallSegment.getInstance
    ''' <summary>
    ''' Pieces are read by index as left and right neighbours, so the searches and the regrouping
    ''' rely on this list being in position order along the wall.
    ''' </summary>
    Private _subSegments As OptimumSegments = OptimumSegments.getInstance
    ''' <summary>
    ''' The three lengths are the results of the last updateWallLine or UpdateWallLineRemoveBracing
    ''' call; the getters return them without recomputing, so they go stale whenever flags change.
    ''' </summary>
    Private _bracedPhysicalLength As Single
    Private _unbracedPhysicalLength As Single
    Private _bracedProvidedLength As Single

    Private Sub New()
    End Sub

    Public Shared Function getInstance() As IOptimumWallSegment
        Return New OptimumWallSegment
    End Function

    ''' <summary>
    ''' Forwards to the wrapped wall segment; this member and the others down to
    ''' BracingPanelCenterToLeftSegmentEnd keep no state in this class.
    ''' </summary>
    Friend Property EndX() As Single Implements IWallSegment.EndX
        Get
            Return _wallSegment.EndX
        End Get
        Set(ByVal value As Single)
            _wallSegment.EndX = value
        End Set
    End Property

    Friend Function Length() As Single Implements ISegment.Length
        Return _wallSegment.Length
    End Function

    Private Function CenterX() As Single Implements ISegment.CenterX
        Return _wallSegment.CenterX
    End Function


    Friend Property StartX() As Single Implements IWallSegment.StartX
        Get
            Return _wallSegment.StartX
        End Get
        Set(ByVal value As Single)
            _wallSegment.StartX = value
        End Set
    End Property

    Public Property WallSegmentType() As TypeOfWallSegment Implements IWallSegment.WallSegmentType
        Get
            Return _wallSegment.WallSegmentType
        End Get
        Set(ByVal value As TypeOfWallSegment)
            _wallSegment.WallSegmentType = value
        End Set
    End Property

    Friend Property AlternateBracingMethod() As BracingMethods Implements IWallSegment.AlternateBracingMethod
        Get
            Return _wallSegment.AlternateBracingMethod
        End Get
        Set(ByVal value As BracingMethods)
            _wallSegment.AlternateBracingMethod = value
        End Set
    End Property

    Friend Property AlternateBracingPanels() As AlternateBracingPanels Implements IWallSegment.AlternateBracingPanels
        Get
            Return _wallSegment.AlternateBracingPanels
        End Get
        Set(ByVal value As AlternateBracingPanels)
            _wallSegment.AlternateBracingPanels = value
        End Set
    End Property

    Friend Property AlternatePanelApplied() As Boolean Implements IWallSegment.AlternatePanelApplied
        Get
            Return _wallSegment.AlternatePanelApplied
        End Get
        Set(ByVal value As Boolean)
            _wallSegment.AlternatePanelApplied = value
        End Set
    End Property

    Friend Property AlternatePanelLength() As Integer Implements IWallSegment.AlternatePanelLength
        Get
            Return _wallSegment.AlternatePanelLength
        End Get
        Set(ByVal value As Integer)
            _wallSegment.AlternatePanelLength = value
        End Set
    End Property

    Friend Property IRCBracingPanelApplied() As Boolean Implements IWallSegment.IRCBracingPanelApplied
        Get
            Return _wallSegment.IRCBracingPanelApplied
        End Get
        Set(ByVal value As Boolean)
            _wallSegment.IRCBracingPanelApplied = value
        End Set
    End Property

    Friend Property StandardIRCBracingPanels() As IRCStandardBracingPanels Implements IWallSegment.StandardIRCBracingPanels
        Get
            Return _wallSegment.StandardIRCBracingPanels
        End Get
        Set(ByVal value As IRCStandardBracingPanels)
            _wallSegment.StandardIRCBracingPanels = value
        End Set
    End Property

    Friend Property UnbracedWalls() As IGWCollection(Of ISegment) Implements IWallSegment.UnbracedWalls
        Get
            Return _wallSegment.UnbracedWalls
        End Get
        Set(ByVal value As IGWCollection(Of ISegment))
            _wallSegment.UnbracedWalls = value
        End Set
    End Property

    Public Property BracingPanelStartSide() As PanelStartSide Implements IWallSegment.BracingPanelStartSide
        Get
            Return _wallSegment.BracingPanelStartSide
        End Get
        Set(ByVal value As PanelStartSide)
            _wallSegment.BracingPanelStartSide = value
        End Set
    End Property

    ''' <summary>
    ''' Pure pass-through: the wrapped wall segment computes the distance from the given panel
    ''' lengths.
    ''' </summary>
    Friend Function BracingPanelCenterToRightSegmentEnd(ByVal minimumLengthIRCPanel As Single, ByVal AlternatePanelLength As Integer) As Single Implements IWallSegment.BracingPanelCenterToRightSegmentEnd
        Return _wallSegment.BracingPanelCenterToRightSegmentEnd(minimumLengthIRCPanel, AlternatePanelLength)
    End Function

    Friend Function BracingPanelCenterToLeftSegmentEnd(ByVal minimumLengthIRCPanel As Single, ByVal AlternatePanelLength As Integer) As Single Implements IWallSegment.BracingPanelCenterToLeftSegmentEnd
        Return _wallSegment.BracingPanelCenterToLeftSegmentEnd(minimumLengthIRCPanel, AlternatePanelLength)
    End Function

    ''' <summary>
    ''' The cached lengths are refreshed first, because the branch choice below reads
    ''' _unbracedPhysicalLength and _bracedPhysicalLength.
    ''' </summary>
    Friend Sub ReGroupIRCSubSegments(ByVal IRCProvidedLengthRatio As Single) Implements IOptimumWallSegment.ReGroupIRCSubSegments
        updateWallLine(IRCProvidedLengthRatio)
        If _wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
            'all bracing has been removed from this wall
            If _unbracedPhysicalLength = 0 Then
                ' Nothing is left unbraced, so the whole wall becomes one panel, which is appended
                ' to the existing collection rather than replacing it. The zero test is exact
                ' equality on Single.
                Dim newBracingPanel As IIRCStandardBracingPanel = IRCStandardBracingPanel.getInstance
                newBracingPanel.StartX = _wallSegment.StartX
                newBracingPanel.EndX = _wallSegment.EndX
                _wallSegment.StandardIRCBracingPanels.add(newBracingPanel)
                _wallSegment.IRCBracingPanelApplied = True
            ElseIf _bracedPhysicalLength = 0 Then
                'this is an unbraced wall
                Dim newWall As ISegment = Segment.getInstance
                ' No piece counted as braced, so the whole wall is appended as a single unbraced
                ' wall.
                newWall.StartX = _wallSegment.StartX
                newWall.EndX = _wallSegment.EndX
                _wallSegment.UnbracedWalls.Add(newWall)

            Else
                ' Mixed case: pieces are split by their flag in list order, and each group is
                ' merged into contiguous runs. Unlike the two branches above, this replaces both
                ' wrapped collections. For example, a wall from 0 to 96 with pieces 0–24, 24–48
                ' and 72–96 flagged and 48–72 not gives panels 0–48 and 72–96 and one unbraced
                ' wall from 48 to 72.
                Dim BPanels As OptimumSegments = OptimumSegments.getInstance
                Dim unbPanels As OptimumSegments = OptimumSegments.getInstance

                ' Any flagged piece goes to the braced group whatever its SubSegmentType, while
                ' updateWallLine counts only IRCStandard and IRCRemainder pieces toward the braced
                ' length.
                For Each optSegment As IOptimumSegment In _subSegments
                    If optSegment.IRCStandardPanelApplied Then
                        BPanels.add(optSegment)
                    Else
                        unbPanels.add(optSegment)
                    End If
                Next
                _wallSegment.StandardIRCBracingPanels = reGroupBracedPanel(BPanels)
                _wallSegment.UnbracedWalls = reGroupUnBracedPanel(unbPanels)
            End If

        ElseIf _wallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel AndAlso _wallSegment.AlternatePanelApplied Then
            'Create a new unbracedwall for the remainder of the original wall not covered by the bracing panel
            If _wallSegment.AlternateBracingPanels(0).StartX = _wallSegment.StartX Then
                'If the panel bracing is built from the left side
                Dim newWall As ISegment = Segment.getInstance
                ' Only the first alternate panel is examined. If it starts at the wall's left end,
                ' the remainder runs from the panel's end to the wall's end; otherwise the
                ' remainder runs from the wall's start to the panel's start. When the panel spans
                ' the whole wall, the added segment has zero length.
                newWall.StartX = _wallSegment.AlternateBracingPanels(0).EndX
                newWall.EndX = _wallSegment.EndX
                _wallSegment.UnbracedWalls.Add(newWall)
            Else
                'If the panel bracing is built from the right side
                Dim newWall As ISegment = Segment.getInstance
                newWall.StartX = _wallSegment.StartX
                newWall.EndX = _wallSegment.AlternateBracingPanels(0).StartX
                _wallSegment.UnbracedWalls.Add(newWall)
            End If
        Else
            ' Any other wall type, and an alternate wall with no panel applied, is appended whole
            ' as unbraced.
            Dim unbWall As ISegment = Segment.getInstance
            unbWall.StartX = _wallSegment.StartX
            unbWall.EndX = _wallSegment.EndX
            _wallSegment.UnbracedWalls.Add(unbWall)

        End If

    End Sub

    ''' <summary>
    ''' Merges ordered pieces into bracing panels, joining a piece to the open run when the run's
    ''' EndX exactly equals the piece's StartX. The input must be in position order and hold at
    ''' least one item, because item(0) is read unconditionally. For example, pieces 0–24, 24–48 and
    ''' 72–96 yield panels 0–48 and 72–96.
    ''' </summary>
    Friend Function reGroupBracedPanel(ByVal subPanels As OptimumSegments) As IRCStandardBracingPanels
        Dim BPanels As IRCStandardBracingPanels = IRCStandardBracingPanels.getInstance
        Dim bracingPanel As IIRCStandardBracingPanel

        If subPanels.count = 1 Then 'there is only one bracing panel
            bracingPanel = IRCStandardBracingPanel.getInstance
            bracingPanel.StartX = subPanels.item(0).StartX
            bracingPanel.EndX = subPanels.item(0).EndX
            BPanels.add(bracingPanel)
        Else
            Dim nextSubPanel As IOptimumSegment
            Dim nextStartX As Single = subPanels.item(0).StartX
            Dim nextEndX As Single = subPanels.item(0).EndX

            ' The first piece is the open run; touching pieces extend it, and a gap closes it and
            ' starts a new run at the current piece.
            For i As Integer = 1 To subPanels.count - 1
                nextSubPanel = subPanels.item(i)
                If nextEndX = nextSubPanel.StartX Then
                    'Combine these panels
                    nextEndX = nextSubPanel.EndX
                Else
                    bracingPanel = IRCStandardBracingPanel.getInstance
                    bracingPanel.StartX = nextStartX
                    bracingPanel.EndX = nextEndX
                    BPanels.add(bracingPanel)
                    nextStartX = subPanels(i).StartX
                    nextEndX = subPanels(i).EndX
                End If
            Next
            ' Emits the run still open when the loop ends; without this step the last panel would
            ' be dropped.
            bracingPanel = IRCStandardBracingPanel.getInstance
            bracingPanel.StartX = nextStartX
            bracingPanel.EndX = nextEndX
            BPanels.add(bracingPanel)
        End If
        Return BPanels
    End Function

    ''' <summary>
    ''' Performs the same merge as reGroupBracedPanel but produces plain segments for unbraced
    ''' stretches, with the same ordering and non-empty requirements.
    ''' </summary>
    Friend Function reGroupUnBracedPanel(ByVal subPanels As OptimumSegments) As IGWCollection(Of ISegment)
        Dim unbPanels As IGWCollection(Of ISegment) = GWCollection(Of ISegment).GetInstance
        Dim unbracedWall As ISegment
        If subPanels.count = 1 Then 'there is only one bracing panel
            unbracedWall = Segment.getInstance
            unbracedWall.StartX = subPanels.item(0).StartX
            unbracedWall.EndX = subPanels.item(0).EndX
            unbPanels.Add(unbracedWall)
        Else
            'Mark an unbraced panel for which an unbracedWall needs to be created
            Dim nextSubPanel As IOptimumSegment
            Dim nextStartX As Single = subPanels.item(0).StartX
            Dim nextEndX As Single = subPanels.item(0).EndX

            For i As Integer = 1 To subPanels.count - 1
                nextSubPanel = subPanels.item(i)
                If nextEndX = nextSubPanel.StartX Then
                    'Combine these panels
                    nextEndX = nextSubPanel.EndX
                Else
                    unbracedWall = Segment.getInstance
                    unbracedWall.StartX = nextStartX
                    unbracedWall.EndX = nextEndX
                    unbPanels.Add(unbracedWall)
                    'start a new unbracedPanel
                    nextStartX = subPanels.item(i).StartX
                    nextEndX = subPanels.item(i).EndX
                End If
            Next
            ' Flushes the final open run.
            unbracedWall = Segment.getInstance
            unbracedWall.StartX = nextStartX
            unbracedWall.EndX = nextEndX
            unbPanels.Add(unbracedWall)
        End If
        Return unbPanels
    End Function

    ''' <summary>
    ''' For a standard wall, returns the right-end piece if it has no panel, then the left-end piece
    ''' if it is free, and otherwise Nothing. Other wall types always get Nothing. SubSegmentType is
    ''' not checked, and the list must not be empty because count - 1 is used as an index.
    ''' </summary>
    Friend Function GetEndPanelRight() As IOptimumSegment Implements IOptimumWallSegment.GetEndPanelRight
        If _wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
            If Not _subSegments.item(_subSegments.count - 1).IRCStandardPanelApplied Then
                Return _subSegments.item(_subSegments.count - 1)
            End If
            If Not _subSegments.item(0).IRCStandardPanelApplied Then
                Return _subSegments.item(0)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Mirror of GetEndPanelRight: tries the left-end piece first, then the right-end piece.
    ''' </summary>
    Friend Function GetEndPanelLeft() As IOptimumSegment Implements IOptimumWallSegment.GetEndPanelLeft
        If _wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
            If Not _subSegments.item(0).IRCStandardPanelApplied Then
                Return _subSegments.item(0)
            End If

            If Not _subSegments.item(_subSegments.count - 1).IRCStandardPanelApplied Then
                Return _subSegments.item(_subSegments.count - 1)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks from the right end leftward, and at the first flagged piece with a free IRCStandard
    ''' neighbour returns that neighbour, trying right before left. With flags [yes, no, yes, no] on
    ''' IRCStandard pieces, i=3 is skipped as unflagged, i=2 is flagged, and its right neighbour 3
    ''' is returned.
    ''' </summary>
    Friend Function GetAdjacentPanelRight() As IOptimumSegment Implements IOptimumWallSegment.GetAdjacentPanelRight
        If _wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
            For i As Integer = _subSegments.count - 1 To 0 Step -1
                Dim OptimumSegment As IOptimumSegment = _subSegments.item(i)
                If OptimumSegment.IRCStandardPanelApplied Then
                    'check to the right of surroundedPanel
                    Dim adjacentToTheRight As Integer = i + 1
                    ' The bounds test comes first with AndAlso, so item is never read past either
                    ' end of the list.
                    If adjacentToTheRight <= _subSegments.count - 1 AndAlso _subSegments.item(adjacentToTheRight).SubSegmentType = TypeOfSubSegment.IRCStandard AndAlso Not _subSegments.item(adjacentToTheRight).IRCStandardPanelApplied Then
                        Return _subSegments.item(adjacentToTheRight)
                    End If
                    'check adjacent to the left
                    Dim adjacentToTheLeft As Integer = i - 1
                    If adjacentToTheLeft >= 0 AndAlso _subSegments.item(adjacentToTheLeft).SubSegmentType = TypeOfSubSegment.IRCStandard AndAlso Not _subSegments.item(adjacentToTheLeft).IRCStandardPanelApplied Then
                        Return _subSegments.item(adjacentToTheLeft)
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Mirror that scans left to right and tries the left neighbour first. With the same flags
    ''' [yes, no, yes, no], piece 0 is flagged, has no left neighbour, and its right neighbour 1 is
    ''' returned.
    ''' </summary>
    Friend Function GetAdjacentPanelLeft() As IOptimumSegment Implements IOptimumWallSegment.GetAdjacentPanelLeft
        If _wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
            For i As Integer = 0 To _subSegments.count - 1
                Dim OptimumSegment As IOptimumSegment = _subSegments.item(i)
                If OptimumSegment.IRCStandardPanelApplied Then
                    'check adjacent to the left
                    Dim adjacentToTheLeft As Integer = i - 1
                    If adjacentToTheLeft >= 0 AndAlso _subSegments.item(adjacentToTheLeft).SubSegmentType = TypeOfSubSegment.IRCStandard AndAlso Not _subSegments.item(adjacentToTheLeft).IRCStandardPanelApplied Then
                        Return _subSegments.item(adjacentToTheLeft)
                    End If
                    'check to the right of surroundedPanel
                    Dim adjacentToTheRight As Integer = i + 1
                    If adjacentToTheRight <= _subSegments.count - 1 AndAlso _subSegments.item(adjacentToTheRight).SubSegmentType = TypeOfSubSegment.IRCStandard AndAlso Not _subSegments.item(adjacentToTheRight).IRCStandardPanelApplied Then
                        Return _subSegments.item(adjacentToTheRight)
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the rightmost free IRCStandard piece that isPanelSurrounded accepts, or Nothing if
    ''' no piece qualifies or the wall is not a standard wall.
    ''' </summary>
    Friend Function GetSurroundingPanelRight() As IOptimumSegment Implements IOptimumWallSegment.GetSurroundingPanelRight
        If _wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
            For i As Integer = _subSegments.count - 1 To 0 Step -1
                Dim OptimumSegment As IOptimumSegment = _subSegments.item(i)
                'select the optimum segment if it is a candidate and not already chosen
                If OptimumSegment.SubSegmentType = TypeOfSubSegment.IRCStandard AndAlso isPanelSurrounded(i, OptimumSegment) Then
                    Return OptimumSegment
                End If
            Next
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Applies the same test as GetSurroundingPanelRight but returns the leftmost match.
    ''' </summary>
    Friend Function GetSurroundingPanelLeft() As IOptimumSegment Implements IOptimumWallSegment.GetSurroundingPanelLeft
        If _wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
            For i As Integer = 0 To _subSegments.count - 1
                Dim OptimumSegment As IOptimumSegment = _subSegments.item(i)
                'select the optimum segment if it is a candidate and not already chosen
                If OptimumSegment.SubSegmentType = TypeOfSubSegment.IRCStandard AndAlso isPanelSurrounded(i, OptimumSegment) Then
                    Return OptimumSegment
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' True only for a piece without a panel whose every existing neighbour has one. An end piece
    ''' needs its single neighbour flagged, and an inner piece needs both neighbours flagged; a
    ''' one-piece list is never surrounded. For example, flags [yes, no, yes] make piece 1
    ''' surrounded, and [no, yes] makes piece 0 surrounded.
    ''' </summary>
    Friend Function isPanelSurrounded(ByVal currentSegIndex As Integer, ByVal OptiSegment As IOptimumSegment) As Boolean
        'Check if a panel is #surrounded: a panel to the left and one to the right are already filled with panels
        'first we check if the segment already has a panel applied
        If Not OptiSegment.IRCStandardPanelApplied Then
            'there must be at least 2 segments to satisfy the job of surrounding a panel
            If _subSegments.count > 1 Then
                'set the indices for panels to the left and the right
                Dim leftSegmentIndex As Integer = currentSegIndex - 1
                ' Neighbour indices can be -1 or count, so each branch below reads only the
                ' neighbours that exist for that position.
                Dim rightSegmentIndex As Integer = currentSegIndex + 1

                If currentSegIndex = 0 Then 'OptiSegment is at the left end of the wall
                    If _subSegments.item(rightSegmentIndex).IRCStandardPanelApplied Then
                        Return True
                    End If
                ElseIf currentSegIndex = _subSegments.count - 1 Then 'OptiSegment is at the right end of the wall
                    If _subSegments.item(leftSegmentIndex).IRCStandardPanelApplied Then
                        Return True
                    End If
                Else 'OptiSegment has one segment to its left and one to its right
                    If _subSegments.item(leftSegmentIndex).IRCStandardPanelApplied AndAlso _subSegments.item(rightSegmentIndex).IRCStandardPanelApplied Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Flags the first unflagged piece in list order and stops, so each call flags one piece
    ''' without checking its SubSegmentType. The cached lengths change only on the next update call.
    ''' </summary>
    Friend Sub CompleteFillIRCPanel() Implements IOptimumWallSegment.CompleteFillIRCPanel
        If _wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
            For Each OptSeg As IOptimumSegment In _subSegments
                If Not OptSeg.IRCStandardPanelApplied Then
                    OptSeg.IRCStandardPanelApplied = True
                    Exit Sub 'apply one segment
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' These getters return the values from the last update call and do not recompute them.
    ''' </summary>
    Friend Function GetBracedProvidedLength() As Single Implements IOptimumWallSegment.GetBracedProvidedLength
        Return _bracedProvidedLength
    End Function

    Friend Function GetBracedPhysicalLength() As Single Implements IOptimumWallSegment.GetBracedPhysicalLength
        Return _bracedPhysicalLength
    End Function

    Friend Function GetUnbracedPhysicalLength() As Single Implements IOptimumWallSegment.GetUnbracedPhysicalLength
        Return _unbracedPhysicalLength
    End Function

    ''' <summary>
    ''' Recomputes lengths after panels were taken away. An alternate wall loses its panel entirely:
    ''' the flag and panel list are cleared and its full length becomes unbraced. A standard wall is
    ''' summed like updateWallLine, and the wall-level IRCBracingPanelApplied is cleared when no
    ''' counted piece is flagged. Other wall types leave the cache unchanged.
    ''' </summary>
    Friend Sub UpdateWallLineRemoveBracing(ByVal IRCProvidedLengthRatio As Single) Implements IOptimumWallSegment.UpdateWallLineRemoveBracing
        If _wallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then
            _wallSegment.AlternatePanelApplied = False
            'set the provided and physical lengths to zero for later processing
            _bracedPhysicalLength = 0
            _bracedProvidedLength = 0
            _unbracedPhysicalLength = _wallSegment.Length
            _wallSegment.AlternateBracingPanels.clear()
        ElseIf _wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
            Dim isBracedPhysicalLengthGreaterThanZero As Boolean = False
            Dim bracedPhysicalLength As Single = 0
            'get the physical length of this segment under bracingPanel
            For Each OptimumSegment As IOptimumSegment In _subSegments
                ' Only flagged IRCStandard or IRCRemainder pieces count toward the braced length.
                If OptimumSegment.IRCStandardPanelApplied And (OptimumSegment.SubSegmentType = TypeOfSubSegment.IRCStandard OrElse OptimumSegment.SubSegmentType = TypeOfSubSegment.IRCRemainder) Then
                    bracedPhysicalLength += OptimumSegment.Length
                    isBracedPhysicalLengthGreaterThanZero = True
                End If
            Next
            If Not isBracedPhysicalLengthGreaterThanZero Then
                _wallSegment.IRCBracingPanelApplied = False
                bracedPhysicalLength = 0
            End If
            _bracedPhysicalLength = bracedPhysicalLength
            ' The unbraced length is whatever remains of the wall, and the provided length scales
            ' the braced length by the ratio. For a 120 wall with flagged pieces of 24 and 24:
            ' braced is 48, unbraced is 72, and with ratio 1.5 provided is 72.
            _unbracedPhysicalLength = Length() - _bracedPhysicalLength
            _bracedProvidedLength = _bracedPhysicalLength * IRCProvidedLengthRatio
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the cached lengths from the current flags. An alternate wall with a panel applied
    ''' gets the fixed values 48, 48 and -1 whatever the panel's real length. Other wall types, and
    ''' an alternate wall without a panel, keep their previous cached values.
    ''' </summary>
    Friend Sub updateWallLine(ByVal IRCProvidedLengthRatio As Single) Implements IOptimumWallSegment.UpdateWallLine
        If _wallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel AndAlso _wallSegment.AlternatePanelApplied Then
            _bracedPhysicalLength = 48
            _bracedProvidedLength = 48
            _unbracedPhysicalLength = -1
        ElseIf _wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
            Dim bracedPhysicalLength As Single = 0
            'get the physical length of this segment under bracingPanel
            For Each OptimumSegment As IOptimumSegment In _subSegments
                If OptimumSegment.IRCStandardPanelApplied And (OptimumSegment.SubSegmentType = TypeOfSubSegment.IRCStandard OrElse OptimumSegment.SubSegmentType = TypeOfSubSegment.IRCRemainder) Then
                    bracedPhysicalLength += OptimumSegment.Length
                End If
            Next
            _bracedPhysicalLength = bracedPhysicalLength
            _unbracedPhysicalLength = Length() - _bracedPhysicalLength
            _bracedProvidedLength = _bracedPhysicalLength * IRCProvidedLengthRatio
        End If
    End Sub

    ''' <summary>
    ''' Replacing the list changes what every search and regroup reads; the new list is expected to
    ''' be in position order.
    ''' </summary>
    Friend Property SubSegments() As OptimumSegments Implements IOptimumWallSegment.SubSegments
        Get
            Return _subSegments
        End Get
        Set(ByVal value As OptimumSegments)
            _subSegments = value
        End Set
    End Property
End Class
