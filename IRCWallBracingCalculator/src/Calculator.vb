''' <summary>
''' Works out wall-line bracing results for up to eight bracing methods from the wall height, the
''' opening layout and the design options. It first checks the heights and builds the wall pieces
''' and openings along the line, then runs four passes that each classify the wall pieces against a
''' minimum panel length, ask an analyzer how much bracing fits, and, when that meets the required
''' length, write the result into a fixed eight-slot output collection. The order of calls matters:
''' CheckLengthOfSegments must run before SetupSegments, because its sum sets the last wall piece,
''' and InitMethodOutputs must run before the passes fill any slots. Afterwards, alternate-only
''' results are narrowed to Method3, and a combined no-solution message goes to
''' Validation.NoSolution when key slots stay unsolved. _EngineeringData is shared by every step and
''' supplies the alternate panel length, the required percentages and the labels.
''' </summary>
Public Class Calculator
    Implements ICalculator
    ''' <summary>
    ''' Eight slots, indices 0 to 7, the same count as maxiNumberOfMethods.
    ''' </summary>
    Private _IRCWallBracingOutput(7) As IIRCWallBracingOutput
    ''' <summary>
    ''' Each Calculator gets its own EngineeringData, and getInstance creates a new Calculator on
    ''' every call, so no lookup state is shared between callers.
    ''' </summary>
    Private _EngineeringData As New EngineeringData
    ''' <summary>
    ''' Number of output slots InitMethodOutputs creates, one for each TypeOfBraceMethod value from
    ''' 0 to 7.
    ''' </summary>
    Const maxiNumberOfMethods As Integer = 8
    ''' <summary>
    ''' Sizes the WallSegmentLength array in SetupSegments to 13 entries (0 to 12). Index
    ''' numberOfOpenings holds the last wall piece, so inputs with more than 12 openings do not fit.
    ''' </summary>
    Const maxiNumberOfOpening As Integer = 12

    ''' <summary>
    ''' Private, so callers must obtain instances through getInstance.
    ''' </summary>
    Private Sub New()

    End Sub
    ''' <summary>
    ''' Returns a fresh Calculator each call rather than a shared one.
    ''' </summary>
    Public Shared Function getInstance() As ICalculator
        Return New Calculator
    End Function
    ''' <summary>
    ''' Entry point. The totalWallLength, wallHeight and maxOpeningHeight values are Double but are
    ''' handed to helpers that take Single, so they narrow there. The returned solution carries the
    ''' opening segments and all eight method outputs; slots the passes never reach keep
    ''' SolutionFound False.
    ''' </summary>
    Friend Function Calculation(ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed,
            ByVal selectedStoryCondition As Condition2003,
            ByVal selectedAlternateBracing As BracingMethods,
            ByVal selectedWallLocation As WallLocation,
            ByVal totalWallLength As Double,
            ByVal wallHeight As Double,
            ByVal maxOpeningHeight As Double,
            ByVal brickVeneerOption As Boolean,
            ByVal continuouslySheathed As Boolean,
            ByVal wallLineMeasurement As WallLineDimensions,
            ByVal openingWidth() As Single,
            ByVal distanceToOpening() As Single,
            ByVal numberOfOpenings As Integer,
            ByVal startLoc As Single,
            ByVal endLoc As Double) As IWallLineSolution Implements ICalculator.Calculation

        'common Variables Segments
        Dim methodType As TypeOfBraceMethod
        ' Set once per pass. It decides which wall pieces count as standard panels, and both
        ' analyzers receive it.
        Dim minimumLengthIRCPanel As Single
        Dim iSegments As Segments
        Dim basicWallSegments As WallSegments
        ' Length covered by the entered distances and widths. SetupSegments subtracts it from the
        ' total wall length to get the last wall piece.
        Dim sumOfInputSegments As Single
        ' Wall pieces shorter than the pass minimum but at least this long become alternate panels
        ' in CreateWallSegmentsForMethod.
        Dim alternatePanelLength As Integer
        Dim methodOutputs As IGWCollection(Of IIRCWallBracingOutput)
        Dim optimalMethodAnalyzer As IMethodAnalyzer
        Dim optimalProvidedLength As Single
        Dim tempWallBracingOutput As IIRCWallBracingOutput
        Dim optimalWallSegments As WallSegments
        Dim optimalWallBracingOutput As IIRCWallBracingOutput
        Dim oWallLineSolution As IWallLineSolution

        'Validate using Inputs
        Validation.ValidateWallHeight(wallHeight)
        ' Both height checks run before any segment or panel work, so later steps only see heights
        ' the validators let through.
        Validation.ValidateMaximumOpeningHeight(wallHeight, maxOpeningHeight)
        ''''''''''''''''''''''''''''''''''''''''''''' handle all wall segment issue
        ''''''''''''''''''''''''''''''''''''''''''''' - get the total Length of wall segments
        sumOfInputSegments = CheckLengthOfSegments(numberOfOpenings, wallLineMeasurement, totalWallLength, openingWidth,
                                                   distanceToOpening)
        ' Both collections are passed ByRef to SetupSegments. When there are openings they are
        ' replaced there with new instances; with no openings, iSegments stays empty and
        ' basicWallSegments receives the single full-length piece.
        iSegments = Segments.GetInstance()
        basicWallSegments = WallSegments.getInstance()
        SetupSegments(numberOfOpenings, wallLineMeasurement, totalWallLength, sumOfInputSegments, openingWidth,
                      distanceToOpening, iSegments, basicWallSegments)

        'collect warning messages
        Dim warningMessages As IGWCollection(Of IRCProblemMessage) = GWCollection(Of IRCProblemMessage).getinstance()
        ' Looked up once for all passes. Any warnings it adds land in the same warningMessages
        ' collection that every pass and the final no-solution message share.
        alternatePanelLength = _EngineeringData.getAlternatePanelLength(selectedSeismicDesign, selectedStoryCondition,
                                                                        wallHeight,
                                                                        selectedAlternateBracing, warningMessages)

        ' Creates all eight slots up front with SolutionFound False, so FillWallBracingOutput can
        ' write straight into fixed positions.
        methodOutputs = InitMethodOutputs(selectedSeismicDesign, brickVeneerOption, continuouslySheathed,
                                          selectedWallLocation)
        'set optimal RMs
        optimalWallSegments = WallSegments.getInstance()
        optimalMethodAnalyzer = MethodAnalyzer_Optimal.getInstance
        optimalWallBracingOutput = IRCWallBracingOutput.getinstance
        tempWallBracingOutput = IRCWallBracingOutput.getinstance
        ' The pass index, not the enum, drives the work: 0 is Method1, 1 is Method2 (whose result
        ' is also copied to the Method4, 6, 7 and 8 slots), 2 is Method5 and 3 is Method3. Both
        ' analyzers and FillWallBracingOutput receive this index.
        For method = 0 To 3
            Dim alternateOnlyFlag As Boolean
            Dim methodWallSegments As WallSegments = WallSegments.getInstance
            Dim methodAnalyzer As IMethodAnalyzer = MethodAnalyzer_Basic.getInstance
            If method = 0 Then
                methodType = TypeOfBraceMethod.Method1
                ' Rounded up to a whole number; for example, a wallHeight of 96 gives 96 /
                ' 1.7320508 = 55.43, which becomes 56.
                minimumLengthIRCPanel = Math.Ceiling((wallHeight / 1.7320508))
            ElseIf method = 1 Then
                methodType = TypeOfBraceMethod.Method2
                minimumLengthIRCPanel = 48.0
            ElseIf method = 2 Then
                methodType = TypeOfBraceMethod.Method5
                ' For Method5, exterior walls need pieces at least 96 long to count as standard,
                ' while any other location uses 48.
                If selectedWallLocation = WallLocation.Exterior Then
                    minimumLengthIRCPanel = 96.0
                Else
                    minimumLengthIRCPanel = 48.0
                End If
            ElseIf method = 3 Then
                methodType = TypeOfBraceMethod.Method3
                ' Depends on sheathing and the ratio of opening height to wall height; see
                ' getMinimumLengthForIRCPanelMethod3.
                minimumLengthIRCPanel = getMinimumLengthForIRCPanelMethod3(continuouslySheathed, maxOpeningHeight,
                                                                           wallHeight)
            End If
            ' Builds a fresh classified copy of the basic wall pieces, so the classification from
            ' one pass never leaks into the next.
            methodWallSegments = CreateWallSegmentsForMethod(basicWallSegments, minimumLengthIRCPanel,
                                                             alternatePanelLength,
                                                             selectedAlternateBracing)
            'check that only alternate panels are applied 
            alternateOnlyFlag = CheckAlternatePanelOnly(minimumLengthIRCPanel, methodWallSegments)

            'get the percentage/gypsum length
            Dim requiredPercent As Double = _EngineeringData.GetRequiredBracingLengthPercentage _
                                            (selectedSeismicDesign, selectedStoryCondition, methodType,
                                             brickVeneerOption, continuouslySheathed, maxOpeningHeight, wallHeight)
            ' A value of -1 from the engineering data marks the method as not applicable here, so
            ' the whole pass is skipped and its slot stays unsolved.
            If (Not (requiredPercent = -1)) Then
                Dim providedLength As Single
                Dim requiredLength As Double
                ' For example, 0.25 of a 480 wall line requires 120 of bracing.
                requiredLength = requiredPercent * totalWallLength
                methodAnalyzer = MethodAnalyzer_Basic.getInstance
                tempWallBracingOutput = IRCWallBracingOutput.getinstance

                ' The basic analyzer fills tempWallBracingOutput with panels and warnings and
                ' returns the length it provides. The result is used only when it is at least
                ' requiredLength; otherwise this pass writes nothing.
                providedLength = methodAnalyzer.AnalyzeMethod _
                        (method, selectedSeismicDesign, selectedWallLocation, selectedStoryCondition,
                         selectedAlternateBracing, continuouslySheathed, brickVeneerOption,
                         totalWallLength, wallHeight, numberOfOpenings, iSegments, minimumLengthIRCPanel,
                         alternatePanelLength,
                         requiredLength, methodWallSegments, warningMessages, tempWallBracingOutput, startLoc,
                         endLoc)

                'do the analysis
                If providedLength >= requiredLength Then
                    'analyse optimal method
                    optimalProvidedLength =
                        getLengthAvailableForIRCPanels(minimumLengthIRCPanel, methodWallSegments)
                    ' Only walls that are not continuously sheathed try the optimal layout;
                    ' continuously sheathed walls go straight to the basic result further down.
                    If Not continuouslySheathed Then
                        'create a wallsegments for optimal
                        optimalMethodAnalyzer = MethodAnalyzer_Optimal.getInstance
                        ' Works on a copy of this pass's classified pieces, with panel state
                        ' cleared and start sides chosen, so the basic result in
                        ' tempWallBracingOutput stays as it was.
                        optimalWallSegments = GetWallSegmentsForOptimal(methodWallSegments, minimumLengthIRCPanel,
                                                                        totalWallLength)
                        optimalWallBracingOutput = IRCWallBracingOutput.getinstance

                        ' Keeps -1 as a marker, so a -1 from the optimal analyzer falls back to
                        ' the basic result.
                        Dim optimalMethodProvidedLength As Single = -1
                        optimalMethodProvidedLength = optimalMethodAnalyzer.AnalyzeMethod _
                                (method, selectedSeismicDesign, selectedWallLocation, selectedStoryCondition,
                                 selectedAlternateBracing, continuouslySheathed, brickVeneerOption,
                                 totalWallLength, wallHeight, numberOfOpenings, iSegments, minimumLengthIRCPanel,
                                 alternatePanelLength,
                                 requiredLength, optimalWallSegments, warningMessages, optimalWallBracingOutput,
                                 startLoc,
                                 endLoc)

                        'get provide length 
                        If optimalMethodProvidedLength <> -1 Then
                            ' Prefers the optimal layout when it provides no more than the basic
                            ' one; for example, optimal 120 against basic 144 stores the optimal
                            ' panels with 120.
                            If optimalMethodProvidedLength <= providedLength Then
                                FillWallBracingOutput(selectedSeismicDesign, selectedWallLocation, totalWallLength,
                                                      brickVeneerOption, continuouslySheathed, methodOutputs, method,
                                                      requiredPercent,
                                                      requiredLength, optimalWallBracingOutput,
                                                      optimalMethodProvidedLength, alternateOnlyFlag)
                            Else
                                ' For pass 0 (Method1), the optimal result is stored even when it
                                ' provides more than the basic one.
                                If method = 0 Then
                                    FillWallBracingOutput(selectedSeismicDesign, selectedWallLocation, totalWallLength,
                                                          brickVeneerOption, continuouslySheathed, methodOutputs, method,
                                                          requiredPercent,
                                                          requiredLength, optimalWallBracingOutput,
                                                          optimalMethodProvidedLength, alternateOnlyFlag)
                                Else
                                    ' Every other pass keeps the basic layout when the optimal one
                                    ' provides more.
                                    FillWallBracingOutput(selectedSeismicDesign, selectedWallLocation, totalWallLength,
                                                          brickVeneerOption, continuouslySheathed, methodOutputs, method,
                                                          requiredPercent,
                                                          requiredLength, tempWallBracingOutput, providedLength,
                                                          alternateOnlyFlag)
                                End If
                            End If
                        Else
                            'use basic Method for final output
                            FillWallBracingOutput(selectedSeismicDesign, selectedWallLocation, totalWallLength,
                                                  brickVeneerOption, continuouslySheathed, methodOutputs, method,
                                                  requiredPercent,
                                                  requiredLength, tempWallBracingOutput, providedLength,
                                                  alternateOnlyFlag)
                        End If
                    Else
                        ' Continuously sheathed walls store the basic analyzer's result as it is.
                        FillWallBracingOutput(selectedSeismicDesign, selectedWallLocation, totalWallLength,
                                              brickVeneerOption, continuouslySheathed, methodOutputs, method, requiredPercent,
                                              requiredLength, tempWallBracingOutput, providedLength,
                                              alternateOnlyFlag)


                    End If
                End If
            End If
        Next
        'check if only for alternate method 3 for both method only 3 solutions turn off other methods
        Method3OnlyForAlternateOnlySolution(methodOutputs)
        ' Runs after the Method3 narrowing, so only the slots that survived it count toward the
        ' no-solution check.
        CompareProvidedLengthWithRequiredLength(methodOutputs, warningMessages)
        ' The solution hands back the opening segments built by SetupSegments together with all
        ' eight slots, solved or not.
        oWallLineSolution = WallLineSolution.getInstance
        oWallLineSolution.OpeningSegments = iSegments
        oWallLineSolution.IRCWallBracingOutputs = methodOutputs
        Return oWallLineSolution

    End Function
    ''' <summary>
    ''' Adds up the alternate and standard panel counts over every solved slot. Only when the total
    ''' has at least one alternate panel and no standard panel at all does it clear SolutionFound on
    ''' every slot except Method3. For example, Method2 with 2 alternate panels and Method3 with 1
    ''' alternate panel keep only Method3, but a single standard panel in any solved slot leaves all
    ''' of them as they are.
    ''' </summary>
    Friend Sub Method3OnlyForAlternateOnlySolution(ByVal oIRCWallBracingOutputs As IGWCollection(Of IIRCWallBracingOutput))
        Dim alternatePanelCount As Integer
        Dim standardPanelCount As Integer
        Dim oIRCWallBracingOutput As IIRCWallBracingOutput = IRCWallBracingOutput.getinstance()
        For Each oIRCWallBracingOutput In oIRCWallBracingOutputs
            If (oIRCWallBracingOutput.SolutionFound) Then
                alternatePanelCount = alternatePanelCount + oIRCWallBracingOutput.AlternateWallBracingPanels.count()
                standardPanelCount = standardPanelCount + oIRCWallBracingOutput.StandardIRCBracingPanels.count()

            End If
        Next

        ' The counts cover every solved slot together, so this tests the whole result set, not
        ' each method on its own.
        If (alternatePanelCount > 0 And standardPanelCount = 0) Then
            'it is alternate
            For Each oIRCWallBracingOutput In oIRCWallBracingOutputs
                If (oIRCWallBracingOutput.MethodEnum <> TypeOfBraceMethod.Method3) Then
                    oIRCWallBracingOutput.SolutionFound = False
                End If
            Next


        End If
    End Sub
    ''' <summary>
    ''' Starts at True and turns False as soon as any piece is at least the minimum length, so an
    ''' empty collection also gives True.
    ''' </summary>
    Friend Function CheckAlternatePanelOnly(ByVal minimumLengthIRCPanel As Single,
                                            ByVal methodWallSegments As WallSegments) As Boolean
        CheckAlternatePanelOnly = True
        For Each oWallSegment As WallSegment In methodWallSegments
            If oWallSegment.Length >= minimumLengthIRCPanel Then
                CheckAlternatePanelOnly = False
            End If
        Next
    End Function
    ''' <summary>
    ''' Adds up the Length of every piece whatever its type, starting from the function's default of
    ''' 0, so an empty collection gives 0.
    ''' </summary>
    Friend Function getLengthAvailableForIRCPanels(ByVal minimumLengthIRCPanel As Single,
                                                   ByRef methodWallSegments As WallSegments) As Single
        For Each oWallSegment As WallSegment In methodWallSegments
            getLengthAvailableForIRCPanels = getLengthAvailableForIRCPanels + oWallSegment.Length
        Next

    End Function
    ''' <summary>
    ''' Returns how much of the wall line the entered openings reach. Running input adds every
    ''' distance and every width; for example, distances 36 and 48 with widths 30 and 40 give 154.
    ''' Center input measures from centre to centre, so it adds the distances plus half of the last
    ''' width; the same layout entered as 51 and 83 gives 134 + 20 = 154. Both arrays need at least
    ''' numberOfOpenings entries.
    ''' </summary>
    Friend Function CheckLengthOfSegments(ByVal numberOfOpenings As Integer,
                                          ByVal wallLineMeasurement As WallLineDimensions,
                                          ByVal totalWallLength As Single,
                                          ByVal openingWidth() As Single,
                                          ByVal distanceToOpening() As Single) As Single
        Dim segmentIndex As Integer
        Dim totalWallSegmentLength As Single
        Dim totalOpeningWallLength As Single
        ' With no openings, the whole wall is one piece and the entered length is returned
        ' unchanged.
        If (numberOfOpenings = 0) Then
            'return totalwallLength
            CheckLengthOfSegments = totalWallLength
        Else
            For segmentIndex = 0 To numberOfOpenings - 1
                totalOpeningWallLength = totalOpeningWallLength + distanceToOpening(segmentIndex)
                totalWallSegmentLength = totalWallSegmentLength + openingWidth(segmentIndex)
            Next
            If (wallLineMeasurement = WallLineDimensions.Running) Then
                CheckLengthOfSegments = totalOpeningWallLength + totalWallSegmentLength
            Else
                CheckLengthOfSegments = totalOpeningWallLength + (openingWidth(numberOfOpenings - 1) * 0.5)
            End If
        End If
        ' The result is passed to ValidateWallLineLength together with the entered total before it
        ' is returned.
        Validation.ValidateWallLineLength(CheckLengthOfSegments, totalWallLength)
    End Function
    ''' <summary>
    ''' Fills entries 0 through numberOfOpenings with the clear wall length in front of each
    ''' opening, plus the last piece after the final opening. The last branch reads
    ''' openingWidth(segmentIndex - 1), so it expects at least one opening; SetupSegments calls it
    ''' only in that case. Measurement values other than Running or Center leave the array
    ''' untouched.
    ''' </summary>
    Friend Sub SetActualWallSegmentLengths(ByVal numberOfOpenings As Integer,
                                           ByVal wallLineMeasurement As WallLineDimensions,
                                           ByVal lastWallSegmentLength As Single,
                                           ByVal openingWidth() As Single,
                                           ByVal distanceToOpening() As Single,
                                           ByRef WallSegmentLength() As Single)
        Dim segmentIndex As Integer
        Dim totalWallLength As Single = 0.0
        For segmentIndex = 0 To numberOfOpenings Step 1
            If (wallLineMeasurement = WallLineDimensions.Running) Then
                If (segmentIndex = numberOfOpenings) Then
                    'handle last segment
                    WallSegmentLength(segmentIndex) = lastWallSegmentLength
                    ' The last piece comes from the caller; for example, a 200 wall with 154
                    ' covered by openings leaves 46.
                    totalWallLength = totalWallLength + WallSegmentLength(segmentIndex) + openingWidth(segmentIndex - 1)
                ElseIf segmentIndex = 0 Then
                    ' In Running mode, each distance already is the clear wall length before its
                    ' opening.
                    WallSegmentLength(segmentIndex) = distanceToOpening(segmentIndex)
                    totalWallLength = totalWallLength + WallSegmentLength(segmentIndex)
                Else
                    WallSegmentLength(segmentIndex) = distanceToOpening(segmentIndex)
                    totalWallLength = totalWallLength + WallSegmentLength(segmentIndex) + openingWidth(segmentIndex - 1)
                End If
            ElseIf (wallLineMeasurement = WallLineDimensions.Center) Then
                If (segmentIndex = numberOfOpenings) Then
                    'handle last segment
                    WallSegmentLength(segmentIndex) = lastWallSegmentLength
                    totalWallLength = totalWallLength + WallSegmentLength(segmentIndex) + openingWidth(segmentIndex - 1)
                ElseIf segmentIndex = 0 Then
                    ' The first centre distance runs from the wall start, so only half of the
                    ' first opening is taken off; for example, 51 - 30 / 2 = 36.
                    WallSegmentLength(segmentIndex) = distanceToOpening(segmentIndex) - (openingWidth(segmentIndex) * 0.5)
                    totalWallLength = totalWallLength + WallSegmentLength(segmentIndex)
                Else
                    ' Between two openings, half of each neighbouring width comes off the centre
                    ' spacing; for example, 83 - 15 - 20 = 48.
                    WallSegmentLength(segmentIndex) = distanceToOpening(segmentIndex) - (openingWidth(segmentIndex - 1) * 0.5) -
                                                 (openingWidth(segmentIndex) * 0.5)
                    totalWallLength = totalWallLength + WallSegmentLength(segmentIndex) + openingWidth(segmentIndex - 1)
                End If

            End If


        Next
    End Sub
    ''' <summary>
    ''' Lays the pieces end to end from x = 0, alternating wall and opening. With pieces 36, 48 and
    ''' 46 and widths 30 and 40, the walls span 0-36, 66-114 and 154-200, and the openings span
    ''' 36-66 and 114-154. Both ByRef collections are replaced with new instances, so anything the
    ''' caller put in them beforehand is dropped.
    ''' </summary>
    Friend Sub SetSegmentXCoordinates(ByVal numberOfOpenings As Integer,
                                      ByRef WallSegmentLength() As Single,
                                      ByRef openingWidth() As Single,
                                      ByRef openingSegments As Segments,
                                      ByRef oWallSegments As WallSegments)
        Dim segmentIndex As Integer
        Dim startX As Single = 0.0
        Dim endX As Single = 0.0
        Dim segmentOpeningWidth As Single = 0
        openingSegments = Segments.GetInstance
        oWallSegments = WallSegments.getInstance
        ' Each step places one wall piece and then the opening that follows it;
        ' segmentOpeningWidth carries the end of that opening into the next step.
        For segmentIndex = 0 To numberOfOpenings - 1 Step 1
            'first setup wall segment Based
            'set up X and Y
            startX = segmentOpeningWidth
            endX = startX + WallSegmentLength(segmentIndex)
            Dim newWallSegment As IWallSegment = WallSegment.getInstance
            newWallSegment.StartX = startX
            newWallSegment.EndX = endX
            oWallSegments.add(newWallSegment)

            ''now add opening
            startX = endX
            endX = startX + openingWidth(segmentIndex)
            Dim segmentOpening As ISegment = Segment.getInstance
            segmentOpening.StartX = startX
            segmentOpening.EndX = endX
            openingSegments.add(segmentOpening)

            'increment wall
            segmentOpeningWidth = endX

        Next
        'add Last Wall Segment

        Dim lastWallSegment As IWallSegment = WallSegment.getInstance
        ' The final wall piece starts where the last opening ends and uses entry numberOfOpenings
        ' of the length array.
        lastWallSegment.StartX = segmentOpeningWidth
        lastWallSegment.EndX = segmentOpeningWidth + WallSegmentLength(numberOfOpenings)


        oWallSegments.add(lastWallSegment)


    End Sub
    ''' <summary>
    ''' Turns the entered openings into positioned wall pieces and opening segments, either as one
    ''' full-length piece or by computing lengths, checking them and then placing them.
    ''' </summary>
    Friend Sub SetupSegments(ByVal numberOfOpenings As Integer, ByVal wallMeasurement As WallLineDimensions,
                             ByVal totalWallLength As Single,
                             ByVal sumOfInputSegments As Single, ByVal openingWidth() As Single,
                             ByVal distanceToOpening() As Single, ByRef openingSegments As Segments,
                             ByRef oWallSegments As WallSegments)
        ' Holds maxiNumberOfOpening + 1 entries, covering one wall piece before each opening plus
        ' the last one.
        Dim WallSegmentLength(maxiNumberOfOpening) As Single
        ' With no openings, a single piece spans 0 to totalWallLength, and openingSegments keeps
        ' the caller's instance.
        If (numberOfOpenings = 0) Then
            ' setup only one wall Segment
            Dim singleWallSegment As IWallSegment = WallSegment.getInstance
            singleWallSegment.StartX = 0
            singleWallSegment.EndX = totalWallLength
            oWallSegments.add(singleWallSegment)

        Else
            'calculate the last wallSegment LEngth
            Dim lastWallSegmentLength As Single
            ' Whatever the entered distances and widths do not reach becomes the last wall piece.
            lastWallSegmentLength = totalWallLength - sumOfInputSegments
            'setupOpening 
            SetActualWallSegmentLengths(numberOfOpenings, wallMeasurement, lastWallSegmentLength, openingWidth,
                                        distanceToOpening, WallSegmentLength)
            'validate for overlap
            Validation.ValidateOverLapping(wallMeasurement, numberOfOpenings, WallSegmentLength)
            SetSegmentXCoordinates(numberOfOpenings, WallSegmentLength, openingWidth, openingSegments, oWallSegments)
        End If


    End Sub
    ''' <summary>
    ''' Slot k holds the output for the TypeOfBraceMethod cast from k, with its label taken from the
    ''' engineering data. FillWallBracingOutput and CompareProvidedLengthWithRequiredLength reach
    ''' slots by these fixed positions.
    ''' </summary>
    Friend Function InitMethodOutputs(ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed,
                                      ByVal brickVeneerOption As Boolean,
                                      ByVal continuouslySheathed As Boolean,
                                      ByVal selectedWallLocation As WallLocation) _
        As IGWCollection(Of IIRCWallBracingOutput)
        Dim methodOutputs As IGWCollection(Of IIRCWallBracingOutput) = GWCollection(Of IIRCWallBracingOutput).getinstance()
        'create instance for outputs
        For methodcount As Integer = 0 To maxiNumberOfMethods - 1
            Dim methodOutput As IIRCWallBracingOutput
            methodOutput = IRCWallBracingOutput.getinstance
            methodOutput.SolutionFound = False
            methodOutput.MethodLabel = _
                _EngineeringData.GetMethodLabel(CType(methodcount, TypeOfBraceMethod), selectedSeismicDesign,
                                                brickVeneerOption, continuouslySheathed,
                                                selectedWallLocation)
            methodOutput.MethodEnum = CType(methodcount, TypeOfBraceMethod)
            methodOutputs.add(methodOutput)
        Next
        Return methodOutputs
    End Function
    ''' <summary>
    ''' Copies one analyzer result into a slot and marks it solved. Method1 stores NaN for all three
    ''' required-length fields. Other methods store the required length, its share of the wall and
    ''' the table percentage; for example, 120 over 480 gives 0.25, and a provided length of 144
    ''' gives 0.3 provided.
    ''' </summary>
    Friend Sub UpdateMethodSolution(ByVal totalWallLength As Single,
                                    ByVal requiredPercent As Double,
                                    ByVal requiredLength As Double,
                                    ByVal tempWallBracingOutput As IIRCWallBracingOutput,
                                    ByVal providedLength As Single,
                                    ByVal MethodLabel As String,
                                    ByVal MethodDescLabel As String, ByVal MethodEnum As TypeOfBraceMethod,
                                    ByVal isAlternatePanelOnlyConfig As Boolean, ByRef oWallBracingOutput As IIRCWallBracingOutput)
        oWallBracingOutput.MethodLabel = MethodLabel
        oWallBracingOutput.MethodDescLabel = MethodDescLabel
        oWallBracingOutput.MethodEnum = MethodEnum
        oWallBracingOutput.isAlternatePanelOnlyConfig = isAlternatePanelOnlyConfig
        If MethodEnum = TypeOfBraceMethod.Method1 Then
            oWallBracingOutput.RequiredLength = Double.NaN
            oWallBracingOutput.CalculatedPercentRequired = Double.NaN
            oWallBracingOutput.MethodPercentRequiredTableValueUsed = Double.NaN
        Else
            oWallBracingOutput.RequiredLength = requiredLength
            oWallBracingOutput.CalculatedPercentRequired = requiredLength / totalWallLength
            oWallBracingOutput.MethodPercentRequiredTableValueUsed = requiredPercent
        End If
        oWallBracingOutput.ProvidedLength = providedLength
        oWallBracingOutput.CalculatedPercentProvided = providedLength / totalWallLength

        ' Alternate panels and unbraced walls are assigned from the temporary output as they are,
        ' while standard panels are rebuilt below, one per source panel, so each slot's standard
        ' panels carry that slot's MethodLabel.
        oWallBracingOutput.AlternateWallBracingPanels = tempWallBracingOutput.AlternateWallBracingPanels
        oWallBracingOutput.UnbracedWalls = tempWallBracingOutput.UnbracedWalls
        For Each oIIRCStandardBracingPanel As IIRCStandardBracingPanel In
            tempWallBracingOutput.StandardIRCBracingPanels

            'create new panel to be added

            Dim oNewIIRCStandardBracingPanel As IIRCStandardBracingPanel = IRCStandardBracingPanel.getInstance()
            oNewIIRCStandardBracingPanel.StartX = oIIRCStandardBracingPanel.StartX
            oNewIIRCStandardBracingPanel.EndX = oIIRCStandardBracingPanel.EndX
            oNewIIRCStandardBracingPanel.MethodLabel = MethodLabel
            oWallBracingOutput.StandardIRCBracingPanels.add(oNewIIRCStandardBracingPanel)
        Next
       
        ' Warnings from the analyzer run are appended after any the slot already holds.
        If (tempWallBracingOutput.WarningMessages.Count() > 0) Then
            For Each oirProblemMessage As IRCProblemMessage In tempWallBracingOutput.WarningMessages
                oWallBracingOutput.WarningMessages.Add(oirProblemMessage)
            Next
        End If
        ' Set last, once every field has been written.
        oWallBracingOutput.SolutionFound = True
    End Sub
    ''' <summary>
    ''' Copies position, type and alternate settings from each classified piece into a new piece
    ''' with its panel state cleared, then picks the side the optimal analyzer starts placing panels
    ''' from.
    ''' </summary>
    Friend Function GetWallSegmentsForOptimal(ByVal basicWallSegments As WallSegments,
                                              ByVal minimumLengthIRCPanel As Single,
                                              ByVal totalWallLength As Single) As WallSegments
        Dim optimalWallSegments As WallSegments = WallSegments.getInstance()
        Dim oWallSegment As IWallSegment = WallSegment.getInstance()
        Dim optimalWallSegment As IWallSegment = WallSegment.getInstance()
        For Each oWallSegment In basicWallSegments
            optimalWallSegment = WallSegment.getInstance()
            optimalWallSegment.StartX = oWallSegment.StartX
            optimalWallSegment.EndX = oWallSegment.EndX
            optimalWallSegment.WallSegmentType = oWallSegment.WallSegmentType
            optimalWallSegment.AlternatePanelLength = oWallSegment.AlternatePanelLength
            optimalWallSegment.AlternateBracingMethod = oWallSegment.AlternateBracingMethod
            ' The copies start with empty panel lists and no applied flags, so earlier placements
            ' cannot carry over into the optimal run.
            optimalWallSegment.AlternateBracingPanels.clear()
            optimalWallSegment.AlternatePanelApplied = False
            optimalWallSegment.IRCBracingPanelApplied = False
            optimalWallSegment.StandardIRCBracingPanels.clear()
            optimalWallSegment.UnbracedWalls.Clear()
            If optimalWallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard Then
                ' A standard piece long enough for two minimum panels starts from both ends; for
                ' example, a minimum of 48 with a piece of 100 (at least 96) gives Both.
                If optimalWallSegment.Length >= 2 * minimumLengthIRCPanel Then
                    optimalWallSegment.BracingPanelStartSide = PanelStartSide.Both
                Else
                    ' Shorter pieces start from the nearer end of the wall line. A centre exactly
                    ' at the midpoint goes Left; for example, a 480 wall with its centre at 200
                    ' starts Left.
                    If (optimalWallSegment.CenterX <= 0.5 * totalWallLength) Then
                        optimalWallSegment.BracingPanelStartSide = PanelStartSide.Left
                    Else
                        optimalWallSegment.BracingPanelStartSide = PanelStartSide.Right
                    End If
                End If
            ElseIf optimalWallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel Then
                If (optimalWallSegment.CenterX <= 0.5 * totalWallLength) Then
                    optimalWallSegment.BracingPanelStartSide = PanelStartSide.Left
                Else
                    optimalWallSegment.BracingPanelStartSide = PanelStartSide.Right
                End If
            End If
            optimalWallSegments.add(optimalWallSegment)
        Next
        Return optimalWallSegments
    End Function
    ''' <summary>
    ''' Classifies each wall piece for one pass. A piece at least the standard minimum becomes
    ''' IRCStandard; otherwise one at least alternatePanelLength becomes AlternatePanel with the
    ''' chosen alternate bracing; anything shorter is UnUseable. For example, with a minimum of 48
    ''' and an alternate length of 24, pieces of 60, 30 and 20 fall into these three groups in that
    ''' order.
    ''' </summary>
    Friend Function CreateWallSegmentsForMethod(ByVal inputWallSegments As WallSegments,
                                                ByVal minimumLengthIRCPanel As Single,
                                                ByVal alternatePanelLength As Integer,
                                                ByVal SelectedAlternateBracing As BracingMethods) _
        As WallSegments
        Dim methodWallSegments As WallSegments = WallSegments.getInstance()
        Dim oWallSegment As IWallSegment = WallSegment.getInstance()
        Dim methodWallSegment As IWallSegment = WallSegment.getInstance()
        For Each oWallSegment In inputWallSegments
            methodWallSegment = WallSegment.getInstance()
            methodWallSegment.StartX = oWallSegment.StartX
            methodWallSegment.EndX = oWallSegment.EndX
            methodWallSegment.IRCBracingPanelApplied = False
            methodWallSegment.AlternatePanelApplied = False
            ' The standard test comes first, so a piece long enough for both kinds is always
            ' treated as standard.
            If (methodWallSegment.Length) >= minimumLengthIRCPanel Then
                methodWallSegment.WallSegmentType = TypeOfWallSegment.IRCStandard
                ' Pieces that are not alternate panels get this large value instead of the
                ' alternate length, together with BracingMethods.None.
                methodWallSegment.AlternatePanelLength = 1000000000
                methodWallSegment.AlternateBracingMethod = BracingMethods.None
            ElseIf (methodWallSegment.Length >= alternatePanelLength) Then
                methodWallSegment.WallSegmentType = TypeOfWallSegment.AlternatePanel
                methodWallSegment.AlternatePanelLength = alternatePanelLength
                methodWallSegment.AlternateBracingMethod = SelectedAlternateBracing
            Else
                methodWallSegment.WallSegmentType = TypeOfWallSegment.UnUseable
                methodWallSegment.AlternatePanelLength = 1000000000
                methodWallSegment.AlternateBracingMethod = BracingMethods.None
            End If
            methodWallSegments.add(methodWallSegment)

        Next
        Return methodWallSegments
    End Function
    ''' <summary>
    ''' Returns 48 when the wall is not continuously sheathed. Otherwise the minimum scales with
    ''' wall height according to HM, the ratio of opening height to wall height.
    ''' </summary>
    Friend Function getMinimumLengthForIRCPanelMethod3(ByVal continuouslySheathed As Boolean,
                                                       ByVal maxOpeningHeight As Single, ByVal wallHeight As Single) _
        As Single
        Dim upperLength As Single
        Dim lowerLength As Single
        Dim Z As Single
        Dim HM As Single
        If continuouslySheathed Then
            HM = maxOpeningHeight / wallHeight
            ' From HM 0.85 up, it interpolates between 0.333h (at 0.85) and 0.5h (at 1); for
            ' example, h = 96 with a full-height opening gives 48.
            If HM >= 0.85 Then
                upperLength = 0.5 * wallHeight
                lowerLength = 0.333 * wallHeight
                Z = upperLength - (((1 - HM) / (1 - 0.85)) * (upperLength - lowerLength))
            Else
                ' Between 0.65 and 0.85 it interpolates from 0.25h up to 0.333h; for example, h =
                ' 96 with an opening of 72 gives HM 0.75, and 31.968 - 0.5 × 7.968 = 27.984.
                If HM > 0.65 Then
                    upperLength = 0.333 * wallHeight
                    lowerLength = 0.25 * wallHeight
                    Z = upperLength - (((0.85 - HM) / (0.85 - 0.65)) * (upperLength - lowerLength))
                Else
                    ' At HM 0.65 or below, the minimum is a flat quarter of the wall height.
                    Z = 0.25 * wallHeight
                End If
            End If
            getMinimumLengthForIRCPanelMethod3 = Z
        Else
            getMinimumLengthForIRCPanelMethod3 = 48
        End If


    End Function
    ''' <summary>
    ''' Slots 0, 1, 2 and 4 are the ones the four passes write directly; slots 3, 5, 6 and 7 are
    ''' filled only together with slot 1. When all four are unsolved, the shared warnings are joined
    ''' into one message and handed to Validation.NoSolution.
    ''' </summary>
    Friend Function CompareProvidedLengthWithRequiredLength(ByVal oIRCWallBracingOutput As IGWCollection(Of IIRCWallBracingOutput),
                                                            ByVal warningMessages As IGWCollection(Of IRCProblemMessage)) As Boolean
        Dim Message As String = ""
        Dim index As Integer
        If (oIRCWallBracingOutput.Item(0).SolutionFound = False And
            oIRCWallBracingOutput.Item(1).SolutionFound = False And oIRCWallBracingOutput.Item(2).SolutionFound = False _
            And oIRCWallBracingOutput.Item(4).SolutionFound = False) Then
                ' With no warnings collected, the stock IRCProblemMessage.NoSolution text is used.
                If (warningMessages.Count() = 0) Then
                    Message = IRCProblemMessage.NoSolution
                Else
                    For Each warningMessage As IRCProblemMessage In warningMessages
                        ' Puts a line break after every message except the last, so the joined
                        ' text has no trailing newline.
                        If index = warningMessages.Count - 1 Then
                            Message = Message & warningMessage.Message
                        Else
                            Message = Message & warningMessage.Message & vbNewLine
                        End If

                        index = index + 1
                    Next

                End If
            Validation.NoSolution(Message)
        End If
        

    End Function
    ''' <summary>
    ''' Collects the standard panels, alternate panels and unbraced walls of every wall piece, in
    ''' piece order, into one new output.
    ''' </summary>
    Friend Function GetTempWallBracingOutput(ByVal methodWallSegments As WallSegments) As IIRCWallBracingOutput
        Dim alternateWallPanel As IAlternateBracingPanel
        Dim standardIRCBracingPanel As IIRCStandardBracingPanel
        Dim unbracedSegment As ISegment
        Dim tempWallBracingOutput As IIRCWallBracingOutput = IRCWallBracingOutput.getinstance()
        For Each oWallsegment As IWallSegment In methodWallSegments
            For Each standardIRCBracingPanel In oWallsegment.StandardIRCBracingPanels
                tempWallBracingOutput.StandardIRCBracingPanels.add(standardIRCBracingPanel)
            Next
            For Each alternateWallPanel In oWallsegment.AlternateBracingPanels
                tempWallBracingOutput.AlternateWallBracingPanels.add(alternateWallPanel)
            Next

            For Each unbracedSegment In oWallsegment.UnbracedWalls
                tempWallBracingOutput.UnbracedWalls.Add(unbracedSegment)
            Next
        Next
        Return tempWallBracingOutput
    End Function
    ''' <summary>
    ''' Routes one pass's result to its slots. Pass 0 writes slot 0 with fixed Method1 text. Pass 1
    ''' writes the same panels and provided length to slots 1, 3, 5, 6 and 7 under the Method2, 4,
    ''' 6, 7 and 8 labels. Pass 2 writes slot 4 (Method5) and pass 3 writes slot 2 (Method3). Any
    ''' other index writes nothing.
    ''' </summary>
    Friend Sub FillWallBracingOutput(ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, ByVal selectedWallLocation As WallLocation, ByVal totalWallLength As Double, ByVal brickVeneerOption As Boolean, ByVal continuouslySheathed As Boolean,
            ByVal methodOutputs As IGWCollection(Of IIRCWallBracingOutput), ByVal methodIndex As Integer, ByVal requiredPercent As Double,
            ByVal requiredLength As Double, ByVal tempWallBracingOutput As IIRCWallBracingOutput, ByVal providedLength As Single, ByVal isAlternatePanelOnlyConfig As Boolean)
        Dim methodDesc As String = String.Empty
        Dim methodName As String = String.Empty
        If (methodIndex = 0) Then
            methodDesc = "Method 1 - Diagonal let-in bracing"
            methodName = "Method 1"
            ' The wall length is narrowed to Single for the percentage calculations in
            ' UpdateMethodSolution.
            UpdateMethodSolution(CType(totalWallLength, Single), requiredPercent, requiredLength, tempWallBracingOutput, providedLength,
                methodDesc, methodName, TypeOfBraceMethod.Method1, isAlternatePanelOnlyConfig, methodOutputs.Item(0))
        ElseIf methodIndex = 1 Then
            ' methodDesc and methodName are handed to the label lookup as its last two arguments
            ' before each update and then forwarded to UpdateMethodSolution.
            EngineeringData.GetMethodLabelForMessage(TypeOfBraceMethod.Method2, selectedSeismicDesign, brickVeneerOption,
                continuouslySheathed, selectedWallLocation, isAlternatePanelOnlyConfig, methodDesc, methodName)
            UpdateMethodSolution(CType(totalWallLength, Single), requiredPercent, requiredLength, tempWallBracingOutput, providedLength,
                methodDesc, methodName, TypeOfBraceMethod.Method2, isAlternatePanelOnlyConfig, methodOutputs.Item(1))
            EngineeringData.GetMethodLabelForMessage(TypeOfBraceMethod.Method4, selectedSeismicDesign, brickVeneerOption,
                continuouslySheathed, selectedWallLocation, isAlternatePanelOnlyConfig, methodDesc, methodName)
            UpdateMethodSolution(CType(totalWallLength, Single), requiredPercent, requiredLength, tempWallBracingOutput, providedLength,
                methodDesc, methodName, TypeOfBraceMethod.Method4, isAlternatePanelOnlyConfig, methodOutputs.Item(3))
            EngineeringData.GetMethodLabelForMessage(TypeOfBraceMethod.Method6, selectedSeismicDesign, brickVeneerOption,
                continuouslySheathed, selectedWallLocation, isAlternatePanelOnlyConfig, methodDesc, methodName)
            UpdateMethodSolution(CType(totalWallLength, Single), requiredPercent, requiredLength, tempWallBracingOutput, providedLength,
                methodDesc, methodName, TypeOfBraceMethod.Method6, isAlternatePanelOnlyConfig, methodOutputs.Item(5))
            EngineeringData.GetMethodLabelForMessage(TypeOfBraceMethod.Method7, selectedSeismicDesign, brickVeneerOption,
                continuouslySheathed, selectedWallLocation, isAlternatePanelOnlyConfig, methodDesc, methodName)
            UpdateMethodSolution(CType(totalWallLength, Single), requiredPercent, requiredLength, tempWallBracingOutput, providedLength,
                methodDesc, methodName, TypeOfBraceMethod.Method7, isAlternatePanelOnlyConfig, methodOutputs.Item(6))
            EngineeringData.GetMethodLabelForMessage(TypeOfBraceMethod.Method8, selectedSeismicDesign, brickVeneerOption,
                continuouslySheathed, selectedWallLocation, isAlternatePanelOnlyConfig, methodDesc, methodName)
            UpdateMethodSolution(CType(totalWallLength, Single), requiredPercent, requiredLength, tempWallBracingOutput, providedLength,
                methodDesc, methodName, TypeOfBraceMethod.Method8, isAlternatePanelOnlyConfig, methodOutputs.Item(7))
        ElseIf methodIndex = 2 Then
            EngineeringData.GetMethodLabelForMessage(TypeOfBraceMethod.Method5, selectedSeismicDesign, brickVeneerOption,
                continuouslySheathed, selectedWallLocation, isAlternatePanelOnlyConfig, methodDesc, methodName)
            UpdateMethodSolution(CType(totalWallLength, Single), requiredPercent, requiredLength, tempWallBracingOutput, providedLength,
                methodDesc, methodName, TypeOfBraceMethod.Method5, isAlternatePanelOnlyConfig, methodOutputs.Item(4))
        ElseIf methodIndex = 3 Then
            ' The Method3 label is always requested for an interior location, whatever location
            ' was selected.
            EngineeringData.GetMethodLabelForMessage(TypeOfBraceMethod.Method3, selectedSeismicDesign, brickVeneerOption,
                continuouslySheathed, WallLocation.Interior, isAlternatePanelOnlyConfig, methodDesc, methodName)
            UpdateMethodSolution(CType(totalWallLength, Single), requiredPercent, requiredLength, tempWallBracingOutput, providedLength,
                methodDesc, methodName, TypeOfBraceMethod.Method3, isAlternatePanelOnlyConfig, methodOutputs.Item(2))
        End If

    End Sub
End Class
