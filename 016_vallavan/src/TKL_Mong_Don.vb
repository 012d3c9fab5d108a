' Reads footing outlines from the active AutoCAD drawing and turns them into a priced quantity
' table for single footings. TKL_Mong_Don_VALLAVAN selects the tagged polylines and pairs each
' with the label outline whose centre lies inside it. It reads each pair into a Khoi3d, merges
' equal footings, and calls DuToanMongDon_New once per single-footing type. Each call parses the
' footing's "$"-separated parameter string, builds a Mong_Don_New and appends it to the shared
' SYS_LIST_MONG_DON_NEW, which must be reset before the first call. Only the call flagged as
' export loads the norm and price data, builds the rows from the whole list, shows them in the
' grid and writes the total.
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports ExcelDataReader.Log
Imports vallavan.MIVELIA_Clone.MIVELIA
Imports vallavan.DuToan
Imports vallavan.HinhKhoi3d
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic
Imports vallavan.ThongTinDuAn
Imports System.Windows

Public Class TKL_Mong_Don
    ''' <summary>
    ''' DMS, DKL and DGT stay as empty lists until an export call replaces all three with freshly
    ''' loaded data, so nothing from an earlier run carries over into pricing.
    ''' </summary>
    Dim DMS As New List(Of DinhMuc)
    Public DKL As New List(Of DinhMuc)
    Dim DGT As New List(Of DinhMuc)
    ''' <summary>
    ''' Works inside a document lock and one transaction on the first footing's database, so every
    ''' selected id is read through that transaction; the grid and text box change only through
    ''' DuToanMongDon_New.
    ''' </summary>
    Sub TKL_Mong_Don_VALLAVAN(dtg_Tong_KL As DataGrid, Optional txt_tong_gia_tri_cong_trinh As TextBox = Nothing)
        ' Only outlines carrying the MIVELIA.HK3.TTH xdata app count as footings. With none,
        ' nothing is cleared or redrawn, and the grid keeps its old contents.
        Dim arLst_Mong = EDs.Select(ED(), 0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TTH")
        If arLst_Mong.Count = 0 Then Exit Sub
        ' Label outlines are gathered separately and may be none, in which case each footing is
        ' read with a Nothing label.
        Dim arLst_Text = EDs.SelectAll(ED(), 0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TCT")

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using acDocLock As DocumentLock = acDoc.LockDocument()
            Using tr = StartTransaction(arLst_Mong(0).Database)

                Dim dsText = arLst_Text.Clone(Of Curve)()
                Dim listCT As New List(Of Khoi3d)
                For Each idL In arLst_Mong
                    ' The pattern "*POLYLINE" also matches entities that are not Polyline; TryCast
                    ' turns those into Nothing and they are skipped, as are outlines on locked
                    ' layers only if the read fails, since forceOpenOnLockedLayer is True.
                    Dim p = TryCast(tr.GetObject(idL, OpenMode.ForRead, False, True), Polyline)
                    If p IsNot Nothing Then
                        ' Pairing is by bounding boxes only: the first label whose box centre lies
                        ' inside the footing's box wins, so nested or overlapping footings can
                        ' share or swap labels.
                        Dim tIn = dsText.FirstOrDefault(Function(x) x.Bounds.Value.MiddleCenter.Inside(p.Bounds.Value))
                        Dim b_a_h = Khoi3d.ReadFrom(p, tIn, True, True)
                        ' A footing is kept only if it was read, carries a non-empty Block and its
                        ' LoaiKhoi is one of the steel-drawing types; anything else is silently
                        ' dropped.
                        If b_a_h IsNot Nothing AndAlso Not String.IsNullOrEmpty(b_a_h.Block) AndAlso Khoi3d.SupportSteelDrawing.Contains(b_a_h.LoaiKhoi) Then
                            listCT.Add(b_a_h)
                            ED.WriteMessage(b_a_h.ToString)
                            ED.WriteMessage(vbCrLf)

                            For Each prn In Khoi3d.BlockTH(b_a_h.LoaiKhoi)
                                ' Prints each property named in BlockTH for this type as a
                                ' tab-separated name=value pair, read by reflection, to the
                                ' command line for checking.
                                ED.WriteMessage(vbTab & prn & "=" & b_a_h.GetType.GetProperty(prn).GetValue(b_a_h))
                            Next
                            ED.WriteMessage(vbCrLf)
                        End If
                    End If
                Next

                Dim L3 As New List(Of Khoi3d)
                If listCT.Count > 0 Then
                    For Each d In listCT
                        ' Footings that are equal by Eq and have the same CauKien collapse into
                        ' the first one seen, whose SL1 and SLA are summed; e.g. three identical
                        ' footings with SLA 1 each leave one entry with SLA 3. The first Khoi3d is
                        ' modified in place.
                        Dim dmm = L3.FirstOrDefault(Function(x) x.Eq(d) AndAlso mdl_MongDonNew.Eq(d.CauKien, x.CauKien))
                        If dmm Is Nothing Then
                            L3.Add(d)
                        Else
                            dmm.SL1 += d.SL1
                            dmm.SLA += d.SLA
                        End If
                    Next
                End If

                If L3.Count > 0 Then
                    ' The shared list is replaced here because each DuToanMongDon_New call appends
                    ' to it and the export call prices the whole list.
                    SYS_LIST_MONG_DON_NEW = New List(Of Mong_Don_New)
                    ' Only single-footing shapes are priced; other merged types stay in L3 unused
                    ' here. If none remain, the list is still reset but the grid is left as it
                    ' was.
                    Dim listMongDon = (From n In L3 Where n.LoaiKhoi = Khoi3dType.HinhMongDon).ToList
                    For Each m In listMongDon
                        ' SLCauKien is scaled by the merged count, e.g. 2 members per footing
                        ' times SLA 3 gives 6. Export is True only for the last footing, so the
                        ' table is built once, after every footing is in the shared list.
                        DuToanMongDon_New(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh, m.GhiChu, m.B1, m.B2, m.B3, m.L1, m.L2, m.L3, m.H1, m.H2, m.H3, m.SLA, m.CauKien, m.SLCauKien * m.SLA, listMongDon.IndexOf(m) = listMongDon.Count - 1)
                    Next

                End If
                tr.Commit()
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Builds one Mong_Don_New from the plan sizes B1..B3, L1..L3, heights H1..H3 and the parameter
    ''' string, and adds it to SYS_LIST_MONG_DON_NEW. When export is False it stops there. Otherwise
    ''' it loads the norm and price data, prices it, adds one row group per work item for all stored
    ''' footings, and shows the result.
    ''' </summary>
    Sub DuToanMongDon_New(dtg_Tong_KL As DataGrid, txt_tong_gia_tri_cong_trinh As TextBox, Strings As String, B1 As Double, B2 As Double, B3 As Double,
                          L1 As Double, L2 As Double, L3 As Double, H1 As Double, H2 As Double, H3 As Double, SLA As Double, TenCK As String, SLCauKien As Double, export As Boolean)
        ' The string needs at least 47 "$"-separated fields (indices 0 to 46); fewer makes one of
        ' the indexed reads below throw.
        Dim ss = Strings.Split("$"c)
        ' The TenCK argument is discarded; the first field of the string becomes the component
        ' name used from here on.
        TenCK = ss(0)
        Dim A3, A4, A5, A6, A7, A8, A9, A10, A11, A12, A13, A14, A15, A16, A17, A18, A19, A20, A21, A22 As Double
        ' TryParse uses the current culture and leaves 0 when a field is empty or unreadable, so a
        ' bad field silently becomes 0.
        Double.TryParse(ss(1), A3)
        Double.TryParse(ss(2), A4)
        Double.TryParse(ss(3), A5)
        Double.TryParse(ss(4), A6)
        Double.TryParse(ss(5), A7)
        Double.TryParse(ss(6), A8)
        Double.TryParse(ss(7), A9)
        Double.TryParse(ss(8), A10)
        Double.TryParse(ss(9), A11)
        Double.TryParse(ss(10), A12)
        Double.TryParse(ss(11), A13)
        Double.TryParse(ss(12), A14)
        Double.TryParse(ss(13), A15)
        Double.TryParse(ss(14), A16)
        Double.TryParse(ss(15), A17)
        Double.TryParse(ss(16), A18)
        Double.TryParse(ss(17), A19)
        Double.TryParse(ss(18), A20)
        Double.TryParse(ss(19), A21)
        Double.TryParse(ss(20), A22)
        Dim A23 As Double
        Double.TryParse(ss(21), A23)

        Dim S31, S41, S51, S61, S71, S81, S91, S101, S111, S121, S131, S141 As Double

        Double.TryParse(ss(22), S31)
        Double.TryParse(ss(23), S41)
        Double.TryParse(ss(24), S51)
        Double.TryParse(ss(25), S61)
        Double.TryParse(ss(26), S71)
        Double.TryParse(ss(27), S81)
        Double.TryParse(ss(28), S91)
        Double.TryParse(ss(29), S101)
        Double.TryParse(ss(30), S111)
        Double.TryParse(ss(31), S121)
        Double.TryParse(ss(32), S131)
        Double.TryParse(ss(33), S141)

        Dim dao, dap, be, be_md, be_tn, bs, bs_md As Double

        Double.TryParse(ss(34), dao)
        Double.TryParse(ss(35), dap)
        Double.TryParse(ss(36), be)
        Double.TryParse(ss(37), be_md)
        Double.TryParse(ss(38), be_tn)
        Double.TryParse(ss(39), bs)
        Double.TryParse(ss(40), bs_md)

        Dim dd1, dd2, dd3, dd4, dd5, dd6 As Double
        Double.TryParse(ss(41), dd1)
        Double.TryParse(ss(42), dd2)
        Double.TryParse(ss(43), dd3)
        Double.TryParse(ss(44), dd4)
        Double.TryParse(ss(45), dd5)
        Double.TryParse(ss(46), dd6)


        ' Total steel is computed by cls_mongDonNew from the same arguments, with the overwritten
        ' TenCK, and converted with CDbl.
        Dim duTT = CDbl(cls_mongDonNew.TinhTongThep(Strings, B1, B2, B3, L1, L2, L3, H1, H2, H3, SLA, TenCK, SLCauKien))
        ' The plan sizes are passed as sums, e.g. L1 0.2 + L2 1.2 + L3 0.2 gives 1.6; L2 and B2
        ' are also passed alone, alongside parsed fields A22, A18, dd4, dd2, dd3 and dd5.
        Dim mdn As New Mong_Don_New(TenCK, SLCauKien, A22, (L1 + L2 + L3), (B1 + B2 + B3), H1, H2, H3, L2, B2, A18, duTT, dd4, dd2, dd3, dd5)
        ' KL_MD_NEW runs once on each new footing before it is stored in the shared list.
        mdn.KL_MD_NEW()
        SYS_LIST_MONG_DON_NEW.Add(mdn)

        ' Because only the last call gets this far, the dd1 and dd6 values from the last footing's
        ' string decide the pile and sand rows for every footing.
        If export = False Then Exit Sub

        ' ls holds the table as rows of strings; the first row is this 12-column header, and
        ' TaoDataTable later turns the rows into the grid's source.
        Dim ls As New List(Of List(Of String))
        Dim header As New List(Of String)
        header.Add("STT")
        header.Add("Mã hiệu")
        header.Add("Nội dung công việc")
        header.Add("Đơn vị")
        header.Add("Khối lượng")
        header.Add("Đơn giá")
        header.Add("Thành tiền")
        header.Add("Tên")
        header.Add("Số lượng")
        header.Add("Dài")
        header.Add("Rộng")
        header.Add("Cao")
        ls.Add(header)
        Dim _stt As Integer = 1


        ' Custom format with up to three decimals and no trailing zeros, e.g. 1.25 gives "1.25"
        ' and 2 gives "2".
        Dim Fm = "0.###"
        DGT = TaiFileDinhMuc.TaiFileGiaThang()
        DMS = TaiFileDinhMuc.TaiFile(Nothing)

        ' DKL is derived from the freshly loaded norms in DMS, so it must be loaded after DMS.
        DKL = TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)

        ' The three rates are read with VB GetSetting under section "Setting" and keys cpGT, cpLN
        ' and cpVAT. The application key is the namespace of the Type object's own class, not the
        ' namespace of DinhMuc.
        Dim cpVL = GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpGT", "10.9")
        Dim cpNC = GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpLN", "12.0")
        Dim cpMTC = GetSetting(GetType(DinhMuc).GetType.Namespace, "Setting", "cpVAT", "8.0")

        ' Unit prices are computed into DKL from the norms, the price list and the three rates
        ' before the lists below copy them.
        TinhDonGia.Calculate(DKL, DMS, DGT, Maths.CDouble(cpVL, 0),
                  Maths.CDouble(cpNC, 0),
                  Maths.CDouble(cpMTC, 0))
        '---------------------------------------------------------------------
        Dim tenCV_donGia = DKL.Select(Function(x)
                                          ' These four lists follow DKL's order, so position i in
                                          ' each describes the same work item; ThemHangMuc
                                          ' receives all four together with DKL.
                                          Return x.DonGia
                                      End Function).ToList


        Dim tenCV_maHieu = DKL.Select(Function(x)
                                          Return x.MaHieu
                                      End Function).ToList

        Dim tenCV = DKL.Select(Function(x)
                                   Return x.TenCongViec
                               End Function).ToList

        Dim tenCV_donVi = DKL.Select(Function(x)
                                         Return x.DonVi
                                     End Function).ToList

        '----------------------------

        For Each n In DKL
            ' Every item's quantity is reset to 0 after pricing and before the rows are built,
            ' while the prices computed above stay.
            n.KhoiLuong = 0
        Next

        Dim arrMongDon As List(Of Mong_Don_New)
        If Not SYS_LIST_MONG_DON_NEW.Any Then
            arrMongDon = New List(Of Mong_Don_New)
            arrMongDon.Add(mdn)
        Else
            arrMongDon = SYS_LIST_MONG_DON_NEW
        End If

        ' Each call adds one work item group: the two integers match for slots 0 to 7, and the
        ' selectors give the footing name, a description, the numeric quantity and the detail
        ' columns. Excavation and fill rows widen the plan by 0.2, with height
        ' Hdm+Hcm+Hcom+btl−CDTN. For example, Xm 1.6, Ym 1.2, Hdm 0.3, Hcm 0.2, Hcom 0.5, btl 0.1
        ' and CDTN 0.15 give 1.8, 1.4 and 0.95.
        mdll_TKL.ThemHangMuc(ls, _stt, 0, 0, tenCV_maHieu, tenCV, tenCV_donVi, tenCV_donGia, DKL, arrMongDon, Function(m) m.TenCK, Function(m) m.dao_dat_may_mds, Function(m) CDbl(m.dao_dat_may_md), New Func(Of Mong_Don_New, List(Of String))(Function(m)
                                                                                                                                                                                                                                  Return New List(Of String) From {m.TenCK, m.SLMong, (m.Xm + 0.2).ToString(Fm), (m.Ym + 0.2).ToString(Fm), (m.Hdm + m.Hcm + m.Hcom + m.btl - m.CDTN).ToString(Fm)}
                                                                                                                                                                                                                              End Function), "MÓNG ĐƠN")
        mdll_TKL.ThemHangMuc(ls, _stt, 1, 1, tenCV_maHieu, tenCV, tenCV_donVi, tenCV_donGia, DKL, arrMongDon, Function(m) m.TenCK, Function(m) m.dao_dat_thucong_mds, Function(m) CDbl(m.dao_dat_thucong_md), New Func(Of Mong_Don_New, List(Of String))(Function(m)
                                                                                                                                                                                                                                          Return New List(Of String) From {m.TenCK, m.SLMong, (m.Xm + 0.2).ToString(Fm), (m.Ym + 0.2).ToString(Fm), (m.Hdm + m.Hcm + m.Hcom + m.btl - m.CDTN).ToString(Fm)}
                                                                                                                                                                                                                                      End Function), "MÓNG ĐƠN")
        mdll_TKL.ThemHangMuc(ls, _stt, 2, 2, tenCV_maHieu, tenCV, tenCV_donVi, tenCV_donGia, DKL, arrMongDon, Function(m) m.TenCK, Function(m) m.dap_dat_mds, Function(m) CDbl(m.dap_dat_md), New Func(Of Mong_Don_New, List(Of String))(Function(m)
                                                                                                                                                                                                                  Return New List(Of String) From {m.TenCK, m.SLMong, (m.Xm + 0.2).ToString(Fm), (m.Ym + 0.2).ToString(Fm), (m.Hdm + m.Hcm + m.Hcom + m.btl - m.CDTN).ToString(Fm)}
                                                                                                                                                                                                              End Function), "MÓNG ĐƠN")

        ' Lining formwork and lining concrete keep the widened plan but use only the lining
        ' thickness btl as height.
        mdll_TKL.ThemHangMuc(ls, _stt, 3, 3, tenCV_maHieu, tenCV, tenCV_donVi, tenCV_donGia, DKL, arrMongDon, Function(m) m.TenCK, Function(m) m.VK_lot_mds, Function(m) CDbl(m.VK_lot_md), New Func(Of Mong_Don_New, List(Of String))(Function(m)
                                                                                                                                                                                                                Return New List(Of String) From {m.TenCK, m.SLMong, (m.Xm + 0.2).ToString(Fm), (m.Ym + 0.2).ToString(Fm), m.btl.ToString(Fm)}
                                                                                                                                                                                                            End Function), "MÓNG ĐƠN")

        mdll_TKL.ThemHangMuc(ls, _stt, 4, 4, tenCV_maHieu, tenCV, tenCV_donVi, tenCV_donGia, DKL, arrMongDon, Function(m) m.TenCK, Function(m) m.BT_lot_mds, Function(m) CDbl(m.BT_lot_md), New Func(Of Mong_Don_New, List(Of String))(Function(m)
                                                                                                                                                                                                                Return New List(Of String) From {m.TenCK, m.SLMong, (m.Xm + 0.2).ToString(Fm), (m.Ym + 0.2).ToString(Fm), m.btl.ToString(Fm)}
                                                                                                                                                                                                            End Function), "MÓNG ĐƠN")


        ' Formwork rows use the plan Xm × Ym without the 0.2 allowance, with Hdm as height.
        mdll_TKL.ThemHangMuc(ls, _stt, 5, 5, tenCV_maHieu, tenCV, tenCV_donVi, tenCV_donGia, DKL, arrMongDon, Function(m) m.TenCK, Function(m) m.VK_mds, Function(m) CDbl(m.VK_md), New Func(Of Mong_Don_New, List(Of String))(Function(m)
                                                                                                                                                                                                        Return New List(Of String) From {m.TenCK, m.SLMong, m.Xm.ToString(Fm), m.Ym.ToString(Fm), m.Hdm.ToString(Fm)}
                                                                                                                                                                                                    End Function), "MÓNG ĐƠN")

        ' The steel row shows only a count, SLMong times DKfaC, and leaves the three size columns
        ' blank.
        mdll_TKL.ThemHangMuc(ls, _stt, 6, 6, tenCV_maHieu, tenCV, tenCV_donVi, tenCV_donGia, DKL, arrMongDon, Function(m) m.TenCK, Function(m) m.thep_mds, Function(m) CDbl(m.thep_md), New Func(Of Mong_Don_New, List(Of String))(Function(m)
                                                                                                                                                                                                            Return New List(Of String) From {m.TenCK, (m.SLMong * m.DKfaC).ToString(Fm), "", "", ""}
                                                                                                                                                                                                        End Function), "MÓNG ĐƠN")


        ' Concrete height stacks Hdm, Hcm and Hcom, with no lining or CDTN adjustment.
        mdll_TKL.ThemHangMuc(ls, _stt, 7, 7, tenCV_maHieu, tenCV, tenCV_donVi, tenCV_donGia, DKL, arrMongDon, Function(m) m.TenCK, Function(m) m.BT_mds, Function(m) CDbl(m.BT_md), New Func(Of Mong_Don_New, List(Of String))(Function(m)
                                                                                                                                                                                                        Return New List(Of String) From {m.TenCK, m.SLMong, m.Xm.ToString(Fm), m.Ym.ToString(Fm), (m.Hdm + m.Hcm + m.Hcom).ToString(Fm)}
                                                                                                                                                                                                    End Function), "MÓNG ĐƠN")

        ' Piles take slot 8 with item 140, and sand moves to slot 9 with item 139; when dd1 and
        ' dd6 are both 0 or less, neither row is added.
        If dd1 > 0 Then
            mdll_TKL.ThemHangMuc(ls, _stt, 8, 140, tenCV_maHieu, tenCV, tenCV_donVi, tenCV_donGia, DKL, arrMongDon, Function(m) m.TenCK, Function(m) m.CuTrams, Function(m) CDbl(m.CuTram), New Func(Of Mong_Don_New, List(Of String))(Function(m)
                                                                                                                                                                                                                Return New List(Of String) From {m.TenCK, m.SLMong, m.Xm.ToString(Fm), m.Ym.ToString(Fm), (m.Hdm + m.Hcm + m.Hcom).ToString(Fm)}
                                                                                                                                                                                                            End Function), "MÓNG ĐƠN")

            mdll_TKL.ThemHangMuc(ls, _stt, 9, 139, tenCV_maHieu, tenCV, tenCV_donVi, tenCV_donGia, DKL, arrMongDon, Function(m) m.TenCK, Function(m) m.DemCats, Function(m) CDbl(m.DemCat), New Func(Of Mong_Don_New, List(Of String))(Function(m)
                                                                                                                                                                                                              Return New List(Of String) From {m.TenCK, m.SLMong, m.Xm.ToString(Fm), m.Ym.ToString(Fm), (m.Hdm + m.Hcm + m.Hcom).ToString(Fm)}
                                                                                                                                                                                                          End Function), "MÓNG ĐƠN")
        End If

        ' When dd6 > 0 and there are no piles, the sand bed row uses slot 8.
        If dd6 > 0 AndAlso dd1 <= 0 Then
            mdll_TKL.ThemHangMuc(ls, _stt, 8, 139, tenCV_maHieu, tenCV, tenCV_donVi, tenCV_donGia, DKL, arrMongDon, Function(m) m.TenCK, Function(m) m.DemCats, Function(m) CDbl(m.DemCat), New Func(Of Mong_Don_New, List(Of String))(Function(m)
                                                                                                                                                                                                              Return New List(Of String) From {m.TenCK, m.SLMong, m.Xm.ToString(Fm), m.Ym.ToString(Fm), (m.Hdm + m.Hcm + m.Hcom).ToString(Fm)}
                                                                                                                                                                                                          End Function), "MÓNG ĐƠN")
        End If
        ' The total is computed from the finished rows in ls, after every optional row group has
        ' been added.
        Dim res = mdll_TKL.TinhTongCong(ls)
        ' "#,###" groups thousands with the current culture's separator, e.g. 1234567 gives
        ' "1,234,567", while a total of 0 prints as an empty string.
        If txt_tong_gia_tri_cong_trinh IsNot Nothing Then txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần móng là: " + res.ToString("#,###") + " VNĐ"
        ' When ls holds only the header, the grid keeps its previous ItemsSource.
        If ls.Count > 1 Then
            dtg_Tong_KL.ItemsSource = mdll_TKL.TaoDataTable(ls).DefaultView
        End If
    End Sub


End Class
