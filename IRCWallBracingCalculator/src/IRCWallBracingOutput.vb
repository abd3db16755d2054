' Holds the results of a bracing calculation. These are the method used and its labels, the
' required and provided lengths and percentages, and whether a solution was found. It also keeps
' the standard and alternate panels placed, the wall stretches left unbraced and any warning
' messages. Values are filled in through Friend setters inside the assembly and read through
' IIRCWallBracingOutput, which getinstance returns. The collections are created empty with each
' object, so they can be filled without setup. CalculationDescription is rebuilt by getDescription
' on each read.
Partial Public Class IRCWallBracingOutput
    Implements IIRCWallBracingOutput


    Private _MethodLabel As String 'Label used to describe method used. (ex: "Method 3" or SB1C15x10, etc... )

    Private _MethodDescLabel As String 'Describes what type of method or panel is used. (ex: "IRC-Standard Brace" or "ISB", etc... )


    Private _MethodEnum As TypeOfBraceMethod

    ''' <summary>
    ''' Required length is a Double and provided length a Single, so comparing the two widens the
    ''' provided value to Double.
    ''' </summary>
    Private _RequiredLength As Double
    Private _ProvidedLength As Single

    Private _Solution As Boolean

    Private _isAlternatePanelOnlyConfig As Boolean


    Private _CalculatedPercentRequired As Double
    Private _CalculatedPercentProvided As Single
    ''' <summary>
    ''' Kept apart from CalculatedPercentRequired, so one output can carry both the computed
    ''' percentage and the table value stored with it.
    ''' </summary>
    Private _MethodPercentRequiredTableValueUsed As Double

    ''' <summary>
    ''' Each output starts with its own empty collections, so the getters return usable objects
    ''' unless a setter assigns Nothing.
    ''' </summary>
    Private _IRCStandardbracingPanels As IRCStandardBracingPanels = IRCStandardBracingPanels.getInstance
    Private _AlternatebracingPanels As AlternateBracingPanels = AlternateBracingPanels.getInstance
    Private _UnbracedWalls As IGWCollection(Of ISegment) = GWCollection(Of ISegment).GetInstance()

    Private _WarningMessages As IGWCollection(Of IRCProblemMessage) = GWCollection(Of IRCProblemMessage).GetInstance()

    ''' <summary>
    ''' Private, so instances come only from getinstance, typed as IIRCWallBracingOutput.
    ''' </summary>
    Private Sub New()
    End Sub
    Public Shared Function getinstance() As IIRCWallBracingOutput
        Return New IRCWallBracingOutput()

    End Function
    Friend Property SolutionFound() As Boolean Implements IIRCWallBracingOutput.SolutionFound
        Get
            Return _Solution
        End Get
        Set(ByVal Value As Boolean)
            _Solution = Value
        End Set
    End Property
    ''' <summary>
    ''' Private but bound to the interface, so this flag can be read or set only through
    ''' IIRCWallBracingOutput.
    ''' </summary>
    Private Property isAlternatePanelOnlyConfig() As Boolean Implements IIRCWallBracingOutput.isAlternatePanelOnlyConfig
        Get
            Return _isAlternatePanelOnlyConfig
        End Get
        Set(ByVal Value As Boolean)
            _isAlternatePanelOnlyConfig = Value
        End Set
    End Property

    Friend Property CalculatedPercentRequired() As Double Implements IIRCWallBracingOutput.CalculatedPercentRequired
        Get
            Return _CalculatedPercentRequired
        End Get
        Set(ByVal Value As Double)
            _CalculatedPercentRequired = Value
        End Set
    End Property
    Friend Property CalculatedPercentProvided() As Single Implements IIRCWallBracingOutput.CalculatedPercentProvided
        Get
            Return _CalculatedPercentProvided
        End Get
        Set(ByVal Value As Single)
            _CalculatedPercentProvided = Value
        End Set
    End Property
    Friend Property MethodPercentRequiredTableValueUsed() As Double Implements IIRCWallBracingOutput.MethodPercentRequiredTableValueUsed
        Get
            Return _MethodPercentRequiredTableValueUsed
        End Get
        Set(ByVal Value As Double)
            _MethodPercentRequiredTableValueUsed = Value
        End Set
    End Property
    Friend Property MethodDescLabel() As String Implements IIRCWallBracingOutput.MethodDescLabel
        Get
            Return _MethodDescLabel
        End Get
        Set(ByVal Value As String)
            _MethodDescLabel = Value
        End Set
    End Property
    Friend Property MethodLabel() As String Implements IIRCWallBracingOutput.MethodLabel
        Get
            Return _MethodLabel
        End Get
        Set(ByVal Value As String)
            _MethodLabel = Value
        End Set
    End Property
    Friend Property MethodEnum() As TypeOfBraceMethod Implements IIRCWallBracingOutput.MethodEnum
        Get
            Return _MethodEnum
        End Get
        Set(ByVal Value As TypeOfBraceMethod)
            _MethodEnum = Value
        End Set
    End Property
    Friend Property RequiredLength() As Double Implements IIRCWallBracingOutput.RequiredLength
        Get
            Return _RequiredLength
        End Get
        Set(ByVal Value As Double)
            _RequiredLength = Value
        End Set
    End Property
    Friend Property ProvidedLength() As Single Implements IIRCWallBracingOutput.ProvidedLength
        Get
            Return _ProvidedLength
        End Get
        Set(ByVal Value As Single)
            _ProvidedLength = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the collection object it is given rather than a copy, so later changes the
    ''' caller makes to it show up here.
    ''' </summary>
    Friend Property StandardIRCBracingPanels() As IRCStandardBracingPanels Implements IIRCWallBracingOutput.StandardIRCBracingPanels
        Get
            Return _IRCStandardbracingPanels
        End Get
        Set(ByVal Value As IRCStandardBracingPanels)
            _IRCStandardbracingPanels = Value
        End Set
    End Property

    Friend Property AlternateWallBracingPanels() As AlternateBracingPanels Implements IIRCWallBracingOutput.AlternateWallBracingPanels
        Get
            Return _AlternatebracingPanels
        End Get
        Set(ByVal Value As AlternateBracingPanels)
            _AlternatebracingPanels = Value
        End Set
    End Property

    ''' <summary>
    ''' WarningMessages and UnbracedWalls have Public setters, unlike the other setters here, which
    ''' are Friend or Private. Code outside the assembly can therefore replace these two
    ''' collections.
    ''' </summary>
    Public Property WarningMessages() As IGWCollection(Of IRCProblemMessage) Implements IIRCWallBracingOutput.WarningMessages
        Get
            Return _WarningMessages
        End Get
        Set(ByVal Value As IGWCollection(Of IRCProblemMessage))
            _WarningMessages = Value
        End Set
    End Property
    ''' <summary>
    ''' Rebuilt through getDescription on every read, so it follows the current field values and
    ''' nothing is cached.
    ''' </summary>
    Public ReadOnly Property CalculationDescription() As String Implements IIRCWallBracingOutput.CalculationDescription
        Get
            Return getDescription()
        End Get
    End Property

    Public Property UnbracedWalls() As IGWCollection(Of ISegment) Implements IIRCWallBracingOutput.UnbracedWalls
        Get
            Return _UnbracedWalls
        End Get
        Set(ByVal Value As IGWCollection(Of ISegment))
            _UnbracedWalls = Value
        End Set
    End Property

End Class
