' Builds 3D concrete beam solids from beam dimensions in AutoCAD, and stacks newly drawn 3D
' content onto story levels. MoveByStories gathers the entities whose handles come after a
' reference entity. It moves them, either by a given matrix or from one grid plan onto another,
' and copies them up to each story level. DrawMBD3d reads beams from rotated dimensions and
' outline curves from tagged traces. It sweeps each beam's GetSection rectangle through
' NewSolid3d, splits corner joints into separate solids, clips the beams to the outline prism from
' TryGetOutside and removes crossing volumes through TrimByXY. It then hands the outline to
' MBSve3D to build the slab; the beam work sits in one transaction that is committed only when
' draw is True.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.sxBasic

Namespace Mat_Bang_Dam
Module MBDve3D

    ''' <summary>
    ''' Moves the entities drawn after entlast and copies them to every story. The first story's
    ''' level is applied to the entity itself, and each later story gets a clone. The clone is
    ''' placed by its level difference from the first story, so every copy lands at its own level.
    ''' </summary>
    Public Sub MoveByStories(ed As Editor, stories As List(Of Story), pt As Point3d, entlast As ObjectId, Optional vetang1 As Boolean = False, Optional laytatca As Boolean = False, Optional byM3d As Boolean = False, Optional m3d As Matrix3d = Nothing)
        ' Does nothing unless the 3D palette and its WPF host exist and the palette is shown.
        If Not (MyCommands3d._Tao3DWPF.IsNN AndAlso MyCommands3d._myTao3DPaletteSet.IsNN) Then Exit Sub
        If Not MyCommands3d._myTao3DPaletteSet.Visible Then Exit Sub
        If byM3d Then
            Using tr As Transaction = Curs.Start(Nothing)
                Dim btr = DirectCast(tr.GetObject(Curs.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                If Not entlast.IsNull Then
                    Dim ents As List(Of Entity) = New List(Of Entity)
                    For Each objId As ObjectId In btr
                        ' Only entities with a larger handle value than entlast are taken, which
                        ' here stands for the objects appended after it.
                        If objId.Handle.Value <= entlast.Handle.Value Then Continue For
                        ' Opening with openErased True also returns erased objects; TryCast drops
                        ' non-entities, and entities without bounds are skipped.
                        Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForWrite, False, True), Entity)
                        If ent.IsNN AndAlso ent.Bounds.IsNN Then ents.Add(ent)
                    Next
                    For Each ent In ents
                        ent.TransformBy(m3d)
                        If stories.Count > 0 Then
                            ' Example with levels 3000 and 6000: the entity is raised by 3000, and
                            ' its clone is raised by another 6000 - 3000 = 3000, ending at 6000.
                            For i As Integer = 0 To stories.Count - 1
                                If i = 0 Then
                                    ent.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, stories(i).Level)))
                                Else
                                    ' The clone is taken after the entity has already been shifted
                                    ' by the first story's level, hence the subtraction of
                                    ' stories(0).Level.
                                    Dim entc As Entity = ent.Clone
                                    entc.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, stories(i).Level - stories(0).Level)))
                                    entc.ToDatabase(tr, btr)
                                End If
                            Next
                        End If
                    Next
                End If
                tr.Commit()
            End Using
        Else
            Dim Plans2 = StoryManages.GetGridPlans(Curs.Editor)
            If Plans2.Count > 0 Then
                ' With vetang1 set, only the first story is kept, so no copies are made.
                If vetang1 And stories.Count > 1 Then stories = ListExtensions.ConvertToList(stories.FirstOrDefault)
                Using tr As Transaction = Curs.Start(Nothing)
                    Dim btr = DirectCast(tr.GetObject(Curs.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    If Not entlast.IsNull Then
                        Dim ext As Extents3d = New Extents3d
                        Dim ents As List(Of Entity) = New List(Of Entity)
                        For Each objId As ObjectId In btr
                            If objId.Handle.Value <= entlast.Handle.Value Then Continue For
                            Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForWrite, False, True), Entity)
                            If ent.IsNN AndAlso ent.Bounds.IsNN Then
                                ' The first bounds start the box, so the empty extents' origin is
                                ' not taken in.
                                If ents.Count = 0 Then ext = ent.Bounds.Value Else ext.AddExtents(ent.Bounds.Value)
                                ents.Add(ent)
                            End If
                        Next
                        ' planA is the grid plan nearest the picked point, and planB is the plan
                        ' nearest the centre of the new entities' combined box. The entities are
                        ' then moved by the offset between the two plans' minimum corners.
                        Dim planA As Plan = Plans2.OrderBy(Function(x) x.Extents.MiddleCenter().Dist2d(pt)).FirstOrDefault
                        Dim planB As Plan = Plans2.OrderBy(Function(x) x.Extents.MiddleCenter().Dist2d(ext.MiddleCenter)).FirstOrDefault
                        Dim pt0 As Point3d = planB.Extents.MinPoint
                        Dim ptToMove As Vector3d = pt0.GetVectorTo(planA.Extents.MinPoint)
                        ' Both plan outlines are highlighted as transient graphics that clear at
                        ' the next command.
                        planA.Extents.ToPolyline.Markup(Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Highlight, MarkupHow.Highlight, ClearWhen.AnyCommand)
                        planB.Extents.ToPolyline.Markup(Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Highlight, MarkupHow.Highlight, ClearWhen.AnyCommand)
                        For Each ent In ents
                            ent.TransformBy(Matrix3d.Displacement(ptToMove))
                            If stories.Count > 0 Then
                                For i As Integer = 0 To stories.Count - 1
                                    If i = 0 Then
                                        ent.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, stories(i).Level)))
                                    Else
                                        Dim entc As Entity = ent.Clone
                                        entc.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, stories(i).Level - stories(0).Level)))
                                        entc.ToDatabase(tr, btr)
                                    End If
                                Next
                            End If
                        Next
                    End If
                    tr.Commit()
                End Using
            End If
        End If

    End Sub


    ''' <summary>
    ''' Dựng dầm 3d từ dầm truyền vào
    ''' </summary> 
    Public Sub DrawMBD3d(ids As List(Of ObjectId), draw As Boolean)
        ' Convenience overload: it passes fresh collections and discards both the outputs and the
        ' return value.
        Dim sld3dMBS As List(Of Solid3d) = New List(Of Solid3d)
        Dim keyValuePairs As Dictionary(Of Solid3d, BeamInfor) = New Dictionary(Of Solid3d, BeamInfor)
        DrawMBD3d(ids, draw, keyValuePairs, sld3dMBS)
    End Sub

    ''' <summary>
    ''' Dựng dầm 3d từ dầm truyền vào
    ''' </summary> 
    Public Function DrawMBD3d(ids As List(Of ObjectId), draw As Boolean, ByRef s3ds As Dictionary(Of Solid3d, BeamInfor), ByRef intersections_top As List(Of Solid3d)) As List(Of Solid3d)
        Dim result As List(Of Solid3d) = New List(Of Solid3d)
        Dim doc = Curs.Document
        Dim db = doc.Database
        ' Uses the palette's beam colour index when the palette exists, else 163.
        Dim color As Integer = If(Tao3DWPF.Instance?.Mau3D_DAMSAN?.ColorIndex, 163S)
        Dim center As Point3d = Point3d.Origin
        Dim beamInfors As List(Of BeamInfor) = New List(Of BeamInfor)
        Dim Traces As List(Of Curve) = New List(Of Curve)
        Dim regionList1 As List(Of Region)
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim listRotatedDimension As List(Of RotatedDimension) = New List(Of RotatedDimension)
            For Each id In ids
                Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForWrite), Entity)
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then Continue For
                Dim rd As RotatedDimension = TryCast(ent, RotatedDimension)
                Dim cv As Curve = TryCast(ent, Curve)
                If rd IsNot Nothing Then
                    ' Dimensions measuring under 1 are skipped. A beam is kept only with width and
                    ' height above 1 and an axis longer than 10.
                    If rd Is Nothing OrElse rd.Measurement < 1 Then Continue For
                    Dim mb As BeamInfor = BeamInfor.ReadFrom(rd)
                    If mb.B > 1 AndAlso mb.H > 1 AndAlso mb.Curve.Length > 10 Then
                        beamInfors.Add(mb)
                        listRotatedDimension.Add(rd)
                    End If
                ElseIf cv IsNot Nothing Then
                    ' A curve counts as an outline trace only when it carries xdata for this
                    ' application name.
                    Dim xDct As ResultBuffer = CType(ent, DBObject).GetXDataForApplication("MIVELIA.MBD.BEA.MIA")
                    If xDct IsNot Nothing Then Traces.Add(cv)
                End If
            Next
            'Tao Region ngoai cung cua dim lon
            Dim pt01 As Point3d = Point3d.Origin
            Dim pt02 As Point3d = Point3d.Origin
            ' The outline prism is as deep as the tallest beam, so clipping by it can't shorten
            ' any beam's height.
            Dim sld3To As Solid3d = TryGetOutside(Traces, pt01, beamInfors.Max(Function(x) x.H), 0, 0, True)
            Dim Planes As List(Of Plane) = New List(Of Plane)
            Dim Planes2 As List(Of Plane) = New List(Of Plane)
            ' Writes pt01 and pt02 to the command line; pt01 holds the outline centroid when
            ' TryGetOutside gets that far.
            EDs.Princ("pt/pt1=" & EDs.ToXY(pt01, {pt02}), "")
            Dim ln2 As Autodesk.AutoCAD.DatabaseServices.Line
            For Each mb As BeamInfor In beamInfors
                ' Each beam is swept along the straight line between its curve's ends, so a curved
                ' axis becomes its chord.
                ln2 = New Autodesk.AutoCAD.DatabaseServices.Line(mb.Curve.StartPoint, mb.Curve.EndPoint)
                Dim reg As Region = GetSection(mb)
                If reg IsNot Nothing Then
                    Dim sld As Solid3d = NewSolid3d(ln2, mb, reg, tr, btr, color)

                    ' A beam whose sweep failed (Nothing) is left out, as the joint loop below skips it.
                    If sld IsNot Nothing Then s3ds.Add(sld, mb)
                End If
            Next

            Dim ptList4IntersectAll As List(Of Point3d) = New List(Of Point3d)
            For Each mb As BeamInfor In beamInfors
                ' Solids are matched to beams by reference, so beams without a solid are skipped
                ' here too.
                If Not s3ds.ContainsValue(mb) Then Continue For
                Dim sld As Solid3d = s3ds.FirstOrDefault(Function(x) x.Value Is mb).Key

                For Each ptA As Point3d In {
                        mb.RD.XLine1Point, mb.RD.XLine2Point
                        }
                    ' Counts the other beams whose axes reach this extension-line point within
                    ' their own width.
                    Dim num As Integer = beamInfors.Where(Function(x) x IsNot mb AndAlso x.Curve.IsConnectedTo(ptA, x.B)).Count

                    ' Exactly one other beam means a two-beam corner; free ends and points shared
                    ' by three or more beams are left alone.
                    If num = 1 Then
                        ' A corner already handled within this beam's width is skipped, so the
                        ' second beam at the same corner doesn't redo it.
                        If ptList4IntersectAll.Any(Function(x) x.Dist2d(ptA) < mb.B) Then Continue For
                        ptList4IntersectAll.Add(ptA)
                        Dim other As BeamInfor = beamInfors.FirstOrDefault(Function(x) x IsNot mb AndAlso x.Curve.IsConnectedTo(ptA, x.B))
                        ' Beams that continue in a straight line (codirectional within 0.1) form
                        ' no corner to cut.
                        If DrawGridsFromEtabs.IsCodirectionalTo(other.Curve, mb.Curve, 0.1) Then Continue For
                        If Not s3ds.ContainsValue(other) Then Continue For
                        Dim sld2 As Solid3d = s3ds.FirstOrDefault(Function(x) x.Value Is other).Key
                        Dim pt0 As Point3d = Coords.Near(ptA, mb.Curve.StartPoint, mb.Curve.EndPoint)
                        Dim pt As Point3d = Coords.Far(pt0, mb.Curve.StartPoint, mb.Curve.EndPoint)
                        ' Polar with a negative distance goes away from the far end. For B = 300,
                        ' the stub runs from 600 beyond the near end back to that end.
                        Dim rotDim00 As Autodesk.AutoCAD.DatabaseServices.Line = New Autodesk.AutoCAD.DatabaseServices.Line(pt0.Polar(pt, -2 * mb.B), pt0)
                        Dim sect As Region = GetSection(mb, rotDim00)
                        If sect IsNot Nothing Then
                            Dim sldCut As Solid3d = NewSolid3d(rotDim00, mb, sect, tr, btr, color)
                            If sldCut IsNot Nothing Then
                                pt0 = Coords.Near(ptA, other.Curve.StartPoint, other.Curve.EndPoint)
                                pt = Coords.Far(pt0, other.Curve.StartPoint, other.Curve.EndPoint)
                                Dim rotDim As Autodesk.AutoCAD.DatabaseServices.Line = New Autodesk.AutoCAD.DatabaseServices.Line(pt0.Polar(pt, -2 * other.B), pt0)
                                Dim region02 As Region = GetSection(other, rotDim)
                                ' The stub is tagged with mb's data even for the other beam. When
                                ' the other beam has no section, a copy of mb's section is used,
                                ' since NewSolid3d moves the region it receives.
                                Dim sld02 As Solid3d = If(region02 IsNot Nothing, NewSolid3d(rotDim, mb, region02, tr, btr, color), NewSolid3d(rotDim, mb, sect.Clone, tr, btr, color))


                                If sld02 IsNot Nothing Then
                                    ' Each beam is unioned with its stub and the two results are
                                    ' intersected, giving the overlapping corner block. That block
                                    ' is kept as its own solid and cut out of both beam solids.
                                    Dim sldA As Solid3d = sld.Clone
                                    sldA.BooleanOperation(BooleanOperationType.BoolUnite, sldCut)
                                    Dim sldB As Solid3d = sld2.Clone
                                    sldB.BooleanOperation(BooleanOperationType.BoolUnite, sld02)
                                    Dim sldC As Solid3d = sldA.Clone
                                    sldC.BooleanOperation(BooleanOperationType.BoolIntersect, sldB.Clone)
                                    sldC.ColorIndex = color
                                    intersections_top.Add(sldC)
                                    sld.BooleanOperation(BooleanOperationType.BoolSubtract, sldC.Clone)
                                    sld2.BooleanOperation(BooleanOperationType.BoolSubtract, sldC.Clone)
                                End If
                            End If
                        End If
                    End If
                Next

            Next
            If ptList4IntersectAll.Count > 0 Then center = ptList4IntersectAll(0)
            Dim sld3d_center As Solid3d = Nothing
            ' When the outline prism has real volume, every beam solid is cut back to the part
            ' inside it.
            If sld3To IsNot Nothing AndAlso sld3To.MassProperties.Volume > 1 Then
                For Each sl As Solid3d In s3ds.Keys
                    sl.BooleanOperation(BooleanOperationType.BoolIntersect, sld3To.Clone)
                Next
            End If
            ' TrimByXY subtracts the crossings between beams and adds the crossing pieces
            ' alongside the corner blocks.
            ListExtensions.Add(intersections_top, TrimByXY(s3ds, sld3d_center))
            If draw Then intersections_top.ToDatabase(tr, btr, -1)
            ' Without draw, disposing the uncommitted transaction aborts it, which also removes
            ' the solids NewSolid3d appended.
            If draw Then tr.Commit() Else tr.Dispose()
        End Using
        ' After the beams, the largest region formed by the traces is turned into a closed curve
        ' and passed to MBSve3D to build the slab. This happens only when the traces form more
        ' than one region.
        Dim col As DBObjectCollection = Region.CreateFromCurves(Traces.ToCollection)
        Dim regionList = col.ToList.ToList(Of Region)(Nothing)
        If regionList.Count > 1 Then
            regionList1 = regionList.OrderBy(Function(x) x.Area).ToList
            Dim reg As Region = regionList1.LastOrDefault
            If reg.Area > 10 Then
                Dim cc As DBObjectCollection = reg.Explode.TryCombine(False, 0.01)
                If cc.Count > 0 Then
                    Dim cv As Curve = cc.OfType(Of Curve).OrderBy(Function(x) -x.Area).FirstOrDefault(Function(x) x.Area > 1)
                    If cv IsNot Nothing Then

                        Dim mbs As Plan = MBSve3D.GetPlan(EDs.ED(), cv)
                        If mbs IsNot Nothing Then
                            MBSve3D.DrawMBS3d(mbs, beamInfors, True)
                        End If
                    End If

                End If
            End If
        End If
        ' The returned list is the one created at the start; the solids reach callers through s3ds
        ' and intersections_top.
        Return result
    End Function

    ''' <summary>
    ''' Intersects beams that meet end to end and unites those overlaps into intersectAll. That
    ''' union is subtracted from every beam and returned as separate pieces plus the union itself.
    ''' </summary>
    Public Function TrimByXY(s3ds As Dictionary(Of Solid3d, BeamInfor), ByRef intersectAll As Solid3d) As List(Of Solid3d)
        Dim result As List(Of Solid3d) = New List(Of Solid3d)
        ' A beam counts as running along Y when its end X values agree within 10, e.g. (0,0) to
        ' (5,3000).
        Dim s1 = s3ds.Where(Function(x) Maths.Eq(x.Value.P01.X, x.Value.P02.X, 10)).ToList
        Dim s2 = s3ds.Except(s1).ToList
        Dim color As Integer = If(Tao3DWPF.Instance?.Mau3D_DAMSAN?.ColorIndex, 163S)
        Dim Center_del0 As List(Of Point3d) = New List(Of Point3d)
        For Each s3 In s1

            ' Partners are beams with any endpoint within 10 of either endpoint of this beam.
            Dim s2i = s2.Where(Function(x) x.Value.P01.Dist2d(s3.Value.P01) < 10 OrElse x.Value.P02.Dist2d(s3.Value.P01) < 10 OrElse x.Value.P01.Dist2d(s3.Value.P02) < 10 OrElse x.Value.P02.Dist2d(s3.Value.P02) < 10)
            Center_del0.Add(s3.Value.P01)
            Center_del0.Add(s3.Value.P02)
            For Each s2j In s2i
                Dim s = DirectCast(s3.Key.Clone, Solid3d)
                s.BooleanOperation(BooleanOperationType.BoolIntersect, s2j.Key.Clone)
                ' Overlaps of volume 1 or less are treated as no contact.
                If s Is Nothing OrElse s.MassProperties.Volume <= 1 Then Continue For
                s.ColorIndex = color
                If intersectAll Is Nothing Then
                    intersectAll = s
                Else
                    intersectAll.BooleanOperation(BooleanOperationType.BoolUnite, s)
                End If
            Next
        Next
        ' Second pass: beams that are neither along Y nor along X (Y within 1) are paired with the
        ' beams along X.
        Dim s4 = s3ds.Where(Function(x) Maths.Eq(x.Value.P01.Y, x.Value.P02.Y, 1)).ToList
        s1 = s2.Except(s4).ToList
        s2 = s4

        For Each s3 In s1
            Dim s2i = s2.Where(Function(x) x.Value.P01.Dist2d(s3.Value.P01) < 10 OrElse x.Value.P02.Dist2d(s3.Value.P01) < 10 OrElse x.Value.P01.Dist2d(s3.Value.P02) < 10 OrElse x.Value.P02.Dist2d(s3.Value.P02) < 10)
            Center_del0.Add(s3.Value.P01)
            Center_del0.Add(s3.Value.P02)
            For Each s2j In s2i
                Dim s = DirectCast(s3.Key.Clone, Solid3d)
                s.BooleanOperation(BooleanOperationType.BoolIntersect, s2j.Key.Clone)
                If s Is Nothing OrElse s.MassProperties.Volume <= 1 Then Continue For
                s.ColorIndex = color
                If intersectAll Is Nothing Then
                    intersectAll = s
                Else
                    intersectAll.BooleanOperation(BooleanOperationType.BoolUnite, s)
                End If
            Next
        Next

        ' intersectAll is passed ByRef, so a caller's starting solid is included in what gets
        ' subtracted.
        If intersectAll IsNot Nothing AndAlso intersectAll.MassProperties.Volume > 1 Then
            For Each sK In s3ds
                sK.Key.BooleanOperation(BooleanOperationType.BoolSubtract, intersectAll.Clone)
                sK.Key.CleanBody()
            Next
        End If
        If intersectAll IsNot Nothing AndAlso intersectAll.MassProperties.Volume > 1 Then
            intersectAll.CleanBody()
            ' Each separate lump is tagged with the same xdata name as the beams but a null
            ' ObjectId.
            For Each item As Solid3d In intersectAll.SeparateBody

                item.CleanBody()
                item.AddXdata("MIVELIA.MBD.BeamInfor.3DSOLID", ObjectId.Null)
                result.Add(item)
            Next
            ' The united solid is added as well as its lumps.
            result.Add(intersectAll)
        End If
        Return result
    End Function


    ''' <summary>
    ''' Returns a plane at the curve's midpoint whose normal is the horizontal perpendicular facing
    ''' the centroid. For a curve from (0,0) to (10,0) and centroid (5,20), (5,1) is closer than
    ''' (5,-1), so the normal is (0,1).
    ''' </summary>
    Public Function GetPerpencularVectorAtPoint(cv As Curve, centroid As Point3d, Optional tooutside As Boolean = True) As Plane

        Dim pt02 As Point3d = cv.MidPoint
        Dim ptc As Point3d = cv.StartPoint
        Dim vec As Vector3d = ptc.GetVectorTo(cv.EndPoint)
        vec = vec.RotateBy(Math.PI / 2, Vector3d.ZAxis)
        Dim nor As Vector3d = vec.GetNormal()
        If centroid.Dist2d(pt02 + nor) < centroid.Dist2d(pt02 - nor) Then
            Dim ln As Line = New Line(pt02, pt02 + nor * 100)
            ' A 100-unit line along the chosen normal is added to the drawing as a marker.
            ln.ToDatabase(Nothing, Nothing, -1)
            Return New Plane(pt02, nor)
        Else
            Dim ln As Line = New Line(pt02, pt02 - nor * 100)
            ln.ToDatabase(Nothing, Nothing, -1)
            Return New Plane(pt02, -nor)
        End If
    End Function

    ''' <summary>
    ''' Sweeps rg along ln and stores the solid with layer, xdata, quantities and colour. It then
    ''' moves the solid so its top face's centroid sits at the line's midpoint. Returns Nothing when
    ''' rg is Nothing or any step throws.
    ''' </summary>
    Public Function NewSolid3d(ln As Autodesk.AutoCAD.DatabaseServices.Line, mb As BeamInfor, rg As Region, tr As Transaction, btr As BlockTableRecord, Optional color As Integer = 2) As Solid3d
        Dim sld As Solid3d = Nothing
        If rg Is Nothing Then Return sld
        Try

            ' The caller's region is moved in place to the line start before sweeping.
            rg.TransformBy(Matrix3d.Displacement(create3D.Center3d(rg).GetVectorTo(ln.StartPoint)))
            sld = New Solid3d
            sld.CreateSweptSolid(rg, ln, New SweepOptions)
            sld.TransformBy(Matrix3d.Displacement(sld.MassProperties.Centroid.GetVectorTo(ln.MidPoint)))
            If sld IsNot Nothing Then
                Tbls.SetLayer(sld, mdl_setup_sxcad.LA_BT())
                sld.AddXdata("MIVELIA.MBD.BeamInfor.3DSOLID", mb.ObjectId, ln.StartPoint, ln.EndPoint)
                SaveQtoXdata3D.WriteQto_Beam(sld, mb, ln.Length)
                sld.ColorIndex = color
                sld.ToDatabase(tr, btr)
                ' Exploding the solid yields its faces as regions; the highest one is the top
                ' face. Aligning its centroid with the line midpoint puts the beam's top at the
                ' line's elevation.
                Dim regions1 As List(Of Region) = sld.Explode.OfType(Of Region).OrderBy(Function(x) x.Center3d.Z).ToList
                Dim topRegion As Region = regions1.LastOrDefault
                Dim pt As Point3d = topRegion.Centroid3d
                sld.TransformBy(Matrix3d.Displacement(pt.GetVectorTo(ln.MidPoint)))
            End If


            Return sld
        Catch ex As Exception
            ' On failure the region (colour 3) and line (colour 5) are added to the drawing so the
            ' failed beam can be located.
            rg.ToDatabase(tr, btr, 3)
            ln.ToDatabase(tr, btr, 5)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Sweeps the largest region formed by the traces into a vertical prism, but only when every
    ''' trace's start, end and midpoint lies on or inside that region's outline. Returns Nothing
    ''' otherwise or on any exception.
    ''' </summary>
    Private Function TryGetOutside(traces As List(Of Curve), ByRef pt As Point3d, Hd As Double, H1 As Double, H2 As Double, top As Boolean) As Solid3d
        Try

            Dim R1 As Region = Nothing
            Dim regionList As List(Of Region) = Region.CreateFromCurves(traces.ToCollection).ToList.ToList(Of Region)(Nothing)
            ' A single region is not enough; at least two must form.
            If regionList.Count > 1 Then
                Dim regionList1 As List(Of Region) = regionList.OrderBy(Function(x) x.Area).ToList
                R1 = regionList1.LastOrDefault
                Dim _col As DBObjectCollection = R1.Explode.TryCombine(False, 0.01)
                If _col.Count = 0 Then Return Nothing
                pt = R1.Centroid
                If _col.Count > 0 Then
                    Dim cv As Curve = TryCast(_col(0), Curve)
                    Dim vertices As Point3dCollection = Curves.Coordinates(cv)
                    ' A point farther than 1 from the outline that is also outside its vertex
                    ' polygon rejects the whole outline.
                    If traces.Any(Function(x) (TimGiaoCat.MinDist(x.StartPoint, cv, False) > 1 AndAlso Not Coords.Inside(x.StartPoint, vertices)) OrElse (TimGiaoCat.MinDist(x.EndPoint, cv, False) > 1 AndAlso Not Coords.Inside(x.EndPoint, vertices)) OrElse (TimGiaoCat.MinDist(x.MidPoint, cv, False) > 1 AndAlso Not Coords.Inside(x.MidPoint, vertices))) Then
                        Return Nothing
                    End If
                    ' Example with Hd = 700, H1 = 100, H2 = 50: top gives a path from the centroid
                    ' down 550. Otherwise the path runs from -550 to -700.
                    Dim pline As Line = If(top, New Line(pt, pt.Move(0, 0, -(Hd - H1 - H2))), New Line(pt.Move(0, 0, -(Hd - H1 - H2)), pt.Move(0, 0, -(Hd))))
                    Dim sld As Solid3d = New Solid3d
                    sld.CreateSweptSolid(R1, pline, New SweepOptions)
                    Dim regions1 As List(Of Region) = sld.Explode.OfType(Of Region).OrderBy(Function(x) x.Centroid3d.Z).ToList

                    Dim topRegion As Region = regions1.LastOrDefault
                    Dim pt01 As Point3d = topRegion.Centroid3d
                    ' Moves the prism so its top face centroid sits at the path start.
                    sld.TransformBy(Matrix3d.Displacement(pt01.GetVectorTo(pline.StartPoint)))
                    Return sld
                End If

            End If
        Catch

        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Builds the beam's cross-section as a rectangle, B wide and H deep below its top edge. With
    ''' Dx = 0 and B = 300 it spans x from -300 to 0; with Dx = 150 it spans -150 to 150.
    ''' </summary>
    Public Function GetSection(mb As BeamInfor, Optional ln As Line = Nothing) As Region

        Dim pts As List(Of Point3d) = New List(Of Point3d)
        pts.Add(New Point3d(Maths.CDouble(mb.Dx, 0), 0, 0))
        pts.Add(New Point3d(Maths.CDouble(mb.Dx, 0), -mb.H, 0))
        pts.Add(New Point3d(-(mb.B - Maths.CDouble(mb.Dx, 0)), -mb.H, 0))
        pts.Add(New Point3d(-(mb.B - Maths.CDouble(mb.Dx, 0)), 0, 0))
        If ln Is Nothing Then ln = New Autodesk.AutoCAD.DatabaseServices.Line(mb.Curve.StartPoint, mb.Curve.EndPoint)
        Dim pl As Polyline = Curves.FromVertexs(pts.ToArray())
        pl.Closed = True
        ' Facing the normal along the line's end-to-start direction stands the rectangle across
        ' the beam axis, ready for sweeping along that line.
        pl.Normal = ln.EndPoint.GetVectorTo(ln.StartPoint).GetNormal
        Dim _col As DBObjectCollection = Region.CreateFromCurves(pl.Explode())

        If _col IsNot Nothing AndAlso _col.Count > 0 Then
            Dim regions As IEnumerable(Of Region) = _col.OfType(Of Region)
            ' If several regions form, the largest by area is returned.
            Return regions.OrderBy(Function(x) -x.Area).FirstOrDefault
        End If
        Return Nothing
    End Function

End Module
End Namespace
