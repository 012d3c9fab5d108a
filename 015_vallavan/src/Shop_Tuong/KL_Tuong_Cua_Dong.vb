Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Tuong

    Public Class KLTuongDong
        Public KyHieu As String = ""
        Public TenVL As String = ""
        Public KyHieuVL As String = ""
        Public HatchPattern As String = ""
        Public SoLuong As Integer
        Public Dai, Cao, Day As Double
        ''' <summary>
        ''' Double(3) gives four elements, indices 0 to 3, all starting at 0.
        ''' </summary>
        Public CaoTrat() As Double = New Double(3) {}
        ''' <summary>
        ''' These four slots start as Nothing, not empty strings.
        ''' </summary>
        Public ModeTrat() As String = New String(3) {}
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
        Public KyHieu As String = ""
        Public TenLoai As String = ""
        Public KyHieuLoai As String = ""
        Public SoLuong As Integer
        Public CaoBau, Rong, CaoCua As Double
        Public ViTri As New List(Of Point3d)
        Public TruXay As New List(Of Double())
        Public TruTratTrong As New List(Of Double())
        Public TruTratNgoai As New List(Of Double())
        Public TratMa As New List(Of Double())
        ''' <summary>
        ''' Each entry needs at least three values, multiplied together; for example {1000, 200,
        ''' 2100} adds 420,000,000 mm³, which is 0.42 m³.
        ''' </summary>
        Public Function TruXayMm3() As Double
            Dim v As Double = 0
            For Each i In TruXay
                v += i(0) * i(1) * i(2)
            Next
            Return v
        End Function
        ''' <summary>
        ''' Only the first two values of each array are multiplied and any extra are ignored. An
        ''' array shorter than two values throws, and an empty list gives 0.
        ''' </summary>
        Public Shared Function TongMm2(lst As List(Of Double())) As Double
            Dim h As Double = 0
            For Each i In lst
                h += i(0) * i(1)
            Next
            Return h
        End Function
        Public ReadOnly Property TruTrat As List(Of Double())
            Get
                ' A new combined list is built on every read, so adding to the result never
                ' changes TruTratTrong or TruTratNgoai.
                Dim lst As New List(Of Double())(TruTratTrong)
                lst.AddRange(TruTratNgoai)
                Return lst
            End Get
        End Property

        ''' <summary>
        ''' This equals TongMm2(TruTrat) but skips building the combined list.
        ''' </summary>
        Public Function TruTratMm2() As Double
            Return TongMm2(TruTratTrong) + TongMm2(TruTratNgoai)
        End Function
    End Class

End Namespace
