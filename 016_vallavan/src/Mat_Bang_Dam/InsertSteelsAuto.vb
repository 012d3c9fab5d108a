' Builds reinforcing-steel blocks automatically inside the floor plan that contains a picked
' point, working inside one locked-document transaction. AutoInsertDrawSteels finds the plan,
' derives axis-aligned centerlines from its grids and collects the distinct X and Y positions they
' and the plan's outline give. It then either hands everything to ThepMienTren.InsertAutoAtXMBMT
' for the "XMBMT" type, or inserts one block per position and erases blocks whose steel regions
' duplicate an earlier one. When the point lies in a lower floor, Make_fakePlan first builds a
' substitute Plan from that floor's outline snapped to the real plan's edges.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.Curs
Imports sxcad.EDs
Imports sxcad.Maths

Namespace Mat_Bang_Dam
Module InsertSteelsAuto

    Sub AutoInsertDrawSteels(ByVal p0 As Point3d, Xname As String, Optional ByVal byX As Boolean = True)
        Using Curs.Document.LockDocument
            Try
                Using tr = Start()
                    Dim ed As Editor = Curs.Editor
                    Dim plans = ed.GetPlans()

                    If Not plans.Any Then Return
                    ' The plan is chosen by testing p0 against each plan's Coordinates50 outline;
                    ' the first match wins.
                    Dim plan As Plan = plans.FirstOrDefault(Function(x) Coords.Inside(p0, x.Coordinates50))
                    If plan Is Nothing Then
                        Princ("plan Is Nothing")
                        Return
                    End If

                    Dim centerlines = DrawOffsets.VeTimDam(plan.Grids)
                    Princ($"centerlines.Count = {centerlines.Count}")
                    If centerlines.Count = 0 Then Return

                    Dim pl As Curve = TryCast(tr.GetObject(plan.BoundId, OpenMode.ForWrite), Curve)
                    ' Records Xname on the plan's boundary curve under the MIVELIA.MBD.MB xdata
                    ' application, together with the value Xdatas.IDNth returns for index 2 of
                    ' that application; the curve is opened ForWrite for this.
                    Xdatas.AddXdata(pl, "MIVELIA.MBD.MB", {Xname, Xdatas.IDNth(pl, 2, "MIVELIA.MBD.MB"), "MIVELIA.MBD.MB"})

                    Dim xlist As New List(Of Double)
                    Dim ylist As New List(Of Double)

                    ' A point inside a lower floor replaces the plan with a substitute built from
                    ' that floor, so the rest of the method works on the smaller region.
                    If plan.LowerFloors.Any(Function(x) Coords.Inside(p0, Curves.Coordinates(x))) Then
                        plan = Make_fakePlan(plan, p0)
                        If plan IsNot Nothing Then
                            ' Keeps only centerlines whose midpoint falls inside the substitute
                            ' boundary, then tries to join them into one curve to use as that
                            ' plan's CenterLinesBoundary.
                            centerlines = centerlines.Where(Function(x) Coords.Inside(x.MidPoint, Curves.Coordinates(plan.Boundary))).ToList()
                            Dim kq = centerlines.Where(Function(x) Coords.Inside(x.MidPoint, Curves.Coordinates(plan.Boundary))).ToCollection().TryCombine()
                            If kq.Count > 0 Then
                                Dim cv = TryCast(kq(0), Curve)
                                ' The area test rejects combined curves with negligible enclosed
                                ' area, leaving CenterLinesBoundary unset so the loose centerlines
                                ' are used below.
                                If cv IsNot Nothing AndAlso cv.Area > 10 Then
                                    plan.CenterLinesBoundary = cv
                                    Princ($"plan.CenterLinesBoundary={ToXY(plan.CenterLinesBoundary.Coordinates())}")
                                Else
                                    Princ($"cannot combine")
                                End If
                            End If
                        End If
                    Else
                        plan.Holes = plan.HolesAndLowers
                    End If

                    If plan IsNot Nothing Then
                        ' Reads either the raw centerlines or, when a combined boundary exists,
                        ' its exploded segments.
                        For Each cd In If(plan.CenterLinesBoundary Is Nothing, centerlines, DBObjectCollections.ToList(Of Curve)(DBObjectCollections.ToList(Curves.Explode(plan.CenterLinesBoundary))))
                            Dim kq = cd
                            If kq.Length < 100 Then Continue For
                            ' Only segments whose ends agree in X or in Y within 1 (horizontal or
                            ' vertical) are used; diagonal ones are skipped.
                            If Not Maths.Eq(kq.StartPoint.X, kq.EndPoint.X, 1) AndAlso Not Maths.Eq(kq.StartPoint.Y, kq.EndPoint.Y, 1) Then Continue For
                            Dim mid = kq.MidPoint
                            ' A horizontal segment contributes its midpoint X, a vertical one its
                            ' midpoint Y; values within 100 of one already listed are dropped, so
                            ' a segment from (0,500) to (3000,500) adds 1500 unless 1450 is
                            ' already in xlist.
                            If Maths.Eq(kq.StartPoint.Y, kq.EndPoint.Y, 1) AndAlso Not xlist.Any(Function(x) Maths.Eq(x, mid.X, 100)) Then xlist.Add(mid.X)
                            If Maths.Eq(kq.StartPoint.X, kq.EndPoint.X, 1) AndAlso Not ylist.Any(Function(x) Maths.Eq(x, mid.Y, 100)) Then ylist.Add(mid.Y)
                        Next

                        xlist.Sort()
                        ylist.Sort()

                        If Xname = "XMBMT" Then
                            ' For XMBMT the outer outline is traced from the centerlines when none
                            ' was combined; its vertices become Coordinates50 and add their own X
                            ' and Y values with the same 100 tolerance.
                            If plan.CenterLinesBoundary Is Nothing Then plan.CenterLinesBoundary = DrawOffsets.TraceOutsideBoundary(centerlines.ToCollection())
                            If plan.CenterLinesBoundary IsNot Nothing Then
                                plan.Coordinates50 = plan.CenterLinesBoundary.Coordinates

                                For Each kq In plan.Coordinates50
                                    Dim p = CType(kq, Point3d)
                                    If Not ylist.Any(Function(x) Maths.Eq(x, p.Y, 100)) Then ylist.Add(p.Y)
                                    If Not xlist.Any(Function(x) Maths.Eq(x, p.X, 100)) Then xlist.Add(p.X)
                                Next
                                xlist.Sort()
                                ylist.Sort()

                                ' Orders centerlines left to right by bounding-box minimum X, then
                                ' top to bottom, before storing them on the plan and generating
                                ' edge boundaries.
                                centerlines = centerlines.OrderBy(Function(x) x.Bounds.Value.MinPoint.X).ThenBy(Function(x) -x.Bounds.Value.MinPoint.Y).ToList
                                plan.CenterLines = centerlines
                                plan.GenerateEdgeBoundaries()
                            Else
                                Princ(" plan.CenterLinesBoundary is null")
                                For Each kq In centerlines
                                    Princ(ToXY(kq))
                                Next
                            End If

                            ThepMienTren.InsertAutoAtXMBMT(plan, centerlines, byX, xlist, ylist, Xname)
                        Else
                            Dim ixlist As New List(Of ObjectId)
                            Dim iy As New List(Of ObjectId)
                            ' Boundary vertices are added only when one of the two lists is still
                            ' empty; otherwise the centerline positions alone drive the insertion.
                            If xlist.Any AndAlso ylist.Any Then

                            Else
                                If plan.CenterLinesBoundary Is Nothing Then plan.CenterLinesBoundary = DrawOffsets.TraceOutsideBoundary(centerlines.ToCollection())
                                If plan.CenterLinesBoundary IsNot Nothing Then
                                    plan.Coordinates50 = plan.CenterLinesBoundary.Coordinates

                                    For Each kq In plan.Coordinates50
                                        Dim p = CType(kq, Point3d)
                                        If Not ylist.Any(Function(x) Maths.Eq(x, p.Y, 100)) Then ylist.Add(p.Y)
                                        If Not xlist.Any(Function(x) Maths.Eq(x, p.X, 100)) Then xlist.Add(p.X)
                                    Next
                                    xlist.Sort()
                                    ylist.Sort()
                                End If
                            End If

                            ' Each X is inserted on the horizontal through the first Coordinates50
                            ' vertex and each Y on the vertical through it, so Coordinates50 must
                            ' hold at least one point here.
                            For Each x In xlist
                                ixlist.Add(InsertAtPoints.InsertAtPoint(New Point3d(x, plan.Coordinates50(0).Y, 0), plan, True, Xname))
                            Next

                            For Each y In ylist
                                iy.Add(InsertAtPoints.InsertAtPoint(New Point3d(plan.Coordinates50(0).X, y, 0), plan, False, Xname))
                            Next

                            ' Duplicates are removed separately within the X set and within the Y
                            ' set, not across them.
                            EraseIfOverride(plan, ixlist)
                            EraseIfOverride(plan, iy)
                        End If
                    End If
                    tr.Commit()
                End Using
            Catch ex As Exception
                WriteLine("AutoInsertDrawSteels: " & ex.Message)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Returns Nothing when no lower floor contains p0, its offset fails, fewer than two segments
    ''' find a matching edge, or combining the snapped lines fails.
    ''' </summary>
    Function Make_fakePlan(plan As Plan, ByVal p0 As Point3d, Optional lopbaove As Double = 50.0) As Plan
        Dim pl = plan.LowerFloors.FirstOrDefault(Function(x) Coords.Inside(p0, Curves.Coordinates(x)))
        If pl Is Nothing Then
            Princ($"Make_fakePlan: pl=null")
            Return Nothing
        End If
        ' Offsets the lower-floor outline by -lopbaove (50 unless overridden) and matches each
        ' resulting segment against the real plan's edges and boundary segments.
        pl = pl.GetFirstOffset(-lopbaove)
        If pl Is Nothing Then
            Princ($"Make_fakePlan: pl=null")
            Return Nothing
        End If

        Dim center = pl.Bounds.Value.Center
        Dim cmatchs As New List(Of Curve)
        For Each c As Curve In pl.Explode
            ' A candidate edge must lie near the segment (midpoint distance under 0.51 of their
            ' summed lengths), be parallel within 0.1, have a start-point distance to the segment
            ' that Maths.Inside checks against 100 and 500, and have both ends at equal distance
            ' within 0.1.
            Dim kqs = plan.Edges.Union(DBObjectCollections.ToList(Of Curve)(DBObjectCollections.ToList(Curves.Explode(plan.Boundary)))).Where(Function(x) x.MidPoint.Dist2d(c.MidPoint) < 0.51 * (x.Length + c.Length) AndAlso x.StartPoint.GetVectorTo(x.EndPoint).IsParallelTo(c.StartPoint.GetVectorTo(c.EndPoint), New Tolerance(0.1, 0.1)) AndAlso Maths.Inside(TimGiaoCat.MinDist(x.StartPoint, c, True), 100, 500)).Where(Function(x) Maths.Eq(TimGiaoCat.MinDist(x.StartPoint, c, True), TimGiaoCat.MinDist(x.EndPoint, c, True), 0.1))
            If kqs.Any Then
                Dim nhom = kqs.FirstOrDefault
                ' The first candidate wins; the segment's endpoints are moved to their closest
                ' points on that edge, extended if needed, giving a line lying on the plan edge.
                cmatchs.Add(New Line(c.StartPoint.GetClosestPointTo(nhom, True), c.EndPoint.GetClosestPointTo(nhom, True)))
            Else
                Princ($"Make_fakePlan: Not found with c={ToXY(c)}")
            End If
        Next

        Princ($"Make_fakePlan: cmatchs={cmatchs.Count}")
        If cmatchs.Count > 1 Then
            For Each kq In cmatchs
                kq.ColorIndex = 215
                Dim p = kq.EndPoint
                ' An endpoint with no other line ending on it (within 1e-10) is open; the nearest
                ' line with an end within 1000 is found and both are extended to their
                ' intersection to close the corner.
                If Not cmatchs.Any(Function(x) x <> kq AndAlso (x.StartPoint.Dist2d(p) < 0.0000000001 OrElse x.EndPoint.Dist2d(p) < 0.0000000001)) Then
                    Dim ovs = cmatchs.Where(Function(x) x <> kq AndAlso (x.StartPoint.Dist2d(p) < 1000 OrElse x.EndPoint.Dist2d(p) < 1000)).OrderBy(Function(x) Min(x.StartPoint.Dist2d(p), x.EndPoint.Dist2d(p))).FirstOrDefault()
                    If ovs IsNot Nothing Then
                        Dim intersects = TimGiaoCat.IntersectWith(kq, ovs, CType(1000, Intersect))
                        If intersects.Count > 0 Then
                            Dim p0_extend = intersects(0)
                            kq.MCRTryExtend(p0_extend)
                            ovs.MCRTryExtend(p0_extend)
                        End If
                    End If
                End If

                p = kq.StartPoint
                If Not cmatchs.Any(Function(x) x <> kq AndAlso (x.StartPoint.Dist2d(p) < 0.0000000001 OrElse x.EndPoint.Dist2d(p) < 0.0000000001)) Then
                    Dim ovs = cmatchs.Where(Function(x) x <> kq AndAlso (x.StartPoint.Dist2d(p) < 1000 OrElse x.EndPoint.Dist2d(p) < 1000)).OrderBy(Function(x) Min(x.StartPoint.Dist2d(p), x.EndPoint.Dist2d(p))).FirstOrDefault()
                    ' The start-point pass additionally requires Curves.IntersectP with both lines
                    ' extended before attempting the extension.
                    If ovs IsNot Nothing AndAlso Curves.IntersectP(ovs, kq, Intersect.ExtendBoth) Then
                        Dim intersects = TimGiaoCat.IntersectWith(kq, ovs, CType(1000, Intersect))
                        If intersects.Count > 0 Then
                            Dim p0_extend = intersects(0)
                            kq.MCRTryExtend(p0_extend)
                            ovs.MCRTryExtend(p0_extend)
                        End If
                    End If
                End If
            Next
            Try
                ' Takes the first curve from combining the snapped lines; an index failure lands
                ' in the Catch, which writes the lines into the drawing for inspection.
                Dim ret = cmatchs.ToCollection().TryCombine()(0)
                If ret IsNot Nothing Then

                    ' The cover value from the taodamwpf text box replaces lopbaove only above 10,
                    ' e.g. "40" gives 40, "8" keeps 50; it affects only this second offset, not
                    ' the first.
                    If MyCommands.taodamwpf.tbLopNorlazoVe.Text.ToDouble(0.0) > 10 Then lopbaove = MyCommands.taodamwpf.tbLopNorlazoVe.Text.ToDouble(0.0)
                    Dim clone = TryCast(ret.Clone(), Curve)
                    clone = clone.GetFirstOffset(-lopbaove)

                    ' The substitute plan's Boundary is the combined curve, Boundary50 and
                    ' Coordinates50 its offset copy, and Edges and EdgeBoundaries come from the
                    ' offset lower-floor outline.
                    Dim out As New Plan With {.Boundary = TryCast(ret.Clone(), Curve), .Coordinates = Curves.Coordinates(ret),
                    .Boundary50 = clone, .Coordinates50 = clone.Coordinates, .Boundaries50 = DBObjectCollections.ToList(Of Curve)(DBObjectCollections.ToList(Curves.Explode(clone))),
                    .Edges = DBObjectCollections.ToList(Of Curve)(DBObjectCollections.ToList(Curves.Explode(pl))),
                    .EdgeBoundaries = TryCast(pl.Clone(), Curve).ConvertToList(),
                    .Xname = PlanExtensions.GetPlanXName(ret)}

                    Princ($"Make_fakePlan: New fake_plan was created")
                    Return out
                Else
                    ' Leaves the unjoined lines in the drawing so the failed combination can be
                    ' seen.
                    cmatchs.ToCollection().ToDatabase()
                    Princ($"Make_fakePlan: TraceOutsideBoundary=null")
                End If
            Catch ex As Exception
                WriteLine("Make_fakePlan.Error: " & ex.Message)
                cmatchs.ToCollection().ToDatabase()
            End Try

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps the first block reference for each steel-region boundary and erases later ones whose
    ''' boundary matches an earlier one under Eq with tolerance 10; references without a region are
    ''' left alone.
    ''' </summary>
    Sub EraseIfOverride(plan As Plan, ByVal brids As List(Of ObjectId))
        Dim doc As Document = Curs.Document
        Dim db As Database = doc.Database

        Dim boundaries As New List(Of Curve)
        ' Runs in its own transaction, which commits before the caller's transaction does.
        Using tr = StartTransaction(db)
            For Each objId In brids
                Dim br As BlockReference = TryCast(tr.GetObject(objId, OpenMode.ForWrite), BlockReference)

                If br Is Nothing Then Continue For

                Dim rg = TongHopBlockSteels.GetSteelRegion(br, plan)

                If rg IsNot Nothing AndAlso rg.Boundary IsNot Nothing Then
                    If boundaries.Any(Function(x) Eq(x, rg.Boundary, 10)) Then
                        br.Erase()
                    Else
                        boundaries.Add(rg.Boundary)
                    End If
                End If
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Treats two curves as equal when areas differ by at most tol squared (100 for tol 10),
    ''' bounding-box centers lie within tol, and every vertex of c1 lies within tol of cv.
    ''' </summary>
    Function Eq(cv As Curve, c1 As Curve, Optional tol As Double = 10) As Boolean
        If Not Maths.Eq(c1.Area, cv.Area, tol * tol) Then Return False
        If c1.Bounds.Value.Center.Dist2d(cv.Bounds.Value.Center) > tol Then Return False
        ' Only c1's vertices are tested against cv, so the result can change when the arguments
        ' are swapped.
        For Each c As Point3d In c1.Coordinates
            If TimGiaoCat.MinDist(cv, c) > tol Then Return False
        Next
        Return True
    End Function
End Module
End Namespace
