''' <summary>
''' Runs the Calculator singleton end to end and checks opening segments, per-method panel spans,
''' provided and required lengths, descriptions and the IDs of thrown problem messages. Calculate
''' fixes a low seismic category, one story, no alternate bracing, an exterior wall and both flags
''' False. It takes the opening count from widths and analyses the whole wall from 0 to wallLength.
''' Spans renders panels as "start-end" pairs so a layout compares as one string.
''' </summary>
Public Class CalculatorTests

    Private Shared Function Calculate(wallLength As Double, wallHeight As Double, maxOpeningHeight As Double,
                                      widths As Single(), distances As Single(),
                                      Optional dimension As WallLineDimensions = WallLineDimensions.Running) As IWallLineSolution
        ' The opening count comes from widths.Length, so each width pairs with the distance at the
        ' same index.
        Return Calculator.getInstance().Calculation(SeismicDesignCateogryAndWindSpeed.AandBorWind100mph, Condition2003.OneStory,
            BracingMethods.None, WallLocation.Exterior, wallLength, wallHeight, maxOpeningHeight, False, False,
            dimension, widths, distances, widths.Length, 0, wallLength)
    End Function

    Private Shared Function Spans(panels As IEnumerable) As String
        Return String.Join(" ", panels.Cast(Of ISegment)().Select(Function(p) p.StartX & "-" & p.EndX))
    End Function

    <Fact>
    Public Sub TwoOpeningsOnA30FootWallFindEveryMethodWithPanelsBetweenTheOpenings()
        Dim solution = Calculate(360, 96, 80, {36, 72}, {60, 96})

        ' With running dimensions each distance is measured from the previous opening's end: 60 to
        ' 60+36=96, then 96+96=192 to 192+72=264.
        Assert.Equal("60-96 192-264", Spans(solution.OpeningSegments))
        Dim outputs = solution.IRCWallBracingOutputs.Cast(Of IIRCWallBracingOutput)().ToList()
        Assert.All(outputs, Sub(o) Assert.True(o.SolutionFound))
        ' Outputs are indexed by TypeOfBraceMethod, so list positions follow the enum.
        Dim method3 = outputs(TypeOfBraceMethod.Method3)
        Assert.Equal("Method 3 - Wood structural panel sheathing", method3.MethodLabel)
        ' RequiredLength is a Double, so it is compared to 3 decimal places.
        Assert.Equal(57.6, method3.RequiredLength, 3)
        Assert.Equal(96.0F, method3.ProvidedLength)
        Assert.Equal("0-48 264-312", Spans(method3.StandardIRCBracingPanels))
        Assert.Equal("96-192 264-360", Spans(outputs(TypeOfBraceMethod.Method5).StandardIRCBracingPanels))
        ' Method1 reports a NaN required length here, yet it is still counted in the all-found
        ' check above.
        Assert.True(Double.IsNaN(outputs(TypeOfBraceMethod.Method1).RequiredLength))
    End Sub

    <Fact>
    Public Sub AContinuouslySheathedWallTakesTheBasicLayoutAndItsDescriptionNamesTheCornerFraming()
        ' The True flag after the 80 opening height is the continuous-sheathing option, and the
        ' category is D1 rather than the helper's A and B.
        Dim solution = Calculator.getInstance().Calculation(SeismicDesignCateogryAndWindSpeed.D1orWind110mph, Condition2003.OneStory,
            BracingMethods.bribeLioShearBrace, WallLocation.Exterior, 360, 96, 80, False, True,
            WallLineDimensions.Running, {36, 72}, {60, 96}, 2, 0, 360)

        Dim found = solution.IRCWallBracingOutputs.Cast(Of IIRCWallBracingOutput)().Where(Function(o) o.SolutionFound).ToList()
        ' Assert.Single also proves that Method3 is the only method with a solution.
        Dim method3 = Assert.Single(found)
        Assert.Equal(TypeOfBraceMethod.Method3, method3.MethodEnum)
        Assert.Equal(252.0F, method3.ProvidedLength)
        ' The panels sum to 60 + 96 + 96 = 252, matching the provided length above.
        Assert.Equal("0-60 96-192 264-360", Spans(method3.StandardIRCBracingPanels))
        Assert.Equal("Method 3 continuous sheathing, corner framing", method3.CalculationDescription)
    End Sub

    <Fact>
    Public Sub TheOptimalLayoutFillsAFullPanelGapAndLooksPastUnuseableSegments()
        ' the 336 segment packs 144-288 and 336-480 from its ends: the 48 left between is a panel
        Dim method3 = Calculator.getInstance().Calculation(SeismicDesignCateogryAndWindSpeed.CorWind110mph, Condition2003.OneStory,
            BracingMethods.bribeLioShearBrace, WallLocation.Exterior, 480, 96, 80, False, False,
            WallLineDimensions.Running, {24}, {120}, 1, 0, 480).IRCWallBracingOutputs(TypeOfBraceMethod.Method3)
        Assert.Equal("0-48 288-336", Spans(method3.StandardIRCBracingPanels))
        Assert.Equal(96.0F, method3.ProvidedLength)

        ' 168-174 is too short for any panel; the alternate panel goes to the start of 294-334
        Dim method2 = Calculator.getInstance().Calculation(SeismicDesignCateogryAndWindSpeed.D2orWind110mph, Condition2003.FirstStoryOfTwoStory,
            BracingMethods.bribeLioShearBrace, WallLocation.Exterior, 720, 96, 80, False, False,
            WallLineDimensions.Running, {24, 120, 24}, {144, 6, 40}, 3, 0, 720).IRCWallBracingOutputs(TypeOfBraceMethod.Method2)
        ' The openings fall at 144-168, 174-294 and 334-358, so the gaps are 6 and 40 long.
        Assert.Equal("294-306", Spans(method2.AlternateWallBracingPanels))
    End Sub

    <Theory>
    <InlineData(360, 150, 80, 60, 96, WallLineDimensions.Running, 9)>
    <InlineData(360, 96, 100, 60, 96, WallLineDimensions.Running, 4)>
    <InlineData(100, 96, 80, 20, 30, WallLineDimensions.Running, 6)>
    <InlineData(360, 96, 80, 20, 30, WallLineDimensions.Center, 7)>
    <InlineData(360, 96, 80, 5, 5, WallLineDimensions.Running, 20)>
    Public Sub AnInvalidOrUnbraceableWallLineThrowsItsProblemMessage(wallLength As Double, wallHeight As Double, maxOpeningHeight As Double,
                                                                     distance1 As Single, distance2 As Single,
                                                                     dimension As WallLineDimensions, expectedId As Integer)
        ' Only the ID 20 row uses 170-wide openings: with gaps of 5 they run 5-175 and 180-350,
        ' leaving 10 at the end of the 360 wall.
        Dim widths As Single() = If(expectedId = 20, {170.0F, 170.0F}, {36.0F, 72.0F})
        ' Problem messages are thrown as exceptions; for example, the 100-long row's openings
        ' reach 86-158, past the wall end.
        Dim problem = Assert.Throws(Of IRCProblemMessage)(Function() Calculate(wallLength, wallHeight, maxOpeningHeight, widths, {distance1, distance2}, dimension))
        Assert.Equal(expectedId, problem.ID)
    End Sub

End Class
