' Builds cast-in-place slab quantity rows (KLSanDong) for one closed slab curve in model space,
' and also classifies entities as slab or opening by their element type. PhanTichSan scans model
' space for beams, walls, columns and openings near the slab. It subtracts beam and wall
' footprints from a Region of the slab and splits what remains into pieces with TachManh. It sorts
' those pieces by area, then adds whole-slab (TAM), on-wall (TREN_TUONG), opening (LO/BIEN_LO) and
' edge (BIEN) rows. The helpers turn curves into point lists and Regions, run Boolean subtract and
' intersect, and recognise rectangles. Warnings go into the caller's list.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Tuong
Public Module SanEngine
    ' ============================================================
    ' KHỐI LƯỢNG SÀN ĐỔ BÊ TÔNG tại chỗ:
    '  > Dầm quanh sàn: có dầm "trừ sàn" (hoặc không có dầm) → thêm
    '    dòng sàn NGUYÊN TẤM (TAM); dầm không trừ sàn → diện tích dầm
    '    được TRỪ vào sàn.
    '  > Tường đỡ sàn (đỉnh tường không thấp hơn đáy sàn) được trừ khỏi
    '    sàn, phần sàn nằm trên tường ghi riêng (TREN_TUONG).
    '  > Cột chạm sàn → trừ ván khuôn; cột cao quá đáy sàn → trừ bê tông.
    '  > Lỗ/ô thang nằm trong sàn → dòng LO + dòng BIEN_LO.
    '  > Chia mảnh: < 0,01m² bỏ; < 0,25m² → Ô LẺ (gộp 1 dòng);
    '    còn lại → mỗi ô 1 dòng, nhận dạng hình chữ nhật.
    ' ============================================================

    ''' <summary>Entity này có phải SÀN không (theo tra LoaiCauKien,
    ''' tính chất SAN_DAY).</summary>
    Public Function LaSan(ByVal d As CauKienData) As Boolean
        ' A missing data object, or a symbol that LoaiCauKienStore cannot find, both give False;
        ' only the exact property string "SAN_DAY" counts.
        If d Is Nothing Then Return False
        Dim lck = LoaiCauKienStore.FindBySymbol(d.Loai)
        Return lck IsNot Nothing AndAlso lck.TinhChat = "SAN_DAY"
    End Function

    ''' <summary>Chiếc này có phải LỖ/THANG (tính chất LO_TRU) không.</summary>
    Public Function LaLoThung(ByVal d As CauKienData) As Boolean
        If d Is Nothing Then Return False
        ' Same lookup as LaSan, but it matches the "LO_TRU" property instead.
        Dim lck = LoaiCauKienStore.FindBySymbol(d.Loai)
        Return lck IsNot Nothing AndAlso lck.TinhChat = "LO_TRU"
    End Function

    ''' <returns>Danh sách KLSanDong của sàn.</returns>
    Public Function PhanTichSan(ByVal db As Database, ByVal tr As Transaction,
                                ByVal idSan As ObjectId, ByVal dSan As CauKienData,
                                ByVal canhNorlazo As List(Of String)) As List(Of KLSanDong)
        ' The result stays empty when the id is not a closed curve. It also stays empty when the
        ' thickness is zero or negative, and only that second case adds a warning.
        Dim ketQua As New List(Of KLSanDong)
        Dim cv = TryCast(tr.GetObject(idSan, OpenMode.ForRead), Curve)
        If cv Is Nothing OrElse cv.Closed = False Then Return ketQua
        ' The thickness d is used both as the depth multiplier for concrete volumes and to find
        ' the slab underside. For example, FloorTopElev 3300 with d 120 gives a bottom at 3180.
        Dim d As Double = dSan.Day
        If d <= 0 Then
            canhNorlazo.Add("Sàn '" & dSan.Ten & "' chưa có chiều dày — bỏ qua.")
            Return ketQua
        End If

        Dim ws = WallSettings.Current
        'Cao độ đáy sàn.
        Dim caoDoDaySan As Double = ws.FloorTopElev - d

        '1. QUÉT phần tử liên quan (dầm, tường, cột, lỗ)
        Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim btr = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
        ' The sampled slab outline is reused for the opening containment test and for the centroid
        ' of the TAM and BIEN rows.
        Dim poly = LayMauCurve(cv)
        '(polyline dầm, CauKienData)
        Dim dsDamDoc As New List(Of Object())
        '(polyline tường, WallData)
        Dim dsTuong As New List(Of Object())
        ' dsCot holds every column region that reaches the slab, for the formwork deduction.
        ' dsCatDauSanBase holds clones of the columns that rise through the slab, for the concrete
        ' deduction. Both lists are disposed in the Finally block.
        Dim dsCot As New List(Of Region), dsCatDauSanBase As New List(Of Region)
        '(polyline lỗ, CauKienData)
        Dim dsLo As New List(Of Object())
        For Each oid As ObjectId In btr
            If oid = idSan Then
                Continue For
            End If
            Dim ca As Entity = TryCast(tr.GetObject(oid, OpenMode.ForRead), Entity)
            If ca Is Nothing Then Continue For
            Dim kin = TryCast(ca, Polyline)
            '1a. dầm / lỗ / tường
            If kin IsNot Nothing Then
                ' Each polyline is tested as a beam first, then as an opening, and only otherwise
                ' as a wall. A polyline that carries beam data is therefore never read as a wall.
                Dim dData = CauKienEngine.DocData(tr, oid)
                If dData IsNot Nothing AndAlso DamEngine.LaDamDM(dData) AndAlso
                        dData.Day > 0 Then
                    ' The bounding-box margin is half the beam width plus 1, so a beam drawn on
                    ' the slab edge still counts. For example, a width of 220 gives a margin of
                    ' 111.
                    If BboxCham(cv, kin, dData.Day / 2 + 1) Then dsDamDoc.Add(New Object() {kin, dData})
                ElseIf dData IsNot Nothing AndAlso LaLoThung(dData) AndAlso kin.Closed Then
                    ' An opening is kept only when the average of its sampled points lies inside
                    ' the slab polygon.
                    Dim ptDaiDien = DiemDaiDien(kin)
                    If DamEngine.PointInPoly(ptDaiDien, poly) Then dsLo.Add(New Object() {kin, dData})
                Else
                    Dim tuongData = WallEngine.ReadWallData(tr, oid)
                    If tuongData IsNot Nothing AndAlso tuongData.Width > 0 Then
                        If BboxCham(cv, kin, tuongData.Width / 2 + 1) Then
                            ' The wall top is FloorBottomElev plus the wall height, with a
                            ' tolerance of 10. For example, bottom 0, height 3170 and slab bottom
                            ' 3180 give 3170 ≥ 3170, so the wall supports the slab. A height of
                            ' 3160 gives only a warning.
                            Dim dinhTuong = ws.FloorBottomElev + tuongData.Height
                            If dinhTuong >= caoDoDaySan - 10 Then
                                dsTuong.Add(New Object() {kin, tuongData})
                            Else
                                canhNorlazo.Add("Tường '" & tuongData.Name & "' đỉnh = " & CInt(dinhTuong) &
                                            " THẤP hơn đáy sàn '" & dSan.Ten & "' (= " & CInt(caoDoDaySan) &
                                            ") — không coi là đỡ sàn (muốn sàn kê tường: tăng chiều cao tường).")
                            End If
                        End If
                    End If
                End If
            Else
                '1b. cột (block) giao sàn
                Dim br = TryCast(ca, BlockReference)
                ' Entities that are neither polylines nor block references are ignored.
                If br Is Nothing Then Continue For
                Dim dC = CauKienEngine.DocData(tr, oid)
                If dC Is Nothing Then Continue For
                Dim lckCot = LoaiCauKienStore.FindBySymbol(dC.Loai)
                If lckCot Is Nothing OrElse lckCot.TinhChat <> "COT" Then Continue For
                If BboxCham(cv, br, 1) = False Then Continue For
                ' The column top is CaoDo plus Cao. A column ending more than 10 below the slab
                ' underside is skipped. One ending within ±10 of it only reduces formwork. One
                ' above underside+10 also gets a clone in the concrete-deduction list, so each
                ' list can dispose its own region.
                Dim dinh As Double = dC.CaoDo + dC.Cao
                If dinh < caoDoDaySan - 10 Then Continue For
                Dim rg = RegionCot(tr, br)
                If rg Is Nothing Then Continue For
                dsCot.Add(rg)
                If dinh > caoDoDaySan + 10 Then dsCatDauSanBase.Add(CType(rg.Clone(), Region))
            End If
        Next

        '2. Trừ dầm/tường → chia mảnh sàn.
        Dim coSanNorlazoQuanh = False, coSanCatDau = False
        ' Records whether any touching beam has TruSan checked and whether any has it unchecked.
        ' If both occur, a warning is added and whole-slab mode wins.
        For Each dam As Object() In dsDamDoc
            Dim dDam = CType(dam(1), CauKienData)
            If dDam.TruSan Then
                coSanNorlazoQuanh = True
            Else
                coSanCatDau = True
            End If
            ' A beam whose declared slab thickness differs from this slab's by more than 1 only
            ' triggers a warning; the calculation goes on with d.
            If Math.Abs(dDam.CaoSan - d) > 1 Then canhNorlazo.Add("Dầm '" & dDam.Ten & "' khai Dày sàn = " & CInt(dDam.CaoSan) &
                                                          " ≠ dày sàn '" & dSan.Ten & "' = " & CInt(d) & " — kiểm tra lại.")
        Next

        If coSanNorlazoQuanh AndAlso coSanCatDau Then canhNorlazo.Add("Sàn '" & dSan.Ten & "': dầm quanh sàn có cái CHECK 'trừ sàn' có cái KHÔNG — đang tính theo kiểu NGUYÊN TẤM (ưu tiên checkbox).")
        ' The slab is in whole-slab mode when no beam touches it or when at least one beam is
        ' TruSan. In this mode a TAM row is added, piece rows get ChiVk, piece concrete deductions
        ' are skipped in favour of the TAM row, and no TREN_TUONG row is made.
        Dim chuTrungSanChamDay As Boolean = dsDamDoc.Count = 0 OrElse coSanNorlazoQuanh
        ' Each beam and wall becomes a set of four-point body rectangles, using the beam's Day or
        ' the wall's Width as the width. TruRegion subtracts these rectangles later.
        Dim hoTruSan = New List(Of Point3d())
        For Each cot As Object() In dsDamDoc
            hoTruSan.AddRange(WallEngine.CacRectThan(CType(cot(0), Polyline), CType(cot(1), CauKienData).Day))
        Next
        Dim hoTruTuong = New List(Of Point3d())
        For Each cot As Object() In dsTuong
            hoTruTuong.AddRange(WallEngine.CacRectThan(CType(cot(0), Polyline), CType(cot(1), WallData).Width))
        Next

        ' The full area and perimeter are taken from the original curve before any subtraction.
        ' The TAM, BIEN and fallback piece rows use these values.
        Dim dienTichSan As Double = Math.Abs(cv.Area)
        Dim chuviSan As Double = ChieuDaiCurve(cv)
        Try
            ' If no Region can be built, no piece rows are made, but the TAM and on-wall steps
            ' still try their own regions.
            Dim hinhManh = RegionTuCurve(cv)
            If hinhManh IsNot Nothing Then
                TruRegion(hinhManh, hoTruSan)
                TruRegion(hinhManh, hoTruTuong)
                Dim manhNho = TachManh(hinhManh)
                hinhManh.Dispose()
                ' When nothing was subtracted and no loop was recovered, the whole slab polygon
                ' becomes the single piece. When something was subtracted and every piece
                ' vanished, no piece rows are produced.
                If manhNho.Count = 0 AndAlso hoTruSan.Count = 0 AndAlso hoTruTuong.Count = 0 Then
                    manhNho.Add(New Object() {poly, dienTichSan, chuviSan, CoCung(cv)})
                End If

                Dim ons As KLSanDong = Nothing
                For Each manh As Object() In manhNho
                    Dim maha = CType(manh(0), List(Of Point2d))
                    Dim dtich As Double = manh(1)

                    ' Thresholds are in mm². Pieces under 10000 are dropped and pieces under
                    ' 250000 are merged into one O_LE row. For example, 400×500 = 200000 is
                    ' merged, while 600×500 = 300000 gets its own O row.
                    If dtich < 10000 Then
                        'Cạnh norlazo quanh < 0.01 m2 loại.
                    ElseIf dtich < 250000 Then
                        'Ô lẻ, gộp tất cả vào 1 dòng, cộng dồn diện tích.
                        If ons Is Nothing Then ons = New KLSanDong With {.LoaiDong = "O_LE", .SoLuong = 1, .DayMm = d, .ChiVk = chuTrungSanChamDay}
                        ons.DienTichMm2 += dtich
                        ' Each merged piece adds its own centroid to CacTam, while SoLuong stays
                        ' 1.
                        ons.CacTam.Add(TamDaGiac(maha))
                        For Each rgCot As Region In dsCot
                            ' The formwork deduction is the overlap area between the piece and
                            ' each column region. The concrete deduction is that overlap times d,
                            ' and it applies only outside whole-slab mode.
                            ons.TruVkMm2 += GiaoRegionPts(maha, rgCot)
                        Next
                        If chuTrungSanChamDay = False Then
                            For Each rgCat As Region In dsCatDauSanBase
                                ons.TruBtMm3 += GiaoRegionPts(maha, rgCat) * d
                            Next
                        End If
                    Else
                        'Ô lớn: mỗi ô 1 dòng, nhận dạng hình chữ nhật.
                        Dim rg2 As KLSanDong
                        rg2 = New KLSanDong With {.LoaiDong = "O", .SoLuong = 1, .DayMm = d, .DienTichMm2 = dtich,
                                     .ChuViMm = CType(manh(2), Double), .ChiVk = chuTrungSanChamDay}
                        ' manh(3) is true when the piece has arcs or holes. In that case
                        ' NhanDangHinh can only use its bounding-box test.
                        NhanDangHinh(maha, CType(manh(3), Boolean), rg2)
                        rg2.CacTam.Add(TamDaGiac(maha))
                        For Each rgCot As Region In dsCot
                            rg2.TruVkMm2 += GiaoRegionPts(maha, rgCot)
                        Next
                        If chuTrungSanChamDay = False Then
                            For Each rgCat As Region In dsCatDauSanBase
                                rg2.TruBtMm3 += GiaoRegionPts(maha, rgCat) * d
                            Next
                        End If
                        ketQua.Add(rg2)
                    End If
                Next
                If ons IsNot Nothing Then ketQua.Add(ons)
            End If

            'Sàn nguyên tấm.
            If chuTrungSanChamDay Then
                ' The TAM row uses the full slab area and perimeter, with no beam or wall
                ' subtraction.
                Dim tam As New KLSanDong With {.LoaiDong = "TAM", .SoLuong = 1, .DayMm = d,
                                               .DienTichMm2 = dienTichSan, .ChuViMm = chuviSan}
                NhanDangHinh(poly, CoCung(cv), tam)
                tam.CacTam.Add(TamDaGiac(poly))
                ' Clones of the rising columns are subtracted, because TruRegion1 disposes what it
                ' subtracts. The lost area times d is the concrete deduction. For example,
                ' 20,000,000 − 19,840,000 = 160,000 mm², and 160,000 × 120 = 19,200,000 mm³.
                If dsCatDauSanBase.Count > 0 Then
                    Dim regTam = RegionTuCurve(cv)
                    If regTam IsNot Nothing Then
                        For Each rgCat As Region In dsCatDauSanBase
                            TruRegion1(regTam, CType(rgCat.Clone(), Region))
                        Next
                        tam.TruBtMm3 = Math.Max(0, dienTichSan - regTam.Area) * d
                        regTam.Dispose()
                    End If
                End If
                ketQua.Add(tam)
            End If

            'Phần sàn nằm trên tường.
            If chuTrungSanChamDay = False AndAlso hoTruTuong.Count > 0 Then
                Dim reg = RegionTuCurve(cv)
                If reg IsNot Nothing Then
                    ' Rising columns and beams are removed first, so that slab area already taken
                    ' by them is not counted again as resting on a wall.
                    For Each rgCat As Region In dsCatDauSanBase
                        TruRegion1(reg, CType(rgCat.Clone(), Region))
                    Next
                    If chuTrungSanChamDay = False Then
                        TruRegion(reg, hoTruSan)
                    End If
                    Dim truc_dien_tich = reg.Area
                    If chuTrungSanChamDay = True Then TruRegion(reg, hoTruSan)
                    TruRegion(reg, hoTruTuong)
                    ' The area lost to the wall subtraction is the slab area over walls. For
                    ' example, 19,000,000 before and 18,200,000 after gives 800,000.
                    Dim dienTich_Dau = Math.Max(0, truc_dien_tich - reg.Area)
                    reg.Dispose()
                    ' The row is written only when that area exceeds 10000 mm².
                    If dienTich_Dau > 10000 Then
                        'Các tường/dầm cùng chiều rộng → suy ra chiều dài.
                        Dim rongMin = -1.0
                        Dim dsRong As New List(Of Double)
                        If chuTrungSanChamDay = True Then
                            For Each dam As Object() In dsDamDoc
                                dsRong.Add(CType(dam(1), CauKienData).Day)
                            Next
                        End If
                        For Each tuong As Object() In dsTuong
                            dsRong.Add(CType(tuong(1), WallData).Width)
                        Next
                        For Each r As Double In dsRong
                            If rongMin < 0 Then
                                rongMin = r
                            ElseIf Math.Abs(r - rongMin) > 1 Then
                                rongMin = 0
                                Exit For
                            End If
                        Next
                        Dim rong = New KLSanDong With {.LoaiDong = "TREN_TUONG", .SoLuong = 1,
                                                            .DayMm = d, .DienTichMm2 = dienTich_Dau}
                        If rongMin > 0 Then
                            rong.RongMm = rongMin
                            rong.DaiMm = dienTich_Dau / rongMin
                        End If
                        ketQua.Add(rong)
                    End If
                End If
            End If
        Finally
            ' The column regions are disposed even when a step throws, so they never outlive the
            ' call.
            For Each reg In dsCot
                reg.Dispose()
            Next
            For Each reg In dsCatDauSanBase
                reg.Dispose()
            Next
        End Try

        '3. Lỗ/ô thang nằm trong sàn → 1 dòng LO + 1 dòng BIEN_LO.
        For Each lo As Object() In dsLo
            Dim coLo = CType(lo(0), Curve)
            Dim ck = CType(lo(1), CauKienData)
            ' A missing data object or name gives an empty KyHieu.
            Dim tenLo As String = If(ck IsNot Nothing, If(ck.Ten, "").Trim, "")
            Dim d2 As New KLSanDong With {.LoaiDong = "LO", .SoLuong = 1, .DayMm = d,
                                .KyHieu = tenLo,
                                .DienTichMm2 = Math.Abs(coLo.Area),
                                .ChuViMm = ChieuDaiCurve(coLo)}
            Dim poly2 = LayMauCurve(coLo)
            NhanDangHinh(poly2, CoCung(coLo), d2)
            d2.CacTam.Add(TamDaGiac(poly2))
            ketQua.Add(d2)
            Dim d3 As New KLSanDong With {.LoaiDong = "BIEN_LO", .SoLuong = 1, .DayMm = d,
                                .DienTichMm2 = d2.DienTichMm2,
                                .ChuViMm = d2.ChuViMm,
                                .LaChuNhat = d2.LaChuNhat, .DaiMm = d2.DaiMm, .RongMm = d2.RongMm}
            d3.CacTam.Add(TamDaGiac(poly2))
            ketQua.Add(d3)
        Next

        '4. BIÊN sàn: chu vi sàn × dày, ghi từng cạnh thẳng.
        Dim dsBoQuanh As New KLSanDong With {.LoaiDong = "BIEN", .SoLuong = 1,
                            .DaiMm = chuviSan, .DayMm = d, .DienTichMm2 = chuviSan * d}
        dsBoQuanh.CacTam.Add(TamDaGiac(poly))
        Dim pl = TryCast(cv, Polyline)
        ' Side lengths are listed only for a polyline with straight sides. The Mod wraps to add
        ' the closing side, and sides of 1 or less are skipped.
        If pl IsNot Nothing AndAlso CoCung(pl) = False Then
            Dim nV = pl.NumberOfVertices
            For i As Integer = 0 To nV - 1
                Dim p1 = pl.GetPoint2dAt(i), p2 = pl.GetPoint2dAt((i + 1) Mod nV)
                Dim len = p1.GetDistanceTo(p2)
                If len > 1 Then dsBoQuanh.CacCanh.Add(len)
            Next
        End If
        ' The edge row is always the last entry returned.
        ketQua.Add(dsBoQuanh)
        Return ketQua
    End Function

    '------------------------------------------------------------
    ' Tâm đa giác theo diện tích có dấu
    Friend Function TamDaGiac(ByVal pts As List(Of Point2d)) As Point2d
        ' An empty list gives the origin. The loop is the shoelace sum: a is twice the signed
        ' area, and the result is (cx/3a, cy/3a). For example, the square (0,0),(2,0),(2,2),(0,2)
        ' gives a=8 and cx=cy=24, so the centroid is (1,1).
        If pts Is Nothing OrElse pts.Count = 0 Then Return New Point2d(0, 0)
        Dim a As Double = 0, cx As Double = 0, cy As Double = 0
        For i As Integer = 0 To pts.Count - 1
            Dim p As Point2d = pts(i), q As Point2d = pts((i + 1) Mod pts.Count)
            Dim cross As Double = p.X * q.Y - q.X * p.Y
            a += cross : cx += (p.X + q.X) * cross : cy += (p.Y + q.Y) * cross
        Next
        ' For a degenerate polygon whose area is near zero, the average of its vertices is
        ' returned instead.
        If Math.Abs(a) < 0.001 Then
            Dim ax As Double = 0, ay As Double = 0
            For Each p As Point2d In pts : ax += p.X : ay += p.Y : Next
            Return New Point2d(ax / pts.Count, ay / pts.Count)
        End If
        Return New Point2d(cx / (3 * a), cy / (3 * a))
    End Function

    ''' <summary>Lỏng kiểu (margin): chỉ loại khi BBox rời nhau TRÊN
    ''' mép > margin, để cột/dầm vẽ trùng mép sàn vẫn bắt được.</summary>
    Private Function BboxCham(ByVal a As Entity, ByVal b As Entity, ByVal mo As Double) As Boolean
        Try
            ' Returns True unless the boxes are apart by more than mo on some axis. An entity
            ' without extents throws and counts as not touching.
            Dim ea = a.GeometricExtents, eb = b.GeometricExtents
            Return Not (ea.MinPoint.X > eb.MaxPoint.X + mo OrElse ea.MaxPoint.X < eb.MinPoint.X - mo OrElse
                        ea.MinPoint.Y > eb.MaxPoint.Y + mo OrElse ea.MaxPoint.Y < eb.MinPoint.Y - mo)
        Catch
            Return False
        End Try
    End Function

    Private Function DiemDaiDien(ByVal cv As Curve) As Point2d
        ' Returns the average of the sampled points, or the origin when sampling produced nothing.
        Dim pts = LayMauCurve(cv)
        Dim sx As Double = 0, sy As Double = 0
        For Each p As Point2d In pts : sx += p.X : sy += p.Y : Next
        If pts.Count > 0 Then
            Return New Point2d(sx / pts.Count, sy / pts.Count)
        Else
            Return New Point2d(0, 0)
        End If
    End Function

    Private Function CoCung(ByVal cv As Curve) As Boolean
        Dim pl = TryCast(cv, Polyline)
        ' Anything that is not a polyline is treated as curved, so it takes the sampling paths.
        If pl Is Nothing Then Return True
        For i As Integer = 0 To pl.NumberOfVertices - 1
            If Math.Abs(pl.GetBulgeAt(i)) > 0.000001 Then Return True
        Next
        Return False
    End Function

    Private Function ChieuDaiCurve(ByVal cv As Curve) As Double
        ' The length is the distance at the end parameter minus the distance at the start, and it
        ' is 0 if the curve cannot report it.
        Try : Return cv.GetDistanceAtParameter(cv.EndParam) - cv.GetDistanceAtParameter(cv.StartParam)
        Catch : Return 0 : End Try
    End Function

    ''' <summary>Lấy mẫu curve thành polygon 2D: polyline toàn cạnh thẳng
    ''' → lấy các đỉnh; curve có cung / spline → LẤY MẪU dọc theo chiều
    ''' dài (mỗi ~50mm, tối thiểu 24 điểm).</summary>
    Friend Function LayMauCurve(ByVal cv As Curve) As List(Of Point2d)
        Dim pts As New List(Of Point2d)
        Dim pl = TryCast(cv, Polyline)
        ' A polyline with straight sides returns its vertices directly, without sampling.
        If pl IsNot Nothing AndAlso Not CoCung(pl) Then
            For i As Integer = 0 To pl.NumberOfVertices - 1
                pts.Add(pl.GetPoint2dAt(i))
            Next
            Return pts
        End If
        'Curve có cung hoặc không phải polyline —
        'lấy mẫu trực tiếp từ hình học thật của curve.
        Try
            Dim chieuDai = ChieuDaiCurve(cv)
            ' Takes at least 24 samples, or one per 50 of length. For example, a length of 3000
            ' gives 60. The end point is not repeated, because k stops before soMau.
            Dim soMau As Integer = Math.Max(24, CInt(Math.Ceiling(chieuDai / 50)))
            For k As Integer = 0 To soMau - 1
                Dim p = cv.GetPointAtDist(chieuDai * k / soMau)
                pts.Add(New Point2d(p.X, p.Y))
            Next
        Catch
        End Try
        Return pts
    End Function

    Private Function RegionTuCurve(ByVal cv As Curve) As Region
        Try
            ' A clone is converted so the database entity is left untouched. Only the first region
            ' is returned, and any failure gives Nothing.
            Dim c2 = CType(cv.Clone(), Curve)
            Dim col As New DBObjectCollection : col.Add(c2)
            Dim rg = Region.CreateFromCurves(col)
            c2.Dispose()
            If rg.Count > 0 Then Return CType(rg(0), Region)
        Catch
        End Try
        Return Nothing
    End Function

    Private Function RegionTuPts(ByVal pts As List(Of Point2d)) As Region
        ' Fewer than three points cannot form a region. The temporary polyline has zero bulges and
        ' is disposed after conversion.
        If pts Is Nothing OrElse pts.Count < 3 Then Return Nothing
        Dim pl As New Polyline()
        For i As Integer = 0 To pts.Count - 1
            pl.AddVertexAt(i, pts(i), 0, 0, 0)
        Next
        pl.Closed = True
        RegionTuPts = RegionTuCurve(pl)
        pl.Dispose()
    End Function

    Private Sub TruRegion(ByVal reg As Region, ByVal rects As List(Of Point3d()))
        For Each q As Point3d() In rects
            Dim rp As New List(Of Point2d)
            ' Only the first four corners of each rectangle are used.
            For k As Integer = 0 To 3 : rp.Add(New Point2d(q(k).X, q(k).Y)) : Next
            Dim r2 = RegionTuPts(rp)
            TruRegion1(reg, r2)
        Next
    End Sub
    Private Sub TruRegion1(ByVal reg As Region, ByVal regTru As Region)
        If regTru Is Nothing Then Return
        ' A failed subtraction leaves reg unchanged. regTru is always disposed, so callers must
        ' pass clones when they still need the original.
        Try : reg.BooleanOperation(BooleanOperationType.BoolSubtract, regTru) : Catch : End Try
        Try
            If Not regTru.IsDisposed Then regTru.Dispose()
        Catch
        End Try
    End Sub

    Private Function GiaoRegionPts(ByVal pts As List(Of Point2d), ByVal regB As Region) As Double
        Dim rega = RegionTuPts(pts)
        If rega Is Nothing Then Return 0
        Dim gd As Double = 0
        Try
            ' regB is cloned for the intersection, so the same column region can be reused for
            ' every piece. Any failure gives 0.
            rega.BooleanOperation(BooleanOperationType.BoolIntersect, CType(regB.Clone(), Region))
            gd = rega.Area
        Catch
        End Try
        rega.Dispose()
        Return gd
    End Function

    Private Function RegionCot(ByVal tr As Transaction, ByVal br As BlockReference) As Region
        Dim hinhCot = DamEngine.HinhCotWorld(tr, br)
        ' The first outline is the column's outer shape, and later outlines are subtracted as
        ' holes. No outline means no region.
        If hinhCot.Count = 0 Then Return Nothing
        Dim reg = RegionTuPts(hinhCot(0))
        If reg Is Nothing Then Return Nothing
        For k As Integer = 1 To hinhCot.Count - 1
            TruRegion1(reg, RegionTuPts(hinhCot(k)))
        Next
        Return reg
    End Function

    ''' <summary>Tách mảnh: Region sau khi trừ có thể gồm nhiều loop,
    ''' mỗi loop ngoài là một ô riêng. Xả về các cạnh rời, ghép các cạnh
    ''' có đầu mút trùng thành polygon, lỗ lồng trong ô được trừ diện
    ''' tích. Mỗi ô: {điểm, diện tích, chu vi, có cung?}.</summary>
    Private Function TachManh(ByVal reg As Region) As List(Of Object())
        Dim co As New List(Of Object())
        Dim canhLe As New List(Of Object())
        Try
            '1. Xả về các cạnh đơn.
            Dim mun As New List(Of Object)
            Dim cum As New DBObjectCollection
            ' The cap of 100000 bounds re-exploding, in case nested Regions keep producing more
            ' objects.
            reg.Explode(cum)
            For Each v As Object In cum : mun.Add(v) : Next
            Dim k As Integer = 0
            While k < mun.Count AndAlso mun.Count < 100000
                Dim rgLe = TryCast(mun(k), Region)
                If rgLe IsNot Nothing Then
                    Dim su = New DBObjectCollection
                    ' An exploded sub-region is replaced by its parts, and its slot is set to
                    ' Nothing, which the next pass skips.
                    Try : rgLe.Explode(su) : For Each v As Object In su : mun.Add(v) : Next : Catch : End Try
                    rgLe.Dispose() : mun(k) = Nothing
                End If
                k += 1
            End While
            '2. Mỗi cạnh thành dãy điểm.
            For Each e As Object In mun
                If e Is Nothing Then Continue For
                Dim cv As Curve = TryCast(e, Curve)
                If cv Is Nothing Then
                    Dim dbo = TryCast(e, DBObject)
                    ' Non-curve objects from the explode are disposed and dropped.
                    If dbo IsNot Nothing Then dbo.Dispose()
                    Continue For
                End If
                Dim line = TryCast(cv, Line)
                Dim pts As New List(Of Point2d)
                Dim cung As Boolean = False
                If line IsNot Nothing Then
                    pts.Add(New Point2d(line.StartPoint.X, line.StartPoint.Y))
                    pts.Add(New Point2d(line.EndPoint.X, line.EndPoint.Y))
                Else
                    cung = True
                    Try
                        ' Cung/spline: lấy mẫu mỗi ~50mm, tối thiểu 8 đoạn.
                        Dim guiTap = cv.GetDistanceAtParameter(cv.EndParam)
                        ' Arcs and splines are sampled with at least 8 segments. soDoan+1 points
                        ' are taken, so both ends are kept for joining.
                        Dim soDoan As Integer = Math.Max(8, CInt(Math.Ceiling(guiTap / 50)))
                        For ke As Integer = 0 To soDoan
                            Dim pMau = cv.GetPointAtDist(Math.Min(guiTap, guiTap * ke / soDoan))
                            pts.Add(New Point2d(pMau.X, pMau.Y))
                        Next
                    Catch
                    End Try
                End If
                cv.Dispose()
                If pts.Count >= 2 Then canhLe.Add(New Object() {pts, cung})
            Next
        Catch
            ' A failure while exploding or sampling returns no pieces at all.
            Return co
        End Try

        '3. Lắp polygon: nối các cạnh có đầu mút trùng nhau cho tới khi
        'vòng khép lại.
        Dim mau As New List(Of Object())
        Dim daDung(canhLe.Count - 1) As Boolean
        For s As Integer = 0 To canhLe.Count - 1
            If daDung(s) Then Continue For
            daDung(s) = True
            Dim loop_ As New List(Of Point2d)(CType(canhLe(s)(0), List(Of Point2d)))
            Dim coCungLoop As Boolean = CBool(canhLe(s)(1))
            Dim ghep As Boolean = True
            While ghep AndAlso loop_.Count < 100000
                ghep = False
                Dim cuoi = loop_(loop_.Count - 1)
                ' A loop counts as closed once its last point is within 0.5 of its first and it
                ' has more than two points.
                If cuoi.GetDistanceTo(loop_(0)) < 0.5 AndAlso loop_.Count > 2 Then Exit While 'vòng đã khép
                For t As Integer = 0 To canhLe.Count - 1
                    If daDung(t) Then Continue For
                    Dim tpts = CType(canhLe(t)(0), List(Of Point2d))
                    ' Each unused edge is attached at whichever end matches the loop's last point,
                    ' reversed if needed. Arc flags propagate to the loop.
                    If tpts(0).GetDistanceTo(cuoi) < 0.5 Then
                        For u As Integer = 1 To tpts.Count - 1 : loop_.Add(tpts(u)) : Next
                    ElseIf tpts(tpts.Count - 1).GetDistanceTo(cuoi) < 0.5 Then
                        For u As Integer = tpts.Count - 2 To 0 Step -1 : loop_.Add(tpts(u)) : Next
                    Else : Continue For : End If
                    daDung(t) = True : coCungLoop = coCungLoop OrElse CBool(canhLe(t)(1)) : ghep = True : Exit For
                Next
            End While
            ' The repeated closing point is removed. Chains that never close are discarded.
            If loop_.Count >= 3 AndAlso loop_(loop_.Count - 1).GetDistanceTo(loop_(0)) < 0.5 Then
                loop_.RemoveAt(loop_.Count - 1)
                If loop_.Count >= 3 Then mau.Add(New Object() {loop_, coCungLoop})
            End If
        Next

        '4. Diện tích: ô lồng trong ô là lỗ → trừ đi.
        Dim total As Integer = mau.Count
        If total = 0 Then Return co
        Dim dem(total - 1) As Integer
        For s As Integer = 0 To total - 1
            Dim ptsS As List(Of Point2d) = mau(s)(0)
            Dim t0 As Point2d = ptsS(0)
            For t As Integer = 0 To total - 1
                If t = s Then Continue For
                ' dem(s) counts how many other loops contain the first vertex of loop s. An even
                ' count marks an outer piece, and an odd count marks a hole.
                If DamEngine.PointInPoly(t0, CType(mau(t)(0), List(Of Point2d))) Then dem(s) += 1
            Next
        Next
        For s As Integer = 0 To total - 1
            If (dem(s) Mod 2) <> 0 Then Continue For
            Dim ptsS As List(Of Point2d) = mau(s)(0)
            Dim ds As Double = Math.Abs(DamEngine.DienTichCoDau(ptsS))
            Dim coCungManh As Boolean = CBool(mau(s)(1))
            For t As Integer = 0 To total - 1
                ' Holes are the loops one level deeper that lie inside the piece. Their area is
                ' subtracted, and the piece is flagged so the corner test is skipped. For example,
                ' an outer loop with count 0 and a hole with count 1.
                If t = s OrElse dem(t) <> dem(s) + 1 Then Continue For
                Dim pv As List(Of Point2d) = mau(t)(0)
                If DamEngine.PointInPoly(pv(0), ptsS) Then
                    ds -= Math.Abs(DamEngine.DienTichCoDau(pv)) : coCungManh = True
                End If
            Next
            co.Add(New Object() {ptsS, Math.Max(0, ds), ChuViPts(ptsS), coCungManh})
        Next
        Return co
    End Function

    Private Function ChuViPts(ByVal pts As List(Of Point2d)) As Double
        Dim cv As Double = 0
        For i As Integer = 0 To pts.Count - 1
            ' The Mod adds the closing side from the last point back to the first.
            cv += pts(i).GetDistanceTo(pts((i + 1) Mod pts.Count))
        Next
        Return cv
    End Function

    ''' <summary>Nhận dạng hình chữ nhật: diện tích đa giác xấp xỉ diện
    ''' tích khung norlazo, hoặc đa giác cạnh thẳng có đúng 4 góc vuông —
    ''' ghi LaChuNhat + dài/rộng, loại khác vẫn đủ diện tích/chu vi.</summary>
    Private Sub NhanDangHinh(ByVal pts As List(Of Point2d), ByVal cung As Boolean,
                             ByVal dong As KLSanDong)
        ' The flag is reset first, so a row is only marked as a rectangle when one of the tests
        ' below passes. Fewer than four points never qualifies.
        dong.LaChuNhat = False
        If pts Is Nothing OrElse pts.Count < 4 Then Exit Sub
        Dim xMin As Double = Double.MaxValue, xMax As Double = Double.MinValue,
            yMin As Double = Double.MaxValue, yMax As Double = Double.MinValue
        For Each p As Point2d In pts
            xMin = Math.Min(xMin, p.X) : xMax = Math.Max(xMax, p.X)
            yMin = Math.Min(yMin, p.Y) : yMax = Math.Max(yMax, p.Y)
        Next
        Dim datu As Double = (xMax - xMin) * (yMax - yMin)
        Dim dta As Double = Math.Abs(DamEngine.DienTichCoDau(pts))
        ' An axis-aligned rectangle fills its bounding box to within 1%. DaiMm takes the X extent
        ' and RongMm the Y extent, whichever is longer. For example, 6000×4000 gives Dai 6000 and
        ' Rong 4000.
        If datu > 1 AndAlso dta > 1 AndAlso Math.Abs(datu - dta) / datu < 0.01 Then
            dong.LaChuNhat = True : dong.DaiMm = xMax - xMin : dong.RongMm = yMax - yMin
            Exit Sub
        End If
        ' Shapes with arcs or holes stop here, because their sampled points would not give four
        ' clean corners.
        If cung Then Exit Sub
        'Bỏ điểm trùng (< 0,5mm), lấy các đỉnh gãy góc; đủ 4 góc vuông
        '→ hình chữ nhật xoay.
        Dim mon As New List(Of Point2d)
        For i As Integer = 0 To pts.Count - 1
            Dim p As Point2d = pts(i)
            If mon.Count > 0 AndAlso mon(mon.Count - 1).GetDistanceTo(p) < 0.5 Then Continue For
            mon.Add(p)
        Next
        If mon.Count > 1 AndAlso mon(0).GetDistanceTo(mon(mon.Count - 1)) < 0.5 Then
            mon.RemoveAt(mon.Count - 1)
        End If
        Dim dinhGoc As New List(Of Point2d)
        For i As Integer = 0 To mon.Count - 1
            Dim p0 As Point2d = mon((i - 1 + mon.Count) Mod mon.Count),
                p1 As Point2d = mon(i), p2 As Point2d = mon((i + 1) Mod mon.Count)
            Dim v1 As New Vector2d(p1.X - p0.X, p1.Y - p0.Y),
                v2 As New Vector2d(p2.X - p1.X, p2.Y - p1.Y)
            If v1.Length < 0.001 OrElse v2.Length < 0.001 Then Continue For
            Dim che As Double = v1.X * v2.Y - v1.Y * v2.X
            ' A vertex is kept as a corner when the sine of its turn exceeds 0.001, so collinear
            ' points in between are ignored.
            If Math.Abs(che) / (v1.Length * v2.Length) > 0.001 Then dinhGoc.Add(p1)
        Next
        If dinhGoc.Count <> 4 Then Exit Sub
        For i As Integer = 0 To 3
            Dim p0 As Point2d = dinhGoc(i), p1 As Point2d = dinhGoc((i + 1) Mod 4),
                p2 As Point2d = dinhGoc((i + 2) Mod 4)
            Dim v1 As New Vector2d(p1.X - p0.X, p1.Y - p0.Y),
                v2 As New Vector2d(p2.X - p1.X, p2.Y - p1.Y)
            If v1.Length < 1 OrElse v2.Length < 1 Then Exit Sub
            ' The polygon is rejected unless each pair of consecutive corner sides is
            ' perpendicular within a cosine of 0.001 and each side is at least 1 long.
            If Math.Abs(v1.X * v2.X + v1.Y * v2.Y) / (v1.Length * v2.Length) > 0.001 Then Exit Sub
        Next
        ' Opposite sides are averaged, and the longer average becomes DaiMm, so a rotated
        ' rectangle still gets length ≥ width.
        Dim canhA As Double = (dinhGoc(0).GetDistanceTo(dinhGoc(1)) + dinhGoc(2).GetDistanceTo(dinhGoc(3))) / 2,
            canhB As Double = (dinhGoc(1).GetDistanceTo(dinhGoc(2)) + dinhGoc(3).GetDistanceTo(dinhGoc(0))) / 2
        dong.LaChuNhat = True : dong.DaiMm = Math.Max(canhA, canhB) : dong.RongMm = Math.Min(canhA, canhB)
    End Sub
End Module

End Namespace
