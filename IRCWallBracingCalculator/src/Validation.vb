''' <summary>
''' Input checks for the wall bracing calculation; each one reports failure by throwing an
''' IRCProblemMessage that carries a fixed numeric ID and message text. LargeOpening and NoSolution
''' throw unconditionally, while the Validate methods return normally when their check passes.
''' </summary>
Public Class Validation
    Public Const MAXIMUM_WALL_HEIGHT_ALLOWED As Integer = 144

    Private Shared Sub ThrowProblemMessage(ByVal messageID As Integer, ByVal messageText As String)
        Throw New IRCProblemMessage(messageID, messageText)
    End Sub

    Friend Shared Sub ValidateOverLapping(ByVal wallLineMeasurement As WallLineDimensions, ByVal numberOfOpenings As Integer, ByVal WallSegmentLength() As Single)
        If wallLineMeasurement = WallLineDimensions.Center Then
            ' WallSegmentLength must hold numberOfOpenings + 1 entries; only Center measurement is
            ' checked.
            For i As Integer = 0 To numberOfOpenings
                If WallSegmentLength(i) < 0 Then ThrowProblemMessage(7, IRCProblemMessage.OverLapping)
            Next
        End If
    End Sub

    Friend Shared Sub LargeOpening()
        ThrowProblemMessage(30, IRCProblemMessage.LargeOpening)
    End Sub

    Friend Shared Sub NoSolution(ByVal messageText As String)
        ThrowProblemMessage(20, messageText)
    End Sub

    Friend Shared Sub ValidateMaximumOpeningHeight(ByVal WallHeight As Double, ByVal OpeningHeight As Double)
        If OpeningHeight > WallHeight Then ThrowProblemMessage(4, IRCProblemMessage.OpeningHeightExceedWallHeight)
    End Sub

    Friend Shared Sub ValidateWallHeight(ByVal WallHeight As Double)
        ' The comparison is strict, so a height of exactly 144 passes.
        If WallHeight > MAXIMUM_WALL_HEIGHT_ALLOWED Then ThrowProblemMessage(9, IRCProblemMessage.WallHeightExceedsMaximumAllowable)
    End Sub

    Friend Shared Sub ValidateWallLineLength(ByVal sumOfWallLineSegments As Single, ByVal totalWallLength As Single)
        If sumOfWallLineSegments > totalWallLength Then ThrowProblemMessage(6, IRCProblemMessage.WallLineDimensionsExceedTotalLength)
    End Sub

End Class
