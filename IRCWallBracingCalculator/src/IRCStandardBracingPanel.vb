''' <summary>
''' Holds one standard bracing panel. Its span along the wall is kept in an owned Segment, and
''' StartX, EndX, Length and CenterX all pass through to it. A brace method, a tie-down flag and a
''' display label are stored beside it. Objects are created only by getInstance, which returns them
''' as IIRCStandardBracingPanel.
''' </summary>
Public Class IRCStandardBracingPanel
    Implements IIRCStandardBracingPanel

    Private _segment As ISegment = Segment.getInstance
    ''' <summary>
    ''' New panels use Method3 until BracingMethod is set.
    ''' </summary>
    Private _bracingMethod As TypeOfBraceMethod = TypeOfBraceMethod.Method3
    ''' <summary>
    ''' Stays Nothing until MethodLabel is assigned, so readers must allow for a null label.
    ''' </summary>
    Private _methodLabel As String

    Private _needTieDown As Boolean

    Private Sub New()
    End Sub
    Friend Property StartX() As Single Implements IIRCStandardBracingPanel.StartX
        Get
            Return _segment.StartX
        End Get
        Set(ByVal Value As Single)
            _segment.StartX = Value
        End Set
    End Property
    Friend Property EndX() As Single Implements IIRCStandardBracingPanel.EndX
        Get
            Return _segment.EndX
        End Get
        Set(ByVal Value As Single)
            _segment.EndX = Value
        End Set
    End Property

    Friend Function Length() As Single Implements ISegment.Length
        ' Length is EndX minus StartX of the owned segment, so a panel from 6 to 10 reports 4.
        Return _segment.Length()
    End Function

    Friend Function CenterX() As Single Implements ISegment.CenterX
        Return _segment.CenterX
    End Function

    Friend Property BracingMethod() As TypeOfBraceMethod
        Get
            Return _bracingMethod
        End Get
        Set(ByVal Value As TypeOfBraceMethod)
            _bracingMethod = Value
        End Set
    End Property
    'If the Bracing Method is "Type-2" or "Type-3" or "Minimum Panel", this property tells the
    'calculation method whether the panel requires tie-down.

    Friend Property NeedTieDown() As Boolean
        Get
            Return _needTieDown
        End Get
        Set(ByVal Value As Boolean)
            _needTieDown = Value
        End Set
    End Property

    Friend Property MethodLabel() As String Implements IIRCStandardBracingPanel.MethodLabel
        Get
            Return _methodLabel
        End Get
        Set(ByVal Value As String)
            _methodLabel = Value
        End Set
    End Property
    Public Shared Function getInstance() As IIRCStandardBracingPanel
        Return New IRCStandardBracingPanel
    End Function
End Class
