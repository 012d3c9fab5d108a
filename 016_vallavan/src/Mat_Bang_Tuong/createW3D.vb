' Builds AutoCAD 3D solids for walls, columns, openings, beams, floors and slabs from picked plan
' entities, all inside one transaction on the current space. DrawW3d reads wall data from rotated
' dimensions and xdata-tagged curves, and column and item-segment data from TongHopTuongs. It
' sweeps each wall profile from GetSection along its run through NewSolid3d. Where two walls form
' a corner, the shared volume is cut from both walls and kept as a separate solid. Columns and
' door or window openings are then subtracted, and TrimByXY removes the remaining overlaps between
' touching walls. The solids dictionary and corner list come back to the caller by reference, and
' the transaction is committed only when drawsolid is True.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic
Namespace Mat_Bang_Tuong
Module createW3D
    ''' <summary>
    ''' Runs the main DrawW3d with a fresh dictionary and corner list, so the wall solids, the
    ''' corner pieces and the returned list are all discarded here.
    ''' </summary>
    Public Sub DrawW3d(ids As List(Of ObjectId), draw As Boolean)
        Dim s3ds As New Dictionary(Of Solid3d, WallInfor)
        Dim inter As New List(Of Solid3d)
        DrawW3d(ids, draw, s3ds, inter)
    End Sub
    ''' <summary>
    ''' Gives each column a vertical solid of its own Height, stored on col.Solid3d so that DrawW3d
    ''' can later subtract it from walls; with toDb it is also tagged and written to btr.
    ''' </summary>
    Public Sub FillSolid3d(cols As List(Of ColumnInfor), toDb As Boolean, tr As Transaction, btr As BlockTableRecord)
        If cols Is Nothing Then Return
        For Each col As ColumnInfor In cols
            ' Columns narrower or shallower than 1 get no solid; a missing height (below 1)
            ' defaults to 3600.
            If col.B < 1 OrElse col.H < 1 Then Continue For
            If col.Height < 1 Then col.Height = 3600
            Dim pl = TryCast(col.Curve, Polyline)
            If pl.IsNN Then
                ' A closed polyline is needed for ToRegion to give a usable profile.
                pl.Closed = True
            End If
            Dim pc = col.Curve.MiddleCenter
            Dim s3d = New Solid3d
            ' If the curve is not a polyline the curve itself is converted; when no region
            ' results, the raw curve is swept instead.
            Dim reg = If(pl, col.Curve).ToRegion
            Try
                ' The path starts at the curve's middle centre and rises by Height, so the column
                ' base sits at the curve's elevation.
                s3d.CreateSweptSolid(If(reg, col.Curve), New Line(pc, pc.Move(0, 0, col.Height)), New SweepOptions)
                s3d.SetPropertiesFrom(col.Curve)
                col.Solid3d = s3d
                If toDb Then
                    ' Tags are added only for solids that go into the drawing.
                    s3d.AddXdata("MIVELIA.PRC.3DSOLID", "MIVELIA.MBD.ColumnInfor.3DSOLID")
                    ' If the sweep throws an AutoCAD exception, the column keeps whatever Solid3d
                    ' it had before and the loop moves on.
                    s3d.ToDatabase(tr, btr)
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Main builder: s3ds receives each surviving wall solid keyed by its WallInfor, and
    ''' intersections_top receives corner and overlap pieces; drawsolid decides whether anything is
    ''' committed.
    ''' </summary>
    Public Function DrawW3d(ids As List(Of ObjectId), drawsolid As Boolean, ByRef s3ds As Dictionary(Of Solid3d, WallInfor), ByRef intersections_top As List(Of Solid3d)) As List(Of Solid3d)
        Dim adds As New List(Of Solid3d)
        With Curs.Document.Database
            ' Falls back to colour index 145 when the panel instance or its colour setting is
            ' Nothing.
            Dim c3d As Integer = If(Tao3DWPF.Instance?.Mau3D_TUONG?.ColorIndex, 145)
            Using tr As Transaction = .TransactionManager.StartTransaction
                Dim ms As BlockTableRecord = TryCast(tr.GetObject(.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                '<Dam
                Dim cols = TongHopTuongs.TongHopCotSimple(True, Nothing)
                ' Item segments cover openings, beams, floors, slabs, holes and layers; only some
                ' of them get a solid in the next loop.
                Dim itemsegs = TongHopTuongs.TongHopItemsegmentSimple(True, Nothing)
                If itemsegs IsNot Nothing Then
                    For Each seg In itemsegs
                        If seg.B < 1 OrElse seg.H < 1 Then Continue For
                        ' Missing depth defaults to 20 for Layer segments and 800 for all others.
                        If seg.T < 1 Then seg.T = If(seg.ItemSegmentType = ItemSegmentType.Layer, 20, 800)
                        Dim pc = seg.P01
                        ' Profile rectangle, B along the segment and H tall, drawn at the origin.
                        Dim plz = Curves.FromExtents(Point3d.Origin, New Point3d(seg.B, seg.H, 0))
                        plz.Closed = True
                        ' Segments whose ends are 1 or less apart in plan get no solid and keep
                        ' their previous Solid3d.
                        If seg.P01.Dist2d(seg.P02) > 1 Then
                            With plz
                                ' The normal is the horizontal perpendicular to P01→P02, so the
                                ' rectangle stands upright along the segment.
                                .Normal = pc.GetVectorTo(seg.P02).GetNormal.RotateBy(Math.PI / 2, Vector3d.ZAxis)
                            End With
                            Dim s3d = New Solid3d
                            ' Sweeps the profile T across the wall, along that same perpendicular.
                            s3d.CreateSweptSolid(plz, New Line(Point3d.Origin, Point3d.Origin + seg.T * pc.GetVectorTo(seg.P02).GetNormal.RotateBy(Math.PI / 2, Vector3d.ZAxis)), New SweepOptions)
                            ' Example: P01=(0,0), P02=(1000,0), E=900, H=1200 puts the centroid at
                            ' (500,0,1500), so the opening spans z 900 to 2100.
                            s3d.TransformBy(Matrix3d.Displacement(s3d.MassProperties.Centroid.GetVectorTo(mdl_ve.MidPointTo(seg.P01, seg.P02, 0.5).Move(0, 0, seg.E + 0.5 * seg.H))))
                            seg.Solid3d = s3d
                        End If
                    Next
                End If
                ' dckt stays 0 for the whole call; bh is overwritten with each wall's H before
                ' GetSection.
                Dim bh As Double = 0
                Dim tham As Double = 0
                Dim dckt = bh + tham
                Dim winfs As New List(Of Curve)
                Dim WallInfos As New List(Of WallInfor)
                ' Extents of all picked entities, later used to filter columns and item segments.
                Dim ent6sd As New Extents3d
                For Each objid In ids
                    Dim e = TryCast(tr.GetObject(objid, OpenMode.ForRead), Entity)
                    If e Is Nothing OrElse Not e.Bounds.HasValue Then Continue For
                    ent6sd.AddExtents(e.Bounds.Value)
                    Dim dim1 = TryCast(e, RotatedDimension)
                    If dim1 IsNot Nothing Then
                        ' Dimensions measuring under 1 are skipped.
                        If dim1 Is Nothing OrElse dim1.Measurement < 1 Then Continue For
                        ent6sd.AddExtents(dim1.Bounds.Value)
                        Dim mb = WallInfor.ReadFrom(dim1)
                        ' Only dimensions giving positive width and height and a run longer than
                        ' 10 become walls.
                        If mb.B > 0 AndAlso mb.H > 0 AndAlso mb.Curve.Length > 10 Then WallInfos.Add(mb)
                    Else
                        Dim dcc As Curve = TryCast(e, Curve)
                        If dcc Is Nothing Then Continue For
                        ' Curves tagged with this application become outline traces for
                        ' TryGetOutside.
                        If e.GetXDataForApplication("vallaVan.MBT.BEA.MIA") IsNot Nothing Then
                            winfs.Add(dcc)
                            ent6sd.AddExtents(dcc.Bounds.Value)
                        End If
                        ' Curves with wall xdata are exploded, and each piece at least 3 long gets
                        ' a cloned WallInfor moved to that piece's ends. A four-segment polyline
                        ' can therefore yield four walls sharing B and H.
                        If dcc.GetXDataForApplication("vallaVan.MBT.BEA") IsNot Nothing Then
                            Dim mb = WallInfor.ReadFrom(dcc)
                            ' This Continue skips the whole entity, not just one piece.
                            If mb.B < 0.001 OrElse mb.H < 0.001 Then Continue For
                            Dim ls = dcc.Explode.ToList(Of Curve)(Nothing)
                            For Each c In ls
                                If c.Length < 3 Then Continue For
                                Dim wi = mb.Clone()
                                wi.UpdateFrom(c.StartPoint, c.EndPoint)
                                WallInfos.Add(wi)
                            Next
                        End If
                    End If
                Next
                '<MATBAN
                ent6sd = ent6sd.GetOffset(500)
                '>MATBAN
                '>Dam
                Dim columns = cols.Where(Function(x) x.Curve.MiddleCenter.Inside(ent6sd)).ToList
                ' Column solids are built and written now because both the wall and the corner
                ' subtractions below need them.
                FillSolid3d(columns, True, tr, ms)
                Dim pc0 = Point3d.Origin
                ' Called while dckt, bh and tham are all still zero; pc0 receives the centroid of
                ' the largest trace region by reference.
                Dim s0 = TryGetOutside(winfs, pc0, dckt, bh, tham, True)
                ' Walls whose section or solid cannot be built are left out of s3ds, and every
                ' later step only handles walls present there.
                For Each mb In WallInfos
                    Dim w1 As New Line(mb.Curve.StartPoint, mb.Curve.EndPoint)
                    bh = mb.H
                    Dim section As Region = GetSection(mb, dckt, bh, tham)
                    If section Is Nothing Then Continue For
                    Dim s3s = NewSolid3d(w1, mb, section, tr, ms, c3d)
                    If s3s Is Nothing Then Continue For
                    s3ds.Add(s3s, mb)
                Next

                ' Corner points already handled, so a corner is processed from one wall only.
                Dim wins As New List(Of Point3d)
                For Each mb In WallInfos
                    If Not s3ds.ContainsValue(mb) Then Continue For
                    ' Finds the solid by reference to this WallInfor.
                    Dim s3s = s3ds.FirstOrDefault(Function(x) x.Value Is mb).Key
                    For Each pt In New List(Of Point3d) From {mb.P01, mb.P02}
                        ' True only when exactly one other wall meets pt within that wall's width,
                        ' so tee and cross junctions are skipped.
                        Dim n1 = WallInfos.Where(Function(x) x IsNot mb AndAlso x.Curve.IsConnectedTo(pt, x.B)).Count = 1
                        If n1 Then
                            ' Example: walls A and B meet at P. Handling A records P; when B
                            ' reaches the same point, P lies within B's width and is skipped.
                            If wins.Any(Function(x) x.Dist2d(pt) < mb.B) Then Continue For
                            wins.Add(pt)
                            Dim mi = WallInfos.FirstOrDefault(Function(x) x IsNot mb AndAlso x.Curve.IsConnectedTo(pt, x.B))
                            ' Codirectional pairs within 0.1 are skipped, as are partners that
                            ' have no solid.
                            If Not DrawGridsFromEtabs.IsCodirectionalTo(mi.Curve, mb.Curve, 0.1) AndAlso s3ds.ContainsValue(mi) Then
                                Dim s3i = s3ds.FirstOrDefault(Function(x) x.Value Is mi).Key
                                Dim near = pt.Near(mb.Curve.StartPoint, mb.Curve.EndPoint)
                                Dim far = near.Far(mb.Curve.StartPoint, mb.Curve.EndPoint)
                                ' Extension run built by mdl_ve.Polar at distance -2·B from the
                                ' nearer end, ending at that end.
                                Dim l01 = New Line(mdl_ve.Polar(near, far, -2 * mb.B), near)
                                Dim red1 As Region = GetSection(mb, dckt, bh, tham, l01)
                                If red1 IsNot Nothing Then
                                    Dim s1 = NewSolid3d(l01, mb, red1, tr, ms, c3d)
                                    If s1 IsNot Nothing Then
                                        near = pt.Near(mi.Curve.StartPoint, mi.Curve.EndPoint)
                                        far = near.Far(mi.Curve.StartPoint, mi.Curve.EndPoint)
                                        Dim l02 = New Line(mdl_ve.Polar(near, far, -2 * mi.B), near)
                                        Dim red2 As Region = GetSection(mi, dckt, bh, tham, l02)
                                        ' s2 is built with mb's data. When mi's section fails, a
                                        ' clone of mb's section is used. NewSolid3d also writes s1
                                        ' and s2 into the current space.
                                        Dim s2 As Solid3d = If(red2 IsNot Nothing, NewSolid3d(l02, mb, red2, tr, ms, c3d), NewSolid3d(l02, mb, TryCast(red1.Clone, Region), tr, ms, c3d))
                                        If s2 IsNot Nothing Then
                                            ' Each wall is extended on a clone, so the stored wall
                                            ' solids change only through the subtractions below.
                                            Dim s3d1 As Solid3d = TryCast(s3s.Clone(), Solid3d)
                                            s3d1.BooleanOperation(BooleanOperationType.BoolUnite, s1)
                                            Dim s3d2 As Solid3d = TryCast(s3i.Clone(), Solid3d)
                                            s3d2.BooleanOperation(BooleanOperationType.BoolUnite, s2)
                                            Dim s0d01 As Solid3d = TryCast(s3d1.Clone(), Solid3d)
                                            ' The overlap of the two extended walls is the corner
                                            ' block; the clone passed in is consumed by the
                                            ' operation.
                                            s0d01.BooleanOperation(BooleanOperationType.BoolIntersect, TryCast(s3d2.Clone(), Solid3d))
                                            s0d01.ColorIndex = c3d
                                            intersections_top.Add(s0d01)
                                            ' Cutting the block from both walls keeps the corner
                                            ' volume in the separate corner solid only.
                                            s3s.BooleanOperation(BooleanOperationType.BoolSubtract, TryCast(s0d01.Clone(), Solid3d))
                                            s3i.BooleanOperation(BooleanOperationType.BoolSubtract, TryCast(s0d01.Clone(), Solid3d))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
                wins = New List(Of Point3d)
                Dim outside As Solid3d = Nothing
                ' When an outline solid with volume above 1 exists, each wall is clipped to it and
                ' every item-segment solid is cut out.
                If s0 IsNot Nothing AndAlso s0.MassProperties.Volume > 1 Then
                    For Each kvp In s3ds
                        kvp.Key.BooleanOperation(BooleanOperationType.BoolIntersect, TryCast(s0.Clone, Solid3d))
                        If itemsegs Is Nothing Then Continue For
                        For Each item In itemsegs
                            If item.Solid3d Is Nothing Then Continue For
                            kvp.Key.BooleanOperation(BooleanOperationType.BoolSubtract, TryCast(item.Solid3d.Clone, Solid3d))
                        Next
                    Next
                End If
                If itemsegs IsNot Nothing Then
                    ' Door and window solids are subtracted from every wall. Layer segment solids
                    ' are tagged and written inside this per-wall loop.
                    For Each kvp In s3ds
                        If kvp.Key.IsErased Then Continue For
                        For Each seg In itemsegs
                            If seg.Solid3d Is Nothing Then Continue For
                            If seg.ItemSegmentType = ItemSegmentType.Door OrElse seg.ItemSegmentType = ItemSegmentType.Window Then
                                ' Clones are passed so the stored segment solid survives for the
                                ' next wall.
                                kvp.Key.BooleanOperation(BooleanOperationType.BoolSubtract, TryCast(seg.Solid3d.Clone, Solid3d))
                            ElseIf seg.ItemSegmentType = ItemSegmentType.Layer Then
                                seg.Solid3d.AddXdata("MIVELIA.PRC.3DSOLID", seg.ItemSegmentType.ToString)
                                seg.Solid3d.ToDatabase(tr, ms)
                            End If
                        Next
                    Next
                End If
                If columns IsNot Nothing Then
                    ' Any wall reduced below volume 1 by column cuts is erased, and the remaining
                    ' columns are skipped for it.
                    For Each kvp In s3ds
                        If kvp.Key.IsErased Then Continue For
                        For Each col1 In columns
                            If col1.Solid3d Is Nothing Then Continue For
                            kvp.Key.BooleanOperation(BooleanOperationType.BoolSubtract, TryCast(col1.Solid3d.Clone, Solid3d))
                            If kvp.Key.MassProperties.Volume < 1 Then
                                kvp.Key.Erase(True)
                                Exit For
                            End If
                        Next
                    Next
                End If
                ' ToList is required because the dictionary cannot be modified while its keys are
                ' being enumerated.
                For Each k In s3ds.Keys.Where(Function(x) x.IsErased).ToList()
                    s3ds.Remove(k)
                Next
                ' outside is Nothing here, so TrimByXY builds the overlap union from scratch and
                ' returns its pieces.
                intersections_top.AddRange(TrimByXY(s3ds, outside))
                outside = Nothing

                If drawsolid Then
                    ' Hole segments are used below to cut SanBT slabs.
                    Dim ls249 = itemsegs.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Hole).ToList()
                    If columns IsNot Nothing Then
                        ' Corner pieces are cut by columns; those left below volume 1 are dropped
                        ' before writing.
                        For Each s01 In intersections_top
                            If s01.IsErased Then Continue For
                            For Each col In columns
                                If col.Solid3d Is Nothing Then Continue For
                                s01.BooleanOperation(BooleanOperationType.BoolSubtract, TryCast(col.Solid3d.Clone, Solid3d))
                            Next
                        Next
                    End If
                    intersections_top.RemoveAll(Function(x) x.MassProperties.Volume < 1)
                    intersections_top.ToDatabase(tr, ms, -1)
                    ' Only segments whose midpoint lies in the grown extents are drawn.
                    For Each seg In itemsegs.Where(Function(x) mdl_ve.MidPointTo(x.P01, x.P02, 0.5).Inside(ent6sd))
                        If seg.Curve Is Nothing Then Continue For
                        If seg.ItemSegmentType = ItemSegmentType.Melronia OrElse
                        seg.ItemSegmentType = ItemSegmentType.Beam Then
                            Dim reg1 = seg.Curve.ToRegion
                            ' Height is clamped to at least 10.
                            seg.H = Math.Max(10, seg.H)
                            Dim s = New Solid3d
                            s.CreateSweptSolid(reg1, New Line(Point3d.Origin, Point3d.Origin + seg.H * Vector3d.ZAxis), New SweepOptions)
                            If seg.ItemSegmentType = ItemSegmentType.Melronia Then
                                ' Looks for the first door or window whose midpoint lies within
                                ' that opening's own thickness T of this curve. E then becomes the
                                ' door height, or the window top (E+H).
                                Dim doorh = itemsegs.FirstOrDefault(Function(x) (x.ItemSegmentType = ItemSegmentType.Door OrElse x.ItemSegmentType = ItemSegmentType.Window) AndAlso mdl_ve.MidPointTo(x.P01, x.P02, 0.5).MinDist(seg.Curve, False) < x.T)
                                If doorh.IsNN Then
                                    ' Example: a door with H=2100 gives E=2100; a window with
                                    ' E=900 and H=1200 also gives 2100.
                                    seg.E = If(doorh.ItemSegmentType = ItemSegmentType.Door, doorh.H, doorh.H + doorh.E)
                                End If
                            End If
                            ' Centring at E+H/2 makes the solid span E to E+H.
                            s.TransformBy(Matrix3d.Displacement(s.MassProperties.Centroid.GetVectorTo(reg1.Centroid.Move(0, 0, seg.E + 0.5 * seg.H))))
                            ' Beams are pulled down by H so their top sits at E: E=3000 and H=500
                            ' give z 2500 to 3000.
                            If seg.ItemSegmentType = ItemSegmentType.Beam Then s.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -seg.H)))
                            seg.Solid3d = s
                            seg.Solid3d.AddXdata("MIVELIA.PRC.3DSOLID", seg.ItemSegmentType.ToString)
                            seg.Solid3d.SetLayer(ItemSegment.Layers(seg.ItemSegmentType))
                            seg.Solid3d.ToDatabase(tr, ms)
                        ElseIf seg.ItemSegmentType = ItemSegmentType.Floor Then
                            Dim reg1 = seg.Curve.ToRegion
                            seg.T = Math.Max(10, seg.T)
                            Dim s = New Solid3d
                            s.CreateSweptSolid(reg1, New Line(Point3d.Origin, Point3d.Origin + seg.T * Vector3d.ZAxis), New SweepOptions)
                            ' Floors span E to E+T, with T clamped to at least 10.
                            s.TransformBy(Matrix3d.Displacement(s.MassProperties.Centroid.GetVectorTo(reg1.Centroid.Move(0, 0, seg.E + 0.5 * seg.T))))
                            seg.Solid3d = s
                            seg.Solid3d.AddXdata("MIVELIA.PRC.3DSOLID", seg.ItemSegmentType.ToString)
                            seg.Solid3d.SetLayer(ItemSegment.Layers(seg.ItemSegmentType))
                            seg.Solid3d.ToDatabase(tr, ms)
                        ElseIf seg.ItemSegmentType = ItemSegmentType.SanBT Then
                            Dim reg1 = seg.Curve.ToRegion
                            If ls249.Count > 0 Then
                                ' Holes whose outline crosses the slab outline, or whose middle
                                ' centre lies inside it, are removed from the slab region.
                                For Each s In ls249.Where(Function(h) h.Curve.IntersectP(seg.Curve, Intersect.OnBothOperands) OrElse Mat_Bang_Dam.Coords.Inside(h.Curve.MiddleCenter, seg.Curve.Coordinates))
                                    Dim r = s.Curve.ToRegion
                                    If r.IsNN Then
                                        reg1.BooleanOperation(BooleanOperationType.BoolSubtract, r)
                                    End If
                                Next
                            End If
                            seg.T = Math.Max(10, seg.T)
                            Dim s1 = New Solid3d
                            s1.CreateSweptSolid(reg1, New Line(Point3d.Origin, Point3d.Origin + seg.T * Vector3d.ZAxis), New SweepOptions)
                            ' Slabs hang below E: E=3000 and T=120 give z 2880 to 3000.
                            s1.TransformBy(Matrix3d.Displacement(s1.MassProperties.Centroid.GetVectorTo(reg1.Centroid.Move(0, 0, seg.E - 0.5 * seg.T))))
                            seg.Solid3d = s1
                            seg.Solid3d.AddXdata("MIVELIA.PRC.3DSOLID", seg.ItemSegmentType.ToString)
                            seg.Solid3d.SetLayer(ItemSegment.Layers(seg.ItemSegmentType))
                            seg.Solid3d.ToDatabase(tr, ms)
                        End If
                    Next
                    tr.Commit()
                Else
                    ' Disposing without Commit aborts the transaction, discarding every entity
                    ' written during the call, including column, wall and segment solids.
                    tr.Dispose()
                End If
            End Using
        End With
        Return adds
    End Function
    ''' <summary>
    ''' Finds overlaps between touching walls, subtracts their union from every wall, and returns
    ''' the separated overlap bodies plus the union. intersectAll accumulates that union by
    ''' reference.
    ''' </summary>
    Public Function TrimByXY(s3ds As Dictionary(Of Solid3d, WallInfor), ByRef intersectAll As Solid3d) As List(Of Solid3d)
        Dim ss1 As New List(Of Solid3d)
        ' Walls counted as running along Y, with X ends within 10: (1000,0)–(1005,4000) qualifies.
        Dim ls = s3ds.Where(Function(x) x.Value.P01.X.Eq(x.Value.P02.X, 10)).ToList
        Dim ls1 = s3ds.Except(ls).ToList
        Dim pts = New List(Of Point3d)
        For Each kvp1 In ls
            ' Two walls touch when any pair of their endpoints lies within 10 in plan.
            Dim lnkc = ls1.Where(Function(x) (x.Value.P01.Dist2d(kvp1.Value.P01) < 10) OrElse
            (x.Value.P02.Dist2d(kvp1.Value.P01) < 10) OrElse
            (x.Value.P01.Dist2d(kvp1.Value.P02) < 10) OrElse
            (x.Value.P02.Dist2d(kvp1.Value.P02) < 10))
            pts.Add(kvp1.Value.P01)
            pts.Add(kvp1.Value.P02)
            For Each kvp2 In lnkc
                Dim s0 = TryCast(kvp1.Key.Clone, Solid3d)
                ' The intersection is taken on clones, so the stored wall solids are untouched
                ' here.
                s0.BooleanOperation(BooleanOperationType.BoolIntersect, TryCast(kvp2.Key.Clone, Solid3d))
                ' Only overlaps with volume above 1 join the union, drawn in colour 3.
                If s0 IsNot Nothing AndAlso s0.MassProperties.Volume > 1 Then
                    s0.ColorIndex = 3
                    If intersectAll Is Nothing Then
                        intersectAll = s0
                    Else
                        intersectAll.BooleanOperation(BooleanOperationType.BoolUnite, s0)
                    End If
                End If
            Next

        Next
        ' Walls counted as running along X use a tolerance of 1. ls becomes the walls that are
        ' neither kind, and ls1 the X-running walls. Along-Y walls were already paired with every
        ' other wall in the first pass, but two X-running walls, or two slanted walls, are never
        ' compared.
        Dim ls2 = s3ds.Where(Function(x) x.Value.P01.Y.Eq(x.Value.P02.Y, 1)).ToList()
        ls = ls1.Except(ls2).ToList()
        ls1 = ls2
        For Each kvp1 In ls
            Dim lnkc = ls1.Where(Function(x) (x.Value.P01.Dist2d(kvp1.Value.P01) < 10) OrElse
        (x.Value.P02.Dist2d(kvp1.Value.P01) < 10) OrElse
        (x.Value.P01.Dist2d(kvp1.Value.P02) < 10) OrElse
        (x.Value.P02.Dist2d(kvp1.Value.P02) < 10))
            pts.Add(kvp1.Value.P01)
            pts.Add(kvp1.Value.P02)
            For Each kvp2 In lnkc
                Dim s0 = TryCast(kvp1.Key.Clone, Solid3d)
                s0.BooleanOperation(BooleanOperationType.BoolIntersect, TryCast(kvp2.Key.Clone, Solid3d))
                If s0 IsNot Nothing AndAlso s0.MassProperties.Volume > 1 Then
                    s0.ColorIndex = 3
                    If intersectAll Is Nothing Then
                        intersectAll = s0
                    Else
                        intersectAll.BooleanOperation(BooleanOperationType.BoolUnite, s0)
                    End If
                End If
            Next
        Next

        If intersectAll IsNot Nothing AndAlso intersectAll.MassProperties.Volume > 1 Then
            For Each kvp In s3ds
                ' Cuts the union from every wall, then cleans each body.
                kvp.Key.BooleanOperation(BooleanOperationType.BoolSubtract, TryCast(intersectAll.Clone, Solid3d))
                kvp.Key.CleanBody()
            Next
        End If
        If intersectAll IsNot Nothing AndAlso intersectAll.MassProperties.Volume > 1 Then
            intersectAll.CleanBody()
            ' The union is split into its separate bodies; each one is cleaned and tagged with a
            ' null ObjectId.
            Dim ssx = intersectAll.SeparateBody()
            For Each s In ssx
                s.CleanBody()
                s.AddXdata("MIVELIA.PRC.3DSOLID", ObjectId.Null)
                ss1.Add(s)
            Next
            ' The union itself is also returned, after its pieces.
            ss1.Add(intersectAll)
        End If
        Return ss1
    End Function
    ''' <summary>
    ''' Builds a solid from the largest closed region formed by the traces. It returns Nothing
    ''' unless that region's outline contains every trace's start, end and midpoint.
    ''' </summary>
    Public Function TryGetOutside(traces As List(Of Curve), ByRef pt As Point3d, Hd As Double, H1 As Double, H2 As Double, top As Boolean) As Solid3d
        Try
            Dim red As Region = Nothing
            Dim ls = Region.CreateFromCurves(traces.ToCollection).ToList().ToList(Of Region)(Nothing)
            ' With a single region, or none, the function returns Nothing.
            If ls.Count > 1 Then
                ls = ls.OrderBy(Function(x) x.Area).ToList
                red = ls.LastOrDefault
                ' The boundary is rejoined with tolerance 0.01; the first combined curve serves as
                ' the outline for the containment test.
                Dim plc = red.Explode.TryCombine(False, 0.01)
                If plc.Count = 0 Then Return Nothing
                ' pt is set before the containment test, so the caller receives the centroid even
                ' when Nothing is returned.
                pt = red.Centroid
                If plc.Count > 0 Then
                    Dim crv = TryCast(plc(0), Curve)
                    Dim cds = crv.Coordinates
                    ' A point counts as covered when it lies within 1 of the outline or inside its
                    ' coordinates.
                    If traces.Any(Function(x) (x.StartPoint.MinDist(crv, False) > 1 AndAlso
                                  Not Mat_Bang_Dam.Coords.Inside(x.StartPoint, cds)) OrElse
                                  (x.EndPoint.MinDist(crv, False) > 1 AndAlso
                                  Not Mat_Bang_Dam.Coords.Inside(x.EndPoint, cds)) OrElse
                                  (x.MidPoint.MinDist(crv, False) > 1 AndAlso
                                  Not Mat_Bang_Dam.Coords.Inside(x.MidPoint, cds))) Then
                        Return Nothing
                    End If
                    ' Example with Hd=3300, H1=3000, H2=100: top runs from pt down 200; otherwise
                    ' the line runs from 200 below pt to 3300 below it, length H1+H2.
                    Dim sweepLine = If(top, New Line(pt, pt.Move(0, 0, -(Hd - H1 - H2))), New Line(pt.Move(0, 0, -(Hd - H1 - H2)), pt.Move(0, 0, -Hd)))
                    If sweepLine.Length > 1 Then
                        Dim s3 = New Solid3d
                        s3.CreateSweptSolid(red, sweepLine, New SweepOptions)
                        Dim ls2 = s3.Explode.OfType(Of Region).OrderBy(Function(x) x.Centroid3d.Z).ToList
                        Dim red1 As Region = ls2.LastOrDefault
                        Dim p23 = red1.Centroid3d
                        ' Moves the solid so its highest face centroid sits at the line's start
                        ' point.
                        s3.TransformBy(Matrix3d.Displacement(p23.GetVectorTo(sweepLine.StartPoint)))
                        Return s3
                    End If
                End If
            End If
        Catch ex As System.Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Sweeps a wall profile along ln, writes the solid with layer, xdata and quantity data, then
    ''' seats its bottom face on ln's midpoint.
    ''' </summary>
    Private Function NewSolid3d(ln As Line, mb As WallInfor, rg As Region, tr As Transaction, btr As BlockTableRecord, Optional color As Integer = 2) As Solid3d
        If rg IsNot Nothing Then
            Try
                ' Places the profile's bounding-box centre on the run start so the sweep path
                ' begins inside it.
                rg.TransformBy(Matrix3d.Displacement(Center3d(rg).GetVectorTo(ln.StartPoint)))
                Dim s3 = New Solid3d
                s3.CreateSweptSolid(rg, ln, New SweepOptions)
                ' Centres the solid on the run midpoint; the later move depends on this position.
                s3.TransformBy(Matrix3d.Displacement(s3.MassProperties.Centroid.GetVectorTo(ln.MidPoint())))
                If s3 IsNot Nothing Then
                    s3.SetLayer(LA_BT)
                    ' Links the solid to its wall's ObjectId and to the run ends.
                    s3.AddXdata("MIVELIA.PRC.3DSOLID", mb.ObjectId, ln.StartPoint, ln.EndPoint)
                    ' Sizes are scaled by 0.001 before storing: a 4500-long run gives 4.5.
                    SaveQtoXdata3D.WriteQto_Wall(s3, ln.Length * 0.001, mb.H * 0.001, mb.B * 0.001, 0)
                    s3.ColorIndex = color
                    s3.ToDatabase(tr, btr)
                    Dim ls = s3.Explode.OfType(Of Region).OrderBy(Function(x) Center3d(x).Z).ToList
                    Dim red1 As Region = ls.FirstOrDefault
                    Dim p23 = red1.Centroid3d
                    ' Moves the lowest face's centroid to the run midpoint. With H=3000, the solid
                    ' spans from 1500 below the run to 1500 above after centring, and from the run
                    ' elevation up to +3000 after this move.
                    s3.TransformBy(Matrix3d.Displacement(p23.GetVectorTo(ln.MidPoint)))
                End If
                Return s3
            Catch
                ' On failure, the profile is drawn in colour 3 and the run in colour 5 in the
                ' current space, and Nothing is returned.
                rg.ToDatabase(tr, btr, 3)
                ln.ToDatabase(tr, btr, 5)
            End Try
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Bounding-box centre rather than the area centroid; the two differ for profiles that are not
    ''' symmetric. reg.Bounds must have a value.
    ''' </summary>
    Private Function Center3d(reg As Region) As Point3d
        Dim x = 0.5 * (reg.Bounds.Value.MaxPoint.X + reg.Bounds.Value.MinPoint.X)
        Dim y = 0.5 * (reg.Bounds.Value.MaxPoint.Y + reg.Bounds.Value.MinPoint.Y)
        Dim z = 0.5 * (reg.Bounds.Value.MaxPoint.Z + reg.Bounds.Value.MinPoint.Z)
        Return New Point3d(x, y, z)
    End Function
    ''' <summary>
    ''' Returns the wall cross-section as a region: a B by H rectangle that reaches Dx on one side
    ''' of the axis and B−Dx on the other. Example: B=200 and Dx=50 give x from 50 to −150 and y
    ''' from 0 to H.
    ''' </summary>
    Public Function GetSection(mb As WallInfor, _Hd As Double, _H1 As Double, _H2 As Double, Optional ln As Line = Nothing) As Region
        Dim Hd As Double = _H1 + _H2
        Dim H1 As Double = 0
        Dim H2 As Double = _H2
        Dim pts As New List(Of Point3d) From {New Point3d(mb.Dx, 0, 0),
                                              New Point3d(mb.Dx, mb.H, 0),
                                              New Point3d(-(mb.B - mb.Dx), mb.H, 0),
                                              New Point3d(-(mb.B - mb.Dx), 0, 0)
                                             }
        ' Without ln, the run is taken from the wall curve's ends.
        If ln Is Nothing Then ln = New Line(mb.Curve.StartPoint, mb.Curve.EndPoint)
        Dim pl = Curves.FromVertexs(pts.ToArray)
        pl.Closed = True
        ' The profile plane faces from the run end back towards its start, so it is perpendicular
        ' to the run.
        pl.Normal = ln.EndPoint.GetVectorTo(ln.StartPoint).GetNormal
        ' The largest region from the exploded outline is returned; Nothing when no region forms.
        Dim ls2 = Region.CreateFromCurves(pl.Explode).OfType(Of Region).OrderBy(Function(x) -x.Area)
        Return ls2.FirstOrDefault
    End Function
End Module
End Namespace
