' Generates rotated wall dimensions in AutoCAD from selected drawing entities. DimKTTuong reads
' rotated dimensions and curves tagged with vallaVan.MBT.BEA xdata into WallInfor records, and
' curves tagged vallaVan.MBT.BEA.MIA into the mias list. It takes columns and segments from
' TongHopTuongs and can build a closed boundary from regions. It then groups parallel lines into
' point chains, adds segment and column points to each chain, and hands each chain to
' SplitDimension, committing the results in one transaction. FillThickness and
' SetThicknessByNearWall give zero-thickness segments a width from the nearest parallel wall.
' DimTuDong is a separate command that dimensions selected blocks against curves on layer LA.BT.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports sxcad.mdl_ve
Imports sxCAD_NET10


Namespace Mat_Bang_Tuong
Friend Module DimKhoangCachVoids

    ''' <summary>
    ''' Convenience overload that always draws dimensions; the boundary, mias and cols it collects
    ''' are discarded.
    ''' </summary>
    Public Sub DimKTTuong(ids As List(Of ObjectId), byboundary As Boolean, Optional askcol As Boolean = True)
        Dim boundary As Polyline = Nothing
        Dim cols As New List(Of ColumnInfor)
        Dim mias As New List(Of Curve)
        DimKTTuong(ids, True, boundary, mias, cols, byboundary, askcol)
    End Sub


    ''' <summary>
    ''' DrawDim = True sẽ Ghi Dim của Kích Thước Tường
    ''' DrawDim = False sẽ Ghi Đường norlazo của Kích Thước Tường
    ''' </summary>
    ''' <param name="ids"></param>
    ''' <param name="boundary">Chu Vi Tường và Cột</param>
    ''' <param name="mias">Đường Trục Lưới</param>
    ''' <param name="byboundary">Tâm Boundary = MiddlePoint Tâm tường</param>
    Public Function DimKTTuong(ids As List(Of ObjectId), drawDim As Boolean, ByRef boundary As Polyline, ByRef mias As List(Of Curve), ByRef cols As List(Of ColumnInfor), byboundary As Boolean, Optional askcol As Boolean = True) As List(Of ItemSegment)
        ' An empty id list returns this empty list at once, and no transaction is started.
        Dim segs As New List(Of ItemSegment)
        If ids.Count = 0 Then Return segs
        Dim voids As New List(Of Solid3d)
        Dim doc As Document = Curs.Document
        Dim db As Database = doc.Database()
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' The cols passed in by reference is replaced here, and later possibly by a filtered
            ' or user-picked list, so callers read the final columns back through it.
            cols = TongHopTuongs.TongHopCotSimple(True, ids)
            segs = TongHopTuongs.TongHopItemsegmentSimple(True, ids)
            Dim allbeams As New List(Of WallInfor)
            Dim cmb As New Extents3d
            For Each id In ids
                ' Opened for write even on locked layers; erased objects are not opened. Entities
                ' without bounds are skipped and do not widen the combined extents.
                Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForWrite, False, True), Entity)
                If ent Is Nothing OrElse ent.Bounds Is Nothing Then
                Else
                    cmb.AddExtents(ent.Bounds.Value)
                    Dim [dim] As RotatedDimension = TryCast(ent, RotatedDimension)
                    If [dim] IsNot Nothing Then
                        ' Dimensions measuring under 1 are ignored; a WallInfor is kept only with
                        ' positive B and H and a curve longer than 10.
                        If [dim] Is Nothing OrElse [dim].Measurement < 1 Then Continue For
                        Dim infor As WallInfor = WallInfor.ReadFrom([dim])
                        If infor.B > 0 AndAlso infor.H > 0 AndAlso
                           Curves.Length(infor.Curve) > 10 Then
                            allbeams.Add(infor)
                        End If
                    Else
                        Dim line As Curve = TryCast(ent, Curve)
                        If line IsNot Nothing Then
                            ' The two xdata checks are independent, so one curve can be both a
                            ' mias line and a wall source.
                            If ent.GetXDataForApplication("vallaVan.MBT.BEA.MIA") IsNot Nothing Then
                                mias.Add(line)
                            End If

                            If line.GetXDataForApplication("vallaVan.MBT.BEA") IsNot Nothing Then
                                Dim infor As WallInfor = WallInfor.ReadFrom(line)
                                If infor.B < 0.001 OrElse infor.H < 0.001 Then Continue For
                                ' A tagged curve is exploded and each piece of length 3 or more
                                ' gets its own clone of the WallInfor, re-pointed to that piece's
                                ' ends, so a polyline wall becomes one record per edge.
                                Dim list = Curves.Explode(line).ToList(Of Curve)
                                For Each item In list
                                    If Curves.Length(item) < 3 Then Continue For
                                    Dim infor2 As WallInfor = infor.Clone
                                    infor2.UpdateFrom(item.StartPoint, item.EndPoint)
                                    allbeams.Add(infor2)
                                Next
                            End If
                        End If
                    End If
                End If
            Next

            ' A box whose min X exceeds its max X means no entity contributed bounds, so nothing
            ' is dimensioned and only the segments are returned.
            If cmb.MinPoint.X > cmb.MaxPoint.X Then
                EDs.Princ("⚠ Không có đối tượng hợp lệ (Bounds) để tổng hợp KL tường — kiểm tra bản vẽ recover/đối tượng lỗi.", "")
                Return segs
            End If
            ' Columns count as part of this plan only if their middle centre lies inside the
            ' selection extents offset by 500.
            cmb = cmb.GetOffset(500)
            Dim cols2 = cols.Where(Function(x) x.Curve.MiddleCenter.Inside(cmb)).ToList
            ' The user is asked for a column plan only when none was found inside, boundary mode
            ' is on and askcol is set.
            If cols2.Count = 0 AndAlso byboundary AndAlso askcol Then
                If MsgBox("Không tìm thấy Cột trong mặt bằng. Bạn có muốn chọn mặt bằng cột hay không?", vbYesNoCancel, "sxCAD") = MsgBoxResult.Yes Then
                    cols2 = TongHopTuongs.TongHopCotSimple(False, Nothing)
                    If cols2.Count > 0 Then
                        Dim pt As Point3d = GetPointWCS(ED, vbCr & "Xác định điểm cơ sở", True)
                        If GetResult = PromptStatus.OK Then
                            For Each col In cols2
                                ' Columns picked elsewhere are shifted so the chosen base point
                                ' moves to the origin; the later shift by pt places them relative
                                ' to the point the jig leaves in pt.
                                col.Curve.TransformBy(Matrix3d.Displacement(-pt.GetAsVector))
                            Next

                            Dim bc = cols2.Select(Function(x) x.Curve).ToCollection()
                            Dim off As String = ""

                            If JigTranslation(bc, pt, "", off, vbCr & "Xác định điểm đặt") = PromptStatus.OK Then
                                For Each col In cols2
                                    col.Curve.TransformBy(Matrix3d.Displacement(pt.GetAsVector))
                                Next
                            Else
                                ' Cancelling the placement drops the picked columns, so the
                                ' unfiltered cols list is kept at the next step.
                                cols2 = New List(Of ColumnInfor)
                            End If
                        End If
                    End If
                End If
            End If
            If cols2.Count > 0 Then cols = cols2
            Dim lsts As New List(Of Curve)
            Dim lstmias As New List(Of Curve)
            Dim ply As Polyline = Nothing
            ' The boundary needs at least two mias curves; column outlines are appended to the
            ' caller's mias list to close regions against columns.
            If byboundary AndAlso mias.Count > 1 Then
                For Each item In cols2
                    mias.Add(item.Curve)
                Next
                Dim rgs As New List(Of Region)
                ' Region creation errors are swallowed, leaving rgs empty and skipping the
                ' boundary path.
                Try
                    If mias.Count > 0 Then rgs = Region.CreateFromCurves(mias.ToCollection).ToList.ToList(Of Region)
                Catch ex As Exception
                End Try
                If rgs.Count > 1 Then
                    ' Sorted by descending area: rg1 is the largest region, which is united in
                    ' place with all the others, while rg2 is a clone of the largest kept before
                    ' the union.
                    rgs = rgs.OrderBy(Function(x) -x.Area).ToList
                    Dim rg1 = rgs.FirstOrDefault, rg2 = CType(rgs.FirstOrDefault.Clone, Region)
                    For Each rg As Region In rgs.Skip(1)
                        rg1.BooleanOperation(BooleanOperationType.BoolUnite, rg)
                    Next
                    If rg2 IsNot Nothing And rg1.Area > 1 Then
                        ' A union smaller than 100 in area falls back to a copy of the largest
                        ' region alone.
                        If rg1 Is Nothing OrElse rg1.Area < 100 Then
                            rg1 = CType(rg2.Clone, Region)
                        End If
                        Dim line2 As Curve = Curves.ToPolylineSingle(rg1)
                        ply = Curves.ToPolylineSingle(rg2)
                        If ply IsNot Nothing AndAlso line2 IsNot Nothing Then
                            ' The boundary is rebuilt from the largest region's vertices, dropping
                            ' duplicates within 1 and collinear vertices within 0.1, then closed.
                            ' Its edges become lsts and the union outline's edges become lstmias.
                            ply = Curves.FromVertexs(Curves.Coordinates(ply).RemoveDuplicate(1).RemoveStraight(0.1).ToArray)
                            ply.Closed = True
                            boundary = ply.Clone
                            lsts = Curves.Explode(ply).ToList(Of Curve)
                            lstmias = Curves.Explode(line2).ToList(Of Curve)
                        End If
                    End If
                    ' rg1 is still in rgs unless it was replaced by the clone, so only that clone
                    ' is disposed here; the loop below disposes every region in rgs.
                    If Not rgs.Contains(rg1) Then rg1.Dispose()
                    rg2.Dispose()
                End If
                For Each r As Region In rgs
                    r.Dispose()
                Next
            End If
            ' Without a boundary, wall lines are joined instead: horizontal ones (end Y within 30)
            ' first, then vertical ones (end X within 30). Walls already flagged isCount are
            ' skipped.
            If lsts.Count = 0 AndAlso allbeams.Count > 0 Then
                For Each infor In allbeams
                    If infor.isCount Then Continue For
                    If infor.Curve.StartPoint.Y.Eq(infor.Curve.EndPoint.Y, 30) Then
                        infor.isCount = True
                        Dim km = TryCast(infor.Line.Clone, Line)
                        TongHopTuongs.JoinConnected(km, allbeams.Where(Function(x) Not x.isCount AndAlso x.P01.Y.Eq(x.P02.Y, 30)).ToList)
                        lsts.Add(km)
                    ElseIf infor.Curve.StartPoint.X.Eq(infor.Curve.EndPoint.X, 30) Then
                        infor.isCount = True
                        Dim kh = TryCast(infor.Line.Clone, Line)
                        TongHopTuongs.JoinConnected(kh, allbeams.Where(Function(x) Not x.isCount AndAlso x.P01.X.Eq(x.P02.X, 30)).ToList)
                        lsts.Add(kh)
                    End If
                Next
                ' Second pass: walls neither horizontal nor vertical are joined only with other
                ' inclined walls.
                For Each infor In allbeams
                    If infor.isCount Then Continue For
                    infor.isCount = True
                    Dim km = TryCast(infor.Line.Clone, Line)
                    TongHopTuongs.JoinConnected(km, allbeams.Where(Function(x) Not x.isCount AndAlso Not x.P01.Y.Eq(x.P02.Y, 30) AndAlso Not x.P01.X.Eq(x.P02.X, 30)).ToList)
                    lsts.Add(km)
                Next
            End If
            If lsts.Count > 0 Then
                'Gắn Dim Kt Tường
                Dim pts_List = New List(Of List(Of Point3d))
                ' When no grid outline exists the wall lines serve as both lists; ToArray.ToList
                ' makes a separate list so removals from one do not affect the other.
                If lstmias Is Nothing OrElse lstmias.Count = 0 Then lstmias = lsts.ToArray.ToList
                Dim ptsBoundary As List(Of Point3d) = If(ply IsNot Nothing, Curves.Coordinates(ply).ToList, New List(Of Point3d))
                ' The longest remaining line sets the direction; parallel means within an angular
                ' tolerance of 0.1.
                Dim tuong1 = lsts.OrderBy(Function(x) Curves.Length(x)).LastOrDefault
                Dim wDirection = tuong1.GetDirectional
                Dim lst = lsts.Where(Function(x) x.GetDirectional.IsParallelTo(wDirection, New Tolerance(0.1, 1))).ToList  'Tường // với WallDirection
                While lst.Count > 0  'CHạy từng Tường thẳng 1
                    Dim ddts As New List(Of Point3d)
                    For Each item In lst
                        ' Parallel lines that are this line or have their midpoint within 200 of
                        ' it are consumed. The longest line is always parallel to itself, so each
                        ' pass shrinks lsts and the loop ends.
                        If item = tuong1 OrElse item.MidPoint.MinDist(tuong1) < 200 Then
                            lsts.Remove(item)
                        End If
                    Next
                    Dim temp = lstmias.Where(Function(x) x.GetDirectional.IsParallelTo(tuong1.GetDirectional, New Tolerance(0.1, 1))).ToList
                    For Each item In temp
                        If item = tuong1 OrElse item.MidPoint.MinDist(tuong1) < 200 Then
                            ' Only lstmias lines give chain points, two per line, so a chain is
                            ' kept whenever at least one line matched.
                            ddts.Add(New Point3d() {item.StartPoint, item.EndPoint})
                            lstmias.Remove(item)
                        End If
                    Next
                    If ddts.Count > 1 Then pts_List.Add(ddts)
                    If lsts.Count = 0 OrElse lstmias.Count = 0 Then Exit While
                    tuong1 = lsts.OrderBy(Function(x) Curves.Length(x)).LastOrDefault
                    wDirection = tuong1.GetDirectional
                    lst = lsts.Where(Function(x) x.GetDirectional.IsParallelTo(wDirection, New Tolerance(0.1, 1))).ToList
                End While
                ' Thicknesses are filled before the 1.5 times T distance tests below use them.
                FillThickness(segs, allbeams)
                ' ptZ starts far away and receives the point picked in JigPlaceDim when there is a
                ' single chain.
                Dim ptZ As New Point3d(-1.0E+10, 1.0E+10, 0)
                For Each pts In pts_List
                    ' Sorting by distance from a point 1e10 down and left in X and Y orders the
                    ' chain along the line: by X for a horizontal chain, by Y for a vertical one.
                    ' The sorted list is new, so pts_List keeps the original order.
                    pts = pts.OrderBy(Function(x) x.DistanceTo(New Point3d(pts(0).X - 1.0E+10, pts(0).Y - 1.0E+10, 0))).ToList
                    If segs IsNot Nothing AndAlso segs.Count > 0 Then
                        Dim pl As New Line(pts.First, pts.Last)
                        For Each seg In segs
                            ' A segment joins the chain if an end or its midpoint lies within 1.5
                            ' times its T of the chain line (300 for T = 200), and both ends are
                            ' within 5 of each other in distance to it, i.e. it runs parallel.
                            If (seg.P01.MinDist(pl) < 1.5 * seg.T OrElse
                                    seg.P02.MinDist(pl) < 1.5 * seg.T OrElse
                                    seg.P01.MidPointTo(seg.P02, 0.5).MinDist(pl) < 1.5 * seg.T) AndAlso
                                    seg.P01.MinDist(pl, True).Eq(seg.P02.MinDist(pl, True), 5) Then
                                pts.Add(New Point3d() {seg.P01, seg.P02})
                            End If
                        Next
                        For Each col In cols
                            If col.Location.MinDist(pl) < 1.5 * col.B Then
                                ' Columns within 1.5 times B of the chain line add their
                                ' intersections with the line extended.
                                Dim ptss = Curves.Intersects(pl, col.Curve, Intersect.ExtendThis)
                                If ptss.Count > 0 Then pts.Add(ptss.ToList)
                            End If
                        Next
                    End If
                    If drawDim Then
                        ' With exactly one chain, the user places the dimension line; on OK the
                        ' picked point replaces the boundary vertices, so SplitDimension picks the
                        ' side nearer that point.
                        If pts_List.Count = 1 Then
                            Dim res = JigPlaceDim.GetDimPoint(pts_List(0).First, pts_List(0).Last, ptZ)
                            If res = PromptStatus.OK Then
                                ptsBoundary = ptZ.ConvertToList
                            End If
                        End If
                        Dim collection = SplitDimension(pts, ptsBoundary)
                        collection.ToDatabase(tr, btr)
                    End If
                Next


            End If


            tr.Commit()
        End Using


        Return segs
    End Function

    ''' <summary>
    ''' Only Door, Window and Layer segments with zero thickness are changed. They get 500 and then
    ''' the nearest wall's width if one is found, so the 300 default in SetThicknessByNearWall is
    ''' not reached from here.
    ''' </summary>
    Public Sub FillThickness(segs As List(Of ItemSegment), allbeams As List(Of WallInfor))
        If segs Is Nothing OrElse segs.Count = 0 OrElse allbeams Is Nothing OrElse allbeams.Count = 0 Then Exit Sub
        For Each seg In segs.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Door OrElse x.ItemSegmentType = ItemSegmentType.Window OrElse x.ItemSegmentType = ItemSegmentType.Layer)
            If seg.T < 0.0001 Then
                seg.T = 500
                SetThicknessByNearWall(seg, allbeams)
            End If
        Next
    End Sub

    Public Sub SetThicknessByNearWall(seg As ItemSegment, allbeams As List(Of WallInfor))
        If seg Is Nothing OrElse allbeams Is Nothing OrElse allbeams.Count = 0 Then Exit Sub
        If seg.T < 0.001 Then seg.T = 300
        ' Candidate walls have an end or midpoint of the segment within 1.5 times the wall's B,
        ' and the segment's ends lie at equal extended distance within 5, so it is parallel. The
        ' closest one, measured from P01, wins.
        Dim walls = allbeams.Where(Function(x) (seg.P01.MinDist(x.Curve) < 1.5 * x.B OrElse
                                                seg.P02.MinDist(x.Curve) < 1.5 * x.B OrElse
                                                seg.P01.MidPointTo(seg.P02, 0.5).MinDist(x.Curve) < 1.5 * x.B) AndAlso
                                                seg.P01.MinDist(x.Curve, True).Eq(seg.P02.MinDist(x.Curve, True), 5)).
                                OrderBy(Function(x) seg.P01.MinDist(x.Curve, True)).FirstOrDefault
        If walls IsNot Nothing Then
            ' Thickness is at least 100: a wall with B = 80 gives T = 100.
            seg.T = Math.Max(100, walls.B)
        End If
    End Sub

    Public Function SplitDimension(pts As List(Of Point3d), ptssmooth As List(Of Point3d), Optional offset As Double = 1200, Optional tol As Double = 10) As DBObjectCollection
        Dim collection As New DBObjectCollection
        ' Same ordering as in DimKTTuong, so the first and last points are the ends of the chain;
        ' the angle of the dimensions comes from them.
        pts = pts.OrderBy(Function(x) x.DistanceTo(New Point3d(pts(0).X - 1.0E+10, pts(0).Y - 1.0E+10, 0))).ToList
        Dim ang As Double = pts(0).GetAngleTo(pts(pts.Count - 1))
        Dim dimLocation As Point3d = pts(0).MidPointTo(pts.Last, 0.5).Polar(ang + Math.PI / 2, offset)
        ' The dimension line sits 1200 to the left of the chain. If that spot falls inside the
        ' boundary polygon (more than two points), it flips to the right so it lands outside.
        If ptssmooth.Count > 2 AndAlso Mat_Bang_Dam.Coords.Inside(dimLocation, ptssmooth) Then
            dimLocation = pts(0).MidPointTo(pts.Last, 0.5).Polar(ang - Math.PI / 2, offset)
        End If
        ' A single point, the one picked by the user, selects whichever of the two offset sides is
        ' nearer to it.
        If ptssmooth.Count = 1 Then
            dimLocation = ptssmooth(0).Near(pts(0).MidPointTo(pts.Last, 0.5).Polar(ang + Math.PI / 2, offset),
                                        pts(0).MidPointTo(pts.Last, 0.5).Polar(ang - Math.PI / 2, offset))
        End If
        ' The dimstyle name is the system prefix joined with the grid text-height setting.
        Dim id2 As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, SYS_DIMSTYLE_SXC & mdl_setup_sxcad.text_hight_luoi_truc_mb(), Tbls.TBType.DimStyle)
        For j As Integer = 0 To pts.Count - 1 - 1
            Dim [dim] = New RotatedDimension(ang, pts(j), pts(j + 1), dimLocation, "", id2)
            ' Spans of 10 or less are dropped. Duplicate points from overlapping sources give zero
            ' spans and vanish here: points at 0, 5, 1200 and 3000 give only 1195 and 1800.
            If [dim].Measurement > tol Then
                collection.Add([dim])
            End If
            Dim th = 0.0
            If MyCommands._TaoTuongWPF.tbChieuCaoText.Text.ToDouble(0) > 0.001 Then
                th = MyCommands._TaoTuongWPF.tbChieuCaoText.Text.ToDouble(0)
            End If

            ' A positive height from the wall window's text box is divided by Dimscale when that
            ' is positive: 250 with Dimscale 50 gives Dimtxt 5.
            If th > 0.001 Then
                [dim].Dimtxt = th
                If [dim].Dimscale > 0.001 Then
                    th /= [dim].Dimscale
                    [dim].Dimtxt = th
                End If
            End If
            ' A first span under 300 is moved near the chain start, and a last one near the end
            ' when there are more than three points.
            If j = 0 AndAlso [dim].Measurement < 300 Then
                AddDims.PlaceNear([dim], pts.First)
            ElseIf j = pts.Count - 2 AndAlso pts.Count > 3 AndAlso [dim].Measurement < 300 Then
                AddDims.PlaceNear([dim], pts.Last)
            End If
        Next
        Return collection
    End Function

    '
    'Kích thước tự động
    '
    Public Sub DimTuDong()
        Dim ed As Editor = Curs.Editor
        Dim ids As List(Of ObjectId) = ed.Select()
        ' Fewer than two selected objects ends the command, since a block and at least one LA.BT
        ' curve are needed.
        If ids.Count < 2 Then Exit Sub
        Using lock = Curs.Document.LockDocument
            ' Any exception ends the command with its message. The transaction is then disposed without
            ' commit, so nothing from this run is added.
            Try
                Dim db As Database = Curs.Database
                Dim id2 As ObjectId = Tbls.Search(db, "S.DIM50", Tbls.TBType.DimStyle)
                Using tr As Transaction = Curs.Start(Nothing)
                    Dim lines As New List(Of Curve)
                    Dim blocks As New List(Of BlockReference)
                    Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    For Each id In ids
                        Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        Dim line As Curve
                        line = TryCast(ent, Curve)
                        If line IsNot Nothing Then
                            If line.Layer = "LA.BT" Then
                                lines.Add(line)
                                Continue For
                            End If
                        End If
                        Dim block As BlockReference
                        block = TryCast(ent, BlockReference)
                        If block IsNot Nothing Then
                            ' Only block references whose real name passes this Any test are
                            ' dimensioned; other entities are ignored.
                            If block.RealName.Any("Thep", "Loai", "2") Then
                                blocks.Add(block)
                                Continue For
                            End If
                        End If
                    Next

                    Dim dims As New List(Of RotatedDimension)

                    For Each block In blocks
                        Dim sc As Double
                        ' A near-zero X scale falls back to 1; a mirrored (negative) one counts by its size.
                        sc = If(Math.Abs(block.ScaleFactors.X) > 0.001, Math.Abs(block.ScaleFactors.X), 1)
                        Dim l1 As New Line(Point3d.Origin.Move(-block.DoubleProperty("L1", 0) / sc, 0, 0).TransformBy(block.BlockTransform),
                                          Point3d.Origin.Move(block.DoubleProperty("L3", 0) / sc, 0, 0).TransformBy(block.BlockTransform))
                        If l1.Length > 100 Then
                            ' Only intersections lying on both the block line and an LA.BT curve
                            ' count.
                            Dim pts = Curves.IntersectWith(l1, lines, Intersect.OnBothOperands, 0.001)
                            If pts.Count > 1 Then
                                Dim pt1 = l1.StartPoint
                                Dim pt3 = pt1.Near(pts)
                                ' From each end of the block line a dimension goes to the nearest
                                ' intersection. It needs a length over 10, and the point must lie
                                ' on the line: the two distances to its ends sum to its length
                                ' within 1.
                                If pt1.Dist2d(pt3) > 10 AndAlso l1.Length.Eq(pt3.DistanceTo(l1.StartPoint) + pt3.DistanceTo(l1.EndPoint), 1) Then
                                    ' The dimension line sits 250 drawing units above the
                                    ' insertion point, again scaled back by sc.
                                    Dim [dim] = New RotatedDimension(mdl_ve.GetAngleTo(pt1, pt3), pt1, pt3, Point3d.Origin.Move(0, 250 / sc, 0).TransformBy(block.BlockTransform), "", id2)
                                    dims.Add([dim])
                                End If
                                pt1 = l1.EndPoint
                                pt3 = pt1.Near(pts)
                                If pt1.Dist2d(pt3) > 10 AndAlso l1.Length.Eq(pt3.DistanceTo(l1.StartPoint) + pt3.DistanceTo(l1.EndPoint), 1) Then
                                    Dim [dim] = New RotatedDimension(mdl_ve.GetAngleTo(pt1, pt3), pt1, pt3, Point3d.Origin.Move(0, 250 / sc, 0).TransformBy(block.BlockTransform), "", id2)
                                    dims.Add([dim])
                                End If
                            ElseIf pts.Count = 1 Then
                                Dim pt1 = pts(0)
                                Dim pt3 = pt1.Far(l1.StartPoint, l1.EndPoint)
                                If pt1.Dist2d(pt3) > 10 AndAlso l1.Length.Eq(pt3.DistanceTo(l1.StartPoint) + pt3.DistanceTo(l1.EndPoint), 1) Then
                                    Dim [dim] = New RotatedDimension(mdl_ve.GetAngleTo(pt1, pt3), pt1, pt3, Point3d.Origin.Move(0, 250 / sc, 0).TransformBy(block.BlockTransform), "", id2)
                                    dims.Add([dim])
                                End If
                            End If
                        End If
                    Next
                    For Each [dim] In dims
                        [dim].SetLayer(LA_DIM)
                        [dim].ColorIndex = 256
                        ' th is fixed at 0, so the text-height override is skipped and the
                        ' dimstyle height applies.
                        Dim th = 0.0
                        If th > 0.001 Then
                            [dim].Dimtxt = th
                            If [dim].Dimscale > 0.001 Then
                                th /= [dim].Dimscale
                                [dim].Dimtxt = th
                            End If
                        End If
                        ' Dimensions are added only here, after all blocks are processed, and are
                        ' saved only if the commit below is reached.
                        [dim].ToDatabase(tr, btr)
                    Next
                    tr.Commit()
                End Using
            Catch ex As Exception
                ed.WriteMessage(vbLf & ex.Message)
            End Try
        End Using
    End Sub


End Module
End Namespace
