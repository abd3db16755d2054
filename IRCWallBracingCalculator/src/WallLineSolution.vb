''' <summary>
''' Groups the results for a wall line: the opening segments along it and a collection of
''' IIRCWallBracingOutput results. Both are created empty with the object and can be replaced
''' through Friend setters.
''' </summary>
Public Class WallLineSolution
    Implements IWallLineSolution

    Private _OpeningSegments As Segments = Segments.GetInstance
    Private _IRCWallBracingOutputs As IGWCollection(Of IIRCWallBracingOutput)

    Private Sub New()
        ' The outputs collection is exposed only as IGWCollection, so results are added and read
        ' through that interface.
        _IRCWallBracingOutputs = GWCollection(Of IIRCWallBracingOutput).GetInstance
    End Sub

    Public Shared Function getInstance() As WallLineSolution
        Return New WallLineSolution
    End Function
    Friend Property IRCWallBracingOutputs() As IGWCollection(Of IIRCWallBracingOutput) Implements IWallLineSolution.IRCWallBracingOutputs
        Get
            Return _IRCWallBracingOutputs
        End Get
        Set(ByVal Value As IGWCollection(Of IIRCWallBracingOutput))
            _IRCWallBracingOutputs = Value
        End Set
    End Property

    Friend Property OpeningSegments() As Segments Implements IWallLineSolution.OpeningSegments
        Get
            Return _OpeningSegments
        End Get

        Set(ByVal value As Segments)
            _OpeningSegments = value
        End Set
    End Property

End Class
