''' <summary>
''' Plain data holder: read/write auto-properties for one text value, eighteen Double values and
''' three independent Boolean flags, with no validation or logic, so any combination of flags,
''' including several True, can be stored.
''' </summary>
Public Class DamNhieuToaDo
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
    Public Property Dam1Nhip As Boolean
    Public Property Dam2Nhip As Boolean
    Public Property Dam3Nhip As Boolean
End Class
