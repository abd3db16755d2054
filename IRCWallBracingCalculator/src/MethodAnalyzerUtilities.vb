''' <summary>
''' Adds warning messages to a wall bracing output object and supplies distance and length-ratio
''' values for bracing method analysis. Callers pass in a shared IIRCWallBracingOutput, and each Set
''' method checks the method index, story condition, seismic or wind category, or alternate bracing
''' choice before appending a numbered IRCProblemMessage to its WarningMessages. The tie-down check
''' finds the outer extents of the standard panels and of the alternate panels with four scanning
''' helpers, then compares them against each other and against the wall length. The short-corner
''' helpers scan wall segments for one lying within 24 inches of either end of the wall. The
''' constructor is private, so instances come only from getInstance.
''' </summary>
Friend Class MethodAnalyzerUtilities
    Implements IMethodAnalyzerUtilities

    ''' <summary>
    ''' Returned unchanged by GetInteriorMaxiDistance.
    ''' </summary>
    Private Const interiorMaxiDistance As Single = 300 'default maximum distance between bracing panels
    ''' <summary>
    ''' Private, so outside code has to obtain instances through getInstance.
    ''' </summary>
    Private Sub New()

    End Sub
    ''' <summary>
    ''' Each call builds a new instance rather than handing back a shared one.
    ''' </summary>
    Public Shared Function getInstance() As IMethodAnalyzerUtilities
        Return New MethodAnalyzerUtilities
    End Function

    Friend Sub SetIRCAlterBracedWallBothSidesMessage(ByVal selectedAlternateBracing As BracingMethods, ByVal selectedStoryCondition As Condition2003, ByRef tempWallBracingOutput As IIRCWallBracingOutput) Implements IMethodAnalyzerUtilities.SetIRCAlterBracedWallBothSidesMessage
        ' Uses And, not AndAlso, so all three tests are evaluated. Message 102 is added only for
        ' the first story of a two-story building that has at least one alternate panel.
        If tempWallBracingOutput.AlternateWallBracingPanels.count() > 0 And selectedAlternateBracing = BracingMethods.IRCAlternateBraceWallPanels And selectedStoryCondition = Condition2003.FirstStoryOfTwoStory Then
            Dim altBraceBothSideMessage As New IRCProblemMessage(102, IRCProblemMessage.IRCAlterBothSideTheathing)
            tempWallBracingOutput.WarningMessages.Add(altBraceBothSideMessage)
        End If
    End Sub

    Friend Sub SetRequiredCornerPanelsMessage(ByVal methodIndex As Integer, ByVal continuouslySheathed As Boolean, ByVal selectedAlternateBracingMethod As BracingMethods, ByRef tempWallBracingOutput As IIRCWallBracingOutput) Implements IMethodAnalyzerUtilities.SetRequiredCornerPanelsMessage
        ' Message 103 depends only on method index 3 together with continuous sheathing.
        If methodIndex = 3 Then
            If continuouslySheathed Then
                tempWallBracingOutput.WarningMessages.Add(New IRCProblemMessage(103, IRCProblemMessage.RequiredCornerPanels))
                If selectedAlternateBracingMethod = BracingMethods.None Then
                End If
            End If
        End If
    End Sub

    Friend Sub SetShearPanelStackMessage(ByVal selectedAlternateBracing As BracingMethods, ByVal selectedStoryCondition As Condition2003, ByRef tempWallBracingOutput As IIRCWallBracingOutput) Implements IMethodAnalyzerUtilities.SetShearPanelStackMessage

        ' Message 104 requires at least one alternate panel with the bribeLioShearBrace method, on
        ' either the top of a two-story building or the second story of a three-story building.
        If tempWallBracingOutput.AlternateWallBracingPanels.count() > 0 And selectedAlternateBracing = BracingMethods.bribeLioShearBrace Then
            If selectedStoryCondition = Condition2003.TopOfTwoStory Or selectedStoryCondition = Condition2003.SecondStoryOfThreeStory Then
                Dim shearPanelStackMessage As New IRCProblemMessage(104, IRCProblemMessage.ShearBraceStack)
                tempWallBracingOutput.WarningMessages.Add(shearPanelStackMessage)
            End If
        End If

    End Sub
    Friend Sub SetTieDownMessageForMethod(ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, ByVal selectedWallLocation As WallLocation, ByVal methodIndex As Integer, ByVal totalWallLength As Single, ByVal ContinuouslySheathed As Boolean, ByVal selectedAlternateBracing As BracingMethods, ByRef tempWallBracingOutput As IIRCWallBracingOutput, ByRef WallSegments As WallSegments) Implements IMethodAnalyzerUtilities.SetTieDownMessageForMethod
        Dim leftMostAlternatePanelPoint As Single
        Dim leftMostIRCPanelPoint As Single
        Dim rightMostIRCPanelPoint As Single
        Dim rightMostAlternatePanelPoint As Single 'Used to determine the greates value of all points.

        ' Everything below, including the short-corner call, runs only for method index 3.
        If methodIndex = 3 Then  'If we have method 3 and
            If selectedWallLocation = WallLocation.Exterior Then 'we are at an exterior wall line and

                ' Only the three D seismic categories, which share the 110 mph wind rating, reach
                ' the panel extent comparison.
                If selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.D0orWind110mph Or selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.D1orWind110mph Or selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.D2orWind110mph Then ' we are in a 110 winspeed or seismic D design situation

                    ' Find the most right portion of the furthest right IRC Panel

                    rightMostIRCPanelPoint = Me.RightmostIrcPanelPoint(tempWallBracingOutput.StandardIRCBracingPanels)

                    '' Find the most left portion of the furthest left IRC Panel

                    leftMostIRCPanelPoint = Me.LeftmostIrcPanelPoint(tempWallBracingOutput.StandardIRCBracingPanels)

                    '' Find the most right portion of the furthest right Alternate Panel

                    rightMostAlternatePanelPoint = RightmostAlternativePanelPoint(tempWallBracingOutput.AlternateWallBracingPanels)

                    '' Find the most left portion of the furthest left Alternate Panel

                    leftMostAlternatePanelPoint = LeftmostAlternativePanelPoint(tempWallBracingOutput.AlternateWallBracingPanels)

                    ' A message is raised when the standard panels reach past the alternate panels
                    ' on one side without touching that wall end. Example: wall 240, standard
                    ' panels 12–60 and 180–228, alternate panel 100–150; 12 < 100 and 12 > 0, so
                    ' the first branch is taken. With no alternate panels the sentinels are
                    ' 1000000000 and 0, so any standard panel that starts after 0 qualifies.
                    If (leftMostIRCPanelPoint < leftMostAlternatePanelPoint) And leftMostIRCPanelPoint > 0 Then
                    ElseIf rightMostIRCPanelPoint > rightMostAlternatePanelPoint And rightMostIRCPanelPoint < totalWallLength Then
                    Else
                        ' Leaving here also skips the short-corner call below.
                        Exit Sub
                    End If

                    Dim tieDownMessage As New IRCProblemMessage(101, IRCProblemMessage.TieDownRequiredMethodMessage)
                    tempWallBracingOutput.WarningMessages.Add(tieDownMessage)

                End If

            End If

            ' Reached whenever the method is 3, unless the extent comparison above exits early.
            Call ShortCornerOnMethod3ExteriorWallWithContinuousSheathing(methodIndex, selectedWallLocation, ContinuouslySheathed, selectedAlternateBracing, WallSegments, totalWallLength)

        End If
    End Sub

    Friend Sub SetMethodOneOptimizationMessage(ByVal methodIndex As Integer, ByRef wallSegments As WallSegments, ByRef tempWallBracingOutput As IIRCWallBracingOutput) Implements IMethodAnalyzerUtilities.SetMethodOneOptimizationMessage
        Dim maximumNumberforMethodOptimum As Integer = 0
        Dim isMethodOne As Boolean = False


        ' Method index 0 is treated as method one.
        If methodIndex = 0 Then
            isMethodOne = True
        End If

        If isMethodOne = True Then
            Dim byPassCriteria As New IRCProblemMessage(106, IRCProblemMessage.MethodOneOptimizationMessage)
            tempWallBracingOutput.WarningMessages.Add(byPassCriteria)
            ' Emptying the standard panels leaves the optimization message as the only result for
            ' method one.
            tempWallBracingOutput.StandardIRCBracingPanels.clear() ' this clears the message to avoid confusion.
        End If

    End Sub
    ''' <summary>
    ''' Returns True for IRCStandard segments. Any other type falls off the end and returns the
    ''' Boolean default, False.
    ''' </summary>
    Protected Function isBracedPanel(ByVal segment As IWallSegment) As Boolean
        If segment.WallSegmentType = TypeOfWallSegment.IRCStandard Then ' for normal panels

            Return True
        End If

    End Function

    Protected Function RightmostIrcPanelPoint(ByVal PanelCollection As IRCStandardBracingPanels) As Single

        ' Starting at 0 means an empty collection yields 0, and ends at or below 0 are never
        ' chosen.
        Dim maxEndPoint As Single = 0
        For Each Panel As IRCStandardBracingPanel In PanelCollection
            If Panel.EndX > maxEndPoint Then
                maxEndPoint = Panel.EndX
            End If

        Next
        Return maxEndPoint

    End Function
    Protected Function LeftmostIrcPanelPoint(ByVal PanelCollection As IRCStandardBracingPanels) As Single
        ' A large sentinel start value. An empty collection returns it unchanged, which makes the
        ' left-side comparison in the tie-down check fail.
        Dim minStartPoint As Single = 1000000000
        For Each Panel As IRCStandardBracingPanel In PanelCollection
            If Panel.StartX < minStartPoint Then
                minStartPoint = Panel.StartX
            End If

        Next
        Return minStartPoint

    End Function
    Protected Function RightmostAlternativePanelPoint(ByVal PanelCollection As AlternateBracingPanels) As Single

        ' Same scan as for standard panels. An empty alternate collection yields 0.
        Dim maxEndPoint As Single = 0
        For Each Panel As AlternateBracingPanel In PanelCollection
            If Panel.EndX > maxEndPoint Then
                maxEndPoint = Panel.EndX
            End If

        Next
        Return maxEndPoint

    End Function
    Protected Function LeftmostAlternativePanelPoint(ByVal PanelCollection As AlternateBracingPanels) As Single
        ' Same sentinel as the standard-panel scan. It is returned when there are no alternate
        ' panels.
        Dim minStartPoint As Single = 1000000000

        For Each Panel As AlternateBracingPanel In PanelCollection

            If Panel.StartX < minStartPoint Then
                minStartPoint = Panel.StartX
            End If
        Next

        Return minStartPoint

    End Function
    Protected Function ShortCornerOnMethod3ExteriorWallWithContinuousSheathing(ByVal methodIndex As Integer, ByVal selectedWallLocation As WallLocation, ByVal continuouslySheathed As Boolean, ByVal selectedAlternateBracing As BracingMethods, ByRef WallSegments As WallSegments, ByVal totalWallLength As Single) As Boolean
        ' AndAlso short-circuits, so the wall segments are scanned only after the cheaper checks
        ' pass. This version also requires that no alternate bracing is selected.
        If methodIndex = 3 AndAlso selectedWallLocation = WallLocation.Exterior AndAlso continuouslySheathed AndAlso HasaShortCorner(WallSegments, totalWallLength) AndAlso selectedAlternateBracing = BracingMethods.None Then
            ShortCornerOnMethod3ExteriorWallWithContinuousSheathing = True
        Else
            ShortCornerOnMethod3ExteriorWallWithContinuousSheathing = False

        End If
    End Function
    Protected Function ShortCornerWithShearBraceOnExteriorWallWithContinuousSheathing(ByVal methodIndex As Integer, ByVal selectedWallLocation As WallLocation, ByVal continuouslySheathed As Boolean, ByRef WallSegments As WallSegments, ByVal totalWallLength As Single) As Boolean
        ' Same test as the previous function, but with no alternate bracing condition.
        If methodIndex = 3 AndAlso selectedWallLocation = WallLocation.Exterior AndAlso continuouslySheathed AndAlso HasaShortCorner(WallSegments, totalWallLength) Then
            ShortCornerWithShearBraceOnExteriorWallWithContinuousSheathing = True
        Else
            ShortCornerWithShearBraceOnExteriorWallWithContinuousSheathing = False

        End If
    End Function
    Protected Function HasaShortCorner(ByRef WallSegments As WallSegments, ByVal totalWallLength As Single) As Boolean
        ' OrElse skips the right-end scan once a short left corner is found.
        If HasaShortLeftCorner(WallSegments) OrElse HasaShortRightCorner(WallSegments, totalWallLength) Then
            Return True
        Else
            Return False
        End If
    End Function
    Protected Function HasaShortLeftCorner(ByRef WallSegments As WallSegments) As Boolean
        Const SHORT_CORNER_MAX_IN_INCHES As Single = 24
        HasaShortLeftCorner = False
        For Each segment As IWallSegment In WallSegments
            ' Any segment ending less than 24 inches from the wall start counts. For example, a
            ' segment spanning 0–18 returns True.
            If segment.EndX < SHORT_CORNER_MAX_IN_INCHES Then
                Return True
            End If

        Next
    End Function
    Protected Function HasaShortRightCorner(ByRef WallSegments As WallSegments, ByVal totalWallLength As Single) As Boolean
        Const SHORT_CORNER_MAX_IN_INCHES As Single = 24
        For Each segment As IWallSegment In WallSegments
            ' A segment counts when its start lies within 24 inches of the wall end. On a 240-inch
            ' wall, a start at 220 gives 244 > 240, so True. If no segment matches, the loop
            ' finishes and the default False is returned.
            If segment.StartX + SHORT_CORNER_MAX_IN_INCHES > totalWallLength Then
                Return True
            End If

        Next
    End Function
    Friend Function GetMaximumEndDistanceAllowed(ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, ByVal selectedWallLocation As WallLocation, ByVal methodIndex As Integer) As Integer Implements IMethodAnalyzerUtilities.GetMaximumEndDistanceAllowed
        Const MAXIMUM_DIST_FROM_CORNER As Integer = 96

        ' The order of checks matters. The A/B and C categories get 150 whatever the location,
        ' interior walls in the other categories get 150, and exterior method 3 gets 96. Anything
        ' else, such as D1 exterior with method 1, gets 0.
        If selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph Or selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.CorWind110mph Then
            Return 150
        ElseIf selectedWallLocation = WallLocation.Interior Then
            Return 150
        ElseIf methodIndex = 3 Then
            Return MAXIMUM_DIST_FROM_CORNER
        Else
            Return 0
        End If

    End Function
    Friend Function GetInteriorMaxiDistance() As Single Implements IMethodAnalyzerUtilities.GetInteriorMaxiDistance
        Return interiorMaxiDistance
    End Function
    Friend Function getIRCStandardProvidedLengthRatio(ByVal selectedWallLocation As WallLocation, ByVal methodIndex As Integer) As Single Implements IMethodAnalyzerUtilities.getIRCStandardProvidedLengthRatio
        ' Only method index 2 on an exterior wall is halved. Every other combination returns 1.
        If methodIndex = 2 And selectedWallLocation = WallLocation.Exterior Then
            Return 0.5
        Else
            Return 1
        End If

    End Function
End Class
