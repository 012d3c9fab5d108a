Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.DuToan
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Shop_Thep_Dam
Imports vallavan.Shop_Thep_Dam.Draws

Public Class frmKLDamShop
    Dim DMS As New List(Of DuToan.DinhMuc)
    Public DKL As New List(Of DuToan.DinhMuc)
    Dim DGT As New List(Of DuToan.DinhMuc)
    ''' <summary>
    ''' Builds the table as a header row, then for each priced item one summary row of seven cells
    ''' followed by its detail rows of five cells. Each item's total is also written back into DKL
    ''' through UpdateDM. Every beam needs at least one span, because Nhips(0) is read
    ''' unconditionally.
    ''' </summary>
    Public Sub Lay_khoi_luong_MB(dams As List(Of vallavan.Shop_Thep_Dam.DamBT), thepsan As List(Of Mat_Bang_Dam.CauKienInfor))
        Dim bang_tong_hop As New List(Of List(Of String))
        Dim dong_tieu_de As New List(Of String)
        dong_tieu_de.Add("STT")
        dong_tieu_de.Add("Mã hiệu")
        dong_tieu_de.Add("Nội dung công việc")
        dong_tieu_de.Add("Đơn vị")
        dong_tieu_de.Add("Khối lượng")
        dong_tieu_de.Add("Đơn giá")
        dong_tieu_de.Add("Thành tiền")
        dong_tieu_de.Add("Tên")
        dong_tieu_de.Add("Số lượng")
        dong_tieu_de.Add("Dài")
        dong_tieu_de.Add("Rộng")
        dong_tieu_de.Add("Cao")
        bang_tong_hop.Add(dong_tieu_de)
        DGT = DuToan.TaiFileDinhMuc.TaiFileGiaThang()
        DMS = DuToan.TaiFileDinhMuc.TaiFile(Nothing) 'ko truyen gi => Lay gia VLXD
        ' DMS must be loaded before DKL, since DKL is built from it, and Calculate needs all three
        ' lists.
        DKL = DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)
        Dim cpGT = Microsoft.VisualBasic.GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpGT", "10.9")
        Dim cpLN = Microsoft.VisualBasic.GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpLN", "12.0")
        Dim cpVAT = Microsoft.VisualBasic.GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpVAT", "8.0")
        ' A setting that fails to parse becomes 0 through the fallback argument.
        DuToan.TinhDonGia.Calculate(DKL, DMS, DGT, Maths.CDouble(cpGT, 0), Maths.CDouble(cpLN, 0), Maths.CDouble(cpVAT, 0))
        'Sẽ tìm đơn giá theo MaHieu sẽ ảnh hưởng đến File định mức!!! => Đơn giá tổng hợp và bảng thống kê chi phí không đúng!!!

        Dim Gia_San_Pham = DKL.Select(Function(x) x.DonGia).ToList
        Dim Ma_San_pham = DKL.Select(Function(x) x.MaHieu).ToList
        Dim Ten_San_pham = DKL.Select(Function(x) x.TenCongViec).ToList
        Dim Don_Vi_San_pham = DKL.Select(Function(x) x.DonVi).ToList
        Dim bang_khoi_luong As New List(Of List(Of String))
        '
        Dim tong_KL_dam As Double = 0
        Dim stt = 1
        For Each dm In DKL
            ' Every item starts at zero, so items not updated below stay at zero in DKL and in the
            ' exported file.
            dm.KhoiLuong = 0
        Next
        Dim format_L = "0.00#" 'M3 16 số lẻ, 0.00# -> #.016 
        Dim format_m = "0.######"
        Dim format_m2 = "0.####"
        For Each dam In dams 'Nhóm cho 1 dầm nhịp biên hoặc nhịp giữa
            dam.TenDam = dam.Nhips(0).TenDam
            dam.SL = CInt(dam.Nhips(0).SL)
            ' A single span takes both end allowances, e.g. L=5000, G1=200, G2=200 gives LVK=5400.
            If dam.Nhips.Count = 1 Then dam.Nhips(0).LVK = dam.Nhips(0).L + dam.Nhips(0).G1 + dam.Nhips(0).G2
            ' Of two spans, the taller one takes both end allowances and the shorter one only its
            ' outer end.
            If dam.Nhips.Count = 2 Then
                'TH dầm đơn 2 nhịp có chênh cao độ => nối dưới thì ko cộng G1, G2
                If dam.Nhips(0).H > dam.Nhips(1).H Then
                    'tang 1 hoi, giam mot cai
                    dam.Nhips(0).LVK = dam.Nhips(0).L + dam.Nhips(0).G1 + dam.Nhips(0).G2
                    dam.Nhips(1).LVK = dam.Nhips(1).L + dam.Nhips(1).G2
                Else  'giam 1 hoi tang 1 cai
                    dam.Nhips(0).LVK = dam.Nhips(0).L + dam.Nhips(0).G1
                    dam.Nhips(1).LVK = dam.Nhips(1).L + dam.Nhips(1).G1 + dam.Nhips(1).G2
                End If
            ElseIf dam.Nhips.Count > 2 Then
                'TH dầm liên tục 3 nhịp , ko cộng G1, G2 giữa
                'I. N1
                dam.Nhips(0).LVK = dam.Nhips(0).L + dam.Nhips(0).G1
                'I. N2-N(n)
                dam.Nhips(dam.Nhips.Count - 1).LVK = dam.Nhips(dam.Nhips.Count - 1).L + dam.Nhips(dam.Nhips.Count - 1).G2
                ' Middle spans start from L alone and take G2 only when taller than the next span,
                ' and G1 only when taller than the previous one.
                For i = 1 To dam.Nhips.Count - 2 '(Nhip giua)
                    dam.Nhips(i).LVK = dam.Nhips(i).L
                    If dam.Nhips(i).H > dam.Nhips(i + 1).H Then
                        dam.Nhips(i).LVK += dam.Nhips(i).G2
                    Else
                        ' On the last pass, if this span is not taller, the end span also receives
                        ' its own G1.
                        If i = dam.Nhips.Count - 2 Then   'nhịp cuối G2 ko giảm độ cao đầu, G2 giảm độ cao đầu, giảm 1 đầu tiên
                            dam.Nhips(i + 1).LVK += dam.Nhips(i + 1).G1
                        End If
                    End If
                    If dam.Nhips(i).H > dam.Nhips(i - 1).H Then  'Nhịp trước giảm độ cao đầu, giảm 1 đầu tiên
                        dam.Nhips(i).LVK += dam.Nhips(i).G1
                    Else
                        If i = 1 Then
                            ' The first joint goes to the first span when it is strictly taller; on
                            ' equal heights the second span takes it.
                            If dam.Nhips(0).H > dam.Nhips(1).H Then
                                dam.Nhips(0).LVK += dam.Nhips(0).G2
                            Else
                                dam.Nhips(1).LVK += dam.Nhips(1).G1
                            End If
                        End If
                        'nhịp sau giảm độ cao đầu, giảm 1 đầu tiên (vừa nhận G1 của nhịp trước và cũng nhận G2 của nhịp sau)
                    End If
                Next
            End If
        Next

        ' The id is a position in DKL, not a code, so the norm file must keep this item at index
        ' 64, the next at 65 and the steel at 66.
        Dim id = 64 'Ma hieu CX23071
        'Chỗ này là Me chi phí vật liệu/1m3, được lưu đầu bảng thống kê chi phí/Lưu bên file định mức dam_t_sxcad (DKL)
        dong_tieu_de = New List(Of String)
        dong_tieu_de.Add(stt.ToString)
        dong_tieu_de.Add(Ma_San_pham(id))
        dong_tieu_de.Add(Ten_San_pham(id))
        dong_tieu_de.Add(Don_Vi_San_pham(id))
        bang_khoi_luong = New List(Of List(Of String))
        '
        'Me chi phí khối lượng BT dầm
        tong_KL_dam = 0
        stt += 1
        For Each dam In dams
            Dim dong_chi_tiet = New List(Of String)
            dong_chi_tiet.Add("")
            dong_chi_tiet.Add("")
            ' Inputs are in mm, so mm² × 0.000001 gives m², e.g. LVK=5000, H-HS=400, L=5000,
            ' B=200: 4,000,000 + 1,000,000 = 5,000,000 mm² = 5 per unit of SL.
            Dim KL_Dam = dam.SL * dam.Nhips.Sum(Function(x) x.LVK * 2 * (x.H - x.HS) + x.L * x.B) * 0.000001
            'Chi tiết tên dầm trong Me chi phí
            dong_chi_tiet.Add(dam.TenDam & dam.SL.ToString(" (SL0)") & ": " & dam.SL & "*(" & String.Join(" + ", dam.Nhips.Select(Function(x) "(" & (0.001 * x.LVK).ToString(format_m) & "*2*" & (0.001 * (x.H - x.HS)).ToString(format_m) & "+" & (0.001 * x.L).ToString(format_m) & "*" & (0.001 * x.B).ToString(format_m) & ")")) & ") = " & ToStr(KL_Dam, 2))
            dong_chi_tiet.Add("")
            dong_chi_tiet.Add("")
            tong_KL_dam = tong_KL_dam + KL_Dam
            bang_khoi_luong.Add(dong_chi_tiet)
        Next
        Dim DM_BT_DAM = DKL(id)
        'biến tạm dùng để cập nhật khối lượng cuội đệm theo %centan và khối lượng BT thực tế
        dong_tieu_de.Add(ToStr(tong_KL_dam, 2))
        ' The "#,###" format prints zero as an empty string, so a zero-cost item leaves its amount
        ' cell blank.
        dong_tieu_de.Add(Gia_San_Pham(id).ToString("#,###"))
        dong_tieu_de.Add((Gia_San_Pham(id) * tong_KL_dam).ToString("#,###"))
        bang_tong_hop.Add(dong_tieu_de)
        bang_tong_hop.AddRange(bang_khoi_luong)
        DuToan.TaiFileDinhMuc.UpdateDM(DM_BT_DAM, tong_KL_dam, "PHẦN DẦM", bang_khoi_luong.Select(Function(x) String.Join("", x)).ToList)


        'Me chi phí Mat ván khuôn dầm
        id = 65
        dong_tieu_de = New List(Of String)
        dong_tieu_de.Add(stt.ToString)
        dong_tieu_de.Add(Ma_San_pham(id))
        dong_tieu_de.Add(Ten_San_pham(id))
        dong_tieu_de.Add(Don_Vi_San_pham(id))
        bang_khoi_luong = New List(Of List(Of String))
        tong_KL_dam = 0
        For Each dam In dams
            Dim dong_chi_tiet = New List(Of String)
            dong_chi_tiet.Add("")
            dong_chi_tiet.Add("")
            ' mm³ × 0.000000001 gives m³, e.g. 5000 × 400 × 200 = 400,000,000 mm³ = 0.4.
            Dim KL_Dam = dam.SL * dam.Nhips.Sum(Function(x) x.LVK * (x.H - x.HS) * x.B) * 0.000000001
            'Chi tiết đáy tên dầm trong Me chi phí
            dong_chi_tiet.Add(dam.TenDam & dam.SL.ToString(" (SL0)") & ": " & dam.SL & "*(" & String.Join(" + ", dam.Nhips.Select(Function(x) (0.001 * x.LVK).ToString(format_m) & "*" & (0.001 * x.B).ToString(format_m) & "*" & (0.001 * (x.H - x.HS)).ToString(format_m))) & ") = " & ToStr(KL_Dam, 2))
            dong_chi_tiet.Add("")
            dong_chi_tiet.Add("")
            tong_KL_dam = tong_KL_dam + KL_Dam
            bang_khoi_luong.Add(dong_chi_tiet)
        Next
        'biến tạm dùng để cập nhật khối lượng cuội đệm theo %centan và khối lượng BT thực tế
        DM_BT_DAM = DKL(id)
        dong_tieu_de.Add(ToStr(tong_KL_dam, 2))
        dong_tieu_de.Add(Gia_San_Pham(id).ToString("#,###"))
        dong_tieu_de.Add((Gia_San_Pham(id) * tong_KL_dam).ToString("#,###"))
        bang_tong_hop.Add(dong_tieu_de)
        bang_tong_hop.AddRange(bang_khoi_luong)
        DuToan.TaiFileDinhMuc.UpdateDM(DM_BT_DAM, tong_KL_dam, "PHẦN DẦM", bang_khoi_luong.Select(Function(x) String.Join("", x)).ToList)

        stt += 1
        'Me chi phi thep dam
        'Chỗ này Me chi phí thép sàn, được lưu đầu bảng thống kê chi phí/Lưu bên file định mức sàn
        id = 66
        ' A missing steel list counts as empty, so mf is 0 and no steel row is added.
        If thepsan Is Nothing Then thepsan = New List(Of CauKienInfor)
        Dim mf = thepsan.Sum(Function(x) (DocBangTongHopThep.D10(x.Steels) + DocBangTongHopThep.D18(x.Steels) + DocBangTongHopThep.D18p(x.Steels)))
        ' Steel below 0.01 adds no row and leaves the steel item at zero in DKL.
        If mf > 0.01 Then
            dong_tieu_de = New List(Of String)
            dong_tieu_de.Add(stt.ToString)
            dong_tieu_de.Add(Ma_San_pham(id))
            dong_tieu_de.Add(Ten_San_pham(id))
            dong_tieu_de.Add(Don_Vi_San_pham(id))
            bang_khoi_luong = New List(Of List(Of String))
            tong_KL_dam = 0
            Dim dong_chi_tiet = New List(Of String)
            dong_chi_tiet.Add("")
            dong_chi_tiet.Add("")
            dong_chi_tiet.Add("Tổng thép: " & ToStr(mf, 2) & " = " & ToStr(mf, 2))
            dong_chi_tiet.Add("")
            dong_chi_tiet.Add("")
            tong_KL_dam = tong_KL_dam + mf
            bang_khoi_luong.Add(dong_chi_tiet)
            'biến tạm dùng để cập nhật khối lượng cuội đệm theo %centan và khối lượng BT thực tế
            dong_tieu_de.Add(ToStr(tong_KL_dam, 2))
            dong_tieu_de.Add(Gia_San_Pham(id).ToString("#,###"))
            dong_tieu_de.Add((Gia_San_Pham(id) * tong_KL_dam).ToString("#,###"))
            bang_tong_hop.Add(dong_tieu_de)
            bang_tong_hop.AddRange(bang_khoi_luong)
            DM_BT_DAM = DKL(id)
            DuToan.TaiFileDinhMuc.UpdateDM(DM_BT_DAM, tong_KL_dam, "PHẦN DẦM", bang_khoi_luong.Select(Function(x) String.Join("", x)).ToList)
        End If
        Dim gia_tri_cong_trinh = 0.0
        For Each row In bang_tong_hop.Skip(1)
            ' Only summary rows carry an amount. The text is converted back with the current
            ' culture, so the total adds up the rounded, grouped values that are shown, not the
            ' exact products.
            If row.Count >= 6 AndAlso row(6) <> "" Then gia_tri_cong_trinh += row(6)
        Next
        txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần dầm là: " & gia_tri_cong_trinh.ToString("#,###") & " VNĐ"


        If bang_tong_hop.Count > 1 Then
            Data123.Rows.Clear()
            For Each row In bang_tong_hop
                ' The column headers are hidden, so the header row from bang_tong_hop is shown as
                ' the first grid row.
                Data123.Rows.Add(row.ToArray)
            Next
        End If
    End Sub

    Private Sub btn_xuat_excel_Click(sender As Object, e As EventArgs) Handles btn_xuat_excel.Click
        Dim lR As Active_main = New Active_main()
        ' If the licence check fails, the activation dialog opens and the export is not run.
        If lR.Kiem_Tra_Ban_Quyen99 = False Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(lR) : Exit Sub
        mdl_dung_chung_du_toan.Xuat_tl_excel_New251224(Data123)
    End Sub

    Private Sub btn_copy_excel_Click(sender As Object, e As EventArgs) Handles btn_copy_excel.Click
        Dim lR As Active_main = New Active_main()
        If lR.Kiem_Tra_Ban_Quyen99 = False Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(lR) : Exit Sub
        '----------------------------------------------------------------------------
        If Data123.Rows.Count = 0 Then Exit Sub
        Dim clipboardText As New List(Of String)
        For Each row As DataGridViewRow In Data123.Rows
            Dim rowText As New List(Of String)
            For Each cell As DataGridViewCell In row.Cells
                rowText.Add(If(cell.Value Is Nothing, "", cell.Value.ToString))
            Next
            clipboardText.Add(String.Join(vbTab, rowText))
        Next
        ' Tabs between cells and line feeds between rows let a paste into Excel split the text
        ' into cells and rows.
        System.Windows.Clipboard.SetText(String.Join(vbLf, clipboardText))
        System.Windows.MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!",
                "Thông báo!")
    End Sub

    Private Sub btn_Ex_Espro_Click(sender As Object, e As EventArgs) Handles btn_Ex_Espro.Click
        Dim Init_Path = vallavan.DuToan.Files.GetSavePath(Me.GetType.FullName, "ExportPath", "", "", "ESPro quantity file (*.esp)|*.esp", True)
        ' An empty or Nothing path ends the handler without writing anything.
        If Init_Path Is Nothing OrElse Init_Path = "" Then Exit Sub
        'LƯU ĐƯỜNG DẪN
        If IO.File.Exists(Init_Path) Then IO.File.Delete(Init_Path)
        ' This serializes DKL as left by the last Lay_khoi_luong_MB run. Before any run DKL is an
        ' empty list, so the file holds "[]".
        If Not IO.File.Exists(Init_Path) Then Call IO.File.WriteAllText(Init_Path, Newtonsoft.Json.JsonConvert.SerializeObject(DKL))
    End Sub
End Class
