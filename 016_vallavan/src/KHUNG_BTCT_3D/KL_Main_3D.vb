Imports vallavan.DuToan

Namespace KHUNG_BTCT_3D
    ''' <summary>
    ''' Điểm entry chính — TinhVaHienThi
    ''' Điều phối việc tính khối lượng và hiển thị GUI
    ''' </summary>
    Friend Module KL_Main_3D
        ''' <summary>
        ''' Điểm vào chính – điều phối module tính khối lượng và hiển thị
        ''' </summary>
        Friend Sub TinhVaHienThi(grid As GridSystem,
                                  members As MemberCollection,
                                  slabCells As SlabCellCollection,
                                  foundations As Dictionary(Of String, PilecapDesignData))

            ' Any failure shows a message box, and no result window opens.
            Try
                Dim listKhoiLuongDemo = TaiDonGiaDemo()

                ' ---- Xây dựng lookup ----
                Dim ld = listKhoiLuongDemo.Select(Function(x) x.DonGia).ToList
                Dim lm = listKhoiLuongDemo.Select(Function(x) x.MaHieu).ToList
                Dim lt = listKhoiLuongDemo.Select(Function(x) x.TenCongViec).ToList
                Dim ldv = listKhoiLuongDemo.Select(Function(x) x.DonVi).ToList

                ' ---- Tạo bảng kết quả ----
                Dim listcv As New List(Of List(Of String))()
                ' The header row is always row 0. Every group appends rows in this column order.
                listcv.Add(New List(Of String) From {
                    "STT", "Mã hiệu", "Nội dung công việc", "Đơn vị",
                    "Khối lượng", "Đơn giá", "Thành tiền",
                    "Tên", "Số lượng", "Dài", "Rộng", "Cao"})

                ' Shared by reference through all groups, so row numbers continue across them.
                Dim stt As Integer = 1

                ' ---- Tính từng nhóm cấu kiện ----
                KL_MongCoc_3D.TinhKLMongCoc(foundations, listcv, stt, lm, lt, ldv, ld, listKhoiLuongDemo)
                KL_Cot_3D.TinhKLCot(grid, members, listcv, stt, lm, lt, ldv, ld, listKhoiLuongDemo)
                KL_DamSan_3D.TinhKLDamSan(grid, members, slabCells, listcv, stt, lm, lt, ldv, ld, listKhoiLuongDemo)

                ' ---- Quét thép từ bản vẽ ----
                Dim doQuetThep = System.Windows.MessageBox.Show("Bạn có muốn lấy khối lượng thép không?", "Khối lượng thép",
                                                  System.Windows.MessageBoxButton.YesNo)
                ' Rebar is added only when the user answers Yes.
                If doQuetThep = System.Windows.MessageBoxResult.Yes Then
                    KL_Thep_3D.QuetThep(listcv, stt, lm, lt, ldv, ld, listKhoiLuongDemo)
                End If

                ' ---- Tổng và hiển thị GUI ----
                Dim tongCong = mdll_TKL.TinhTongCong(listcv)
                Dim txt = "Tổng giá trị kết cấu bê tông: " & tongCong.ToString("#,###") & " VNĐ"

                HienThi(listcv, txt)

            Catch ex As Exception
                System.Windows.MessageBox.Show("Lỗi tính khối lượng: " & ex.Message,
                                "KHUNG_BTCT_3D", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
            End Try
        End Sub

        ''' <summary>
        ''' The demo quantity list priced from the norm and monthly price files and the stored
        ''' overhead, profit and VAT, its quantities cleared for a model's members to accumulate.
        ''' </summary>
        Friend Function TaiDonGiaDemo() As List(Of DinhMuc)
            ' ---- Tải dữ liệu đơn giá ----
            Dim pathGia = TaiFileDinhMuc.TaiFileGiaThang()
            Dim listDinhMuc = TaiFileDinhMuc.TaiFile(Nothing)
            Dim listKhoiLuongDemo As List(Of DinhMuc) = CType(TaiFileDinhMuc.TaiFileKhoiLuongDemo(listDinhMuc), List(Of DinhMuc))

            ' ---- Tính đơn giá ----
            Dim VNAME$ = GetType(DinhMuc).GetType.Namespace
            ' Overhead, profit and VAT percentages come from the stored settings. They default
            ' to 10.9, 12.0 and 8.0 when nothing is stored.
            Dim cpGiaThang = Mat_Bang_Dam.Maths.CDouble(
                GetSetting(VNAME, "Setting", "cpGT", "10.9"), 10.9)
            Dim cpLoiNhuan = Mat_Bang_Dam.Maths.CDouble(
                GetSetting(VNAME, "Setting", "cpLN", "12.0"), 12.0)
            Dim cpVAT = Mat_Bang_Dam.Maths.CDouble(
                GetSetting(VNAME, "Setting", "cpVAT", "8.0"), 8.0)
            TinhDonGia.Calculate(listKhoiLuongDemo, listDinhMuc, pathGia,
                                 cpGiaThang, cpLoiNhuan, cpVAT)
            ' Pricing runs first. Quantities are then cleared so only the members of this
            ' model accumulate, while the unit prices stay.
            For Each x In listKhoiLuongDemo : x.KhoiLuong = 0 : Next
            Return listKhoiLuongDemo
        End Function

        ''' <summary>Shows the quantity table (row 0 the header) and its total in KL_du_anWPF.</summary>
        Friend Sub HienThi(listcv As List(Of List(Of String)), txt As String)
            Dim p = New KL_du_anWPF()
            ' With only the header row, no table is loaded, but the total is still shown.
            If listcv.Count > 1 Then
                p.LoadData3D(mdll_TKL.TaoDataTable(listcv))
            End If
            p.txt_tong_gia_tri_cong_trinh.Text = txt
            ' Modeless, so the drawing stays usable while the estimate is open.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowModelessWindow(p)
        End Sub

    End Module
End Namespace
