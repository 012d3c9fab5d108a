' Panel arrangement styles, with OldSingle = 4 last.
Namespace Panel_in_place
Public Enum ArrangeStyle
    [Single] = 0
    Sole = 1
    [Double] = 2
    DSole = 3
    OldSingle = 4
End Enum
End Namespace
