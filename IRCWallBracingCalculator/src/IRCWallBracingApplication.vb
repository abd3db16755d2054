''' <summary>
'''Utilities    -- an internal class that has utility static methods
''' </summary>
''' <remarks>
'''Created:     2/20/2008
''' </remarks>
Friend Class Utilities
    ''' <summary>
    ''' Returns b when the values are equal, and also when either one is NaN, because every
    ''' comparison with NaN is false; the ByRef parameters are only read.
    ''' </summary>
    Friend Shared Function GetMinimum(ByRef a As Single, ByRef b As Single) As Single
        If a < b Then
            Return a
        Else
            Return b
        End If
    End Function

    ''' <summary>
    ''' Returns True when no message in warningMessages has NewID, so an empty collection always
    ''' gives True; only IDs are compared, so a message with a known ID but different text still
    ''' gives False.
    ''' </summary>
    Friend Shared Function isOkAddMessage(ByVal NewID As Integer, ByVal warningMessages As IGWCollection(Of IRCProblemMessage)) As Boolean
        Dim isOK As Boolean = True
        ' The collection enumerates as Object, so each element is converted to IRCProblemMessage
        ' here; an element of another type would throw InvalidCastException.
        For Each warningMessage As IRCProblemMessage In warningMessages
            If warningMessage.ID = NewID Then
                isOK = False
                ' The first match settles the answer, so the rest of the list is skipped.
                Exit For
            End If
        Next
        Return isOK
    End Function

    ''' <summary>
    ''' Returns an empty string for zero or negative counts. Example: 2 with bribeLioShearPanel
    ''' gives "(2) bribeLio® Shear Panel(s)". A method with no Case, such as None, gives only the
    ''' "(n) " prefix.
    ''' </summary>
    Friend Shared Function getAlternatePanelLable(ByVal alterBracing As BracingMethods, ByVal numberOfPanels As Integer) As String
        Dim tempString As String = ""
        If numberOfPanels > 0 Then
            ' Example: 1 with IRCAlternateBraceWallPanels gives "(1) IRC Alternate Braced Wall
            ' Panel", with no plural suffix.
            tempString = "(" & numberOfPanels.ToString & ") "
            Select Case alterBracing
                Case BracingMethods.bribeLioShearBrace
                    ' ChrW(174) inserts the ® sign seen in the summary example.
                    tempString = tempString & "bribeLio" & ChrW(174) & " Shear Brace"
                Case BracingMethods.bribeLioShearPanel
                    tempString = tempString & "bribeLio" & ChrW(174) & " Shear Panel"
                Case BracingMethods.IRCAlternateBraceWallPanels
                    tempString = tempString & "IRC Alternate Braced Wall Panel"
            End Select
            ' The plural marker is added for any count of 2 or more, even for a method with no
            ' Case, so None with 3 gives "(3) (s)".
            If numberOfPanels > 1 Then
                tempString = tempString & "(s)"
            End If
        End If
        Return tempString
    End Function
End Class

''' <summary>
''' Values start at 1, so a variable left at its default of 0 matches none of these names; None is
''' an explicit member with value 4, and getAlternatePanelLable has no Case for it.
''' </summary>
Public Enum BracingMethods As Integer
    bribeLioShearPanel = 1
    bribeLioShearBrace = 2
    IRCAlternateBraceWallPanels = 3
    None = 4
End Enum

''' <summary>
''' Story conditions are numbered 1 to 7; as with BracingMethods, 0 is not a member.
''' </summary>
Public Enum Condition2003 As Integer
    OneStory = 1
    TopOfTwoStory = 2
    TopOfThreeStory = 3
    FirstStoryOfTwoStory = 4
    SecondStoryOfThreeStory = 5
    FirstStoryOfThreeStory = 6
    CrippleWalls = 7
End Enum

''' <summary>
''' A calculation takes all of its inputs as values and returns an IWallLineSolution; openingWidth
''' and distanceToOpening are arrays passed alongside numberOfOpenings, and startLoc is Single while
''' endLoc is Double.
''' </summary>
Public Interface ICalculator
    Function Calculation(ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, ByVal selectedStoryCondition As Condition2003, ByVal selectedAlternateBracing As BracingMethods, ByVal selectedWallLocation As WallLocation, ByVal totalWallLength As Double, ByVal wallHeight As Double, ByVal maxOpeningHeight As Double, ByVal brickVeneerOption As Boolean, ByVal continuouslySheathed As Boolean, ByVal wallLineMeasurement As WallLineDimensions, ByVal openingWidth() As Single, ByVal distanceToOpening() As Single, ByVal numberOfOpenings As Integer, ByVal startLoc As Single, ByVal endLoc As Double) As IWallLineSolution
End Interface

''' <summary>
''' Minimal list contract that extends only the non-generic IEnumerable, so For Each over it yields
''' Object and each element must be cast, as isOkAddMessage does; Count is a function, not a
''' property.
''' </summary>
Public Interface IGWCollection(Of T)
    Inherits System.Collections.IEnumerable
    Sub Add(ByVal item As T)
    Sub Clear()
    Function Count() As Integer
    Default Property Item(ByVal index As Integer) As T
    Sub Remove(ByVal item As T)
    Sub RemoveAt(ByVal index As Integer)
End Interface

''' <summary>
''' RequiredLength and CalculatedPercentRequired are Double while ProvidedLength and
''' CalculatedPercentProvided are Single, so comparing required with provided widens the Single
''' side; WarningMessages holds IRCProblemMessage objects as data rather than throwing them.
''' </summary>
Public Interface IIRCWallBracingOutput
    Property isAlternatePanelOnlyConfig() As Boolean
    Property UnbracedWalls() As IGWCollection(Of ISegment)
    Property WarningMessages() As IGWCollection(Of IRCProblemMessage)
    ReadOnly Property CalculationDescription() As String
    Property SolutionFound() As Boolean
    Property MethodLabel() As String
    Property MethodDescLabel() As String
    Property MethodEnum() As TypeOfBraceMethod
    Property RequiredLength() As Double
    Property ProvidedLength() As Single
    Property CalculatedPercentRequired() As Double
    Property CalculatedPercentProvided() As Single
    Property MethodPercentRequiredTableValueUsed() As Double
    Property StandardIRCBracingPanels() As IRCStandardBracingPanels
    Property AlternateWallBracingPanels() As AlternateBracingPanels
End Interface

Public Interface IWallLineSolution
    Property OpeningSegments() As Segments
    Property IRCWallBracingOutputs() As IGWCollection(Of IIRCWallBracingOutput)
End Interface

Public Interface IAlternateBracingPanel
    Inherits ISegment
    Property BracingMethod() As BracingMethods
    ReadOnly Property ProductLabel() As String
End Interface

Public Interface IIRCStandardBracingPanel
    Inherits ISegment
    Property MethodLabel() As String
End Interface

''' <summary>
''' The ByRef parameters methodWallSegments, warningMessages and tempWallBracingOutput let an
''' implementation replace the caller's objects, not just change them; totalWallLength is Single
''' here but Double in ICalculator.Calculation.
''' </summary>
Public Interface IMethodAnalyzer
    Function AnalyzeMethod(ByVal methodIndex As Integer, ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, ByVal selectedWallLocation As WallLocation, ByVal selectedStoryCondition As Condition2003, ByVal selectedAlternateBracing As BracingMethods, ByVal continuouslySheathed As Boolean, ByVal brickVeneerOption As Boolean, ByVal totalWallLength As Single, ByVal wallHeight As Double, ByVal numberOfOpenings As Integer, ByVal inputOpeningSegments As Segments, ByVal minimumLengthIRCPanel As Single, ByVal AlternatePanelLength As Integer, ByVal requiredLength As Double, ByRef methodWallSegments As WallSegments, ByRef warningMessages As IGWCollection(Of IRCProblemMessage), ByRef tempWallBracingOutput As IIRCWallBracingOutput, ByVal startLoc As Single, ByVal endLoc As Single) As Single
End Interface

''' <summary>
''' The Set*Message members report their result through tempWallBracingOutput, passed ByRef, rather
''' than through a return value.
''' </summary>
Public Interface IMethodAnalyzerUtilities
    Function GetInteriorMaxiDistance() As Single
    Function GetMaximumEndDistanceAllowed(ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, ByVal selectedWallLocation As WallLocation, ByVal methodIndex As Integer) As Integer
    Sub SetIRCAlterBracedWallBothSidesMessage(ByVal selectedAlternateBracing As BracingMethods, ByVal selectedStoryCondition As Condition2003, ByRef tempWallBracingOutput As IIRCWallBracingOutput)
    Sub SetRequiredCornerPanelsMessage(ByVal methodIndex As Integer, ByVal continuouslySheathed As Boolean, ByVal selectedAlternateBracingMethod As BracingMethods, ByRef tempWallBracingOutput As IIRCWallBracingOutput)
    Sub SetShearPanelStackMessage(ByVal selectedAlternateBracing As BracingMethods, ByVal selectedStoryCondition As Condition2003, ByRef tempWallBracingOutput As IIRCWallBracingOutput)
    Sub SetTieDownMessageForMethod(ByVal selectedSeismicDesign As SeismicDesignCateogryAndWindSpeed, ByVal selectedWallLocation As WallLocation, ByVal methodIndex As Integer, ByVal totalWallLength As Single, ByVal ContinuouslySheathed As Boolean, ByVal selectedAlternateBracing As BracingMethods, ByRef tempWallBracingOutput As IIRCWallBracingOutput, ByRef WallSegments As WallSegments)
    Sub SetMethodOneOptimizationMessage(ByVal methodIndex As Integer, ByRef wallSegments As WallSegments, ByRef tempWallBracingOutput As IIRCWallBracingOutput)
    Function getIRCStandardProvidedLengthRatio(ByVal selectedWallLocation As WallLocation, ByVal methodIndex As Integer) As Single
End Interface

''' <summary>
''' Sub-segment of an IOptimumWallSegment; OptimumWallSegments uses IRCStandardPanelApplied together
''' with SubSegmentType to tell an applied IRC standard panel from an applied remainder.
''' </summary>
Public Interface IOptimumSegment
    Inherits ISegment
    Property InputWallSegmentIndex() As Integer
    Property SequentialIndex() As Integer
    Property SubSegmentType() As TypeOfSubSegment
    Property IRCStandardPanelApplied() As Boolean
    Property AlternatebracingPanels() As AlternateBracingPanels
    Property AlternatePanelApplied() As Boolean
    Property AlternatePanelLength() As Integer
    Property AlternateBracingMethod() As BracingMethods
    Property AlternateMust() As Boolean
    Property DistanceToMemberLeftEnd() As Single
    Property DistanceToMemberRightEnd() As Single
    Property DistanceToSegmentLeftEnd() As Single
    Property DistanceToSegmentRightEnd() As Single
End Interface

''' <summary>
''' OptimumWallSegments depends on these members: its Fillin passes use the Get*Panel functions and
''' treat Nothing as no candidate, and ProvidedLength calls UpdateWallLine before reading
''' GetBracedProvidedLength.
''' </summary>
Public Interface IOptimumWallSegment
    Inherits IWallSegment
    Property SubSegments() As OptimumSegments
    Function GetBracedProvidedLength() As Single
    Function GetBracedPhysicalLength() As Single
    Function GetUnbracedPhysicalLength() As Single
    Function GetEndPanelRight() As IOptimumSegment
    Function GetEndPanelLeft() As IOptimumSegment
    Function GetAdjacentPanelRight() As IOptimumSegment
    Function GetAdjacentPanelLeft() As IOptimumSegment
    Function GetSurroundingPanelRight() As IOptimumSegment
    Function GetSurroundingPanelLeft() As IOptimumSegment
    Sub ReGroupIRCSubSegments(ByVal IRCProvidedLengthRatio As Single)
    Sub CompleteFillIRCPanel()
    Sub UpdateWallLine(ByVal IRCProvidedLengthRatio As Single)
    Sub UpdateWallLineRemoveBracing(ByVal IRCProvidedLengthRatio As Single)
End Interface

Public Interface ISegment
    Property StartX() As Single
    Property EndX() As Single
    Function CenterX() As Single
    Function Length() As Single
End Interface

Public Interface IWallSegment
    Inherits ISegment
    Property WallSegmentType() As TypeOfWallSegment
    Property StandardIRCBracingPanels() As IRCStandardBracingPanels
    Property AlternateBracingPanels() As AlternateBracingPanels
    Property UnbracedWalls() As IGWCollection(Of ISegment)
    Property AlternatePanelLength() As Integer
    Property AlternatePanelApplied() As Boolean
    Property IRCBracingPanelApplied() As Boolean
    Property AlternateBracingMethod() As BracingMethods
    Property BracingPanelStartSide() As PanelStartSide
    Function BracingPanelCenterToRightSegmentEnd(ByVal minimumLengthIRCPanel As Single, ByVal AlternatePanelLength As Integer) As Single
    Function BracingPanelCenterToLeftSegmentEnd(ByVal minimumLengthIRCPanel As Single, ByVal AlternatePanelLength As Integer) As Single
End Interface

''' <summary>
''' The only Friend enum in this file, and the only one whose values start at 0.
''' </summary>
Friend Enum LevelAbove As Integer
    ZeroLevel = 0
    OneLevel = 1
    TwoLevels = 2
    NotApply = 3
End Enum
