' Builds the cost estimate table for foundation tie beams and shows it in a WPF grid. It loads
' three price tables, prices the standard work items, then converts each input beam into a
' Giang_mong, with the beam's rebar mass looked up by name. It then appends grouped quantity rows
' to a list of string rows whose first entry is the header. It sums that list into a total and
' binds it to the grid. The shared SYS_LIST_GIANG_MONG is rebuilt on every call, and DKL is left
' holding the priced items with their KhoiLuong reset.
Imports vallavan.DuToan
Public Class TKL_Giang_Mong
    Private DMS As New List(Of DinhMuc)
    ''' <summary>
    ''' Public and replaced on every call, so after a run it holds the standard work items priced
    ''' for this run.
    ''' </summary>
    Public DKL As New List(Of DinhMuc)
    Private DGT As New List(Of DinhMuc)
    ''' <summary>
    ''' Every error is caught and shown in a message box, so a failure leaves the grid and textbox
    ''' as they were before the failing step.
    ''' </summary>
    Public Sub DuToanGiangMong_New(ByVal dtg_Tong_KL As System.Windows.Controls.DataGrid, ByVal txt_tong_gia_tri_cong_trinh As System.Windows.Controls.TextBox,
                              ByVal wpfs As List(Of Mat_Bang_Dam.GiangMong), ByVal intersections_top As List(Of Autodesk.AutoCAD.DatabaseServices.Solid3d), ByVal intersections_bot As List(Of Autodesk.AutoCAD.DatabaseServices.Solid3d),
                              ByVal thepsan As List(Of Mat_Bang_Dam.CauKienInfor), ByVal slc As Integer)
        Try

            ' 1. Tạo bảng dữ liệu
            Dim data As New List(Of List(Of String))
            Dim tieu_de As New List(Of String)
            ' Seven estimate columns are followed by five detail columns (name, count, length,
            ' width, height), matching the detail lists built below.
            tieu_de.Add("STT") : tieu_de.Add("Mã hiệu") : tieu_de.Add("Nội dung công việc") : tieu_de.Add("Đơn vị") : tieu_de.Add("Khối lượng") : tieu_de.Add("Đơn giá") : tieu_de.Add("Thành tiền")
            tieu_de.Add("Tên") : tieu_de.Add("Số lượng") : tieu_de.Add("Dài") : tieu_de.Add("Rộng") : tieu_de.Add("Cao")
            data.Add(tieu_de)
            Dim stt As Integer = 1
            ' Format for the detail dimensions: up to three decimals, with trailing zeros dropped,
            ' so 0.500 prints as 0.5.
            Dim kys As String = "0.###"

            ' 2. Tải đơn giá
            DGT = TaiFileDinhMuc.TaiFileGiaThang()
            ' DMS must be loaded before DKL, because the work-item list is built from it.
            DMS = TaiFileDinhMuc.TaiFile(Nothing)
            DKL = TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)

            ' 3. Tính đơn giá
            Dim cpGT As String = GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpGT", "10.9")
            Dim cpLN As String = GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpLN", "12.0")
            Dim cpVAT As String = GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpVAT", "8.0")
            TinhDonGia.Calculate(DKL, DMS, DGT, Mat_Bang_Dam.Maths.CDouble(cpGT, 0), Mat_Bang_Dam.Maths.CDouble(cpLN, 0), Mat_Bang_Dam.Maths.CDouble(cpVAT, 0))

            ' 4. Lấy các công việc chuẩn
            Dim Dg As List(Of Double) = DKL.Select(Function(x) x.DonGia).ToList
            Dim Ma As List(Of String) = DKL.Select(Function(x) x.MaHieu).ToList
            Dim tencv As List(Of String) = DKL.Select(Function(x) x.TenCongViec).ToList
            Dim dv As List(Of String) = DKL.Select(Function(x) x.DonVi).ToList
            ' Quantities are zeroed so that only this run's beams accumulate into DKL.
            For Each dm In DKL : dm.KhoiLuong = 0 : Next : Dim eT As String = "0.00#" : Dim ePhanAm As String = "0.####"

            Dim CMax = 0.2 'm rộng xung quanh móng
            Dim CMin = 1 - CMax


            ' Each dimension is multiplied by 0.001 in place on the caller's objects (300 becomes
            ' 0.3). Passing the same list again would scale it a second time.
            For Each g In wpfs
                g.B *= 0.001
                g.W *= 0.001
                g.H1 *= 0.001
                g.H2 *= 0.001




                g.Dx *= 0.001
                g.DWx *= 0.001
                g.L *= 0.001
            Next

            ' An empty list lets the rebar lookup below return Nothing instead of failing.
            If IsNothing(thepsan) Then thepsan = New List(Of Mat_Bang_Dam.CauKienInfor)
            ' Rebuilt from scratch on every call, so beams from an earlier run never carry over.
            SYS_LIST_GIANG_MONG = New List(Of Giang_mong)

            For k As Integer = 0 To wpfs.Count - 1
                Dim gm = wpfs(k)
                ' The first listed foundation type maps to 1 (brick), the second to 2 (stone), and
                ' any other value to 3 (no masonry).
                Dim loaiGM As Integer = If(wpfs(k).LoaiMong = Mat_Bang_Dam.TaoGMWPF.CacLoaiMong(0), 1, If(wpfs(k).LoaiMong = Mat_Bang_Dam.TaoGMWPF.CacLoaiMong(1), 2, 3)) '1 la xay gach, 2 la xay da, 3 khong xay gi
                ' Only the first name match counts, compared after trimming and ignoring case.
                Dim thepinfor = thepsan.FirstOrDefault(Function(x) x.TenCK.Trim.Equals(gm.Name.Trim, StringComparison.OrdinalIgnoreCase))
                Dim kl_thep_gg As Decimal = 0
                ' Rebar mass is the sum of the D10, D18 and D18p totals, and stays 0 when there is
                ' no match or no steel list.
                If thepinfor IsNot Nothing AndAlso thepinfor.Steels IsNot Nothing Then
                    kl_thep_gg = Mat_Bang_Dam.DocBangTongHopThep.D10(thepinfor.Steels)
                    kl_thep_gg += Mat_Bang_Dam.DocBangTongHopThep.D18(thepinfor.Steels)
                    kl_thep_gg += Mat_Bang_Dam.DocBangTongHopThep.D18p(thepinfor.Steels)
                End If
                Dim newGM = New Giang_mong(gm.Name, gm.Count, gm.L, gm.H1, gm.B, gm.H2, Mat_Bang_Dam.VeGiangMong.GetB1(gm), Mat_Bang_Dam.VeGiangMong.GetB2(gm), kl_thep_gg, loaiGM)
                ' KL_GIANG runs on each beam before it is stored, ahead of any quantity row being
                ' read.
                newGM.KL_GIANG() : SYS_LIST_GIANG_MONG.Add(newGM)
            Next

            '1 - Có giằng móng không xây (loại 3)
            Dim Giang_mong_chunhat = (From g In SYS_LIST_GIANG_MONG Where g.LOAI_GIANG = 3).ToList
            ' A single type-3 beam switches the whole list, every beam included, to the G-prefixed
            ' quantities and the narrower width.
            If Giang_mong_chunhat.Any Then

                ' Excavation width is B + 0.2 and depth is H1 + H2 + 0.1. For example, B 0.3, H1
                ' 0.3 and H2 0.2 give 0.5 by 0.6.
                MDLL_TKL.ThemHangMuc(data, stt, 8, 8, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.GDAO_Ms, Function(g) g.GDAO_M, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), (CDbl(g.B) + 0.2).ToString(kys), (CDbl(g.H1 + g.H2) + 0.1).ToString(kys)}, "GIẰNG MÓNG")
                MDLL_TKL.ThemHangMuc(data, stt, 9, 9, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.GDAO_TCs, Function(g) g.GDAO_TC, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), (CDbl(g.B) + 0.2).ToString(kys), (CDbl(g.H1 + g.H2) + 0.1).ToString(kys)}, "GIẰNG MÓNG")
                MDLL_TKL.ThemHangMuc(data, stt, 10, 10, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.GDAPs, Function(g) g.GDAP, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), (CDbl(g.B) + 0.2).ToString(kys), (CDbl(g.H1 + g.H2) + 0.1).ToString(kys)}, "GIẰNG MÓNG")
                ' The lean-concrete layer rows use a fixed thickness of 0.1.
                MDLL_TKL.ThemHangMuc(data, stt, 11, 25, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.GVK_LOTs, Function(g) g.GVK_LOT, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), (CDbl(g.B) + 0.2).ToString(kys), "0.1"}, "GIẰNG MÓNG")
                MDLL_TKL.ThemHangMuc(data, stt, 12, 26, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.GBT_LOTs, Function(g) g.GBT_LOT, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), (CDbl(g.B) + 0.2).ToString(kys), "0.1"}, "GIẰNG MÓNG")

            Else
                'Giằng móng có xây gạch hoặc đá
                MDLL_TKL.ThemHangMuc(data, stt, 8, 8, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.DAO_Ms, Function(g) g.DAO_M, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), (CDbl(g.B1 + g.B + g.B2) + 0.2).ToString(kys), (CDbl(g.H1 + g.H2) + 0.1).ToString(kys)}, "GIẰNG MÓNG")
                MDLL_TKL.ThemHangMuc(data, stt, 9, 9, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.DAO_TCs, Function(g) g.DAO_TC, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), (CDbl(g.B1 + g.B + g.B2) + 0.2).ToString(kys), (CDbl(g.H1 + g.H2) + 0.1).ToString(kys)}, "GIẰNG MÓNG")
                MDLL_TKL.ThemHangMuc(data, stt, 10, 10, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.DAPs, Function(g) g.DAP, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), (CDbl(g.B1 + g.B + g.B2) + 0.2).ToString(kys), (CDbl(g.H1 + g.H2) + 0.1).ToString(kys)}, "GIẰNG MÓNG")
                MDLL_TKL.ThemHangMuc(data, stt, 11, 25, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.VK_LOTs, Function(g) g.VK_LOT, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), (CDbl(g.B1 + g.B + g.B2) + 0.2).ToString(kys), "0.1"}, "GIẰNG MÓNG")
                MDLL_TKL.ThemHangMuc(data, stt, 12, 26, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.BT_LOTs, Function(g) g.BT_LOT, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), (CDbl(g.B1 + g.B + g.B2) + 0.2).ToString(kys), "0.1"}, "GIẰNG MÓNG")
            End If

            '2 - Giằng móng xây gạch (loại 1)
            Dim Giang_mong_xaygach = (From g In SYS_LIST_GIANG_MONG Where g.LOAI_GIANG = 1).ToList
            ' Masonry rows take only beams of that type, with width B1 + B + B2 and height H2.
            ' Brick uses item 27 and stone uses item 28.
            If Giang_mong_xaygach.Any Then

                MDLL_TKL.ThemHangMuc(data, stt, 27, 27, Ma, tencv, dv, Dg, DKL, Giang_mong_xaygach, Function(g) g.Ten, Function(g) g.XAYs, Function(g) g.XAY, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), CDbl(g.B1 + g.B + g.B2).ToString(kys), g.H2.ToString(kys)}, "GIẰNG MÓNG")

            End If

            '3 - Giằng móng xây đá (loại 2)
            Dim Giang_mong_xayda = (From g In SYS_LIST_GIANG_MONG Where g.LOAI_GIANG = 2).ToList
            If Giang_mong_xayda.Any Then


                MDLL_TKL.ThemHangMuc(data, stt, 28, 28, Ma, tencv, dv, Dg, DKL, Giang_mong_xayda, Function(g) g.Ten, Function(g) g.XAYs, Function(g) g.XAY, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), CDbl(g.B1 + g.B + g.B2).ToString(kys), g.H2.ToString(kys)}, "GIẰNG MÓNG")
            End If

            ' Formwork, rebar and concrete rows cover all beams, whatever their masonry type.
            MDLL_TKL.ThemHangMuc(data, stt, 29, 29, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.VKs, Function(g) g.VK, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), g.B.ToString(kys), g.H1.ToString(kys)}, "GIẰNG MÓNG")
            ' Rebar rows carry only name and count, because their quantity comes from the
            ' looked-up mass rather than from dimensions.
            MDLL_TKL.ThemHangMuc(data, stt, 30, 30, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.THEPs, Function(g) g.THEP, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), "", "", ""}, "GIẰNG MÓNG")
            MDLL_TKL.ThemHangMuc(data, stt, 31, 31, Ma, tencv, dv, Dg, DKL, SYS_LIST_GIANG_MONG, Function(g) g.Ten, Function(g) g.BETONGs, Function(g) g.BETONG, Function(g) New List(Of String) From {g.Ten, g.SL.ToString(kys), g.L.ToString(kys), g.B.ToString(kys), g.H1.ToString(kys)}, "GIẰNG MÓNG")

            ' The total is taken from the finished rows, so it has to follow every row insertion.
            Dim tong As Double = MDLL_TKL.TinhTongCong(data)
            ' The "#,###" format adds group separators (1234567 gives 1,234,567) and prints
            ' nothing for a total of 0.
            If txt_tong_gia_tri_cong_trinh IsNot Nothing Then txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần móng là: " & tong.ToString("#,###") & " VNĐ"
            ' The grid is rebound only when at least one row exists beyond the header. Otherwise
            ' it keeps its previous source.
            If data.Count > 1 Then dtg_Tong_KL.ItemsSource = MDLL_TKL.TaoDataTable(data).DefaultView
        Catch ex As Exception
            ' The stack trace is shown together with the message.
            System.Windows.MessageBox.Show("Lỗi tính khối lượng giằng móng: " & ex.Message & vbCrLf & ex.StackTrace, "Lỗi")
        End Try
    End Sub

End Class
