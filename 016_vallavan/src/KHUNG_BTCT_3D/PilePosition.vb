Namespace KHUNG_BTCT_3D
    ''' <summary>
    ''' One pile of a pile cap: its offset from the cap's centre (mm).
    ''' </summary>
    Public Class PilePosition
        Public Property X As Double
        Public Property Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Class
End Namespace
