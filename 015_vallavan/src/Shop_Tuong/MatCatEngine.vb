' Draws a 2D section in model space for a cut line from ptTrai to ptPhai. VeMatCat scans model
' space and turns walls, beams, other walls, slabs and columns crossed by the cut into pieces,
' each with a start and end distance along the cut and an elevation range above the floor bottom.
' It then draws each piece as a bordered, hatched rectangle placed at base3. It also draws plaster
' lines, door dimensions, doors visible behind the cut (filtered by LocCuaThay), a ground line,
' horizontal and overall dimensions, and a title. Elevation marks are only gathered into cacCaoDo;
' VeCaoDoSau later draws that list as blocks and text. Every created entity is tagged with XData
' through GanTheMC.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Tuong
Module MatCatEngine

    ' TAG cho moi thu mat cat tao ra
    Friend Const TAG_MC As String = "CKMC"

    ' Layer chung cho mat cat
    Private Const LAYER_MC As String = "SXC_MATCAT"

    '================================================================
    '  VE MAT CAT - API de cac ham cat goi
    '      truc doc = cao do that    truc ngang = do dai doc mat cat
    '================================================================
    Friend Function VeMatCat(db As Database, tr As Transaction,
                             ptTrai As Point3d, ptPhai As Point3d, base3 As Point3d,
                             tenMC As String, cacCaoDo As List(Of Double()),
                             huongSau As Vector3d) As Integer
        ' Returns tongMP, the number of hatched pieces plus door outlines drawn. When it is zero,
        ' the ground line, overall dimensions, title and elevation marks are all skipped. Scanning
        ' of model space ends before anything is appended, so new section entities are never read
        ' back as source.
        Dim set_ = WallSettings.Current
        ' Spacing between dimension rows is at least 150, or twice the text height, whichever is
        ' larger; for example, CaoChu 250 gives 500.
        Dim GAP As Double = Math.Max(150.0, 2.0 * set_.CaoChu)
        ' Every z below is relative to floorZ0, so z = 0 is the ground line at base3.Y.
        Dim floorZ0 As Double = set_.FloorBottomElev
        Dim floorZ1 As Double = set_.FloorTopElev

        Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim ms = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

        Dim idMC = LayerHelper.EnsureLayer(db, tr, LAYER_MC, 7)
        Dim idBien = LayerHelper.EnsureLayer(db, tr, set_.WallLayer, set_.WallColor)
        Dim idHatch = LayerHelper.EnsureLayer(db, tr, set_.FillLayer, set_.FillColor)
        Dim idTrIn = LayerHelper.EnsureLayer(db, tr, set_.PlasterInLayer, set_.PlasterInColor)
        Dim idTrOut = LayerHelper.EnsureLayer(db, tr, set_.PlasterOutLayer, set_.PlasterOutColor)

        ' Polyline tham chieu ptTrai -> ptPhai
        Dim trucTuong As New Polyline()
        ' Temporary reference line that is never added to the database; distances along it (0..L)
        ' become the x offsets from base3. Only X and Y of the points are used.
        trucTuong.AddVertexAt(0, New Point2d(ptTrai.X, ptTrai.Y), 0, 0, 0)
        trucTuong.AddVertexAt(1, New Point2d(ptPhai.X, ptPhai.Y), 0, 0, 0)
        Dim L As Double = trucTuong.Length

        ' --- pre-pass: bien cac LO THUNG (san) de tru khoang lo ---
        Dim cacLo As New List(Of List(Of Point2d))()
        ' Pre-pass: collects the closed polylines that SanEngine flags as slab holes as point
        ' outlines, so slab pieces can later have those holes cut out.
        For Each idL As ObjectId In ms
            Dim cd = CauKienEngine.DocData(tr, idL)
            If cd Is Nothing OrElse Not SanEngine.LaLoThung(cd) Then Continue For
            Dim bp = TryCast(tr.GetObject(idL, OpenMode.ForRead), Polyline)
            If bp IsNot Nothing AndAlso bp.Closed Then cacLo.Add(SanEngine.LayMauCurve(bp))
        Next

        Dim mangTuong As New List(Of MangTuongCat)()
        Dim mangBT As New List(Of MangBTCat)()
        Dim cuaSauCand As New List(Of CuaSau)()   ' cua o phia sau (loc cuoi vong lap theo chan)
        Dim chanSauList As New List(Of ChanSau)() ' moi tuong xuyen qua mat cat - de loc cua bi che
        ' huongTuong: cu ly doc mat cat; huongSau: do sau vuong goc
        Dim huongTuong As Vector3d = (ptPhai - ptTrai).GetNormal()


        ' Main pass. Each entity is handled inside its own Try, so an entity that throws is
        ' skipped without stopping the rest.
        For Each idE As ObjectId In ms
            Try
                Dim ent = TryCast(tr.GetObject(idE, OpenMode.ForRead), Entity)
                If ent Is Nothing Then Continue For
                Dim pl = TryCast(ent, Polyline)

                ' ---- TUONG / VACH ----
                If pl IsNot Nothing Then
                    ' Polylines carrying wall data with positive width and height take the wall
                    ' branch below; all other polylines are handled as components by their type's
                    ' TinhChat.
                    Dim wd = WallEngine.ReadWallData(tr, idE)
                    If wd Is Nothing OrElse wd.Width <= 0.0 OrElse wd.Height <= 0.0 Then
                        ' ---- CAU KIEN dang polyline ----
                        Dim cdD = CauKienEngine.DocData(tr, idE)
                        If cdD Is Nothing Then Continue For
                        Dim lkD = LoaiCauKienStore.FindBySymbol(cdD.Loai)
                        If lkD Is Nothing Then Continue For
                        Select Case lkD.TinhChat
                            Case "DAM"
                                If cdD.Day <= 0 OrElse cdD.Cao <= 0 Then Continue For
                                Dim laDamDM As Boolean = DamEngine.LaDamDM(cdD)
                                ' A beam that LaDamDM accepts sits flush under the floor top. For
                                ' example, floorZ0 0, floorZ1 3300 and Cao 400 give 2900..3300.
                                ' Other beams use CaoDo directly as their bottom.
                                Dim dnBias As Double = If(laDamDM, floorZ1 - cdD.Cao - floorZ0, cdD.CaoDo)
                                ' The beam body rectangles of width Day are intersected with the
                                ' cut; each result is a {start, end} pair of distances along the
                                ' cut.
                                Dim polyD = WallEngine.CacRectThan(pl, cdD.Day)
                                For Each kgD In WallEngine.CacKhoangGiaoTrenTim(trucTuong, polyD)
                                    mangBT.Add(New MangBTCat With {
                                        .h1 = kgD(0), .h2 = kgD(1),
                                        .z1 = dnBias, .z2 = dnBias + cdD.Cao,
                                        .ten = cdD.Ten, .laDam = laDamDM, .layerId = pl.LayerId})
                                Next
                            Case "TUONG_KHAC"
                                ' This kind of wall is kept when either its end height or its
                                ' start height is positive.
                                If cdD.Day <= 0 OrElse Math.Max(cdD.Cao, cdD.CaoChan) <= 0 Then Continue For
                                Dim polyN = WallEngine.CacRectThan(pl, cdD.Day)
                                Dim hdlN = pl.Handle.ToString()
                                ' xuyen qua mat cat -> chan sau
                                For Each polyPts In polyN
                                    ' Min/max start at the extremes so the first vertex sets them.
                                    ' h is the distance along the cut and t is the depth behind it
                                    ' along huongSau.
                                    Dim cs As New ChanSau With {.h1 = Double.MaxValue, .h2 = Double.MinValue,
                                            .t1 = Double.MaxValue, .t2 = Double.MinValue, .chuHandle = hdlN}
                                    For Each p3 In polyPts
                                        Dim h0 As Double = (p3 - ptTrai).DotProduct(huongTuong)
                                        Dim t0 As Double = (p3 - ptTrai).DotProduct(huongSau)
                                        cs.h1 = Math.Min(cs.h1, h0) : cs.h2 = Math.Max(cs.h2, h0)
                                        cs.t1 = Math.Min(cs.t1, t0) : cs.t2 = Math.Max(cs.t2, t0)
                                    Next
                                    ' Only footprints that reach more than 10 units behind the cut
                                    ' are kept as blockers, because anything entirely in front
                                    ' cannot hide a door behind.
                                    If cs.t2 > 10 Then chanSauList.Add(cs)
                                Next
                                For Each kg In WallEngine.CacKhoangGiaoTrenTim(trucTuong, polyN)
                                    ' caoT noi suy theo vi tri doc tuong: dau = cao chan, cuoi = cao
                                    Dim pMid As Point3d = trucTuong.GetPointAtDist((kg(0) + kg(1)) / 2.0)
                                    ' Used when the polyline is too short or the projection
                                    ' throws; frac is clamped to 0..1 below.
                                    Dim frac As Double = 0.5
                                    Try
                                        If pl.Length > 1.0 Then frac = KhoangCachDocTim(pl, pMid) / pl.Length
                                    Catch
                                    End Try
                                    Dim caoHere As Double = cdD.CaoChan + (cdD.Cao - cdD.CaoChan) * Math.Max(0.0, Math.Min(1.0, frac))
                                    ' When the interpolated height is under 2, the larger of the
                                    ' two heights is used instead.
                                    If caoHere < 2.0 Then caoHere = Math.Max(cdD.Cao, cdD.CaoChan)
                                    ' These walls always use ANSI31 with the global fill scale,
                                    ' and both border and hatch use the component's own layer.
                                    mangTuong.Add(New MangTuongCat With {
                                        .h1 = kg(0), .h2 = kg(1), .caoT = caoHere,
                                        .pat = "ANSI31", .sc = set_.FillScale,
                                        .layerBien = pl.LayerId, .layerHatch = pl.LayerId})
                                Next
                            ' The slab runs down from floor top by its thickness. For example,
                            ' floorZ1 3300, floorZ0 0 and Day 150 give 3150..3300. Open polylines
                            ' are ignored.
                            Case "SAN_DAY"
                                ' SAN: cac khoang trong vung san, tru khoang lo thung
                                If cdD.Day <= 0 OrElse Not pl.Closed Then Continue For
                                ' The slab's own sampled outline is the inside test for
                                ' KhoangQuaVung; the hole outlines from the pre-pass are then
                                ' removed by TruKhoangLo.
                                Dim cacLo2 = SanEngine.LayMauCurve(pl)
                                For Each kgS In KhoangQuaVung(trucTuong, pl, cacLo2)
                                    For Each kgL In TruKhoangLo(trucTuong, kgS, cacLo)
                                        mangBT.Add(New MangBTCat With {
                                            .h1 = kgL(0), .h2 = kgL(1),
                                            .z1 = floorZ1 - cdD.Day - floorZ0, .z2 = floorZ1 - floorZ0,
                                            .ten = cdD.Ten, .layerId = pl.LayerId})
                                    Next
                                Next
                        End Select
                        ' Component polylines never fall through to the wall or block handling.
                        Continue For
                    End If

                    ' vatLieu may be Nothing, in which case the global fill pattern and scale
                    ' apply.
                    Dim vatLieu = MaterialStore.FindBySymbol(wd.MaterialSymbol)
                    Dim polyWall = WallEngine.CacRectThan(pl, wd.Width)
                    Dim handleTuong As String = pl.Handle.ToString()

                    ' ---- cac khoang tuong cat ----
                    For Each kg In WallEngine.CacKhoangGiaoTrenTim(trucTuong, polyWall)
                        Dim mt As New MangTuongCat With {
                            .h1 = kg(0), .h2 = kg(1), .caoT = wd.Height,
                            .pat = If(vatLieu IsNot Nothing, vatLieu.HatchPattern, set_.FillPattern),
                            .sc = If(vatLieu IsNot Nothing, vatLieu.HatchScale, set_.FillScale),
                            .layerBien = idBien, .layerHatch = idHatch
                        }
                        ' ---- tim cua tai vi tri giua khoang ----
                        Dim midPt = trucTuong.GetPointAtDist((kg(0) + kg(1)) / 2.0)
                        ' Cu ly doc theo tim tuong pl
                        Dim distMid As Double = KhoangCachDocTim(pl, midPt)
                        For Each op In wd.Openings
                            If distMid >= op.DistAlong - 1.0 AndAlso distMid <= op.DistAlong + op.Width + 1.0 Then
                                mt.op = op : Exit For
                            End If
                        Next

                        ' ---- thong tin trat hai ben ----
                        mt.coTrTrai = wd.PlasterLeft.CoTrat()
                        mt.coTrPhai = wd.PlasterRight.CoTrat()
                        mt.dayTrTrai = wd.PlasterLeft.Thickness
                        mt.dayTrPhai = wd.PlasterRight.Thickness
                        mt.caoTrTrai = wd.PlasterLeft.ChieuCaoTrat(wd.Height)
                        mt.caoTrPhai = wd.PlasterRight.ChieuCaoTrat(wd.Height)
                        mt.modeTrTrai = wd.PlasterLeft.Mode
                        mt.modeTrPhai = wd.PlasterRight.Mode

                        ' ben trai tuong nam ve phia h1 hay h2 cua khoang
                        Dim tuongMT As Point3d
                        ' Decides which end of the piece faces the wall's left side. The tangent
                        ' rotated +90° about Z points left; the point half a width that way is
                        ' projected onto the cut. If its distance is below the piece midpoint,
                        ' left is at h1. On failure or a near-zero tangent, the default True
                        ' stays.
                        Try
                            tuongMT = pl.GetClosestPointTo(midPt, False)
                            Dim fVet = pl.GetFirstDerivative(pl.GetParameterAtPoint(tuongMT))
                            If fVet.Length > 0.0001 Then
                                Dim vuongVeH1 = fVet.GetNormal().RotateBy(Math.PI / 2.0, Vector3d.ZAxis)
                                Dim diemH1 = tuongMT + vuongVeH1 * (wd.Width / 2.0)
                                mt.traiLaH1 = KhoangCachDocTim(trucTuong, diemH1) < (kg(0) + kg(1)) / 2.0
                            End If
                        Catch
                        End Try

                        mangTuong.Add(mt)
                    Next

                    ' ---- CHAN: than tuong xuyen qua mat cat ----
                    For Each polyPts In polyWall
                        Dim cs As New ChanSau With {.h1 = Double.MaxValue, .h2 = Double.MinValue,
                                .t1 = Double.MaxValue, .t2 = Double.MinValue, .chuHandle = handleTuong}
                        For Each ptP In polyPts
                            Dim h0 As Double = (ptP - ptTrai).DotProduct(huongTuong)
                            Dim t0 As Double = (ptP - ptTrai).DotProduct(huongSau)
                            cs.h1 = Math.Min(cs.h1, h0) : cs.h2 = Math.Max(cs.h2, h0)
                            cs.t1 = Math.Min(cs.t1, t0) : cs.t2 = Math.Max(cs.t2, t0)
                        Next
                        If cs.t2 > 10 Then chanSauList.Add(cs)
                    Next
                    ' ---- cua o phia sau mat cat ----
                    For Each op In wd.Openings
                        Try
                            ' Door edges are clamped to the wall length. Doors narrower than 2 or
                            ' lower than 2 are dropped.
                            Dim dh1 = Math.Max(0.0, Math.Min(pl.Length, op.DistAlong))
                            Dim dh2 = Math.Max(0.0, Math.Min(pl.Length, op.DistAlong + op.Width))
                            If dh2 - dh1 < 2.0 OrElse op.DoorHeight < 2.0 Then Continue For
                            Dim mid = pl.GetPointAtDist((dh1 + dh2) / 2.0)
                            Dim distDoc As Double = (mid - ptTrai).DotProduct(huongSau)
                            ' The door midpoint must lie deeper than half the wall width plus 10
                            ' behind the cut. This excludes doors in front of the cut (negative
                            ' depth) and doors in a wall lying on the cut line.
                            If distDoc < wd.Width / 2.0 + 10.0 Then Continue For
                            Dim z1 = Math.Max(0.0, op.SillHeight)
                            ' The door top is capped at the wall height, and the sill is floored
                            ' at 0.
                            Dim z2 = Math.Min(wd.Height, op.SillHeight + op.DoorHeight)
                            If z2 - z1 < 2.0 Then Continue For
                            ' vi tri hai mep cua chieu len huong mat cat
                            Dim t1 As Double = (pl.GetPointAtDist(dh1) - ptTrai).DotProduct(huongTuong)
                            Dim t2 As Double = (pl.GetPointAtDist(dh2) - ptTrai).DotProduct(huongTuong)
                            cuaSauCand.Add(New CuaSau With {.h1 = Math.Min(t1, t2), .h2 = Math.Max(t1, t2),
                                    .z1 = z1, .z2 = z2, .dist = distDoc, .chuHandle = handleTuong})
                        Catch
                        End Try
                    Next
                    Continue For
                End If

                ' ---- CAU KIEN dang block: COT ----
                Dim blk = TryCast(ent, BlockReference)
                If blk Is Nothing Then Continue For
                Dim cdk = CauKienEngine.DocData(tr, idE)
                If cdk Is Nothing OrElse cdk.Cao <= 0 Then Continue For
                Dim lkLoai = LoaiCauKienStore.FindBySymbol(cdk.Loai)
                If lkLoai Is Nothing OrElse lkLoai.TinhChat <> "COT" Then Continue For
                Dim hinhList = DamEngine.HinhCotWorld(tr, blk)
                If hinhList.Count = 0 Then Continue For
                ' A temporary closed polyline is built from the outline only to find where the cut
                ' crosses it.
                Dim plCot As New Polyline()
                For i As Integer = 0 To hinhList(0).Count - 1
                    plCot.AddVertexAt(i, hinhList(0)(i), 0, 0, 0)
                Next
                plCot.Closed = True

                ' Column pieces span from CaoDo to CaoDo + Cao and keep the block's layer.
                For Each kgK In KhoangQuaVung(trucTuong, plCot, hinhList(0))
                    mangBT.Add(New MangBTCat With {
                        .h1 = kgK(0), .h2 = kgK(1),
                        .z1 = cdk.CaoDo, .z2 = cdk.CaoDo + cdk.Cao,
                        .ten = cdk.Ten, .layerId = ent.LayerId})       ' cot dung layer cau kien
                Next
                plCot.Dispose()
            Catch
            End Try
        Next

        ' ---- cac dai BT cat ngang qua tung khoang tuong ----
        For Each mt In mangTuong
            For Each bt0 In mangBT
                If bt0.h1 < mt.h2 - 1.0 AndAlso bt0.h2 > mt.h1 + 1.0 AndAlso
               bt0.z1 < mt.caoT - 1.0 AndAlso bt0.z2 > 1.0 Then
                    mt.daiBT.Add(New Double() {Math.Max(0.0, bt0.z1), Math.Min(mt.caoT, bt0.z2)})
                End If
            Next
        Next

        Dim tongMP As Integer = 0
        Dim zTrenMax As Double = 0.0
        Dim insBienLine = New List(Of Double)()   ' cac bien ngang de dim
        Dim mocDimList = New List(Of Double)()    ' cac moc cao do

        ' Looks for a dimension style named by the setup prefix plus the integer drawing scale
        ' (scale below 1 counts as 1). If it is missing or the lookup throws, the current
        ' db.Dimstyle is used.
        Dim idDimCK = LayerHelper.EnsureLayer(db, tr, set_.DimLayer, set_.DimColor)
        Dim styleId As ObjectId = db.Dimstyle
        Try
            Dim dst = CType(tr.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
            Dim tenStyle As String = mdl_setup_sxcad.SYS_DIMSTYLE_SXC & CStr(CInt(Math.Max(1.0, set_.TyLeBanVe)))
            If dst.Has(tenStyle) Then styleId = dst(tenStyle)
        Catch
        End Try

        ' Start x for the overall height dimension. Door dimension chains push it right, and 5 GAP
        ' is subtracted before use.
        Dim xDimBT As Double = L + GAP
        ' Tallest of floor height, wall heights and concrete tops; each door dimension chain runs
        ' up to it.
        Dim tongChieuCaoMax As Double = floorZ1 - floorZ0
        For Each mt In mangTuong : tongChieuCaoMax = Math.Max(tongChieuCaoMax, mt.caoT) : Next
        For Each bt0 In mangBT : tongChieuCaoMax = Math.Max(tongChieuCaoMax, bt0.z2) : Next

        ' ---- ve cac mang BT ----
        For Each bt0 In mangBT
            ' Concrete without a source layer goes on the section layer. The True argument makes
            ' VeMang use a solid gray fill.
            Dim lopBT As ObjectId = If(bt0.layerId.IsNull, idMC, bt0.layerId)
            tongMP += VeMang(db, tr, ms, lopBT, lopBT, base3,
                             bt0.h1, bt0.h2, bt0.z1, bt0.z2, True, "", 0.0)
            zTrenMax = Math.Max(zTrenMax, bt0.z2)
            insBienLine.Add(bt0.h1) : insBienLine.Add(bt0.h2)
        Next

        ' ---- ve mang tuong ----
        For Each mt In mangTuong
            ' chia khoang tuong theo cao do: chan, cua, dai BT
            Dim ctPts As New List(Of Double)()
            ' The wall piece is split at its bottom, top, door limits and band limits. For
            ' example, caoT 3000, door 0..2100 and band 2600..3000 sort to
            ' 0,0,2100,2600,3000,3000. Only 2100..2600 is hatched: the door span is skipped and
            ' the band was drawn as concrete.
            ctPts.Add(0.0) : ctPts.Add(mt.caoT)
            If mt.op IsNot Nothing Then
                ctPts.Add(Math.Max(0.0, mt.op.SillHeight))
                ctPts.Add(Math.Min(mt.caoT, mt.op.SillHeight + mt.op.DoorHeight))
            End If
            For Each kg2 In mt.daiBT
                ctPts.Add(kg2(0)) : ctPts.Add(kg2(1))
            Next
            ctPts.Sort()
            For i As Integer = 0 To ctPts.Count - 2
                Dim z1 As Double = ctPts(i), z2 As Double = ctPts(i + 1)
                ' Sub-bands under 2 are skipped, which also removes the zero-length gaps from
                ' duplicate split points.
                If z2 - z1 < 2.0 Then Continue For
                Dim mid As Double = (z1 + z2) / 2.0
                If mt.op IsNot Nothing AndAlso mid > mt.op.SillHeight AndAlso mid < mt.op.SillHeight + mt.op.DoorHeight Then Continue For
                Dim trong = False
                For Each kgBT In mt.daiBT
                    If mid > kgBT(0) AndAlso mid < kgBT(1) Then trong = True : Exit For
                Next
                If trong Then Continue For  ' BT da duoc ve rieng
                tongMP += VeMang(db, tr, ms, If(mt.layerBien.IsNull, idBien, mt.layerBien),
                                 If(mt.layerHatch.IsNull, idHatch, mt.layerHatch),
                                 base3, mt.h1, mt.h2, z1, z2, False, mt.pat, mt.sc)
            Next
            zTrenMax = Math.Max(zTrenMax, mt.caoT)
            insBienLine.Add(mt.h1) : insBienLine.Add(mt.h2)

            ' ---- line trat hai ben ----
            If mt.coTrTrai Then
                ' The plaster line sits outside the wall face by its thickness, on the side
                ' traiLaH1 selects. For example, h1 1000 and thickness 15 give x 985. Mode "Ngoai"
                ' picks the outer layer; any other value picks the inner one.
                Dim xT = If(mt.traiLaH1, mt.h1 - mt.dayTrTrai, mt.h2 + mt.dayTrTrai)
                Dim lopT = If(mt.modeTrTrai = "Ngoai", idTrOut, idTrIn)
                VeLineDoc(db, tr, ms, lopT, base3, xT, 0.0, mt.caoTrTrai)
            End If
            If mt.coTrPhai Then
                Dim xT = If(mt.traiLaH1, mt.h2 + mt.dayTrPhai, mt.h1 - mt.dayTrPhai)
                Dim lopT = If(mt.modeTrPhai = "Ngoai", idTrOut, idTrIn)
                VeLineDoc(db, tr, ms, lopT, base3, xT, 0.0, mt.caoTrPhai)
            End If

            ' ---- dim doc tai cua ----
            If mt.op IsNot Nothing Then
                ' The door dimension chain runs 0, sill (when above 2), door top, and the top of a
                ' band starting within 50 of the door top. It continues to wall top and the
                ' overall maximum. For example, door 0..2100, lintel 2100..2300, caoT 3000 and max
                ' 3300 give four dimensions.
                Dim oz1 = Math.Max(0.0, mt.op.SillHeight)
                Dim oz2 = Math.Min(mt.caoT, oz1 + mt.op.DoorHeight)
                ' moc: 0 -> (sill) -> oz2 -> [dai tren cua] -> caoT -> cao lon nhat
                Dim moc = New List(Of Double)()
                moc.Add(0.0)
                If oz1 > 2.0 Then moc.Add(oz1)
                moc.Add(oz2)
                For Each kgT In mt.daiBT       ' dai BT ngay tren cua
                    If Math.Abs(kgT(0) - oz2) < 50.0 AndAlso kgT(1) < mt.caoT - 2.0 Then
                        moc.Add(kgT(1)) : Exit For
                    End If
                Next
                moc.Add(mt.caoT)
                moc.Add(tongChieuCaoMax)
                moc.Sort()
                ' Extension points are placed at h2 + GAP and the dimension line at h2 + 2 GAP.
                Dim xDimDoc = mt.h2 + GAP
                Dim xMepDoc = mt.h2 + 2.0 * GAP
                For i2 As Integer = 0 To moc.Count - 2
                    If moc(i2 + 1) - moc(i2) < 2.0 Then Continue For
                    VeDimDoc(db, tr, ms, idDimCK, styleId, base3, xDimDoc, moc(i2), moc(i2 + 1), xMepDoc)
                Next
                ' The overall height dimension is moved past the farthest door chain, and the door
                ' top becomes an elevation mark.
                xDimBT = Math.Max(xDimBT, xMepDoc)
                ThemMocCaoDo(mocDimList, oz2)
            End If
        Next
        ' Cua phia sau khong bi tuong khac che
        Dim cuaThay = LocCuaThay(cuaSauCand, chanSauList)

        If cuaThay.Count > 0 Then
            Dim idCua As ObjectId = LayerHelper.EnsureLayer(db, tr, set_.DoorLayer, set_.DoorColor)
            For Each cs In cuaThay
                ' Door outlines are clipped to the cut length 0..L, and each one drawn adds 1 to
                ' tongMP.
                Dim dlo = Math.Max(0.0, cs.h1), dhi = Math.Min(L, cs.h2)
                If dhi - dlo < 2.0 Then Continue For
                Dim ring = New Polyline()
                ring.AddVertexAt(0, New Point2d(base3.X + dlo, base3.Y + cs.z1), 0, 0, 0)
                ring.AddVertexAt(1, New Point2d(base3.X + dhi, base3.Y + cs.z1), 0, 0, 0)
                ring.AddVertexAt(2, New Point2d(base3.X + dhi, base3.Y + cs.z2), 0, 0, 0)
                ring.AddVertexAt(3, New Point2d(base3.X + dlo, base3.Y + cs.z2), 0, 0, 0)
                ring.Closed = True
                ring.LayerId = idCua
                ThemVaGan(db, tr, ms, ring)
                tongMP += 1
            Next
        End If


        If tongMP > 0 Then
            ' The overall height is at least the floor height.
            Dim zTren As Double = Math.Max(zTrenMax, set_.FloorTopElev - set_.FloorBottomElev)
            ' Duong mat dat
            Dim pgByEnt = New Polyline()
            pgByEnt.AddVertexAt(0, New Point2d(base3.X - 500.0, base3.Y), 0, 0, 0)
            pgByEnt.AddVertexAt(1, New Point2d(base3.X + L + 500.0, base3.Y), 0, 0, 0)
            pgByEnt.ConstantWidth = 10.0
            pgByEnt.ColorIndex = 6
            pgByEnt.LayerId = idMC
            ThemVaGan(db, tr, ms, pgByEnt)
            ' ---- Dim doc tong chieu cao ----
            xDimBT -= 5.0 * GAP
            Dim xMepL As Double = xDimBT + GAP
            VeDimDoc(db, tr, ms, idDimCK, styleId, base3, xDimBT, 0.0, zTren, xMepL)

            ' ---- Dim ngang giua cac bien ----
            insBienLine.Sort()
            Dim cumNgang = New List(Of Double)()
            For Each b0 In insBienLine
                If cumNgang.Count = 0 OrElse b0 - cumNgang(cumNgang.Count - 1) > 1.0 Then cumNgang.Add(b0)
            Next

            For i0 As Integer = 0 To cumNgang.Count - 2
                VeDimNgang(db, tr, ms, idDimCK, styleId, base3, cumNgang(i0), cumNgang(i0 + 1), -GAP, -2 * GAP)
            Next
            ' ---- Dim ngang tong ----
            If cumNgang.Count >= 2 Then
                VeDimNgang(db, tr, ms, idDimCK, styleId, base3, cumNgang(0), cumNgang(cumNgang.Count - 1), -2 * GAP, -3 * GAP)
            End If

            ' ---- Ten mat cat ----
            Dim txt = New DBText()
            ' %%u is the AutoCAD underline code, so the section name is drawn underlined.
            txt.TextString = "%%uMẶT CẮT " & tenMC & "-" & tenMC
            txt.Height = 300.0
            txt.Position = New Point3d(base3.X + L / 2.0 - 1200.0, base3.Y - 3.0 * GAP - 1200.0, 0.0)
            txt.LayerId = idMC
            ThemVaGan(db, tr, ms, txt)

            ' ---- Cac moc cao do ----
            ThemMocCaoDo(mocDimList, 0.0)
            ThemMocCaoDo(mocDimList, floorZ1 - floorZ0)
            For Each mt In mangTuong : ThemMocCaoDo(mocDimList, mt.caoT) : Next
            For Each bt0 In mangBT       ' day dam
                If bt0.laDam Then ThemMocCaoDo(mocDimList, bt0.z1)
            Next
            Dim xDimCD As Double = base3.X + xMepL + GAP
            mocDimList.Sort()
            For Each cao In mocDimList
                ' Each triple holds the drawing x, the drawing y and the real elevation floorZ0 +
                ' z, ready for VeCaoDoSau.
                cacCaoDo.Add(New Double() {xDimCD, base3.Y + cao, floorZ0 + cao})
            Next
        End If

        trucTuong.Dispose()
        Return tongMP
    End Function

    ''' <summary>
    ''' Draws each triple from cacCaoDo as a scaled block plus text. k is the text height over 150,
    ''' with the text height at least 50; CaoChu 300 gives k 2. A failing mark is skipped.
    ''' </summary>
    Friend Sub VeCaoDoSau(cacCaoDo As List(Of Double()))
        ' ti le block cao do theo chieu cao chu
        Dim caoChu As Double = Math.Max(50.0, WallSettings.Current.CaoChu)
        Dim k As Double = caoChu / 150.0
        For Each cd In cacCaoDo
            Try
                ChenBlockCaoDo(cd(0), cd(1), k)
                ' chu cao do (m)
                Dim tenCao As String
                ' The text shows metres with two decimals. |z| under 0.5 uses %%p (the plus/minus
                ' symbol); otherwise a sign is used, so 3300 gives "+ 3.30" and -450 gives "-
                ' 0.45".
                Dim mt As Double = Math.Abs(cd(2)) / 1000.0
                If Math.Abs(cd(2)) < 0.5 Then
                    tenCao = "%%p " & mt.ToString("F2")
                ElseIf cd(2) > 0 Then
                    tenCao = "+ " & mt.ToString("F2")
                Else
                    tenCao = "- " & mt.ToString("F2")
                End If
                ' The text sits 150k right of and 62k above the block insertion point.
                mdl_ve.AddTextSXC(cd(0) + 150 * k, cd(1) + 62 * k, tenCao, caoChu, mdl_setup_sxcad.LA_TEXT(), 0.7, 0.0, 0.0, 0.0, False)
            Catch
            End Try
        Next
    End Sub

    ' Chen 1 block cao do (CAODO_SXC) tai (x,y), scale k, vao model
    Private Sub ChenBlockCaoDo(x As Double, y As Double, k As Double)
        ' Uses its own transaction on the active document, not the caller's. A Return before
        ' Commit leaves nothing added when the "CAODO_SXC" block is not defined.
        Try
            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            Dim db = doc.Database
            Using tr = db.TransactionManager.StartTransaction()
                Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                If Not bt.Has("CAODO_SXC") Then Return
                Dim msr = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim br As New BlockReference(New Point3d(x, y, 0), bt("CAODO_SXC"))
                br.ScaleFactors = New Scale3d(k)
                msr.AppendEntity(br) : tr.AddNewlyCreatedDBObject(br, True)
                GanTheMC(db, tr, br)
                tr.Commit()
            End Using
        Catch
        End Try
    End Sub

    '================================================================
    '  CUA PHIA SAU: giu cua gan truoc, bo cua trung voi cua da giu
    '  hoac bi cac tuong khac (gan hon) che tu nua be rong tro len
    '================================================================
    Private Function LocCuaThay(cands As List(Of CuaSau), chans As List(Of ChanSau)) As List(Of CuaSau)
        ' Candidates are sorted by depth in place, so nearer doors are kept first. A door whose
        ' span overlaps a kept door by more than half its own width is dropped.
        Dim ketQua As New List(Of CuaSau)()
        cands.Sort(Function(a, b) a.dist.CompareTo(b.dist))
        For Each cs In cands
            Dim rong As Double = cs.h2 - cs.h1
            If rong < 2.0 Then Continue For
            Dim trung As Boolean = False
            For Each daGiu In ketQua
                Dim chong As Double = Math.Min(cs.h2, daGiu.h2) - Math.Max(cs.h1, daGiu.h1)
                If chong > 0.5 * rong Then
                    trung = True : Exit For
                End If
            Next
            If trung Then Continue For
            Dim cacChe As New List(Of Double())()
            For Each ch In chans
                ' A wall's own footprint never hides its own doors, and the handle comparison
                ' ignores case.
                If String.Equals(ch.chuHandle, cs.chuHandle, StringComparison.OrdinalIgnoreCase) Then Continue For
                ' A footprint blocks only if it starts more than 10 short of the door depth and
                ' reaches more than 10 behind the cut.
                If ch.t1 >= cs.dist - 10.0 OrElse ch.t2 <= 10.0 Then Continue For
                Dim a0 As Double = Math.Max(cs.h1, ch.h1)
                Dim b0 As Double = Math.Min(cs.h2, ch.h2)
                If b0 - a0 > 1.0 Then cacChe.Add(New Double() {a0, b0})
            Next
            Dim tongChe As Double = 0.0
            If cacChe.Count > 0 Then
                ' Blocked spans are sorted and merged, so overlaps count once. For example, a door
                ' 1000..1900 with spans 1000..1300 and 1200..1500 gives 500 blocked. That is at
                ' least 450, so the door is dropped.
                cacChe.Sort(Function(x, y) x(0).CompareTo(y(0)))
                Dim dau As Double = cacChe(0)(0)
                Dim cuoi As Double = cacChe(0)(1)
                For i As Integer = 1 To cacChe.Count - 1
                    If cacChe(i)(0) <= cuoi Then
                        cuoi = Math.Max(cuoi, cacChe(i)(1))
                    Else
                        tongChe += cuoi - dau
                        dau = cacChe(i)(0)
                        cuoi = cacChe(i)(1)
                    End If
                Next
                tongChe += cuoi - dau
            End If
            If tongChe >= 0.5 * rong Then Continue For
            ketQua.Add(cs)
        Next
        Return ketQua
    End Function

    ' Cu ly doc tim tu dau curve den hinh chieu cua diem p
    Private Function KhoangCachDocTim(tim As Curve, p As Point3d) As Double
        ' The point is projected onto the curve without extending it, and its distance from the
        ' curve start is returned.
        Dim vet = tim.GetClosestPointTo(p, False)
        Return tim.GetDistanceAtParameter(tim.GetParameterAtPoint(vet))
    End Function

    ' Cac khoang (cu ly doc catPl) nam trong vung "mau"
    Private Function KhoangQuaVung(catPl As Polyline, bien As Curve,
                                   mau As List(Of Point2d)) As List(Of Double())
        ' Splits the cut at its crossings with bien and at both ends. Each piece longer than 1 is
        ' kept when its midpoint is inside mau. For example, crossings at 2000 and 6000 on a 10000
        ' cut keep 2000..6000 if 4000 is inside. If intersecting throws, only the whole cut is
        ' tested.
        Dim ketqua = New List(Of Double())()
        Dim chiaidoc = New List(Of Double)()
        Try
            Dim co = New Point3dCollection()
            catPl.IntersectWith(bien, Intersect.OnBothOperands, co, IntPtr.Zero, IntPtr.Zero)
            For Each pr As Point3d In co
                chiaidoc.Add(KhoangCachDocTim(catPl, pr))
            Next
        Catch
        End Try
        chiaidoc.Add(0.0)
        chiaidoc.Add(catPl.Length)
        chiaidoc.Sort()

        For i = 0 To chiaidoc.Count - 2
            Dim a0 = chiaidoc(i), b0 = chiaidoc(i + 1)
            If b0 - a0 <= 1.0 Then Continue For
            Try
                Dim d = catPl.GetPointAtDist((a0 + b0) / 2.0)
                If DamEngine.PointInPoly(New Point2d(d.X, d.Y), mau) Then
                    ketqua.Add(New Double() {a0, b0})
                End If
            Catch
            End Try
        Next
        Return ketqua
    End Function

    ' Khoang da co, bo di cac doan nam trong lo thung
    Private Function TruKhoangLo(catPl As Polyline, kg As Double(),
            cacLo As List(Of List(Of Point2d))) As List(Of Double())
        Dim ketQua = New List(Of Double())()
        ' With no holes the input pair is returned as is.
        If cacLo.Count = 0 Then
            ketQua.Add(kg) : Return ketQua
        End If
        ' buoc lay mau doc khoang
        Dim buoc = 200.0

        ' Samples every 200 and keeps the runs whose sample midpoints are outside every hole, so
        ' hole edges snap to sample marks. For example, {0,1000} with a hole over 450..650 gives
        ' {0,400} and {600,1000}.
        Dim moc = New List(Of Double)()
        moc.Add(kg(0))
        Dim k0 = kg(0) + buoc
        While k0 < kg(1) : moc.Add(k0) : k0 += buoc : End While
        moc.Add(kg(1))

        Dim trongLo = False, dauCat = kg(0)
        For i = 0 To moc.Count - 2
            Dim giua = catPl.GetPointAtDist((moc(i) + moc(i + 1)) / 2.0)
            Dim laoTrongLo = False
            For Each lo In cacLo
                If DamEngine.PointInPoly(New Point2d(giua.X, giua.Y), lo) Then
                    laoTrongLo = True : Exit For
                End If
            Next
            If Not laoTrongLo AndAlso Not trongLo Then
                trongLo = True : dauCat = moc(i)
            ElseIf laoTrongLo AndAlso trongLo Then
                trongLo = False
                If moc(i) - dauCat > 1.0 Then ketQua.Add(New Double() {dauCat, moc(i)})
            End If
        Next
        ' A run still open at the end is closed at the interval end.
        If trongLo AndAlso kg(1) - dauCat > 1.0 Then ketQua.Add(New Double() {dauCat, kg(1)})
        Return ketQua
    End Function

    '================================================================
    '  DIM / LINE
    '================================================================

    ' Dim ngang cho mat cat
    Private Sub VeDimNgang(db As Database, tr As Transaction, ms As BlockTableRecord,
            layerId As ObjectId, styleId As ObjectId,
            base3 As Point3d, hA As Double, hB As Double, yGoc As Double, yDim As Double)
        ' Extension origins are at yGoc relative to base3 and the dimension line at yDim. The
        ' empty text shows the measured value. Spans under 2 are skipped.
        If hB - hA < 2.0 Then Return
        Try
            Dim d = New RotatedDimension(0, New Point3d(base3.X + hA, base3.Y + yGoc, 0),
                    New Point3d(base3.X + hB, base3.Y + yGoc, 0),
                    New Point3d(base3.X + (hA + hB) / 2.0, base3.Y + yDim, 0),
                    "", styleId)
            d.LayerId = layerId
            ThemVaGan(db, tr, ms, d)
        Catch
        End Try
    End Sub

    Private Sub VeDimDoc(db As Database, tr As Transaction, ms As BlockTableRecord,
            layerId As ObjectId, styleId As ObjectId,
            base3 As Point3d, xMep As Double, yA As Double, yB As Double, xDim As Double)
        ' The π/2 rotation makes the dimension vertical, measuring yA..yB at x offset xMep with
        ' its line at xDim.
        If yB - yA < 2.0 Then Return
        Try
            Dim d = New RotatedDimension(Math.PI / 2.0,
                    New Point3d(base3.X + xMep, base3.Y + yA, 0),
                    New Point3d(base3.X + xMep, base3.Y + yB, 0),
                    New Point3d(base3.X + xDim, base3.Y + (yA + yB) / 2.0, 0),
                    "", styleId)
            d.LayerId = layerId
            ThemVaGan(db, tr, ms, d)
        Catch
        End Try
    End Sub

    Private Sub ThemMocCaoDo(mocCD As List(Of Double), zRel As Double)
        ' Linear duplicate check; the first mark within 1 unit wins.
        For Each m In mocCD
            If Math.Abs(m - zRel) < 1.0 Then Return
        Next
        mocCD.Add(zRel)
    End Sub

    Private Sub VeLineDoc(db As Database, tr As Transaction, ms As BlockTableRecord,
            layerId As ObjectId, base3 As Point3d, x As Double, y1 As Double, y2 As Double)
        ' Vertical line at x offset x from base3, between y1 and y2; lines shorter than 2 are
        ' skipped.
        If y2 - y1 < 2.0 Then Return
        Dim ln = New Line(New Point3d(base3.X + x, base3.Y + y1, 0),
                          New Point3d(base3.X + x, base3.Y + y2, 0))
        ln.LayerId = layerId
        ThemVaGan(db, tr, ms, ln)
    End Sub

    '================================================================
    '  CO SO - AP DUNG CHUNG
    '================================================================

    ' Ve 1 mang chu nhat co vien va hatch
    Private Function VeMang(db As Database, tr As Transaction, ms As BlockTableRecord,
            layerBien As ObjectId, layerHatch As ObjectId, base3 As Point3d,
            h1 As Double, h2 As Double, y1 As Double, y2 As Double,
            laBT As Boolean, pattern As String, scale As Double) As Integer
        ' Returns 0 when the rectangle is under 1 unit either way. Otherwise it returns 1, even if
        ' the hatch step throws after the border is added.
        If h2 - h1 < 1.0 OrElse y2 - y1 < 1.0 Then Return 0

        Dim x1 = base3.X + h1, x2 = base3.X + h2
        Dim yy1 = base3.Y + y1, yy2 = base3.Y + y2

        Dim pl = New Polyline()
        pl.AddVertexAt(0, New Point2d(x1, yy1), 0, 0, 0)
        pl.AddVertexAt(1, New Point2d(x2, yy1), 0, 0, 0)
        pl.AddVertexAt(2, New Point2d(x2, yy2), 0, 0, 0)
        pl.AddVertexAt(3, New Point2d(x1, yy2), 0, 0, 0)
        pl.Closed = True
        pl.LayerId = layerBien
        Dim idBien = ThemVaGan(db, tr, ms, pl)

        Try
            Dim hat = New Hatch()
            hat.LayerId = layerHatch
            ms.AppendEntity(hat) : tr.AddNewlyCreatedDBObject(hat, True)
            If laBT Then
                ' Concrete is always solid fill with color 8. Wall pattern names that
                ' SetHatchPattern rejects fall back to SOLID, and a scale of 0 or less keeps the
                ' default.
                hat.ColorIndex = 8
                hat.SetHatchPattern(HatchPatternType.PreDefined, "SOLID")
            Else
                ' Hatch tuong theo mau vat lieu; neu mau khong co thi dung SOLID
                If scale > 0 Then hat.PatternScale = scale
                Try
                    hat.SetHatchPattern(HatchPatternType.PreDefined, pattern)
                Catch
                    hat.SetHatchPattern(HatchPatternType.PreDefined, "SOLID")
                End Try
            End If
            hat.Associative = False
            Dim loops = New ObjectIdCollection()
            loops.Add(idBien)
            ' The hatch boundary is the border polyline just added; the hatch is non-associative,
            ' so later edits to the border do not update it.
            hat.AppendLoop(HatchLoopTypes.[Default], loops)
            hat.EvaluateHatch(True)
            GanTheMC(db, tr, hat)
        Catch
        End Try
        Return 1
    End Function

    Private Function ThemVaGan(db As Database, tr As Transaction, ms As BlockTableRecord,
                               ent As Entity) As ObjectId
        ' Appends to model space, registers the entity with the transaction, tags it, and returns
        ' its new id.
        ms.AppendEntity(ent)
        tr.AddNewlyCreatedDBObject(ent, True)
        GanTheMC(db, tr, ent)
        Return ent.ObjectId
    End Function

    Private Sub GanTheMC(db As Database, tr As Transaction, ent As Entity)
        Try
            ' Registers the application name, then tags the entity with it and TAG_MC. Failures
            ' are ignored, leaving the entity untagged.
            CauKienEngine.EnsureRegAppCK(db, tr)
            ent.XData = New ResultBuffer(New TypedValue(1001, "SXCAD.SHOPCK"),
                                         New TypedValue(1000, TAG_MC))
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' One wall piece on the cut: h1..h2 along the cut, hatched up to caoT. A Null layer falls back
    ''' to the wall or fill layer.
    ''' </summary>
    Private Class MangTuongCat
        Public h1 As Double
        Public h2 As Double
        Public caoT As Double                     ' chieu cao tuong tai khoang cat
        Public pat As String = "ANSI31"
        Public sc As Double = 1.0
        Public op As WallOpening                  ' cua tai vi tri nay (hoac Nothing)
        Public daiBT As New List(Of Double())     ' cac dai BT {z duoi, z tren}
        Public coTrTrai As Boolean                ' co trat ben trai
        Public coTrPhai As Boolean
        Public dayTrTrai As Double
        Public dayTrPhai As Double
        Public caoTrTrai As Double
        Public caoTrPhai As Double
        Public modeTrTrai As String = ""
        Public modeTrPhai As String = ""
        Public traiLaH1 As Boolean = True         ' ben trai tuong nam phia h1
        Public layerBien As ObjectId = ObjectId.Null
        Public layerHatch As ObjectId = ObjectId.Null
    End Class

    ''' <summary>
    ''' A door seen behind the cut: h1..h2 along the cut, z1..z2 elevation, depth dist, and the
    ''' handle of its own wall.
    ''' </summary>
    Private Class CuaSau
        Public h1 As Double
        Public h2 As Double
        Public z1 As Double
        Public z2 As Double
        Public dist As Double
        Public chuHandle As String = ""
    End Class

    ''' <summary>
    ''' Bounding box of one wall body in cut coordinates: h along the cut, t depth behind it. It is
    ''' used to hide doors lying farther back.
    ''' </summary>
    Private Class ChanSau
        Public h1 As Double
        Public h2 As Double
        Public t1 As Double
        Public t2 As Double
        Public chuHandle As String = ""
    End Class

    ''' <summary>
    ''' One concrete piece. laDam marks flush beams, whose bottoms become elevation marks, and a
    ''' Null layer falls back to the section layer.
    ''' </summary>
    Private Class MangBTCat
        Public h1 As Double
        Public h2 As Double
        Public z1 As Double
        Public z2 As Double
        Public ten As String = ""
        Public laDam As Boolean
        Public layerId As ObjectId = ObjectId.Null
    End Class
End Module
End Namespace
