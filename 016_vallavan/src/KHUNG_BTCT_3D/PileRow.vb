' Plain record of three integers, Stt, X and Y, without initializers, so each starts at zero.
Namespace KHUNG_BTCT_3D
Public Class PileRow
    Public Property Stt As Integer
    Public Property X As Integer
    Public Property Y As Integer
End Class
End Namespace
