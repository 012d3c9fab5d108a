''' <summary>
''' Holds one record of 19 auto-implemented properties with no logic or validation: four Strings and
''' fifteen Doubles, including type-like fields such as LoaiThep and LoaiDai; unset Strings stay
''' Nothing and unset Doubles stay 0.
''' </summary>
Public Class cls_ChenThepInfo
    Public Property TenCK As String
    Public Property KHThep As String
    Public Property KHDai As String
    Public Property SLCK As Double
    Public Property H As Double
    Public Property LoaiThep As Double
    Public Property DK As Double
    Public Property SL_A As Double
    Public Property SLX As Double
    Public Property SLY As Double
    Public Property A As Double
    Public Property SoLe As Double
    Public Property CoDai As Double
    Public Property LoaiDai As Double
    Public Property DK_Dai As Double
    Public Property a_Dai As String
    Public Property bv As Double
    Public Property MocThep As Double
    Public Property ChonBT_Thep As Double
End Class
