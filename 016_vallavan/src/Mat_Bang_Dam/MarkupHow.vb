' Options for drawing markup: how it is drawn and when it clears.
Namespace Mat_Bang_Dam
Public Enum ClearWhen
    AnyCommand = 0
    Regen = 1
    Specify = 2
End Enum

Public Enum MarkupHow
    Rectangle = 0
    Cloud = 1
    RoundRectangle = 2
    Highlight = 3
    Offset = 4
    Leader = 5
    Center = 6
    ''' <summary>
    ''' Unknown is the last value, not the default.
    ''' </summary>
    Unknown = 7
End Enum
End Namespace
