' Tags a frame member as a beam (0) or column (1).
Imports Autodesk.AutoCAD.Geometry

Namespace KHUNG_BTCT_3D
Public Enum MemberType
    Beam = 0
    Column = 1
End Enum
End Namespace
