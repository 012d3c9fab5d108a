' Represents one row of an estimate, with its codes, name, unit, quantities, factors, prices, and
' the worksheet addresses where those values live.
Namespace DuToan

Public Class DinhMuc
    ''' <summary>
    ''' Three fixed rows, numbered 1 to 3 with codes GT, LN and VAT, described as indirect costs,
    ''' expected profit and value-added tax.
    ''' </summary>
    Public Shared GTLNVAT As List(Of DinhMuc) = New List(Of DinhMuc) From {
        New DinhMuc() With {.STT = 1, .MaHieu = "GT", .TenCongViec = "Chi phí gián tiếp (quản lý, điều hành thi công, lán trại, bảo hiểm, giấy tờ, thủ tục... )"},
        New DinhMuc() With {.STT = 2, .MaHieu = "LN", .TenCongViec = "Lợi nhuận dự kiến"},
        New DinhMuc() With {.STT = 3, .MaHieu = "VAT", .TenCongViec = "Thuế giá trị gia tăng"}
    }

    Public Property STT As String
    Public Property MaHieu As String
    Public Property TenCongViec As String
    Public Property DonVi As String
    ''' <summary>
    ''' These address properties are plain strings; nothing here checks that they point to real
    ''' cells.
    ''' </summary>
    Public Property Address As String
    Public Property DGAddress As String

    Public Property ThanhTienAddress As String

    Public Property DGVLAddress As String

    Public Property DGNCAddress As String
    Public Property DGMAddress As String

    Public Property LoaiDinhMuc As LoaiDinhMuc
    Public Property KhoiLuong As Double
    Public Property DM As Double
    Public Property HeSo As Double

    Public Property DonGia As Double
    Public Property GiaThang As Double
    Public Property ThanhTien As Double

    ''' <summary>
    ''' VLNCM has no initializer, so it stays Nothing until assigned, while DienGiai starts as an
    ''' empty list that can be added to at once.
    ''' </summary>
    Public Property VLNCM As List(Of DinhMuc)
    Public Property HangMuc As String
    Public Property DienGiai As List(Of String) = New List(Of String)
End Class
End Namespace
