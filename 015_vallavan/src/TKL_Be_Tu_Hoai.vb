' Collects BE_PHOT-tagged polylines from the active drawing and turns them into a priced quantity
' table shown in a WPF grid. TKL_Be_VALLAVAN asks for a group name, selects and filters the
' polylines, sorts them, merges identical ones and appends the resulting Be_Phot list to DsTang.
' TinhKhoiLuong then reloads norms and prices, rebuilds every row from all groups gathered so far,
' writes totals back into DKL and fills the grid and text box. DsTang persists between calls, so
' each scan adds a group and the table always covers every earlier scan.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.DuToan
Imports vallavan.Mat_Bang_Dam
Imports System.Windows
Imports System.Windows.Controls

Public Class TKL_Be_Tu_Hoai
    ''' <summary>
    ''' DMS, DKL and DGT are reloaded on every TinhKhoiLuong call; DKL is public and afterwards
    ''' holds the totals passed to UpdateDM.
    ''' </summary>
    Private DMS As New List(Of DinhMuc)
    Public DKL As New List(Of DinhMuc)
    Private DGT As New List(Of DinhMuc)
    ''' <summary>
    ''' One entry per successful scan, in scan order; entries are never removed.
    ''' </summary>
    Private DsTang As New List(Of TangBeInfo)

    ''' <summary>
    ''' Pairs the user-entered name with the Be_Phot list from one selection.
    ''' </summary>
    Private Class TangBeInfo
        Public TenTang As String
        Public BePhots As List(Of mdl_class_CauKien.Be_Phot)
    End Class

    Public Sub TKL_Be_VALLAVAN(ByVal dtg_Tong_KL As DataGrid, txt_tong_gia_tri_cong_trinh As TextBox)
        ' Default name counts existing groups: after two scans it offers "Bể 3". A blank name or
        ' cancel returns before any selection.
        Dim ten As String = InputBox("Nhập tên (VD: Bể 1, Tầng 1, ...):", "Quét Bể tự hoại", "Bể " & (DsTang.Count + 1).ToString())
        If String.IsNullOrWhiteSpace(ten) Then Return

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        ' DXF code 1001 matches the xdata application name, so only polylines carrying BE_PHOT
        ' xdata pass the filter.
        Dim psr As PromptSelectionResult = ed.GetSelection(New SelectionFilter({
            New TypedValue(DxfCode.Start, "*POLYLINE"),
            New TypedValue(DxfCode.XDataStart),
            New TypedValue(1001, "BE_PHOT")
        }))
        If psr.Status <> PromptStatus.OK Then Return

        Dim db = HostApplicationServices.WorkingDatabase
        Dim be_phots As New List(Of mdl_class_CauKien.Be_Phot)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim kqcurve As New List(Of Curve)
            For Each id As SelectedObject In psr.Value
                Dim pl = TryCast(tr.GetObject(id.ObjectId, OpenMode.ForRead), Curve)
                ' Bounds is checked here because the sort below reads Bounds.Value; curves without
                ' extents are skipped.
                If pl IsNot Nothing AndAlso pl.GetXDataForApplication("BE_PHOT") IsNot Nothing AndAlso pl.Bounds.HasValue Then
                    kqcurve.Add(pl)
                Else
                    Continue For
                End If
            Next

            ' Orders by centre X rounded to 0.1, then by Y descending through the negation.
            ' Centres (10.04, 5) and (10.02, 8) both round to X 10.0, so the one at Y 8 comes
            ' first.
            Dim kqs = kqcurve.OrderBy(Function(x) Math.Round(x.Bounds.Value.Center().X, 1)) _
            .ThenBy(Function(x) Math.Round(-x.Bounds.Value.Center().Y, 1)) _
            .Select(Function(x) New BePhotInfor(x)).ToList()

            Dim kqs_ans As New List(Of BePhotInfor)
            For Each x In kqs
                ' Items with exactly equal L1, L2 and tong_kl_thep merge into the first one seen,
                ' which keeps its position and gains Count and curve.
                Dim tim = kqs_ans.FirstOrDefault(Function(y) y.L1 = x.L1 AndAlso y.L2 = x.L2 AndAlso y.tong_kl_thep = x.tong_kl_thep)
                If tim IsNot Nothing Then
                    tim.Count += 1
                    tim.CVS.Add(x.Curve)
                Else
                    kqs_ans.Add(x)
                    ' Only the first item of each group gets a CVS collection; later duplicates
                    ' only add their curve to it.
                    x.CVS = New DBObjectCollection()
                    x.CVS.Add(x.Curve)
                End If
            Next
            For Each x In kqs_ans
                ' Conversion happens inside the transaction, while the curves are still open.
                be_phots.Add(x.ToBe_Phot)
            Next
            tr.Commit()
        End Using

        ' Nothing found leaves DsTang unchanged and skips recalculation.
        If be_phots.Count = 0 Then
            MessageBox.Show("Không tìm thấy bể tự hoại nào.", "Thông báo")
            Return
        End If

        DsTang.Add(New TangBeInfo() With {.TenTang = ten, .BePhots = be_phots})
        ' Recomputes the whole table from all groups, not only the new one.
        TinhKhoiLuong(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh)
    End Sub

    Private Sub TinhKhoiLuong(ByVal dtg_Tong_KL As DataGrid, txt_tong_gia_tri_cong_trinh As TextBox)
        Try
            Dim lst_lst_kltk As New List(Of List(Of String))
            ' Header has 12 columns; every summary and detail row below is built to the same
            ' width.
            Dim lst_kltk_tam As New List(Of String) From {
                "STT", "Mã hiệu", "Nội dung công việc", "Đơn vị", "Khối lượng",
                "Đơn giá", "Thành tiền", "Tên", "Số lượng", "Dài", "Rộng", "Cao"
            }
            lst_lst_kltk.Add(lst_kltk_tam)

            Dim iSTT As Integer = 1

            DGT = TaiFileDinhMuc.TaiFileGiaThang()
            DMS = TaiFileDinhMuc.TaiFile(Nothing)
            DKL = TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)

            ' Stored settings with string defaults, converted with Maths.CDouble before pricing.
            Dim cpGT As String = GetSetting(GetType(DinhMuc).GetType().Namespace, "Setting", "cpGT", "10.9")
            Dim cpLN As String = GetSetting(GetType(DinhMuc).GetType().Namespace, "Setting", "cpLN", "12.0")
            Dim cpVAT As String = GetSetting(GetType(DinhMuc).GetType().Namespace, "Setting", "cpVAT", "8.0")

            TinhDonGia.Calculate(DKL, DMS, DGT, Maths.CDouble(cpGT, 0.0), Maths.CDouble(cpLN, 0.0), Maths.CDouble(cpVAT, 0.0))
            ' Read after Calculate so prices are final; these lists are indexed by position in
            ' DKL, so each key below must be a valid index.
            Dim lstGiaThanh = DKL.Select(Function(x) x.DonGia).ToList()
            Dim lstMaHieu = DKL.Select(Function(x) x.MaHieu).ToList()
            Dim lstTenCV = DKL.Select(Function(x) x.TenCongViec).ToList()
            Dim lstDvi = DKL.Select(Function(x) x.DonVi).ToList()
            ' Zeroing before the loop means UpdateDM receives only totals from this run.
            For Each dm In DKL
                dm.KhoiLuong = 0.0
            Next
            Dim lst_DK_Need_Tinh = New List(Of Tuple(Of Integer, String)) From {
                Tuple.Create(32, "ĐÀO ĐẤT"),
                Tuple.Create(33, "ĐẮP ĐẤT"),
                Tuple.Create(34, "VK BT LÓT"),
                Tuple.Create(35, "BT LÓT"),
                Tuple.Create(36, "BT ĐÁY"),
                Tuple.Create(37, "XÂY TƯỜNG"),
                Tuple.Create(38, "TRÁT TƯỜNG"),
                Tuple.Create(39, "BT NẮP"),
                Tuple.Create(49, "THÉP BỂ")
            }

            ' Each key yields one numbered summary row followed by one detail row per Be_Phot
            ' across all groups.
            For Each vl In lst_DK_Need_Tinh
                Dim key = vl.Item1
                lst_kltk_tam = New List(Of String)
                lst_kltk_tam.Add(iSTT.ToString())
                lst_kltk_tam.Add(lstMaHieu(key))
                lst_kltk_tam.Add(lstTenCV(key))
                lst_kltk_tam.Add(lstDvi(key))

                Dim lst_lst_Chitiet_tam As New List(Of List(Of String))
                Dim totalKL_Tuong As Double = 0
                iSTT += 1
                For Each tang In DsTang
                    Dim tang_tempt = tang.TenTang & "."
                    For Each be_phot In tang.BePhots
                        ' 1-based position within its group, giving labels such as "Bể 1.Bể2".
                        Dim be_index = tang.BePhots.IndexOf(be_phot) + 1
                        Dim lst_Chitiet_tam As New List(Of String)
                        lst_Chitiet_tam.Add("")
                        lst_Chitiet_tam.Add("")

                        Dim dien_giai As String = ""
                        Dim cong_thuc As Double = 0.0
                        ' Each key picks the matching explanation text and numeric quantity from
                        ' the Be_Phot.
                        Select Case key
                            Case 32
                                dien_giai = be_phot.Dao_dats
                                cong_thuc = Convert.ToDouble(be_phot.Dao_dat)
                            Case 33
                                dien_giai = be_phot.Dap_dats
                                cong_thuc = Convert.ToDouble(be_phot.Dap_dat)
                            Case 34
                                dien_giai = be_phot.vk_lots
                                cong_thuc = Convert.ToDouble(be_phot.vk_lot)
                            Case 35
                                dien_giai = be_phot.bt_lots
                                cong_thuc = Convert.ToDouble(be_phot.bt_lot)
                            Case 36
                                dien_giai = be_phot.bt_days
                                cong_thuc = Convert.ToDouble(be_phot.bt_day)
                            Case 37
                                dien_giai = be_phot.xays
                                cong_thuc = Convert.ToDouble(be_phot.xay)
                            Case 38
                                dien_giai = be_phot.trats
                                cong_thuc = Convert.ToDouble(be_phot.trat)
                            Case 39
                                dien_giai = be_phot.Be_tong_naps
                                cong_thuc = Convert.ToDouble(be_phot.Be_tong_nap)
                            Case 49
                                dien_giai = be_phot.Thep_bes
                                cong_thuc = Convert.ToDouble(be_phot.Thep_be)
                        End Select

                        ' Text reads group, item, explanation and the value formatted by
                        ' Draws.ToStr to 2 places.
                        lst_Chitiet_tam.Add(tang_tempt & "Bể" & be_index & ": " & dien_giai & " = " & Draws.ToStr(cong_thuc, 2))
                        lst_Chitiet_tam.Add("")
                        lst_Chitiet_tam.Add("")

                        ' The summary total sums this quantity over every item in every group.
                        totalKL_Tuong += cong_thuc
                        lst_Chitiet_tam.Add("") 'giathanh
                        lst_Chitiet_tam.Add("") 'thanh tien

                        lst_Chitiet_tam.Add(tang_tempt & "Bể" & be_index)
                        ' The last five columns hold label, count and dimensions; "0.###" shows
                        ' 2.5 as "2.5" and 3.0 as "3".
                        lst_Chitiet_tam.Add(be_phot.sl_be.ToString()) 'sl
                        lst_Chitiet_tam.Add(be_phot.L1.ToString("0.###")) 'dai
                        lst_Chitiet_tam.Add(be_phot.L2.ToString("0.###")) 'rong
                        lst_Chitiet_tam.Add(be_phot.H1.ToString("0.###")) 'cao

                        lst_lst_Chitiet_tam.Add(lst_Chitiet_tam)
                    Next
                Next
                lst_kltk_tam.Add(Draws.ToStr(totalKL_Tuong, 2))
                lst_kltk_tam.Add(lstGiaThanh(key).ToString("#,###"))
                ' Amount is unit price times total; with "#,###" a zero amount formats as an empty
                ' string.
                lst_kltk_tam.Add((lstGiaThanh(key) * totalKL_Tuong).ToString("#,###"))
                lst_lst_kltk.Add(lst_kltk_tam)
                lst_lst_kltk.AddRange(lst_lst_Chitiet_tam)
                ' Each detail row, minus its last five columns, is joined into one string for
                ' UpdateDM.
                TaiFileDinhMuc.UpdateDM(DKL(key), totalKL_Tuong, "BỂ TỰ HOẠI", lst_lst_Chitiet_tam.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)
            Next

            Dim ttc_dai = mdll_TKL.TinhTongCong(lst_lst_kltk)
            If txt_tong_gia_tri_cong_trinh IsNot Nothing Then
                ' The text box is optional; passing Nothing skips this update.
                txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần Bể tự hoại là: " & ttc_dai.ToString("#,###") & " VNĐ"
            End If
            ' The grid is replaced only when rows exist beyond the header.
            If lst_lst_kltk.Count > 1 Then
                dtg_Tong_KL.ItemsSource = mdll_TKL.TaoDataTable(lst_lst_kltk).DefaultView
            End If
        Catch ex As Exception
            ' Any failure shows the message and stack trace and leaves the grid as it was.
            MessageBox.Show("Lỗi tính khối lượng bể tự hoại: " & ex.Message & vbCrLf & ex.StackTrace, "Lỗi")
        End Try
    End Sub
End Class
