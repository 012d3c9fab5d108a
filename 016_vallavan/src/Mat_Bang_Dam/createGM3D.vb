' Builds 3D solids for foundation members read from rotated dimensions in the drawing. Each member
' gets an upper body swept along its Curve and, for some types, a lower body swept along its
' BCurve and dropped by H1. DrawGM3d drives the process: GetSection makes the cross-section, and
' NewSolid3d sweeps and places it. Where two non-parallel members meet, the overlap block is cut
' out of both bodies and kept as a separate solid. Outline curves tagged by xdata become clipping
' solids through TryGetOutside, and TrimByXY then splits off overlaps between perpendicular or
' oblique members.
Imports sxcad.DBObjectCollections
Imports sxcad.DatabaseExtentstions
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Namespace Mat_Bang_Dam
Module createGM3D
    ''' <summary>
    ''' Runs the full build with throw-away collections, so only the drawing side effect remains,
    ''' and that only when draw is True.
    ''' </summary>
    Public Sub DrawGM3d(ids As List(Of ObjectId), draw As Boolean)
        Dim intersections As New List(Of Solid3d)
        Dim tmp As New List(Of Solid3d)
        Dim s3ds As New Dictionary(Of Solid3d, GiangMong)
        Dim s3ss As New Dictionary(Of Solid3d, GiangMong)

        DrawGM3d(ids, draw, s3ds, intersections, s3ss, tmp)
    End Sub
    ''' <summary>
    ''' Fills s3ds with the upper body of each member and s3ss with the lower bodies, and fills the
    ''' two intersection lists with joint blocks and trimmed pieces. The returned list is the top
    ''' pieces followed by the bottom pieces. Because the dictionaries are keyed by solid, a
    ''' member's body is found by searching the values by reference.
    ''' </summary>
    Public Function DrawGM3d(ids As List(Of ObjectId), drawsolid As Boolean, ByRef s3ds As Dictionary(Of Solid3d, GiangMong), ByRef intersections_top As List(Of Solid3d), ByRef s3ss As Dictionary(Of Solid3d, GiangMong), ByRef intersections_bot As List(Of Solid3d)) As List(Of Solid3d)
        Dim intersections As New List(Of Solid3d)
        Dim doc = Curs.Document
        Dim db = doc.Database

        ' The colour index comes from the 3D settings window when it is open, otherwise 30.
        Dim color As Integer = If(Tao3DWPF.Instance?.Mau3D_GM?.ColorIndex, 30)

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim ss As EditGMWPF = MyCommands._EditGMWPF
            ' H1 is the upper body depth and H2 the lower body depth. When the edit window or its
            ' text box is absent, the defaults 250 and 600 apply, giving _Hd = 850.
            Dim H1 As Double = If(ss?.tbH1?.Text?.CDouble(0#), 250#)
            Dim H2 As Double = If(MyCommands._EditGMWPF?.tbH2?.Text?.CDouble(0#), 600#)
            Dim _Hd = H1 + H2

            Dim traces, traces1 As New List(Of Curve)
            Dim Dimensions As New List(Of RotatedDimension)
            Dim GMs As New List(Of GiangMong)
            ' Sorts the selection: rotated dimensions become members, and other curves become
            ' outline traces by their xdata application name. A curve carrying both names goes
            ' into both lists.
            For Each id In ids
                Dim e As Entity = TryCast(tr.GetObject(id, OpenMode.ForWrite), Entity)
                If e Is Nothing OrElse Not e.Bounds.HasValue Then Continue For
                Dim rtd As RotatedDimension = TryCast(e, RotatedDimension)
                If rtd IsNot Nothing Then
                    If rtd Is Nothing OrElse rtd.Measurement < 1 Then Continue For
                    Dim mb As GiangMong = GiangMong.ReadFrom(rtd)
                    ' Members with zero width or a path of 10 units or less are dropped, so every
                    ' kept Curve can be swept.
                    If mb.B > 0 AndAlso mb.W > 0 AndAlso mb.Curve.Length > 10 Then
                        GMs.Add(mb)
                        Dimensions.Add(rtd)
                    End If
                Else
                    Dim cv = TryCast(e, Curve)
                    If cv IsNot Nothing Then
                        If e.GetXDataForApplication("MIVELIA.MBD.GM.MIA") IsNot Nothing Then traces.Add(cv)
                        If e.GetXDataForApplication("MIVELIA.MBD.GM.MIA1") IsNot Nothing Then traces1.Add(cv)
                    End If
                End If
            Next

            Dim pt As Point3d = Point3d.Origin
            Dim pt1 As Point3d = Point3d.Origin

            ' pt and pt1 receive the centroids of the chosen outline regions. Each result stays
            ' Nothing when its traces do not close or a trace falls outside.
            Dim intersectAll As Solid3d = TryGetOutside(traces, pt, _Hd, H1, H2, True)
            Dim intersectAll1 As Solid3d = TryGetOutside(traces1, pt1, _Hd, H1, H2, False)

            Dim sections, sections1 As New List(Of Plane)

            Princ("pt/pt1=" & EDs.ToXY(pt, pt1), "")

            For Each mb In GMs
                'draw gm chua chia chieu cao
                If H1 > 1 Then
                    Dim ln As New Line(mb.Curve.StartPoint, mb.Curve.EndPoint)
                    Dim rg As Region = GetSection(mb, _Hd, H1, H2, True, Nothing)
                    If rg IsNot Nothing Then
                        Dim s3d As Solid3d = NewSolid3d(ln, mb, rg, tr, btr, color)
                        If s3d IsNot Nothing Then s3ds.Add(s3d, mb)
                    End If
                End If

                ' A lower body is built only when the member type string is set, its index in
                ' CacLoaiMong is below 2, and H2 is positive.
                If (Not String.IsNullOrEmpty(mb.LoaiMong) AndAlso (TaoGMWPF.CacLoaiMong.indexof(mb.LoaiMong) < 2) AndAlso H2 > 0) Then
                    Dim ln As New Line(mb.BCurve.StartPoint, mb.BCurve.EndPoint)
                    Dim rg As Region = GetSection(mb, _Hd, H1, H2, False, Nothing)
                    If rg IsNot Nothing Then
                        Dim s3d As Solid3d = NewSolid3d(ln, mb, rg, tr, btr, color)
                        If s3d IsNot Nothing Then
                            ' NewSolid3d puts the section's top face at the path height. The lower
                            ' body's section starts at -H1, so it is dropped by H1 to sit under
                            ' the upper body.
                            s3d.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -H1)))
                            s3ss.Add(s3d, mb)
                        End If
                    End If
                End If
            Next

            ' Joint pass for upper bodies. ends records handled joint points, so a joint reached
            ' again from the other member is not cut twice.
            Dim ends As New List(Of Point3d)
            For Each dif In GMs
                If Not s3ds.ContainsValue(dif) Then Continue For
                Dim boxMIA As Solid3d = s3ds.FirstOrDefault(Function(x) x.Value Is dif).Key

                For Each hg In New List(Of Point3d) From {dif.RD.XLine1Point, dif.RD.XLine2Point}
                    ' A joint is handled only when exactly one other member's Curve connects to
                    ' this extension point within that member's B. Ends with no neighbour, or with
                    ' two or more, are left as they are.
                    Dim ok = GMs.Where(Function(x) x IsNot dif AndAlso x.Curve.IsConnectedTo(hg, x.B)).Count = 1
                    If ok Then
                        ' For example, with B = 300, a point 200 away from a recorded end counts
                        ' as the same joint and is skipped.
                        If ends.Any(Function(x) x.Dist2d(hg) < dif.B) Then Continue For
                        ends.Add(hg)
                        Dim mb = GMs.FirstOrDefault(Function(x) x IsNot dif AndAlso x.Curve.IsConnectedTo(hg, x.B))

                        ' Members running the same way within 0.1 tolerance meet end to end and
                        ' have no corner overlap, so they are skipped.
                        If Not mb.Curve.IsCodirectionalTo(dif.Curve, 0.1) AndAlso s3ds.ContainsValue(mb) Then
                            Dim boxMIA1 As Solid3d = s3ds.FirstOrDefault(Function(x) x.Value Is mb).Key

                            Dim nearest = Coords.Near(hg, dif.Curve.StartPoint, dif.Curve.EndPoint)
                            Dim farest = Coords.Far(nearest, dif.Curve.StartPoint, dif.Curve.EndPoint)
                            ' The stub path ends at the member end nearest the joint. Its start is
                            ' placed by Polar with distance -2·B relative to the far end, so the
                            ' stub extends the body past the joint.
                            Dim ln = New Line(nearest.Polar(farest, -2 * dif.B), nearest)
                            Dim rg0 = GetSection(dif, _Hd, H1, H2, True, ln)
                            If rg0 IsNot Nothing Then
                                Dim tru1 As Solid3d = NewSolid3d(ln, dif, rg0, tr, btr, color)
                                If tru1 IsNot Nothing Then

                                    nearest = Coords.Near(hg, mb.Curve.StartPoint, mb.Curve.EndPoint)
                                    farest = Coords.Far(nearest, mb.Curve.StartPoint, mb.Curve.EndPoint)
                                    Dim ln1 = New Line(nearest.Polar(farest, -2 * mb.B), nearest)

                                    Dim rg1 As Region = GetSection(mb, _Hd, H1, H2, True, ln1)

                                    ' When the neighbour's section cannot be built, a copy of this
                                    ' member's section is swept along the neighbour's stub
                                    ' instead. rg0 is cloned because NewSolid3d moves the region
                                    ' it receives.
                                    Dim tru2 As Solid3d = If(rg1 IsNot Nothing, NewSolid3d(ln1, mb, rg1, tr, btr, color), NewSolid3d(ln1, mb, TryCast(rg0.Clone, Region), tr, btr, color))

                                    If tru2 IsNot Nothing Then
                                        ' Each body is lengthened by its stub on a copy, and the
                                        ' common part of the two lengthened copies is the corner
                                        ' block. That block is kept as its own solid and removed
                                        ' from both original bodies. Clones are passed to
                                        ' BooleanOperation because it consumes the solid given as
                                        ' argument.
                                        Dim s2d As Solid3d = TryCast(boxMIA.Clone, Solid3d)
                                        s2d.BooleanOperation(BooleanOperationType.BoolUnite, tru1)
                                        Dim s2d1 As Solid3d = TryCast(boxMIA1.Clone, Solid3d)
                                        s2d1.BooleanOperation(BooleanOperationType.BoolUnite, tru2)
                                        Dim ints As Solid3d = TryCast(s2d.Clone, Solid3d)
                                        ints.BooleanOperation(BooleanOperationType.BoolIntersect, TryCast(s2d1.Clone, Solid3d))
                                        ints.ColorIndex = color
                                        intersections_top.Add(ints)

                                        boxMIA.BooleanOperation(BooleanOperationType.BoolSubtract, TryCast(ints.Clone, Solid3d))
                                        boxMIA1.BooleanOperation(BooleanOperationType.BoolSubtract, TryCast(ints.Clone, Solid3d))
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next

            ' The same joint pass for the lower bodies, using BCurve and the lower width W instead
            ' of Curve and B.
            Dim ends1 As New List(Of Point3d)
            For Each dif In GMs
                If Not s3ss.ContainsValue(dif) Then Continue For
                Dim boxMIA As Solid3d = s3ss.FirstOrDefault(Function(x) x.Value Is dif).Key

                For Each hg In New List(Of Point3d) From {dif.RD.XLine1Point, dif.RD.XLine2Point}
                    Dim ok = GMs.Where(Function(x) x IsNot dif AndAlso x.Curve.IsConnectedTo(hg, x.B)).Count = 1         '1 ket noi 1 giang mong
                    If ok Then
                        If ends1.Any(Function(x) x.Dist2d(hg) < dif.B) Then Continue For    '1 giang mong chia 2 nhanh
                        ends1.Add(hg)
                        Dim mb = GMs.FirstOrDefault(Function(x) x IsNot dif AndAlso x.Curve.IsConnectedTo(hg, x.B))

                        If Not mb.BCurve.IsCodirectionalTo(dif.BCurve, 0.1) AndAlso s3ss.ContainsValue(mb) Then      'neu 2 chung chung cung chieu ko xet giao nhau
                            Dim boxMIA1 As Solid3d = s3ss.FirstOrDefault(Function(x) x.Value Is mb).Key

                            Dim nearest = Coords.Near(hg, dif.BCurve.StartPoint, dif.BCurve.EndPoint)
                            Dim farest = Coords.Far(nearest, dif.BCurve.StartPoint, dif.BCurve.EndPoint)
                            Dim _box = New Line(nearest.Polar(farest, -2 * dif.W), nearest)

                            ' When the near end is the BCurve's end point, the stub is turned 180
                            ' degrees about its midpoint. This swaps its ends and so reverses the
                            ' normal that GetSection gives the profile.
                            If nearest.Dist2d(dif.BCurve.StartPoint) > nearest.Dist2d(dif.BCurve.EndPoint) Then _box.TransformBy(Matrix3d.Rotation(Math.PI, Vector3d.ZAxis, _box.MidPoint))

                            ' The stub is lowered by H1 to match the lower bodies. The rotation is
                            ' about a vertical axis, so its order relative to this shift does not
                            ' change the result.
                            _box.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -H1)))
                            Dim rg0 = GetSection(dif, _Hd, H1, H2, False, _box)
                            If rg0 IsNot Nothing Then
                                Dim tru1 As Solid3d = NewSolid3d(_box, dif, rg0, tr, btr, color)
                                If tru1 IsNot Nothing Then

                                    nearest = Coords.Near(hg, mb.BCurve.StartPoint, mb.BCurve.EndPoint)
                                    farest = Coords.Far(nearest, mb.BCurve.StartPoint, mb.BCurve.EndPoint)
                                    Dim _box1 = New Line(nearest.Polar(farest, -2 * mb.W), nearest)
                                    _box1.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, -H1)))

                                    If nearest.Dist2d(mb.BCurve.StartPoint) > nearest.Dist2d(mb.BCurve.EndPoint) Then _box1.TransformBy(Matrix3d.Rotation(Math.PI, Vector3d.ZAxis, _box1.MidPoint))

                                    Dim rg1 As Region = GetSection(mb, _Hd, H1, H2, False, _box1)

                                    Dim tru2 As Solid3d = If(rg1 IsNot Nothing, NewSolid3d(_box1, mb, rg1, tr, btr, color), NewSolid3d(_box1, mb, TryCast(rg0.Clone, Region), tr, btr, color))

                                    If tru2 IsNot Nothing Then
                                        Dim s2d As Solid3d = TryCast(boxMIA.Clone, Solid3d)
                                        s2d.BooleanOperation(BooleanOperationType.BoolUnite, tru1)

                                        Dim s2d1 As Solid3d = TryCast(boxMIA1.Clone, Solid3d)
                                        s2d1.BooleanOperation(BooleanOperationType.BoolUnite, tru2)

                                        Dim ints As Solid3d = TryCast(s2d.Clone, Solid3d)
                                        ints.BooleanOperation(BooleanOperationType.BoolIntersect, TryCast(s2d1.Clone, Solid3d))
                                        ints.ColorIndex = color
                                        intersections_bot.Add(ints)

                                        boxMIA.BooleanOperation(BooleanOperationType.BoolSubtract, TryCast(ints.Clone, Solid3d))
                                        boxMIA1.BooleanOperation(BooleanOperationType.BoolSubtract, TryCast(ints.Clone, Solid3d))
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next

            Dim inter_full As Solid3d = Nothing
            ' With an outline solid of volume above 1, every upper body is cut down to the part
            ' inside it.
            If intersectAll IsNot Nothing AndAlso intersectAll.MassProperties.Volume > 1 Then
                For Each s In s3ds
                    s.Key.BooleanOperation(BooleanOperationType.BoolIntersect, TryCast(intersectAll.Clone, Solid3d))
                Next
            End If

            ' inter_full is passed by reference, so after this call it holds the united overlap
            ' blocks that TrimByXY found, or stays Nothing.
            intersections_top.Add(s3ds.TrimByXY(inter_full))

            Dim inter_full1 As Solid3d = Nothing
            If intersectAll1 IsNot Nothing AndAlso intersectAll1.MassProperties.Volume > 1 Then
                For Each s In s3ss
                    s.Key.BooleanOperation(BooleanOperationType.BoolIntersect, TryCast(intersectAll1.Clone, Solid3d))
                Next
            End If
            intersections_bot.Add(s3ss.TrimByXY(inter_full1))

            ' Only the joint blocks and trimmed pieces are added here, because the member bodies
            ' were already added by NewSolid3d.
            If drawsolid Then
                intersections_top.ToDatabase(tr, btr, -1)
                intersections_bot.ToDatabase(tr, btr, -1)
            End If

            ' Without a commit the transaction is aborted, so nothing that NewSolid3d or
            ' ToDatabase added stays in the drawing. Results reach the caller through the
            ' ByRef collections and the returned list.
            If drawsolid Then tr.Commit() Else tr.Dispose()
        End Using
        ' The lists are gathered after the transaction ends, top pieces first.
        intersections.AddRange(intersections_top)
        intersections.AddRange(intersections_bot)
        Return intersections
    End Function
    ''' <summary>
    ''' Finds where members running along Y in plan overlap non-vertical ones, and where oblique
    ''' members overlap members running along X. It unites those overlaps into intersectAll and cuts
    ''' them from every body. It returns each separate overlap piece followed by the united solid.
    ''' The result is empty when no overlap above volume 1 is found and intersectAll came in as
    ''' Nothing.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Function TrimByXY(s3ds As Dictionary(Of Solid3d, GiangMong), ByRef intersectAll As Solid3d) As List(Of Solid3d)
        TrimByXY = New List(Of Solid3d)
        ' so MSD vuong goc can phai chia cat thanhd 2 mang
        Dim ss = s3ds.Where(Function(x) Maths.Eq(x.Value.P01.X, x.Value.P02.X, 10)).ToList
        Dim ss0 = s3ds.Except(ss).ToList

        Dim color As Integer = If(Tao3DWPF.Instance?.Mau3D_GM?.ColorIndex, 30)
        Dim ends As New List(Of Point3d)

        For Each s In ss
            ' A neighbour is any member with an end within 10 units of either end of this one. For
            ' example, ends at (1000,0) and (1006,0) are 6 apart and count.
            Dim sls = ss0.Where(Function(x) x.Value.P01.Dist2d(s.Value.P01) < 10 OrElse x.Value.P02.Dist2d(s.Value.P01) < 10 OrElse x.Value.P01.Dist2d(s.Value.P02) < 10 OrElse x.Value.P02.Dist2d(s.Value.P02) < 10)

            ends.Add(s.Value.P01)
            ends.Add(s.Value.P02)
            For Each sl In sls
                Dim tru2 = TryCast(s.Key.Clone, Solid3d)
                ' The overlap is taken on a clone, so the member body stays untouched until the
                ' subtraction below. Overlaps of volume 1 or less are ignored.
                tru2.BooleanOperation(BooleanOperationType.BoolIntersect, TryCast(sl.Key.Clone, Solid3d))
                If tru2 IsNot Nothing AndAlso tru2.MassProperties.Volume > 1 Then
                    tru2.ColorIndex = color
                    If intersectAll Is Nothing Then
                        intersectAll = tru2
                    Else
                        intersectAll.BooleanOperation(BooleanOperationType.BoolUnite, tru2)
                    End If
                End If
            Next
        Next
        '-------------
        Dim ss_X = s3ds.Where(Function(x) Maths.Eq(x.Value.P01.Y, x.Value.P02.Y, 1)).ToList
        ' Second pass: members whose end Y values agree under Maths.Eq with 1 run along X. The
        ' remaining non-vertical members are the oblique ones tested against them, so
        ' vertical-to-horizontal corners are not counted twice.
        ss = ss0.Except(ss_X).ToList
        ss0 = ss_X

        For Each s In ss
            Dim sls = ss0.Where(Function(x) x.Value.P01.Dist2d(s.Value.P01) < 10 OrElse x.Value.P02.Dist2d(s.Value.P01) < 10 OrElse x.Value.P01.Dist2d(s.Value.P02) < 10 OrElse x.Value.P02.Dist2d(s.Value.P02) < 10)

            ends.Add(s.Value.P01)
            ends.Add(s.Value.P02)
            For Each sl In sls
                Dim tru2 = TryCast(s.Key.Clone, Solid3d)
                tru2.BooleanOperation(BooleanOperationType.BoolIntersect, TryCast(sl.Key.Clone, Solid3d))
                If tru2 IsNot Nothing AndAlso tru2.MassProperties.Volume > 1 Then
                    tru2.ColorIndex = color
                    If intersectAll Is Nothing Then
                        intersectAll = tru2
                    Else
                        intersectAll.BooleanOperation(BooleanOperationType.BoolUnite, tru2)
                    End If
                End If
            Next
        Next

        If intersectAll IsNot Nothing AndAlso intersectAll.MassProperties.Volume > 1 Then
            For Each s In s3ds
                ' Each body loses every overlap, so corner volume ends up only in the returned
                ' pieces.
                s.Key.BooleanOperation(BooleanOperationType.BoolSubtract, TryCast(intersectAll.Clone, Solid3d))
                s.Key.CleanBody()
            Next
        End If

        If intersectAll IsNot Nothing AndAlso intersectAll.MassProperties.Volume > 1 Then
            intersectAll.CleanBody()
            ' Each disjoint piece of the united overlaps is tagged with the solid xdata and a null
            ' object id, since it belongs to no single member.
            For Each s As Solid3d In intersectAll.SeparateBody()
                s.CleanBody()

                Xdatas.AddXdata(s, "MIVELIA.PRC.3DSOLID", ObjectId.Null)
                TrimByXY.Add(s)
            Next
            ' The united solid is appended after its pieces, so a caller adding the whole list
            ' gets the overlap volume in both forms.
            TrimByXY.Add(intersectAll)
        End If

    End Function
    ''' <summary>
    ''' Turns closed outline curves into a slab solid used to clip member bodies, and returns
    ''' Nothing on any failure.
    ''' </summary>
    Function TryGetOutside(traces As List(Of Curve), ByRef pt As Point3d, Hd As Double, H1 As Double, H2 As Double, top As Boolean) As Solid3d
        Try
            Dim rg0 As Region = Nothing
            ' Region.CreateFromCurves can yield several regions when the traces enclose several
            ' loops.
            Dim rgs = DBObjectCollections.ToList(Of Region)(DBObjectCollections.ToList(Region.CreateFromCurves(DBObjectCollections.ToCollection(traces))), Nothing)
            ' An outline is built when the curves form at least one region, and the largest
            ' of them is used.
            If rgs.Count > 0 Then
                rgs = rgs.OrderBy(Function(x) x.Area).ToList
                rg0 = rgs.LastOrDefault
                ' The largest region's boundary is merged into curves with 0.01 tolerance. The
                ' first merged curve is the polygon the traces are tested against.
                Dim objs = TryCombine(Curves.Explode(rg0), False, 0.01)
                If objs.Count = 0 Then Return Nothing
                pt = rg0.Centroid
                If objs.Count > 0 Then
                    Dim crv = TryCast(objs(0), Curve)
                    Dim Coord = crv.Coordinates
                    ' Any trace whose start, end or midpoint lies more than 1 unit off the
                    ' boundary and outside the polygon makes the outline invalid.
                    If traces.Any(Function(x) (x.StartPoint.MinDist(crv, False) > 1 AndAlso Not Coords.Inside(x.StartPoint, Coord)) OrElse (x.EndPoint.MinDist(crv, False) > 1 AndAlso Not Coords.Inside(x.EndPoint, Coord)) OrElse (x.MidPoint.MinDist(crv, False) > 1 AndAlso Not Coords.Inside(x.MidPoint, Coord))) Then Return Nothing

                    Dim ln As Line
                    If top Then
                        ' The sweep length is Hd - H2 for the top outline, and a path of 1 or
                        ' less gives Nothing.
                        ln = New Line(pt, pt.Move(0, 0, -(Hd - H2)))
                    Else
                        ' The bottom path runs from pt down to -Hd, since the offset Hd - H1 - H2
                        ' is zero. With H1 = 250 and H2 = 600 it is 850 long, while the top path
                        ' is Hd - H2 = 250 long.
                        ln = New Line(pt.Move(0, 0, -(Hd - H1 - H2)), pt.Move(0, 0, -Hd))
                    End If
                    If ln.Length > 1 Then
                        Dim s3d As New Solid3d()
                        s3d.CreateSweptSolid(rg0, ln, New SweepOptions())
                        ' The swept solid's topmost face, taken from its exploded regions, is
                        ' moved to the path start, so the slab hangs down from the top of the
                        ' path.
                        Dim rs = Curves.Explode(s3d).OfType(Of Region).OrderBy(Function(x) x.Centroid3d.Z).ToList
                        Dim rg1 = rs.LastOrDefault
                        Dim pt1 As Point3d = rg1.Centroid3d()
                        s3d.TransformBy(Matrix3d.Displacement(pt1.GetVectorTo(ln.StartPoint)))
                        Return s3d
                    End If
                End If
            End If
        Catch
            Return Nothing
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Sweeps a section along a path and tags the solid with the member's id, path ends and
    ''' quantities. It adds the solid to the current space and positions it so its top face centre
    ''' is at the path midpoint.
    ''' </summary>
    Function NewSolid3d(ln As Line, mb As GiangMong, rg As Region, tr As Transaction, btr As BlockTableRecord, Optional color As Integer = 2) As Solid3d
        If rg IsNot Nothing Then
            Try
                ' The region is moved so its bounding-box centre, not its area centroid, sits on
                ' the path start where the sweep begins.
                rg.TransformBy(Matrix3d.Displacement(Center3d(rg).GetVectorTo(ln.StartPoint)))
                Dim tru1 As New Solid3d()
                tru1.CreateSweptSolid(rg, ln, New SweepOptions())
                tru1.TransformBy(Matrix3d.Displacement(tru1.MassProperties.Centroid.GetVectorTo(ln.MidPoint)))
                If tru1 IsNot Nothing Then
                    tru1.SetLayer(mdl_setup_sxcad.LA_BT)
                    Xdatas.AddXdata(tru1, "MIVELIA.PRC.3DSOLID", mb.ObjectId, ln.StartPoint, ln.EndPoint)

                    ' Quantities are written from the path length and member dimensions, each
                    ' multiplied by 0.001.
                    SaveQtoXdata3D.WriteQto_GiangMong(tru1, ln.Length * 0.001, mb.H1 * 0.001, mb.B * 0.001, mb.H2 * 0.001, 0, 0, 0, 1)
                    tru1.ColorIndex = color
                    tru1.ToDatabase(tr, btr)
                    ' The solid is already in the database, so this final move happens within the
                    ' same open transaction. It puts the top face, whose centre has the largest Z,
                    ' at the path midpoint, so the body hangs below the path.
                    Dim rs = Curves.Explode(tru1).OfType(Of Region).OrderBy(Function(x) Center3d(x).Z).ToList
                    Dim rg1 = rs.LastOrDefault
                    Dim pt1 As Point3d = rg1.Centroid3d()
                    tru1.TransformBy(Matrix3d.Displacement(pt1.GetVectorTo(ln.MidPoint)))
                End If
                Return tru1
            Catch ex As Exception
                ' On failure the section (colour 3) and the path (colour 5) are left in the
                ' drawing to show where the sweep failed, and Nothing is returned.
                rg.ToDatabase(tr, btr, 3)
                ln.ToDatabase(tr, btr, 5)
            End Try
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Gives the centre of the region's bounding box, which for an asymmetric region differs from
    ''' Region.Centroid.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Private Function Center3d(reg As Region) As Point3d
        ' Calculate the center of the region
        Dim centerPoint As New Point3d(0.5 * (reg.Bounds.Value.MaxPoint.X + reg.Bounds.Value.MinPoint.X), 0.5 * (reg.Bounds.Value.MaxPoint.Y + reg.Bounds.Value.MinPoint.Y), 0.5 * (reg.Bounds.Value.MaxPoint.Z + reg.Bounds.Value.MinPoint.Z))
        Return centerPoint
    End Function
    ''' <summary>
    ''' Builds the member cross-section as a rectangle in local XY, then turns it to face along the
    ''' path. The top section spans x from -(B - Dx) to Dx and y from 0 to -H1; with B = 300 and Dx
    ''' = 100, x spans -200 to 100. The bottom section spans x from -(W - DWx) to DWx and y from -H1
    ''' to -(H1 + H2), so its height is H2.
    ''' </summary>
    Public Function GetSection(mb As GiangMong, _Hd As Double, _H1 As Double, _H2 As Double, top As Boolean, Optional ln As Line = Nothing) As Region
        Dim _Hb As Double = _H1 + _H2
        Dim _hc As Double = 0
        Dim _Hgt As Double = _H2
        Dim pts As List(Of Point3d)
        If Not top Then
            pts = New List(Of Point3d)
            pts.Add(New Point3d(mb.DWx, -(_Hb - _Hgt), 0))
            pts.Add(New Point3d(mb.DWx, -_Hb, 0))
            pts.Add(New Point3d(-(mb.W - mb.DWx), -_Hb, 0))
            pts.Add(New Point3d(-(mb.W - mb.DWx), -(_Hb - _Hgt), 0))
        Else
            pts = New List(Of Point3d)
            pts.Add(New Point3d(mb.Dx, 0, 0))
            pts.Add(New Point3d(mb.Dx, -(_Hb - _hc - _Hgt), 0))
            pts.Add(New Point3d(-(mb.B - mb.Dx), -(_Hb - _hc - _Hgt), 0))
            pts.Add(New Point3d(-(mb.B - mb.Dx), 0, 0))
        End If
        ' Without a given path, the member's own Curve gives the facing direction.
        If ln Is Nothing Then ln = New Line(mb.Curve.StartPoint, mb.Curve.EndPoint)
        Dim pline As Polyline = Curves.FromVertexs(pts.ToArray)
        pline.Closed = True
        ' The normal is the unit vector from path end to path start, so the profile plane stands
        ' across the member.
        pline.Normal = ln.EndPoint.GetVectorTo(ln.StartPoint).GetNormal
        Dim tmp = Region.CreateFromCurves(Curves.Explode(pline))
        ' The largest region is returned, or Nothing when the outline gives none.
        GetSection = tmp.OfType(Of Region).OrderBy(Function(x) -x.Area).FirstOrDefault
    End Function
End Module
End Namespace
