''' <summary>
''' Holds the input values describing one beam member: name, quantity, section dimensions, cover,
''' two bar groups given as count and diameter, stirrup diameter and spacing, anchorage and lap
''' lengths, and a direction flag.
''' </summary>
Public Class DamCong
    Public Property TenCK As String
    Public Property SoLuongCK As Double
    Public Property H As Double
    Public Property B As Double
    Public Property Hs As Double
    Public Property H1 As Double
    Public Property H2 As Double
    Public Property Bc As Double
    Public Property NorlazoVeThep As Double
    Public Property SL1 As Double
    Public Property DK1 As Double
    Public Property SL2 As Double
    Public Property DK2 As Double
    Public Property DKdai As Double
    Public Property adai As Double
    Public Property Lneo As Double
    Public Property Lnoi As Double
    Public Property CVeChieuDuong As Boolean

End Class
