' Builds a floor-by-floor quantity and cost takeoff for columns drawn in AutoCAD. Each call to
' TKL_Cot_VALLAVAN asks for a floor name, reads the selected columns and, if the user wants, the
' steel summary table, then appends that floor to DsTang. DsTang lasts as long as this instance,
' so floors accumulate across calls. TinhKhoiLuong then reloads and reprices the norm data and
' rebuilds the whole table from every stored floor: side surface area, concrete volume and steel.
' The grand total goes to the text box and the rows to the WPF grid.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports QuameLin.CommandStart
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Dam.Maths
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports System.Windows.Forms
Imports Newtonsoft.Json

Public Class TKL_Cot
    ''' <summary>
    ''' DMS, DKL and DGT are replaced on every recalculation. DKL is public and keeps the priced
    ''' work items and quantities from the latest run.
    ''' </summary>
    Private DMS As List(Of DuToan.DinhMuc) = New List(Of DuToan.DinhMuc)
    Public DKL As List(Of DuToan.DinhMuc) = New List(Of DuToan.DinhMuc)
    Private DGT As List(Of DuToan.DinhMuc) = New List(Of DuToan.DinhMuc)

    ' ─────────────────────────────────────────────────────────────────────
    '  Model cho từng tầng
    ' ─────────────────────────────────────────────────────────────────────
    Private Class TangCotInfo
        Public TenTang As String
        ''' <summary>
        ''' When set, this is in metres and replaces every column's own drawn height on that floor.
        ''' </summary>
        Public OverrideHeight As Double? = Nothing
        Public Columns As List(Of ColumnInfor)
        Public ThepCot As CauKienInfor
    End Class

    ''' <summary>
    ''' Floors are never removed or merged. Entering the same floor name twice gives two separate
    ''' entries.
    ''' </summary>
    Private DsTang As New List(Of TangCotInfo)

    ' ═════════════════════════════════════════════════════════════════════
    '  Hàm chính
    ' ═════════════════════════════════════════════════════════════════════
    Public Sub TKL_Cot_VALLAVAN(dtg_Tong_KL As System.Windows.Controls.DataGrid,
                              txt_tong_gia_tri_cong_trinh As System.Windows.Controls.TextBox,
                              Optional overrideHeight As Double? = Nothing)

        ' The suggested name is numbered from the floors already stored, so the third scan offers
        ' "Tầng 3". If the dialog is cancelled, the result is blank and the method exits before
        ' anything is read or stored.
        Dim tenTang As String = InputBox(
            "Nhập tên tầng (VD: Tầng 1, Tầng 2, ...):",
            "Quét Cột",
            "Tầng " & (DsTang.Count + 1).ToString())
        If String.IsNullOrWhiteSpace(tenTang) Then Exit Sub

        Dim ed As Editor = Curs.Editor
        Dim listErr As New List(Of List(Of String))
        ' Reads column drawings from the editor. If it returns nothing or an empty list, nothing
        ' is added for this floor.
        Dim columns = DocMatbangCot.ReadColumns(ed, listErr)

        If columns Is Nothing OrElse Not columns.Any() Then
            System.Windows.MessageBox.Show("Không tìm thấy cột nào. Vui lòng chọn lại.", "Thông báo")
            Exit Sub
        End If

        ' If the user answers No, the floor keeps an empty CauKienInfor and is left out of the
        ' steel table later.
        Dim ThepCot As New CauKienInfor()
        If System.Windows.MessageBox.Show("Bạn có muốn lấy thép CỘT từ bảng thống kê không?", "Thông báo", System.Windows.MessageBoxButton.YesNo) = System.Windows.MessageBoxResult.Yes Then
            ThepCot = DocBangTongHopThep.DocBangTH(Curs.Editor, tenTang)
        End If

        ' Values above 10 are taken as millimetres and converted, so 3300 becomes 3.3. Values of
        ' 10 or less are taken as metres already and kept.
        If overrideHeight.HasValue AndAlso overrideHeight.Value > 10 Then
            overrideHeight = overrideHeight.Value * 0.001
        End If

        DsTang.Add(New TangCotInfo() With {
            .TenTang = tenTang,
            .OverrideHeight = overrideHeight,
            .Columns = columns,
            .ThepCot = ThepCot
        })

        ' Recalculates all floors stored so far, not only the one just added.
        TinhKhoiLuong(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh)
    End Sub

    ' ═════════════════════════════════════════════════════════════════════
    '  Tính khối lượng
    ' ═════════════════════════════════════════════════════════════════════
    Private Sub TinhKhoiLuong(dtg_Tong_KL As System.Windows.Controls.DataGrid,
                               txt_tong_gia_tri_cong_trinh As System.Windows.Controls.TextBox)

        ' The header row has twelve headings. A table that still has only this row means no item
        ' was added.
        Dim dataTable As New List(Of List(Of String)) From {
            New List(Of String) From {"STT", "Mã hiệu", "Nội dung công việc", "Đơn vị",
                                      "Khối lượng", "Đơn giá", "Thành tiền",
                                      "Tên", "Số lượng", "Dài", "Rộng", "Cao"}
        }

        Dim matching As Integer = 1

        ' DKL is built from DMS, so DMS must be loaded before TaiFileKhoiLuongDemo is called.
        DGT = DuToan.TaiFileDinhMuc.TaiFileGiaThang()
        DMS = DuToan.TaiFileDinhMuc.TaiFile(Nothing)
        DKL = DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)

        ' The three percentages passed to TinhDonGia come from the VB registry settings. The
        ' defaults 10.9, 12.0 and 8.0 apply when nothing has been saved.
        Dim cpGT As String = GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpGT", "10.9")
        Dim cpLN As String = GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpLN", "12.0")
        Dim cpVAT As String = GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpVAT", "8.0")
        DuToan.TinhDonGia.Calculate(DKL, DMS, DGT, CDouble(cpGT, 0), CDouble(cpLN, 0), CDouble(cpVAT, 0))

        ' These lists are projected from DKL in its own order, so an index into any of them refers
        ' to the same DKL item.
        Dim vpc = DKL.Select(Function(x) x.DonGia).ToList()
        Dim vppc = DKL.Select(Function(x) x.MaHieu).ToList()
        Dim vpppc = DKL.Select(Function(x) x.TenCongViec).ToList()
        Dim vpppppc = DKL.Select(Function(x) x.DonVi).ToList()

        ' Quantities are reset so that the items added below start from zero and do not carry
        ' values from the freshly loaded list.
        For Each command In DKL
            command.KhoiLuong = 0
        Next

        Dim dinhDangKL As String = "0.###"
        Dim dinhDangThep As String = "0.####"

        ' ─────────────────────────────────────────────────────────────────
        ' BẢNG 1: DIỆN TÍCH XUNG QUANH CỘT
        ' ─────────────────────────────────────────────────────────────────
        Dim allColumn As New List(Of CotItem)
        For Each ds In DsTang
            For Each c In ds.Columns
                ' Drawing sizes are in millimetres and are converted to metres. A floor override
                ' wins over each column's own height.
                Dim chieuCao As Double = If(ds.OverrideHeight.HasValue,
                                            ds.OverrideHeight.Value,
                                            c.Height * 0.001)
                ' Sizes are rounded to 4 decimals before any formula uses them. For example, B =
                ' 300 and H = 400 give 0.3 and 0.4.
                allColumn.Add(New CotItem() With {
                    .TenTang = ds.TenTang,
                    .TenCot = c.Name,
                    .B = Math.Round(c.B * 0.001, 4),
                    .H = Math.Round(c.H * 0.001, 4),
                    .ChieuCao = Math.Round(chieuCao, 4),
                    .Count = c.Count,
                    .Circle = c.Circle,
                    .CurveArea = Math.Round(If(c.Curve IsNot Nothing, c.Curve.Area * 0.001 * 0.001, c.B * 0.001 * c.H * 0.001), 4)
                })
            Next
        Next

        ' The side surface area and the concrete volume are added only when some floor has
        ' columns. For volume, two 0.3 × 0.4 columns 3.3 m high give 2*0.3*0.4*3.3 = 0.792. A
        ' round column with B = 0.5 and height 3 gives π*0.25²*3 ≈ 0.589.
        If allColumn.Any Then
            ' For side area, a rectangular column uses perimeter times height, so the example
            ' above gives 2*2*(0.3+0.4)*3.3 = 9.24. A round column treats B as the diameter, so
            ' π*0.5*3 ≈ 4.712. For round columns the H cell of the detail row is left blank.
            mdll_TKL.ThemHangMuc(Of CotItem)(
                dataTable, matching, 57, 57,
                vppc, vpppc, vpppppc, vpc, DKL, allColumn,
                Function(c As CotItem) c.TenTang & "." & c.TenCot,
                Function(c As CotItem) If(c.Circle,
                                          CStr(c.Count) & "*" & c.B.ToString(dinhDangKL) & "*3.14*" & c.ChieuCao.ToString(dinhDangKL),
                                          CStr(c.Count) & "*2*(" & c.B.ToString(dinhDangKL) & "+" & c.H.ToString(dinhDangKL) & ")*" & c.ChieuCao.ToString(dinhDangKL)),
                Function(c As CotItem) If(c.Circle,
                                          c.Count * c.B * Math.PI * c.ChieuCao,
                                          c.Count * 2 * (c.B + c.H) * c.ChieuCao),
                Function(c As CotItem) New List(Of String) From {
                    c.TenTang & "." & c.TenCot, c.Count.ToString(),
                    c.B.ToString(dinhDangKL), If(c.Circle, "", c.H.ToString(dinhDangKL)), c.ChieuCao.ToString(dinhDangKL)},
                "CỘT")

            ' BẢNG 2: KHỐI LƯỢNG BÊ TÔNG
            mdll_TKL.ThemHangMuc(Of CotItem)(
                dataTable, matching, 58, 58,
                vppc, vpppc, vpppppc, vpc, DKL, allColumn,
                Function(c As CotItem) c.TenTang & "." & c.TenCot,
                Function(c As CotItem) If(c.Circle,
                                          CStr(c.Count) & "*(" & (c.B / 2).ToString(dinhDangKL) & ")^2*3.14*" & c.ChieuCao.ToString(dinhDangKL),
                                          CStr(c.Count) & "*" & c.B.ToString(dinhDangKL) & "*" & c.H.ToString(dinhDangKL) & "*" & c.ChieuCao.ToString(dinhDangKL)),
                Function(c As CotItem) If(c.Circle,
                                          c.Count * Math.PI * (c.B / 2) * (c.B / 2) * c.ChieuCao,
                                          c.Count * c.B * c.H * c.ChieuCao),
                Function(c As CotItem) New List(Of String) From {
                    c.TenTang & "." & c.TenCot, c.Count.ToString(),
                    c.B.ToString(dinhDangKL), If(c.Circle, "", c.H.ToString(dinhDangKL)), c.ChieuCao.ToString(dinhDangKL)},
                "CỘT")
        End If

        ' ─────────────────────────────────────────────────────────────────
        ' BẢNG 3: THỐNG KÊ THÉP CỘT
        ' ─────────────────────────────────────────────────────────────────
        Dim allThepCot As New List(Of CotThepItem)
        For Each ds In DsTang
            ' A floor with no steel rows is skipped, so it adds no line to the steel table.
            If ds.ThepCot IsNot Nothing AndAlso ds.ThepCot.Steels IsNot Nothing AndAlso ds.ThepCot.Steels.Any() Then
                allThepCot.Add(New CotThepItem() With {
                    .TenTang = ds.TenTang,
                    .D10 = DocBangTongHopThep.D10(ds.ThepCot.Steels),
                    .D18 = DocBangTongHopThep.D18(ds.ThepCot.Steels),
                    .D18p = DocBangTongHopThep.D18p(ds.ThepCot.Steels)
                })
            End If
        Next

        If allThepCot.Any Then
            ' The quantity is the sum of the three diameter bands. The detail row shows only the
            ' floor name, because steel has no count or dimensions here.
            mdll_TKL.ThemHangMuc(Of CotThepItem)(
                dataTable, matching, 59, 59,
                vppc, vpppc, vpppppc, vpc, DKL, allThepCot,
                Function(t As CotThepItem) t.TenTang,
                Function(t As CotThepItem) "d<=10: " & t.D10.ToString(dinhDangThep) & " + 10<d<=18: " & t.D18.ToString(dinhDangThep) & " + d>18: " & t.D18p.ToString(dinhDangThep),
                Function(t As CotThepItem) t.D10 + t.D18 + t.D18p,
                Function(t As CotThepItem) New List(Of String) From {t.TenTang, "", "", "", ""},
                "CỘT")
        End If

        ' If the text box is Nothing, the total is computed but not shown.
        Dim ketQua = mdll_TKL.TinhTongCong(dataTable)
        If txt_tong_gia_tri_cong_trinh IsNot Nothing Then
            txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần Cột là: " & ketQua.ToString("#,###") & " VNĐ"
        End If
        ' With only the header row, the grid keeps whatever source it had before.
        If dataTable.Count > 1 Then
            dtg_Tong_KL.ItemsSource = mdll_TKL.TaoDataTable(dataTable).DefaultView
        End If
    End Sub

    ''' <summary>
    ''' Holds one column group in metres, already rounded, and tagged with its floor.
    ''' </summary>
    Private Class CotItem
        Public TenTang As String
        Public TenCot As String
        ''' <summary>
        ''' B is the width, or the diameter when Circle is set.
        ''' </summary>
        Public B As Double
        Public H As Double
        Public ChieuCao As Double
        ''' <summary>
        ''' Count is how many identical columns the group stands for, and every quantity formula
        ''' multiplies by it.
        ''' </summary>
        Public Count As Integer
        Public Circle As Boolean
        Public CurveArea As Double
    End Class

    ''' <summary>
    ''' Holds one floor's steel totals, split into the bands d≤10, 10&lt;d≤18 and d&gt;18 used in
    ''' the description text.
    ''' </summary>
    Private Class CotThepItem
        Public TenTang As String
        Public D10 As Double
        Public D18 As Double
        Public D18p As Double
    End Class
End Class
