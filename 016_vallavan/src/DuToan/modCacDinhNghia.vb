' Estimating enums: norm category, and which data file kinds to load.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace DuToan
Public Enum LoaiDinhMuc
    VL = 0
    NC = 1
    M = 2
End Enum

Public Enum LoaiFile
    GiaThangMau = 0
    DinhMuc = 1
    KhoiLuongMau = 2
    ''' <summary>
    ''' All = 3 comes after the three single kinds.
    ''' </summary>
    All = 3
End Enum
End Namespace
