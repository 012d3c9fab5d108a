''' <summary>
''' Tham số vẽ giàn giáo.
''' </summary>
Public Class ScaffoldDrawParam
    Public Property BuocGiao As String
    Public Property LoaiGiao As ScaffoldType
    ''' <summary>
    ''' Lengths are held as one comma-separated string, largest first by default; the other defaults
    ''' also apply until a caller sets them.
    ''' </summary>
    Public Property XaGoLengths As String = "6000, 4000, 3000, 2000, 1000"
    Public Property XaGoType As Integer = 1
    Public Property KhoangCachXG As Double = 350.0
    Public Property RongDam As Double = 300.0
    Public Property DaiXGChinh As Double = 1500.0
End Class
