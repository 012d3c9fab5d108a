' Holds one column's settings as mutable Integer and Boolean properties with no logic; every
' property has a preset default, so a new instance is already filled (Cx and Cy 300, X and Y 0).
Namespace KHUNG_BTCT_3D
Public Class ColumnData
    Public Property Shape As Integer = 1
    Public Property Cx As Integer = 300
    Public Property Cy As Integer = 300
    Public Property X As Integer = 0
    Public Property Y As Integer = 0
    Public Property Ncx As Integer = 2
    Public Property Ncy As Integer = 2
    Public Property IsSingle As Boolean = True
    Public Property F1 As Integer = 22
    Public Property Sh1 As Integer = 9
    Public Property F2 As Integer = 22
    Public Property Sh2 As Integer = 9
    Public Property F3 As Integer = 6
    Public Property A3 As Integer = 400
    Public Property Sh3 As Integer = 10
End Class
End Namespace
