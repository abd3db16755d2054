' Lays out bracing panels along one wall line for a chosen bracing method and reports whether the
' braced length provided reaches the required length. AnalyzeMethod runs a fixed sequence.
' Openings are checked, and neighbouring wall segments may be re-sided. Each wall segment is then
' cut into sub-segments (standard panels, remainders, alternate panels, unusable pieces and
' openings), which are sorted and numbered. End and interior panels are chosen so panel centres
' stay within the interior spacing limit. The sub-segments are regrouped per wall segment, and
' more panels are added until the required length is met or nothing more fits. The placement and
' search helpers share the sorted sub-segment list and find neighbours through SequentialIndex
' plus or minus one, so the numbering must exist before they run. Panels and messages go into the
' output passed by reference, and the returned length is -1 on a shortfall or on any exception.
Option Explicit On
Option Strict On

''' <summary>
''' The only field is the utilities helper, so everything that belongs to one analysis lives in the
''' collections passed between the methods rather than in the instance.
''' </summary>
Friend Class MethodAnalyzer_Optimal
    Implements IMethodAnalyzer
    ''' <summary>
    ''' Supplies the code-table lookups: end distance limit, interior spacing limit and
    ''' provided-length ratio. It also holds the message setters called at the end of AnalyzeMethod.
    ''' </summary>
    Private _AnalysisUtilities As IMethodAnalyzerUtilities

    ''' <summary>
    ''' The constructor is private, so instances come only from getInstance.
    ''' </summary>
    Private Sub New()
        Me._AnalysisUtilities = MethodAnalyzerUtilities.getInstance
    End Sub
    ''' <summary>
    ''' Returns a new analyzer on every call, not a shared one.
    ''' </summary>
    Public Shared Function getInstance() As IMethodAnalyzer
        Return New MethodAnalyzer_Optimal
    End Function

    'Return -1 when the method can't satisfy the required length
    'Return value >=Required length when the method satisfies the required length
    Private Function AnalyzeMethod(ByVal methodIndex As Integer,
                                   ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed,
                                   ByVal selectedWallLocation As WallLocation,
                                   ByVal selectedStoryCondition As Condition2003,
                                   ByVal selectedAlternateBracing As BracingMethods,
                                   ByVal continuouslySheathed As Boolean,
                                   ByVal brickVeneerOption As Boolean,
                                   ByVal totalWallLength As Single,
                                   ByVal wallHeight As Double,
                                   ByVal numberOfOpenings As Integer,
                                   ByVal inputOpeningSegments As Segments,
                                   ByVal minimumLengthIRCPanel As Single,
                                   ByVal alternatePanelLength As Integer,
                                   ByVal requiredLength As Double,
                                   ByRef methodWallSegments As WallSegments,
                                   ByRef warningMessages As IGWCollection(Of IRCProblemMessage),
                                   ByRef tempWallBracingOutput As IIRCWallBracingOutput,
                                   ByVal startLoc As Single, ByVal endLoc As Single) As Single Implements IMethodAnalyzer.AnalyzeMethod
        ' Looked up per seismic category, wall location and method. It is used by
        ' SetAlternatePanels and the left end-panel search, and a value of 0 or less skips the
        ' surplus-panel removal further down.
        Dim maxiEndDistanceAllowed As Integer
        Dim engData As New EngineeringData
        Dim providedLength As Single

        Try
            ' Runs first because it can flip a neighbouring wall segment's start side and set its
            ' applied flag, and the sub-segment split below reads those values. A failing opening
            ' raises its warning inside CheckOpening, and the analysis carries on.
            Call CheckOpening(inputOpeningSegments, minimumLengthIRCPanel, alternatePanelLength, methodWallSegments)

            ' From here on, each sub-segment's SequentialIndex equals its position in the list;
            ' later searches rely on this when they step to index plus or minus one.
            Dim optimumSubSegments As OptimumSegments = getOptimalSegments(minimumLengthIRCPanel, totalWallLength, inputOpeningSegments, methodWallSegments)
            maxiEndDistanceAllowed = Me._AnalysisUtilities.GetMaximumEndDistanceAllowed(selectedSeismicDesign, selectedWallLocation, methodIndex)
            ' Must come before the end and interior panel searches, because those consider only
            ' alternate panels whose AlternateMust flag this call sets.
            Call SetAlternatePanels(optimumSubSegments, maxiEndDistanceAllowed)

            ' startLoc bounds where the left end panel may start and endLoc where the right end
            ' panel may end; both are compared directly with StartX and EndX coordinates.
            Dim StartLocFromLeft As Single = startLoc
            Dim EndLocFromRight As Single = endLoc
            ' Marks the chosen end and interior sub-segments as applied. CreateOptimalWallSegments
            ' turns those flags into bracing panel objects and wall-level state, so this call must
            ' precede it.
            Call LocateSegmentsForDisplacementRules(maxiEndDistanceAllowed, CInt(totalWallLength), optimumSubSegments, StartLocFromLeft, EndLocFromRight)

            Dim optiWallSegments As OptimumWallSegments = OptimumWallSegments.getInstance
            ' Regroups the sub-segments under the wall segment they came from, keeping only those
            ' whose type matches the wall's type.
            optiWallSegments = CreateOptimalWallSegments(optimumSubSegments, methodWallSegments, minimumLengthIRCPanel, wallHeight)

            ' Looked up per wall location and method, then handed to every later length
            ' calculation and the regrouping step in this method.
            Dim IRCProvidedLengthRatio As Single = Me._AnalysisUtilities.getIRCStandardProvidedLengthRatio(selectedWallLocation, methodIndex)

            ' Method 0 takes the length of the panels already placed. Every other method first
            ' tries to fill in more standard panels until the required length is met or no fill
            ' strategy succeeds.
            If methodIndex = 0 Then
                providedLength = optiWallSegments.ProvidedLength(IRCProvidedLengthRatio)
            Else
                providedLength = FillRemainedIRCSegments(IRCProvidedLengthRatio, CType(requiredLength, Single), minimumLengthIRCPanel, optiWallSegments)
            End If

            ' When still short, the alternate panels at the start of alternate wall segments are
            ' applied. Otherwise, under the conditions below, a surplus panel may be removed.
            If providedLength < requiredLength Then
                Call LocateExtraAlternatePanels(CType(requiredLength, Single), wallHeight, totalWallLength, optiWallSegments, providedLength)
            Else
                ' AndAlso binds tighter than OrElse, so categories A/B and C qualify at any wall
                ' location, while D0, D1 and D2 qualify only for interior walls.
                If selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph OrElse selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.CorWind110mph OrElse (selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.D0orWind110mph OrElse selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.D1orWind110mph OrElse selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.D2orWind110mph) AndAlso selectedWallLocation = WallLocation.Interior Then
                    ' Removal is attempted only when the wall is not continuously sheathed, the
                    ' end distance limit is positive and the method is not 0.
                    If continuouslySheathed = False And maxiEndDistanceAllowed > 0 AndAlso methodIndex <> 0 Then
                        optiWallSegments.RemoveExtraBracedPanel(providedLength, CType(requiredLength, Single), minimumLengthIRCPanel, maxiEndDistanceAllowed, IRCProvidedLengthRatio, totalWallLength)
                    End If
                End If
            End If

            ' Runs after every addition and removal, so the regrouped layout matches the final
            ' panel set.
            optiWallSegments.ReGroupIRCSubSegments(IRCProvidedLengthRatio)

            ' Builds a fresh output from the regrouped wall segments; the message setters below
            ' receive this finished output, so they must come after it.
            tempWallBracingOutput = GetTempWallBracingOutput(optiWallSegments)

            Call Me._AnalysisUtilities.SetTieDownMessageForMethod(selectedSeismicDesign,
                                                                  selectedWallLocation,
                                                                  methodIndex,
                                                                  totalWallLength,
                                                                  continuouslySheathed,
                                                                  selectedAlternateBracing,
                                                                  tempWallBracingOutput,
                                                                  methodWallSegments)
            Call Me._AnalysisUtilities.SetRequiredCornerPanelsMessage(methodIndex, continuouslySheathed, selectedAlternateBracing, tempWallBracingOutput)
            Call Me._AnalysisUtilities.SetIRCAlterBracedWallBothSidesMessage(selectedAlternateBracing, selectedStoryCondition, tempWallBracingOutput)
            Call Me._AnalysisUtilities.SetShearPanelStackMessage(selectedAlternateBracing, selectedStoryCondition, tempWallBracingOutput)

            ' A shortfall still leaves the panels and messages in tempWallBracingOutput, so the
            ' caller gets the partial layout together with the -1.
            If providedLength < requiredLength Then
                Return -1
            Else
                Return providedLength
            End If

        Catch ex As Exception
            ' An exception from any step is reported as the same -1 as a shortfall, and
            ' tempWallBracingOutput keeps whatever had been assigned to it before the failure.
            providedLength = -1
        End Try

        Return providedLength
    End Function
    ''' <summary>
    ''' Flattens the per-wall-segment results into one output object: standard panels, alternate
    ''' panels and unbraced walls each go to their own list.
    ''' </summary>
    Friend Function GetTempWallBracingOutput(ByVal optimalWallSegments As OptimumWallSegments) As IIRCWallBracingOutput
        Dim tempWallBracingOutput As IIRCWallBracingOutput = IRCWallBracingOutput.getinstance

        ' Output order follows wall segment order, and within each wall segment the order of its
        ' own lists.
        For Each wallSegment As IWallSegment In optimalWallSegments
            For Each bracingPanel As IIRCStandardBracingPanel In wallSegment.StandardIRCBracingPanels
                tempWallBracingOutput.StandardIRCBracingPanels.add(bracingPanel)
            Next

            For Each bracingPanel As IAlternateBracingPanel In wallSegment.AlternateBracingPanels
                tempWallBracingOutput.AlternateWallBracingPanels.add(bracingPanel)
            Next

            For Each unbracedWall As ISegment In wallSegment.UnbracedWalls
                tempWallBracingOutput.UnbracedWalls.Add(unbracedWall)
            Next
        Next

        Return tempWallBracingOutput
    End Function
    ''' <summary>
    ''' Applies the alternate panel of one alternate wall segment, if it is not yet applied, and
    ''' refreshes the running total that the caller compares against the required length.
    ''' </summary>
    Private Sub UpdateProvidedLengthUsingSegment(ByVal currentSegment As IOptimumWallSegment,
                                                 ByVal wallHeight As Double,
                                                 ByRef OptiWallSegments As OptimumWallSegments,
                                                 ByRef providedLength As Single)

        ' Only the wall segment's first sub-segment is examined, and it must be an alternate panel
        ' for anything to happen.
        If firstSubsegmentIsAlternatePanel(currentSegment.SubSegments) Then
            If currentSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then
                ' The applied flag makes repeat calls harmless: a segment that already has its
                ' panel is skipped. That lets LocateExtraAlternatePanels detect a pass that added
                ' nothing.
                If currentSegment.AlternatePanelApplied = False Then
                    currentSegment.AlternatePanelApplied = True

                    ' The new panel spans exactly the first sub-segment. It is recorded on that
                    ' sub-segment and on the wall segment, whose list GetTempWallBracingOutput
                    ' copies into the output.
                    Dim AlternatePanel As IAlternateBracingPanel = AlternateBracingPanel.getInstance(wallHeight)
                    AlternatePanel.StartX = currentSegment.SubSegments.item(0).StartX
                    AlternatePanel.EndX = currentSegment.SubSegments.item(0).EndX
                    AlternatePanel.BracingMethod = currentSegment.AlternateBracingMethod
                    currentSegment.SubSegments.item(0).AlternatebracingPanels.add(AlternatePanel)
                    currentSegment.AlternateBracingPanels.add(AlternatePanel)

                    ' The total is recomputed over all wall segments with a ratio argument of 1
                    ' and replaces the caller's providedLength.
                    providedLength = OptiWallSegments.ProvidedLength(1)

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps applying alternate panels in forward and then backward passes over the wall segments
    ''' while the length is short. It stops as soon as a pass brings no gain.
    ''' </summary>
    Friend Sub LocateExtraAlternatePanels(ByVal requiredLength As Single,
                                          ByVal wallHeight As Double,
                                          ByVal totalWallLength As Single,
                                          ByRef OptiWallSegments As OptimumWallSegments,
                                          ByRef providedLength As Single)

        ' A pass visits every wall segment even after the required length is reached mid-pass, so
        ' one pass can add more than one panel.
        While providedLength < requiredLength
            Dim previousProvidedLength As Single = providedLength

            Dim indexWallSegment As Integer
            For indexWallSegment = 0 To OptiWallSegments.count - 1
                UpdateProvidedLengthUsingSegment(OptiWallSegments.item(indexWallSegment), wallHeight, OptiWallSegments, providedLength)
            Next

            ' No segment gained a panel, so further passes cannot change anything; leaving here
            ' prevents an endless loop.
            If providedLength = previousProvidedLength Then Exit While

            ' The backward pass uses the same per-segment rule, so it can only add panels the
            ' forward pass left unapplied.
            If providedLength < requiredLength Then
                previousProvidedLength = providedLength

                For indexWallSegment = OptiWallSegments.count - 1 To 0 Step -1
                    UpdateProvidedLengthUsingSegment(OptiWallSegments.item(indexWallSegment), wallHeight, OptiWallSegments, providedLength)
                Next

                If providedLength = previousProvidedLength Then Exit While
            End If
        End While

    End Sub
    ''' <summary>
    ''' False for a segment with no sub segments, such as an unuseable one.
    ''' </summary>
    Private Function firstSubsegmentIsAlternatePanel(ByVal segments As OptimumSegments) As Boolean

        ' AndAlso short-circuits, so item(0) is read only when the list has at least one entry.
        If segments.count > 0 AndAlso segments.item(0).SubSegmentType = TypeOfSubSegment.AlternatePanel Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Sets the applied flag that matches the sub-segment's type. Openings, remainders and unusable
    ''' pieces are left unchanged.
    ''' </summary>
    Friend Sub setBracingApplied(ByVal PanelBraced As IOptimumSegment)

        If PanelBraced.SubSegmentType = TypeOfSubSegment.AlternatePanel Then
            PanelBraced.AlternatePanelApplied = True
        ElseIf PanelBraced.SubSegmentType = TypeOfSubSegment.IRCStandard Then
            PanelBraced.IRCStandardPanelApplied = True
        End If

    End Sub

    ''' <summary>
    ''' Adds standard panels one at a time, switching sides, until ProvidedLength reaches the
    ''' required length or no fill strategy succeeds on the current side. It returns the final
    ''' ProvidedLength.
    ''' </summary>
    Friend Function FillRemainedIRCSegments(ByVal IRCProvidedLengthRatio As Single,
                                            ByVal requiredLength As Single,
                                            ByVal minimumLengthIRCPanel As Single,
                                            ByVal optimalWallSegments As OptimumWallSegments) As Single
        ' Every successful fill flips this flag. With two successful steps in a row, the first
        ' goes to the left and the second to the right.
        Dim FillFromLeft As Boolean = True
        Dim prevProvidedLengthbyIRC As Single
        Dim segmentCanFill As Boolean = False

        ' ProvidedLength is recomputed on each check, so every successful fill call must change
        ' the wall segments for the loop to make progress.
        While optimalWallSegments.ProvidedLength(IRCProvidedLengthRatio) < requiredLength

            prevProvidedLengthbyIRC = optimalWallSegments.ProvidedLength(IRCProvidedLengthRatio)
            segmentCanFill = False

            ' Strategies run in a fixed priority: remainder, last standard, surrounded panel,
            ' adjacent panel, end panel. Each later block runs only if every earlier one failed on
            ' the side whose turn it is.
            If FillFromLeft Then
                If optimalWallSegments.FillinRemainderLeft(minimumLengthIRCPanel) = True Then
                    FillFromLeft = Not FillFromLeft
                    segmentCanFill = True
                End If
            Else
                If optimalWallSegments.FillinRemainderRight(minimumLengthIRCPanel) = True Then
                    FillFromLeft = Not FillFromLeft
                    segmentCanFill = True
                End If
            End If


            ' Reached only when filling a remainder failed on the current side.
            If segmentCanFill = False Then
                If FillFromLeft Then
                    If optimalWallSegments.FillinLastStandardLeft(minimumLengthIRCPanel) = True Then
                        FillFromLeft = Not FillFromLeft
                        segmentCanFill = True
                    End If
                Else
                    If optimalWallSegments.FillinLastStandardRight(minimumLengthIRCPanel) = True Then
                        FillFromLeft = Not FillFromLeft
                        segmentCanFill = True
                    End If
                End If
            End If

            ' The surrounded, adjacent and end panel strategies take no minimum length argument,
            ' unlike the first two.
            If segmentCanFill = False Then
                If FillFromLeft Then
                    If optimalWallSegments.FillinSurroundedPanelLeft = True Then
                        FillFromLeft = Not FillFromLeft
                        segmentCanFill = True
                    End If
                Else
                    If optimalWallSegments.FillinSurroundedPanelRight = True Then
                        FillFromLeft = Not FillFromLeft
                        segmentCanFill = True
                    End If
                End If
            End If

            If segmentCanFill = False Then
                If FillFromLeft Then
                    If optimalWallSegments.FillinAdjacentPanelLeft = True Then
                        FillFromLeft = Not FillFromLeft
                        segmentCanFill = True
                    End If
                Else
                    If optimalWallSegments.FillinAdjacentPanelRight = True Then
                        FillFromLeft = Not FillFromLeft
                        segmentCanFill = True
                    End If
                End If
            End If

            If segmentCanFill = False Then
                If FillFromLeft Then
                    If optimalWallSegments.FillinEndPanelLeft = True Then
                        FillFromLeft = Not FillFromLeft
                        segmentCanFill = True
                    End If
                Else
                    If optimalWallSegments.FillinEndPanelRight = True Then
                        FillFromLeft = Not FillFromLeft
                        segmentCanFill = True
                    End If
                End If

            End If

            ' All five strategies failed on the current side. The loop ends here without trying
            ' the other side, and the length reached so far is returned.
            If segmentCanFill = False Then Exit While
        End While

        Return optimalWallSegments.ProvidedLength(IRCProvidedLengthRatio)
    End Function
    ''' <summary>
    ''' Builds one optimum wall segment for each input wall segment, in the same order. Each gets
    ''' the sub-segments that came from it and matches its type, and applied alternate panels
    ''' receive their bracing panel objects.
    ''' </summary>
    Friend Function CreateOptimalWallSegments(ByVal subSegments As OptimumSegments,
                                              ByVal methodWallSegments As WallSegments,
                                              ByVal minimumLengthIRCPanel As Single,
                                              ByVal wallHeight As Double) As OptimumWallSegments

        Dim indexWallSegment As Integer
        Dim OptiWallSegments As OptimumWallSegments = OptimumWallSegments.getInstance()
        Dim OptiWallSegment As IOptimumWallSegment = OptimumWallSegment.getInstance

        ' indexWallSegment counts loop passes, so it equals each wall segment's position in
        ' methodWallSegments, which is the value stored as InputWallSegmentIndex on sub-segments
        ' built from it.
        For Each wallSegment As IWallSegment In methodWallSegments

            OptiWallSegment = OptimumWallSegment.getInstance

            OptiWallSegment.StartX = wallSegment.StartX
            OptiWallSegment.EndX = wallSegment.EndX

            ' Alternate wall segments keep their start-side data and applied flag. The flag may be
            ' set to True below but never cleared here.
            If wallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then

                OptiWallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel
                OptiWallSegment.AlternateBracingMethod = wallSegment.AlternateBracingMethod
                OptiWallSegment.AlternatePanelApplied = wallSegment.AlternatePanelApplied
                OptiWallSegment.AlternatePanelLength = wallSegment.AlternatePanelLength
                OptiWallSegment.SubSegments.clear()

                ' Every sub-segment is scanned for each wall segment, and matches are added in the
                ' sorted list order.
                For Each subSegment As IOptimumSegment In subSegments
                    If subSegment.InputWallSegmentIndex = indexWallSegment Then

                        ' The type filter matters because opening sub-segments store the opening's
                        ' index, not a wall index, in InputWallSegmentIndex and could otherwise
                        ' match a wall by number. Unusable pieces are excluded the same way.
                        If subSegment.SubSegmentType = TypeOfSubSegment.AlternatePanel OrElse subSegment.SubSegmentType = TypeOfSubSegment.AlternateRemainder Then
                            OptiWallSegment.SubSegments.add(subSegment)

                            If subSegment.SubSegmentType = TypeOfSubSegment.AlternatePanel Then
                                ' The applied flag comes either from the wall segment through
                                ' AddAlternateSegments or from setBracingApplied during the end
                                ' and interior panel search.
                                If subSegment.AlternatePanelApplied Then
                                    Dim AlternatePanel As IAlternateBracingPanel = AlternateBracingPanel.getInstance(wallHeight)
                                    AlternatePanel.StartX = subSegment.StartX
                                    AlternatePanel.EndX = subSegment.EndX
                                    AlternatePanel.BracingMethod = wallSegment.AlternateBracingMethod
                                    subSegment.AlternatebracingPanels.add(AlternatePanel)
                                    OptiWallSegment.AlternateBracingPanels.add(AlternatePanel)
                                    OptiWallSegment.AlternatePanelApplied = True
                                End If
                            End If
                        End If
                    End If
                Next
            Else
                ' A non-alternate wall segment shorter than the minimum panel length becomes
                ' UnUseable and gets no sub-segments here, whatever type it had.
                If wallSegment.Length >= minimumLengthIRCPanel Then
                    OptiWallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard
                    Dim IRCBracingPanelApplied As Boolean = False
                    OptiWallSegment.SubSegments.clear()

                    For Each subSegment As IOptimumSegment In subSegments
                        If subSegment.InputWallSegmentIndex = indexWallSegment Then

                            If subSegment.SubSegmentType = TypeOfSubSegment.IRCStandard OrElse subSegment.SubSegmentType = TypeOfSubSegment.IRCRemainder Then
                                OptiWallSegment.SubSegments.add(subSegment)

                                ' The wall segment counts as braced if any one of its standard
                                ' sub-segments was marked applied.
                                If subSegment.IRCStandardPanelApplied = True Then
                                    IRCBracingPanelApplied = True
                                End If
                            End If

                        End If
                    Next

                    OptiWallSegment.IRCBracingPanelApplied = IRCBracingPanelApplied
                Else
                    OptiWallSegment.WallSegmentType = TypeOfWallSegment.UnUseable
                End If
            End If

            ' Incremented after the sub-segment match, so the first wall segment matches
            ' InputWallSegmentIndex 0.
            indexWallSegment += 1
            OptiWallSegments.add(OptiWallSegment)

        Next
        Return OptiWallSegments

    End Function
    ''' <summary>
    ''' Marks a left and a right end panel, then works inward from both ends, adding interior panels
    ''' until adjacent chosen centres are no farther apart than the interior spacing limit.
    ''' </summary>
    Friend Sub LocateSegmentsForDisplacementRules(ByVal maxiEndDistanceAllowed As Integer, ByVal totalWallLength As Integer, ByVal subSegments As OptimumSegments, ByVal StartLocFromLeft As Single, ByVal EndLocFromRight As Single)
        Dim distanceEndPanels As Single

        ' The left end panel is the earlier of the first standard panel starting at or after
        ' StartLocFromLeft and the first mandatory alternate panel allowed there. The right end
        ' panel is the later of the matching right-side candidates.
        Dim leftEndPanel As IOptimumSegment = getLeftEndPanel(maxiEndDistanceAllowed, subSegments, StartLocFromLeft)
        Dim rightEndPanel As IOptimumSegment = getRightEndPanel(maxiEndDistanceAllowed, subSegments, EndLocFromRight)

        Call setBracingApplied(leftEndPanel)
        Call setBracingApplied(rightEndPanel)

        ' All spacing is measured centre to centre.
        distanceEndPanels = rightEndPanel.CenterX() - leftEndPanel.CenterX()

        Dim nextLeftPanel As IOptimumSegment = OptimumSegment.getInstance
        Dim nextRightPanel As IOptimumSegment = OptimumSegment.getInstance

        ' Example with a limit of 100: end centres 24 and 360 are 336 apart. A new left panel
        ' centred at 120 leaves 240 to the right end, so a new right panel is found, say at 264.
        ' That leaves 144, so the loop repeats. A next left panel at 216 is 48 from 264, which
        ' marks it and ends the loop.
        While distanceEndPanels > _AnalysisUtilities.GetInteriorMaxiDistance()

            nextLeftPanel = locateInteriorPanelLeftWard(leftEndPanel, rightEndPanel, subSegments)
            distanceEndPanels = rightEndPanel.CenterX() - nextLeftPanel.CenterX()

            ' The new left panel already reaches the current right panel, so only it is marked and
            ' no right-side search is needed.
            If distanceEndPanels <= _AnalysisUtilities.GetInteriorMaxiDistance() Then
                Call setBracingApplied(nextLeftPanel)
                Exit While
            End If

            ' The right-side search takes the new left panel as its other bound, so the two
            ' searches close in from both ends.
            nextRightPanel = locateInteriorPanelRightWard(rightEndPanel, nextLeftPanel, subSegments)
            distanceEndPanels = nextRightPanel.CenterX() - nextLeftPanel.CenterX()

            Call setBracingApplied(nextLeftPanel)
            Call setBracingApplied(nextRightPanel)

            ' The new pair becomes the ends for the next pass, so each pass measures between the
            ' most recently chosen panels.
            leftEndPanel = OptimumSegment.getInstance
            rightEndPanel = OptimumSegment.getInstance

            leftEndPanel = nextLeftPanel
            rightEndPanel = nextRightPanel

        End While

    End Sub
    ''' <summary>
    ''' Finds the next panel to the left of EndPanel whose centre lies within the spacing limit of
    ''' EndPanel, not passing OtherEndPanel. It returns Nothing when the only candidate is EndPanel
    ''' itself or none is found.
    ''' </summary>
    Friend Function locateInteriorPanelRightWard(ByVal EndPanel As IOptimumSegment, ByVal OtherEndPanel As IOptimumSegment,
                                                 ByVal subSegments As OptimumSegments) As IOptimumSegment
        Dim upperLimit As Single
        Dim panelAtLocation As IOptimumSegment
        Dim alternatePanel As IOptimumSegment
        Dim nextPanel As IOptimumSegment

        ' upperLimit is the leftmost centre position still within reach of EndPanel. For example,
        ' an EndPanel centre of 300 with a limit of 100 gives 200.
        upperLimit = EndPanel.CenterX - _AnalysisUtilities.GetInteriorMaxiDistance()

        ' DistanceToMemberLeftEnd holds the other panel's centre, set in CreateSubSegmentPanel.
        ' When the limit falls at or left of that centre, the search starts at the sub-segment
        ' just after OtherEndPanel.
        If upperLimit <= OtherEndPanel.DistanceToMemberLeftEnd Then
            panelAtLocation = subSegments.item(OtherEndPanel.SequentialIndex + 1)
        Else
            panelAtLocation = getPanelAtTargetLocationRightWard(upperLimit, subSegments)
        End If

        ' A mandatory alternate panel covering the limit is taken directly when it lies within
        ' reach. Otherwise the forward search chooses among candidates from here up to EndPanel.
        If panelAtLocation.SubSegmentType = TypeOfSubSegment.AlternatePanel AndAlso panelAtLocation.AlternateMust AndAlso EndPanel.CenterX - panelAtLocation.CenterX <= _AnalysisUtilities.GetInteriorMaxiDistance() Then
            alternatePanel = panelAtLocation
        Else
            alternatePanel = SearchPanelForward(panelAtLocation, EndPanel, subSegments)
        End If

        nextPanel = alternatePanel
        If nextPanel Is Nothing Then Return Nothing

        ' This can happen when EndPanel itself is the mandatory alternate panel found at the
        ' limit; Nothing then means no new panel.
        If nextPanel Is EndPanel Then
            Return Nothing
        End If

        Return nextPanel

    End Function
    ''' <summary>
    ''' Looks between panelAtLeftEnd and the sub-segment just before panelAtRightEnd for the first
    ''' standard panel and the first mandatory alternate panel whose centres are within reach of
    ''' panelAtRightEnd, then picks between them.
    ''' </summary>
    Friend Function SearchPanelForward(ByVal panelAtLeftEnd As IOptimumSegment, ByVal panelAtRightEnd As IOptimumSegment, ByVal subSegments As OptimumSegments) As IOptimumSegment

        Dim searchableSegment As IOptimumSegment
        Dim alternatePanel As IOptimumSegment = Nothing
        Dim IRCPanel As IOptimumSegment = Nothing

        Dim indexSubSegment As Integer
        Dim firstindex As Integer = panelAtLeftEnd.SequentialIndex
        Dim lastIndex As Integer = panelAtRightEnd.SequentialIndex - 1

        ' The scan runs left to right and stops at the first qualifying standard panel, which is
        ' the reachable one farthest from panelAtRightEnd.
        For indexSubSegment = firstindex To lastIndex
            searchableSegment = subSegments.Item(indexSubSegment)
            If searchableSegment.SubSegmentType = TypeOfSubSegment.IRCStandard Then
                If panelAtRightEnd.CenterX - searchableSegment.CenterX <= _AnalysisUtilities.GetInteriorMaxiDistance() Then
                    IRCPanel = searchableSegment
                    Exit For
                End If
            End If
        Next

        ' Same scan for mandatory alternate panels. Alternate panels without AlternateMust are
        ' never chosen here.
        For indexSubSegment = firstindex To lastIndex
            searchableSegment = subSegments.Item(indexSubSegment)
            If searchableSegment.SubSegmentType = TypeOfSubSegment.AlternatePanel Then
                If searchableSegment.AlternateMust Then
                    If panelAtRightEnd.CenterX - searchableSegment.CenterX <= _AnalysisUtilities.GetInteriorMaxiDistance() Then
                        alternatePanel = searchableSegment
                        Exit For
                    End If

                End If
            End If
        Next

        ' With forLeftEnd False, getEndPanel keeps the candidate with the higher SequentialIndex
        ' when both exist.
        Return getEndPanel(IRCPanel, alternatePanel, False)
    End Function
    ''' <summary>
    ''' Returns the first sub-segment of any type, openings included, with StartX &lt;= target &lt;
    ''' EndX, or Nothing. For pieces [48,96] and [96,144], a target of 96 returns [96,144].
    ''' </summary>
    Friend Function getPanelAtTargetLocationRightWard(ByVal targetLocation As Single, ByVal subSegments As OptimumSegments) As IOptimumSegment
        Dim pointedPanel As IOptimumSegment = Nothing

        For Each subSegment As IOptimumSegment In subSegments
            If subSegment.StartX <= targetLocation Then
                If subSegment.EndX > targetLocation Then
                    pointedPanel = subSegment
                    Exit For
                End If
            End If
        Next
        Return pointedPanel

    End Function

    ''' <summary>
    ''' Mirror of locateInteriorPanelRightWard: finds the next panel to the right of startPanel
    ''' whose centre lies within the spacing limit of startPanel, not passing OtherEndPanel.
    ''' </summary>
    Friend Function locateInteriorPanelLeftWard(ByVal startPanel As IOptimumSegment, ByVal OtherEndPanel As IOptimumSegment, ByVal subSegments As OptimumSegments) As IOptimumSegment
        Dim lowerLimit As Single
        Dim panelAtLocation As IOptimumSegment
        Dim alternatePanel As IOptimumSegment
        Dim nextPanel As IOptimumSegment

        ' lowerLimit is the rightmost centre position still within reach of startPanel. For
        ' example, a startPanel centre of 24 with a limit of 100 gives 124.
        lowerLimit = startPanel.CenterX + _AnalysisUtilities.GetInteriorMaxiDistance()

        ' When the limit reaches or passes the other panel's centre, the sub-segment just before
        ' OtherEndPanel is used instead.
        If lowerLimit >= OtherEndPanel.DistanceToMemberLeftEnd Then
            panelAtLocation = subSegments.Item(OtherEndPanel.SequentialIndex - 1)
        Else
            panelAtLocation = getPanelAtTargetLocationLeftWard(lowerLimit, subSegments)
        End If

        If panelAtLocation.SubSegmentType = TypeOfSubSegment.AlternatePanel AndAlso panelAtLocation.AlternateMust AndAlso panelAtLocation.CenterX - startPanel.CenterX <= _AnalysisUtilities.GetInteriorMaxiDistance() Then
            alternatePanel = panelAtLocation
        Else
            ' SearchPanelBackward covers the sub-segments after startPanel up to and including
            ' panelAtLocation.
            alternatePanel = SearchPanelBackward(startPanel, panelAtLocation, subSegments)
        End If

        nextPanel = alternatePanel

        ' Returning Nothing when the search found nothing or found startPanel tells the caller
        ' that no new panel exists.
        If nextPanel Is Nothing Then Return Nothing

        If nextPanel Is startPanel Then
            Return Nothing
        End If

        Return nextPanel

    End Function
    ''' <summary>
    ''' Looks back from panelAtRightEnd towards panelAtLeftEnd for the standard panel and the
    ''' mandatory alternate panel nearest the right that are still within reach of panelAtLeftEnd,
    ''' then picks between them.
    ''' </summary>
    Friend Function SearchPanelBackward(ByVal panelAtLeftEnd As IOptimumSegment,
                                        ByVal panelAtRightEnd As IOptimumSegment,
                                        ByVal subSegments As OptimumSegments) As IOptimumSegment


        Dim searchableSegment As IOptimumSegment
        Dim alternatePanel As IOptimumSegment = Nothing
        Dim IRCPanel As IOptimumSegment = Nothing

        Dim indexSubSegment As Integer
        ' panelAtLeftEnd itself is excluded while panelAtRightEnd is included, the reverse of
        ' SearchPanelForward's range.
        Dim firstindex As Integer = panelAtLeftEnd.SequentialIndex + 1
        Dim lastIndex As Integer = panelAtRightEnd.SequentialIndex

        ' The scan runs right to left and stops at the first qualifying standard panel, which is
        ' the reachable one farthest from panelAtLeftEnd.
        For indexSubSegment = lastIndex To firstindex Step -1
            searchableSegment = subSegments.Item(indexSubSegment)
            If searchableSegment.SubSegmentType = TypeOfSubSegment.IRCStandard Then
                If searchableSegment.CenterX - panelAtLeftEnd.CenterX <= _AnalysisUtilities.GetInteriorMaxiDistance() Then
                    IRCPanel = searchableSegment
                    Exit For
                End If
            End If
        Next

        For indexSubSegment = lastIndex To firstindex Step -1
            searchableSegment = subSegments.Item(indexSubSegment)
            If searchableSegment.SubSegmentType = TypeOfSubSegment.AlternatePanel Then
                If searchableSegment.AlternateMust Then
                    If searchableSegment.CenterX - panelAtLeftEnd.CenterX <= _AnalysisUtilities.GetInteriorMaxiDistance() Then
                        alternatePanel = searchableSegment
                        Exit For
                    End If

                End If
            End If
        Next

        ' With forLeftEnd True, getEndPanel keeps the candidate with the lower SequentialIndex
        ' when both exist.
        Return getEndPanel(IRCPanel, alternatePanel, True)
    End Function
    ''' <summary>
    ''' Returns the first sub-segment of any type with StartX &lt; target &lt;= EndX, or Nothing.
    ''' For pieces [48,96] and [96,144], a target of 96 returns [48,96], the opposite of the
    ''' rightward version.
    ''' </summary>
    Friend Function getPanelAtTargetLocationLeftWard(ByVal targetLocation As Single, ByVal subSegments As OptimumSegments) As IOptimumSegment
        Dim pointedPanel As IOptimumSegment = Nothing

        For Each subSegment As IOptimumSegment In subSegments
            If subSegment.StartX < targetLocation Then
                If subSegment.EndX >= targetLocation Then
                    pointedPanel = subSegment
                    Exit For
                End If
            End If
        Next
        Return pointedPanel
    End Function
    ''' <summary>
    ''' Chooses between a standard and an alternate candidate. A lone candidate wins outright;
    ''' Nothing comes back only when both are Nothing.
    ''' </summary>
    Friend Function getEndPanel(ByVal IRCPanel As IOptimumSegment, ByVal AlternatePanel As IOptimumSegment, ByVal forLeftEnd As Boolean) As IOptimumSegment
        If IRCPanel Is Nothing AndAlso AlternatePanel Is Nothing Then Return Nothing

        If IRCPanel IsNot Nothing AndAlso AlternatePanel Is Nothing Then Return IRCPanel
        If IRCPanel Is Nothing AndAlso AlternatePanel IsNot Nothing Then Return AlternatePanel

        ' The two indexes cannot be equal, because the candidates are different sub-segments and
        ' getOptimalSegments numbers each one uniquely.
        If forLeftEnd Then
            If IRCPanel.SequentialIndex < AlternatePanel.SequentialIndex Then
                Return IRCPanel
            Else
                Return AlternatePanel
            End If
        Else
            If IRCPanel.SequentialIndex > AlternatePanel.SequentialIndex Then
                Return IRCPanel
            Else
                Return AlternatePanel
            End If
        End If
    End Function
    ''' <summary>
    ''' Combines the rightmost standard panel and the rightmost mandatory alternate panel ending at
    ''' or before EndLocFromRight, keeping the one with the higher index.
    ''' </summary>
    Friend Function getRightEndPanel(ByVal maxiEndDistanceAllowed As Integer, ByVal subSegments As OptimumSegments, ByVal EndLocFromRight As Single) As IOptimumSegment
        Dim IRCPanel As IOptimumSegment = getRightMostIRCPanel(maxiEndDistanceAllowed, subSegments, EndLocFromRight)
        Dim AlternatePanel As IOptimumSegment = getRightMostUsedAlternatePanel(maxiEndDistanceAllowed, subSegments, EndLocFromRight)

        Return getEndPanel(IRCPanel, AlternatePanel, False)
    End Function
    ''' <summary>
    ''' Returns the last standard panel in list order whose EndX is at or before EndLocFromRight, or
    ''' Nothing if there is none.
    ''' </summary>
    Friend Function getRightMostIRCPanel(ByVal maxiEndDistanceAllowed As Integer, ByVal subSegments As OptimumSegments, ByVal EndLocFromRight As Single) As IOptimumSegment
        Dim rightMostIRCPanel As IOptimumSegment = Nothing

        For Each subSegment As IOptimumSegment In subSegments
            If subSegment.SubSegmentType = TypeOfSubSegment.IRCStandard Then
                ' There is no Exit For, so each later match replaces the earlier one and the last
                ' qualifying sub-segment wins.
                If subSegment.EndX <= EndLocFromRight Then
                    rightMostIRCPanel = subSegment
                End If
            End If
        Next

        Return rightMostIRCPanel
    End Function
    ''' <summary>
    ''' Returns the last mandatory alternate panel in list order whose EndX is at or before
    ''' EndLocFromRight, or Nothing.
    ''' </summary>
    Friend Function getRightMostUsedAlternatePanel(ByVal maxiEndDistanceAllowed As Integer, ByVal subSegments As OptimumSegments, ByVal EndLocFromRight As Single) As IOptimumSegment
        Dim rightMostAlternatePanel As IOptimumSegment = Nothing

        For Each subSegment As IOptimumSegment In subSegments
            If subSegment.SubSegmentType = TypeOfSubSegment.AlternatePanel Then
                If subSegment.AlternateMust = True Then
                    If subSegment.EndX <= EndLocFromRight Then
                        rightMostAlternatePanel = subSegment
                    End If
                End If
            End If
        Next

        Return rightMostAlternatePanel
    End Function
    ''' <summary>
    ''' Combines the leftmost standard panel and the leftmost allowed mandatory alternate panel
    ''' starting at or after StartLocFromLeft, keeping the one with the lower index.
    ''' </summary>
    Friend Function getLeftEndPanel(ByVal maxiEndDistanceAllowed As Integer, ByVal subSegments As OptimumSegments, ByVal StartLocFromLeft As Single) As IOptimumSegment
        Dim IRCPanel As IOptimumSegment = getLeftMostIRCPanel(maxiEndDistanceAllowed, subSegments, StartLocFromLeft)
        Dim AlternatePanel As IOptimumSegment = getLeftMostUsedAlternatePanel(maxiEndDistanceAllowed, subSegments, StartLocFromLeft)

        Return getEndPanel(IRCPanel, AlternatePanel, True)
    End Function
    ''' <summary>
    ''' Returns the first standard panel in list order whose StartX is at or after StartLocFromLeft,
    ''' or Nothing.
    ''' </summary>
    Friend Function getLeftMostIRCPanel(ByVal maxiEndDistanceAllowed As Single, ByVal subSegments As OptimumSegments, ByVal StartLocFromLeft As Single) As IOptimumSegment
        Dim leftMostIRCPanel As IOptimumSegment = Nothing

        For Each subSegment As IOptimumSegment In subSegments
            If subSegment.SubSegmentType = TypeOfSubSegment.IRCStandard Then
                If subSegment.StartX >= StartLocFromLeft Then
                    leftMostIRCPanel = subSegment
                    Exit For
                End If
            End If
        Next

        Return leftMostIRCPanel
    End Function
    ''' <summary>
    ''' Returns the first mandatory alternate panel starting at or after StartLocFromLeft whose
    ''' start, rounded up, is within the end distance limit.
    ''' </summary>
    Friend Function getLeftMostUsedAlternatePanel(ByVal maxiEndDistanceAllowed As Integer, ByVal subSegments As OptimumSegments, ByVal StartLocFromLeft As Single) As IOptimumSegment
        Dim leftMostAlternatePanel As IOptimumSegment = Nothing

        For Each subSegment As IOptimumSegment In subSegments
            If subSegment.SubSegmentType = TypeOfSubSegment.AlternatePanel Then
                If subSegment.AlternateMust Then
                    If subSegment.StartX >= StartLocFromLeft Then
                        ' Math.Ceiling rounds the start up before the comparison. With a limit of
                        ' 24, a start of 24.0 passes and a start of 24.2 (ceiling 25) is skipped,
                        ' and the loop then goes on to later panels.
                        If CInt(Math.Ceiling(subSegment.StartX)) <= maxiEndDistanceAllowed Then
                            leftMostAlternatePanel = subSegment
                            Exit For
                        End If
                    End If
                End If
            End If
        Next

        Return leftMostAlternatePanel

    End Function
    ''' <summary>
    ''' Decides for each alternate panel sub-segment whether it must be used, from the standard
    ''' panels around it. AlternateRemainder pieces are not considered.
    ''' </summary>
    Friend Sub SetAlternatePanels(ByRef subSegments As OptimumSegments, ByVal maxiEndDistanceAllowed As Integer)

        For Each Segment As IOptimumSegment In subSegments
            If Segment.SubSegmentType = TypeOfSubSegment.AlternatePanel Then

                ' A first-position alternate panel is required when the first standard panel's
                ' left edge lies beyond the end distance limit. End positions are only ever set to
                ' True here, never cleared.
                If Segment.SequentialIndex = 0 Then
                    If Me.LocationIRCLeftEnd(subSegments) > maxiEndDistanceAllowed Then
                        Segment.AlternateMust = True
                    End If

                ElseIf Segment.SequentialIndex = subSegments.count - 1 Then
                    ' A last-position alternate panel is required when the gap from the last
                    ' standard panel's right edge to the wall end exceeds the limit.
                    If Me.LocationIRCRightEnd(subSegments) > maxiEndDistanceAllowed Then
                        Segment.AlternateMust = True
                    End If
                Else
                    ' Interior alternate panels are reset first, so a flag left by an earlier call
                    ' cannot survive.
                    Segment.AlternateMust = False
                    ' Required when the standard panel centres on either side span at least the
                    ' spacing limit. For example, centres 60 and 300 span 240, which meets a limit
                    ' of 200.
                    If Me.LocationIRCRight(Segment.SequentialIndex, subSegments) - Me.LocationIRCLeft(Segment.SequentialIndex, subSegments) >= _AnalysisUtilities.GetInteriorMaxiDistance() Then
                        Segment.AlternateMust = True
                    End If
                End If

            End If
        Next

    End Sub
    ''' <summary>
    ''' Left edge of the first standard panel in the list, found as centre minus half its length: a
    ''' centre of 36 and a length of 48 give 12.
    ''' </summary>
    Friend Function LocationIRCLeftEnd(ByVal subSegments As OptimumSegments) As Single
        Dim indexSubSegment As Integer
        Dim lastIndex As Integer = subSegments.count - 1

        For indexSubSegment = 0 To lastIndex
            If subSegments.Item(indexSubSegment).SubSegmentType = TypeOfSubSegment.IRCStandard Then
                Return CType(subSegments.Item(indexSubSegment).CenterX - 0.5 * subSegments.Item(indexSubSegment).Length(), Single)
            End If
        Next indexSubSegment

        ' With no standard panel, the last sub-segment's EndX is returned, which makes a
        ' first-position alternate panel count as far from any standard panel.
        Return subSegments.Item(subSegments.count - 1).EndX

    End Function
    ''' <summary>
    ''' Centre of the nearest standard panel at or before subSegmentIndex, scanning backwards. The
    ''' first sub-segment's StartX is used when none exists.
    ''' </summary>
    Friend Function LocationIRCLeft(ByVal subSegmentIndex As Integer, ByVal subSegments As OptimumSegments) As Single

        For indexSubSegment As Integer = subSegmentIndex To 0 Step -1
            If subSegments.Item(indexSubSegment).SubSegmentType = TypeOfSubSegment.IRCStandard Then
                Return subSegments.Item(indexSubSegment).CenterX
            End If
        Next indexSubSegment

        Return subSegments.Item(0).StartX

    End Function
    ''' <summary>
    ''' Distance from the last standard panel's right edge to the wall end. With a wall of 240, a
    ''' centre of 204 and a length of 48, that is 36 minus 24, giving 12.
    ''' </summary>
    Friend Function LocationIRCRightEnd(ByVal subSegments As OptimumSegments) As Single
        Dim indexSubSegment As Integer
        Dim lastIndex As Integer = subSegments.count - 1

        For indexSubSegment = lastIndex To 0 Step -1
            If subSegments.Item(indexSubSegment).SubSegmentType = TypeOfSubSegment.IRCStandard Then
                Return CType(subSegments.Item(indexSubSegment).DistanceToMemberRightEnd - 0.5 * subSegments.Item(indexSubSegment).Length(), Single)
            End If
        Next indexSubSegment
        ' With no standard panel, the first sub-segment's distance from its centre to the wall end
        ' is returned.
        Return subSegments.Item(0).DistanceToMemberRightEnd

    End Function
    ''' <summary>
    ''' Centre of the nearest standard panel at or after subSegmentIndex, scanning forwards. The
    ''' last sub-segment's EndX is used when none exists.
    ''' </summary>
    Friend Function LocationIRCRight(ByVal subSegmentIndex As Integer, ByVal subSegments As OptimumSegments) As Single
        Dim lastIndex As Integer = subSegments.count - 1

        For indexSubSegment As Integer = subSegmentIndex To lastIndex
            If subSegments.Item(indexSubSegment).SubSegmentType = TypeOfSubSegment.IRCStandard Then
                Return subSegments.Item(indexSubSegment).CenterX
            End If
        Next indexSubSegment
        Return subSegments.Item(subSegments.count - 1).EndX

    End Function
    ''' <summary>
    ''' Builds every sub-segment, sorts them and then numbers them. The numbering must come after
    ''' the sort, because the searches treat SequentialIndex as the list position.
    ''' </summary>
    Friend Function getOptimalSegments(ByVal minimumLengthIRCPanel As Single, ByVal totalWallLength As Single, ByVal openingSegments As Segments, ByVal methodWallSegments As WallSegments) As OptimumSegments

        Dim indexSubSegment As Integer

        Dim optimumSubSegments As OptimumSegments = CreateOptimumSegments(minimumLengthIRCPanel, totalWallLength, openingSegments, methodWallSegments)
        optimumSubSegments.SortOptimumSegments()

        ' Anything added to the list after this point would not match its index.
        For indexSubSegment = 0 To optimumSubSegments.count - 1
            optimumSubSegments.Item(indexSubSegment).SequentialIndex = indexSubSegment
        Next

        Return optimumSubSegments
    End Function
    ''' <summary>
    ''' Cuts the wall segments into sub-segments. Standard panels are packed into each segment at
    ''' least as long as the minimum panel length, whatever its type. Alternate panels, unusable
    ''' pieces and openings are then appended.
    ''' </summary>
    Friend Function CreateOptimumSegments(ByVal minimumLengthIRCPanel As Single, ByVal totalWallLength As Single, ByVal openingSegments As Segments, ByVal methodWallSegments As WallSegments) As OptimumSegments
        Dim alternatePanelLength As Integer

        Dim leftSegIRC As IWallSegment = WallSegment.getInstance
        Dim leftSegIRCPosition As Integer
        Dim rightWallSegment As IWallSegment
        Dim rightSegIRC As IWallSegment = WallSegment.getInstance
        Dim rightSegIRCPosition As Integer
        Dim outputOptimumSegments As OptimumSegments = OptimumSegments.getInstance

        ' A single wall segment is divided from both sides and recorded with wall index 0.
        If methodWallSegments.count = 1 Then
            rightWallSegment = methodWallSegments.Item(0)

            Call DivideSegmentFromBothSides(totalWallLength,
                                            rightWallSegment.StartX,
                                            rightWallSegment.EndX,
                                            minimumLengthIRCPanel,
                                            0,
                                            rightWallSegment.BracingPanelStartSide,
                                            outputOptimumSegments)
        Else
            Dim indexWallSegment As Integer
            ' Finds the first wall segment long enough for a standard panel; after Exit For,
            ' indexWallSegment holds its position.
            For indexWallSegment = 0 To methodWallSegments.count - 1
                rightWallSegment = methodWallSegments.Item(indexWallSegment)

                If rightWallSegment.Length >= minimumLengthIRCPanel Then
                    leftSegIRC = rightWallSegment
                    leftSegIRCPosition = indexWallSegment
                    Exit For
                End If
            Next

            ' The interior range starts just after the first qualifying wall segment.
            Dim firstIndexWallSegment As Integer = indexWallSegment + 1
            For indexWallSegment = methodWallSegments.count - 1 To 0 Step -1
                rightWallSegment = methodWallSegments.Item(indexWallSegment)

                If rightWallSegment.Length >= minimumLengthIRCPanel Then
                    rightSegIRC = rightWallSegment
                    rightSegIRCPosition = indexWallSegment
                    Exit For
                End If
            Next

            ' The interior range ends just before the last qualifying wall segment. For lengths
            ' [20, 60, 30, 100, 10] with a minimum of 48, the ends are indexes 1 and 3 and the
            ' range is index 2 alone.
            Dim lastIndexWallSegment As Integer = indexWallSegment - 1

            ' Only one wall segment qualifies, so it is divided once from both sides.
            If leftSegIRC Is rightSegIRC Then

                Call DivideSegmentFromBothSides(totalWallLength, leftSegIRC.StartX, leftSegIRC.EndX, minimumLengthIRCPanel, leftSegIRCPosition, leftSegIRC.BracingPanelStartSide, outputOptimumSegments)
            Else
                Dim startLoc As Single
                Dim endLoc As Single
                ' An end segment shorter than two panel lengths holds one panel. That panel is
                ' packed from its start side, and any leftover becomes a remainder on the far
                ' side.
                If leftSegIRC.Length() < 2 * minimumLengthIRCPanel Then
                    If leftSegIRC.BracingPanelStartSide = PanelStartSide.Left Then
                        startLoc = DivideSegmentFromLeft(totalWallLength, leftSegIRC.StartX, leftSegIRC.EndX, leftSegIRC.StartX, leftSegIRC.EndX, minimumLengthIRCPanel, leftSegIRCPosition, outputOptimumSegments)
                        If startLoc < leftSegIRC.EndX Then
                            outputOptimumSegments.add(CreateSubSegmentPanel(totalWallLength, leftSegIRC.StartX, leftSegIRC.EndX, startLoc, leftSegIRC.EndX, TypeOfSubSegment.IRCRemainder, leftSegIRCPosition))
                        End If

                    ElseIf leftSegIRC.BracingPanelStartSide = PanelStartSide.Right Then
                        endLoc = DivideSegmentFromRight(totalWallLength, leftSegIRC.StartX, leftSegIRC.EndX, leftSegIRC.StartX, leftSegIRC.EndX, minimumLengthIRCPanel, leftSegIRCPosition, outputOptimumSegments)
                        If endLoc > leftSegIRC.StartX Then
                            outputOptimumSegments.add(CreateSubSegmentPanel(totalWallLength, leftSegIRC.StartX, leftSegIRC.EndX, leftSegIRC.StartX, endLoc, TypeOfSubSegment.IRCRemainder, leftSegIRCPosition))
                        End If
                    End If
                Else
                    Call DivideSegmentFromBothSides(totalWallLength, leftSegIRC.StartX, leftSegIRC.EndX, minimumLengthIRCPanel, leftSegIRCPosition, leftSegIRC.BracingPanelStartSide, outputOptimumSegments)
                End If

                If rightSegIRC.Length() < 2 * minimumLengthIRCPanel Then
                    If rightSegIRC.BracingPanelStartSide = PanelStartSide.Left Then
                        startLoc = DivideSegmentFromLeft(totalWallLength, rightSegIRC.StartX, rightSegIRC.EndX, rightSegIRC.StartX, rightSegIRC.EndX, minimumLengthIRCPanel, rightSegIRCPosition, outputOptimumSegments)
                        If startLoc < rightSegIRC.EndX Then
                            outputOptimumSegments.add(CreateSubSegmentPanel(totalWallLength, rightSegIRC.StartX, rightSegIRC.EndX, startLoc, rightSegIRC.EndX, TypeOfSubSegment.IRCRemainder, rightSegIRCPosition))
                        End If

                    ElseIf rightSegIRC.BracingPanelStartSide = PanelStartSide.Right Then
                        endLoc = DivideSegmentFromRight(totalWallLength, rightSegIRC.StartX, rightSegIRC.EndX, rightSegIRC.StartX, rightSegIRC.EndX, minimumLengthIRCPanel, rightSegIRCPosition, outputOptimumSegments)
                        If endLoc > rightSegIRC.StartX Then
                            outputOptimumSegments.add(CreateSubSegmentPanel(totalWallLength, rightSegIRC.StartX, rightSegIRC.EndX, rightSegIRC.StartX, endLoc, TypeOfSubSegment.IRCRemainder, rightSegIRCPosition))
                        End If
                    End If

                Else
                    Call DivideSegmentFromBothSides(totalWallLength, rightSegIRC.StartX, rightSegIRC.EndX, minimumLengthIRCPanel, rightSegIRCPosition, rightSegIRC.BracingPanelStartSide, outputOptimumSegments)
                End If

                ' Interior segments that are too short are skipped here; AddUnUseablePanelSegments
                ' may still record them.
                For indexWallSegment = firstIndexWallSegment To lastIndexWallSegment
                    rightWallSegment = methodWallSegments.Item(indexWallSegment)

                    If rightWallSegment.Length >= minimumLengthIRCPanel Then
                        rightWallSegment = methodWallSegments.Item(indexWallSegment)
                        Call DivideSegmentFromBothSides(totalWallLength, rightWallSegment.StartX, rightWallSegment.EndX, minimumLengthIRCPanel, indexWallSegment, rightWallSegment.BracingPanelStartSide, outputOptimumSegments)
                    End If
                Next
            End If
        End If

        ' Nothing assigned to an Integer is 0, so the check after AddAlternateSegments is really a
        ' test for 0.
        alternatePanelLength = Nothing

        AddAlternateSegments(totalWallLength, methodWallSegments, alternatePanelLength, outputOptimumSegments)
        ' Without any alternate segment, the minimum panel length is used as the unusable
        ' threshold, rounded to an integer: 47.5 becomes 48.
        If alternatePanelLength = Nothing Then alternatePanelLength = CType(minimumLengthIRCPanel, Integer)
        ' Must come after AddAlternateSegments, because its threshold is the alternate panel
        ' length that call reports back.
        AddUnUseablePanelSegments(totalWallLength, alternatePanelLength, methodWallSegments, outputOptimumSegments)
        ' Openings go last, but their list position does not matter because the caller sorts
        ' afterwards.
        AddOpeningSegments(totalWallLength, openingSegments, outputOptimumSegments)


        Return outputOptimumSegments
    End Function
    ''' <summary>
    ''' For each alternate wall segment, adds one alternate panel of AlternatePanelLength at its
    ''' start side and, if the segment is longer, an AlternateRemainder over the rest. It reports
    ''' the last such length through alternatePanelLength.
    ''' </summary>
    Friend Sub AddAlternateSegments(ByVal totalWallLength As Single, ByVal methodWallSegments As WallSegments, ByRef alternatePanelLength As Integer, ByRef subSegments As OptimumSegments)
        Dim newSegment As IOptimumSegment = OptimumSegment.getInstance

        For indexWallSegment As Integer = 0 To methodWallSegments.count - 1
            Dim wallSegment As IWallSegment = methodWallSegments.Item(indexWallSegment)

            If wallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then
                If wallSegment.BracingPanelStartSide = PanelStartSide.Left Then
                    ' Left start: for a wall segment [100,160] with a panel length of 24, the
                    ' panel is [100,124] and the remainder [124,160].
                    newSegment = CreateSubSegmentPanel(totalWallLength, wallSegment.StartX, wallSegment.EndX, wallSegment.StartX, wallSegment.StartX + wallSegment.AlternatePanelLength, TypeOfSubSegment.AlternatePanel, indexWallSegment)
                    newSegment.AlternateBracingMethod = wallSegment.AlternateBracingMethod
                    newSegment.AlternatePanelApplied = wallSegment.AlternatePanelApplied
                    newSegment.AlternatePanelLength = wallSegment.AlternatePanelLength
                    newSegment.AlternatePanelApplied = wallSegment.AlternatePanelApplied
                    ' This is overwritten for each alternate wall segment, so the last one in the
                    ' list sets the value passed back.
                    alternatePanelLength = newSegment.AlternatePanelLength
                    subSegments.add(newSegment)

                    ' The remainder is never marked applied and starts with no bracing panels, so
                    ' only the panel piece can carry bracing.
                    If wallSegment.Length > wallSegment.AlternatePanelLength Then
                        newSegment = CreateSubSegmentPanel(totalWallLength, wallSegment.StartX, wallSegment.EndX, wallSegment.StartX + wallSegment.AlternatePanelLength, wallSegment.EndX, TypeOfSubSegment.AlternateRemainder, indexWallSegment)
                        newSegment.AlternateBracingMethod = wallSegment.AlternateBracingMethod
                        newSegment.AlternatebracingPanels.clear()
                        newSegment.AlternatePanelApplied = False
                        newSegment.AlternatePanelLength = wallSegment.AlternatePanelLength
                        alternatePanelLength = newSegment.AlternatePanelLength
                        subSegments.add(newSegment)
                    End If

                ElseIf wallSegment.BracingPanelStartSide = PanelStartSide.Right Then
                    ' Right start: for the same [100,160] with 24, the panel is [136,160] and the
                    ' remainder [100,136].
                    newSegment = CreateSubSegmentPanel(totalWallLength, wallSegment.StartX, wallSegment.EndX, wallSegment.EndX - wallSegment.AlternatePanelLength, wallSegment.EndX, TypeOfSubSegment.AlternatePanel, indexWallSegment)
                    newSegment.AlternateBracingMethod = wallSegment.AlternateBracingMethod
                    newSegment.AlternatePanelApplied = wallSegment.AlternatePanelApplied
                    newSegment.AlternatePanelLength = wallSegment.AlternatePanelLength
                    newSegment.AlternatePanelApplied = wallSegment.AlternatePanelApplied
                    alternatePanelLength = newSegment.AlternatePanelLength
                    subSegments.add(newSegment)

                    If wallSegment.Length > wallSegment.AlternatePanelLength Then
                        newSegment = CreateSubSegmentPanel(totalWallLength, wallSegment.StartX, wallSegment.EndX, wallSegment.StartX, wallSegment.EndX - wallSegment.AlternatePanelLength, TypeOfSubSegment.AlternateRemainder, indexWallSegment)
                        newSegment.AlternateBracingMethod = wallSegment.AlternateBracingMethod
                        newSegment.AlternatebracingPanels.clear()
                        newSegment.AlternatePanelApplied = False
                        newSegment.AlternatePanelLength = wallSegment.AlternatePanelLength
                        alternatePanelLength = newSegment.AlternatePanelLength
                        subSegments.add(newSegment)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Records any wall segment, of any type, shorter than the alternate panel length as an
    ''' unusable piece covering the whole segment.
    ''' </summary>
    Friend Sub AddUnUseablePanelSegments(ByVal totalWallLength As Single, ByVal alternatePanelLength As Single, ByVal methodWallSegments As WallSegments, ByRef subSegments As OptimumSegments)

        For indexWallSegment As Integer = 0 To methodWallSegments.count - 1
            Dim wallSegment As IWallSegment = methodWallSegments.Item(indexWallSegment)

            If wallSegment.Length < alternatePanelLength Then
                subSegments.add(CreateSubSegmentPanel(totalWallLength, wallSegment.StartX, wallSegment.EndX, wallSegment.StartX, wallSegment.EndX, TypeOfSubSegment.unUseable, indexWallSegment))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds each opening as its own sub-segment. It stores the opening's index, not a wall index,
    ''' which is why CreateOptimalWallSegments filters sub-segments by type.
    ''' </summary>
    Friend Sub AddOpeningSegments(ByVal totalWallLength As Single, ByVal openingSegments As Segments, ByRef subSegments As OptimumSegments)
        For indexOpeningSegment As Integer = 0 To openingSegments.count - 1
            Dim openingSegment As ISegment = openingSegments.Item(indexOpeningSegment)
            subSegments.add(CreateSubSegmentPanel(totalWallLength, openingSegment.StartX, openingSegment.EndX, openingSegment.StartX, openingSegment.EndX, TypeOfSubSegment.Opening, indexOpeningSegment))
        Next
    End Sub
    ''' <summary>
    ''' Packs standard panels inward from both ends of a segment and puts at most one extra panel
    ''' plus a remainder in the middle. A segment that holds exactly one panel is packed only from
    ''' its start side.
    ''' </summary>
    Friend Sub DivideSegmentFromBothSides(ByVal totalWallLength As Single,
                                          ByVal parentSegStart As Single,
                                          ByVal parentSegEnd As Single,
                                          ByVal subSegmentLength As Single,
                                          ByVal InputWallSegmentIndex As Integer,
                                          ByVal bracingPanelStart As PanelStartSide,
                                          ByRef subSegments As OptimumSegments)

        Dim numberOfSubSegments As Integer
        Dim panelCenterLine As Single
        ' The number of whole panels that fit: a length of 200 with a panel of 48 gives 4.
        numberOfSubSegments = CType(Math.Floor((parentSegEnd - parentSegStart) / subSegmentLength), Integer)
        panelCenterLine = (parentSegStart + parentSegEnd) / 2

        ' With exactly one panel, packing from the start side leaves the remainder on the far
        ' side, e.g. [0,60] starting left gives [0,48] and a remainder of [48,60].
        If numberOfSubSegments = 1 Then
            If bracingPanelStart = PanelStartSide.Left Then
                Dim segEndX As Single = DivideSegmentFromLeft(totalWallLength, parentSegStart, parentSegEnd, parentSegStart, parentSegEnd, subSegmentLength, InputWallSegmentIndex, subSegments)
                If segEndX < parentSegEnd Then
                    subSegments.add(CreateSubSegmentPanel(totalWallLength, parentSegStart, parentSegEnd, segEndX, parentSegEnd, TypeOfSubSegment.IRCRemainder, InputWallSegmentIndex))
                End If

            ElseIf bracingPanelStart = PanelStartSide.Right Then
                Dim startX As Single = DivideSegmentFromRight(totalWallLength, parentSegStart, parentSegEnd, parentSegStart, parentSegEnd, subSegmentLength, InputWallSegmentIndex, subSegments)
                If startX > parentSegStart Then
                    subSegments.add(CreateSubSegmentPanel(totalWallLength, parentSegStart, parentSegEnd, parentSegStart, startX, TypeOfSubSegment.IRCRemainder, InputWallSegmentIndex))
                End If
            End If

        Else
            ' For [0,200] with 48, the centre is 100. The left half gives [0,48] and [48,96] and
            ' returns 96; the right half gives [152,200] and [104,152] and returns 104, leaving an
            ' 8-long gap.
            Dim segStartX As Single = DivideSegmentFromLeft(totalWallLength, parentSegStart, parentSegEnd, parentSegStart, panelCenterLine, subSegmentLength, InputWallSegmentIndex, subSegments)
            Dim segEndX As Single = DivideSegmentFromRight(totalWallLength, parentSegStart, parentSegEnd, panelCenterLine, parentSegEnd, subSegmentLength, InputWallSegmentIndex, subSegments)

            ' Each half was packed as far as it would go, so the gap is shorter than two panel
            ' lengths and holds at most one more panel. A gap exactly equal to subSegmentLength
            ' becomes that panel, with no remainder.
            If segEndX - segStartX >= subSegmentLength Then
                ' A segment centred in the left half of the wall places the extra panel against
                ' its left group with the remainder on the right; otherwise the mirror holds. For
                ' example, [0,240] on a 480 wall gets the extra panel [96,144] and no remainder.
                If panelCenterLine <= totalWallLength / 2 Then
                    subSegments.add(CreateSubSegmentPanel(totalWallLength, parentSegStart, parentSegEnd, segStartX, segStartX + subSegmentLength, TypeOfSubSegment.IRCStandard, InputWallSegmentIndex))
                    If segEndX - (segStartX + subSegmentLength) > 0 Then
                        subSegments.add(CreateSubSegmentPanel(totalWallLength, parentSegStart, parentSegEnd, segStartX + subSegmentLength, segEndX, TypeOfSubSegment.IRCRemainder, InputWallSegmentIndex))
                    End If

                Else
                    subSegments.add(CreateSubSegmentPanel(totalWallLength, parentSegStart, parentSegEnd, segEndX - subSegmentLength, segEndX, TypeOfSubSegment.IRCStandard, InputWallSegmentIndex))
                    If segEndX - segStartX - subSegmentLength > 0 Then
                        subSegments.add(CreateSubSegmentPanel(totalWallLength, parentSegStart, parentSegEnd, segStartX, segEndX - subSegmentLength, TypeOfSubSegment.IRCRemainder, InputWallSegmentIndex))
                    End If
                End If
            ElseIf segEndX - segStartX > 0 Then
                ' A gap shorter than one panel becomes a single remainder, such as [96,104] in the
                ' 200-long example.
                subSegments.add(CreateSubSegmentPanel(totalWallLength, parentSegStart, parentSegEnd, segStartX, segEndX, TypeOfSubSegment.IRCRemainder, InputWallSegmentIndex))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Packs whole panels leftward from segEnd and returns the start of the last one placed, or
    ''' segEnd when none fit. For [0,100] with 48, it adds [52,100] and [4,52] and returns 4.
    ''' </summary>
    Friend Function DivideSegmentFromRight(ByVal totalWallLength As Single, ByVal parentSegStart As Single, ByVal parentSegEnd As Single, ByVal segStart As Single, ByVal segEnd As Single, ByVal subSegmentLength As Single, ByVal InputWallSegmentIndex As Integer, ByRef subSegments As OptimumSegments) As Single

        Dim numberOfsubSegments As Integer
        numberOfsubSegments = CType(Math.Floor((segEnd - segStart) / subSegmentLength), Integer)
        Dim subSegmentEnd As Single = segEnd
        Dim subSegmentStart As Single
        Dim index As Integer

        For index = 0 To numberOfsubSegments - 1
            subSegmentStart = subSegmentEnd - subSegmentLength
            subSegments.add(CreateSubSegmentPanel(totalWallLength, parentSegStart, parentSegEnd, subSegmentStart, subSegmentEnd, TypeOfSubSegment.IRCStandard, InputWallSegmentIndex))
            subSegmentEnd = subSegmentStart
        Next

        Return subSegmentEnd
    End Function
    ''' <summary>
    ''' Packs whole panels rightward from segStart and returns the end of the last one placed, or
    ''' segStart when none fit. For [0,100] with 48, it adds [0,48] and [48,96] and returns 96.
    ''' </summary>
    Friend Function DivideSegmentFromLeft(ByVal totalWallLength As Single,
                                          ByVal parentSegStart As Single,
                                          ByVal parentSegEnd As Single,
                                          ByVal segStart As Single,
                                          ByVal segEnd As Single,
                                          ByVal subSegmentLength As Single,
                                          ByVal InputWallSegmentIndex As Integer,
                                          ByRef subSegments As OptimumSegments) As Single

        Dim numberOfsubSegments As Integer
        numberOfsubSegments = CType(Math.Floor((segEnd - segStart) / subSegmentLength), Integer)
        Dim subSegmentStart As Single = segStart
        Dim subSegmentEnd As Single
        Dim index As Integer

        For index = 0 To numberOfsubSegments - 1
            subSegmentEnd = subSegmentStart + subSegmentLength
            subSegments.add(CreateSubSegmentPanel(totalWallLength, parentSegStart, parentSegEnd, subSegmentStart, subSegmentEnd, TypeOfSubSegment.IRCStandard, InputWallSegmentIndex))
            subSegmentStart = subSegmentEnd
        Next

        Return subSegmentStart
    End Function
    ''' <summary>
    ''' Creates one sub-segment and stores its distances from the wall ends and from its parent
    ''' segment's ends, all measured from its centre.
    ''' </summary>
    Friend Function CreateSubSegmentPanel(ByVal totalWallLength As Single, ByVal parentSegStart As Single, ByVal parentSegEnd As Single, ByVal subSegStart As Single, ByVal subSegEnd As Single, ByVal segmentType As TypeOfSubSegment, ByVal InputWallSegmentIndex As Integer) As IOptimumSegment
        Dim subSegment As IOptimumSegment

        subSegment = OptimumSegment.getInstance

        subSegment.InputWallSegmentIndex = InputWallSegmentIndex
        subSegment.StartX = subSegStart
        subSegment.EndX = subSegEnd

        ' CenterX is read only after StartX and EndX are set. The wall is taken to start at 0, so
        ' the centre is the distance to the left end; for a centre c on a wall of 240, the right
        ' distance is 240 minus c.
        subSegment.DistanceToMemberLeftEnd = subSegment.CenterX
        subSegment.DistanceToMemberRightEnd = totalWallLength - subSegment.CenterX

        ' Distances inside the parent are measured from the parent's own start and end, not from
        ' the wall's.
        subSegment.DistanceToSegmentLeftEnd = subSegment.CenterX - parentSegStart
        subSegment.DistanceToSegmentRightEnd = parentSegEnd - subSegment.CenterX
        subSegment.SubSegmentType = segmentType
        Return subSegment
    End Function

    ''' <summary>
    ''' Checks each opening in order. An opening whose spread between neighbouring panel centres is
    ''' too wide is first handled by up to two calls to solveLongOpening; the first opening that
    ''' still fails stops the loop and raises the large-opening warning.
    ''' </summary>
    Friend Function CheckOpening(ByVal openingSegments As Segments, ByVal minimumLengthIRCPanel As Single, ByVal AlternatePanelLength As Integer, ByRef methodWallSegments As WallSegments) As Boolean
        Dim OpeningsOK As Boolean = True
        Dim recomendedLength As Single
        Dim openingSegment As ISegment
        Dim middleDistance As Single
        For indexOpening As Integer = 0 To openingSegments.count - 1
            openingSegment = openingSegments.Item(indexOpening)

            ' An opening longer than 288 fails at once, and no neighbouring segment is changed.
            If openingSegment.Length() > 288 Then
                OpeningsOK = False
                Exit For
            Else
                ' Opening i is treated as lying between wall segment i and wall segment i plus 1.
                Dim wallSegmentIndexBefore As Integer = indexOpening
                Dim wallSegmentIndexAfter As Integer = indexOpening + 1

                middleDistance = GetMiddleDistance(wallSegmentIndexBefore, wallSegmentIndexAfter, openingSegment, minimumLengthIRCPanel, AlternatePanelLength, methodWallSegments)

                ' The spread is compared with the same interior spacing limit used for panel
                ' placement.
                If middleDistance > _AnalysisUtilities.GetInteriorMaxiDistance() Then
                    Dim solved As Boolean = solveLongOpening(wallSegmentIndexBefore, wallSegmentIndexAfter, methodWallSegments)
                    If solved Then
                        ' Re-measured after the neighbouring segment's start side and applied flag
                        ' were changed.
                        middleDistance = GetMiddleDistance(wallSegmentIndexBefore, wallSegmentIndexAfter, openingSegment, minimumLengthIRCPanel, AlternatePanelLength, methodWallSegments)
                        If middleDistance > _AnalysisUtilities.GetInteriorMaxiDistance() Then
                            ' Each call moves and marks at most one neighbour, and a marked
                            ' neighbour no longer qualifies, so a second call can move the panel
                            ' on the other side.
                            Dim solvedAgain As Boolean = solveLongOpening(wallSegmentIndexBefore, wallSegmentIndexAfter, methodWallSegments)
                            If solvedAgain Then
                                middleDistance = GetMiddleDistance(wallSegmentIndexBefore, wallSegmentIndexAfter, openingSegment, minimumLengthIRCPanel, AlternatePanelLength, methodWallSegments)
                                If middleDistance > _AnalysisUtilities.GetInteriorMaxiDistance() Then
                                    OpeningsOK = False
                                    Exit For
                                End If
                            Else
                                OpeningsOK = False
                                Exit For
                            End If
                        End If

                    Else
                        OpeningsOK = False
                        Exit For
                    End If
                End If
            End If
        Next

        ' The warning is raised at most once per call, however many openings would fail.
        If Not OpeningsOK Then
            Validation.LargeOpening()
        End If

        Return OpeningsOK

    End Function
    ''' <summary>
    ''' Moves a neighbouring wall segment's panels to the side facing the opening and marks that
    ''' segment applied. It returns True when one segment was changed and False when neither
    ''' neighbour qualifies.
    ''' </summary>
    Friend Function solveLongOpening(ByVal wallIndexBefore As Integer, ByVal wallIndexAfter As Integer, ByVal methodWallSegments As WallSegments) As Boolean
        Dim segmentBeforeIndexOK As Boolean
        Dim segmentAfterIndexOK As Boolean
        Dim rightWallSegment As IWallSegment = WallSegment.getInstance
        Dim leftWallSegment As IWallSegment = methodWallSegments.item(wallIndexBefore)

        ' The segment before qualifies only if nothing is applied yet, it is a standard or
        ' alternate segment, and its panels start on the Left, away from the opening.
        If wallIndexBefore >= 0 Then
            If Not leftWallSegment.IRCBracingPanelApplied AndAlso Not leftWallSegment.AlternatePanelApplied Then
                If leftWallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel OrElse leftWallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                    If leftWallSegment.BracingPanelStartSide = PanelStartSide.Left Then
                        segmentBeforeIndexOK = True
                    Else
                        segmentBeforeIndexOK = False
                    End If
                Else
                    segmentBeforeIndexOK = False
                End If
            Else
                segmentBeforeIndexOK = False
            End If
        Else
            segmentBeforeIndexOK = False
        End If

        ' The segment after qualifies on the same terms, with its panels starting on the Right; a
        ' missing segment after the last opening never qualifies.
        If wallIndexAfter <= methodWallSegments.count - 1 Then
            rightWallSegment = methodWallSegments.Item(wallIndexAfter)
            If Not rightWallSegment.IRCBracingPanelApplied AndAlso Not rightWallSegment.AlternatePanelApplied Then
                If rightWallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel OrElse rightWallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                    If rightWallSegment.BracingPanelStartSide = PanelStartSide.Right Then
                        segmentAfterIndexOK = True
                    Else
                        segmentAfterIndexOK = False
                    End If
                Else
                    segmentAfterIndexOK = False
                End If
            Else
                segmentAfterIndexOK = False
            End If
        Else
            segmentAfterIndexOK = False
        End If

        ' When both qualify, exactly one is changed. It is the segment before the opening, except
        ' when that one is alternate and the one after is standard, in which case the standard one
        ' after is moved.
        If segmentBeforeIndexOK AndAlso segmentAfterIndexOK Then
            If leftWallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel AndAlso rightWallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then
                leftWallSegment.AlternatePanelApplied = True
                leftWallSegment.BracingPanelStartSide = PanelStartSide.Right
            ElseIf leftWallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard AndAlso rightWallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                leftWallSegment.IRCBracingPanelApplied = True
                leftWallSegment.BracingPanelStartSide = PanelStartSide.Right
            ElseIf leftWallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel AndAlso rightWallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                rightWallSegment.IRCBracingPanelApplied = True
                rightWallSegment.BracingPanelStartSide = PanelStartSide.Left
            ElseIf leftWallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard AndAlso rightWallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then
                leftWallSegment.IRCBracingPanelApplied = True
                leftWallSegment.BracingPanelStartSide = PanelStartSide.Right
            End If
            Return True
        End If

        ' Only the segment after qualifies, so it is marked for its type and its panels are moved
        ' to start on the Left.
        If segmentBeforeIndexOK = False Then
            If segmentAfterIndexOK = True Then
                If rightWallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then
                    rightWallSegment.AlternatePanelApplied = True
                ElseIf rightWallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                    rightWallSegment.IRCBracingPanelApplied = True
                End If
                rightWallSegment.BracingPanelStartSide = PanelStartSide.Left
                Return True
            End If
        End If

        ' Only the segment before qualifies, so it is marked for its type and its panels are moved
        ' to start on the Right.
        If segmentBeforeIndexOK = True AndAlso segmentAfterIndexOK = False Then
            If leftWallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then
                leftWallSegment.AlternatePanelApplied = True
            ElseIf leftWallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                leftWallSegment.IRCBracingPanelApplied = True
            End If
            leftWallSegment.BracingPanelStartSide = PanelStartSide.Right
            Return True
        End If

        ' No neighbour could be moved, so CheckOpening treats the opening as failing.
        Return False
    End Function
    ''' <summary>
    ''' Spread across the opening: distanceBefore from the segment before, plus the opening length, plus distanceAfter
    ''' from the segment after. distanceAfter is 0 when no segment follows. Example: 24 + 200 + 24 = 248.
    ''' </summary>
    Friend Function GetMiddleDistance(ByVal wallIndexBefore As Integer, ByVal wallIndexAfter As Integer, ByVal opening As ISegment, ByVal minimumLengthIRCPanel As Single, ByVal AlternatePanelLength As Integer, ByVal methodWallSegments As WallSegments) As Single

        ' Each neighbouring segment reports how far its bracing panel centre sits from the end
        ' that touches the opening.
        Dim distanceBefore As Single = methodWallSegments.Item(wallIndexBefore).BracingPanelCenterToRightSegmentEnd(minimumLengthIRCPanel, AlternatePanelLength)

        Dim distanceAfter As Single
        ' The opening's index doubles as the index of the wall segment before it, so the last
        ' opening may have no segment after it.
        If wallIndexAfter <= methodWallSegments.count - 1 Then
            distanceAfter = methodWallSegments.Item(wallIndexAfter).BracingPanelCenterToLeftSegmentEnd(minimumLengthIRCPanel, AlternatePanelLength)
        Else
            distanceAfter = 0
        End If
        Return distanceBefore + distanceAfter + opening.Length()

    End Function

End Class
