' Column command modes, elevation display styles and splice positions for column bars.
Namespace Ve_Cot
Public Enum ColumnAddType
    Add = 0
    Edit = 1
    Copy = 2
End Enum

Public Enum TheHienMatDung
    ThongThuong = 1
    NhaDan = 2
    ''' <summary>
    ''' CombineBoth equals ThongThuong Or NhaDan numerically (1 Or 2).
    ''' </summary>
    CombineBoth = 3
End Enum

Public Enum ViTriNoiThep
    GiuaCot = 1
    ChanCot = 2
End Enum
End Namespace
