' Builds a foundation quantity takeoff and cost estimate from the user's selected single-footing
' polylines in the active AutoCAD drawing. tong_hop_kl collects the tagged curves and sorts them
' by position. It merges identical footings into RecInfo groups and converts each group to a
' Mong_Don. It then loads norm, price and quantity data into the shared fields DGT, DMS and DKL,
' and prices the DKL items. Eight sections follow, each tied to a fixed DKL index from 0 to 7,
' made of a summary row and one detail row per footing. The rows fill the Data123 grid, and the
' grand total goes into txt_tong_gia_tri_cong_trinh.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Partial Public Class Main_mong_doi
    Inherits Form

    ''' <summary>
    ''' Requires DKL to hold at least eight items after loading, because the sections index DKL and
    ''' the derived lists directly from 0 to 7. Summary rows have 7 columns and detail rows have 12:
    ''' description in column 2, then name, count, length, width and height in columns 7 to 11.
    ''' </summary>
    Public Sub tong_hop_kl()
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurEd As Editor = acDoc.Editor
        ' The filter keeps only entities of any polyline type carrying extended data registered
        ' under APP_XDATA_MONG_DON_MB. Group code -3 marks the start of the xdata section in the
        ' filter.
        Dim SelRes As PromptSelectionResult = acCurEd.GetSelection(New SelectionFilter({
            New TypedValue(0, "*POLYLINE"),
            New TypedValue(-3),
            New TypedValue(1001, APP_XDATA_MONG_DON_MB)}))
        ' A cancelled or empty prompt ends the command before any data files are loaded or the
        ' grid is touched.
        If SelRes.Status <> PromptStatus.OK Then Exit Sub
        Dim acCSDoc As Database = HostApplicationServices.WorkingDatabase
        Dim data_dai_cuong As New List(Of List(Of String))
        Using acTrans As Transaction = acCSDoc.TransactionManager.StartTransaction
            Dim btr As BlockTableRecord = TryCast(acTrans.GetObject(acCSDoc.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim curves As New List(Of Curve)

            For Each sel As SelectedObject In SelRes.Value
                Dim obj As Curve = TryCast(acTrans.GetObject(sel.ObjectId, OpenMode.ForRead), Curve)
                ' The xdata is checked again on the opened object, and anything that does not cast
                ' to Curve is dropped.
                If obj Is Nothing OrElse obj.GetXDataForApplication(APP_XDATA_MONG_DON_MB) Is Nothing Then Continue For
                ' Curves without extents are skipped, since the sort below reads Bounds.Value and
                ' would fail on a null value.
                If obj.Bounds Is Nothing Then Continue For
                curves.Add(obj)
            Next

            ' Sorts into columns by centre X rounded to 0.1, then top to bottom inside a column,
            ' because negated Y sorts ascending. For example, centres (10.04, 5) and (10.02, 8)
            ' both round to X 10.0, and the one at Y 8 comes first since -8 < -5.
            Dim recinfos = curves _
                .OrderBy(Function(x) Math.Round(x.Bounds.Value.Center.X, 1)) _
                .ThenBy(Function(x) Math.Round(-x.Bounds.Value.Center.Y, 1)) _
                .Select(Function(x) New RecInfo(x)) _
                .ToList

            ' rec_dics keeps one representative per distinct footing, in the order it is first met
            ' in the sorted list. That order sets the footing numbering used in every section.
            Dim rec_dics As New List(Of RecInfo)
            Dim mong_don = New List(Of Mong_Don)
            For Each rec In recinfos
                ' IsEquals decides which footings count as duplicates. A match increments the
                ' representative's Count and adds the curve to its CVS collection, rather than
                ' adding a new entry.
                Dim rec_dic = rec_dics.FirstOrDefault(Function(x) x.IsEquals(rec))
                If rec_dic IsNot Nothing Then
                    rec_dic.Count += 1
                    rec_dic.CVS.Add(rec.Curve)
                Else
                    rec_dics.Add(rec)
                    ' Only a new representative gets a fresh CVS collection, and its own curve is
                    ' added to it first.
                    rec.CVS = New DBObjectCollection
                    rec.CVS.Add(rec.Curve)
                End If
            Next


            ' Conversion happens after grouping, so each Mong_Don is built from a RecInfo whose
            ' Count and CVS already cover all of its duplicates.
            For Each rec In rec_dics
                mong_don.Add(rec.ToMong_Don)
            Next

            ' The header row has 12 columns, matching the width of the detail rows.
            Dim dat_dai_cuong As New List(Of String)
            dat_dai_cuong.Add("STT")
            dat_dai_cuong.Add("Mã hiệu")
            dat_dai_cuong.Add("Nội dung công việc")
            dat_dai_cuong.Add("Đơn vị")
            dat_dai_cuong.Add("Khối lượng")
            dat_dai_cuong.Add("Đơn giá")
            dat_dai_cuong.Add("Thành tiền")
            dat_dai_cuong.Add("Tên")
            dat_dai_cuong.Add("Số lượng")
            dat_dai_cuong.Add("Dài")
            dat_dai_cuong.Add("Rộng")
            dat_dai_cuong.Add("Cao")
            data_dai_cuong.Add(dat_dai_cuong)

            Dim stt As Integer = 1
            Dim fd As String = "0.###"
            ' The registry value is multiplied by 0.001, so a stored 600 gives 0.6.
            Dim cao_do_tu_nhien As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "cao_do_tu_nhien", Nothing) * 0.001
            ' Values below 0.01 fall back to 0.6. This value is subtracted from the excavation
            ' heights further down.
            If cao_do_tu_nhien < 0.01 Then cao_do_tu_nhien = 0.6
            ' DGT, DMS and DKL are loaded in this order because TaiFileKhoiLuongDemo takes the DMS
            ' just loaded. All three are then passed to Calculate.
            DGT = DuToan.TaiFileDinhMuc.TaiFileGiaThang

            DMS = DuToan.TaiFileDinhMuc.TaiFile(Nothing)

            DKL = DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(DMS)

            ' The three settings are read as strings with defaults 10.9, 12.0 and 8.0, then
            ' converted with CDouble before pricing.
            Dim cpGT = GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpGT", "10.9")
            Dim cpLN = GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpLN", "12.0")
            Dim cpVAT = GetSetting(GetType(DuToan.DinhMuc).GetType().Namespace, "Setting", "cpVAT", "8.0")

            ' Calculate must run before the lists below are built, because list_dongia reads each
            ' DKL item's DonGia after pricing.
            DuToan.TinhDonGia.Calculate(DKL, DMS, DGT, CDouble(cpGT, 0), CDouble(cpLN, 0), CDouble(cpVAT, 0))

            ' These four lists mirror DKL item by item, so index i in each list refers to DKL(i).
            Dim list_dongia = DKL.Select(Function(x) x.DonGia).ToList
            Dim list_ma_dinh_muc = DKL.Select(Function(x) x.MaHieu).ToList
            Dim list_ten_cong_viec = DKL.Select(Function(x) x.TenCongViec).ToList
            Dim list_don_vi = DKL.Select(Function(x) x.DonVi).ToList

            Dim dmc1 As DuToan.DinhMuc
            Dim dat_mong_don As New List(Of List(Of String))
            Dim abc1 As Double = 0

            ' Every DKL quantity is reset to zero before the eight sections pass their totals to
            ' UpdateDM. Items beyond index 7 are left at zero.
            For Each k In DKL
                k.KhoiLuong = 0
            Next

            ' The first summary row takes code, work name and unit from DKL(0). Its quantity, unit
            ' price and amount are appended after the detail loop, once abc1 holds the total.
            dat_dai_cuong = New List(Of String)
            dat_dai_cuong.Add(stt.ToString)
            dat_dai_cuong.Add(list_ma_dinh_muc(0))
            dat_dai_cuong.Add(list_ten_cong_viec(0))
            dat_dai_cuong.Add(list_don_vi(0))

            dat_mong_don = New List(Of List(Of String))
            abc1 = 0

            stt += 1
            ' Every section loops over all of mong_don and sums one per-footing quantity into
            ' abc1. It also emits one detail row per footing.
            For Each md In mong_don
                Dim dat_mong_md As New List(Of String)

                dat_mong_md.Add("")
                dat_mong_md.Add("")
                ' The label is the footing name plus its 1-based position found by IndexOf. For
                ' example, the second footing named M gives "M2: " followed by the formula string
                ' and the value from Draws.ToStr.
                dat_mong_md.Add(md.Ten_md & mong_don.IndexOf(md) + 1 & ": " & md.dao_dat_may_mds & " = " & Draws.ToStr(CDbl(md.dao_dat_may_md), 2))
                dat_mong_md.Add("")
                dat_mong_md.Add("")
                abc1 = abc1 + CDbl(md.dao_dat_may_md)

                dat_mong_md.Add("")
                dat_mong_md.Add("")
                dat_mong_md.Add(md.Ten_md)
                dat_mong_md.Add(md.slmd)
                ' In the three excavation and fill sections, 0.2 is added to both plan sizes, so
                ' Lx_md 1.2 shows as "1.4" under the "0.###" format.
                dat_mong_md.Add((CDec(md.Lx_md) + 0.2).ToString(fd))
                dat_mong_md.Add((CDec(md.Ly_md) + 0.2).ToString(fd))
                ' Height is H1+H2+H3+btlmd minus cao_do_tu_nhien. For example, 0.3+0.2+0.5+0.1−0.6
                ' gives "0.5".
                dat_mong_md.Add((md.H1_md + md.H2_md + md.H3_md + md.btlmd - cao_do_tu_nhien).ToString(fd))
                dat_mong_don.Add(dat_mong_md)
            Next
            dat_dai_cuong.Add(Draws.ToStr(abc1, 2))
            ' The "#,###" format renders zero as an empty string, so a zero price or zero total
            ' leaves the amount column blank. The grand total loop then skips that row.
            dat_dai_cuong.Add(list_dongia(0).ToString("#,###"))
            dat_dai_cuong.Add((list_dongia(0) * abc1).ToString("#,###"))
            data_dai_cuong.Add(dat_dai_cuong)
            data_dai_cuong.AddRange(dat_mong_don)

            dmc1 = DKL(0)
            ' Taking Count−5 items from a 12-column row keeps columns 0 to 6. Only column 2 is
            ' non-empty there, so each joined string is just the description text.
            DuToan.TaiFileDinhMuc.UpdateDM(dmc1, abc1, "MÓNG ĐƠN", dat_mong_don.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)

            ' The second section repeats the same pattern with DKL(1) and the dao_dat_thucong
            ' quantities.
            dat_dai_cuong = New List(Of String)
            dat_dai_cuong.Add(stt.ToString)
            dat_dai_cuong.Add(list_ma_dinh_muc(1))
            dat_dai_cuong.Add(list_ten_cong_viec(1))
            dat_dai_cuong.Add(list_don_vi(1))

            Dim dat_mong_thuong As New List(Of List(Of String))
            abc1 = 0

            stt += 1

            For Each md In mong_don
                Dim dat_mong_md As New List(Of String)

                dat_mong_md.Add("")
                dat_mong_md.Add("")
                dat_mong_md.Add(md.Ten_md & mong_don.IndexOf(md) + 1 & ": " & md.dao_dat_thucong_mds & " = " & Draws.ToStr(CDbl(md.dao_dat_thucong_md), 2))
                dat_mong_md.Add("")
                dat_mong_md.Add("")
                abc1 = abc1 + CDbl(md.dao_dat_thucong_md)

                dat_mong_md.Add("")
                dat_mong_md.Add("")
                dat_mong_md.Add(md.Ten_md)
                dat_mong_md.Add(md.slmd)
                dat_mong_md.Add((CDec(md.Lx_md) + 0.2).ToString(fd))
                dat_mong_md.Add((CDec(md.Ly_md) + 0.2).ToString(fd))

                dat_mong_md.Add((md.H1_md + md.H2_md + md.H3_md + md.btlmd - cao_do_tu_nhien).ToString(fd))

                dat_mong_thuong.Add(dat_mong_md)
            Next
            dat_dai_cuong.Add(Draws.ToStr(abc1, 2))
            dat_dai_cuong.Add(list_dongia(1).ToString("#,###"))
            dat_dai_cuong.Add((list_dongia(1) * abc1).ToString("#,###"))
            data_dai_cuong.Add(dat_dai_cuong)
            data_dai_cuong.AddRange(dat_mong_thuong)

            dmc1 = DKL(1)
            DuToan.TaiFileDinhMuc.UpdateDM(dmc1, abc1, "MÓNG ĐƠN", dat_mong_thuong.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)

            ' The third section uses DKL(2) and the dap_dat quantities, with the same enlarged
            ' sizes and reduced height.
            dat_dai_cuong = New List(Of String)
            dat_dai_cuong.Add(stt.ToString)
            dat_dai_cuong.Add(list_ma_dinh_muc(2))
            dat_dai_cuong.Add(list_ten_cong_viec(2))
            dat_dai_cuong.Add(list_don_vi(2))

            Dim dat_mong_bchao As New List(Of List(Of String))
            abc1 = 0
            stt += 1
            For Each md In mong_don
                Dim dat_mong_md As New List(Of String)

                dat_mong_md.Add("")
                dat_mong_md.Add("")
                dat_mong_md.Add(md.Ten_md & mong_don.IndexOf(md) + 1 & ": " & md.dap_dat_mds & " = " & Draws.ToStr(CDbl(md.dap_dat_md), 2))
                dat_mong_md.Add("")
                dat_mong_md.Add("")
                abc1 = abc1 + CDbl(md.dap_dat_md)
                dat_mong_md.Add("")
                dat_mong_md.Add("")

                dat_mong_md.Add(md.Ten_md)
                dat_mong_md.Add(md.slmd)
                dat_mong_md.Add((CDec(md.Lx_md) + 0.2).ToString(fd))
                dat_mong_md.Add((CDec(md.Ly_md) + 0.2).ToString(fd))
                dat_mong_md.Add((md.H1_md + md.H2_md + md.H3_md + md.btlmd - cao_do_tu_nhien).ToString(fd))
                dat_mong_bchao.Add(dat_mong_md)
            Next
            dat_dai_cuong.Add(Draws.ToStr(abc1, 2))
            dat_dai_cuong.Add(list_dongia(2).ToString("#,###"))
            dat_dai_cuong.Add((list_dongia(2) * abc1).ToString("#,###"))
            data_dai_cuong.Add(dat_dai_cuong)
            data_dai_cuong.AddRange(dat_mong_bchao)

            dmc1 = DKL(2)
            DuToan.TaiFileDinhMuc.UpdateDM(dmc1, abc1, "MÓNG ĐƠN", dat_mong_bchao.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)

            ' The fourth section uses DKL(3) and VK_lot_md. Its height column shows only btlmd,
            ' and the plan sizes keep the +0.2.
            dat_dai_cuong = New List(Of String)
            dat_dai_cuong.Add(stt.ToString)
            dat_dai_cuong.Add(list_ma_dinh_muc(3))
            dat_dai_cuong.Add(list_ten_cong_viec(3))
            dat_dai_cuong.Add(list_don_vi(3))

            Dim vx_mong_don As New List(Of List(Of String))
            abc1 = 0

            stt += 1

            For Each md In mong_don
                Dim dat_mong_md As New List(Of String)

                dat_mong_md.Add("")
                dat_mong_md.Add("")
                dat_mong_md.Add(md.Ten_md & mong_don.IndexOf(md) + 1 & ": " & md.VK_lot_mds & " = " & Draws.ToStr(CDbl(md.VK_lot_md), 2))
                dat_mong_md.Add("")
                dat_mong_md.Add("")
                abc1 = abc1 + CDbl(md.VK_lot_md)
                dat_mong_md.Add("")
                dat_mong_md.Add("")

                dat_mong_md.Add(md.Ten_md)
                dat_mong_md.Add(md.slmd)

                dat_mong_md.Add((CDec(md.Lx_md) + 0.2).ToString(fd))
                dat_mong_md.Add((CDec(md.Ly_md) + 0.2).ToString(fd))
                dat_mong_md.Add((md.btlmd).ToString(fd))

                vx_mong_don.Add(dat_mong_md)
            Next
            dat_dai_cuong.Add(Draws.ToStr(abc1, 2))
            dat_dai_cuong.Add(list_dongia(3).ToString("#,###"))
            dat_dai_cuong.Add((list_dongia(3) * abc1).ToString("#,###"))
            data_dai_cuong.Add(dat_dai_cuong)
            data_dai_cuong.AddRange(vx_mong_don)

            dmc1 = DKL(3)
            DuToan.TaiFileDinhMuc.UpdateDM(dmc1, abc1, "MÓNG ĐƠN", vx_mong_don.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)

            ' The fifth section uses DKL(4) and BT_lot_md, with the same enlarged plan sizes and
            ' btlmd height.
            dat_dai_cuong = New List(Of String)
            dat_dai_cuong.Add(stt.ToString)
            dat_dai_cuong.Add(list_ma_dinh_muc(4))
            dat_dai_cuong.Add(list_ten_cong_viec(4))
            dat_dai_cuong.Add(list_don_vi(4))

            Dim vx_mong_dai As New List(Of List(Of String))
            abc1 = 0
            stt += 1
            For Each md In mong_don
                Dim dat_mong_md As New List(Of String)

                dat_mong_md.Add("")
                dat_mong_md.Add("")
                dat_mong_md.Add(md.Ten_md & mong_don.IndexOf(md) + 1 & ": " & md.BT_lot_mds & " = " & Draws.ToStr(CDbl(md.BT_lot_md), 2))
                dat_mong_md.Add("")
                dat_mong_md.Add("")
                abc1 = abc1 + CDbl(md.BT_lot_md)
                dat_mong_md.Add("")
                dat_mong_md.Add("")

                dat_mong_md.Add(md.Ten_md)
                dat_mong_md.Add(md.slmd)

                dat_mong_md.Add((CDec(md.Lx_md) + 0.2).ToString(fd))
                dat_mong_md.Add((CDec(md.Ly_md) + 0.2).ToString(fd))
                dat_mong_md.Add((CDec(md.btlmd)).ToString(fd))
                vx_mong_dai.Add(dat_mong_md)
            Next
            dat_dai_cuong.Add(Draws.ToStr(abc1, 2))
            dat_dai_cuong.Add(list_dongia(4).ToString("#,###"))
            dat_dai_cuong.Add((list_dongia(4) * abc1).ToString("#,###"))
            data_dai_cuong.Add(dat_dai_cuong)
            data_dai_cuong.AddRange(vx_mong_dai)

            dmc1 = DKL(4)
            DuToan.TaiFileDinhMuc.UpdateDM(dmc1, abc1, "MÓNG ĐƠN", vx_mong_dai.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)

            ' The sixth section uses DKL(5) and VK_md. Its dimensions are the unenlarged Lx, Ly
            ' and H1.
            dat_dai_cuong = New List(Of String)
            dat_dai_cuong.Add(stt.ToString)
            dat_dai_cuong.Add(list_ma_dinh_muc(5))
            dat_dai_cuong.Add(list_ten_cong_viec(5))
            dat_dai_cuong.Add(list_don_vi(5))

            Dim cot_theo_dien_tich As New List(Of List(Of String))
            abc1 = 0
            stt += 1
            For Each md In mong_don
                Dim dat_mong_md As New List(Of String)

                dat_mong_md.Add("")
                dat_mong_md.Add("")
                dat_mong_md.Add(md.Ten_md & mong_don.IndexOf(md) + 1 & ": " & md.VK_mds & " = " & Draws.ToStr(CDbl(md.VK_md), 2))
                dat_mong_md.Add("")
                dat_mong_md.Add("")
                abc1 = abc1 + CDbl(md.VK_md)
                dat_mong_md.Add("")
                dat_mong_md.Add("")

                dat_mong_md.Add(md.Ten_md)
                dat_mong_md.Add(md.slmd)

                dat_mong_md.Add((CDec(md.Lx_md)).ToString(fd))
                dat_mong_md.Add((CDec(md.Ly_md)).ToString(fd))
                dat_mong_md.Add((CDec(md.H1_md)).ToString(fd))
                cot_theo_dien_tich.Add(dat_mong_md)
            Next
            dat_dai_cuong.Add(Draws.ToStr(abc1, 2))
            dat_dai_cuong.Add(list_dongia(5).ToString("#,###"))
            dat_dai_cuong.Add((list_dongia(5) * abc1).ToString("#,###"))
            data_dai_cuong.Add(dat_dai_cuong)
            data_dai_cuong.AddRange(cot_theo_dien_tich)

            dmc1 = DKL(5)
            DuToan.TaiFileDinhMuc.UpdateDM(dmc1, abc1, "MÓNG ĐƠN", cot_theo_dien_tich.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)

            dat_dai_cuong = New List(Of String)
            dat_dai_cuong.Add(stt.ToString)
            dat_dai_cuong.Add(list_ma_dinh_muc(6))
            dat_dai_cuong.Add(list_ten_cong_viec(6))
            dat_dai_cuong.Add(list_don_vi(6))

            ' The seventh section uses DKL(6) and thep_md. Its count column holds slmd × thep_md1,
            ' and the three dimension columns are left empty.
            Dim thep_mong_don As New List(Of List(Of String))
            abc1 = 0
            stt += 1
            For Each md In mong_don
                Dim dat_mong_md As New List(Of String)

                dat_mong_md.Add("")
                dat_mong_md.Add("")
                dat_mong_md.Add(md.Ten_md & mong_don.IndexOf(md) + 1 & ": " & md.thep_mds & " = " & Draws.ToStr(CDbl(md.thep_md), 2))
                dat_mong_md.Add("")
                dat_mong_md.Add("")
                abc1 = abc1 + CDbl(md.thep_md)
                dat_mong_md.Add("")
                dat_mong_md.Add("")

                dat_mong_md.Add(md.Ten_md)
                ' The product goes through "0.###" formatting, unlike the other sections, which
                ' add slmd unchanged.
                dat_mong_md.Add((md.slmd * md.thep_md1).ToString(fd))
                dat_mong_md.Add("")
                dat_mong_md.Add("")
                dat_mong_md.Add("")
                thep_mong_don.Add(dat_mong_md)
            Next
            dat_dai_cuong.Add(Draws.ToStr(abc1, 2))
            dat_dai_cuong.Add(list_dongia(6).ToString("#,###"))
            dat_dai_cuong.Add((list_dongia(6) * abc1).ToString("#,###"))
            data_dai_cuong.Add(dat_dai_cuong)
            data_dai_cuong.AddRange(thep_mong_don)

            dmc1 = DKL(6)
            DuToan.TaiFileDinhMuc.UpdateDM(dmc1, abc1, "MÓNG ĐƠN", thep_mong_don.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)

            ' The eighth section uses DKL(7) and BT_md, with unenlarged plan sizes and height
            ' H1+H2+H3.
            dat_dai_cuong = New List(Of String)
            dat_dai_cuong.Add(stt.ToString)
            dat_dai_cuong.Add(list_ma_dinh_muc(7))
            dat_dai_cuong.Add(list_ten_cong_viec(7))
            dat_dai_cuong.Add(list_don_vi(7))

            Dim be_tong_don As New List(Of List(Of String))
            abc1 = 0
            stt += 1
            For Each md In mong_don
                Dim dat_mong_md As New List(Of String)

                dat_mong_md.Add("")
                dat_mong_md.Add("")
                dat_mong_md.Add(md.Ten_md & mong_don.IndexOf(md) + 1 & ": " & md.BT_mds & " = " & Draws.ToStr(CDbl(md.BT_md), 2))
                dat_mong_md.Add("")
                dat_mong_md.Add("")
                abc1 = abc1 + CDbl(md.BT_md)
                dat_mong_md.Add("")
                dat_mong_md.Add("")

                dat_mong_md.Add(md.Ten_md)
                dat_mong_md.Add((md.slmd))
                dat_mong_md.Add((CDec(md.Lx_md)).ToString(fd))
                dat_mong_md.Add((CDec(md.Ly_md)).ToString(fd))
                dat_mong_md.Add((md.H1_md + md.H2_md + md.H3_md).ToString(fd))

                be_tong_don.Add(dat_mong_md)
            Next
            dat_dai_cuong.Add(Draws.ToStr(abc1, 2))
            dat_dai_cuong.Add(list_dongia(7).ToString("#,###"))
            dat_dai_cuong.Add((list_dongia(7) * abc1).ToString("#,###"))
            data_dai_cuong.Add(dat_dai_cuong)
            data_dai_cuong.AddRange(be_tong_don)

            dmc1 = DKL(7)
            DuToan.TaiFileDinhMuc.UpdateDM(dmc1, abc1, "MÓNG ĐƠN", be_tong_don.Select(Function(x) String.Join("", x.Take(x.Count - 5))).ToList)

            ' The grand total sums column 6 of every row after the header. Detail rows have an
            ' empty column 6, so only summary rows with a non-zero amount contribute.
            Dim sum = 0.0
            For Each list As List(Of String) In data_dai_cuong.Skip(1)
                ' Summary rows have exactly 7 columns, so this guard only matters for shorter
                ' rows.
                If list.Count < 7 Then Continue For
                If list(6) = "" Then Continue For
                ' The "#,###" text is converted back to a number implicitly, so the result depends
                ' on the current culture parsing the group separator.
                sum += list(6)
            Next
            txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị phần móng là: " & sum.ToString("#,###") & " VNĐ"
            ' Commit ends the transaction only after every curve read and every Mong_Don built
            ' from the opened objects is finished.
            acTrans.Commit()
        End Using

        If data_dai_cuong.Count > 1 Then
            ' Existing grid rows are cleared before the header and all section rows are added in
            ' order, each list becoming one row.
            Data123.Rows.Clear()
            For Each list As List(Of String) In data_dai_cuong
                Data123.Rows.Add(list.ToArray)
            Next
        End If
        ' Switches to the last tab so the result table is shown.
        TabControl1.SelectedIndex = TabControl1.TabCount - 1
    End Sub

End Class
