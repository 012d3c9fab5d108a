' Enumerations for 3D solid shapes and a three-way MB/MD/MC selector.
Namespace HinhKhoi3d
Public Enum Khoi3dType
    ''' <summary>
    ''' KhongXacDinh = 0 is also an unset variable's default value.
    ''' </summary>
    KhongXacDinh = 0
    HinhTru = 1
    HinhHop = 2
    HinhChop = 3
    HinhNon = 4
    HinhCau = 5
    HinhTruTron = 6
    HinhHopChuNhat = 7
    Hinh5Canh = 8
    Hinh6Canh = 9
    HinhMong = 10
    HinhMongDon = 11
End Enum

Public Enum MBMDMC
    MB = 0
    MD = 1
    MC = 2
End Enum
End Namespace
