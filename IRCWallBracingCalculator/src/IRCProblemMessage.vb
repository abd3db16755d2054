''' <summary>
'''Class IRCProblemMessage    --    Used to figure out the standardized warning messages
''' </summary>
''' <remarks>
''' 
''' Created:         04/08/2010     V 1.0.0
''' </remarks>
Public Class IRCProblemMessage
    Inherits Exception

#Region "Global Constants"
    '-- GVC and CommonObjects --
    Friend Const OpeningHeightExceedWallHeight As String = "Maximum Opening Height exceeds the Wall Height.  Check dimensions."
    ''' <summary>
    ''' Thrown by Validation.ValidateWallLineLength with ID 6 when the sum of the wall line segments
    ''' exceeds the total wall length.
    ''' </summary>
    Friend Const WallLineDimensionsExceedTotalLength As String = "Wall Line Dimensions exceed Total Wall Length.  Check Wall Line Dimensions, Opening Widths and Distances as well as Total Wall Length for errors."
    ''' <summary>
    ''' Thrown by Validation.ValidateWallHeight with ID 9; the numeric limit it checks is
    ''' MAXIMUM_WALL_HEIGHT_ALLOWED.
    ''' </summary>
    Friend Const WallHeightExceedsMaximumAllowable As String = "Maximum allowable wall height is 12 ft for prescriptive wall bracing."

    ''' <summary>
    ''' Thrown with ID 7 by Validation.ValidateOverLapping when a center-measured segment length is
    ''' negative.
    ''' </summary>
    Friend Const OverLapping As String = "Openings are overlapping each other.  Check opening dimensions for errors.  Make sure they are entered correctly."
    ''' <summary>
    ''' Validation.NoSolution throws ID 20 with whatever text its caller passes, so this text is one
    ''' possible argument rather than a fixed pairing.
    ''' </summary>
    Friend Const NoSolution As String = "The wall layout provided is insufficient to meet IRC braced wall line requirements for the conditions specified. It is possible that revising the geometry to increase clear distances between openings may result in a passing condition."

    ''' <summary>
    ''' These constants are plain strings with no ID of their own; the ID is whatever is passed to
    ''' the constructor when an IRCProblemMessage is built from one of them.
    ''' </summary>
    Friend Const bribeLioShearPanelNotAvailableWallHeight As String = "bribeLio Shear Panel is not available for wall heights of 11 ft. (bribeLio Shear Braces are available in all wall heights)"
    Friend Const alternateBracingOptionNotAvailableStoryCondition As String = "The Alternate Bracing Option you have selected does not work with the selected condition/story."
    Friend Const alternateBracingOptionNotAvailableWallHeight As String = "The Alternate Bracing Option you have selected does not work with the selected wall height."
    Friend Const alternateBracingOptionNotAvailable As String = "The Alternate Bracing Option selected is not available."

    '-- ConstraintsComputation --
    Friend Const RightBracedWallPanelEndDistance As String = "Panel placement rule for RIGHT end distance is not satisfied. Check the wall line layout and dimensions."
    Friend Const LeftBracedWallPanelEndDistance As String = "Panel placement rule for LEFT end distance is not satisfied. Check the wall line layout and dimensions."
    Friend Const DistanceBetweenBracedWallPanels As String = "Distance between two braced wall panels is greater than 25 feet on-center."

    '-- LargeOpeningComputation --
    Friend Const LargeOpening As String = "The wall layout can not provide sufficient braced wall for a large opening."

    '-- Messages related to the Methods --
    Friend Const TieDownRequiredMethodMessage As String = "An 1800 lb. capacity tie-down device or two (2) - 24"" corner panels are required per IRC specifications."
    ''' <summary>
    ''' Each full message in this group is followed by a shorter *Attach fragment, except
    ''' TieDownRequired_800lbs; of the fragments, only this one begins with a space.
    ''' </summary>
    Friend Const TieDownRequiredAttach As String = " with tie-down or corner panels"
    Friend Const IRCAlterBothSideTheathing As String = "IRC Alternate Braced Wall Panels have sheathing applied to both faces."
    Friend Const IRCAlterBothSideAttach As String = "applied both faces"
    Friend Const RequiredCornerPanels As String = "Requires exterior corner framing per IRC specifications. Requirements differ between 2006 IRC and 2007 Supplement."
    Friend Const RequiredCornerPanelsAttach As String = "corner framing"
    Friend Const ShearBraceStack As String = "bribeLio Shear Brace must stack directly above a first story bribeLio Shear Brace of the same width."
    Friend Const ShearBraceStackAttach As String = "stacked assembly"
    Friend Const TieDownRequired_800lbs As String = "An 800 lb. capacity tie-down device required in lieu of corner return per IRC specifications."
    'These are issues dealing with unability to find a solution.
    Friend Const MethodOneOptimizationMessage As String = "Based on the specific wall line dimensions entered, the software was unable to determine a solution. Please try another bracing method, or refer to IRC requirements for assistance. More information can be found in Wall Bracing Help."

#End Region

    ''' <summary>
    ''' This is the identifier that Utilities.isOkAddMessage compares to keep one message per ID in
    ''' a warning list.
    ''' </summary>
    Private _ID As Integer
    Private _message As String

    ''' <summary>
    ''' Stores the ID and text; the base Exception gets no message, so the Message override below is
    ''' what exposes this text.
    ''' </summary>
    Public Sub New(ByVal ID As Integer, ByVal message As String)
        _ID = ID
        _message = message
    End Sub

    Public ReadOnly Property ID() As Integer
        Get
            Return _ID
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored text, including Nothing if Nothing was passed, in place of the default
    ''' Exception text.
    ''' </summary>
    Public Overrides ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property
End Class
