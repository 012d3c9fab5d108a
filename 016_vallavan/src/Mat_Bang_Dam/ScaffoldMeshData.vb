Namespace Mat_Bang_Dam
''' <summary>
''' Plain holder: nothing here checks units or ranges.
''' </summary>
Public Class ScaffoldMeshData
    Public Property TypeKey As String       ' "GiaCot", "GiaManhSan", "GiaDam"
    Public Property ElementName As String   ' Mã giá, ví dụ GC1, GMS2

    ' Toạ độ tâm (UCS/WCS)
    Public Property CenterX As Double
    Public Property CenterY As Double
    Public Property CenterZ As Double

    ' Kích thước (mm)
    Public Property WidthX As Double    ' Dọc tuyến
    Public Property WidthY As Double    ' Ngang tuyến
    Public Property HeightZ As Double   ' Chiều cao
    Public Property Length As Double    ' Chiều dài
    ''' <summary>
    ''' Stored, not computed from WidthX and WidthY, so update it whenever the sizes change.
    ''' </summary>
    Public Property Area As Double     ' Diện tích mặt bằng (mm2)

    ' Góc xoay quanh Z
    Public Property RotZ As Double

    ' Hình dạng mesh preset
    Public Property Shape As String = "box"
End Class

End Namespace
