' Enumerations for beam plan work: how two members meet, what a drawn segment represents, and
' which property a modify command targets.
Imports vallavan.Shop_Thep_Dam

Namespace Mat_Bang_Dam
Public Enum IntersectType
    ''' <summary>
    ''' Unknown = 0, so an unset intersection stays Unknown until classified.
    ''' </summary>
    Unknown = 0
    DamTrenCot = 1
    DamvsDam = 2
    PhuvsChinh = 3
    PhuvsPhu = 4
End Enum

Public Enum ItemSegmentType
    Wall = 0
    Door = 1
    Window = 2
    Column = 3
    Floor = 4
    Ceiling = 5
    OutsideWall = 6
    Layer = 7
    Beam = 8
    Melronia = 9
    Hole = 10
    Elevator = 11
    SanBT = 12
    ''' <summary>
    ''' Other sits before Pan, which was added later at 14.
    ''' </summary>
    Other = 13
    ''' <summary>
    ''' Panels (Panel_in_place's cmdPIC groups its panel outlines under it).
    ''' </summary>
    Pan = 14
End Enum

Public Enum RMC_TYPE
    ''' <summary>
    ''' Xdata = 6 is the last property selector.
    ''' </summary>
    Name = 0
    Section = 1
    Reverse = 2
    Width = 3
    Curb = 4
    Chamfer = 5
    Xdata = 6
End Enum
End Namespace
