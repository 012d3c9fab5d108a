' Two enumerations for the 3D water tank: slab kind (base or lid) and wall axis.
Imports Autodesk.AutoCAD.Geometry

Namespace BE_NUOC_3D
Public Enum SlabBeType
    Base = 0
    Lid = 1
End Enum

Public Enum WallDirection
    WallX = 0
    WallY = 1
End Enum
End Namespace
