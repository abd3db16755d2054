''' <summary>
''' Represents one alternate bracing panel. Its position along the wall lives in an owned Segment,
''' and StartX, EndX, CenterX and Length all pass through to that Segment. The bracing method, a
''' tie-down flag and a product label are kept here. The wall height passed to the constructor is
''' divided by 12 and rounded once to whole feet, and ProductLabel uses that value with the panel
''' length to build a text label on first read. Instances come only from the two getInstance
''' overloads.
''' </summary>
Public Class AlternateBracingPanel
    Implements IAlternateBracingPanel

#Region "Member Variables"
    ''' <summary>
    ''' Each panel gets its own Segment from the field initializer, so setting StartX or EndX moves
    ''' only this panel.
    ''' </summary>
    Private _segment As ISegment = Segment.getInstance
    Private _wallHeightInFeet As Integer
    ''' <summary>
    ''' Stays None until BracingMethod is set, and with None GetProductLable builds no label.
    ''' </summary>
    Private _bracingMethod As BracingMethods = BracingMethods.None

    Private _needTieDown As Boolean
    Private _productLabel As String = ""
#End Region

#Region "Constructors"
    Private Sub New(ByVal wallHeight As Double)
        ' CInt rounds to the nearest whole number with ties to even: 108 gives 9, 102 (8.5) gives
        ' 8, and 114 (9.5) gives 10.
        _wallHeightInFeet = CInt(wallHeight / 12)
    End Sub
#End Region

    Friend Property StartX() As Single Implements IAlternateBracingPanel.StartX
        Get
            Return _segment.StartX
        End Get
        Set(ByVal Value As Single)
            _segment.StartX = Value
        End Set
    End Property
    Friend Property EndX() As Single Implements IAlternateBracingPanel.EndX
        Get
            Return _segment.EndX
        End Get
        Set(ByVal Value As Single)
            _segment.EndX = Value
        End Set
    End Property

    Friend Function CenterX() As Single Implements ISegment.CenterX
        Return _segment.CenterX
    End Function
    Friend Function Length() As Single Implements ISegment.Length
        Return _segment.Length
    End Function
    Friend Property BracingMethod() As BracingMethods Implements IAlternateBracingPanel.BracingMethod
        Get
            Return _bracingMethod
        End Get
        Set(ByVal Value As BracingMethods)
            _bracingMethod = Value
        End Set
    End Property
    'If the Bracing Method is "-PFH" or "-PF", this property tells the
    'the calculation method whether the panel panel requires tie-down.
    Friend Property NeedTieDown() As Boolean
        Get
            Return _needTieDown
        End Get
        Set(ByVal Value As Boolean)
            _needTieDown = Value
        End Set
    End Property

    Friend ReadOnly Property ProductLabel() As String Implements IAlternateBracingPanel.ProductLabel
        Get
            ' An empty label counts as not yet built, so a panel whose height or method yields no
            ' label reruns GetProductLable on every read; once a label is set it is cached, and
            ' later changes to length or method leave it as it is.
            If _productLabel = "" Then
                GetProductLable()
            End If
            Return _productLabel
        End Get
    End Property

#Region "Public Conversion Methods"
    ''' <summary>
    ''' Writes _productLabel directly. A label is made only for wall heights from 8 to 12 ft and for
    ''' the three methods listed; otherwise it stays empty. A panel 24 long on a 9 ft wall with
    ''' bribeLioShearPanel gives "ISP 24x9".
    ''' </summary>
    Private Function GetProductLable() As String
        Dim tempStr As String = ""
        If _wallHeightInFeet >= 8 AndAlso _wallHeightInFeet <= 12 Then
            If BracingMethod = BracingMethods.bribeLioShearBrace Then
                ' Length is a Single turned to text as it stands, so a panel 24.5 long puts 24.5
                ' in the label; any method not named in these branches leaves the label empty.
                _productLabel = "ISB " & CType(_segment.Length, String) & "x" & CType(_wallHeightInFeet, String)
            ElseIf BracingMethod = BracingMethods.bribeLioShearPanel Then
                _productLabel = "ISP " & CType(_segment.Length, String) & "x" & CType(_wallHeightInFeet, String)
            ElseIf BracingMethod = BracingMethods.IRCAlternateBraceWallPanels Then
                _productLabel = "IRC Alt. " & CType(_segment.Length, String) & "x" & CType(_wallHeightInFeet, String)
            End If
        End If
        Return tempStr
    End Function
#End Region

    Public Overloads Shared Function getInstance() As IAlternateBracingPanel
        ' A height of 0 becomes 0 ft, which is below 8, so a panel made this way never gets a
        ' product label.
        Return New AlternateBracingPanel(0)
    End Function

    Public Overloads Shared Function getInstance(ByVal wallHeight As Double) As IAlternateBracingPanel
        Return New AlternateBracingPanel(wallHeight)
    End Function
End Class
