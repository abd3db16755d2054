' Scores one bracing method on a wall line by running its placement steps over one WallSegments
' collection and summing the bracing lengths they report. The lengths come from the return of
' getLengthUsedForIRCPanels and from ByRef outputs of CheckEndPanelRule and
' CheckDistanceBetweenPanels, which also set the pass flags that decide the result together with
' the total. Limits that depend on seismic category, wall location and method index come from
' _AnalysisUtilities. After layout, _AnalysisUtilities attaches the tie-down, corner-panel,
' both-sides and stack messages to the output built from the segments.
Partial Friend Class MethodAnalyzer_Basic

    'Return -1 when the method can't satisfy the required length or the panel placement rules
    'Return value >=Required length when the method satisfies the required length
    'The order is that of the regions: IRC panels on every long segment, alternate panels for
    'large openings, then the end panels, the distance between panels and, last, extra interior
    'alternate panels until the required length is met. Every alternate panel counts 48.
    Private Function AnalyzeMethod(methodIndex As Integer, _
                                   selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, _
                                   selectedWallLocation As WallLocation, _
                                   selectedStoryCondition As Condition2003, _
                                   selectedAlternateBracing As BracingMethods, _
                                   continuouslySheathed As Boolean, _
                                   brickVeneerOption As Boolean, _
                                   totalWallLength As Single, _
                                   wallHeight As Double, _
                                   numberOfOpenings As Integer, _
                                   inputOpeningSegments As Segments, _
                                   minimumLengthIRCPanel As Single, _
                                   alternatePanelLength As Integer, _
                                   requiredLength As Double, _
                                   ByRef methodWallSegments As WallSegments, _
                                   ByRef warningMessages As IGWCollection(Of IRCProblemMessage), _
                                   ByRef tempWallBracingOutput As IIRCWallBracingOutput, _
                                   startLoc As Single, endLoc As Single) As Single Implements IMethodAnalyzer.AnalyzeMethod

        Dim providedLength As Single
        Dim bracingLengthForEndPanels As Single
        Dim bracingLengthInterPanels As Single
        ' Pass flags filled ByRef by the two check calls below; all three must end True for the
        ' method to be accepted.
        Dim okToRightEnd, okToLeftEnd, okInterDistance As Boolean

        ' The end-distance limit varies with seismic category, wall location and method, so one
        ' wall line can pass this rule for one method and fail it for another.
        Dim maxiEndDistanceAllowed As Integer = _AnalysisUtilities.GetMaximumEndDistanceAllowed(selectedSeismicDesign, selectedWallLocation, methodIndex)
        Dim IRCProvidedLengthRatio As Single = _AnalysisUtilities.getIRCStandardProvidedLengthRatio(selectedWallLocation, methodIndex)

        ' First term of the provided total; later steps only add to it.
        providedLength = getLengthUsedForIRCPanels(IRCProvidedLengthRatio, minimumLengthIRCPanel, methodWallSegments)

        ' This call's result is not added to providedLength.
        FillSegemtnsForLargeOpening(numberOfOpenings, alternatePanelLength, minimumLengthIRCPanel, wallHeight, methodWallSegments)

        ' The end rule counts every alternate panel applied so far, those of large openings too.
        CheckEndPanelRule(maxiEndDistanceAllowed, numberOfOpenings, totalWallLength, wallHeight, methodWallSegments, _
                          bracingLengthForEndPanels, okToRightEnd, okToLeftEnd, warningMessages)
        ' A failed end check only records a warning here; the method is still laid out and is
        ' rejected later by the final test.
        If Not okToLeftEnd AndAlso Utilities.isOkAddMessage(17, warningMessages) Then
            warningMessages.Add(New IRCProblemMessage(17, IRCProblemMessage.LeftBracedWallPanelEndDistance))
        End If
        If Not okToRightEnd AndAlso Utilities.isOkAddMessage(18, warningMessages) Then
            warningMessages.Add(New IRCProblemMessage(18, IRCProblemMessage.RightBracedWallPanelEndDistance))
        End If

        ' The opening segments are passed alongside the wall segments because the spacing check
        ' looks at where the openings lie.
        CheckDistanceBetweenPanels(numberOfOpenings, minimumLengthIRCPanel, inputOpeningSegments, wallHeight, totalWallLength, _
                                   alternatePanelLength, methodWallSegments, bracingLengthInterPanels, okInterDistance, warningMessages)

        ' For example, 48 from IRC panels plus 48 from end panels plus 0 interior gives 96, which
        ' meets a required 57.6, so no extra panels are placed.
        providedLength = providedLength + bracingLengthForEndPanels + bracingLengthInterPanels
        If providedLength < requiredLength Then
            ' requiredLength is narrowed to Single here, and providedLength is passed in to be
            ' raised as panels are added; if it is still short afterwards, the final test returns
            ' -1.
            LocateExtraInteriorPanels(numberOfOpenings, CType(requiredLength, Single), wallHeight, totalWallLength, methodWallSegments, providedLength)
        End If

        ' Built only after every placement step so it shows the final segments, and before the
        ' message setters that write into it.
        tempWallBracingOutput = GetTempWallBracingOutput(methodWallSegments)

        _AnalysisUtilities.SetTieDownMessageForMethod(selectedSeismicDesign, selectedWallLocation, methodIndex, totalWallLength, _
                                                      continuouslySheathed, selectedAlternateBracing, tempWallBracingOutput, methodWallSegments)
        _AnalysisUtilities.SetRequiredCornerPanelsMessage(methodIndex, continuouslySheathed, selectedAlternateBracing, tempWallBracingOutput)
        ' These two messages depend only on the alternate bracing and story condition, not on this
        ' method's layout.
        _AnalysisUtilities.SetIRCAlterBracedWallBothSidesMessage(selectedAlternateBracing, selectedStoryCondition, tempWallBracingOutput)
        _AnalysisUtilities.SetShearPanelStackMessage(selectedAlternateBracing, selectedStoryCondition, tempWallBracingOutput)

        ' The caller still receives tempWallBracingOutput and any warnings even when -1 is
        ' returned here.
        If Not (okToLeftEnd AndAlso okToRightEnd AndAlso okInterDistance) OrElse providedLength < requiredLength Then
            Return -1
        End If
        ' Here the value is at least requiredLength, and it can exceed it.
        Return providedLength
    End Function

End Class
