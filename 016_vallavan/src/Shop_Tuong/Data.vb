' Plain data classes, each holding one row of quantity results with public fields that callers
' fill in and read directly. KLCotDong also derives totals from its per-piece detail lists, which
' are arrays of three numbers in the order given beside each list. The other three classes only
' hold values.
Option Explicit On
Imports sxcad.Shop

Namespace Shop_Tuong
Public Class KLCotDong
    Public KyHieu As String = ""
    Public SoLuong As Integer
    Public LaLo As Boolean = False
    Public RongX As Double
    Public RongY As Double
    Public Cao As Double

    Public XayMm3 As Double           ' 1 cột
    Public TratTrongMm2 As Double
    Public TratNgoaiMm2 As Double
    Public ChuViMm As Double
    Public TratMode As String = ""    ' ""|Single|Double|Part
    Public CaoTratMm As Double

    ''' <summary>
    ''' Every list field starts empty rather than Nothing, so callers can add entries without a null
    ''' check.
    ''' </summary>
    Public DoanHo As New List(Of Double)
    ' Chi tiết xây stacked lô/trụ — {DaiXY, RongXY, CaoZ}
    Public LoXay As New List(Of Double())
    Public LoTrat As New List(Of Double())   ' {DTich, ChuVi, CaoZ}
    Public TruXay As New List(Of Double())   ' {DaiXY, RongXY, CaoZ}
    Public TruTratTrong As New List(Of Double())   ' {DTich, ChuVi, CaoZ}
    Public TruTratNgoai As New List(Of Double())   ' {DTich, ChuVi, CaoZ}

    ''' <summary>
    ''' Multiplies the three entries of each array and adds the products. For example, {200, 100,
    ''' 300} gives 6,000,000, and an empty list gives 0. An array shorter than three entries throws.
    ''' </summary>
    Public Function TruXayMm3() As Double
        Dim tong As Double = 0
        For Each d As Double() In TruXay
            tong += d(0) * d(1) * d(2)
        Next
        Return tong
    End Function

    ''' <summary>
    ''' Builds a new list on each read, with the inner entries first and then the outer ones. Adding
    ''' to this result does not change either source list, but the arrays inside are the same
    ''' references.
    ''' </summary>
    Public ReadOnly Property TruTrat As List(Of Double())
        Get
            Dim l = New List(Of Double())(TruTratTrong)
            l.AddRange(TruTratNgoai) : Return l
        End Get
    End Property

    ''' <summary>
    ''' Covers the same entries as TruTrat but sums each list through KLCuaDong.TongMm2 without
    ''' building a combined list.
    ''' </summary>
    Public Function TruTratMm2() As Double
        Return KLCuaDong.TongMm2(TruTratTrong) + KLCuaDong.TongMm2(TruTratNgoai)
    End Function
End Class

Public Class KLLanhToDong
    Public KyHieu As String = ""
    Public SoLuong As Integer
    Public DaiMm As Double             ' daiLT
    Public RongLo As Double
    Public Ngam As Double
    Public Rong As Double                 ' rongLT (tường)
    Public Cao As Double              ' 1 cửa
    Public CaoDo As Double

    ' — chi tiết xây (1 cửa)
    Public TruXayMm3 As Double
    Public TruTratTrongMm2 As Double
    Public TruTratNgoaiMm2 As Double
End Class

Public Class KLDamDong
    Public KyHieu As String = ""
    Public SoLuong As Integer
    Public DaiMm As Double
    Public Rong As Double                   ' W rộng
    Public Cao As Double                    ' H cao
    Public CaoSan As Double
    Public TruSan As Boolean
    Public CaoDo As Double
    Public CaoDoSan As Double
    ''' <summary>
    ''' Starts as a new instance, so Giao is never Nothing unless it is reassigned.
    ''' </summary>
    Public Giao As New DamGiaoInfo()
End Class

Public Class KLHoanThienDong
    Public KyHieu As String = ""
    Public TenLoai As String = ""
    Public Loai As String = ""
    Public TinhChat As String = ""
    Public SoLuong As Integer
    Public DaiMm As Double
    Public CaoMm As Double
    Public LaChuNhat As Boolean
    Public DienTichMm2 As Double      ' 1 cái: mm²
    Public LaLo As Boolean
    Public TruTratMode As String = ""
    ' Chi tiết xây/trát cho chế độ trụ (Part)
    Public TruCua As New List(Of Double())
    Public CacTam As New List(Of Autodesk.AutoCAD.Geometry.Point2d)
End Class
End Namespace
