' Holds shared state for the quantity table: public lists with the most recently exported rows for
' each component category, plus the column header texts and the matching column widths.
Imports Microsoft.Office.Interop
Imports sxcad.app

Namespace Shop_Tuong
Partial Public Module BangKhoiLuong
    ' ============================================
    ' DỮ LIỆU CẤU KIỆN GẦN NHẤT
    ' ============================================
    ' Danh sách chứa dữ liệu cấu kiện gần nhất được xuất ra.
    Public DsCotGanNhat As New List(Of KLCotDong)()
    Public DsLanhToGanNhat As New List(Of KLLanhToDong)()
    ''' <summary>
    ''' Uses the same row type as the lintel list, so both lists hold rows of the same shape.
    ''' </summary>
    Public DsGiangGanNhat As New List(Of KLLanhToDong)()
    Public DsDamGanNhat As New List(Of KLDamDong)()
    Public DsSanGanNhat As New List(Of KLSanDong)()
    ''' <summary>
    ''' Every list is created when the module loads, so it starts empty rather than Nothing.
    ''' </summary>
    Public DsHoanThienGanNhat As New List(Of KLHoanThienDong)()

    ' ============================================
    ' TIÊU ĐỀ CỘT BẢNG KHỐI LƯỢNG
    ' ============================================
    Private ReadOnly TieuDeCot() As String = {
        "STT", "Ký hiệu", "Hình vẽ" & vbLf & "vật liệu", "Tên vật liệu", "KH" & vbLf & "VL",
        "SL", "Dài", "Cao", "Dày",
        "Trái", "Phải", "Trên", "Dưới",
        "SL", "Cao" & vbLf & "bậu", "Rộng", "Cao" & vbLf & "cửa",
        "Trừ xây" & vbLf & "cửa (m3)", "Trừ trát" & vbLf & "cửa (m2)", "Cộng trát" & vbLf & "má (m2)",
        "Trừ giao" & vbLf & "tường (m3)", "Trừ giao" & vbLf & "trát (m2)",
        "Xây" & vbLf & "(m3)", "Trát trong" & vbLf & "(m2)", "Trát ngoài" & vbLf & "(m2)",
        "SL", "Dài", "Rộng", "Cao", "BT" & vbLf & "(m3)", "Trát" & vbLf & "(m2)"
    }

    ''' <summary>
    ''' Widths pair with TieuDeCot by index, and both arrays have 31 entries, so adding or removing
    ''' a header needs a width at the same position.
    ''' </summary>
    Private ReadOnly RongCot() As Double = {
        8, 14, 16, 30, 9,
        8, 12, 10, 8,
        9, 9, 9, 9,
        8, 9, 10, 9,
        13, 13, 13,
        13, 13,
        12, 13, 13,
        8, 10, 10, 10,
        12, 12
    }
End Module

End Namespace
