''' <summary>
''' Holds the wall segments of one candidate bracing layout and runs the panel-placement passes over
''' them, treating index 0 as the left end and the last index as the right end. Each Fillin method
''' switches on at most one panel or completes at most one segment, scanning from its named side,
''' and returns True only when it changed something. ProvidedLength calls UpdateWallLine on every
''' segment before summing its braced provided length, so it is how the total is read after panels
''' change. RemoveExtraBracedPanel trims surplus bracing by alternately dropping the leftmost and
''' the rightmost panel. A panel is dropped only while the surplus is at least one minimum IRC panel
''' and the panel that would become the new end stays within the allowed end distance.
''' </summary>
Public Class OptimumWallSegments
    Implements System.Collections.IEnumerable
    ''' <summary>
    ''' Backing store; every member delegates to it or walks it by index, and the Left and Right
    ''' methods read its index order as position along the wall.
    ''' </summary>
    Private _optiWallSegments As Segments

    ''' <summary>
    ''' Private, so instances come only from getInstance.
    ''' </summary>
    Private Sub New()
        _optiWallSegments = Segments.GetInstance
    End Sub

    Public Shared Function getInstance() As OptimumWallSegments
        Return New OptimumWallSegments
    End Function

    Default Public Property item(ByVal index As Integer) As IOptimumWallSegment
        Get
            ' The cast is to the concrete OptimumWallSegment, so another IOptimumWallSegment
            ' implementation stored through the setter or add would make this getter throw
            ' InvalidCastException.
            Return CType(_optiWallSegments.Item(index), OptimumWallSegment)
        End Get
        Set(ByVal value As IOptimumWallSegment)
            _optiWallSegments.Item(index) = value
        End Set
    End Property

    Public Sub add(ByVal Item As IOptimumWallSegment)
        _optiWallSegments.add(Item)
    End Sub

    Public Sub clear()
        _optiWallSegments.clear()
    End Sub

    Public Function count() As Integer
        Return _optiWallSegments.count()
    End Function

    Public Sub remove(ByVal Item As IOptimumSegment)
        _optiWallSegments.remove(Item)
    End Sub

    Public Sub removeAt(ByVal index As Integer)
        _optiWallSegments.removeAt(index)
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _optiWallSegments.GetEnumerator
    End Function

    Public Function TotalLength() As Single
        Return _optiWallSegments.TotalLength
    End Function

    ''' <summary>
    ''' While NeedToRemoveBracedPanel allows it, removes one end panel, starting on the left and
    ''' then alternating sides, and writes the recomputed provided length back into the caller's
    ''' providedLengthSolution. It returns True whatever happened, so the caller must read
    ''' providedLengthSolution to see the effect. Example: provided 30, required 20 and a minimum
    ''' panel of 4 give a surplus of 10, so the left end is tried first.
    ''' </summary>
    Friend Function RemoveExtraBracedPanel(ByRef providedLengthSolution As Single, ByRef requiredLength As Single, ByVal minimumLengthIRCPanel As Single, ByVal maxiEndDistanceAllowed As Single, ByVal IRCProvidedLengthRatio As Single, ByVal totalWallLength As Single) As Boolean
        Dim leftSide As Boolean = True
        Dim maxLoop As Integer

        ' A pass whose end-distance check blocks removal still counts toward the limit and still
        ' flips the side, so the other end is tried next.
        While NeedToRemoveBracedPanel(providedLengthSolution, requiredLength, minimumLengthIRCPanel)
            If leftSide Then
                RemoveLeftEndBracing(maxiEndDistanceAllowed, IRCProvidedLengthRatio)
            Else
                RemoveRightEndBracing(maxiEndDistanceAllowed, IRCProvidedLengthRatio, totalWallLength)
            End If
            ' ProvidedLength also runs UpdateWallLine on every segment, so the whole line is
            ' updated after each removal attempt.
            providedLengthSolution = ProvidedLength(IRCProvidedLengthRatio)
            leftSide = Not leftSide
            maxLoop = maxLoop + 1
            ' The counter reaches 5 on the fifth pass, so the loop runs at most five times even if
            ' removal keeps being blocked.
            If maxLoop > 4 Then Exit While
        End While
        Return True
    End Function

    ''' <summary>
    ''' Removes the bracing panel nearest the right end, but only when the next panel in from the
    ''' right lies within maxiEndDistanceAllowed of that end. Distances are totalWallLength minus
    ''' the panel's EndX, and for an alternate segment only its first panel is examined.
    ''' </summary>
    Friend Function RemoveRightEndBracing(ByVal maxiEndDistanceAllowed As Single, ByVal IRCProvidedLengthRatio As Single, ByVal totalWallLength As Single) As Boolean
        Dim dist As Single
        ' 1E9 means not found; if no second panel exists, the larger distance keeps this value and
        ' nothing is removed unless the limit is larger still.
        Dim rightMostPanelEndX As Single = 1000000000.0
        Dim largerRightMostPanelEndX As Single = 1000000000.0
        ' Pass 1 scans from the last segment for the rightmost applied panel: either an alternate
        ' segment's first panel or an applied IRCStandard sub-segment, with sub-segments checked
        ' from the right.
        For i As Integer = _optiWallSegments.count - 1 To 0 Step -1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.AlternatePanelApplied Then
                rightMostPanelEndX = totalWallLength - wallSegment.AlternateBracingPanels(0).EndX
                Exit For
            Else

                If wallSegment.IRCBracingPanelApplied Then
                    Dim optimumSegmentFound As Boolean = False
                    For j As Integer = wallSegment.SubSegments.count - 1 To 0 Step -1
                        Dim optimumSegment = wallSegment.SubSegments.item(j)
                        If optimumSegment.IRCStandardPanelApplied = True AndAlso optimumSegment.SubSegmentType = TypeOfSubSegment.IRCStandard Then
                            rightMostPanelEndX = (totalWallLength - optimumSegment.EndX)
                            optimumSegmentFound = True
                            Exit For
                        End If
                    Next
                    If optimumSegmentFound Then Exit For
                End If
            End If
        Next
        ' Pass 2 repeats the scan but takes the first panel whose distance is strictly greater
        ' than that of the rightmost panel, so a panel at the same distance is passed over.
        ' Example: a total of 40 with the rightmost EndX at 38 gives 2, and a next EndX of 30
        ' gives 10.
        For i As Integer = _optiWallSegments.count - 1 To 0 Step -1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.AlternatePanelApplied Then
                dist = totalWallLength - wallSegment.AlternateBracingPanels(0).EndX
                If dist > rightMostPanelEndX Then
                    largerRightMostPanelEndX = dist
                    Exit For
                End If
            Else
                If wallSegment.IRCBracingPanelApplied Then
                    Dim optimumSegmentFound As Boolean = False
                    For k As Integer = wallSegment.SubSegments.count - 1 To 0 Step -1
                        Dim optimumSegment = wallSegment.SubSegments.item(k)
                        If optimumSegment.IRCStandardPanelApplied = True AndAlso optimumSegment.SubSegmentType = TypeOfSubSegment.IRCStandard Then
                            dist = totalWallLength - optimumSegment.EndX
                            If dist > rightMostPanelEndX Then
                                largerRightMostPanelEndX = dist
                                optimumSegmentFound = True
                                Exit For
                            End If
                        End If
                    Next
                    If optimumSegmentFound Then Exit For
                End If
            End If
        Next
        ' With the example above and a limit of 8, 10 exceeds it and the rightmost panel stays;
        ' with a limit of 12 the rightmost panel is removed.
        If largerRightMostPanelEndX > maxiEndDistanceAllowed Then Exit Function
        ' Pass 3 repeats the pass 1 scan, switches off the panel it finds, and then has that
        ' segment update itself for the removed bracing.
        For i As Integer = _optiWallSegments.count - 1 To 0 Step -1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.AlternatePanelApplied Then
                ' For an alternate segment the segment-level flag is cleared, which covers all of
                ' its alternate panels rather than a single one.
                wallSegment.AlternatePanelApplied = False
                wallSegment.UpdateWallLineRemoveBracing(IRCProvidedLengthRatio)
                Exit For
            Else
                If wallSegment.IRCBracingPanelApplied Then
                    Dim optimumSegmentFound As Boolean = False
                    For j As Integer = wallSegment.SubSegments.count - 1 To 0 Step -1
                        Dim optimumSegment = wallSegment.SubSegments.item(j)
                        If optimumSegment.IRCStandardPanelApplied = True AndAlso optimumSegment.SubSegmentType = TypeOfSubSegment.IRCStandard Then
                            optimumSegment.IRCStandardPanelApplied = False
                            wallSegment.UpdateWallLineRemoveBracing(IRCProvidedLengthRatio)
                            optimumSegmentFound = True
                            Exit For
                        End If
                    Next
                    If optimumSegmentFound Then Exit For
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Mirror of RemoveRightEndBracing for the left end: distances are the panels' StartX measured
    ''' from 0, segments are scanned upward from index 0, and sub-segments are read in enumeration
    ''' order.
    ''' </summary>
    Friend Function RemoveLeftEndBracing(ByVal maxiEndDistanceAllowed As Single, ByVal IRCProvidedLengthRatio As Single) As Boolean
        Dim dist As Single
        Dim leftMostPanelStartX As Single = 1000000000.0
        ' Same not-found sentinel as on the right side; if no second panel exists, removal is
        ' skipped.
        Dim largerLeftMostPanelStartX As Single = 1000000000.0
        For i As Integer = 0 To _optiWallSegments.count - 1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.AlternatePanelApplied Then
                leftMostPanelStartX = wallSegment.AlternateBracingPanels(0).StartX
                Exit For
            Else
                If wallSegment.IRCBracingPanelApplied Then
                    Dim optimumSegmentFound As Boolean = False
                    For Each optimumSegment As IOptimumSegment In wallSegment.SubSegments
                        If optimumSegment.IRCStandardPanelApplied = True AndAlso optimumSegment.SubSegmentType = TypeOfSubSegment.IRCStandard Then
                            leftMostPanelStartX = optimumSegment.StartX
                            optimumSegmentFound = True
                            Exit For
                        End If
                    Next
                    If optimumSegmentFound Then Exit For
                End If
            End If
        Next
        ' Finds the first panel from the left that starts strictly farther from 0 than the
        ' leftmost panel, which is the candidate new left end.
        For i As Integer = 0 To _optiWallSegments.count - 1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.AlternatePanelApplied Then
                dist = wallSegment.AlternateBracingPanels(0).StartX
                If dist > leftMostPanelStartX Then
                    largerLeftMostPanelStartX = dist
                    Exit For
                End If
            Else
                If wallSegment.IRCBracingPanelApplied Then
                    Dim optimumSegmentFound As Boolean = False
                    For Each optimumSegment As IOptimumSegment In wallSegment.SubSegments
                        If optimumSegment.IRCStandardPanelApplied = True AndAlso optimumSegment.SubSegmentType = TypeOfSubSegment.IRCStandard Then
                            dist = optimumSegment.StartX
                            If dist > leftMostPanelStartX Then
                                largerLeftMostPanelStartX = dist
                                optimumSegmentFound = True
                                Exit For
                            End If
                        End If
                    Next
                    If optimumSegmentFound Then Exit For
                End If
            End If
        Next
        ' Example: a leftmost StartX of 1 and a next StartX of 9 with a limit of 8 means 9 exceeds
        ' the limit, so nothing is removed.
        If largerLeftMostPanelStartX > maxiEndDistanceAllowed Then Exit Function
        For i As Integer = 0 To _optiWallSegments.count - 1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.AlternatePanelApplied Then
                wallSegment.AlternatePanelApplied = False
                wallSegment.UpdateWallLineRemoveBracing(IRCProvidedLengthRatio)
                Exit For
            End If
            ' There is no Else here, but the Exit For above means an alternate segment that was
            ' just cleared never reaches this check.
            If wallSegment.IRCBracingPanelApplied Then
                Dim optimumSegmentFound As Boolean = False
                For Each optimumSegment As IOptimumSegment In wallSegment.SubSegments
                    If optimumSegment.IRCStandardPanelApplied = True AndAlso optimumSegment.SubSegmentType = TypeOfSubSegment.IRCStandard Then
                        optimumSegment.IRCStandardPanelApplied = False
                        wallSegment.UpdateWallLineRemoveBracing(IRCProvidedLengthRatio)
                        optimumSegmentFound = True
                        Exit For
                    End If
                Next
                If optimumSegmentFound Then Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Allows removal only when provided length exceeds required length by at least one minimum IRC
    ''' panel and no IRCStandard segment with bracing applied has an applied remainder sub-segment.
    ''' Example: provided 17, required 14 and a minimum of 4 give a surplus of 3, so the result is
    ''' False; with provided 20 the surplus is 6 and the remainder check decides.
    ''' </summary>
    Friend Function NeedToRemoveBracedPanel(ByVal providedLength As Single, ByVal requiredLength As Single, ByVal minimumLengthIRCPanel As Single) As Boolean
        Dim extraRemainder As Boolean = False

        If providedLength - requiredLength < minimumLengthIRCPanel Then Return False

        For i As Integer = 0 To _optiWallSegments.count - 1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard AndAlso wallSegment.IRCBracingPanelApplied Then
                For Each subSegment As IOptimumSegment In wallSegment.SubSegments
                    ' The scan continues after a match, but a single applied remainder anywhere is
                    ' enough to return False.
                    If subSegment.IRCStandardPanelApplied AndAlso subSegment.SubSegmentType = TypeOfSubSegment.IRCRemainder Then
                        extraRemainder = True
                    End If
                Next
            End If
        Next
        If extraRemainder Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Sums GetBracedProvidedLength over all segments after calling UpdateWallLine on each one at
    ''' the given ratio, so calling this also runs that update; an empty list gives 0.
    ''' </summary>
    Friend Function ProvidedLength(ByVal IRCProvidedLengthRatio As Single) As Single
        Dim bracedPhysicalLength As Single
        Dim total As Single
        For i As Integer = 0 To _optiWallSegments.count - 1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            wallSegment.UpdateWallLine(IRCProvidedLengthRatio)
            ' Despite the variable's name, it holds the provided length, and that is what the
            ' total sums.
            bracedPhysicalLength = wallSegment.GetBracedProvidedLength()
            total = total + bracedPhysicalLength
        Next
        Return total
    End Function

    ''' <summary>
    ''' Passes the ratio to each segment in index order and changes nothing at this level itself.
    ''' </summary>
    Friend Sub ReGroupIRCSubSegments(ByVal IRCProvidedLengthRatio As Single)
        For i As Integer = 0 To _optiWallSegments.count - 1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            wallSegment.ReGroupIRCSubSegments(IRCProvidedLengthRatio)
        Next
    End Sub

    ''' <summary>
    ''' Completes the first IRCStandard segment from the left whose unbraced length is above 0 but
    ''' below one minimum panel, and returns True; returns False if no segment qualifies. Example
    ''' with a minimum of 4: an unbraced length of 2.5 qualifies, while 0 and 4 do not.
    ''' </summary>
    Friend Function FillinRemainderLeft(ByVal minimumLengthIRCPanel As Single) As Boolean
        For i As Integer = 0 To _optiWallSegments.count - 1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard AndAlso wallSegment.GetUnbracedPhysicalLength() > 0 AndAlso wallSegment.GetUnbracedPhysicalLength() < minimumLengthIRCPanel Then
                wallSegment.CompleteFillIRCPanel()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same test as FillinRemainderLeft, scanning from the last segment.
    ''' </summary>
    Friend Function FillinRemainderRight(ByVal minimumLengthIRCPanel As Single) As Boolean
        For i As Integer = _optiWallSegments.count - 1 To 0 Step -1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard AndAlso wallSegment.GetUnbracedPhysicalLength() > 0 AndAlso wallSegment.GetUnbracedPhysicalLength() < minimumLengthIRCPanel Then
                wallSegment.CompleteFillIRCPanel()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Completes the first IRCStandard segment from the left whose unbraced length equals exactly
    ''' one minimum panel; the test is exact Single equality, so 3.9999 against 4 fails. Together
    ''' with the FillinRemainder methods, this covers unbraced lengths up to and including one
    ''' minimum panel.
    ''' </summary>
    Friend Function FillinLastStandardLeft(ByVal minimumLengthIRCPanel As Single) As Boolean
        For i As Integer = 0 To _optiWallSegments.count - 1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard AndAlso wallSegment.GetUnbracedPhysicalLength() = minimumLengthIRCPanel Then
                wallSegment.CompleteFillIRCPanel()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Right-to-left counterpart of FillinLastStandardLeft.
    ''' </summary>
    Friend Function FillinLastStandardRight(ByVal minimumLengthIRCPanel As Single) As Boolean
        For i As Integer = _optiWallSegments.count - 1 To 0 Step -1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard AndAlso wallSegment.GetUnbracedPhysicalLength() = minimumLengthIRCPanel Then
                wallSegment.CompleteFillIRCPanel()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Switches on the panel that GetSurroundingPanelLeft returns for the first IRCStandard segment
    ''' that has one, and returns True; Nothing means that segment has no candidate, and the scan
    ''' moves on. Only the flag is set here; UpdateWallLine is not called, and ProvidedLength calls
    ''' it for each segment.
    ''' </summary>
    Friend Function FillinSurroundedPanelLeft() As Boolean
        For i As Integer = 0 To _optiWallSegments.count - 1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                Dim panel As IOptimumSegment = wallSegment.GetSurroundingPanelLeft()
                If panel IsNot Nothing Then
                    panel.IRCStandardPanelApplied = True
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Right-to-left counterpart, using GetSurroundingPanelRight.
    ''' </summary>
    Friend Function FillinSurroundedPanelRight() As Boolean
        For i As Integer = _optiWallSegments.count - 1 To 0 Step -1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                Dim panel As IOptimumSegment = wallSegment.GetSurroundingPanelRight()
                If panel IsNot Nothing Then
                    panel.IRCStandardPanelApplied = True
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same pattern with GetAdjacentPanelLeft; at most one panel changes per call.
    ''' </summary>
    Friend Function FillinAdjacentPanelLeft() As Boolean
        For i As Integer = 0 To _optiWallSegments.count - 1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                Dim panel As IOptimumSegment = wallSegment.GetAdjacentPanelLeft()
                If panel IsNot Nothing Then
                    panel.IRCStandardPanelApplied = True
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Counterpart using GetAdjacentPanelRight, scanning from the last segment.
    ''' </summary>
    Friend Function FillinAdjacentPanelRight() As Boolean
        For i As Integer = _optiWallSegments.count - 1 To 0 Step -1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                Dim panel As IOptimumSegment = wallSegment.GetAdjacentPanelRight()
                If panel IsNot Nothing Then
                    panel.IRCStandardPanelApplied = True
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same pattern with GetEndPanelLeft.
    ''' </summary>
    Friend Function FillinEndPanelLeft() As Boolean
        For i As Integer = 0 To _optiWallSegments.count - 1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                Dim panel As IOptimumSegment = wallSegment.GetEndPanelLeft()
                If panel IsNot Nothing Then
                    panel.IRCStandardPanelApplied = True
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same pattern with GetEndPanelRight, scanning from the last segment.
    ''' </summary>
    Friend Function FillinEndPanelRight() As Boolean
        For i As Integer = _optiWallSegments.count - 1 To 0 Step -1
            Dim wallSegment As IOptimumWallSegment = _optiWallSegments.item(i)
            If wallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                Dim panel As IOptimumSegment = wallSegment.GetEndPanelRight()
                If panel IsNot Nothing Then
                    panel.IRCStandardPanelApplied = True
                    Return True
                End If
            End If
        Next
        Return False
    End Function

End Class
