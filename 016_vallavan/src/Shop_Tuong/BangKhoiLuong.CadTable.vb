' Builds one AutoCAD table of quantities for the TƯỜNG, CỬA, column, LANH TÔ, GIẰNG TƯỜNG, DẦM,
' HOÀN THIỆN and SÀN sections, and appends it to model space in a single transaction. TaoBangCad
' receives the wall and door lists as arguments. It reads the other six lists from module-level
' collections of the same partial module, so those must be filled before the call. Each section's
' rows turn millimetre inputs into volumes and areas, write them into fixed columns 11–21, and add
' them to running totals. The last row subtracts the accumulated deductions from the gross masonry
' and plaster totals.
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Tuong

Partial Public Module BangKhoiLuong

    ' ================================================================
    '  TẠO 1 BẢNG DUY NHẤT trên CAD — bảng tổng hợp khối lượng
    ' ================================================================
    Public Function TaoBangCad(db As Database, diemChen As Point3d,
                                dsT As List(Of KLTuongDong),
                                dsC As List(Of KLCuaDong)) As Integer
        ' k is the drawing scale factor clamped to at least 1, so a TyLeBanVe of 0 or below still
        ' gives unscaled sizes. Every width, row height and text height below is multiplied by it;
        ' for example, scale 25 gives a cell text height of 62.5.
        Dim w = WallSettings.Current
        Dim k = Max(1.0, w.TyLeBanVe)           ' hệ số phóng theo tỷ lệ bản vẽ (1:25 → 25)
        Dim hChu = 2.5 * k                      ' chiều cao chữ trong ô
        ' Counts for the sections after walls and doors come from module-level lists rather than
        ' parameters; the same lists are indexed again in the loops below, so they must not change
        ' in between.
        Dim nT = dsT.Count, nC = dsC.Count
        ' Đếm thêm phần Cột/Trụ/Vách
        Dim nCol = DsCotGanNhat.Count
        ' Đếm thêm phần Lanh Tô, Giằng Tường, Dầm
        Dim nLT = DsLanhToGanNhat.Count
        Dim nGT = DsGiangGanNhat.Count
        Dim nDam = DsDamGanNhat.Count
        ' Đếm thêm phần Sàn BTCT + Hoàn thiện
        Dim nSan = DsSanGanNhat.Count
        Dim nHT = DsHoanThienGanNhat.Count

        ' Số hàng = 3 (title + header + tổng)
        '           + (1+nT) + (1+nC) + (1+nCol) + (1+nLT) + (1+nGT) + (1+nDam)
        '           + (1+nHT) + (1+nSan)
        Dim totalRows As Integer = 3
        ' A section adds its header row plus one row per item only when it has items. For example,
        ' nT = 2, nC = 1 and all others 0 give 3 + 3 + 2 = 8 rows. The row cursor r below advances
        ' by the same amounts, which makes the total row land on the last row.
        If nT > 0 Then totalRows += (1 + nT)
        If nC > 0 Then totalRows += (1 + nC)
        If nCol > 0 Then totalRows += (1 + nCol)
        If nLT > 0 Then totalRows += (1 + nLT)
        If nGT > 0 Then totalRows += (1 + nGT)
        If nDam > 0 Then totalRows += (1 + nDam)
        If nHT > 0 Then totalRows += (1 + nHT)
        If nSan > 0 Then totalRows += (1 + nSan)

        ' ── Header ──
        ' Cột 0: STT  | 1: Ký hiệu | 2: Tên vật liệu
        ' 3-6: Kích thước | 7-10: Kích thước khác
        ' 11: trừ tường | 12: trừ trát trong
        ' 13: trừ trát ngoài | 14: trát má cửa |15: xây |16: trát trong | 17: trát ngoài
        ' 18: bê tông | 19: trát VK | 20: KL khác m2 | 21: KL khác m
        Dim hdrR1 As String() = {
            "STT", "Ký hiệu", "Tên vật liệu",
            "", "", "", "", "", "", "", "",  ' 8 ô trống (col 3→10)
            "Trừ tường" & vbLf & "(m3)",   ' 11
            "Trừ trát" & vbLf & "trong (m2)",   ' 12
            "Trừ trát" & vbLf & "ngoài (m2)",  ' 13
            "Trát má" & vbLf & "cửa (m2)",   ' 14
            "Xây" & vbLf & "(m3)",       ' 15
            "Trát trong" & vbLf & "(m2)",    ' 16
            "Trát ngoài" & vbLf & "(m2)",   ' 17
            "Bê tông" & vbLf & "(m3)",       ' 18
            "Trát/VK bê" & vbLf & "tông (m2)",       ' 19
            "KL khác" & vbLf & "(m2)",       ' 20
            "KL khác" & vbLf & "(m)"       ' 21
        }
        ' Widths are base sizes before scaling and must have exactly 22 entries to match hdrR1 and
        ' the 0 To 21 loops; fewer entries would throw in the width loop.
        Dim colW As Double() = {8, 14, 30, 8, 10, 9, 8, 9, 9, 9, 9,
                                 11, 11, 11, 11, 11, 12, 12, 12, 12, 11, 11}   ' 22 cột

        ' All edits happen inside one transaction, and the table is appended and committed only at
        ' the end, so an exception before Commit leaves the drawing unchanged.
        Using tr = db.TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            ' Model space is opened for write because the finished table is appended to it.
            Dim btr = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite),
                              BlockTableRecord)

            ' The table takes the database's current table style and is sized to totalRows by 22
            ' before any cell is touched, since writes or merges outside that size would fail.
            Dim tbl As New Table()
            tbl.TableStyle = db.Tablestyle
            tbl.SetSize(totalRows, 22)
            tbl.Position = diemChen
            ' A failure while setting the text style is swallowed, leaving the style's default
            ' text and letting the table still be built.
            Try : tbl.Cells.TextStyleId = StyleChuKL(db, tr) : Catch : End Try
            ' ── Gridline màu xám + chữ màu cyan ──
            Try
                Dim bangColor = Color.FromColorIndex(ColorMethod.ByAci, 9)     ' xám (gridline)
                ' Gridline xám cho toàn bộ table
                Dim bdr = tbl.Cells.Borders
                bdr.Top.Color = bangColor
                bdr.Bottom.Color = bangColor
                bdr.Left.Color = bangColor
                bdr.Right.Color = bangColor
                bdr.Horizontal.Color = bangColor
                bdr.Vertical.Color = bangColor
                bdr = Nothing
                ' Tất cả nội dung màu cyan
                tbl.Cells.ContentColor = Color.FromColorIndex(ColorMethod.ByAci, 4)
                ' Row 0 (title) màu vàng
                CType(tbl.Cells(0, 0), CellRange).ContentColor = Color.FromColorIndex(ColorMethod.ByAci, 2)
                ' Row header (row 1) màu vàng
                CellRange.Create(tbl, 1, 0, 1, 21).ContentColor = Color.FromColorIndex(ColorMethod.ByAci, 2)
            Catch : End Try

            For c As Integer = 0 To 21
                tbl.SetColumnWidth(c, colW(c) * k)
            Next
            ' Every row first gets 5·k height, then the title row is raised to 7·k; swapping these
            ' two steps would reset the title row to 5·k.
            For rr As Integer = 0 To totalRows - 1
                tbl.SetRowHeight(rr, 5.0 * k)
            Next
            tbl.SetRowHeight(0, 7.0 * k)

            ' ── Tiêu đề ──
            tbl.SetTextString(0, 0, "BẢNG TỔNG HỢP KHỐI LƯỢNG")
            ' The title uses 3.5·k, larger than the 2.5·k body text that SC applies.
            tbl.SetTextHeight(0, 0, 3.5 * k)

            ' ── Helper ghi cell ──
            Dim SC As Action(Of Integer, Integer, String, Boolean) =
                Sub(hang As Integer, cotIdx As Integer, noiDung As String, canTrai As Boolean)
                    tbl.SetTextString(hang, cotIdx, noiDung)
                    tbl.SetTextHeight(hang, cotIdx, hChu)
                    tbl.Cells(hang, cotIdx).Alignment = If(canTrai, CellAlignment.MiddleLeft, CellAlignment.MiddleCenter)
                End Sub
            ' ── Ghi header ──
            For c0 As Integer = 0 To 21
                ' Empty header entries for columns 3–10 are skipped here because those cells
                ' receive the two merged group labels next.
                If hdrR1(c0).Length > 0 Then SC(1, c0, hdrR1(c0), False)
            Next
            ' Merge nhóm cột: Kích thước (3-6) và Kích thước khác (7-10)
            SC(1, 3, "Kích thước (m)", False)
            tbl.MergeCells(CellRange.Create(tbl, 1, 3, 1, 6))
            SC(1, 7, "Kích thước khác (m)", False)
            tbl.MergeCells(CellRange.Create(tbl, 1, 7, 1, 10))

            ' Helper ghi hàng section
            Dim addSec As Action(Of Integer, String, String, String()) =
                Sub(rowIdx As Integer, tt As String, tenSec As String, cols As String())
                    SC(rowIdx, 0, tt, False)       ' STT
                    SC(rowIdx, 1, tenSec, True)   ' Ký hiệu (text trái)
                    For ki = 0 To cols.Length - 1
                        SC(rowIdx, 3 + ki, cols(ki), False)
                    Next
                End Sub
            ' nKh numbers only the sections that actually appear, in order. The Integer 0
            ' concatenated with the count gives strings such as "01" and "02"; it is called at
            ' most eight times, so the result never exceeds two characters.
            Dim soMuc As Integer = 0
            Dim nKh = Function() As String
                          Dim i = soMuc : soMuc = i + 1
                          Return 0 & (i + 1).ToString()
                      End Function

            ' r is the next free row. Each section stores its header row in its own rtX variable
            ' before r moves past the header and items.
            Dim r As Integer = 2   ' sau 2 hàng: title(0) + header(1)

            ' ─── Phần TƯỜNG ───
            Dim rtT As Integer = r
            ' Items go at rtT + 1 + index. With an empty list nothing is written and r stays put,
            ' so the next section starts on the same row.
            If nT > 0 Then
                addSec(rtT, nKh(), "TƯỜNG",
                       {"SL", "Dài", "Cao", "Dày",
                        "Trát trái", "Trát phải", "Trát trên", "Trát dưới"})
                r += 1 + nT
            End If
            ' Tổng cột 11-14 (trừ)
            Dim tXayC As Double = 0, tTrongC As Double = 0, tNgoaiC As Double = 0, tTaoC As Double = 0
            ' Tổng cột 15-17
            Dim tXayT As Double = 0, tTrongT As Double = 0, tNgoaiT As Double = 0
            ' Tổng cột 18-19
            Dim tXayDam As Double = 0, tTrongVkDam As Double = 0

            ' ── Phần 1: TƯỜNG ──
            For ii As Integer = 0 To nT - 1
                ' The accumulators declared above work as follows: tXayC, tTrongC, tNgoaiC and
                ' tTaoC gather deductions from every section after the walls. tXayT gathers wall
                ' masonry, while tTrongT and tNgoaiT gather gross plaster from walls, columns and
                ' TT_CAO finishes. tXayDam and tTrongVkDam gather columns 18 and 19.
                Dim rr As Integer = rtT + 1 + ii
                Dim t = dsT(ii)
                ' Item numbering restarts at 1 in every section, while nKh numbers the sections
                ' themselves.
                SC(rr, 0, CStr(ii + 1), False)
                SC(rr, 1, t.KyHieu, True)
                SC(rr, 2, t.TenVL, True)
                SC(rr, 3, CStr(t.SoLuong), False)
                SC(rr, 4, Mv(t.Dai).ToString("0.###"), False)
                SC(rr, 5, Mv(t.Cao).ToString("0.###"), False)
                SC(rr, 6, Mv(t.Day).ToString("0.###"), False)
                ' The four CaoTrat values fill columns 7–10 in the same order as the four Trát
                ' labels of the wall header.
                For ic = 0 To 3 : SC(rr, 7 + ic, Mv(t.CaoTrat(ic)).ToString("0.###"), False) : Next

                ' tVX is shown in column 11 and subtracted directly from this row's masonry. It is
                ' not added to tXayC, so the total row does not subtract it again.
                Dim tVX = TinhTruGiaoXay(t)
                Dim tTT As Double = 0, tTN As Double = 0
                ' Each entry of TratGiaoTrong and TratGiaoNgoai contributes its first two values
                ' multiplied as mm², summed and divided by 1e6 to give m².
                For Each z In t.TratGiaoTrong : tTT += z(0) * z(1) / 1000000 : Next
                For Each z In t.TratGiaoNgoai : tTN += z(0) * z(1) / 1000000 : Next
                ' Gross volume is SoLuong × Dai × Cao × Day in mm³, divided by 1e9 to give m³. For
                ' example, 2 × 4000 × 3000 × 200 / 1e9 = 4.8 m³, from which tVX is then
                ' subtracted.
                Dim tXay = t.SoLuong * t.Dai * t.Cao * t.Day / 1000000000 - tVX
                Dim tTrong As Double = 0, tNgoai As Double = 0
                ' The first two faces use Dai × CaoTrat and the last two use Day × CaoTrat. For
                ' example, Dai 4000 and CaoTrat(0) 3000 give 12 000 000 mm², which with SoLuong 2
                ' adds 24 m² to the side named by ModeTrat(0).
                Dim mt = {t.Dai * t.CaoTrat(0), t.Dai * t.CaoTrat(1),
                          t.Day * t.CaoTrat(2), t.Day * t.CaoTrat(3)}
                For j = 0 To 3
                    ' A face whose ModeTrat is neither "Trong" nor "Ngoai" adds nothing to either
                    ' side.
                    If t.ModeTrat(j) = "Trong" Then tTrong += t.SoLuong * mt(j) / 1000000
                    If t.ModeTrat(j) = "Ngoai" Then tNgoai += t.SoLuong * mt(j) / 1000000
                Next
                ' The intersections are subtracted after summing, so tTrong or tNgoai can end up
                ' negative. The thresholds below then hide the cell, but the negative value still
                ' flows into the totals.
                tTrong -= tTT : tNgoai -= tTN

                If tVX > 0 Then SC(rr, 11, tVX.ToString("0.00"), False)
                If tTT > 0 Then SC(rr, 12, tTT.ToString("0.00"), False)
                If tTN > 0 Then SC(rr, 13, tTN.ToString("0.00"), False)
                ' Masonry is always written, even when it is zero or negative, unlike the optional
                ' cells around it.
                SC(rr, 15, tXay.ToString("0.00"), False)
                If tTrong > 0.000001 Then SC(rr, 16, tTrong.ToString("0.00"), False)
                If tNgoai > 0.000001 Then SC(rr, 17, tNgoai.ToString("0.00"), False)
                tXayT += tXay : tTrongT += tTrong : tNgoaiT += tNgoai
            Next

            ' ─── Phần CỬA ───
            Dim rtC As Integer = r
            If nC > 0 Then
                addSec(rtC, nKh(), "CỬA",
                       {"SL", "Cao bậu", "Rộng", "Cao cửa", "", "", "", ""})
                r += 1 + nC
            End If

            ' ── Phần 2: CỬA ──
            For ii As Integer = 0 To nC - 1
                Dim rc As Integer = rtC + 1 + ii
                Dim c = dsC(ii)
                SC(rc, 0, CStr(ii + 1), False)
                SC(rc, 1, c.KyHieu, True)
                SC(rc, 2, c.TenLoai, True)
                SC(rc, 3, CStr(c.SoLuong), False)
                SC(rc, 4, Mv(c.CaoBau).ToString("0.###"), False)
                SC(rc, 5, Mv(c.Rong).ToString("0.###"), False)
                SC(rc, 6, Mv(c.CaoCua).ToString("0.###"), False)
                ' Door quantities come from the door's own TruXayMm3 and from TongMm2 over its
                ' deduction lists. They feed only the deduction totals and never the gross wall
                ' totals.
                Dim ctx = c.TruXayMm3() / 1000000000
                Dim ctt = KLCuaDong.TongMm2(c.TruTratTrong) / 1000000
                Dim ctn = KLCuaDong.TongMm2(c.TruTratNgoai) / 1000000
                Dim cble As Double = 0
                For Each m In c.TratMa
                    ' The third value of each TratMa entry acts as a switch: above 0.5 the first
                    ' value counts twice, otherwise once, and the second value always counts
                    ' twice. For example, 1000 and 2100 give 6200 or 5200, which times a fourth
                    ' value of 100 gives 0.62 or 0.52 m².
                    Dim coef = If(m(2) > 0.5, 2 * m(0) + 2 * m(1), m(0) + 2 * m(1))
                    cble += coef * m(3) / 1000000
                Next

                If ctx > 0 Then SC(rc, 11, ctx.ToString("0.00"), False)
                If ctt > 0 Then SC(rc, 12, ctt.ToString("0.00"), False)
                If ctn > 0 Then SC(rc, 13, ctn.ToString("0.00"), False)
                If cble > 0 Then SC(rc, 14, cble.ToString("0.00"), False)
                ' tTaoC is fed only by door rows and appears only in the column 14 total.
                tXayC += ctx : tTrongC += ctt : tNgoaiC += ctn : tTaoC += cble
            Next

            ' ─── Phần CỘT / TRỤ / VÁCH ───
            Dim rtCol As Integer = r
            If nCol > 0 Then
                addSec(rtCol, nKh(), "Cột / Trụ / Vách",
                       {"SL", "Rộng X", "Rộng Y", "Cao", "", "", "", ""})
                r += 1 + nCol
            End If

            ' ── Phần Cột/Trụ/Vách ──
            For ii As Integer = 0 To nCol - 1
                Dim rcol As Integer = rtCol + 1 + ii
                Dim col = DsCotGanNhat(ii)
                SC(rcol, 0, CStr(ii + 1), False)
                SC(rcol, 1, col.KyHieu, True)
                SC(rcol, 3, CStr(col.SoLuong), False)
                SC(rcol, 4, Mv(col.RongX).ToString("0.###"), False)
                SC(rcol, 5, Mv(col.RongY).ToString("0.###"), False)
                SC(rcol, 6, Mv(col.Cao).ToString("0.###"), False)
                ' A LaLo entry is written as negatives and subtracted from the concrete, formwork
                ' and gross plaster totals instead of being added to them.
                If col.LaLo Then
                    ' Lỗ vách: ghi âm để trừ
                    SC(rcol, 2, "Lỗ vách (trừ)", True)
                    Dim colchx = col.XayMm3 / 1000000000
                    ' The hole's column 19 value counts two faces of RongX × Cao per item. For
                    ' example, SoLuong 1, RongX 1000 and Cao 2000 give 4 m², written as -4.00.
                    Dim colchv = 2 * col.SoLuong * col.RongX * col.Cao / 1000000
                    Dim coltt = col.TratTrongMm2 / 1000000
                    Dim coltn = col.TratNgoaiMm2 / 1000000
                    SC(rcol, 18, (-colchx).ToString("0.00"), False)
                    SC(rcol, 19, (-colchv).ToString("0.00"), False)
                    If coltt > 0.000001 Then SC(rcol, 16, (-coltt).ToString("0.00"), False)
                    If coltn > 0.000001 Then SC(rcol, 17, (-coltn).ToString("0.00"), False)
                    ' Cộng dồn âm
                    tXayDam -= colchx : tTrongVkDam -= colchv
                    tTrongT -= coltt : tNgoaiT -= coltn
                Else
                    SC(rcol, 2, "Cột / Trụ / Vách", True)
                    Dim colcx = col.TruXayMm3() / 1000000000
                    Dim colcv = KLCuaDong.TongMm2(col.TruTratTrong) / 1000000
                    Dim colct = KLCuaDong.TongMm2(col.TruTratNgoai) / 1000000
                    Dim colxx = col.XayMm3 / 1000000000
                    ' A positive ChuViMm overrides the rectangle perimeter; otherwise 2 × (RongX +
                    ' RongY) is used. For example, 400 and 300 give 1400, and with SoLuong 2 and
                    ' Cao 3000 column 19 gets 8.4 m².
                    Dim colchuVi = If(col.ChuViMm > 0, col.ChuViMm, 2 * (col.RongX + col.RongY))
                    Dim colxv = col.SoLuong * colchuVi * col.Cao / 1000000
                    Dim coltt = col.TratTrongMm2 / 1000000
                    Dim coltn = col.TratNgoaiMm2 / 1000000
                    If colcx > 0 Then SC(rcol, 11, colcx.ToString("0.00"), False)
                    If colcv > 0 Then SC(rcol, 12, colcv.ToString("0.00"), False)
                    If colct > 0 Then SC(rcol, 13, colct.ToString("0.00"), False)
                    If coltt > 0.000001 Then SC(rcol, 16, coltt.ToString("0.00"), False)
                    If coltn > 0.000001 Then SC(rcol, 17, coltn.ToString("0.00"), False)
                    If colxx > 0.000001 Then SC(rcol, 18, colxx.ToString("0.00"), False)
                    If colxv > 0.000001 Then SC(rcol, 19, colxv.ToString("0.00"), False)
                    ' A solid column feeds three groups at once: the wall deductions, the gross
                    ' plaster totals and the concrete/formwork totals.
                    tXayC += colcx : tTrongC += colcv : tNgoaiC += colct
                    tTrongT += coltt : tNgoaiT += coltn
                    tXayDam += colxx : tTrongVkDam += colxv
                End If
            Next

            ' ─── Phần LANH TÔ ───
            Dim rtLT As Integer = r
            If nLT > 0 Then
                addSec(rtLT, nKh(), "LANH TÔ",
                       {"SL", "Dài", "Rộng", "Cao", "Cao độ đáy", "", "", ""})
                r += 1 + nLT
            End If

            ' ── Phần Lanh Tô ──
            For ii As Integer = 0 To nLT - 1
                Dim rlt As Integer = rtLT + 1 + ii
                Dim lt_item = DsLanhToGanNhat(ii)
                SC(rlt, 0, CStr(ii + 1), False)
                SC(rlt, 1, lt_item.KyHieu, True)
                SC(rlt, 2, "Lanh tô", True)
                SC(rlt, 3, CStr(lt_item.SoLuong), False)
                SC(rlt, 4, Mv(lt_item.DaiMm).ToString("0.###"), False)
                SC(rlt, 5, Mv(lt_item.Rong).ToString("0.###"), False)
                SC(rlt, 6, Mv(lt_item.Cao).ToString("0.###"), False)
                SC(rlt, 7, Mv(lt_item.CaoDo).ToString("0.###"), False)
                ' KL lanh tô ghi vào cột 11 (trừ tường) và cột 18 (bê tông)
                Dim ltTuTung = lt_item.SoLuong * lt_item.DaiMm * lt_item.Rong * lt_item.Cao / 1000000000
                Dim ltTuTrong = lt_item.TruTratTrongMm2 / 1000000
                Dim ltTuNgoai = lt_item.TruTratNgoaiMm2 / 1000000
                SC(rlt, 11, ltTuTung.ToString("0.00"), False)
                If ltTuTrong > 0 Then SC(rlt, 12, ltTuTrong.ToString("0.00"), False)
                If ltTuNgoai > 0 Then SC(rlt, 13, ltTuNgoai.ToString("0.00"), False)
                ' Cột 18 bê tông, 19 VK
                SC(rlt, 18, ltTuTung.ToString("0.00"), False)
                If ltTuTrong + ltTuNgoai > 0 Then SC(rlt, 19, (ltTuTrong + ltTuNgoai).ToString("0.00"), False)
                tXayC += ltTuTung            ' trừ tường
                tTrongC += ltTuTrong
                tNgoaiC += ltTuNgoai
                tXayDam += ltTuTung          ' bê tông / VK
                tTrongVkDam += ltTuTrong + ltTuNgoai
            Next

            ' ─── Phần GIẰNG TƯỜNG ───
            Dim rtGT As Integer = r
            If nGT > 0 Then
                addSec(rtGT, nKh(), "GIẰNG TƯỜNG",
                       {"SL", "Dài", "Rộng", "Cao", "Cao độ đáy", "", "", ""})
                r += 1 + nGT
            End If

            ' ── Phần GT ──
            For ii As Integer = 0 To nGT - 1
                Dim rgt As Integer = rtGT + 1 + ii
                Dim gt_item = DsGiangGanNhat(ii)
                SC(rgt, 0, CStr(ii + 1), False)
                SC(rgt, 1, gt_item.KyHieu, True)
                SC(rgt, 2, "Giằng tường", True)
                SC(rgt, 3, CStr(gt_item.SoLuong), False)
                SC(rgt, 4, Mv(gt_item.DaiMm).ToString("0.###"), False)
                SC(rgt, 5, Mv(gt_item.Rong).ToString("0.###"), False)
                SC(rgt, 6, Mv(gt_item.Cao).ToString("0.###"), False)
                SC(rgt, 7, Mv(gt_item.CaoDo).ToString("0.###"), False)
                ' Here column 18 comes from the item's dimensions, but the column 11 deduction
                ' comes separately from TruXayMm3, so the two can differ.
                Dim gtTungCol = gt_item.SoLuong * gt_item.DaiMm * gt_item.Rong * gt_item.Cao / 1000000000
                Dim gtTuXay = gt_item.TruXayMm3 / 1000000000
                Dim gtTuTrong = gt_item.TruTratTrongMm2 / 1000000
                Dim gtTuNgoai = gt_item.TruTratNgoaiMm2 / 1000000
                ' Giằng tường: KL trừ xây ghi vào cột 11
                If gtTuXay > 0.000001 Then SC(rgt, 11, gtTuXay.ToString("0.00"), False)
                If gtTuTrong > 0 Then SC(rgt, 12, gtTuTrong.ToString("0.00"), False)
                If gtTuNgoai > 0 Then SC(rgt, 13, gtTuNgoai.ToString("0.00"), False)
                ' Cột 18 bê tông, 19 VK
                SC(rgt, 18, gtTungCol.ToString("0.00"), False)
                If gtTuTrong + gtTuNgoai > 0 Then SC(rgt, 19, (gtTuTrong + gtTuNgoai).ToString("0.00"), False)
                tXayC += gtTuXay             ' trừ tường
                tTrongC += gtTuTrong
                tNgoaiC += gtTuNgoai
                tXayDam += gtTungCol         ' bê tông / VK
                tTrongVkDam += gtTuTrong + gtTuNgoai
            Next

            ' ─── Phần DẦM ───
            Dim rtDam As Integer = r
            If nDam > 0 Then
                addSec(rtDam, nKh(), "DẦM",
                       {"SL", "Dài", "Rộng", "Cao", "Dày sàn", "Cao độ đáy", "Cao độ sàn", ""})
                r += 1 + nDam
            End If

            ' ── Phần Dầm ──
            For ii As Integer = 0 To nDam - 1
                Dim rd As Integer = rtDam + 1 + ii
                Dim dm_item = DsDamGanNhat(ii)
                SC(rd, 0, CStr(ii + 1), False)
                SC(rd, 1, dm_item.KyHieu, True)
                SC(rd, 2, "Dầm", True)
                SC(rd, 3, CStr(dm_item.SoLuong), False)
                SC(rd, 4, Mv(dm_item.DaiMm).ToString("0.###"), False)
                SC(rd, 5, Mv(dm_item.Rong).ToString("0.###"), False)
                SC(rd, 6, Mv(dm_item.Cao).ToString("0.###"), False)
                SC(rd, 7, Mv(dm_item.CaoSan).ToString("0.###"), False)
                SC(rd, 8, Mv(dm_item.CaoDo).ToString("0.###"), False)
                SC(rd, 9, Mv(dm_item.CaoDoSan).ToString("0.###"), False)

                ' Trừ tường (11-13)
                Dim dmCaoBe = If(dm_item.TruSan, dm_item.Cao - dm_item.CaoSan, dm_item.Cao)
                ' The beam's wall deductions come precomputed in Giao rather than from its
                ' dimensions.
                Dim dmTuXayTuong = dm_item.Giao.TruTuongXayMm3 / 1000000000
                Dim dmTuTrongTuong = dm_item.Giao.TruTratTrongMm2 / 1000000
                Dim dmTuNgoaiTuong = dm_item.Giao.TruTratNgoaiMm2 / 1000000

                ' Dầm: bê tông (18) + ván khuôn (19)
                Dim dmXayDam = dm_item.SoLuong * dm_item.DaiMm * dm_item.Rong * Max(0.0, dmCaoBe) / 1000000000 - (dm_item.Giao.GiaoDamMm3 + dm_item.Giao.VatDoBtMm3) / 1000000000
                ' Formwork uses two sides of height Cao − CaoSan regardless of TruSan, plus DaiMm
                ' × Rong, minus the four Giao areas. For example, 2 × 5000 × 400 + 5000 × 200 = 5
                ' 000 000 mm², which is 5 m² before deductions.
                Dim dmVkDam = (2 * dm_item.SoLuong * dm_item.DaiMm * Max(0.0, dm_item.Cao - dm_item.CaoSan) +
                               dm_item.SoLuong * dm_item.DaiMm * dm_item.Rong) / 1000000 -
                             (dm_item.Giao.GiaoDamThanhMm2 + dm_item.Giao.GiaoDamDayMm2 + dm_item.Giao.VatDoDayMm2 + dm_item.Giao.VatDoThanhMm2) / 1000000

                If dmTuXayTuong > 0.000001 Then SC(rd, 11, dmTuXayTuong.ToString("0.00"), False)
                If dmTuTrongTuong > 0.000001 Then SC(rd, 12, dmTuTrongTuong.ToString("0.00"), False)
                If dmTuNgoaiTuong > 0.000001 Then SC(rd, 13, dmTuNgoaiTuong.ToString("0.00"), False)
                ' Both values are always written, even when the deductions drive them to zero or
                ' below.
                SC(rd, 18, dmXayDam.ToString("0.00"), False)
                SC(rd, 19, dmVkDam.ToString("0.00"), False)

                tXayC += dmTuXayTuong           ' trừ tường
                tTrongC += dmTuTrongTuong
                tNgoaiC += dmTuNgoaiTuong
                tXayDam += dmXayDam          ' bê tông / VK
                tTrongVkDam += dmVkDam
            Next

            ' ─── Phần HOÀN THIỆN ───
            Dim tTayKhac_m2_ht As Double = 0, tTaoKhac_m_ht As Double = 0
            ' The two accumulators declared just above total columns 20 and 21, which only HOÀN
            ' THIỆN rows fill.
            Dim rtHT As Integer = r
            If nHT > 0 Then
                addSec(rtHT, nKh(), "HOÀN THIỆN",
                       {"SL", "Dài", "Cao/Rộng", "", "", "", "", ""})
                r += 1 + nHT
            End If

            ' ── Phần Hoàn Thiện ──
            For ii As Integer = 0 To nHT - 1
                Dim rht As Integer = rtHT + 1 + ii
                Dim ht_item = DsHoanThienGanNhat(ii)
                SC(rht, 0, CStr(ii + 1), False)
                SC(rht, 1, ht_item.KyHieu, True)
                SC(rht, 2, ht_item.TenLoai, True)
                SC(rht, 3, CStr(ht_item.SoLuong), False)

                ' TinhChat picks the formula. Any other value writes only the number, symbol, name
                ' and count cells and adds nothing to the totals.
                Select Case ht_item.TinhChat
                    Case "TT_CAO"
                        SC(rht, 4, Mv(ht_item.DaiMm).ToString("0.###"), False)
                        SC(rht, 5, Mv(ht_item.CaoMm).ToString("0.###"), False)
                        Dim cmv = ht_item.SoLuong * ht_item.DaiMm * ht_item.CaoMm / 1000000
                        ' A Loai of "TT" or "TN", compared case-insensitively, adds the area to
                        ' gross inside or outside plaster, which the total row later nets against
                        ' the deductions. Any other Loai goes to column 20 instead.
                        If String.Equals(ht_item.Loai, "TT", StringComparison.OrdinalIgnoreCase) Then
                            SC(rht, 16, cmv.ToString("0.00"), False) : tTrongT += cmv
                        ElseIf String.Equals(ht_item.Loai, "TN", StringComparison.OrdinalIgnoreCase) Then
                            SC(rht, 17, cmv.ToString("0.00"), False) : tNgoaiT += cmv
                        Else
                            Dim tuTru = 0.0
                            For Each c_loai In ht_item.TruCua
                                ' Each TruCua entry removes its first value times the part of the
                                ' span from its second value to second + third that lies below
                                ' CaoMm. For example, CaoMm 1200 with 900 and 2100 clips at 1200
                                ' to give 300, times 800 = 240 000 mm². A span starting above
                                ' CaoMm gives 0.
                                tuTru += c_loai(0) * Max(0.0, Min(ht_item.CaoMm, c_loai(1) + c_loai(2)) - c_loai(1))
                            Next
                            ' Continuing the example, 5000 × 1200 − 240 000 = 5 760 000 mm², which
                            ' is 5.76 m² for one item; the Max stops large deductions from going
                            ' negative.
                            Dim tuCao = ht_item.SoLuong * Max(0.0, ht_item.DaiMm * ht_item.CaoMm - tuTru) / 1000000
                            SC(rht, 20, tuCao.ToString("0.00"), False)
                            tTayKhac_m2_ht += tuCao
                            ' The same area can additionally be recorded as a plaster deduction,
                            ' chosen by TruTratMode; other modes record none.
                            If ht_item.TruTratMode = "Trong" Then
                                SC(rht, 12, tuCao.ToString("0.00"), False) : tTrongC += tuCao
                            ElseIf ht_item.TruTratMode = "Ngoai" Then
                                SC(rht, 13, tuCao.ToString("0.00"), False) : tNgoaiC += tuCao
                            End If
                        End If

                    Case "TT_MET"
                        SC(rht, 4, Mv(ht_item.DaiMm).ToString("0.###"), False)
                        ' Count × DaiMm / 1000 gives metres; for example, 3 × 2500 gives 7.5 m.
                        Dim met = ht_item.SoLuong * ht_item.DaiMm / 1000
                        SC(rht, 21, met.ToString("0.00"), False)
                        tTaoKhac_m_ht += met

                    Case "PHU_M2"
                        If ht_item.LaChuNhat Then
                            SC(rht, 4, Mv(ht_item.DaiMm).ToString("0.###"), False)
                            SC(rht, 5, Mv(ht_item.CaoMm).ToString("0.###"), False)
                        End If
                        ' The area comes from DienTichMm2 rather than from dimensions, so the
                        ' dimension cells appear only for LaChuNhat. A LaLo item flips the sign
                        ' and so reduces the column 20 total.
                        Dim m2 = ht_item.SoLuong * ht_item.DienTichMm2 / 1000000
                        If ht_item.LaLo Then m2 = -m2
                        SC(rht, 20, m2.ToString("0.00"), False)
                        tTayKhac_m2_ht += m2
                End Select
            Next

            ' ─── Phần SÀN BÊ TÔNG CỐT THÉP ───
            Dim rtSan As Integer = r
            If nSan > 0 Then
                addSec(rtSan, nKh(), "SÀN BÊ TÔNG",
                       {"SL", "Dài", "Rộng", "Dày", "", "", "", ""})
                r += 1 + nSan
            End If

            ' ── Phần Sàn Bê Tông Cốt Thép ──
            For ii As Integer = 0 To nSan - 1
                Dim rsan As Integer = rtSan + 1 + ii
                Dim san_item = DsSanGanNhat(ii)
                SC(rsan, 0, CStr(ii + 1), False)
                SC(rsan, 1, san_item.KyHieu, True)
                SC(rsan, 3, CStr(san_item.SoLuong), False)

                ' LoaiDong picks the formula, and any value not listed falls into the Case Else
                ' branch.
                Select Case san_item.LoaiDong
                    Case "O", "O_LE"
                        If san_item.LoaiDong = "O_LE" Then
                            SC(rsan, 2, "Ô sàn lẻ (gộp)", True)
                        Else
                            SC(rsan, 2, If(san_item.LaChuNhat, "Ô sàn", "Ô sàn (hình bất kỳ)"), True)
                        End If
                        If san_item.LaChuNhat Then
                            SC(rsan, 4, Mv(san_item.DaiMm).ToString("0.###"), False)
                            SC(rsan, 5, Mv(san_item.RongMm).ToString("0.###"), False)
                        End If
                        SC(rsan, 6, Mv(san_item.DayMm).ToString("0.###"), False)
                        ' Formwork is the plan area less TruVkMm2. Concrete is area × DayMm less
                        ' TruBtMm3 and is skipped entirely when ChiVk is set, so such a row
                        ' contributes formwork only.
                        Dim san_btv = san_item.SoLuong * san_item.DienTichMm2 / 1000000 - san_item.TruVkMm2 / 1000000
                        If Not san_item.ChiVk Then
                            Dim san_btx = san_item.SoLuong * san_item.DienTichMm2 * san_item.DayMm / 1000000000 - san_item.TruBtMm3 / 1000000000
                            SC(rsan, 18, san_btx.ToString("0.00"), False)
                            tXayDam += san_btx
                        End If
                        SC(rsan, 19, san_btv.ToString("0.00"), False)
                        tTrongVkDam += san_btv

                    Case "TAM"
                        SC(rsan, 2, "Sàn bê tông (cả tấm)", True)
                        If san_item.LaChuNhat Then
                            SC(rsan, 4, Mv(san_item.DaiMm).ToString("0.###"), False)
                            SC(rsan, 5, Mv(san_item.RongMm).ToString("0.###"), False)
                        End If
                        SC(rsan, 6, Mv(san_item.DayMm).ToString("0.###"), False)
                        ' A TAM slab contributes concrete only; no formwork is recorded for it.
                        Dim bt_x = san_item.SoLuong * san_item.DienTichMm2 * san_item.DayMm / 1000000000 - san_item.TruBtMm3 / 1000000000
                        SC(rsan, 18, bt_x.ToString("0.00"), False)
                        tXayDam += bt_x

                    Case "TREN_TUONG"
                        SC(rsan, 2, "Sàn trên tường", True)
                        ' Dimensions are shown only when RongMm is positive, and the concrete has
                        ' no deduction term, unlike TAM.
                        If san_item.RongMm > 0 Then
                            SC(rsan, 4, Mv(san_item.DaiMm).ToString("0.###"), False)
                            SC(rsan, 5, Mv(san_item.RongMm).ToString("0.###"), False)
                        End If
                        SC(rsan, 6, Mv(san_item.DayMm).ToString("0.###"), False)
                        Dim bt_x = san_item.SoLuong * san_item.DienTichMm2 * san_item.DayMm / 1000000000
                        SC(rsan, 18, bt_x.ToString("0.00"), False)
                        tXayDam += bt_x

                    Case "LO"
                        SC(rsan, 2, "Ô thủng (trừ)", True)
                        If san_item.LaChuNhat Then
                            SC(rsan, 4, Mv(san_item.DaiMm).ToString("0.###"), False)
                            SC(rsan, 5, Mv(san_item.RongMm).ToString("0.###"), False)
                        End If
                        SC(rsan, 6, Mv(san_item.DayMm).ToString("0.###"), False)
                        ' Ô thủng sàn BTCT: Âm KL Bê tông
                        Dim bt_thung = san_item.SoLuong * san_item.DienTichMm2 * san_item.DayMm / 1000000000
                        Dim vk_thung = san_item.SoLuong * san_item.DienTichMm2 / 1000000
                        SC(rsan, 18, (-bt_thung).ToString("0.00"), False)
                        SC(rsan, 19, (-vk_thung).ToString("0.00"), False)
                        tXayDam -= bt_thung
                        tTrongVkDam -= vk_thung

                    Case "BIEN_LO"
                        SC(rsan, 2, "Biên ô thủng (chu vi × dày)", True)
                        If san_item.LaChuNhat Then
                            SC(rsan, 4, Mv(san_item.DaiMm).ToString("0.###"), False)
                            SC(rsan, 5, Mv(san_item.RongMm).ToString("0.###"), False)
                        End If
                        SC(rsan, 6, Mv(san_item.DayMm).ToString("0.###"), False)
                        ' Formwork here is ChuViMm × DayMm; for example, 4000 × 120 gives 0.48 m²
                        ' for one item.
                        Dim vk_bien_lo = san_item.SoLuong * san_item.ChuViMm * san_item.DayMm / 1000000
                        SC(rsan, 19, vk_bien_lo.ToString("0.00"), False)
                        tTrongVkDam += vk_bien_lo

                    ' The fallback uses DaiMm as the edge length and adds DaiMm × DayMm as
                    ' formwork, so an unrecognised LoaiDong also lands here.
                    Case Else ' "BIEN"
                        SC(rsan, 2, "Biên sàn (chu vi × dày)", True)
                        SC(rsan, 4, Mv(san_item.DaiMm).ToString("0.###"), False)
                        SC(rsan, 6, Mv(san_item.DayMm).ToString("0.###"), False)

                        Dim vk_bien = san_item.SoLuong * san_item.DaiMm * san_item.DayMm / 1000000
                        SC(rsan, 19, vk_bien.ToString("0.00"), False)
                        tTrongVkDam += vk_bien
                End Select
            Next

            ' ─── Phần TỔNG ───
            Dim rTong As Integer = r
            ' The total row equals totalRows − 1 because r advanced exactly as totalRows was
            ' counted. Its label spans columns 0–2.
            SC(rTong, 0, "CỘNG TỔNG", True)
            tbl.MergeCells(CellRange.Create(tbl, rTong, 0, rTong, 2))
            If tXayC > 0 Then SC(rTong, 11, tXayC.ToString("0.00"), False)
            If tTrongC > 0 Then SC(rTong, 12, tTrongC.ToString("0.00"), False)
            If tNgoaiC > 0 Then SC(rTong, 13, tNgoaiC.ToString("0.00"), False)
            If tTaoC > 0 Then SC(rTong, 14, tTaoC.ToString("0.00"), False)
            ' The net values are gross totals minus accumulated deductions; for example, 4.8 m³ of
            ' walls with 0.3 m³ deducted shows 4.50. These three cells are always written, even
            ' when negative.
            SC(rTong, 15, (tXayT - tXayC).ToString("0.00"), False)
            SC(rTong, 16, (tTrongT - tTrongC).ToString("0.00"), False)
            SC(rTong, 17, (tNgoaiT - tNgoaiC).ToString("0.00"), False)
            If tXayDam > 0 Then SC(rTong, 18, tXayDam.ToString("0.00"), False)
            If tTrongVkDam > 0 Then SC(rTong, 19, tTrongVkDam.ToString("0.00"), False)
            ' Abs is used because LaLo items in PHU_M2 can make this total negative, and a
            ' negative total is still shown.
            If Abs(tTayKhac_m2_ht) > 0.000001 Then SC(rTong, 20, tTayKhac_m2_ht.ToString("0.00"), False)
            If tTaoKhac_m_ht > 0 Then SC(rTong, 21, tTaoKhac_m_ht.ToString("0.00"), False)

            ' Generate
            tbl.GenerateLayout()
            btr.AppendEntity(tbl)
            tr.AddNewlyCreatedDBObject(tbl, True)
            tr.Commit()
        End Using
        ' The return value counts only wall, door and column items; rows from the other sections
        ' are not included.
        Return nT + nC + nCol
    End Function

End Module

End Namespace
