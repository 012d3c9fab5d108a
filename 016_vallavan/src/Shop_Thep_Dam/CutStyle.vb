' Rebar cut-length strategies; None = 0 is also the default value.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Namespace Shop_Thep_Dam
Public Enum CutStyle
    None = 0
    TanDung = 1
    Module39 = 2
    Module585 = 3
    Module195 = 4
    Module2925 = 5
End Enum
End Namespace
