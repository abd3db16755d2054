''' <summary>
''' Members count up from 1, so Right is 2 and Both is 3, and a zero value matches no named member.
''' </summary>
Public Enum PanelStartSide
    Left = 1
    Right
    Both
End Enum
Public Enum SeismicDesignCateogryAndWindSpeed
    AandBorWind100mph = 1
    CorWind110mph
    D0orWind110mph
    D1orWind110mph
    D2orWind110mph
End Enum
Public Enum WallLineDimensions
    Running = 1
    Center
End Enum
Public Enum WallLocation
    Exterior = 1
    Interior
End Enum
''' <summary>
''' Unlike the other enums here, numbering starts at 0, so Method1 is 0 and Method8 is 7.
''' </summary>
Public Enum TypeOfBraceMethod
    Method1 = 0
    Method2
    Method3
    Method4
    Method5
    Method6
    Method7
    Method8
End Enum

#Region "Table 9 enums"
Public Enum TypeOfWallSegment
    IRCStandard = 1
    AlternatePanel
    UnUseable
    Opening
End Enum
''' <summary>
''' IRCStandard and AlternatePanel have the same values as in TypeOfWallSegment, but unUseable is 5
''' and Opening is 6 here, while UnUseable and Opening are 3 and 4 there.
''' </summary>
Public Enum TypeOfSubSegment
    IRCStandard = 1
    AlternatePanel
    IRCRemainder
    AlternateRemainder
    unUseable
    Opening
End Enum
#End Region
