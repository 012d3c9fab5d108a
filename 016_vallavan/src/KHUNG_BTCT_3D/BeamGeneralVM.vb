' Holds a beam's general settings, with empty strings, Quantity 1, EL 0, and AxisLabelEnable and
' FullBeam True until a caller overrides them.
Namespace KHUNG_BTCT_3D
Public Class BeamGeneralVM
    Public Property Label As String = ""
    Public Property Code As String = ""
    Public Property Quantity As Integer = 1
    Public Property EL As Decimal = 0

    Public Property AxisLabel As String = ""
    Public Property AxisLabelEnable As Boolean = True

    ' True = dầm chạy suốt 1 tầng
    Public Property FullBeam As Boolean = True
End Class
End Namespace
