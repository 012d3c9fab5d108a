' Builds 3D slab solids in the current AutoCAD drawing by sweeping planar floor regions along
' short vertical lines. GetPlan gathers a picked slab outline and the tagged edge, hole and
' lower-floor curves around it into a Plan. The DrawMBS3d overloads and DrawMBS3dAtPoint turn a
' Plan, a floor summary or floor-tag texts into regions through GetSection, then pass each region
' with its sweep line to NewSolid3d. Each drawing routine works in one transaction on the current
' space. It commits that transaction to keep the solids or disposes it so nothing is written, and
' returns the built solids in both cases.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports sxcad.bt.tt

Namespace Mat_Bang_Dam
    Module MBSve3D
#Region "MBS 3D"
        ''' <summary>
        ''' Extrudes every edge boundary of the plan downward by the slab thickness. Lower floors
        ''' are extruded the same way but first dropped by an amount taken from the beams that touch
        ''' them.
        ''' </summary>
        Public Function DrawMBS3d(plan As Plan, allBeams As List(Of BeamInfor), draw As Boolean) As List(Of Solid3d)
            Dim kq As New List(Of Solid3d)
            Dim dn = Curs.Document
            Dim db = dn.Database
            ' AutoCAD color indices: 121 for solids under edge boundaries, 4 for lower-floor
            ' solids.
            Dim cl1 = 121
            Dim cl4 = 4
            Using tr As Transaction = db.TransactionManager.StartTransaction

                Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                ' Thickness comes from the first beam only and is raised to at least 10. A first
                ' beam with Thick 8 gives 10, and an empty beam list also gives 10.
                Dim sanDayTot As Double = If(allBeams.Any, allBeams.First().Thick, 0)
                If sanDayTot < 10 Then sanDayTot = 10
                For Each ln In plan.EdgeBoundaries
                    Dim section = GetSection(ln)
                    If section IsNot Nothing Then
                        Dim centroid As Point3d = create3D.Centroid(section)
                        ' The sweep line runs from the lowered point up to the outline's centroid,
                        ' so the slab's top face stays at the outline's elevation and the body
                        ' hangs below it.
                        Dim toaDoDay = centroid.Move(0, 0, -sanDayTot)
                        Dim edgeBoundDown As Line = New Line(toaDoDay, centroid)
                        Dim solid = NewSolid3d(edgeBoundDown, ln.ObjectId, section, tr, btr, cl1)
                        If solid IsNot Nothing Then kq.Add(solid)

                    End If
                Next
                For Each ln In plan.LowerFloors
                    Dim section = GetSection(ln)
                    If section IsNot Nothing Then
                        ' Keeps the beams whose start point lies closer to the lower-floor curve
                        ' than the beam's B value.
                        Dim beamsSwap = From x In allBeams Where Maths.Eq(TimGiaoCat.MinDist(x.Curve.StartPoint, ln, False), TimGiaoCat.MinDist(x.Curve.StartPoint, ln, False), 1) AndAlso TimGiaoCat.MinDist(x.Curve.StartPoint, ln, False) < x.B
                        Dim zbeam As Double = 0
                        If beamsSwap.Any Then
                            ' Example: touching beams with H 500 and 600 and a thickness of 120
                            ' give zbeam = 500 - 120 = 380. With no touching beams zbeam stays 0.
                            zbeam = beamsSwap.Min(Function(x) x.H) - sanDayTot
                        End If
                        Dim centroid As Point3d = create3D.Centroid(section)
                        ' With zbeam 380 and thickness 120, the line runs from 500 below the
                        ' centroid up to 380 below it, so the lowered slab's top sits 380 down.
                        Dim toaDoDay As Point3d = centroid.Move(0, 0, -sanDayTot - zbeam)
                        Dim toaDoPh As Point3d = centroid.Move(0, 0, -zbeam)
                        Dim edgeBoundDown As Line = New Line(toaDoDay, toaDoPh)
                        Dim solid = NewSolid3d(edgeBoundDown, ln.ObjectId, section, tr, btr, cl4)
                        If solid IsNot Nothing Then kq.Add(solid)

                    End If
                Next
                ' Disposing without Commit aborts the transaction, so solids added through
                ' ToDatabase are discarded from the drawing.
                If draw = True Then tr.Commit() Else tr.Dispose()
            End Using
            Return kq
        End Function

        ''' <summary>
        ''' Selects the candidate curves from the whole drawing and builds the plan around the
        ''' picked outline pl.
        ''' </summary>
        Public Function GetPlan(ed As Editor, pl As Curve) As Plan
            ' The first two filters pick curve types ending in LINE that carry xdata under the
            ' named app. The overload treats LT curves as holes and ST curves as lower floors. The
            ' next two filters select by layer.
            Dim ltids = EDs.SelectAll(ed, {0, "*LINE", -3, 1001, "MIVELIA.MBD.LT"})
            Dim stids = EDs.SelectAll(ed, {0, "*LINE", -3, 1001, "MIVELIA.MBD.ST"})
            Dim ids = EDs.SelectAll(ed, {0, "*LINE", 8, mdl_setup_sxcad.LA_BT()})
            Dim grids = EDs.SelectAll(ed, {0, "*LINE", 8, mdl_setup_sxcad.LA_TRUC()})
            Dim plan0 As Plan = GetPlan(pl, stids, ids, ltids, grids)

            Return plan0
        End Function
        ''' <summary>
        ''' Builds exactly one Plan from pl0 and fills it with edges, holes and lower floors. That
        ''' plan is the only entry in allPlans, so the lookups below either return it or Nothing.
        ''' </summary>
        Public Function GetPlan(pl0 As Curve, stids As List(Of ObjectId), ids As List(Of ObjectId), ltids As List(Of ObjectId), grids As List(Of ObjectId)) As Plan
            Dim allPlans As New List(Of Plan)
            Dim lopbaove As Double = 50

            If Maths.ToDouble(MyCommands.taodamwpf.tbLopNorlazoVe.Text, 0) > 10 Then
                lopbaove = Maths.ToDouble(MyCommands.taodamwpf.tbLopNorlazoVe.Text, 0)
            End If
            Dim curPlan As New Plan
            Using Curs.Document.LockDocument
                Using tr = Curs.Start(Nothing)
                    Dim p1 As New Plan
                    ' Boundary is an independent copy, while Boundary50 keeps a reference to the
                    ' picked curve itself. Both coordinate lists come from pl0.
                    p1.Boundary = TryCast(pl0.Clone(), Curve)
                    p1.Coordinates = Curves.Coordinates(pl0)
                    p1.Boundary50 = pl0
                    p1.Coordinates50 = Curves.Coordinates(pl0)
                    p1.Boundaries50 = Curves.Explode(pl0).ToList.ToList(Of Curve)(Nothing)
                    p1.Xname = pl0.GetPlanXName
                    p1.BoundId = pl0.ObjectId
                    curPlan = p1
                    allPlans.Add(curPlan)
                    For Each id In ids
                        Dim crv = TryCast(tr.GetObject(id, OpenMode.ForWrite), Curve)
                        ' An edge curve belongs to the plan when its midpoint is inside the
                        ' outline or within 100 drawing units of it. This admits edges lying on or
                        ' just outside the boundary.
                        Dim planz = allPlans.FirstOrDefault(Function(x) Coords.Inside(Curves.MidPoint(crv), x.Coordinates50) OrElse TimGiaoCat.MinDist(Curves.MidPoint(crv), x.Boundary50, False) < 100)
                        If crv IsNot Nothing AndAlso crv.Visible AndAlso crv.Bounds.HasValue AndAlso planz IsNot Nothing Then
                            planz.Edges.Add(Curves.Explode(crv))
                        End If

                    Next
                    ' Must run after all edges are collected and before the hole and lower-floor
                    ' loops. Those loops prune EdgeBoundaries, and pruning only has an effect once
                    ' the boundaries exist.
                    curPlan.GenerateEdgeBoundaries()
                    For Each id In ltids
                        Dim crv = TryCast(tr.GetObject(id, OpenMode.ForRead), Curve)
                        ' curPlan is reassigned per curve. It becomes Nothing when the curve's
                        ' bounding-box center lies outside the outline, and that curve is skipped.
                        curPlan = allPlans.FirstOrDefault(Function(x) Coords.Inside(crv.Bounds.Value.Center, x.Coordinates50))
                        If crv IsNot Nothing AndAlso crv.Visible AndAlso crv.Bounds.HasValue AndAlso curPlan IsNot Nothing Then
                            curPlan.Holes.Add(TryCast(crv.Clone(), Curve))
                            curPlan.HolesAndLowers.Add(TryCast(crv.Clone(), Curve))
                            ' Drops every edge boundary whose bounding-box midpoint falls inside
                            ' the hole polygon, so no slab body is built across an opening.
                            curPlan.EdgeBoundaries.RemoveAll(Function(x) Coords.Inside(x.Bounds.Value.MinPoint.MidPointTo(x.Bounds.Value.MaxPoint, 0.5), Curves.Coordinates(crv)))
                        End If
                    Next
                    For Each id In stids
                        Dim crv = TryCast(tr.GetObject(id, OpenMode.ForRead), Curve)
                        curPlan = allPlans.FirstOrDefault(Function(x) Coords.Inside(crv.Bounds.Value.Center, x.Coordinates50))
                        If crv IsNot Nothing AndAlso crv.Visible AndAlso crv.Bounds.HasValue AndAlso curPlan IsNot Nothing Then
                            ' Lower floors are kept separately so DrawMBS3d can extrude them at a
                            ' lowered level. Edge boundaries inside them are pruned like holes.
                            curPlan.LowerFloors.Add(TryCast(crv.Clone(), Curve))
                            curPlan.HolesAndLowers.Add(TryCast(crv.Clone(), Curve))
                            curPlan.EdgeBoundaries.RemoveAll(Function(x) Coords.Inside(x.Bounds.Value.MinPoint.MidPointTo(x.Bounds.Value.MaxPoint, 0.5), Curves.Coordinates(crv)))
                        End If
                    Next

                    tr.Commit()
                End Using
            End Using
            ' Returns the single plan built above.
            Return allPlans.FirstOrDefault
        End Function

        ''' <summary>
        ''' Chooses the plan that contains p0 and extrudes its edge boundaries and lower floors by a
        ''' fixed 100, all in color 5.
        ''' </summary>
        Public Function DrawMBS3dAtPoint(p0 As Point3d, draw As Boolean) As List(Of Solid3d)
            Dim kq As New List(Of Solid3d)
            Dim ed = Curs.Editor
            Dim plans = GetPlans(ed, Nothing)
            If plans.Any = False Then Return kq
            Dim curPlan = plans.FirstOrDefault(Function(x) Coords.Inside(p0, x.Coordinates50))
            ' When no plan contains the point, the plan whose boundary is nearest to p0 is used
            ' instead.
            If curPlan Is Nothing Then curPlan = plans.OrderBy(Function(x) TimGiaoCat.MinDist(p0, x.Boundary, False)).FirstOrDefault
            If curPlan Is Nothing Then
                Princ("plan Is Nothing", "")
                Return kq
            End If

            'dua vao database
            Dim dn = Curs.Document
            Dim db = dn.Database
            Dim sanDayTot As Double = 100
            Using tr As Transaction = db.TransactionManager.StartTransaction

                Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                For Each ln In curPlan.EdgeBoundaries
                    Dim section = GetSection(ln)
                    If section IsNot Nothing Then
                        Dim centroid As Point3d = create3D.Centroid(section)
                        Dim toaDoDay = centroid.Move(0, 0, -sanDayTot)
                        Dim edgeBoundDown As Line = New Line(toaDoDay, centroid)
                        Dim solid = NewSolid3d(edgeBoundDown, ln.ObjectId, section, tr, btr, 5)
                        If solid IsNot Nothing Then kq.Add(solid)

                    End If
                Next
                ' Unlike the beam-aware overload, lower floors here are not dropped. They get the
                ' same top level and thickness as the edge boundaries.
                For Each ln In curPlan.LowerFloors
                    Dim section = GetSection(ln)
                    If section IsNot Nothing Then
                        Dim centroid As Point3d = create3D.Centroid(section)
                        Dim toaDoDay = centroid.Move(0, 0, -sanDayTot)
                        Dim edgeBoundDown As Line = New Line(toaDoDay, centroid)
                        Dim solid = NewSolid3d(edgeBoundDown, ln.ObjectId, section, tr, btr, 5)
                        If solid IsNot Nothing Then kq.Add(solid)

                    End If
                Next
                If draw = True Then tr.Commit() Else tr.Dispose()
            End Using
            Return kq
        End Function

        ''' <summary>
        ''' Extrudes the curve of each floor in the summary downward by a fixed 100 in color 5.
        ''' </summary>
        Public Function DrawMBS3d(fls As FloorSumary, draw As Boolean) As List(Of Solid3d)
            Dim kq As New List(Of Solid3d)
            Dim dn = Curs.Document
            Dim db = dn.Database
            Dim sanDayTot As Double = 100
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                For Each fl In fls.FloorAll
                    Dim section = GetSection(fl.Curve)
                    If section IsNot Nothing Then
                        Dim centroid As Point3d = create3D.Centroid(section)
                        Dim toaDoDay = centroid.Move(0, 0, -sanDayTot)
                        Dim edgeBoundDown As Line = New Line(toaDoDay, centroid)
                        Dim solid = NewSolid3d(edgeBoundDown, fl.ObjectId, section, tr, btr, 5)
                        If solid IsNot Nothing Then kq.Add(solid)

                    End If
                Next
                If draw = True Then tr.Commit() Else tr.Dispose()
            End Using
            Return kq
        End Function

        ''' <summary>
        ''' Builds slabs from floor-tag texts. Ids that are not DBText are skipped, and each text is
        ''' turned into a FloorInfor whose coordinates outline the floor.
        ''' </summary>
        Public Function DrawMBS3d(ids As List(Of ObjectId), draw As Boolean) As List(Of Solid3d)
            Dim kq As New List(Of Solid3d)
            Dim dn = Curs.Document
            Dim db = dn.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                For Each id In ids


                    Dim Text = TryCast(tr.GetObject(id, OpenMode.ForRead), DBText)
                    If Text Is Nothing Then Continue For
                    Dim fl As New FloorInfor(Text)

                    ' Thickness is read from the form's text box on every pass. A value below 1,
                    ' or an outline with fewer than 3 vertices, skips the text.
                    Dim sanDayTot = Maths.CDouble(MyCommands.taodamwpf.tbChieuDaySan.Text, 0)
                    If sanDayTot < 1 OrElse fl.Coordinates.Count < 3 Then Continue For
                    fl.Curve = Curves.FromVertexs(fl.Coordinates.ToArray)
                    Dim section = GetSection(fl.Curve)
                    If section IsNot Nothing Then
                        Dim centroid As Point3d = create3D.Centroid(section)
                        Dim toaDoDay = centroid.Move(0, 0, -sanDayTot)
                        Dim edgeBoundDown As Line = New Line(toaDoDay, centroid)
                        Dim solid = NewSolid3d(edgeBoundDown, fl.ObjectId, section, tr, btr, 5)
                        If solid IsNot Nothing Then kq.Add(solid)

                    End If
                Next
                If draw = True Then tr.Commit() Else tr.Dispose()
            End Using
            Return kq
        End Function

        ''' <summary>
        ''' Sweeps region rg along line ln to make a solid, tags it, adds it to btr through tr and
        ''' returns it. On failure it returns Nothing.
        ''' </summary>
        Public Function NewSolid3d(ln As Line, mb As ObjectId, rg As Region, tr As Transaction, btr As BlockTableRecord, Optional color As Integer = 2) As Solid3d
            If rg Is Nothing Then Return Nothing
            Try
                ' Moves the region so its centroid sits on the sweep line's start point. In every
                ' caller that start is the lower end of the line.
                rg.TransformBy(Matrix3d.Displacement(create3D.Centroid(rg).GetVectorTo(ln.StartPoint)))
                Dim solid As Solid3d = New Solid3d()

                solid.CreateSweptSolid(rg, ln, New SweepOptions())
                ' Recenters the swept body so its mass centroid lands on the line's midpoint,
                ' placing the body between the line's two ends.
                solid.TransformBy(Matrix3d.Displacement(solid.MassProperties.Centroid.GetVectorTo(Curves.MidPoint(ln))))
                If solid IsNot Nothing Then
                    Tbls.SetLayer(solid, LA_BT())
                    ' The xdata links the solid to the source curve's ObjectId and stores the
                    ' sweep line's end points.
                    Xdatas.AddXdata(solid, "MIVELIA.MBD.BeamInfor.3DSOLID", mb, ln.StartPoint, ln.EndPoint)
                    ' Quantity data records the section area and the sweep length, which equals
                    ' the slab thickness.
                    SaveQtoXdata3D.WriteQto_Floor(solid, rg.Area, ln.Length, 0)
                    solid.ColorIndex = color

                    solid.ToDatabase(tr, btr)
                    Dim regions As IEnumerable(Of Region) = Curves.Explode(solid).OfType(Of Region)()
                    ' Sorting is by ascending Z, so the first region is the lowest face of the
                    ' solid.
                    Dim regionsOfSorted As List(Of Region) = regions.OrderBy(Function(x) create3D.Centroid3d(x).Z).ToList()
                    Dim regionTop As Region = regionsOfSorted.FirstOrDefault
                    Dim center As Point3d = create3D.Centroid3d(regionTop)
                    ' Shifts the solid so that the lowest face's centroid coincides with the
                    ' line's start point, snapping the slab's bottom onto the lowered point.
                    solid.TransformBy(Matrix3d.Displacement(center.GetVectorTo(ln.StartPoint)))
                    solid.CleanBody()
                End If
                Return solid
            Catch ex As Exception

                ' When any step fails, the region (color 3) and the sweep line (color 5) are added
                ' to the drawing instead, so the failing input stays visible.
                rg.ToDatabase(tr, btr, 3)
                ln.ToDatabase(tr, btr, 5)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Explodes the curve into segments and builds regions from them. When the segments form
        ''' several loops, the largest-area region is used as the cross-section.
        ''' </summary>
        Public Function GetSection(Curve As Curve) As Region
            Dim regions = Region.CreateFromCurves(Curves.Explode(Curve))
            Dim rgn As Region = Nothing
            If regions IsNot Nothing Then
                rgn = regions.OfType(Of Region)().OrderBy(Function(x) -x.Area).FirstOrDefault
                If rgn IsNot Nothing Then
                    Return rgn
                End If
            End If
            Return Nothing
        End Function


#End Region


    End Module
End Namespace
