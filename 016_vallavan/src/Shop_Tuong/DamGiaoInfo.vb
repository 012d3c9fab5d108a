' A plain data holder made only of public, mutable Double fields and three lists of Double arrays,
' with no logic of its own.
Namespace Shop_Tuong
Public Class DamGiaoInfo
    Public GiaoDamMm3 As Double
    Public GiaoDamDayMm2 As Double
    Public GiaoDamThanhMm2 As Double
    Public VatDoDayMm2 As Double
    Public VatDoBtMm3 As Double
    Public VatDoThanhMm2 As Double

    Public TruTuongXayMm3 As Double
    Public TruTratTrongMm2 As Double
    Public TruTratNgoaiMm2 As Double

    ''' <summary>
    ''' Each list starts empty rather than Nothing, so callers can Add right away; the class puts no
    ''' limit on the length of each array.
    ''' </summary>
    Public TruTuongXayTerms As New List(Of Double())()
    Public TruTratTrongTerms As New List(Of Double())()
    Public TruTratNgoaiTerms As New List(Of Double())()
End Class
End Namespace
