' Builds the quantity-takeoff summary as a native AutoCAD Table in model space: a title row, two
' header rows, then a banner row and data rows for walls (A), doors (B) and columns/piers/shear
' walls (C), closed by a grand-total row. TaoBangCadCu drives everything inside one transaction.
' It calls StyleChuKL for the table's text style and BlockMauHatch for the hatch swatch in each
' wall row; both create their records in that same transaction and reuse them by name on later
' runs. CongThucTrat separately produces a spreadsheet formula string for one wall row's plaster
' area. Door and column quantities arrive in mm³ and mm² and are divided down to m³ and m² with
' two decimals.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Tuong
Partial Public Module BangKhoiLuong

    ''' <summary>
    ''' Builds a formula string for wall row r from the plaster-face flags ModeTrat(0..3). Faces 0
    ''' and 1 add columns J and K, multiplied by G; faces 2 and 3 add L and M, multiplied by I; the
    ''' sum is multiplied by F and divided by 10^6. Only faces whose flag equals mode count, and ""
    ''' is returned when none do. Example: flags {Trong, Ngoai, Trong, Trong}, r = 5 and mode Trong
    ''' give =F5*(G5*(J5)+I5*(L5+M5))/10^6.
    ''' </summary>
    Private Function CongThucTrat(ByVal g As KLTuongDong, ByVal r As Integer, ByVal mode As String) As String
        Dim mua As New List(Of String)
        Dim mug As New List(Of String)
        If g.ModeTrat(0) = mode Then mua.Add("J" & r)
        If g.ModeTrat(1) = mode Then mua.Add("K" & r)
        If g.ModeTrat(2) = mode Then mug.Add("L" & r)
        If g.ModeTrat(3) = mode Then mug.Add("M" & r)
        If mua.Count = 0 AndAlso mug.Count = 0 Then Return ""
        Dim parts As New List(Of String)
        If mua.Count > 0 Then parts.Add("G" & r & "*(" & String.Join("+", mua.ToArray) & ")")
        If mug.Count > 0 Then parts.Add("I" & r & "*(" & String.Join("+", mug.ToArray) & ")")
        Dim f As String = "=F" & r & "*(" & String.Join("+", parts.ToArray) & ")/10^6"

        ' Any mode other than "Trong" takes the outer lists. Each deducted opening is a pair whose
        ' two values are written as a product; all products are summed and divided by 10^6 like
        ' the main term. An empty list adds nothing.
        Dim trats = If(mode = "Trong", g.TratCuaTrong, g.TratCuaNgoai)
        If trats.Count > 0 Then
            Dim rplus As New List(Of String)
            For Each arr As Double() In trats
                rplus.Add(Inv0(arr(0)) & "*" & Inv0(arr(1)))
            Next
            f &= "-(" & String.Join("+", rplus.ToArray) & ")/10^6"
        End If

        ' Intersection deductions use the same pattern and come after the opening deductions, so
        ' the formula reads main term minus openings minus intersections.
        Dim tugs = If(mode = "Trong", g.TratGiaoTrong, g.TratGiaoNgoai)
        If tugs.Count > 0 Then
            Dim rMinus As New List(Of String)
            For Each arr As Double() In tugs
                rMinus.Add(Inv0(arr(0)) & "*" & Inv0(arr(1)))
            Next
            f &= "-(" & String.Join("+", rMinus.ToArray) & ")/10^6"
        End If

        Return f
    End Function

    ' Tra ve so tuong + so cua.
    Private Function TaoBangCadCu(ByVal db As Database, ByVal diemChen As Point3d,
                                    ByVal dsT As List(Of KLTuongDong),
                                    ByVal dsC As List(Of KLCuaDong)) As Integer
        ' The drawing scale is floored at 1, so every width, row height and text height below is
        ' multiplied by at least 1; text height 2.5 at scale 100 becomes 250.
        Dim ws = WallSettings.Current
        Dim s As Double = Math.Max(1.0, ws.TyLeBanVe)
        Dim caoChu As Double = 2.5 * s

        ' Tong so dong: 4 (tieu de + 2 dong tieu de cot + banner Tuong) + N tuong +
        ' 1 banner Cua + M cua + 1 banner Cot/Tru/Vach + K cot + 1 CONG TONG
        Dim nT As Integer = dsT.Count
        Dim nC As Integer = dsC.Count
        Dim nCot As Integer = DsCotGanNhat.Count
        ' Row count example: 3 walls, 2 doors and 1 column give 4 + 3 + 1 + 2 + 1 + 1 + 1 = 13
        ' rows, with the total row last. The column count comes from the module-level list
        ' DsCotGanNhat, not from a parameter.
        Dim totalRows As Integer = 4 + nT + 1 + nC + 1 + nCot + 1

        Using tr = db.TransactionManager.StartTransaction
            Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ms = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            Dim tb As New Table()
            tb.TableStyle = db.Tablestyle
            ' Columns are indexed 0 to 30, and the header and data code below addresses them by
            ' fixed index, so changing the count means revisiting every index.
            tb.SetSize(totalRows, 31)
            tb.Position = diemChen

            ' If the text style cannot be created or assigned, the table keeps the style it
            ' already has.
            Try
                tb.Cells.TextStyleId = StyleChuKL(db, tr)
            Catch
            End Try

            ' Borders use ACI 9, body text ACI 4, and the title cell plus header rows 1–2 use ACI
            ' 2; any failure here leaves the table style's own colours.
            Try
                Dim lineColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 9)
                Dim bd = tb.Cells.Borders
                bd.Top.Color = lineColor
                bd.Bottom.Color = lineColor
                bd.Left.Color = lineColor
                bd.Right.Color = lineColor
                bd.Horizontal.Color = lineColor
                bd.Vertical.Color = lineColor
                tb.Cells.ContentColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 4)
                tb.Cells(0, 0).ContentColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 2)
                CellRange.Create(tb, 1, 0, 2, 30).ContentColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 2)
            Catch
            End Try

            For c As Integer = 0 To 30
                tb.SetColumnWidth(c, RongCot(c) * s)
            Next
            ' Every row first gets 5 units times scale, then the title row is raised to 7.
            For r As Integer = 0 To totalRows - 1
                tb.SetRowHeight(r, 5 * s)
            Next
            tb.SetRowHeight(0, 7 * s)

            tb.SetTextString(0, 0, "BẢNG TỔNG HỢP KHỐI LƯỢNG")
            tb.SetTextHeight(0, 0, 3.5 * s)

            ' SetCellNotTouched, SetCellLeft and SoTrai all do the same thing: they set a cell's
            ' text and the common height caoChu, and none of them sets alignment.
            Dim SetCellNotTouched = Sub(rr As Integer, cc As Integer, txt As String)
                                        tb.SetTextString(rr, cc, txt)
                                        tb.SetTextHeight(rr, cc, caoChu)
                                    End Sub

            ' Row 1 holds group captions spanning several columns; the text written to the left
            ' cell of each span stays visible after the merge.
            SetCellNotTouched(1, 5, "Tường (mm)")
            tb.MergeCells(CellRange.Create(tb, 1, 5, 1, 8))
            SetCellNotTouched(1, 9, "Trát (mm) — cao trát")
            tb.MergeCells(CellRange.Create(tb, 1, 9, 1, 12))
            SetCellNotTouched(1, 13, "Cửa (mm)")
            tb.MergeCells(CellRange.Create(tb, 1, 13, 1, 19))
            SetCellNotTouched(1, 25, "Cột / Trụ / Vách")
            tb.MergeCells(CellRange.Create(tb, 1, 25, 1, 30))

            ' Columns without a sub-heading merge rows 1 and 2 vertically, so their single
            ' TieuDeCot caption fills both rows. The grouped columns 5–19 and 25–30 get their
            ' captions in row 2 instead.
            For Each c As Integer In {0, 1, 2, 3, 4, 20, 21, 22, 23, 24}
                tb.MergeCells(CellRange.Create(tb, 1, c, 2, c))
                SetCellNotTouched(1, c, TieuDeCot(c))
            Next
            For c As Integer = 5 To 19
                SetCellNotTouched(2, c, TieuDeCot(c))
            Next
            For c As Integer = 25 To 30
                SetCellNotTouched(2, c, TieuDeCot(c))
            Next

            Dim SetCellLeft = Sub(hang As Integer, cot As Integer, noiDung As String)
                                  tb.SetTextString(hang, cot, noiDung)
                                  tb.SetTextHeight(hang, cot, caoChu)
                              End Sub
            Dim SoTrai = Sub(hang As Integer, cot As Integer, noiDung As String)
                             tb.SetTextString(hang, cot, noiDung)
                             tb.SetTextHeight(hang, cot, caoChu)
                         End Sub

            ' Row 3 is the wall banner; merging columns 1–30 leaves the letter A alone in column
            ' 0.
            Dim row As Integer = 3
            SetCellLeft(row, 0, "A")
            SoTrai(row, 1, "Tường")
            tb.MergeCells(CellRange.Create(tb, row, 1, row, 30))

            ' Wall i goes to row 4 + i. Per-face plaster heights (9–12), door count and TinhTratMa
            ' (13, 19), and intersection deductions (20, 21) are written only when non-zero,
            ' leaving blanks otherwise. Masonry and plaster values in 22–24 are always written.
            For i As Integer = 0 To nT - 1
                Dim r As Integer = row + 1 + i
                Dim g As KLTuongDong = dsT(i)
                Dim GhiTuong = Sub(cot As Integer, txt As String)
                                   tb.SetTextString(r, cot, txt)
                                   tb.SetTextHeight(r, cot, caoChu)
                               End Sub
                GhiTuong(0, CStr(i + 1))
                GhiTuong(1, g.KyHieu)
                GhiTuong(3, g.TenVL)
                GhiTuong(4, g.KyHieuVL)
                GhiTuong(5, CStr(g.SoLuong))
                GhiTuong(6, Inv0(g.Dai))
                GhiTuong(7, Inv0(g.Cao))
                GhiTuong(8, Inv0(g.Day))
                For mt As Integer = 0 To 3
                    If g.CaoTrat(mt) > 0 Then GhiTuong(9 + mt, Inv0(g.CaoTrat(mt)))
                Next
                If g.SLCua > 0 Then
                    GhiTuong(13, CStr(g.SLCua))
                    GhiTuong(19, TinhTratMa(g).ToString("0.00"))
                End If
                If g.XayGiao.Count > 0 Then GhiTuong(20, TinhTruGiaoXay(g).ToString("0.00"))
                If TinhTruGiaoTrat(g) > 0.000001 Then GhiTuong(21, TinhTruGiaoTrat(g).ToString("0.00"))
                GhiTuong(22, TinhXay(g).ToString("0.00"))
                GhiTuong(23, TinhTratTrong(g).ToString("0.00"))
                GhiTuong(24, TinhTratNgoai(g).ToString("0.00"))
                ' Column 2 shows a hatch swatch block rather than text; a blank pattern or a
                ' failed block build yields ObjectId.Null and the cell stays empty.
                Dim blk As ObjectId = BlockMauHatch(db, tr, g.HatchPattern)
                If Not blk.IsNull Then tb.SetBlockTableRecordId(r, 2, blk, True)
            Next

            ' The door banner follows directly after the last wall row, so its position shifts
            ' with the wall count.
            Dim rowB As Integer = row + 1 + nT
            SetCellLeft(rowB, 0, "B")
            SoTrai(rowB, 1, "Cửa")
            tb.MergeCells(CellRange.Create(tb, rowB, 1, rowB, 30))

            ' Door rows use columns 13–18: the count, three dimensions, then deductions converted
            ' from mm³ to m³ and from mm² to m². Example: 336,000,000 mm³ / 10^9 = 0.336 m³, shown
            ' as 0.34.
            For i As Integer = 0 To nC - 1
                Dim r As Integer = rowB + 1 + i
                Dim c As KLCuaDong = dsC(i)
                Dim GhiCua = Sub(col As Integer, text As String)
                                 tb.SetTextString(r, col, text)
                                 tb.SetTextHeight(r, col, caoChu)
                             End Sub
                GhiCua(0, CStr(i + 1))
                GhiCua(1, c.KyHieu)
                GhiCua(3, c.TenLoai)
                GhiCua(4, c.KyHieuLoai)
                GhiCua(13, CStr(c.SoLuong))
                GhiCua(14, Inv0(c.CaoBau))
                GhiCua(15, Inv0(c.Rong))
                GhiCua(16, Inv0(c.CaoCua))
                If c.TruXayMm3() > 0 Then GhiCua(17, (c.TruXayMm3() / 1000000000.0).ToString("0.00"))
                If c.TruTratMm2() > 0 Then GhiCua(18, (c.TruTratMm2() / 1000000.0).ToString("0.00"))
            Next

            ' Banner Cot/Tru/Vach
            Dim rowC As Integer = rowB + 1 + nC
            SetCellLeft(rowC, 0, "C")
            SoTrai(rowC, 1, "Cột / Trụ / Vách")
            tb.MergeCells(CellRange.Create(tb, rowC, 1, rowC, 30))

            ' Moi dong = 1 cot
            For ii As Integer = 0 To nCot - 1
                ' Column rows put their own quantities in 25–30 and their deductions in 20 and 21,
                ' the same cells walls use for intersections. Plaster is the inner and outer area
                ' added together and is left blank at or below 1e-6 m².
                Dim r As Integer = rowC + 1 + ii
                Dim c As KLCotDong = DsCotGanNhat(ii)
                Dim GhiCot = Sub(col As Integer, text As String)
                                 tb.SetTextString(r, col, text)
                                 tb.SetTextHeight(r, col, caoChu)
                             End Sub
                GhiCot(0, CStr(ii + 1))
                GhiCot(1, c.KyHieu)
                GhiCot(3, "Cột / Trụ / Vách")
                GhiCot(25, CStr(c.SoLuong))
                If c.RongX > 0 Then GhiCot(26, Inv0(c.RongX))
                If c.RongY > 0 Then GhiCot(27, Inv0(c.RongY))
                GhiCot(28, Inv0(c.Cao))
                ' Xay: m3
                GhiCot(29, (c.XayMm3 / 1000000000.0).ToString("0.00"))
                ' Trat: tong Trong + Ngoai (m2)
                Dim trMm2 As Double = (c.TratTrongMm2 + c.TratNgoaiMm2) / 1000000.0
                If trMm2 > 0.000001 Then GhiCot(30, trMm2.ToString("0.00"))
                ' Khau tru xay (cot 20) va trat (cot 21)
                If c.TruXayMm3() > 0 Then GhiCot(20, (c.TruXayMm3() / 1000000000.0).ToString("0.00"))
                If c.TruTratMm2() > 0 Then GhiCot(21, (c.TruTratMm2() / 1000000.0).ToString("0.00"))
            Next

            ' Dong CONG TONG
            Dim rowCong As Integer = rowC + 1 + nCot
            ' The total row merges columns 0–12 for its label, so no totals are written there.
            SoTrai(rowCong, 0, "CỘNG TỔNG")
            tb.MergeCells(CellRange.Create(tb, rowCong, 0, rowCong, 12))
            Dim tongXay As Double = 0, tongTratTrong As Double = 0, tongTratNgoai As Double = 0
            Dim tongTruCuaM3 As Double = 0, tongTruCuaM2 As Double = 0
            Dim tongTratMa As Double = 0
            Dim tongSoCua As Integer = 0
            Dim tongGiaoXay As Double = 0, tongGiaoTrat As Double = 0
            For Each g As KLTuongDong In dsT
                tongXay += TinhXay(g)
                tongTratTrong += TinhTratTrong(g)
                tongTratNgoai += TinhTratNgoai(g)
                tongTratMa += TinhTratMa(g)
                tongGiaoXay += TinhTruGiaoXay(g)
                tongGiaoTrat += TinhTruGiaoTrat(g)
            Next
            For Each c As KLCuaDong In dsC
                tongSoCua += c.SoLuong
                tongTruCuaM3 += c.TruXayMm3() / 1000000000.0  ' mm3 -> m3
                tongTruCuaM2 += c.TruTratMm2() / 1000000.0   ' mm2 -> m2
            Next
            ' The masonry total is the sum of wall TinhXay values minus every door and column
            ' masonry deduction, so it differs from the plain sum of column 22 whenever a door or
            ' column deducts volume. The plaster totals in 23 and 24 are plain sums and receive no
            ' deductions here.
            tongXay -= tongTruCuaM3
            For Each c As KLCotDong In DsCotGanNhat
                tongXay -= c.TruXayMm3() / 1000000000.0
            Next
            Dim tongCotXay As Double = 0, tongCotTrat As Double = 0, tongCotSL As Integer = 0
            For Each c As KLCotDong In DsCotGanNhat
                tongCotXay += c.XayMm3 / 1000000000.0
                tongCotTrat += (c.TratTrongMm2 + c.TratNgoaiMm2) / 1000000.0
                tongCotSL += c.SoLuong
            Next
            ' Cot 13 = Số cửa: chi cua
            SetCellLeft(rowCong, 13, CStr(tongSoCua))
            ' Column totals appear only when at least one column exists, leaving 25, 29 and 30
            ' blank otherwise. Door totals in 13, 17 and 18 are always written, as 0 when there
            ' are no doors.
            If nCot > 0 Then
                SetCellLeft(rowCong, 25, CStr(tongCotSL))
                SetCellLeft(rowCong, 29, tongCotXay.ToString("0.00"))
                SetCellLeft(rowCong, 30, tongCotTrat.ToString("0.00"))
            End If
            ' Cot Khau tru (17, 18)
            SetCellLeft(rowCong, 17, tongTruCuaM3.ToString("0.00"))
            SetCellLeft(rowCong, 18, tongTruCuaM2.ToString("0.00"))
            ' Cot 19 Ma, 20, 21, 22, 23, 24
            SetCellLeft(rowCong, 19, tongTratMa.ToString("0.00"))
            ' The totals in 20 and 21 sum only the wall values; the column deductions written in
            ' those cells are not added.
            SetCellLeft(rowCong, 20, tongGiaoXay.ToString("0.00"))
            SetCellLeft(rowCong, 21, tongGiaoTrat.ToString("0.00"))
            SetCellLeft(rowCong, 22, tongXay.ToString("0.00"))
            SetCellLeft(rowCong, 23, tongTratTrong.ToString("0.00"))
            SetCellLeft(rowCong, 24, tongTratNgoai.ToString("0.00"))

            ' The layout is generated first. The table is then appended to model space and
            ' registered with the transaction, and both steps are needed before Commit for it to
            ' persist.
            tb.GenerateLayout()
            ms.AppendEntity(tb)
            tr.AddNewlyCreatedDBObject(tb, True)
            tr.Commit()
        End Using
        ' Returns walls plus doors; column rows are not counted.
        Return nT + nC
    End Function

    ''' <summary>
    ''' Returns the id of text style SXC_KL with a 0.75 width factor. An existing style is reopened
    ''' and its width factor reset to 0.75 on every call. Otherwise a new style copies the font
    ''' files of the drawing's current text style.
    ''' </summary>
    Private Function StyleChuKL(ByVal db As Database, ByVal tr As Transaction) As ObjectId
        ' Them rieng style "SXC_KL" cho bang KL
        Dim tst = CType(tr.GetObject(db.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
        If tst.Has("SXC_KL") Then
            Dim idCu As ObjectId = tst("SXC_KL")
            Dim cur = CType(tr.GetObject(idCu, OpenMode.ForWrite), TextStyleTableRecord)
            cur.XScale = 0.75
            Return idCu
        End If
        Dim ts = CType(tr.GetObject(db.Textstyle, OpenMode.ForRead), TextStyleTableRecord)
        ' The style table must be open for write before Add. The Font copy is wrapped, so a
        ' failure there still leaves a style that uses the copied font files.
        tst.UpgradeOpen()
        Dim tsr = New TextStyleTableRecord()
        tsr.Name = "SXC_KL"
        tsr.FileName = ts.FileName
        tsr.BigFontFileName = ts.BigFontFileName
        Try : tsr.Font = ts.Font : Catch : End Try
        tsr.XScale = 0.75
        Dim id As ObjectId = tst.Add(tsr)
        tr.AddNewlyCreatedDBObject(tsr, True)
        Return id
    End Function

    ''' <summary>Tim hoac tao block mau hatch cho pattern kieu AutoCAD.
    ''' Ten block "SXC_KLMAU_&lt;PATTERN&gt;"; noi dung = khung polyline + 1 Hatch.</summary>
    Private Function BlockMauHatch(ByVal db As Database, ByVal tr As Transaction,
                                    ByVal pattern As String) As ObjectId
        ' Blank or null patterns get no swatch. The block name is trimmed, upper-cased and has
        ' hyphens turned into underscores, so brick-1 becomes SXC_KLMAU_BRICK_1. An existing block
        ' of that name is returned without rebuilding, so each pattern is built once per drawing.
        If pattern Is Nothing OrElse pattern.Trim.Length = 0 Then Return ObjectId.Null
        Dim blkName As String = "SXC_KLMAU_" & pattern.Trim.ToUpperInvariant.Replace("-", "_")
        Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        If bt.Has(blkName) Then Return bt(blkName)

        Try
            bt.UpgradeOpen()
            Dim btr = New BlockTableRecord()
            btr.Name = blkName
            Dim id As ObjectId = bt.Add(btr)
            tr.AddNewlyCreatedDBObject(btr, True)
            ' 1) Tao polyline kin trong btr (bien cua hatch)
            Dim pl As New Polyline()
            pl.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(10, 0), 0, 0, 0)
            pl.AddVertexAt(2, New Point2d(10, 4), 0, 0, 0)
            pl.AddVertexAt(3, New Point2d(0, 4), 0, 0, 0)
            pl.Closed = True
            pl.Layer = "0"
            pl.ColorIndex = 9
            Dim plId As ObjectId = btr.AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)

            ' 2) Tao hatch va gan bien polyline
            Dim hatch As New Hatch()
            hatch.Layer = "0"
            btr.AppendEntity(hatch)
            tr.AddNewlyCreatedDBObject(hatch, True)

            hatch.PatternScale = 0.5
            ' The pattern name is passed with its hyphens intact; a name that is not a predefined
            ' pattern falls back to ANSI31.
            Try
                hatch.SetHatchPattern(HatchPatternType.PreDefined, pattern.Trim.ToUpperInvariant)
            Catch
                hatch.SetHatchPattern(HatchPatternType.PreDefined, "ANSI31")
            End Try
            ' Non-associative, so the hatch keeps no link to the polyline; EvaluateHatch then
            ' computes the fill from the loop.
            hatch.Associative = False
            Dim bdr As New ObjectIdCollection()
            bdr.Add(plId)
            hatch.AppendLoop(HatchLoopTypes.Outermost, bdr)
            hatch.EvaluateHatch(True)

            Return id
        Catch
            Return ObjectId.Null
        End Try
    End Function

End Module
End Namespace
