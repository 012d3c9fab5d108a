' Extends the span model with naming, quantity, L×B×H data and G1/G2 support widths, which count
' only for supports flagged IsNN. Copying from a span takes only length, height and supports. The
' base constructor path leaves G1 and G2 at 0 until GetG1G2 is called.
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic
Imports vallavan.Tao_Thep

Namespace Shop_Thep_Dam

Public Class NhipInfor
    Inherits NhipDam
    Public Property TenDam As String = ""
    Public Property TenNhip As String = ""
    Public Property SL As Double = 1
    Public Property L As Double = 0
    Public Property B As Double = 0
    Public Property H As Double = 0
    Public Property HS As Double = 0
    Public ReadOnly Property LBH As String
        Get
            ' ToString("0") rounds each value, so L 6000.4, B 300, H 500 gives 6000x300x500.
            Return L.ToString("0") & "x" & B.ToString("0") & "x" & H.ToString("0")
        End Get
    End Property

    Public Property G1 As Double = 0
    Public Property G2 As Double = 0
    Public Property LVK As Double = 0

    Sub New()

    End Sub
    Sub New(n As NhipDam)
        L = n.Length.RoundTo(1)
        H = n.Height
        Me.Goitrai = n.Goitrai
        Me.Goiphai = n.Goiphai

        Me.GetG1G2()
    End Sub

    Sub New(cacgoi As List(Of Goi), ls As List(Of Curve))
        MyBase.New(cacgoi, ls)
    End Sub

    Public Sub GetG1G2()
        G1 = If(Goitrai.IsNN, Goitrai.Extents.Width, 0).RoundTo(1)
        G2 = If(Goiphai.IsNN, Goiphai.Extents.Width, 0).RoundTo(1)

    End Sub
End Class

End Namespace
