' Builds a cost-estimate table for pile foundations from polylines the user picks in AutoCAD.
' DuToanMongCoc_New keeps only polylines that carry the foundation xdata, groups identical
' foundations, and turns each group into a Mong_Coc. It then loads the norm and price files,
' computes unit prices, and appends one block of rows per work item through ThemHangMuc. The
' finished string table, with its header row first, is totalled by TinhTongCong and bound to the
' caller's DataGrid. The three DinhMuc lists are class fields that are replaced on every run, so
' DKL always reflects the latest estimate.
Imports vallavan.DuToan
Imports vallavan.mdl_mong_coc

Imports vallavan.Mat_Bang_Dam
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class TKL_Mong_Coc
    ''' <summary>
    ''' Norm list reloaded by TaiFile on each run; it is passed both to TaiFileKhoiLuongDemo and to
    ''' the price calculation.
    ''' </summary>
    Dim DMS As New List(Of DinhMuc)
    ''' <summary>
    ''' Public so callers can read the latest run's list; its entries get unit prices from
    ''' TinhDonGia.Calculate, then their KhoiLuong is zeroed before the rows are built.
    ''' </summary>
    Public DKL As New List(Of DinhMuc)
    ''' <summary>
    ''' Price list reloaded by TaiFileGiaThang on each run; it is used only as an input to
    ''' TinhDonGia.Calculate.
    ''' </summary>
    Dim DGT As New List(Of DinhMuc)

    ''' <summary>
    ''' Runs the whole estimate inside one transaction and returns with nothing changed if the user
    ''' cancels the selection; when the text box is Nothing, the total is still computed but not
    ''' shown.
    ''' </summary>
    Sub DuToanMongCoc_New(dtg_Tong_KL As System.Windows.Controls.DataGrid, Optional txt_tong_gia_tri_cong_trinh As System.Windows.Controls.TextBox = Nothing)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        ' The wildcard start type matches any entity type name ending in POLYLINE, and the
        ' XDataStart plus RegAppName pair keeps only entities that carry xdata under
        ' APP_XDATA_MONG_COC.
        Dim values() As TypedValue = {New TypedValue(DxfCode.Start, "*POLYLINE"),
                 New TypedValue(DxfCode.XDataStart),
                 New TypedValue(DxfCode.ExtendedDataRegAppName, APP_XDATA_MONG_COC)}
        Dim selFil As New SelectionFilter(values)
        Dim promptSelectionResult = ed.GetSelection(selFil)

        If promptSelectionResult.Status <> PromptStatus.OK Then
            Return
        End If
        Dim cdb As Database = HostApplicationServices.WorkingDatabase
        Dim lo As New List(Of List(Of String))
        Using tr As Transaction = cdb.TransactionManager.StartTransaction
            '------------------------Xet Mat bang-------------------------------
            Dim btb As BlockTableRecord = TryCast(tr.GetObject(cdb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            ''---Get list mat bang MongCoc from pline
            Dim lstMongCoc_at_Pline As New List(Of cls_mong_coc_infor)
            For Each id As SelectedObject In promptSelectionResult.Value
                ' The cast and the xdata check repeat the filter, so an entity that is not a Curve
                ' or has no such xdata is skipped before cls_mong_coc_infor reads it.
                Dim pline_mc As Curve = TryCast(tr.GetObject(id.ObjectId, OpenMode.ForRead), Curve)
                If pline_mc Is Nothing Then Continue For
                Dim xdata As ResultBuffer = pline_mc.GetXDataForApplication(APP_XDATA_MONG_COC)
                If xdata Is Nothing Then Continue For
                Dim x As New cls_mong_coc_infor(pline_mc)
                lstMongCoc_at_Pline.Add(x)
            Next
            '--get List mat bang MongCoc
            Dim lst_mat_bang_MC As New List(Of cls_mong_coc_infor)
            Dim lst_MC As New List(Of mdl_class_CauKien.Mong_Coc)
            For Each item In lstMongCoc_at_Pline
                ' Two foundations count as one type only when Lx, Ly, Hm, Tong_Thep and So_canh
                ' are all exactly equal. The first one found becomes the representative, and later
                ' matches only raise its Count by one and add their curve to its CVS; three
                ' matching outlines give one entry whose CVS holds three curves.
                Dim MB = lst_mat_bang_MC.FirstOrDefault(Function(x) x.Lx = item.Lx AndAlso x.Ly = item.Ly AndAlso x.Hm = item.Hm AndAlso x.Tong_Thep = item.Tong_Thep AndAlso x.So_canh = item.So_canh)
                If MB IsNot Nothing Then
                    MB.Count += 1
                    MB.CVS.Add(item.Curve)
                Else
                    lst_mat_bang_MC.Add(item)
                    ' CVS is created only on representatives, so a duplicate's own CVS is never
                    ' set here.
                    item.CVS = New DBObjectCollection
                    item.CVS.Add(item.Curve)
                End If
            Next
            For Each item In lst_mat_bang_MC
                ' One Mong_Coc is produced per distinct type, so each row block below lists each
                ' type once.
                lst_MC.Add(item.ToMong_Coc())
            Next
            ' Header row: lo(0) is always this row, which is why the grid check at the end tests
            ' for more than one entry. Its last five names match the five strings each row builder
            ' below returns.
            Dim L As List(Of String) = New List(Of String)
            L.Add("STT")
            L.Add("Mã hiệu")
            L.Add("Nội dung công việc")
            L.Add("Đơn vị")
            L.Add("Khối lượng")
            L.Add("Đơn giá")
            L.Add("Thành tiền")
            L.Add("Tên")
            L.Add("Số lượng")
            L.Add("Dài")
            L.Add("Rộng")
            L.Add("Cao")
            lo.Add(L)
            Dim stt As Integer = 1
            ' Prints up to three decimals and drops trailing zeros, e.g. 1.70 prints as 1.7 and
            ' 2.0 as 2.
            Dim sFormat As String = "0.###"
            ' The order matters: DKL is built from DMS, and Calculate needs all three lists
            ' loaded.
            DGT = TaiFileGiaThang()
            DMS = TaiFile()
            DKL = TaiFileKhoiLuongDemo(DMS)
            ' These three rates come from stored user settings and fall back to the defaults shown
            ' when nothing has been saved.
            Dim cpGT As String = Microsoft.VisualBasic.GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpGT", "10.9")
            Dim cpLN As String = Microsoft.VisualBasic.GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpLN", "12.0")
            Dim cpVAT As String = Microsoft.VisualBasic.GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpVAT", "8.0")
            TinhDonGia.Calculate(DKL, DMS, DGT, CDouble(cpGT, 0), CDouble(cpLN, 0), CDouble(cpVAT, 0))
            ' Unit price, code, name and unit are copied out after Calculate and before quantities
            ' are cleared, then handed to every ThemHangMuc call alongside DKL.
            Dim LstDonGia As List(Of Double) = DKL.Select(Function(x) x.DonGia).ToList
            Dim LstMaHieu As List(Of String) = DKL.Select(Function(x) x.MaHieu).ToList
            Dim LstTenCongViec As List(Of String) = DKL.Select(Function(x) x.TenCongViec).ToList
            Dim LstDonVi As List(Of String) = DKL.Select(Function(x) x.DonVi).ToList

            ' Zeroing here means no quantity loaded by TaiFileKhoiLuongDemo is still in DKL when
            ' it reaches the ThemHangMuc calls.
            For Each item In DKL
                item.KhoiLuong = 0
            Next
            Dim x_BT11 = lst_MC
            ' Each call passes the same number for both index arguments. This row builder adds 0.2
            ' to each plan size and 0.1 plus Hcm_mc to the depth: Lx_mc 1.5, Ly_mc 1.2, H_mc 0.8
            ' and Hcm_mc 0.1 print as 1.7, 1.4 and 1.
            ThemHangMuc(lo, stt, 16, 16, LstMaHieu, LstTenCongViec, LstDonVi, LstDonGia, DKL, x_BT11,
                                 Function(m) m.Ten_mc,
                                 Function(m) m.dao_dat_may_mcs,
                                 Function(m) m.dao_dat_may_mc,
                                 Function(m) New List(Of String) From {
                                     m.Ten_mc,
                                     m.slmc.ToString(sFormat),
                                     Math.Round(m.Lx_mc + 0.2, 2).ToString(sFormat),
                                     Math.Round(m.Ly_mc + 0.2, 2).ToString(sFormat),
                                     Math.Round(m.H_mc + 0.1 + m.Hcm_mc, 2).ToString(sFormat)
                                 }, "MÓNG CỌC")
            ThemHangMuc(lo, stt, 17, 17, LstMaHieu, LstTenCongViec, LstDonVi, LstDonGia, DKL, x_BT11,
                                 Function(m) m.Ten_mc,
                                 Function(m) m.dao_dat_thucong_mcs,
                                 Function(m) m.dao_dat_thucong_mc,
                                 Function(m) New List(Of String) From {
                                     m.Ten_mc,
                                     m.slmc.ToString(sFormat),
                                     Math.Round(m.Lx_mc + 0.2, 2).ToString(sFormat),
                                     Math.Round(m.Ly_mc + 0.2, 2).ToString(sFormat),
                                     Math.Round(m.H_mc + 0.1 + m.Hcm_mc, 2).ToString(sFormat)
                                 }, "MÓNG CỌC")
            ThemHangMuc(lo, stt, 18, 18, LstMaHieu, LstTenCongViec, LstDonVi, LstDonGia, DKL, x_BT11,
                                 Function(m) m.Ten_mc,
                                 Function(m) m.dap_dat_mcs,
                                 Function(m) m.dap_dat_mc,
                                 Function(m) New List(Of String) From {
                                     m.Ten_mc,
                                     m.slmc.ToString(sFormat),
                                     Math.Round(m.Lx_mc + 0.2, 2).ToString(sFormat),
                                     Math.Round(m.Ly_mc + 0.2, 2).ToString(sFormat),
                                     Math.Round(m.H_mc + 0.1 + m.Hcm_mc, 2).ToString(sFormat)}, "MÓNG CỌC")
            ' These two items enlarge each plan size by 0.1 only and print a fixed height of 0.1,
            ' e.g. Lx_mc 1.5 shows as 1.6.
            ThemHangMuc(lo, stt, 19, 19, LstMaHieu, LstTenCongViec, LstDonVi, LstDonGia, DKL, x_BT11,
                                 Function(m) m.Ten_mc,
                                 Function(m) m.VK_lot_mcs,
                                 Function(m) m.VK_lot_mc,
                                 Function(m) New List(Of String) From {
                                     m.Ten_mc, m.slmc.ToString(sFormat),
                                     Math.Round(m.Lx_mc + 0.1, 2).ToString(sFormat),
                                     Math.Round(m.Ly_mc + 0.1, 2).ToString(sFormat),
                                     "0.1"}, "MÓNG CỌC")

            ThemHangMuc(lo, stt, 20, 20, LstMaHieu, LstTenCongViec, LstDonVi, LstDonGia, DKL, x_BT11,
                                 Function(m) m.Ten_mc,
                                 Function(m) m.BT_lot_mcs,
                                 Function(m) m.BT_lot_mc,
                                 Function(m) New List(Of String) From {
                                     m.Ten_mc, m.slmc.ToString(sFormat),
                                     Math.Round(m.Lx_mc + 0.1, 2).ToString(sFormat),
                                     Math.Round(m.Ly_mc + 0.1, 2).ToString(sFormat),
                                     "0.1"}, "MÓNG CỌC")

            ' These rows print the foundation's own sizes with no added allowance.
            ThemHangMuc(lo, stt, 21, 21, LstMaHieu, LstTenCongViec, LstDonVi, LstDonGia, DKL, x_BT11,
                                Function(m) m.Ten_mc,
                                Function(m) m.VK_mcs,
                                Function(m) m.VK_mc,
                                Function(m) New List(Of String) From {
                                    m.Ten_mc, m.slmc.ToString(sFormat),
                                    m.Lx_mc.ToString(sFormat),
                                    m.Ly_mc.ToString(sFormat),
                                    m.H_mc.ToString(sFormat)}, "MÓNG CỌC")

            ' Only the name and count are meaningful here; the three size cells are empty strings
            ' so the row still has five entries.
            ThemHangMuc(lo, stt, 22, 22, LstMaHieu, LstTenCongViec, LstDonVi, LstDonGia, DKL, x_BT11,
                                Function(m) m.Ten_mc,
                                Function(m) m.thep_mcs,
                                Function(m) m.thep_mc,
                                Function(m) New List(Of String) From {
                                            m.Ten_mc, m.slmc.ToString(sFormat),
                                            "",
                                            "",
                                            ""}, "MÓNG CỌC")
            ThemHangMuc(lo, stt, 23, 23, LstMaHieu, LstTenCongViec, LstDonVi, LstDonGia, DKL, x_BT11,
                                Function(m) m.Ten_mc,
                                Function(m) m.BT_mcs,
                                Function(m) m.BT_mc,
                                Function(m) New List(Of String) From {
                                    m.Ten_mc, m.slmc.ToString(sFormat),
                                    m.Lx_mc.ToString(sFormat),
                                    m.Ly_mc.ToString(sFormat),
                                    m.H_mc.ToString(sFormat)}, "MÓNG CỌC")
            ' Quantity is foundations times piles per foundation, e.g. 4 × 6 prints 24, with
            ' dai_coc as the length and the last two cells blank.
            ThemHangMuc(lo, stt, 24, 24, LstMaHieu, LstTenCongViec, LstDonVi, LstDonGia, DKL, x_BT11,
                                Function(m) m.Ten_mc,
                                Function(m) m.KL_cocs,
                                Function(m) m.KL_coc,
                                Function(m) New List(Of String) From {
                                    m.Ten_mc, (m.slmc * m.so_luong_coc).ToString(sFormat),
                                    m.dai_coc.ToString(sFormat),
                                    "",
                                     ""}, "MÓNG CỌC")

            ' The total is read from the finished table, so this call must come after the last
            ' ThemHangMuc.
            Dim tong_gia_tri_cong_trinh = mdll_TKL.TinhTongCong(lo)
            If txt_tong_gia_tri_cong_trinh IsNot Nothing Then
                ' '#,###' groups thousands with the current culture's separator and rounds to
                ' whole units, e.g. 1234567.8 shows as 1,234,568; a zero total prints no digits.
                txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần móng là: " & tong_gia_tri_cong_trinh.ToString("#,###") & " VNĐ"
            End If

            ' Commit is reached only if every step above completes; if one throws, leaving the
            ' Using block disposes the uncommitted transaction.
            tr.Commit()

        End Using
        ' The grid is rebound only when at least one data row follows the header; otherwise it
        ' keeps its previous source.
        If lo.Count > 1 Then
            dtg_Tong_KL.ItemsSource = mdll_TKL.TaoDataTable(lo).DefaultView
        End If
    End Sub
End Class
