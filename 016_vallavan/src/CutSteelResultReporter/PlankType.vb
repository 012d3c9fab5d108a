' Four plank categories for cut-steel reporting, numbered 0 to 3.
Namespace CutSteelResultReporter
Public Enum PlankType
    W = 0
    LK = 1
    Normal = 2
    F = 3
End Enum
End Namespace
