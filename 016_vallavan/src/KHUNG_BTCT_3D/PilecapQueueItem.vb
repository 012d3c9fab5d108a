' Data holder for one listed item, with a status text that is worked out from its design flag.
Namespace KHUNG_BTCT_3D
Public Class PilecapQueueItem
    Public Property ColKey As String
    Public Property DisplayName As String        ' tên hiển thị
    Public Property Quantity As Integer = 1
    Public Property HasDesign As Boolean = False ' đã thiết kế chưa
    Public ReadOnly Property TrangThai As String
        Get
            ' Recomputed on each read, so it always follows HasDesign; the default False gives
            ' "Chưa thiết kế".
            Return If(HasDesign, "Đã thiết kế", "Chưa thiết kế")
        End Get
    End Property
End Class
End Namespace
