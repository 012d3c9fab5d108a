''' <summary>
''' Holds values only, as auto-implemented properties with no logic; a new instance starts with
''' TenCK as Nothing, every Double at 0 and every Boolean at False.
''' </summary>
Public Class DamMatCat
    Public Property TenCK As String
    Public Property SoLuongCK As Double
    Public Property L As Double
    Public Property H As Double
    Public Property B As Double
    Public Property B1 As Double
    Public Property Hs As Double
    Public Property H1 As Double
    Public Property H2 As Double

    Public Property NorlazoVeThep As Double
    ''' <summary>
    ''' SL and DK come in numbered pairs, 1 through 5, and the setters accept any Double, including
    ''' negative, zero or NaN, without checks.
    ''' </summary>
    Public Property SL1 As Double
    Public Property DK1 As Double
    Public Property SL2 As Double
    Public Property DK2 As Double
    Public Property SL3 As Double
    Public Property DK3 As Double
    Public Property SL4 As Double
    Public Property DK4 As Double
    Public Property DKdai As Double
    Public Property adai As Double

    Public Property SL5 As Double
    Public Property DK5 As Double
    Public Property DKdaiphinh As Double
    Public Property adaiphinh As Double

    Public Property Lneo As Double
    Public Property Lnoi As Double
    Public Property cdmai As Double
    ''' <summary>
    ''' These Boolean flags are independent, so DamCoSan, Dam1San and Dam0San can all be True at
    ''' once.
    ''' </summary>
    Public Property cFA3 As Boolean
    Public Property cFA4 As Boolean
    Public Property cFAphinh As Boolean
    Public Property DamCoSan As Boolean
    Public Property Dam1San As Boolean
    Public Property Dam0San As Boolean
End Class
