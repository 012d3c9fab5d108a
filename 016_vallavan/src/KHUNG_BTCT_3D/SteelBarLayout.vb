Namespace KHUNG_BTCT_3D
''' <summary>
''' Numbering starts at 1, so an unassigned value (0) matches no member.
''' </summary>
Public Enum SteelBarLayout
    Deu = 1
    TapCx = 2
    TapCy = 3
End Enum
End Namespace
