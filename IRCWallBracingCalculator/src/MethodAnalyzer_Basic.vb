Partial Friend Class MethodAnalyzer_Basic
    Implements IMethodAnalyzer


    Private _AnalysisUtilities As IMethodAnalyzerUtilities = MethodAnalyzerUtilities.getInstance()

#Region "Factory"

    Private Sub New()

    End Sub

    ''' <summary>
    ''' Every call returns a new analyzer, so no state is shared between callers.
    ''' </summary>
    Public Shared Function getInstance() As IMethodAnalyzer
        Return New MethodAnalyzer_Basic()
    End Function

#End Region


#Region "Methods - Temp wall bracing"

    '--STRATEGY 1--
    'This function retuns the temp wall bracing data for the corresponding WallSegments, so that we can use it later on 
    'for analyzing the IRC sufficiency
    'Input Method wall segments
    'Output Wall bracing input
    '   2. filling the wall bracing input with IRC standard & Alternate panels
    '       a. Fill the wall bracing input with the missing segments (IRC Standard & Alternate panels) 
    '           of WallSegments
    Friend Function GetTempWallBracingOutput(methodWallSegments As WallSegments) As IIRCWallBracingOutput

        ' Panels and unbraced walls from all segments are flattened into one output in segment
        ' order. The segments themselves are not changed.
        Dim TempwallBracingOutput As IIRCWallBracingOutput = IRCWallBracingOutput.getinstance

        For Each oWallSegment As IWallSegment In methodWallSegments

            For Each oIRCBracingPanel As IIRCStandardBracingPanel In oWallSegment.StandardIRCBracingPanels
                TempwallBracingOutput.StandardIRCBracingPanels.add(oIRCBracingPanel)
            Next

            For Each oAlternateBracingPanel As IAlternateBracingPanel In oWallSegment.AlternateBracingPanels
                TempwallBracingOutput.AlternateWallBracingPanels.add(oAlternateBracingPanel)
            Next

            For Each oUnbracedWall As ISegment In oWallSegment.UnbracedWalls
                TempwallBracingOutput.UnbracedWalls.Add(oUnbracedWall)
            Next

        Next

        Return TempwallBracingOutput

    End Function

    Friend Sub FillSegemtnsForLargeOpening(numberOfOpenings As Integer, _
                                            alternatePanelLength As Integer, _
                                            MinimumPanelWidth As Single, _
                                            wallHeight As Double, _
                                            ByRef methodWallSegments As WallSegments)
        'If there is a gap in BracingPanels around an opening there could be two panels
        'that could be joined(beside) to make one bigger bracing panel, 
        'we dont need two bracing methods besides opening.
        'we can use alternate BracingPanels for that purpose.

        'Input - MethodWallSegments , numberOfOpenings
        'Output - wallSegments with new alternate BracingPanels 
        Dim bracingLengthOnGapSegments As Single

        Dim currentSegment, nextSegment As IWallSegment

        currentSegment = WallSegment.getInstance()
        nextSegment = WallSegment.getInstance()

        Dim panelAdded As Boolean

        ' The loop reads index i + 1, so the collection must hold at least numberOfOpenings + 1
        ' segments.
        For i As Integer = 0 To numberOfOpenings - 1
            currentSegment = methodWallSegments(i)
            nextSegment = methodWallSegments(i + 1)

            ' The span runs from the current segment's start to the next segment's end, so it
            ' covers both segments and whatever lies between them.
            bracingLengthOnGapSegments = nextSegment.EndX - currentSegment.StartX

            If currentSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel OrElse _
                currentSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                If nextSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel OrElse _
                    nextSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then

                    ' Pairs where either side already carries an alternate panel are skipped.
                    If Not currentSegment.AlternatePanelApplied AndAlso Not nextSegment.AlternatePanelApplied Then

                        ' Half of each neighbour's panel length is removed from the span. For
                        ' example, an alternate panel of 24 and a standard width of 48 give 12 +
                        ' 24 = 36, so a span of 120 is compared as 84.
                        Dim BracingLengthWithOpening As Double

                        If currentSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then
                            BracingLengthWithOpening = 0.5 * alternatePanelLength
                        Else
                            BracingLengthWithOpening = 0.5 * MinimumPanelWidth
                        End If

                        If nextSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then
                            BracingLengthWithOpening += 0.5 * alternatePanelLength
                        Else
                            BracingLengthWithOpening += 0.5 * MinimumPanelWidth
                        End If

                        panelAdded = False
                        If (bracingLengthOnGapSegments - BracingLengthWithOpening >= _AnalysisUtilities.GetInteriorMaxiDistance()) Then
                            'alternate bracingPanels can be fit to the gap
                            If currentSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then
                                If Not currentSegment.AlternatePanelApplied Then
                                    CreateAlternateBracingPanelRightEnd(methodWallSegments, i, wallHeight)
                                    panelAdded = True
                                End If
                            End If

                            If nextSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then
                                If Not nextSegment.AlternatePanelApplied Then
                                    CreateAlternateBracingPanelLeftEnd(methodWallSegments, i + 1, wallHeight)
                                    panelAdded = True
                                End If
                            End If
                        End If
                        ' Processing stops at the first pair where any panel was added, so one
                        ' call fills at most one gap.
                        If panelAdded Then
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
    End Sub
#End Region


#Region "Methods - distance check & end panels"

    Friend Sub CheckEndPanelRule(maximumDistanceAllowed As Integer, _
                                  numberOfOpenings As Integer, _
                                  totalWallLength As Single, _
                                  wallHeight As Double, _
                                  ByRef ref_methodWallSegments As WallSegments, _
                                  ByRef out_bracingLengthForAlterPanels As Single, _
                                  ByRef out_okToRightEnd As Boolean, _
                                  ByRef out_OkToLeftEnd As Boolean, _
                                  ByRef out_warningMessages As IGWCollection(Of IRCProblemMessage))

        Dim startDistance As Single = 0.0
        Dim endDistance As Single
        Dim okToAddAntoherEndInfillPanel As Boolean
        okToAddAntoherEndInfillPanel = False

        'Check the Left End of wall
        '-Add missing panels if necessary
        out_bracingLengthForAlterPanels = 0.0
        out_OkToLeftEnd = True
        out_okToRightEnd = True

        Dim i As Integer
        ' Panels are only added at the left end when the leftmost panel is farther than the
        ' allowed distance from the wall start. The first unapplied alternate segment, scanning
        ' from the left, that starts within that distance gets a panel at its left edge.
        If ref_methodWallSegments.DistanceToLeftMostPanel > maximumDistanceAllowed Then
            For i = 0 To numberOfOpenings
                If SegmentIsAnUnappliedAlternatePanel(ref_methodWallSegments(i)) Then
                    If ref_methodWallSegments(i).StartX <= maximumDistanceAllowed Then
                        CreateAlternateBracingPanelLeftEnd(ref_methodWallSegments, i, wallHeight)
                        okToAddAntoherEndInfillPanel = True
                        out_OkToLeftEnd = True
                        Exit For
                    End If
                End If
                ' The flag is cleared on every iteration before a match is found. It only ends
                ' True when a panel was actually added, or when no end check was needed.
                If Not okToAddAntoherEndInfillPanel Then
                    out_OkToLeftEnd = False
                End If
            Next
        End If

        'Check the Right End of wall
        '-Add a missing panel if necessary
        okToAddAntoherEndInfillPanel = False

        If ref_methodWallSegments.DistanceToRightMostPanel(totalWallLength) > maximumDistanceAllowed Then
            For i = numberOfOpenings To 0 Step -1
                If SegmentIsAnUnappliedAlternatePanel(ref_methodWallSegments(i)) Then
                    ' The distance is measured from the segment end to the wall end. For example,
                    ' a wall of 480 with EndX 400 gives 80.
                    endDistance = totalWallLength - ref_methodWallSegments(i).EndX
                    If endDistance <= maximumDistanceAllowed Then
                        CreateAlternateBracingPanelRightEnd(ref_methodWallSegments, i, wallHeight)
                        okToAddAntoherEndInfillPanel = True
                        out_okToRightEnd = True
                        Exit For
                    End If
                End If
                If Not okToAddAntoherEndInfillPanel Then
                    out_okToRightEnd = False
                End If
            Next
        End If

        'Calculate the extra bracing length needed if any end panels are added
        For i = 0 To numberOfOpenings
            If ref_methodWallSegments(i).AlternatePanelApplied Then
                out_bracingLengthForAlterPanels = out_bracingLengthForAlterPanels + 48
            End If
        Next

    End Sub

    ''' <summary>
    ''' This returns True only for an AlternatePanel segment that does not yet carry an alternate
    ''' panel.
    ''' </summary>
    Friend Function SegmentIsAnUnappliedAlternatePanel(Segment As IWallSegment) As Boolean

        SegmentIsAnUnappliedAlternatePanel = True

        If Segment.WallSegmentType <> TypeOfWallSegment.AlternatePanel Then
            SegmentIsAnUnappliedAlternatePanel = False
        End If

        If Segment.AlternatePanelApplied Then
            SegmentIsAnUnappliedAlternatePanel = False
        End If

    End Function

    Friend Sub CheckDistanceBetweenPanels(numberOfOpenings As Integer, _
                                           MinimumPanelWidth As Single, _
                                            openingSegments As Segments, _
                                            wallHeight As Double, _
                                            totalWallLength As Single, _
                                            alternatePanelLength As Integer, _
                                            ByRef out_methodWallSegments As WallSegments, _
                                            ByRef out_bracingLengthInterAlterPanels As Single, _
                                            ByRef out_okInterDistance As Boolean, _
                                            ByRef out_warningMessages As IGWCollection(Of IRCProblemMessage))

        out_bracingLengthInterAlterPanels = 0.0
        out_okInterDistance = True

        ' Without openings the method leaves the spacing result True and adds no length.
        If numberOfOpenings = 0 Then
            Exit Sub
        End If

        Dim distanceBetweenAlternatePanels As Single

        Dim currentBracedWall, nextBracedWall As IWallSegment

        currentBracedWall = WallSegment.getInstance()
        nextBracedWall = WallSegment.getInstance()

        'This loop will exectute as long as we can add extra alternate panels in between
        'braced walls.
        Dim ok As Boolean = True

        Dim i As Integer

        ' Each pass adds at most one alternate panel and then rescans every segment, because a new
        ' panel changes which braced walls are neighbours. The loop ends because each success
        ' marks one more segment as applied, so the pool of candidates only shrinks.
        While ok

            Dim panelCount As Integer = 0
            ' The array is sized numberOfOpenings + 1. That is enough because at most that many
            ' segments, indices 0 to numberOfOpenings, are scanned.
            Dim panelIndex(numberOfOpenings) As Integer
            For i = 0 To numberOfOpenings
                If out_methodWallSegments(i).IRCBracingPanelApplied OrElse out_methodWallSegments(i).AlternatePanelApplied Then
                    panelIndex(panelCount) = i
                    panelCount += 1
                End If
            Next

            ' With a single braced segment there is no spacing to check. With none, the pair loop
            ' below does not run, ok stays False, and the result is also True.
            If panelCount = 1 Then
                out_okInterDistance = True
                Exit Sub
            End If

            ok = False

            ' After Exit For, currentBracedWall and nextBracedWall still hold the first pair whose
            ' spacing is too large. OKAddAlternatePanel below works on exactly that pair, so the
            ' loop must stop on the first violation.
            For i = 0 To panelCount - 2
                currentBracedWall = out_methodWallSegments(panelIndex(i))
                nextBracedWall = out_methodWallSegments(panelIndex(i + 1))

                distanceBetweenAlternatePanels = distanceBetweenBracedWalls(MinimumPanelWidth, _
                                                                             currentBracedWall, _
                                                                             nextBracedWall)
                If distanceBetweenAlternatePanels > _AnalysisUtilities.GetInteriorMaxiDistance() Then
                    'If the distance exceeds maximum we must add one or more alternate panels 
                    '=> this flag is to close loop
                    'and a new check will happen to check if there still is a missing panel in between
                    'braced walls, or if other panels need to be added.
                    ok = True
                    Exit For
                End If

            Next

            If ok Then
                'So there is a missing panel, we must try to add one or more alternate panels
                If Not OKAddAlternatePanel(MinimumPanelWidth, _
                                           alternatePanelLength, _
                                           wallHeight, _
                                           currentBracedWall, _
                                           nextBracedWall, _
                                           totalWallLength, _
                                           out_methodWallSegments) Then

                    ' Utilities.isOkAddMessage decides whether message 19 goes into the warning
                    ' list.
                    If Utilities.isOkAddMessage(19, out_warningMessages) Then
                        out_warningMessages.Add(New IRCProblemMessage(19, _
                                                         IRCProblemMessage.DistanceBetweenBracedWallPanels))
                    End If

                    out_okInterDistance = False
                    Exit Sub
                End If
                ' Each added panel counts as a fixed 48 of bracing length.
                out_bracingLengthInterAlterPanels = out_bracingLengthInterAlterPanels + 48
            Else
                out_okInterDistance = True
            End If
        End While

    End Sub

    ' Returns the distance between the unbraced wall on the right side of this bracedwall
    ' to the unbraced wall on the left side of the endBracedWall
    Friend Function distanceBetweenBracedWalls(MinimumPanelWidth As Single, startBracedWall As IWallSegment, endBracedWall As IWallSegment) As Single
        Dim distance As Single

        ' Spacing is measured between reference points, not between segment edges. For an IRC
        ' panel the point is half of MinimumPanelWidth inside the segment edge. For an applied
        ' alternate panel it is the centre of the first panel. For example, start EndX 100 and end
        ' StartX 400 with width 48 give 424 - 76 = 348.
        distance = getEndUnbracedWallLocation(MinimumPanelWidth, endBracedWall) - getStartUnbracedWallLocation(MinimumPanelWidth, startBracedWall)

        Return distance

    End Function
    Friend Function getStartUnbracedWallLocation(MinimumPanelWidth As Single, startBracedWall As IWallSegment) As Single
        Dim startLocation As Single

        If startBracedWall.IRCBracingPanelApplied Then
            Dim lengthOfBracedWallForUnbracedWallLocation As Double
            lengthOfBracedWallForUnbracedWallLocation = getPanelLengthForUnbracedWallLocation(MinimumPanelWidth, startBracedWall)

            startLocation = startBracedWall.EndX - 0.5 * lengthOfBracedWallForUnbracedWallLocation

        ElseIf startBracedWall.AlternatePanelApplied Then
            ' AlternatePanelApplied is expected to come with at least one entry in
            ' AlternateBracingPanels. When IRCBracingPanelApplied is also set, the IRC rule above
            ' takes precedence. When neither flag is set, the location stays 0.
            startLocation = startBracedWall.AlternateBracingPanels(0).CenterX
        End If

        Return startLocation
    End Function

    Friend Function getEndUnbracedWallLocation(MinimumPanelWidth As Single, endBracedWall As IWallSegment) As Single
        Dim endLocation As Single

        If endBracedWall.IRCBracingPanelApplied Then
            Dim lengthOfBracedWall As Double

            lengthOfBracedWall = getPanelLengthForUnbracedWallLocation(MinimumPanelWidth, endBracedWall)

            endLocation = endBracedWall.StartX + 0.5 * lengthOfBracedWall

        ElseIf endBracedWall.AlternatePanelApplied Then
            endLocation = endBracedWall.AlternateBracingPanels(0).CenterX
        End If

        Return endLocation

    End Function

    Friend Function getPanelLengthForUnbracedWallLocation(MinimumPanelWidth As Single, bracedWall As IWallSegment) As Double
        ' The bracedWall argument has no effect. Every IRC panel is treated as MinimumPanelWidth
        ' long for spacing.
        Return MinimumPanelWidth
    End Function

#End Region


#Region "Methods - Alterante Panel Creator"


    ' Checks for a location between the two bracedwalls that can fit an alternate panel
    ' if it does, it adds it and returns true
    ' if it doesnt, it returns false
    Friend Function OKAddAlternatePanel(MinimumPanelWidth As Single, _
                                         alternatePanelLength As Integer, _
                                         wallHeight As Double, _
                                         startBracedWall As IWallSegment, _
                                         endBracedWall As IWallSegment, _
                                         totalWallLength As Single, _
                                         ByRef methodWallSegments As WallSegments) As Boolean


        Dim distance As Single
        Dim panelsNeeded As Integer
        Dim panelSeperation As Single
        Dim targetLocation As Single
        Dim alternatePanelIndex As Integer

        distance = distanceBetweenBracedWalls(MinimumPanelWidth, startBracedWall, endBracedWall)

        ' The gap is split into equal parts no longer than the interior maximum. The first part's
        ' end is the target centre for the new panel. For example, distance 348 with a maximum of
        ' 300 gives 2 panels, a separation of 174, and a target of start location + 174.
        panelsNeeded = CInt(Math.Ceiling(distance / _AnalysisUtilities.GetInteriorMaxiDistance()))

        panelSeperation = distance / panelsNeeded

        targetLocation = getStartUnbracedWallLocation(MinimumPanelWidth, startBracedWall) + panelSeperation

        ' find pass the index of the segment to be replaced, pass on the information needed to replace it and return where it is successful
        alternatePanelIndex = getIndexOfBestWallSegment(targetLocation, methodWallSegments, alternatePanelLength, totalWallLength, MinimumPanelWidth, startBracedWall)

        ' A -1 from the index search, or any index outside the collection, means no candidate
        ' fits.
        If alternatePanelIndex < 0 OrElse alternatePanelIndex > methodWallSegments.count() - 1 Then
            Return False
        End If

        Dim segmentToBeReplaced As IWallSegment = methodWallSegments(alternatePanelIndex)

        If segmentToBeReplaced IsNot Nothing Then
            Select Case True

                ' A panel must not be placed in either of the two braced walls whose spacing is
                ' being fixed. Such a placement would not shorten the gap.
                Case segmentToBeReplaced Is startBracedWall
                    Return False
                Case segmentToBeReplaced Is endBracedWall
                    Return False
                Case Else

                    CreateAlternateBracingPanel(methodWallSegments, alternatePanelIndex, wallHeight, totalWallLength)

                    Return True
            End Select

        End If

        Return False

    End Function

    ' given the targetLocation where a new alternatepanel's center should be placed and the total lenth of wall, return the index to the left or right of that point
    Friend Function getIndexOfBestWallSegment(targetLocation As Single, methodWallSegments As WallSegments, alternatePanelLength As Integer, totalWallLength As Single, MinimumPanelWidth As Single, startBracedWall As IWallSegment) As Integer

        Dim leftIndex As Integer = getBestWallIndexLeft(targetLocation, methodWallSegments, totalWallLength)
        Dim rightIndex As Integer = getBestWallIndexRight(targetLocation, methodWallSegments, totalWallLength)

        Dim rightDistanceToBracedWall As Single
        Dim rightPanelCenter As Single
        Dim centerOfLastBracedWall As Single = getStartUnbracedWallLocation(MinimumPanelWidth, startBracedWall)

        If rightIndex <> -1 Then
            rightPanelCenter = getCenterOfAlternatePanel(totalWallLength, methodWallSegments(rightIndex))
            rightDistanceToBracedWall = methodWallSegments(rightIndex).StartX - startBracedWall.EndX

            ' The right candidate is dropped when its centre is more than the maximum beyond the
            ' start reference point. It is also dropped when the gap from the start wall's EndX to
            ' its StartX leaves less than one alternatePanelLength of the maximum. The left
            ' candidate is bounded by the start reference point below.
            If ((rightPanelCenter - centerOfLastBracedWall) > _AnalysisUtilities.GetInteriorMaxiDistance() OrElse _
                  rightDistanceToBracedWall > (_AnalysisUtilities.GetInteriorMaxiDistance() - alternatePanelLength)) Then
                rightIndex = -1
            End If

        End If

        ' A left candidate at or before the start reference point lies outside the gap.
        If leftIndex <> -1 AndAlso getCenterOfAlternatePanel(totalWallLength, methodWallSegments(leftIndex)) <= centerOfLastBracedWall Then
            leftIndex = -1
        End If

        If leftIndex = -1 AndAlso rightIndex = -1 Then
            Return -1
        ElseIf leftIndex = -1 Then
            Return rightIndex
        ElseIf rightIndex = -1 Then
            Return leftIndex
        End If


        'else both are not equal to -1
        Dim leftPanelCenter As Single = getCenterOfAlternatePanel(totalWallLength, methodWallSegments(leftIndex))

        Dim leftDistance As Single = targetLocation - leftPanelCenter
        Dim rightDistance As Single = rightPanelCenter - targetLocation

        ' The candidate whose centre is closer to the target wins. On equal distances the left
        ' candidate is chosen.
        If leftDistance > rightDistance Then
            Return rightIndex
        Else
            Return leftIndex
        End If

    End Function

    Friend Function getBestWallIndexLeft(targetLocation As Single, methodWallSegments As WallSegments, totalWallLength As Single) As Integer
        Dim indexOfAlternatePanel As Integer
        Dim centerOfAlternatePanel As Single
        Dim candidateSegment As IWallSegment


        ' This scans from the right and returns the last unapplied alternate segment whose panel
        ' centre is at or left of the target. The result is -1 when none exists.
        For indexOfAlternatePanel = methodWallSegments.count() - 1 To 0 Step -1

            candidateSegment = methodWallSegments(indexOfAlternatePanel)

            If candidateSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel _
            AndAlso candidateSegment.AlternatePanelApplied = False Then

                centerOfAlternatePanel = getCenterOfAlternatePanel(totalWallLength, candidateSegment)

                If (targetLocation - centerOfAlternatePanel) >= 0 Then
                    Return indexOfAlternatePanel
                End If

            End If

        Next

        Return -1

    End Function

    Friend Function getBestWallIndexRight(targetLocation As Single, methodWallSegments As WallSegments, totalWallLength As Single) As Integer

        Dim indexOfAlternatePanel As Integer
        Dim centerOfAlternatePanel As Single
        Dim candidateSegment As IWallSegment

        ' This scans from the left and returns the first unapplied alternate segment whose panel
        ' centre is at or right of the target. The result is -1 when none exists.
        For indexOfAlternatePanel = 0 To (methodWallSegments.count() - 1)

            candidateSegment = methodWallSegments(indexOfAlternatePanel)

            If candidateSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel _
            AndAlso candidateSegment.AlternatePanelApplied = False Then

                centerOfAlternatePanel = getCenterOfAlternatePanel(totalWallLength, candidateSegment)

                If (centerOfAlternatePanel - targetLocation) >= 0 Then
                    Return indexOfAlternatePanel
                End If

            End If

        Next


        Return -1
    End Function

    ' returns the X location of the center of an alternatePanel
    Public Function getCenterOfAlternatePanel(totalWallLength As Single, oWallSegment As IWallSegment) As Single
        Dim distanceX As Single
        ' The centre is predicted from the same left-half or right-half rule that
        ' CreateAlternateBracingPanel uses. That makes the predicted centre match where the panel
        ' is later built. For example, a segment from 0 to 60 with panel length 24 on a 480 wall
        ' has CenterX 30, so the panel sits at the start with centre 12.
        If oWallSegment.CenterX() <= 0.5 * totalWallLength Then
            distanceX = oWallSegment.StartX + 0.5 * oWallSegment.AlternatePanelLength
        Else
            distanceX = oWallSegment.EndX - 0.5 * oWallSegment.AlternatePanelLength
        End If

        Return distanceX
    End Function

    ' This function creates and alternate bracing panel on the specified location,
    '  it sets the neighbouring segments around the panel
    Friend Function CreateAlternateBracingPanel(ByRef methodWallSegments As WallSegments, segmentIndex As Integer, wallHeight As Double, totalWallLength As Single) As IAlternateBracingPanel

        Dim newAlternatePanel As IAlternateBracingPanel

        ' Segments in the left half get the panel at their start, and those in the right half at
        ' their end. A segment centred exactly at mid-wall counts as left.
        If (methodWallSegments(segmentIndex).CenterX <= 0.5 * totalWallLength) Then
            newAlternatePanel = CreateAlternateBracingPanelLeftEnd(methodWallSegments, segmentIndex, wallHeight)
        Else
            newAlternatePanel = CreateAlternateBracingPanelRightEnd(methodWallSegments, segmentIndex, wallHeight)
        End If
        Return newAlternatePanel
    End Function

    Friend Function CreateAlternateBracingPanelLeftEnd(ByRef methodWallSegments As WallSegments, segmentIndex As Integer, wallHeight As Double) As IAlternateBracingPanel

        Dim newAlternatePanel As IAlternateBracingPanel

        'Initialize the AlternateBracingPanel object.
        newAlternatePanel = AlternateBracingPanel.getInstance(wallHeight)

        newAlternatePanel.StartX = methodWallSegments(segmentIndex).StartX
        newAlternatePanel.EndX = methodWallSegments(segmentIndex).StartX + methodWallSegments(segmentIndex).AlternatePanelLength
        newAlternatePanel.BracingMethod = methodWallSegments(segmentIndex).AlternateBracingMethod

        'Add the alternate bracing panel to the wall segment.
        methodWallSegments(segmentIndex).AlternateBracingPanels.add(newAlternatePanel)
        methodWallSegments(segmentIndex).AlternatePanelApplied = True

        ' if the end of the segment is beyond the AlternatePanel then use unbraced wall

        Dim segmentLength As Single = methodWallSegments(segmentIndex).Length
        ' The part of the segment past the panel becomes an unbraced wall. When the segment is no
        ' longer than the panel, no unbraced piece is added.
        If segmentLength > methodWallSegments(segmentIndex).AlternatePanelLength Then

            Dim newSeg As ISegment = Segment.getInstance()

            newSeg.StartX = newAlternatePanel.EndX
            newSeg.EndX = methodWallSegments(segmentIndex).EndX

            methodWallSegments(segmentIndex).UnbracedWalls.Add(newSeg)

        End If

        Return newAlternatePanel

    End Function

    Friend Function CreateAlternateBracingPanelRightEnd(ByRef methodWallSegments As WallSegments, segmentIndex As Integer, wallHeight As Double) As IAlternateBracingPanel

        Dim newAlternatePanel As IAlternateBracingPanel

        'Initialize the AlternateBracingPanel object.
        newAlternatePanel = AlternateBracingPanel.getInstance(wallHeight)

        'Fill the alternate bracing panel's properties.
        newAlternatePanel.EndX = methodWallSegments(segmentIndex).EndX
        newAlternatePanel.StartX = methodWallSegments(segmentIndex).EndX - methodWallSegments(segmentIndex).AlternatePanelLength
        newAlternatePanel.BracingMethod = methodWallSegments(segmentIndex).AlternateBracingMethod

        'Add the alternate bracing panel to the wall segment.
        methodWallSegments(segmentIndex).AlternateBracingPanels.add(newAlternatePanel)
        methodWallSegments(segmentIndex).AlternatePanelApplied = True


        Dim segmentLength As Single = methodWallSegments(segmentIndex).Length

        ' The part of the segment before the panel becomes an unbraced wall, but only when the
        ' segment is longer than the panel.
        If segmentLength > methodWallSegments(segmentIndex).AlternatePanelLength Then

            Dim newSeg As ISegment = Segment.getInstance()

            newSeg.StartX = methodWallSegments(segmentIndex).StartX
            newSeg.EndX = newAlternatePanel.StartX

            methodWallSegments(segmentIndex).UnbracedWalls.Add(newSeg)

        End If
        Return newAlternatePanel

    End Function

    Friend Sub LocateExtraInteriorPanels(nWallSegments As Integer, _
                                          requiredLength As Single, _
                                          wallHeight As Double, _
                                          totalWallLength As Single, _
                                           ByRef methodWallSegments As WallSegments, _
                                           ByRef providedLength As Single)
        Dim j As Integer
        Dim count As Single

        ' Panels are added alternately from the leftmost and rightmost free alternate segment, so
        ' they fill in from both ends toward the middle. Each panel adds 48.
        While (providedLength < requiredLength)

            count = providedLength

            ' Indices 0 to nWallSegments are read, so the collection needs nWallSegments + 1
            ' entries.
            For j = 0 To nWallSegments
                If methodWallSegments(j).WallSegmentType = TypeOfWallSegment.AlternatePanel And _
                        methodWallSegments(j).AlternatePanelApplied = False Then
                    methodWallSegments(j).AlternatePanelApplied = True
                    providedLength = providedLength + 48
                    CreateAlternateBracingPanel(methodWallSegments, j, wallHeight, totalWallLength)
                    Exit For
                End If
            Next

            ' An unchanged length means no free alternate segment remains. Exiting here prevents
            ' an endless loop when the required length cannot be reached.
            If providedLength = count Then
                Exit While
            End If

            If providedLength < requiredLength Then
                count = providedLength
                For j = nWallSegments To 0 Step -1
                    If methodWallSegments(j).WallSegmentType = TypeOfWallSegment.AlternatePanel And _
                        methodWallSegments(j).AlternatePanelApplied = False Then
                        methodWallSegments(j).AlternatePanelApplied = True
                        providedLength = providedLength + 48
                        CreateAlternateBracingPanel(methodWallSegments, j, wallHeight, totalWallLength)
                        Exit For
                    End If
                Next

                If providedLength = count Then
                    Exit While
                End If
            End If

        End While

    End Sub

#End Region

#Region "Methods - Calculate Ratio "

    '-----------------------------------------------------------

    Friend Function getLengthUsedForIRCPanels(ProvidedLengthRatio As Single,
                                                minimumLengthIRCPanel As Single,
                                                ByRef methodWallSegments As WallSegments) As Single
        'As we use the available portion(PLR parameter) of the BracedWall Segment length (if they are longer than 32 inch) for IRC panels
        'the length of these panels must be specified to calculate how many alternate panels
        'we need to disperse among them.
        '
        'Take this BracedWall segments and :
        '   1. calculating the available length for IRC panels on them.
        '--Calculate only ircLength

        Dim ircPanelLength As Single = 0.0
        Dim providedIrcLength As Single = 0.0
        Dim BracedWallseg As WallSegment
        Dim ircsegment As IIRCStandardBracingPanel

        ' Each element is converted to the concrete WallSegment type. An element of another
        ' IWallSegment type raises an InvalidCastException.
        For Each BracedWallseg In methodWallSegments

            '-Panels size is in inches.

            If BracedWallseg.Length() >= minimumLengthIRCPanel _
                Then

                ' A segment at least minimumLengthIRCPanel long is used over its full length, and
                ' a standard panel is attached to it. Calling this again attaches a second panel
                ' to the same segment.
                ircPanelLength = ircPanelLength + BracedWallseg.Length()

                '--Fill IRCBracingPanel.

                ircsegment = IRCStandardBracingPanel.getInstance()

                ircsegment.StartX = BracedWallseg.StartX
                ircsegment.EndX = BracedWallseg.EndX
                BracedWallseg.StandardIRCBracingPanels.add(ircsegment)
                BracedWallseg.IRCBracingPanelApplied = True
            End If

        Next

        ' The summed length is scaled by the ratio. For example, segments of 48 and 96 with a
        ' minimum of 48 give 144, and a ratio of 0.5 gives 72.
        providedIrcLength = ircPanelLength * ProvidedLengthRatio

        Return providedIrcLength

    End Function


#End Region

End Class
