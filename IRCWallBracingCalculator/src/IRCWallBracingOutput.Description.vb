Partial Public Class IRCWallBracingOutput

    ''' <summary>
    ''' The method's short text, then what its warnings attach and the alternate panels, e.g.
    ''' "Method 3 with tie-down or corner panels and (2) bribeLio® Shear Brace(s)". An alternate
    ''' panel only layout is described by its panels alone.
    ''' </summary>
    Private Function getDescription() As String
        Dim description As String = ""
        If Not _isAlternatePanelOnlyConfig Then
            description = _MethodDescLabel
        End If
        Dim alternateAttach As String = ""
        For Each warningMessage As IRCProblemMessage In _WarningMessages
            Select Case warningMessage.ID
                Case 101
                    description = description & IRCProblemMessage.TieDownRequiredAttach
                Case 103
                    description = description & ", " & IRCProblemMessage.RequiredCornerPanelsAttach
                Case 102
                    alternateAttach = alternateAttach & " " & IRCProblemMessage.IRCAlterBothSideAttach
                Case 104
                    alternateAttach = alternateAttach & " " & IRCProblemMessage.ShearBraceStackAttach
            End Select
        Next
        If _AlternatebracingPanels.count() > 0 Then
            Dim alternateLabel As String = Utilities.getAlternatePanelLable(_AlternatebracingPanels(0).BracingMethod, _AlternatebracingPanels.count()) & alternateAttach
            If description = "" Then
                description = alternateLabel
            Else
                description = description & " and " & alternateLabel
            End If
        End If
        Return description
    End Function

End Class
