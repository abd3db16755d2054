''' <summary>
''' Looks up wall bracing values by seismic/wind category, story condition, bracing method and wall
''' height, and turns them into option lists, required-length fractions, alternate panel lengths and
''' display labels. A caller first narrows the choices:
''' getCondition2003ListForSeismicCateogryAndWindSpeed gives the story conditions for a category,
''' and getAvailableMethods and getAlternatePanelListForCondition2003 give the bracing choices for
''' that pair. GetRequiredBracingLengthPercentage then returns the fraction for one method. Both it
''' and getAvailableMethods first pass the story condition through
''' ConvertCondition2003ToLevelCondition to get a count of stories above. Failed lookups never
''' throw: -1 marks a missing table entry, and IMPOSSIBLE_PANEL_LENGTH marks an unavailable
''' alternate panel, which also adds a warning to the caller's collection. The class holds no
''' instance state, so calls can come in any order.
''' </summary>
Public Class EngineeringData

    ''' <summary>
    ''' Returned by GetAlternatePanelLength whenever the chosen alternate bracing has no length for
    ''' the inputs. It is far larger than any real length, so callers must test for it explicitly.
    ''' Adding three of these values would overflow Integer, so it should not be summed into totals.
    ''' </summary>
    Public Const IMPOSSIBLE_PANEL_LENGTH As Integer = 1000000000

    ''' <summary>
    ''' Maps a story condition to the alternate bracing options it allows, with None appended last
    ''' so the list is never empty. Conditions without a Case of their own, such as TopOfThreeStory,
    ''' SecondStoryOfThreeStory or CrippleWalls, get only None. These lists match what
    ''' GetAlternatePanelLength accepts. For example, TopOfTwoStory offers only bribeLioShearBrace,
    ''' and that method gives it a length of 18 at heights 96 and 108.
    ''' </summary>
    Public Function getAlternatePanelListForCondition2003(ByVal selectedCondition2003 As Condition2003) As List(Of BracingMethods)
        Dim available As List(Of BracingMethods) = New List(Of BracingMethods)
        Select Case selectedCondition2003
            Case Condition2003.OneStory
                available.Add(BracingMethods.bribeLioShearPanel)
                available.Add(BracingMethods.bribeLioShearBrace)
                available.Add(BracingMethods.IRCAlternateBraceWallPanels)
                available.Add(BracingMethods.None)
                Exit Select
            Case Condition2003.TopOfTwoStory
                available.Add(BracingMethods.bribeLioShearBrace)
                available.Add(BracingMethods.None)
                Exit Select
            Case Condition2003.FirstStoryOfTwoStory
                available.Add(BracingMethods.bribeLioShearPanel)
                available.Add(BracingMethods.bribeLioShearBrace)
                available.Add(BracingMethods.IRCAlternateBraceWallPanels)
                available.Add(BracingMethods.None)
                Exit Select
            Case Condition2003.FirstStoryOfThreeStory
                available.Add(BracingMethods.bribeLioShearPanel)
                available.Add(BracingMethods.bribeLioShearBrace)
                available.Add(BracingMethods.None)
                Exit Select
            Case Else
                available.Add(BracingMethods.None)
                Exit Select
        End Select
        Return available
    End Function

    ''' <summary>
    ''' Builds a new list of the story conditions offered for a category. D2 drops the three-story
    ''' conditions and adds CrippleWalls; any category in neither Case returns an empty list. Each
    ''' condition offered here maps to a real level in ConvertCondition2003ToLevelCondition, not
    ''' NotApply, so the table lookups have a row for it.
    ''' </summary>
    Public Function getCondition2003ListForSeismicCateogryAndWindSpeed(ByVal selectedSeismicDesignCateogryAndWindSpeed As SeismicDesignCateogryAndWindSpeed) As List(Of Condition2003)
        Dim available As List(Of Condition2003) = New List(Of Condition2003)
        Select Case selectedSeismicDesignCateogryAndWindSpeed
            Case SeismicDesignCateogryAndWindSpeed.D0orWind110mph, SeismicDesignCateogryAndWindSpeed.D1orWind110mph, SeismicDesignCateogryAndWindSpeed.CorWind110mph, SeismicDesignCateogryAndWindSpeed.AandBorWind100mph
                available.Add(Condition2003.OneStory)
                available.Add(Condition2003.TopOfTwoStory)
                available.Add(Condition2003.TopOfThreeStory)
                available.Add(Condition2003.FirstStoryOfTwoStory)
                available.Add(Condition2003.SecondStoryOfThreeStory)
                available.Add(Condition2003.FirstStoryOfThreeStory)
            Case SeismicDesignCateogryAndWindSpeed.D2orWind110mph
                available.Add(Condition2003.OneStory)
                available.Add(Condition2003.TopOfTwoStory)
                available.Add(Condition2003.FirstStoryOfTwoStory)
                available.Add(Condition2003.CrippleWalls)
        End Select
        Return available
    End Function


    ''' <summary>
    ''' Picks the bracing methods allowed for the inputs. Each path returns one of four sets: empty,
    ''' Method3 alone, Method2 through Method8, or Method1 through Method8. The stone/masonry and
    ''' continuous sheathing flags are tested first, then the category and the count of stories
    ''' above. The sets match where GetRequiredBracingLengthPercentageFromTable has entries; for
    ''' example, Method1 is offered only where that table returns 0 for it.
    ''' </summary>
    Public Function getAvailableMethods(ByVal selectedSeismicDesignCateogryAndWindSpeed As SeismicDesignCateogryAndWindSpeed, _
                                        ByVal selectedCondition2003 As Condition2003, _
                                        ByVal stoneOrMasonry As Boolean, _
                                        ByVal continuouslySheathed As Boolean) As List(Of TypeOfBraceMethod)
        ' The number of stories above, derived from category and condition, drives the same rows
        ' as the percentage table.
        Dim selectedLevelAboveCondition As LevelAbove = ConvertCondition2003ToLevelCondition(selectedSeismicDesignCateogryAndWindSpeed, selectedCondition2003)
        ' Stays empty when no branch below assigns a list, so callers must handle an empty result.
        ' One example is stone/masonry with continuous sheathing and CrippleWalls.
        Dim available As List(Of TypeOfBraceMethod) = New List(Of TypeOfBraceMethod)

        If (stoneOrMasonry) Then
            If (continuouslySheathed) Then
                ' Cripple walls get no method here, leaving the empty list.
                If Not (selectedCondition2003 = Condition2003.CrippleWalls) Then
                    available = Method3Only()
                End If
            Else
                ' The lowest-demand rows allow every method including Method1: A/B with zero or
                ' one story above, or C with zero above. For example, C with OneStory is ZeroLevel
                ' and gets Method1 through Method8.
                If ((selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph AndAlso selectedLevelAboveCondition = LevelAbove.ZeroLevel) _
                    OrElse (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph AndAlso selectedLevelAboveCondition = LevelAbove.OneLevel) _
                    OrElse (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.CorWind110mph AndAlso selectedLevelAboveCondition = LevelAbove.ZeroLevel)) Then
                    available = addAllMethods()
                ElseIf ((selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph AndAlso selectedLevelAboveCondition = LevelAbove.TwoLevels) _
                        OrElse (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.CorWind110mph AndAlso selectedLevelAboveCondition = LevelAbove.OneLevel) _
                        OrElse (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.CorWind110mph AndAlso selectedLevelAboveCondition = LevelAbove.TwoLevels)) Then
                    ' Method1 drops out once demand rises. For example, C with
                    ' FirstStoryOfTwoStory is OneLevel and gets Method2 through Method8.
                    available = AddOtherMethodsExceptMethod1()
                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.D0orWind110mph OrElse selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.D1orWind110mph) Then
                    available = Method3Only()
                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.D2orWind110mph) Then
                    ' Under D2, cripple walls with stone/masonry keep the empty list; every other
                    ' condition gets Method3.
                    If (selectedCondition2003 <> Condition2003.CrippleWalls) Then
                        available = Method3Only()
                    End If
                End If
            End If
        Else
            If (continuouslySheathed) Then
                ' With continuous sheathing and no stone/masonry, Method3 alone is offered at
                ' every category and condition, cripple walls included.
                available = Method3Only()
            Else
                If ((selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph AndAlso selectedLevelAboveCondition = LevelAbove.ZeroLevel) _
                OrElse (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph AndAlso selectedLevelAboveCondition = LevelAbove.OneLevel) _
                OrElse (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.CorWind110mph AndAlso selectedLevelAboveCondition = LevelAbove.ZeroLevel)) Then
                    available = addAllMethods()
                ElseIf (selectedCondition2003 = Condition2003.CrippleWalls) Then
                    available = Method3Only()
                Else
                    ' Every remaining case, D categories included, allows Method2 through Method8.
                    ' For example, D1 with OneStory gets these, and the table gives Method2 0.3
                    ' there.
                    available = AddOtherMethodsExceptMethod1()
                End If
            End If
        End If

        Return available
    End Function

    ''' <summary>
    ''' Turns a story condition into the number of stories above it, which is how the tables are
    ''' keyed. Top stories have zero above; the first story of two and the second of three have one;
    ''' the first of three has two. Under D2, CrippleWalls maps to TwoLevels, so cripple walls use
    ''' the two-level rows. Conditions not offered for the category give NotApply, which every table
    ''' lookup turns into -1.
    ''' </summary>
    Friend Function ConvertCondition2003ToLevelCondition(ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, ByVal selectedCondition2003 As Condition2003) As LevelAbove
        Select Case selectedSeismicDesign
            Case SeismicDesignCateogryAndWindSpeed.D0orWind110mph, SeismicDesignCateogryAndWindSpeed.D1orWind110mph, SeismicDesignCateogryAndWindSpeed.CorWind110mph, SeismicDesignCateogryAndWindSpeed.AandBorWind100mph
                Select Case selectedCondition2003
                    Case Condition2003.OneStory, Condition2003.TopOfTwoStory, Condition2003.TopOfThreeStory
                        Return LevelAbove.ZeroLevel
                    Case Condition2003.FirstStoryOfTwoStory, Condition2003.SecondStoryOfThreeStory
                        Return LevelAbove.OneLevel
                    Case Condition2003.FirstStoryOfThreeStory
                        Return LevelAbove.TwoLevels
                    Case Else
                        Return LevelAbove.NotApply
                End Select
            Case SeismicDesignCateogryAndWindSpeed.D2orWind110mph
                Select Case selectedCondition2003
                    Case Condition2003.OneStory, Condition2003.TopOfTwoStory
                        Return LevelAbove.ZeroLevel
                    Case Condition2003.FirstStoryOfTwoStory
                        Return LevelAbove.OneLevel
                    Case Condition2003.CrippleWalls
                        Return LevelAbove.TwoLevels
                    Case Else
                        Return LevelAbove.NotApply
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Returns the required bracing fraction for one method. It takes the table value and raises it
    ''' by 20% for walls taller than 120. For example, D0, not stone/masonry, not continuous,
    ''' OneLevel and Method2 give 0.6; a wall height of 132 makes that 0.72. The ByRef flags are
    ''' only passed through.
    ''' </summary>
    Friend Function GetRequiredBracingLengthPercentage(ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, _
                                                       ByVal selectedStoryCondition As Condition2003, _
                                                       ByVal methodNumber As TypeOfBraceMethod, _
                                                       ByRef stoneOrMasonry As Boolean, _
                                                       ByRef continuouslySheathed As Boolean, _
                                                       ByVal maxOpeningHeight As Double, ByVal wallHeight As Double) As Double
        Dim answer As Double = GetRequiredBracingLengthPercentageFromTable(selectedSeismicDesign, selectedStoryCondition, methodNumber, stoneOrMasonry, continuouslySheathed, maxOpeningHeight, wallHeight)

        ' The markers 0 and -1 must pass through unscaled. -1 means no entry and 0 means Method1
        ' needs no length; scaling would turn -1 into -1.2, which a test for -1 would miss.
        If (answer = 0) OrElse (answer = -1) Then
            Return answer
        End If

        'Take into account the wall height - if the wall height is 11 ft, then the requirement is 20% greater than that shown in Table R602.10.4
        If (wallHeight > 120) Then
            ' The test is strictly greater than, so exactly 120 keeps the table value, while 132
            ' and 144 are both raised, e.g. 0.45 becomes 0.54.
            Return (answer * 1.2)
        Else
            Return answer
        End If
    End Function

    ''' <summary>
    ''' A nested lookup split into four quadrants by the stone/masonry and continuous sheathing
    ''' flags, then by category, level and method. The two continuous-sheathing quadrants accept
    ''' only Method3, and their base value goes through FactorForContinuouslySheathed to apply the
    ''' opening-height reduction. The other two return plain table values. -1 means the combination
    ''' has no entry. 0 means Method1 where it is allowed. Paths whose inner method test fails fall
    ''' through to the final Return -1.
    ''' </summary>
    Friend Function GetRequiredBracingLengthPercentageFromTable(ByVal selectedSeismicDesignCateogryAndWindSpeed As SeismicDesignCateogryAndWindSpeed, ByVal selectedCondition2003 As Condition2003, ByVal methodNumber As TypeOfBraceMethod, ByRef stoneOrMasonry As Boolean, ByRef continuouslySheathed As Boolean, ByVal maxOpeningHeight As Double, ByVal wallHeight As Double) As Double

        ' NotApply here never matches a level Case, so it always ends in -1.
        Dim selectedLevelAboveCondition As LevelAbove = ConvertCondition2003ToLevelCondition(selectedSeismicDesignCateogryAndWindSpeed, selectedCondition2003)

        If (stoneOrMasonry) Then

            If (continuouslySheathed) Then

                ' With stone/masonry and continuous sheathing, every method other than Method3 has
                ' no entry.
                If (methodNumber = TypeOfBraceMethod.Method3) Then

                    ' Cripple walls have no entry in this quadrant, matching the empty list
                    ' getAvailableMethods returns for them.
                    If (selectedCondition2003 <> Condition2003.CrippleWalls) Then

                        Select Case selectedSeismicDesignCateogryAndWindSpeed
                            Case SeismicDesignCateogryAndWindSpeed.AandBorWind100mph
                                Select Case selectedLevelAboveCondition
                                    Case LevelAbove.ZeroLevel, LevelAbove.OneLevel
                                        ' For example, A/B with OneStory, maxOpeningHeight 64 and
                                        ' wallHeight 96 gives a ratio of 0.667. That is at or
                                        ' under 0.67, so the factor is 0.8 and the result is 0.8 ×
                                        ' 0.16 = 0.128.
                                        Return (FactorForContinuouslySheathed(continuouslySheathed, 0.16, maxOpeningHeight, wallHeight))
                                    Case LevelAbove.TwoLevels
                                        Return (FactorForContinuouslySheathed(continuouslySheathed, 0.25, maxOpeningHeight, wallHeight))
                                    Case Else
                                        Return -1
                                End Select
                            Case SeismicDesignCateogryAndWindSpeed.CorWind110mph
                                Select Case selectedLevelAboveCondition
                                    Case LevelAbove.ZeroLevel
                                        Return (FactorForContinuouslySheathed(continuouslySheathed, 0.16, maxOpeningHeight, wallHeight))
                                    Case LevelAbove.OneLevel
                                        Return (FactorForContinuouslySheathed(continuouslySheathed, 0.45, maxOpeningHeight, wallHeight))
                                    Case LevelAbove.TwoLevels
                                        Return (FactorForContinuouslySheathed(continuouslySheathed, 0.68, maxOpeningHeight, wallHeight))
                                    Case Else
                                        Return -1
                                End Select
                            Case SeismicDesignCateogryAndWindSpeed.D0orWind110mph
                                Select Case selectedLevelAboveCondition
                                    Case LevelAbove.ZeroLevel
                                        ' Under D0, ZeroLevel covers three conditions with
                                        ' different rows: OneStory and TopOfTwoStory use 0.35,
                                        ' while TopOfThreeStory uses 0.4.
                                        If (selectedCondition2003 = Condition2003.OneStory OrElse selectedCondition2003 = Condition2003.TopOfTwoStory) Then
                                            Return (FactorForContinuouslySheathed(continuouslySheathed, 0.35, maxOpeningHeight, wallHeight))
                                        ElseIf (selectedCondition2003 = Condition2003.TopOfThreeStory) Then
                                            Return (FactorForContinuouslySheathed(continuouslySheathed, 0.4, maxOpeningHeight, wallHeight))
                                        Else
                                            Return -1
                                        End If
                                    Case LevelAbove.OneLevel
                                        Return (FactorForContinuouslySheathed(continuouslySheathed, 0.45, maxOpeningHeight, wallHeight))
                                    Case LevelAbove.TwoLevels
                                        Return (FactorForContinuouslySheathed(continuouslySheathed, 0.6, maxOpeningHeight, wallHeight))
                                    Case Else
                                        Return -1
                                End Select
                            Case SeismicDesignCateogryAndWindSpeed.D1orWind110mph
                                Select Case selectedLevelAboveCondition
                                    Case LevelAbove.ZeroLevel, LevelAbove.OneLevel
                                        Return (FactorForContinuouslySheathed(continuouslySheathed, 0.45, maxOpeningHeight, wallHeight))
                                    Case LevelAbove.TwoLevels
                                        Return (FactorForContinuouslySheathed(continuouslySheathed, 0.6, maxOpeningHeight, wallHeight))
                                    Case Else
                                        Return -1
                                End Select

                            ' Only zero and one level appear, because TwoLevels under D2 means
                            ' cripple walls, and those were already sent to -1 above.
                            Case SeismicDesignCateogryAndWindSpeed.D2orWind110mph
                                Select Case selectedLevelAboveCondition
                                    Case LevelAbove.ZeroLevel, LevelAbove.OneLevel
                                        Return (FactorForContinuouslySheathed(continuouslySheathed, 0.55, maxOpeningHeight, wallHeight))
                                    Case Else
                                        Return -1
                                End Select
                            Case Else
                                Return -1
                        End Select

                    Else
                        Return -1
                    End If

                Else
                    Return -1
                End If

            Else
                'Table R602.10.4
                If (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph) AndAlso (selectedLevelAboveCondition = LevelAbove.ZeroLevel) Then
                    ' In the non-continuous stone/masonry quadrant, Method1 returns 0 only in the
                    ' lowest-demand rows; the wrapper passes that 0 through unscaled.
                    Select Case methodNumber
                        Case TypeOfBraceMethod.Method1
                            Return (0)
                        Case TypeOfBraceMethod.Method2, _
                        TypeOfBraceMethod.Method3, _
                        TypeOfBraceMethod.Method4, _
                        TypeOfBraceMethod.Method5, _
                        TypeOfBraceMethod.Method6, _
                        TypeOfBraceMethod.Method7, _
                        TypeOfBraceMethod.Method8
                            Return (0.16)
                        Case Else
                            Return (-1)
                    End Select
                ElseIf ((selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph AndAlso selectedLevelAboveCondition = LevelAbove.OneLevel) OrElse _
                        (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.CorWind110mph AndAlso (selectedLevelAboveCondition = LevelAbove.ZeroLevel))) Then
                    ' In this row, Method3 needs less length (0.16) than the other panel methods
                    ' (0.25).
                    Select Case methodNumber
                        Case TypeOfBraceMethod.Method1
                            Return (0)
                        Case TypeOfBraceMethod.Method3
                            Return (0.16)
                        Case TypeOfBraceMethod.Method2, _
                        TypeOfBraceMethod.Method4, _
                        TypeOfBraceMethod.Method5, _
                        TypeOfBraceMethod.Method6, _
                        TypeOfBraceMethod.Method7, _
                        TypeOfBraceMethod.Method8
                            Return (0.25)
                        Case Else
                            Return (-1)
                    End Select
                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph AndAlso selectedLevelAboveCondition = LevelAbove.TwoLevels) Then
                    ' Method1 has no Case here and falls to -1, matching getAvailableMethods,
                    ' which drops Method1 for A/B with two stories above.
                    Select Case methodNumber

                        Case TypeOfBraceMethod.Method3
                            Return (0.25)
                        Case TypeOfBraceMethod.Method2, _
                        TypeOfBraceMethod.Method4, _
                        TypeOfBraceMethod.Method5, _
                        TypeOfBraceMethod.Method6, _
                        TypeOfBraceMethod.Method7, _
                        TypeOfBraceMethod.Method8
                            Return (0.35)
                        Case Else
                            Return (-1)
                    End Select
                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.CorWind110mph AndAlso selectedLevelAboveCondition = LevelAbove.OneLevel) Then
                    Select Case methodNumber
                        Case TypeOfBraceMethod.Method3
                            Return (0.45)
                        Case TypeOfBraceMethod.Method2, _
                        TypeOfBraceMethod.Method4, _
                        TypeOfBraceMethod.Method5, _
                        TypeOfBraceMethod.Method6, _
                        TypeOfBraceMethod.Method7, _
                        TypeOfBraceMethod.Method8
                            Return (0.68)
                        Case Else
                            Return (-1)
                    End Select
                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.CorWind110mph AndAlso selectedLevelAboveCondition = LevelAbove.TwoLevels) Then
                    Select Case methodNumber
                        Case TypeOfBraceMethod.Method3
                            Return (0.68)
                        Case TypeOfBraceMethod.Method2, _
                        TypeOfBraceMethod.Method4, _
                        TypeOfBraceMethod.Method5, _
                        TypeOfBraceMethod.Method6, _
                        TypeOfBraceMethod.Method7, _
                        TypeOfBraceMethod.Method8
                            Return (0.9)
                        Case Else
                            Return (-1)
                    End Select
                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.D0orWind110mph) Then
                    ' For D0 and D1 in this quadrant only Method3 has entries. Any other method
                    ' skips this If and reaches the default -1 at the end of the function.
                    If (methodNumber = TypeOfBraceMethod.Method3) Then
                        Select Case selectedLevelAboveCondition
                            Case LevelAbove.ZeroLevel
                                If (selectedCondition2003 = Condition2003.OneStory OrElse selectedCondition2003 = Condition2003.TopOfTwoStory) Then
                                    Return (0.35)
                                ElseIf (selectedCondition2003 = Condition2003.TopOfThreeStory) Then
                                    Return (0.4)
                                Else
                                    Return (-1)
                                End If
                            Case LevelAbove.OneLevel
                                Return (0.45)
                            Case LevelAbove.TwoLevels
                                Return (0.6)
                            Case Else
                                Return (-1)
                        End Select
                    End If

                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.D1orWind110mph) Then
                    If (methodNumber = TypeOfBraceMethod.Method3) Then
                        Select Case selectedLevelAboveCondition
                            Case LevelAbove.ZeroLevel, LevelAbove.OneLevel
                                Return (0.45)
                            Case LevelAbove.TwoLevels
                                Return (0.6)
                            Case Else
                                Return (-1)
                        End Select
                    End If
                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.D2orWind110mph) Then
                    If (methodNumber = TypeOfBraceMethod.Method3) Then
                        ' Cripple walls under D2 have no Method3 entry with stone/masonry.
                        If (selectedCondition2003 <> Condition2003.CrippleWalls) Then
                            Select Case selectedLevelAboveCondition
                                Case LevelAbove.ZeroLevel, LevelAbove.OneLevel
                                    Return (0.55)
                                Case Else
                                    Return (-1)
                            End Select
                        Else
                            Return (-1)
                        End If
                    End If
                End If
            End If

        Else

            ' This quadrant covers continuous sheathing without stone/masonry. Here cripple walls
            ' are allowed, using the D2 TwoLevels row.
            If (continuouslySheathed) Then
                If (methodNumber = TypeOfBraceMethod.Method3) Then
                    Select Case selectedSeismicDesignCateogryAndWindSpeed
                        Case SeismicDesignCateogryAndWindSpeed.AandBorWind100mph
                            Select Case selectedLevelAboveCondition
                                Case LevelAbove.ZeroLevel, LevelAbove.OneLevel
                                    Return (FactorForContinuouslySheathed(continuouslySheathed, 0.16, maxOpeningHeight, wallHeight))
                                Case LevelAbove.TwoLevels
                                    Return (FactorForContinuouslySheathed(continuouslySheathed, 0.25, maxOpeningHeight, wallHeight))
                                Case Else
                                    Return (-1)
                            End Select
                        Case SeismicDesignCateogryAndWindSpeed.CorWind110mph
                            Select Case selectedLevelAboveCondition
                                Case LevelAbove.ZeroLevel
                                    Return (FactorForContinuouslySheathed(continuouslySheathed, 0.16, maxOpeningHeight, wallHeight))
                                Case LevelAbove.OneLevel
                                    ' These base values are lower than the stone/masonry
                                    ' continuous rows: C with OneLevel is 0.3 here against 0.45
                                    ' there.
                                    Return (FactorForContinuouslySheathed(continuouslySheathed, 0.3, maxOpeningHeight, wallHeight))
                                Case LevelAbove.TwoLevels
                                    Return (FactorForContinuouslySheathed(continuouslySheathed, 0.45, maxOpeningHeight, wallHeight))
                                Case Else
                                    Return (-1)
                            End Select
                        ' Without stone/masonry, D0 and D1 share one set of rows, whereas the
                        ' stone/masonry quadrant gives them separate rows.
                        Case SeismicDesignCateogryAndWindSpeed.D0orWind110mph, SeismicDesignCateogryAndWindSpeed.D1orWind110mph
                            Select Case selectedLevelAboveCondition
                                Case LevelAbove.ZeroLevel
                                    Return (FactorForContinuouslySheathed(continuouslySheathed, 0.2, maxOpeningHeight, wallHeight))
                                Case LevelAbove.OneLevel
                                    Return (FactorForContinuouslySheathed(continuouslySheathed, 0.45, maxOpeningHeight, wallHeight))
                                Case LevelAbove.TwoLevels
                                    Return (FactorForContinuouslySheathed(continuouslySheathed, 0.6, maxOpeningHeight, wallHeight))
                                Case Else
                                    Return (-1)
                            End Select

                        ' Under D2, TwoLevels comes from CrippleWalls, so cripple walls take 0.75
                        ' reduced by the opening factor. For example, a ratio of 0.8 gives 0.9 ×
                        ' 0.75 = 0.675.
                        Case SeismicDesignCateogryAndWindSpeed.D2orWind110mph
                            Select Case selectedLevelAboveCondition
                                Case LevelAbove.ZeroLevel
                                    Return (FactorForContinuouslySheathed(continuouslySheathed, 0.25, maxOpeningHeight, wallHeight))
                                Case LevelAbove.OneLevel
                                    Return (FactorForContinuouslySheathed(continuouslySheathed, 0.55, maxOpeningHeight, wallHeight))
                                Case LevelAbove.TwoLevels
                                    Return (FactorForContinuouslySheathed(continuouslySheathed, 0.75, maxOpeningHeight, wallHeight))
                                Case Else
                                    Return (-1)
                            End Select
                        Case Else
                            Return (-1)
                    End Select
                Else
                    Return (-1)
                End If

            Else

                ' This is the plain quadrant, with neither stone/masonry nor continuous sheathing.
                ' Every method in the lists from getAvailableMethods has a row here.
                If (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph) AndAlso (selectedLevelAboveCondition = LevelAbove.ZeroLevel) Then
                    Select Case methodNumber
                        Case TypeOfBraceMethod.Method1
                            Return (0)
                        Case TypeOfBraceMethod.Method2, _
                        TypeOfBraceMethod.Method3, _
                        TypeOfBraceMethod.Method4, _
                        TypeOfBraceMethod.Method5, _
                        TypeOfBraceMethod.Method6, _
                        TypeOfBraceMethod.Method7, _
                        TypeOfBraceMethod.Method8
                            Return (0.16)
                        Case Else
                            Return (-1)
                    End Select
                ElseIf ((selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph AndAlso selectedLevelAboveCondition = LevelAbove.OneLevel) OrElse _
                        (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.CorWind110mph AndAlso (selectedLevelAboveCondition = LevelAbove.ZeroLevel))) Then
                    Select Case methodNumber
                        Case TypeOfBraceMethod.Method1
                            Return (0)
                        Case TypeOfBraceMethod.Method3
                            Return (0.16)
                        Case TypeOfBraceMethod.Method2, _
                        TypeOfBraceMethod.Method4, _
                        TypeOfBraceMethod.Method5, _
                        TypeOfBraceMethod.Method6, _
                        TypeOfBraceMethod.Method7, _
                        TypeOfBraceMethod.Method8
                            Return (0.25)
                        Case Else
                            Return (-1)
                    End Select
                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph AndAlso selectedLevelAboveCondition = LevelAbove.TwoLevels) Then
                    Select Case methodNumber

                        Case TypeOfBraceMethod.Method3
                            Return 0.25
                        Case TypeOfBraceMethod.Method2, _
                        TypeOfBraceMethod.Method4, _
                        TypeOfBraceMethod.Method5, _
                        TypeOfBraceMethod.Method6, _
                        TypeOfBraceMethod.Method7, _
                        TypeOfBraceMethod.Method8
                            Return 0.35
                        Case Else
                            Return (-1)
                    End Select
                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.CorWind110mph AndAlso selectedLevelAboveCondition = LevelAbove.OneLevel) Then
                    Select Case methodNumber
                        Case TypeOfBraceMethod.Method3
                            Return (0.3)
                        Case TypeOfBraceMethod.Method2, _
                        TypeOfBraceMethod.Method4, _
                        TypeOfBraceMethod.Method5, _
                        TypeOfBraceMethod.Method6, _
                        TypeOfBraceMethod.Method7, _
                        TypeOfBraceMethod.Method8
                            Return (0.45)
                        Case Else
                            Return (-1)
                    End Select
                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.CorWind110mph AndAlso selectedLevelAboveCondition = LevelAbove.TwoLevels) Then
                    Select Case methodNumber
                        Case TypeOfBraceMethod.Method3
                            Return (0.45)
                        Case TypeOfBraceMethod.Method2, _
                        TypeOfBraceMethod.Method4, _
                        TypeOfBraceMethod.Method5, _
                        TypeOfBraceMethod.Method6, _
                        TypeOfBraceMethod.Method7, _
                        TypeOfBraceMethod.Method8
                            Return (0.6)
                        Case Else
                            Return (-1)
                    End Select
                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.D0orWind110mph OrElse selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.D1orWind110mph) Then
                    ' D0 and D1 are keyed by level alone. At each level Method3 needs less than
                    ' the other panel methods, e.g. 0.45 against 0.6 with one story above.
                    Select Case selectedLevelAboveCondition
                        Case LevelAbove.ZeroLevel
                            Select Case methodNumber
                                Case TypeOfBraceMethod.Method3
                                    Return (0.2)
                                Case TypeOfBraceMethod.Method2, _
                                TypeOfBraceMethod.Method4, _
                                TypeOfBraceMethod.Method5, _
                                TypeOfBraceMethod.Method6, _
                                TypeOfBraceMethod.Method7, _
                                TypeOfBraceMethod.Method8
                                    Return (0.3)
                                Case Else
                                    Return (-1)
                            End Select
                        Case LevelAbove.OneLevel
                            Select Case methodNumber
                                Case TypeOfBraceMethod.Method3
                                    Return (0.45)
                                Case TypeOfBraceMethod.Method2, _
                                TypeOfBraceMethod.Method4, _
                                TypeOfBraceMethod.Method5, _
                                TypeOfBraceMethod.Method6, _
                                TypeOfBraceMethod.Method7, _
                                TypeOfBraceMethod.Method8
                                    Return (0.6)
                                Case Else
                                    Return (-1)
                            End Select
                        Case LevelAbove.TwoLevels
                            Select Case methodNumber
                                Case TypeOfBraceMethod.Method3
                                    Return (0.6)
                                Case TypeOfBraceMethod.Method2, _
                                TypeOfBraceMethod.Method4, _
                                TypeOfBraceMethod.Method5, _
                                TypeOfBraceMethod.Method6, _
                                TypeOfBraceMethod.Method7, _
                                TypeOfBraceMethod.Method8
                                    Return (0.85)
                                Case Else
                                    Return (-1)
                            End Select
                        Case Else
                            Return (-1)
                    End Select
                ElseIf (selectedSeismicDesignCateogryAndWindSpeed = SeismicDesignCateogryAndWindSpeed.D2orWind110mph) Then
                    Select Case selectedLevelAboveCondition
                        Case LevelAbove.ZeroLevel
                            Select Case methodNumber
                                Case TypeOfBraceMethod.Method3
                                    Return (0.25)
                                Case TypeOfBraceMethod.Method2, _
                                TypeOfBraceMethod.Method4, _
                                TypeOfBraceMethod.Method5, _
                                TypeOfBraceMethod.Method6, _
                                TypeOfBraceMethod.Method7, _
                                TypeOfBraceMethod.Method8
                                    Return (0.4)
                                Case Else
                                    Return (-1)
                            End Select
                        Case LevelAbove.OneLevel
                            Select Case methodNumber
                                Case TypeOfBraceMethod.Method3
                                    Return (0.55)
                                Case TypeOfBraceMethod.Method2, _
                                TypeOfBraceMethod.Method4, _
                                TypeOfBraceMethod.Method5, _
                                TypeOfBraceMethod.Method6, _
                                TypeOfBraceMethod.Method7, _
                                TypeOfBraceMethod.Method8
                                    Return (0.75)
                                Case Else
                                    Return (-1)
                            End Select
                        ' Only Method3 has a cripple-wall entry, matching the Method3-only list
                        ' getAvailableMethods returns for cripple walls.
                        Case LevelAbove.TwoLevels
                            Select Case methodNumber
                                Case TypeOfBraceMethod.Method3
                                    Return (0.75)
                                Case Else
                                    Return (-1)
                            End Select
                        Case Else
                            Return (-1)
                    End Select
                End If
            End If
        End If

        ' Reached only when a branch's inner method test fails without its own Return. For
        ' example, stone/masonry, not continuous, D1 and Method2 ends here.
        Return (-1)  'default
    End Function


    ''' <summary>
    ''' Returns the panel length for an alternate bracing choice, keyed by story condition, category
    ''' and wall height. Heights match exactly, using only the values 96, 108, 120, 132 and 144.
    ''' Each unavailable combination adds one message to warningMessages and returns
    ''' IMPOSSIBLE_PANEL_LENGTH, so the collection must exist before the call.
    ''' </summary>
    Friend Function GetAlternatePanelLength(ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, ByVal selectedStoryCondition As Condition2003, ByVal wallHeight As Double, ByVal SelectedAlternateBracing As BracingMethods, ByRef warningMessages As IGWCollection(Of IRCProblemMessage)) As Integer

        Select Case SelectedAlternateBracing
            Case BracingMethods.bribeLioShearPanel
                Select Case selectedStoryCondition
                    Case Condition2003.OneStory, Condition2003.FirstStoryOfTwoStory, Condition2003.FirstStoryOfThreeStory
                        ' Exact Double equality: a height such as 100, or 132 for this method,
                        ' falls to the warning.
                        If wallHeight = 96 OrElse wallHeight = 108 Then
                            Return (16)
                        ElseIf wallHeight = 120 Then
                            Return (18)
                        ElseIf wallHeight = 144 Then
                            Return (24)
                        Else
                            Dim warning As IRCProblemMessage = New IRCProblemMessage(10, IRCProblemMessage.bribeLioShearPanelNotAvailableWallHeight)
                            warningMessages.Add(warning)
                            Return (IMPOSSIBLE_PANEL_LENGTH)
                        End If
                    Case Else
                        Dim warning As IRCProblemMessage = New IRCProblemMessage(11, IRCProblemMessage.alternateBracingOptionNotAvailableStoryCondition)
                        warningMessages.Add(warning)
                        Return (IMPOSSIBLE_PANEL_LENGTH)
                End Select
            Case BracingMethods.bribeLioShearBrace
                ' These two conditions have no shear brace entry, so they are rejected before
                ' height is checked.
                If selectedStoryCondition = Condition2003.TopOfThreeStory OrElse selectedStoryCondition = Condition2003.CrippleWalls Then
                    Dim warning As IRCProblemMessage = New IRCProblemMessage(11, IRCProblemMessage.alternateBracingOptionNotAvailableStoryCondition)
                    warningMessages.Add(warning)
                    Return (IMPOSSIBLE_PANEL_LENGTH)
                Else
                    If wallHeight = 96 OrElse wallHeight = 108 Then
                        ' At 96 and 108, first-story conditions use 12. The remaining conditions
                        ' that reach this Select (TopOfTwoStory and SecondStoryOfThreeStory) use
                        ' 18.
                        Select Case selectedStoryCondition
                            Case Condition2003.OneStory, Condition2003.FirstStoryOfTwoStory, Condition2003.FirstStoryOfThreeStory
                                Return (12)
                            Case Else
                                Return (18)
                        End Select
                    ElseIf wallHeight = 120 OrElse wallHeight = 132 OrElse wallHeight = 144 Then
                        Return (18)
                    Else
                        Dim warning As IRCProblemMessage = New IRCProblemMessage(12, IRCProblemMessage.alternateBracingOptionNotAvailable)
                        warningMessages.Add(warning)
                        Return (IMPOSSIBLE_PANEL_LENGTH)
                    End If
                End If
            Case BracingMethods.IRCAlternateBraceWallPanels
                ' Only a one-story wall or the first story of two has entries for this alternate
                ' panel.
                If selectedStoryCondition = Condition2003.OneStory OrElse selectedStoryCondition = Condition2003.FirstStoryOfTwoStory Then
                    If wallHeight = 96 Then
                        ' At 96, A/B and C use 28 and the D categories use 32.
                        If selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph OrElse selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.CorWind110mph Then
                            Return (28)
                        Else
                            Return (32)
                        End If
                    ElseIf wallHeight = 108 OrElse wallHeight = 120 Then
                        Return (32)
                    ElseIf wallHeight = 132 Then
                        ' At 132 and 144 only A/B and C have lengths (38 and 42). The D categories
                        ' get a warning.
                        If selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph OrElse selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.CorWind110mph Then
                            Return (38)
                        Else
                            Dim warning As IRCProblemMessage = New IRCProblemMessage(31, IRCProblemMessage.alternateBracingOptionNotAvailableWallHeight)
                            warningMessages.Add(warning)
                            Return (IMPOSSIBLE_PANEL_LENGTH)
                        End If
                    ElseIf wallHeight = 144 Then
                        If selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph OrElse selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.CorWind110mph Then
                            Return (42)
                        Else
                            Dim warning As IRCProblemMessage = New IRCProblemMessage(31, IRCProblemMessage.alternateBracingOptionNotAvailableWallHeight)
                            warningMessages.Add(warning)
                            Return (IMPOSSIBLE_PANEL_LENGTH)
                        End If
                    Else
                        Dim warning As IRCProblemMessage = New IRCProblemMessage(12, IRCProblemMessage.alternateBracingOptionNotAvailable)
                        warningMessages.Add(warning)
                        Return (IMPOSSIBLE_PANEL_LENGTH)
                    End If
                ElseIf (selectedStoryCondition <> Condition2003.OneStory) AndAlso (selectedStoryCondition <> Condition2003.FirstStoryOfTwoStory) Then
                    Dim warning As IRCProblemMessage = New IRCProblemMessage(11, IRCProblemMessage.alternateBracingOptionNotAvailableStoryCondition)
                    warningMessages.Add(warning)
                    Return (IMPOSSIBLE_PANEL_LENGTH)
                End If
        End Select
        ' Reached for None or any other unmatched bracing value, and no warning is added in that
        ' case.
        Return (IMPOSSIBLE_PANEL_LENGTH)
    End Function

    ''' <summary>
    ''' Fills two outputs for a method: a long label and a short description used in messages. The
    ''' Method3 text depends on the alternate-only flag, then stone/masonry, then category, then
    ''' continuous sheathing. If the method matches no Case, or Method5 has a location other than
    ''' Exterior or Interior, both ByRef strings keep whatever the caller passed in.
    ''' </summary>
    Friend Shared Sub GetMethodLabelForMessage(ByVal MethodNumber As TypeOfBraceMethod, _
                                  ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, _
                                  ByVal stoneOrMasonry As Boolean, _
                                  ByVal continuouslySheathed As Boolean, _
                                  ByVal selectedWallLocation As WallLocation, _
                                  ByVal isAlternatePanelOnlyConfig As Boolean, _
                                  ByRef methodLabel As String, _
                                  ByRef methodMsgDesc As String)

        Select Case MethodNumber
            Case TypeOfBraceMethod.Method1
                methodLabel = "Method 1 - Diagonal let-in bracing"
                methodMsgDesc = "Method 1"
            Case TypeOfBraceMethod.Method2
                methodLabel = "Method 2 - Diagonal wood boards"
                methodMsgDesc = "Method 2"
            Case TypeOfBraceMethod.Method3
                ' The alternate-only flag takes precedence over the other flags, but only for
                ' Method3; the short text stays "Method 3".
                If isAlternatePanelOnlyConfig Then
                    methodLabel = "Alternate bracing only"
                    methodMsgDesc = "Method 3"
                ElseIf stoneOrMasonry Then  '#1
                    ' With stone/masonry, only the D categories get the SMV wording. A/B and C use
                    ' the same text as the non-masonry branch.
                    If selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph OrElse selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.CorWind110mph Then  '#2
                        If continuouslySheathed Then  '#3
                            methodLabel = "Method 3 - (continuous sheathing)"
                            methodMsgDesc = "Method 3 continuous sheathing"
                        Else  '#3
                            methodLabel = "Method 3 - Wood structural panel sheathing"
                            methodMsgDesc = "Method 3"
                        End If  '#3
                    Else  '#2
                        If continuouslySheathed Then  '#3
                            methodLabel = "Method 3 - SMV option (continuous sheathing)"
                            methodMsgDesc = "Method 3-SMV continuous sheathing"
                        Else  '#3
                            methodLabel = "Method 3 - SMV option"
                            methodMsgDesc = "Method 3-SMV"
                        End If  '#3
                    End If  '#2
                Else  '#1
                    If continuouslySheathed Then  '#2
                        methodLabel = "Method 3 - (continuous sheathing)"
                        methodMsgDesc = "Method 3 continuous sheathing"
                    Else  '#2
                        methodLabel = "Method 3 - Wood structural panel sheathing"
                        methodMsgDesc = "Method 3"
                    End If  '#2
                End If  '#1
            Case TypeOfBraceMethod.Method4
                methodLabel = "Method 4 - Structural fiberboard sheathing"
                methodMsgDesc = "Method 4"
            Case TypeOfBraceMethod.Method5
                ' Method5 text depends on whether the gypsum board is on one face (exterior) or
                ' both faces (interior).
                If selectedWallLocation = WallLocation.Exterior Then  '#1
                    methodLabel = "Method 5 - Gypsum board (applied one face)"
                    methodMsgDesc = "Method 5 (applied one face)"
                ElseIf selectedWallLocation = WallLocation.Interior Then  '#1
                    methodLabel = "Method 5 - Gypsum board (applied both faces)"
                    methodMsgDesc = "Method 5 (applied both faces)"
                End If  '#1
            Case TypeOfBraceMethod.Method6
                methodLabel = "Method 6 - Particleboard sheathing"
                methodMsgDesc = "Method 6"
            Case TypeOfBraceMethod.Method7
                methodLabel = "Method 7 - Portland cement plaster"
                methodMsgDesc = "Method 7"
            Case TypeOfBraceMethod.Method8
                methodLabel = "Method 8 - Hardboard panel siding"
                methodMsgDesc = "Method 8"
        End Select
    End Sub

    ''' <summary>
    ''' Returns the same long labels as GetMethodLabelForMessage, without the alternate-only case.
    ''' selectedSeismicDesign is passed ByRef but only read.
    ''' </summary>
    Friend Function GetMethodLabel(ByVal MethodNumber As TypeOfBraceMethod, _
                                  ByRef selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, _
                                  ByVal stoneOrMasonry As Boolean, _
                                  ByVal continuouslySheathed As Boolean, _
                                  ByVal selectedWallLocation As WallLocation) As String
        ' An empty string is the result for an unmatched method, or for Method5 with a location
        ' other than Exterior or Interior.
        Dim methodLabel As String = ""

        Select Case MethodNumber
            Case TypeOfBraceMethod.Method1
                methodLabel = "Method 1 - Diagonal let-in bracing"
                Return (methodLabel)
            Case TypeOfBraceMethod.Method2
                methodLabel = "Method 2 - Diagonal wood boards"
                Return (methodLabel)
            Case TypeOfBraceMethod.Method3
                If stoneOrMasonry Then  '#1
                    If selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.AandBorWind100mph OrElse selectedSeismicDesign = SeismicDesignCateogryAndWindSpeed.CorWind110mph Then  '#2
                        If continuouslySheathed Then  '#3
                            methodLabel = "Method 3 - (continuous sheathing)"
                        Else  '#3
                            methodLabel = "Method 3 - Wood structural panel sheathing"
                        End If  '#3
                    Else  '#2
                        If continuouslySheathed Then  '#3
                            methodLabel = "Method 3 - SMV option (continuous sheathing)"
                        Else  '#3
                            methodLabel = "Method 3 - SMV option"
                        End If  '#3
                    End If  '#2
                    Return (methodLabel)
                Else  '#1
                    If continuouslySheathed Then  '#2
                        methodLabel = "Method 3 - (continuous sheathing)"
                    Else  '#2
                        methodLabel = "Method 3 - Wood structural panel sheathing"
                    End If  '#2
                    Return (methodLabel)
                End If  '#1
            Case TypeOfBraceMethod.Method4
                methodLabel = "Method 4 - Structural fiberboard sheathing"
                Return (methodLabel)
            Case TypeOfBraceMethod.Method5
                If selectedWallLocation = WallLocation.Exterior Then  '#1
                    methodLabel = "Method 5 - Gypsum board (applied one face)"
                    Return (methodLabel)
                ElseIf selectedWallLocation = WallLocation.Interior Then  '#1
                    methodLabel = "Method 5 - Gypsum board (applied both faces)"
                    Return (methodLabel)
                End If  '#1
            Case TypeOfBraceMethod.Method6
                methodLabel = "Method 6 - Particleboard sheathing"
                Return (methodLabel)
            Case TypeOfBraceMethod.Method7
                methodLabel = "Method 7 - Portland cement plaster"
                Return (methodLabel)
            Case TypeOfBraceMethod.Method8
                methodLabel = "Method 8 - Hardboard panel siding"
                Return (methodLabel)
        End Select

        Return (methodLabel)
    End Function

#Region "private functions"
    ''' <summary>
    ''' Multiplies the base table value by the opening-height factor when continuouslySheathed is
    ''' true, and returns the base unchanged when it is false. Every call in this class comes from
    ''' inside a continuous-sheathing branch, so the multiplication path is the one taken there.
    ''' </summary>
    Private Function FactorForContinuouslySheathed(ByVal continuouslySheathed As Boolean, ByVal factorOfNotContinuouslySheathed As Double, ByVal maxOpeningHeight As Double, ByVal wallHeight As Double) As Double

        ' check  if sheathed continuously
        If (continuouslySheathed) Then
            Return openingFactorForMethod3(maxOpeningHeight, wallHeight) * factorOfNotContinuouslySheathed
        End If

        Return (factorOfNotContinuouslySheathed)
    End Function

    'Different according to wall height for Method3 only - from Table 602.10.8(2)
    Private Function openingFactorForMethod3(ByVal maxOpeningHeight As Double, ByVal wallHeight As Double) As Double

        ' The ratio is held as Single to compare against Single limits. A wallHeight of 0 gives
        ' Infinity or NaN; both fail the two tests below and give a factor of 1.0.
        Dim heightRatio As Single = CSng(maxOpeningHeight / wallHeight)
        ' check factor
        If (heightRatio <= 0.67F) Then
            Return (0.8)
        ElseIf (heightRatio <= 0.85F) Then
            Return (0.9)
        Else
            Return (1.0)
        End If
    End Function


    ''' <summary>
    ''' Each call builds a new list, so a caller can change the returned list without affecting
    ''' other results.
    ''' </summary>
    Private Function Method3Only() As List(Of TypeOfBraceMethod)

        Dim available As List(Of TypeOfBraceMethod) = New List(Of TypeOfBraceMethod)

        available.Add(TypeOfBraceMethod.Method3)

        Return available

    End Function

    ''' <summary>
    ''' Used where demand rules out Method1 but every other method is allowed. The list is new on
    ''' each call.
    ''' </summary>
    Private Function AddOtherMethodsExceptMethod1() As List(Of TypeOfBraceMethod)

        Dim available As List(Of TypeOfBraceMethod) = New List(Of TypeOfBraceMethod)

        available.Add(TypeOfBraceMethod.Method2)
        available.Add(TypeOfBraceMethod.Method3)
        available.Add(TypeOfBraceMethod.Method4)
        available.Add(TypeOfBraceMethod.Method5)
        available.Add(TypeOfBraceMethod.Method6)
        available.Add(TypeOfBraceMethod.Method7)
        available.Add(TypeOfBraceMethod.Method8)

        Return available

    End Function

    ''' <summary>
    ''' Used only for the lowest-demand rows, where Method1 is allowed and the table gives it 0.
    ''' </summary>
    Private Function addAllMethods() As List(Of TypeOfBraceMethod)

        Dim available As List(Of TypeOfBraceMethod) = New List(Of TypeOfBraceMethod)

        available.Add(TypeOfBraceMethod.Method1)
        available.Add(TypeOfBraceMethod.Method2)
        available.Add(TypeOfBraceMethod.Method3)
        available.Add(TypeOfBraceMethod.Method4)
        available.Add(TypeOfBraceMethod.Method5)
        available.Add(TypeOfBraceMethod.Method6)
        available.Add(TypeOfBraceMethod.Method7)
        available.Add(TypeOfBraceMethod.Method8)

        Return available

    End Function
#End Region ' private functions

End Class
