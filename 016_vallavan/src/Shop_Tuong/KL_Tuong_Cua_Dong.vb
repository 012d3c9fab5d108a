' Holds quantity-takeoff figures in two plain classes: one for a group of walls sharing a symbol,
' one for a group of doors or windows sharing a symbol. The opening class also totals its
' deduction lists, giving volume from [length, thickness, height] entries and area from [length,
' height] entries.
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Tuong
    Public Class KLTuongDong
        Public KyHieu As String = ""    ' W1, W2
        Public TenVL As String = ""    ' Tường SAND (xây gạch, trát 2 mặt)
        Public KyHieuVL As String = ""    ' M50, VXM...
        Public HatchPattern As String = ""    ' "ANSI31", "AR-B816",...
        Public SoLuong As Integer       ' số tường cùng kí hiệu
        Public Dai As Double
        Public Cao As Double
        Public Day As Double
        ''' <summary>
        ''' VB array bounds are upper indices, so CaoTrat and ModeTrat each hold four elements,
        ''' indexed 0 to 3.
        ''' </summary>
        Public CaoTrat(3) As Double
        Public ModeTrat(3) As String
        Public SLCua As Integer
        Public XayCua As New List(Of Double())
        Public TratCuaTrong As New List(Of Double())
        Public TratCuaNgoai As New List(Of Double())
        Public XayGiao As New List(Of Double())
        Public TratGiaoTrong As New List(Of Double())
        Public TratGiaoNgoai As New List(Of Double())
        Public DsHandle As New List(Of String)
    End Class

    Public Class KLCuaDong
        Public KyHieu As String = ""          ' D1, C3, C1-C2
        Public TenLoai As String = ""
        Public KyHieuLoai As String = ""
        Public SoLuong As Integer
        Public CaoBau As Double
        Public Rong As Double
        Public CaoCua As Double
        Public ViTri As New List(Of Point3d)
        Public TruXay As New List(Of Double())        ' [dài, dày, cao]
        Public TruTratTrong As New List(Of Double())  ' [dài, cao]
        Public TruTratNgoai As New List(Of Double())
        ''' <summary>
        ''' Multiplies the three values of each entry and adds them up, so [1000, 200, 2100] adds
        ''' 420,000,000. An empty list gives 0.
        ''' </summary>
        Public Function TruXayMm3() As Double
            Dim g_s As Double = 0
            For Each t In TruXay
                g_s += t(0) * t(1) * t(2)
            Next
            Return g_s
        End Function
        ''' <summary>
        ''' Only the first two values of each entry are used.
        ''' </summary>
        Public Shared Function TongMm2(lst As List(Of Double())) As Double
            Dim g_s As Double = 0
            For Each t In lst
                g_s += t(0) * t(1)
            Next
            Return g_s
        End Function
        ''' <summary>
        ''' Builds a new list on every read, with inner entries first and then outer ones.
        ''' </summary>
        Public ReadOnly Property TruTrat As List(Of Double())
            Get
                Dim g_s As New List(Of Double())(TruTratTrong)
                g_s.AddRange(TruTratNgoai)
                Return g_s
            End Get
        End Property
        Public Function TruTratMm2() As Double
            Return TongMm2(TruTratTrong) + TongMm2(TruTratNgoai)
        End Function
        Public TratMa As New List(Of Double())
    End Class
End Namespace
