' Finds where a wall's annotation blocks sit, and works out how walls relate to each other.
' DonGiaoTuong rebuilds the Partners lists of the selected walls using CoQuanHeGiao, then rebuilds
' each wall's derived objects. JoinWalls merges the selected walls into one shape with region
' Boolean operations. CoQuanHeGiao treats two walls as related when their centerlines cross, or
' when a free end of one reaches into the other's body rectangles, tested through DauChamThan and
' DauCham1. JoinWalls turns wall outlines and opening outlines into regions, unites the bodies,
' subtracts the openings, explodes the result into model space and erases the source walls.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Shop_Tuong
Partial Public Module WallEngine

    ''' <summary>
    ''' Toa do block ghi chu (ID/Ten)
    ''' Tim block gan do (Marker TAG/OPTAG) phuc vu wallHandle (doorId=Nothing = block tuong).
    ''' </summary>
    Public Function ViTriBlockGhiChu(db As Database, tr As Transaction,
                                     wallHandle As String, doorId As String) As Point3d?
        Dim cfg As WallSettings = WallSettings.Current
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
        ' Only block references in model space that carry XData under cfg.AppName are checked, and
        ' the first match in enumeration order is returned.
        For Each idEnt As ObjectId In ms
            Dim br As BlockReference = TryCast(tr.GetObject(idEnt, OpenMode.ForRead), BlockReference)
            If br Is Nothing Then Continue For
            Dim rb As ResultBuffer = br.GetXDataForApplication(cfg.AppName)
            If rb Is Nothing Then Continue For
            Dim tag As String = Nothing, wh As String = Nothing
            ReadMarkers(rb, tag, wh)
            If wh <> wallHandle Then Continue For
            ' With no doorId, the wall's own MARK_TAG block is wanted; otherwise the match is a
            ' MARK_OPTAG block whose value read by DocMarkerThu3 equals doorId.
            If String.IsNullOrEmpty(doorId) Then
                If tag = MARK_TAG Then Return br.Position
            Else
                If tag = MARK_OPTAG AndAlso DocMarkerThu3(rb) = doorId Then Return br.Position
            End If
        Next
        ' When nothing matches, the result is a Point3d? with no value.
        Return Nothing
    End Function

#Region " Xac dinh quan he giao giua hai tuong (dung o DonGiaoTuong) "

    ''' <summary>
    ''' Hai tuong co quan he giao: giao nhau thuc te, hoac dau mut cua tuong nay
    ''' nam trong / cham vao than (rect) cua tuong kia.
    ''' </summary>
    Friend Function CoQuanHeGiao(c1 As Polyline, w1 As Double, c2 As Polyline, w2 As Double) As Boolean
        ' A real crossing of the two centerlines settles the question at once; an exception from
        ' IntersectWith is swallowed, so the endpoint test below still runs.
        Try
            Dim inter As New Point3dCollection()
            c1.IntersectWith(c2, Intersect.OnBothOperands, inter, IntPtr.Zero, IntPtr.Zero)
            If inter.Count > 0 Then Return True
        Catch
        End Try

        ' Each wall's free ends are tested against the other wall's body rectangles, so a wall
        ' that ends against the other's body still counts even when the centerlines never meet.
        Dim rect1 As List(Of Point3d()) = CacRectThan(c1, w1)
        Dim rect2 As List(Of Point3d()) = CacRectThan(c2, w2)
        If DauChamThan(c1, rect2) Then Return True
        If DauChamThan(c2, rect1) Then Return True

        Return False
    End Function

    Private Function DauChamThan(c As Polyline, rects As List(Of Point3d())) As Boolean
        ' A closed polyline has no free ends, so it can never touch by its ends.
        If c.Closed Then Return False
        ' The start tangent is negated so it points outward past the start, while the end tangent
        ' already points outward past the end. Tangents no longer than BULGE_EPS are skipped,
        ' because GetNormal needs a nonzero vector.
        Dim v0 As Vector3d = c.GetFirstDerivative(c.StartParam)
        If v0.Length > BULGE_EPS Then
            If DauCham1(c.StartPoint, -v0.GetNormal(), rects) Then Return True
        End If
        Dim v1 As Vector3d = c.GetFirstDerivative(c.EndParam)
        If v1.Length > BULGE_EPS Then
            If DauCham1(c.EndPoint, v1.GetNormal(), rects) Then Return True
        End If
        Return False
    End Function

    Private Function DauCham1(p As Point3d, outDir As Vector3d,
                                     rects As List(Of Point3d())) As Boolean
        For Each rect As Point3d() In rects
            ' An end inside a rectangle, within the EPS_TRONG tolerance, is a hit at once.
            ' Otherwise a ray from the end along outDir goes to TiaCatRect, and it counts only
            ' when t0 is below 1.0 and cPhu is above 0.01.
            If InsideRect(p, rect, EPS_TRONG) Then Return True
            Dim t0 As Double
            Dim cPhu As Double
            If TiaCatRect(p, outDir, rect, t0, cPhu, -0.5) AndAlso
               t0 < 1.0 AndAlso cPhu > 0.01 Then Return True
        Next
        Return False
    End Function

#End Region

#Region " Giao tuong (noi dau cham) va Noi tuong (gop region) "

    ''' <summary>
    ''' Giao tuong: xac dinh lai quan he giao giua cac tuong duoc chon,
    ''' cap nhat danh sach Partners roi dung lai cac doi tuong phai sinh.
    ''' Tra ve so tuong da xu ly.
    ''' </summary>
    Public Function DonGiaoTuong(db As Database, sel As ObjectIdCollection) As Integer
        Dim cfg As WallSettings = WallSettings.Current
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim wallIds As New List(Of ObjectId)
            Dim wallDatas As New List(Of WallData)
            Dim wallHandles As New List(Of String)
            Dim cores As New List(Of Polyline)
            Dim seen As New HashSet(Of ObjectId)
            ' Each selected object is resolved to its centerline, and the seen set drops repeats.
            ' Walls without WallData or without a Polyline centerline are skipped, so the four
            ' lists stay index-aligned.
            For Each o As ObjectId In sel
                Dim cid As ObjectId = ResolveCenterlineId(db, tr, o)
                If cid.IsNull OrElse Not seen.Add(cid) Then Continue For
                Dim wd As WallData = ReadWallData(tr, cid)
                Dim pl As Polyline = TryCast(tr.GetObject(cid, OpenMode.ForRead), Polyline)
                If wd Is Nothing OrElse pl Is Nothing Then Continue For
                wallIds.Add(cid)
                wallDatas.Add(wd)
                cores.Add(pl)
                wallHandles.Add(pl.Handle.ToString())
            Next
            ' The early return leaves the Using block, so the uncommitted transaction is disposed.
            If wallIds.Count = 0 Then Return 0

            ' Partner handles that point to selected walls are dropped, since they are recomputed
            ' below; partners outside the selection are kept once each. For example, if A and B
            ' are selected and A's Partners are [B, X, X], they become [X].
            Dim selSet As New HashSet(Of String)(wallHandles)
            For Each wd As WallData In wallDatas
                Dim kept As New List(Of String)()
                For Each pInfo As String In wd.Partners
                    If Not selSet.Contains(pInfo) AndAlso Not kept.Contains(pInfo) Then kept.Add(pInfo)
                Next
                wd.Partners.Clear()
                wd.Partners.AddRange(kept)
            Next

            ' Each unordered pair is tested once, and a relation is recorded in both walls'
            ' Partners without duplicates; three walls give three tests.
            For i As Integer = 0 To wallIds.Count - 2
                For j As Integer = i + 1 To wallIds.Count - 1
                    If CoQuanHeGiao(cores(i), wallDatas(i).Width, cores(j), wallDatas(j).Width) Then
                        If Not wallDatas(i).Partners.Contains(wallHandles(j)) Then wallDatas(i).Partners.Add(wallHandles(j))
                        If Not wallDatas(j).Partners.Contains(wallHandles(i)) Then wallDatas(j).Partners.Add(wallHandles(i))
                    End If
                Next
            Next

            ' The application name is registered before any XData under it is written.
            EnsureRegApp(db, tr, cfg.AppName)
            Dim ms As BlockTableRecord = GetModelSpace(db, tr, OpenMode.ForWrite)

            For i As Integer = 0 To wallIds.Count - 1
                Dim core As Polyline = CType(tr.GetObject(wallIds(i), OpenMode.ForWrite), Polyline)
                Dim wallHandle As String = core.Handle.ToString()

                Dim co_hatch As Boolean = False
                Dim coOpening As Boolean = False
                ' DeleteDerived sets co_hatch, and it is ORed into CoHatch, so once true it stays
                ' true and is passed on to BuildDerived.
                DeleteDerived(db, tr, cfg.AppName, wallHandle, co_hatch, coOpening, False, core, wallDatas(i).Width, wallDatas(i))
                wallDatas(i).CoHatch = wallDatas(i).CoHatch OrElse co_hatch

                ' The centerline XData is rewritten with the updated Partners before BuildDerived
                ' recreates the wall's derived objects.
                core.XData = MakeCenterXData(cfg.AppName, wallDatas(i))
                BuildDerived(db, tr, ms, core, wallDatas(i), wallHandle, wallDatas(i).CoHatch)
            Next
            tr.Commit()
            ' The count is the number of distinct walls processed, not the number of related
            ' pairs.
            Return wallIds.Count
        End Using
    End Function

    ''' <summary>
    ''' Noi tuong: gop cac tuong duoc chon thanh 1 shape bang phep Union cac Region
    ''' than tuong, tru cac lo mo (Subtract), explode ket qua vao model space
    ''' roi xoa tuong goc. Tra ve so doi tuong tao ra.
    ''' </summary>
    Public Function JoinWalls(db As Database, sel As ObjectIdCollection) As Integer
        Dim cfg As WallSettings = WallSettings.Current
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' The application is registered and the wall layer prepared up front, so the exploded
            ' pieces can be layered and tagged below.
            EnsureRegApp(db, tr, cfg.AppName)
            Dim ms As BlockTableRecord = GetModelSpace(db, tr, OpenMode.ForWrite)
            Dim aid As ObjectId = LayerHelper.EnsureLayer(db, tr, cfg.WallLayer, cfg.WallColor)

            Dim allIds As New List(Of ObjectId)
            Dim seen As New HashSet(Of ObjectId)
            For Each o As ObjectId In sel
                Dim cid As ObjectId = ResolveCenterlineId(db, tr, o)
                If Not cid.IsNull AndAlso seen.Add(cid) Then allIds.Add(cid)
            Next
            If allIds.Count = 0 Then Return 0

            Dim allPush As New List(Of Region)()
            Dim allPop As New List(Of Region)()
            ' Only walls that gave a region are erased once the joined shape is in place.
            Dim gopIds As New List(Of ObjectId)()

            ' Each wall adds its body outline as regions to allPush and its openings as regions to
            ' allPop. The temporary outline polylines are never added to the database and are
            ' disposed once converted.
            For Each cid As ObjectId In allIds
                Dim pl As Polyline = TryCast(tr.GetObject(cid, OpenMode.ForRead), Polyline)
                If pl Is Nothing Then Continue For

                Dim wd As WallData = ReadWallData(tr, cid)
                If wd Is Nothing Then Continue For

                ' Outline than tuong
                Dim outline As Polyline = BuildOutlinePolyline(pl, wd.Width,
                                                         Nothing, Nothing)
                If outline Is Nothing Then Continue For

                Dim truoc As Integer = allPush.Count
                ThemRegionTuOutline(outline, allPush)
                outline.Dispose()
                ' If the outline gave no region, the wall is left out entirely: it is not added to
                ' gopIds, it is not erased, and its openings are not subtracted.
                If allPush.Count = truoc Then Continue For
                gopIds.Add(cid)

                ' Moi lo mo thanh region de tru sau khi gop
                For Each o As WallOpening In wd.Openings
                    Dim lo As Polyline = TaoOutlineLo(pl, o, wd.Width)
                    If Not lo Is Nothing Then
                        ThemRegionTuOutline(lo, allPop)
                        lo.Dispose()
                    End If
                Next
            Next

            If allPush.Count = 0 Then Return 0

            ' UNION tat ca region than tuong
            Dim huger As Region = allPush(0)
            ' allPush(0) accumulates the union, and a union that throws is ignored, which leaves
            ' that region's area out. Each other region is disposed after its turn; for example,
            ' three wall regions and two opening regions give two unions and then two
            ' subtractions.
            For i As Integer = 1 To allPush.Count - 1
                Try
                    huger.BooleanOperation(BooleanOperationType.BoolUnite,
                                            allPush(i))
                Catch
                End Try
                Try : allPush(i).Dispose() : Catch : End Try
            Next

            ' Tru cac lo: SUBTRACT
            For Each lo As Region In allPop
                Try
                    huger.BooleanOperation(BooleanOperationType.BoolSubtract, lo)
                Catch
                End Try
                Try : lo.Dispose() : Catch : End Try
            Next

            ' Explode + them vao model space
            Dim dbc As New DBObjectCollection()
            ' Each exploded entity is put on the wall layer, appended to model space and
            ' registered with the transaction before its JOINED marker XData is attached; only
            ' entities are counted.
            huger.Explode(dbc)
            Dim count As Integer = 0
            For Each obj As DBObject In dbc
                Dim ent As Entity = TryCast(obj, Entity)
                If ent Is Nothing Then Continue For

                ent.LayerId = aid
                ms.AppendEntity(ent)
                tr.AddNewlyCreatedDBObject(ent, True)
                ent.XData = MakeMarkerXData(cfg.AppName, "JOINED", "", "")
                count += 1
            Next
            ' The accumulated region itself is never added to the database, so it is disposed
            ' here.
            huger.Dispose()

            ' Xoa tuong goc va cac doi tuong phai sinh
            For Each cid As ObjectId In gopIds
                Dim ent As Entity = TryCast(tr.GetObject(cid, OpenMode.ForRead), Entity)
                If ent Is Nothing Then Continue For
                Dim wallHandle As String = ent.Handle.ToString()
                Dim deletedHatch As Boolean = False, deletedOpening As Boolean = False
                DeleteDerived(db, tr, cfg.AppName, wallHandle,
                               deletedHatch, deletedOpening, True,
                               TryCast(ent, Polyline), 0.0, Nothing)
                ' The entity was opened ForRead, so it is upgraded before Erase.
                ent.UpgradeOpen()
                ent.Erase()
            Next

            tr.Commit()
            ' The result is the number of exploded entities added, not the number of walls joined.
            Return count
        End Using

    End Function

    ''' <summary>
    ''' The single outline is wrapped in a collection for Region.CreateFromCurves, and any regions
    ''' it yields are appended to dich. Callers detect success by comparing the list's count before
    ''' and after the call.
    ''' </summary>
    Private Sub ThemRegionTuOutline(outline As Polyline, dich As List(Of Region))
        Dim dbc As New DBObjectCollection()
        dbc.Add(outline)
        Try
            ' Region creation failures are ignored; the outline then adds nothing, and its wall is kept.
            Dim lst As DBObjectCollection = Region.CreateFromCurves(dbc)
            For Each obj As DBObject In lst
                Dim r As Region = TryCast(obj, Region)
                If Not r Is Nothing Then dich.Add(r)
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns the four corners of an opening's band across the wall. Returns Nothing when the
    ''' clipped span is no longer than BULGE_EPS or a tangent degenerates.
    ''' </summary>
    Private Function LoRectCorners(center As Polyline, op As WallOpening,
                                   width As Double,
                                   Optional moRong As Double = 0.0) As Point3d()
        Dim dai As Double = center.Length
        ' The span from DistAlong minus moRong to DistAlong plus Width plus moRong is clamped to
        ' the centerline. For example, length 5000, DistAlong 4800, Width 900 and moRong 0 give va
        ' 4800 and vb 5000, a 200-unit band.
        Dim va As Double = Math.Max(0.0, op.DistAlong - moRong)
        Dim vb As Double = Math.Min(dai, op.DistAlong + op.Width + moRong)
        If vb - va <= BULGE_EPS Then Return Nothing

        Dim chieu As Double = width / 2.0
        Dim pa As Point3d = center.GetPointAtDist(va)
        Dim pb As Point3d = center.GetPointAtDist(vb)

        ' Each point is projected onto the polyline before its parameter is requested, so
        ' GetParameterAtPoint gets a point on the curve; the tangent is then taken at that
        ' parameter.
        Dim pa_moving As Double = center.GetParameterAtPoint(center.GetClosestPointTo(pa, False))
        Dim pb_moving As Double = center.GetParameterAtPoint(center.GetClosestPointTo(pb, False))
        Dim da As Vector3d = center.GetFirstDerivative(pa_moving)
        Dim db As Vector3d = center.GetFirstDerivative(pb_moving)
        If da.Length < BULGE_EPS OrElse db.Length < BULGE_EPS Then Return Nothing
        ' Tangents are rotated 90 degrees about world Z to get the left-hand normal. Each end is
        ' offset along its own normal, so where the two tangents differ the corners form a
        ' quadrilateral rather than a rectangle.
        Dim na As Vector3d = da.GetNormal().RotateBy(Math.PI / 2.0, Vector3d.ZAxis)
        Dim nb As Vector3d = db.GetNormal().RotateBy(Math.PI / 2.0, Vector3d.ZAxis)

        ' The corners run left at va, left at vb, right at vb, then right at va, forming one
        ' continuous loop around the band.
        Return New Point3d() {
            pa + na * chieu, pb + nb * chieu, pb - nb * chieu, pa - na * chieu}
    End Function

    ''' <summary>
    ''' Tao outline lo hinh chu nhat (co chieu day tuong) tu
    ''' center + WallOpening, dung lam lo de tru khi gop tuong thanh Region.
    ''' </summary>
    Private Function TaoOutlineLo(center As Polyline,
                                         op As WallOpening,
                                         width As Double) As Polyline
        ' No widening is applied here, and a degenerate opening yields Nothing, which JoinWalls
        ' skips.
        Dim corners As Point3d() = LoRectCorners(center, op, width)
        If corners Is Nothing Then Return Nothing
        Return RectToPolyline(corners)
    End Function

#End Region

End Module
End Namespace
