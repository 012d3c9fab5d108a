Namespace ETABS
''' <summary>
''' Each case name pairs with a factor named by appending "1", for example DL with DL1 and LL1 with
''' LL11. Only DL1, DW1, Gamma_Brick and Q_Trat can be overridden from the settings file.
''' </summary>
Public Class LoadCombinationConfig
    ' --- Tên các trường hợp tải trọng ---
    Public Property DL As String = "DL"
    Public Property SDL As String = "SDL"
    Public Property DW As String = "DW"
    Public Property LL1 As String = "LL1"
    Public Property LL2 As String = "LL2"
    Public Property WXL As String = "WXL"
    Public Property WXR As String = "WXR"
    Public Property WYL As String = "WYL"
    Public Property WYR As String = "WYR"

    ' --- Hệ số (Factors) ---
    Public Property DL1 As Double = 1.1
    Public Property SDL1 As Double = 1.3
    Public Property DW1 As Double = 1.2
    Public Property LL11 As Double = 1.3
    Public Property LL21 As Double = 1.3
    Public Property WXL1 As Double = 2.1
    Public Property WXR1 As Double = 2.1
    Public Property WYL1 As Double = 2.1
    Public Property WYR1 As Double = 2.1

    ' --- Tải trọng tường gạch ---
    Public Property THPrefix As String = "TH"
    Public Property THBName As String = "THB"
    Public Property Gamma_Brick As Double = WallLoadCalculator.GAMMA_DEFAULT ' kN/m3 (Trọng lượng riêng tường gạch xây)
    Public Property Q_Trat As Double = WallLoadCalculator.Q_TRAT_PER_M2       ' kN/m2 (Tải trọng lớp trát)

    Public Property CCT As Double = 1.0
End Class
End Namespace
