' Reads stair outlines tagged with THANG_BO xdata from the active AutoCAD drawing, one floor per
' call, and prices them by work item. TKL_ThangBo_VALLAVAN asks for a floor name, selects and
' groups the curves into Thang_Bo objects, and appends the floor to DsTang. It then calls
' TinhKhoiLuong, which rebuilds the whole table from every floor stored so far. Because DsTang
' lives on the instance, each new scan adds to the floors already scanned instead of replacing
' them.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports ExcelDataReader
Imports vallavan.clsETAB
Imports vallavan.Mon
Imports vallavan.mdlMain
Imports vallavan.clsXData
Imports vallavan.mdlThep
Imports System.Windows.Controls
Imports vallavan.DuToan
Imports vallavan.Mat_Bang_Dam
Imports System.Windows

Public Class TKL_Thang_Bo
    ''' <summary>
    ''' DMS, DKL and DGT are reloaded from file on every TinhKhoiLuong call; DKL is public and keeps
    ''' the quantities written by UpdateDM after the last calculation.
    ''' </summary>
    Private DMS As New List(Of Global.vallavan.DuToan.DinhMuc)
    Public DKL As New List(Of Global.vallavan.DuToan.DinhMuc)
    Private DGT As New List(Of Global.vallavan.DuToan.DinhMuc) 'dgt = đơn giá tổng

    ' Biến dùng để lưu trữ danh sách các tầng thang bộ
    Private DsTang As New List(Of AlvoRiaInfo)

    ' Class nội bộ để lưu trữ thông tin của một tầng thang bộ
    Private Class AlvoRiaInfo
        Public TenTang As String
        ''' <summary>
        ''' These are grouped stairs, one entry per group of identical stairs; position in this list
        ''' plus one is the number shown after the stair name.
        ''' </summary>
        Public ThangBos As List(Of mdl_class_CauKien.Thang_Bo)
    End Class

    ''' <summary>
    ''' Fills dtg_Tong_KL with the priced table and writes the grand total into
    ''' txt_tong_gia_tri_cong_trinh.
    ''' </summary>
    Public Sub TKL_ThangBo_VALLAVAN(dtg_Tong_KL As DataGrid, txt_tong_gia_tri_cong_trinh As TextBox)
        ' --- BƯỚC 1: Hỏi tên Tầng hoặc Cao độ để người dùng quản lý ---
        Dim tenTang As String = InputBox("Nhập tên tầng (VD: Tầng 1, Tầng 2, ...):", "Quét Thang bộ", "Tầng " & (DsTang.Count + 1).ToString())
        ' A blank name, or Cancel, which makes InputBox return an empty string, stops the command
        ' before anything is stored.
        If String.IsNullOrWhiteSpace(tenTang) Then
            Exit Sub
        End If

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        ' --- BƯỚC 2: Chọn đối tượng Thang bộ ---
        Dim filterList As TypedValue() = New TypedValue() {
        New TypedValue(CInt(DxfCode.Start), "*LINE"),
        New TypedValue(CInt(DxfCode.XDataStart)),
        New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "THANG_BO")
    }
        ' The filter accepts only entities whose type matches *LINE and that carry xdata
        ' registered under THANG_BO.
        Dim selRes As PromptSelectionResult = ed.GetSelection(New SelectionFilter(filterList))
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim thangbos As New List(Of mdl_class_CauKien.Thang_Bo)

        Using tr = db.TransactionManager.StartTransaction()
            Dim _lines As New List(Of Curve)
            For Each acedSS As SelectedObject In selRes.Value
                Dim ln = TryCast(tr.GetObject(acedSS.ObjectId, OpenMode.ForRead), Curve)
                ' Entities without bounds are skipped because the sort below reads Bounds.Value.
                If ln IsNot Nothing AndAlso ln.GetXDataForApplication("THANG_BO") IsNot Nothing Then
                    If ln.Bounds Is Nothing Then Continue For
                    _lines.Add(ln)
                End If
            Next

            ' Sắp xếp đối tượng để gom nhóm thang bộ
            Dim listLine As List(Of ThangInfo) = _lines.OrderBy(Function(x) Math.Round(x.Bounds.Value.Center.X, 1)) _
                                                           .ThenBy(Function(x) Math.Round(-x.Bounds.Value.Center.Y, 1)) _
                                                           .Select(Function(x) New ThangInfo(x)).ToList

            ' listLine is ordered left to right by centre X rounded to 0.1, then top to bottom by
            ' negated Y, so the first stair of each group is the one met first in that order.
            Dim Dsthang As New List(Of ThangInfo)
            'Gop Thang bang nhau
            For Each line As ThangInfo In listLine
                ' Stairs merge only when L2, H1 and thep are exactly equal; the first match stays
                ' as the representative, gains one Count per later match, and collects every
                ' member curve in CVS.
                Dim y = Dsthang.FirstOrDefault(Function(x) x.L2 = line.L2 AndAlso x.H1 = line.H1 AndAlso x.thep = line.thep)
                If y IsNot Nothing Then
                    y.Count += 1
                    y.CVS.Add(line.Curve)
                Else
                    Dsthang.Add(line)
                    ' CVS is created only for a new group, so later matches add their curves to
                    ' the representative's collection.
                    line.CVS = New DBObjectCollection
                    line.CVS.Add(line.Curve)
                End If
            Next
            For Each o As ThangInfo In Dsthang
                ' Conversion happens inside the transaction while the curves are still open.
                thangbos.Add(o.ToThang_bo)
            Next

            tr.Commit()
        End Using

        ' If no stair was found, the floor is not stored and the table is left as it was.
        If thangbos.Count = 0 Then
            MessageBox.Show("Không tìm thấy thang bộ nào.", "Thông báo")
            Exit Sub
        End If

        ' --- BƯỚC 5: Lưu trữ dữ liệu ---
        Dim newTang As New AlvoRiaInfo With {
            .TenTang = tenTang,
            .ThangBos = thangbos
        }
        ' Floor names are not checked for duplicates, so entering the same name twice stores two
        ' floors with that name.
        DsTang.Add(newTang)

        ' Gọi hàm tính toán khối lượng tổng hợp
        TinhKhoiLuong(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh)
    End Sub

    Private Sub TinhKhoiLuong(dtg_Tong_KL As DataGrid, txt_tong_gia_tri_cong_trinh As TextBox)
        ' Any exception, including a DKL list too short for the indexes below, is shown with its
        ' stack trace, and the grid is not updated.
        Try

            ' The header has 12 columns; summary rows fill only the first seven, while detail rows
            ' fill all 12.
            Dim A As New List(Of List(Of String))
            Dim S As New List(Of String) From {"STT", "Mã hiệu", "Nội dung công việc", "Đơn vị", "Khối lượng",
                                               "Đơn giá", "Thành tiền",
            "Tên", "Số lượng", "Dài", "Rộng", "Cao"}
            A.Add(S)
            Dim STT As Integer = 1
            DGT = Global.vallavan.DuToan.TaiFileDinhMuc.TaiFileGiaThang
            DMS = Global.vallavan.DuToan.TaiFileDinhMuc.TaiFile(Nothing)
            DKL = Global.vallavan.DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)
            ' The three percentages come from saved settings, with defaults of 10.9, 12.0 and 8.0
            ' when none are stored.
            Dim cpGT As String = GetSetting(GetType(Global.vallavan.DuToan.DinhMuc).GetType.Namespace, "Setting", "cpGT", "10.9")
            Dim cpLN As String = GetSetting(GetType(Global.vallavan.DuToan.DinhMuc).GetType.Namespace, "Setting", "cpLN", "12.0")
            Dim cpVAT As String = GetSetting(GetType(Global.vallavan.DuToan.DinhMuc).GetType.Namespace, "Setting", "cpVAT", "8.0")
            Global.vallavan.DuToan.TinhDonGia.Calculate(DKL, DMS, DGT,
                                     Maths.CDouble(cpGT, 0),
                                     Maths.CDouble(cpLN, 0),
                                     Maths.CDouble(cpVAT, 0))
            ' These lists are taken after Calculate, so DonGia already holds the computed unit
            ' prices.
            Dim DonGias As List(Of Double) = DKL.Select(Function(x) x.DonGia).ToList
            Dim MaHieus As List(Of String) = DKL.Select(Function(x) x.MaHieu).ToList
            Dim TenCongViecs As List(Of String) = DKL.Select(Function(x) x.TenCongViec).ToList
            Dim DonVis As List(Of String) = DKL.Select(Function(x) x.DonVi).ToList

            ' Quantities are zeroed so that the items updated below carry only this run's totals.
            For Each dmv As Global.vallavan.DuToan.DinhMuc In DKL
                dmv.KhoiLuong = 0
            Next
            ' Ánh xạ các vị trí trong file Demo với tên vật liệu


            ' Xử lý từng loại vật liệu
            Dim VatLieuInfo As New List(Of Tuple(Of Integer, String)) From {
    Tuple.Create(74, "VÁN KHUÔN"),
    Tuple.Create(75, "THÉP"),
    Tuple.Create(76, "BÊ TÔNG")
}

            ' Each tuple maps a fixed position in DKL to the material it represents; positions 74
            ' to 76 must exist in DKL.
            For Each vatLieu In VatLieuInfo
                Dim demo As Integer = vatLieu.Item1
                S = New List(Of String)
                S.Add(STT.ToString)
                S.Add(MaHieus(demo))
                S.Add(TenCongViecs(demo))
                S.Add(DonVis(demo))
                ' --- Tính tổng KL và tạo chi tiết bổ sung ---
                Dim vlDetail As New List(Of List(Of String))
                Dim TongKL As Double = 0
                ' STT numbers only the summary rows: 1, 2 and 3.
                STT += 1

                ' --- Duyệt qua từng tầng thang bộ ---
                For Each tang As AlvoRiaInfo In DsTang
                    Dim tenTangPrefix As String = tang.TenTang & "."
                    ' --- Duyệt qua từng thang bộ trong tầng ---
                    For Each thangbo In tang.ThangBos
                        Dim iThang As Integer = tang.ThangBos.IndexOf(thangbo) + 1

                        ' Tạo dòng chi tiết bổ sung
                        Dim detailRow As New List(Of String)
                        detailRow.Add("")
                        detailRow.Add("")

                        ' Nội dung công việc [Chi tiết con]: "1: VK1 = 35,96 m2"
                        Dim kl_ct As String = ""
                        Dim sl_detail As Double = 0 ' Giá trị số lượng

                        ' Each material uses its own pair of values: the expression text for the
                        ' detail line and the number added to the total.
                        Select Case demo
                            Case 74 : kl_ct = thangbo.VK1s : sl_detail = thangbo.VK1
                            Case 75 : kl_ct = thangbo.thep1s : sl_detail = thangbo.thep1
                            Case 76 : kl_ct = thangbo.BT1s : sl_detail = thangbo.BT1
                        End Select

                        ' For floor "Tầng 1", stair name "T" and the first stair, the line reads
                        ' "Tầng 1.T1: <expression> = <value>".
                        detailRow.Add(tenTangPrefix & thangbo.Ten_thang & iThang & ": " & kl_ct & " = " & Draws.ToStr(sl_detail, 2))

                        ' Các cột Đơn vị, Khối lượng
                        detailRow.Add("")
                        detailRow.Add("")

                        ' Cộng tổng khối lượng
                        TongKL += sl_detail

                        ' Các cột Đơn giá, Thành tiền
                        detailRow.Add("")
                        detailRow.Add("")

                        ' The Name column repeats the floor-and-stair label without the
                        ' expression.
                        detailRow.Add(tenTangPrefix & thangbo.Ten_thang & iThang) ' Tên
                        detailRow.Add(thangbo.sl_thang.ToString)
                        detailRow.Add(thangbo.L2.ToString("0.###")) ' Dài
                        detailRow.Add(thangbo.B1.ToString("0.###")) ' Rộng
                        detailRow.Add(thangbo.H1.ToString("0.###")) ' Cao

                        vlDetail.Add(detailRow)
                    Next
                Next
                ' TongKL sums every stair on every floor; for example, details of 10 and 5.5 give
                ' 15.5.
                S.Add(Draws.ToStr(TongKL, 2))
                S.Add(DonGias(demo).ToString("#,###")) ' Đơn giá
                ' The cost is unit price times total; for example, 1,000 × 15.5 gives 15,500. The
                ' "#,###" format yields an empty string when the result is zero.
                S.Add((DonGias(demo) * TongKL).ToString("#,###")) ' Thành tiền

                ' Thêm các dòng chi tiết bổ sung
                A.Add(S)
                A.AddRange(vlDetail)

                ' Taking Count - 5 keeps the first seven columns of each 12-column detail row;
                ' only the third of these is filled, so each joined string is the detail text.
                Global.vallavan.DuToan.TaiFileDinhMuc.UpdateDM(DKL(demo), TongKL, "THANG BỘ", vlDetail.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
            Next


            ' The total is computed from the finished table A, header included.
            Dim tong_tien_phan_Thang_bo As Double = mdll_TKL.TinhTongCong(A)
            If txt_tong_gia_tri_cong_trinh IsNot Nothing Then
                txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần Thang bộ là: " & tong_tien_phan_Thang_bo.ToString("#,###") & " VNĐ"
            End If
            If A.Count() > 1 Then dtg_Tong_KL.ItemsSource = mdll_TKL.TaoDataTable(A).DefaultView
        Catch ex As Exception
            MessageBox.Show("Lỗi tính khối lượng thang bộ: " & ex.Message & vbCrLf & ex.StackTrace, "Lỗi")
        End Try
    End Sub
End Class
