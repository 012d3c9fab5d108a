' Lays out steel bars over a plan and inserts them as blocks. Each centre line gets a short bar
' laid across it, running between two middle lines, and longer bars are then extended to the plan
' edges. InsertAutoAtXMBMT runs three passes: centre lines in the chosen direction, then those in
' the other direction, then the rest. Each pass asks GetLeftRightMiddleLines or its _cu variant
' for the bar's two ends, searching the chords made by DrawMiddleLines, and the ExtendTo family
' stretches bars to edges, boundaries or holes. The first pass fills listCuts, which anchors the
' later passes, and drawnRegions, which keeps later bar ends out of areas already covered.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Microsoft.Office.Interop
Imports Group = Autodesk.AutoCAD.DatabaseServices.Group
Imports AcadLib


Imports sxcad.MyCommands
Imports System.Linq
Imports sxcad.Maths
Imports sxcad.Curves

Namespace Mat_Bang_Dam
Module ThepMienTren

    ''' <summary>
    ''' Places two kinds of steel: short "THEP-LOAI 2" bars (DMT/tbMMT settings) across each centre
    ''' line, and "THEP-LOAI 1" bars (DTCT/tbMMCT settings) laid along those short bars and extended
    ''' onto the plan edges. byX chooses which centre lines form the first pass, and Xname is passed
    ''' to every insertion.
    ''' </summary>
    Public Sub InsertAutoAtXMBMT(plan As Plan, centerlines As List(Of Curve), byX As Boolean, xlist As List(Of Double), ylist As List(Of Double), Xname As String)
        Dim _byX = byX
        Dim v0 = If(_byX, Vector3d.XAxis, Vector3d.YAxis)
        ' The ratio typed in KCMD falls back to 4 when it is empty or near zero, then becomes
        ' 0.5/value. With 4 this gives 0.125, so the helpers later reach 2*0.125 = 0.25 of a
        ' middle line's length from its end.
        Dim kcmd = Maths.ToDouble(MyCommands.thepmien.KCMD.Text, 4)
        If kcmd < 0.001 Then
            kcmd = 4.0
        End If
        kcmd = 0.5 / kcmd
        Dim pCommand As New List(Of Point3d)
        Dim xyList = If(_byX, ylist, xlist)
        Dim drawnXlns As List(Of Curve)
        ' Middle lines are built once and shared by every helper call below. The helpers translate
        ' some of these curves in place, so a later search may find a line already moved to pass
        ' through an earlier bar's midpoint.
        Dim middlelines = DrawMiddleLines(plan)
        EDs.Princ("plan.Holes=" & plan.Holes.Count, "")
        ' Checked uses GetLeftRightMiddleLines, which caps the reach by a crossing middle line.
        ' Unchecked uses the _cu variant, which takes only the chosen middle line's own length.
        Dim IsEdgeBoundariesByRegion = CType(MyCommands.thepmien.cLcanhNgan.IsChecked, Boolean)
        If plan.EdgeBoundaries Is Nothing OrElse plan.EdgeBoundaries.Count = 0 Then
            plan.GenerateEdgeBoundaries()
        End If

        ' Holds the two offset copies of each first-pass centre line; the second and third passes
        ' use them as anchors to locate their own bars.
        Dim listCuts As New List(Of Curve)
        Dim drawnXlnsCut As New List(Of Curve)
        ' Closed quads drawn around each first-pass bar; every helper call rejects a bar end that
        ' would fall inside one of them.
        Dim drawnRegions As New List(Of Curve)
        ' Short bars with their half-widths, later turned into long THEP-LOAI 1 bars; the list is
        ' emptied again before the second pass.
        Dim steelRects As New List(Of SteelRectangle)
        Dim isNoLeftMiddleLine As Boolean = False

        ' Tolerance in drawing units for treating a centre line as horizontal or vertical.
        Dim mDmT = 5.0

        'draw by center lines
        drawnXlns = centerlines.Where(Function(x) If(Not _byX, Maths.Eq(x.StartPoint.X, x.EndPoint.X, mDmT), Maths.Eq(x.StartPoint.Y, x.EndPoint.Y, mDmT))).ToList
        ' With byX set, the first pass takes horizontal centre lines (start and end Y within 5);
        ' otherwise it takes vertical ones (X within 5).
        EDs.Princ($"{vbLf}InsertAutoAtXMBMT: Find at drawnXlns={drawnXlns.Count}", "")
        For Each lx In drawnXlns
            Dim pmid = Curves.MidPoint(lx)
            Dim pupright = Point3d.Origin
            Dim pbotleft = Point3d.Origin
            Dim l0 = lx.StartPoint
            Dim l1 = lx.EndPoint
            Dim isFound As Boolean
            If IsEdgeBoundariesByRegion Then
                ' The probe direction is the centre line turned 90 degrees, so only middle lines
                ' crossing the centre line can supply the bar's ends.
                isFound = GetLeftRightMiddleLines(pmid, middlelines, drawnRegions, pupright, pbotleft, _byX, kcmd, l0.GetVectorTo(l1).RotateBy(Math.PI / 2, Vector3d.ZAxis))
            Else
                isFound = GetLeftRightMiddleLines_cu(pmid, middlelines, drawnRegions, pupright, pbotleft, _byX, kcmd, l0.GetVectorTo(l1).RotateBy(Math.PI / 2, Vector3d.ZAxis))
            End If
            If isFound Then
                ' The bar runs from the up/right end to the bottom/left end; either end stays at
                ' the centre line's midpoint when the helper rejected that side.
                Dim lx_notHasHole = New Line(pupright, pbotleft)
                ' A length of 400 (within 0.1) on the bar or the centre line only triggers extra
                ' trace output; the layout is unchanged.
                Dim isTestHole = Maths.Eq(lx_notHasHole.Length, 400, 0.1) Or Maths.Eq(Curves.Length(lx), 400, 0.1)
                If Maths.Eq(lx_notHasHole.Length, 400, 0.1) Or Maths.Eq(Curves.Length(lx), 400, 0.1) Then
                    EDs.Princ($"{vbLf}lx={lx_notHasHole.Length} at ln.len={Curves.Length(lx)}{vbLf} {EDs.ToXY(lx_notHasHole)}{vbLf} pmid={EDs.ToXY(pmid, pupright, pbotleft)}", "")
                End If
                ' A bar whose midpoint lies inside any hole is dropped entirely, leaving no
                ' region, cut or steel for this centre line.
                If Not plan.Holes.Any(Function(x) Coords.Inside(Curves.MidPoint(lx_notHasHole), Curves.Coordinates(x))) Then
                    If isTestHole Then EDs.Princ(" not hole and added", "")
                    lx_notHasHole.ColorIndex = 1 'mới vẽ cần nối là màu đỏ
                    drawnXlnsCut.Add(lx_notHasHole)
                    ' The stored half-width and both block widths are half the centre line's
                    ' length, e.g. 3000 for a 6000 centre line.
                    steelRects.Add(New SteelRectangle(lx_notHasHole, 0.5 * Curves.Length(lx), -1))
                    ' The clone, not the bar just recorded, is stretched up to 300 onto Boundary50
                    ' (falling back to holes) and inserted as a short bar.
                    lx_notHasHole = TryCast(lx_notHasHole.Clone, Line)
                    ExtendToBoundaries50(lx_notHasHole, plan, 300, Intersect.ExtendThis)
                    InsertSteelBlocks.InsertSteel(lx_notHasHole, Xname, MyCommands.thepmien.DMT.Text, MyCommands.thepmien.tbMMT.Text, 0.5 * Curves.Length(lx), 0.5 * Curves.Length(lx), "THEP-LOAI 2", False, -0.25)
                    Dim ln01 = TryCast(lx.Clone, Curve)
                    Dim plist As New Point3dCollection
                    ' Copies the centre line and slides it sideways until it passes through the
                    ' extended bar's start; together with the copy made at the other end below,
                    ' the two copies bound the strip this bar covers.
                    ln01.TransformBy(Matrix3d.Displacement(lx.GetClosestPointTo(lx_notHasHole.StartPoint, True).GetVectorTo(lx_notHasHole.StartPoint)))
                    ' A copy whose start, middle and end all lie within 100 of Boundary50 runs
                    ' along the slab boundary. It is highlighted in colour 30 and not kept as a
                    ' cut anchor.
                    If Maths.Eq(TimGiaoCat.MinDist(ln01.StartPoint, plan.Boundary50, False), 0, 100) And Maths.Eq(TimGiaoCat.MinDist(Curves.MidPoint(ln01), plan.Boundary50, False), 0, 100) And Maths.Eq(TimGiaoCat.MinDist(ln01.EndPoint, plan.Boundary50, False), 0, 100) Then
                        ln01.ColorIndex = 30
                        MarkupExtensions.Markup(ListExtensions.ConvertToList(ln01), TransientDrawingMode.Main, MarkupHow.Highlight, ClearWhen.AnyCommand)
                    Else
                        listCuts.Add(ln01)
                    End If
                    ' Adding the first copy's points, then the second copy's points reversed,
                    ' makes the outline go round the strip instead of crossing itself.
                    Point3dExtensions.Add(plist, Curves.Coordinates(ln01))
                    ln01 = TryCast(lx.Clone, Curve)
                    ln01.TransformBy(Matrix3d.Displacement(lx.GetClosestPointTo(lx_notHasHole.EndPoint, True).GetVectorTo(lx_notHasHole.EndPoint)))
                    If Maths.Eq(TimGiaoCat.MinDist(ln01.StartPoint, plan.Boundary50, False), 0, 100) And Maths.Eq(TimGiaoCat.MinDist(Curves.MidPoint(ln01), plan.Boundary50, False), 0, 100) And Maths.Eq(TimGiaoCat.MinDist(ln01.EndPoint, plan.Boundary50, False), 0, 100) Then
                        ln01.ColorIndex = 30
                        MarkupExtensions.Markup(ListExtensions.ConvertToList(ln01), TransientDrawingMode.Main, MarkupHow.Highlight, ClearWhen.AnyCommand)
                    Else
                        listCuts.Add(ln01)
                    End If
                    Point3dExtensions.Add(plist, Point3dExtensions.Reverse(Curves.Coordinates(ln01)))
                    ' Two straight copies give four points, forming a closed quad that later
                    ' helper calls avoid.
                    If plist.Count > 3 Then
                        Dim region As Polyline = Curves.FromVertexs(Point3dExtensions.ToArray(plist))
                        region.Closed = True
                        region.ColorIndex = 151
                        drawnRegions.Add(region)
                    End If
                End If
            Else
                ' Marks that some centre line found no crossing middle line, so all middle lines
                ' are highlighted after the pass for inspection.
                isNoLeftMiddleLine = True
                EDs.Princ("drawnYlns: not Found at ln=" & EDs.ToXY(lx), "")
            End If
        Next

        If isNoLeftMiddleLine Then
            MarkupExtensions.Markup(middlelines, TransientDrawingMode.Main, MarkupHow.Highlight, ClearWhen.AnyCommand)

        End If
        MarkupExtensions.Markup(listCuts, TransientDrawingMode.Main, MarkupHow.Highlight, ClearWhen.AnyCommand)
        If plan.EdgeBoundaries.Count = 0 Then
            plan.GenerateEdgeBoundaries()
        End If
        ' Second pass: centre lines left over from the first pass with the opposite orientation,
        ' i.e. the vertical ones when byX is set.
        Dim drawnYlns = centerlines.Except(drawnXlns).Where(Function(x) If(_byX, Maths.Eq(x.StartPoint.X, x.EndPoint.X, mDmT), Maths.Eq(x.StartPoint.Y, x.EndPoint.Y, mDmT))).ToList
        EDs.Princ($"{vbLf}InsertAutoAtXMBMT: Find at drawnYlns={drawnYlns.Count}", "")

        Dim isDrawEachSteel As Boolean = True
        If isDrawEachSteel Then
            ' Each recorded first-pass bar is stretched up to 500 onto the plan edges, where both
            ' extended lines meet, and inserted as a long bar using that bar's own half-widths.
            For Each sr In steelRects
                Dim ln = sr.Curve
                Dim l0 = Curves.Length(ln)
                ExtendToEdges(ln, plan, 500, Intersect.OnBothOperands)
                EDs.Princ($"{vbLf}ln={Curves.Length(ln)}/l0={l0} at  cs.Left={sr.Left} cs.Right={sr.Right}{EDs.ToXY(ln)}", "")
                InsertSteelBlocks.InsertSteel(ln, Xname, MyCommands.thepmien.DTCT.Text, MyCommands.thepmien.tbMMCT.Text, sr.Left, sr.Right, "THEP-LOAI 1", True, -0.25)
            Next
        Else
            For Each cs In steelRects.GroupBy(Function(x) Math.Round(x.Left + x.Right, 1))
                For Each ln As Curve In Curves.TryCombine(DBObjectCollections.ToCollection(cs.Select(Function(x) x.Curve)), False, 0.01)
                    Dim l0 = Curves.Length(ln)
                    ExtendToEdges(ln, plan, 500, Intersect.OnBothOperands)
                    EDs.Princ($"{vbCr}ln={Curves.Length(ln)}/l0={l0} at {EDs.ToXY(ln)} cs.Key={cs.Key}", "")
                    InsertSteelBlocks.InsertSteel(ln, Xname, MyCommands.thepmien.DTCT.Text, MyCommands.thepmien.tbMMCT.Text, 0.5 * cs.Key, 0.5 * cs.Key, "THEP-LOAI 1", True, -0.25)
                Next
            Next
        End If

        'draw for left lines
        steelRects = New List(Of SteelRectangle)
        Dim nears As List(Of Curve)
        ' Each second-pass bar sits halfway between two perpendicular cuts. The nearest cut gives
        ' pinter, and its mirror through the centre line's midpoint gives p1, unless another cut
        ' is found on the far side.
        For Each lx_nolimit In drawnYlns
            ' Only cuts at right angles to this centre line (tolerance 0.1) qualify, nearest first
            ' by distance to its midpoint.
            nears = listCuts _
                    .Where(Function(x) x.StartPoint.GetVectorTo(x.EndPoint).IsPerpendicularTo(lx_nolimit.StartPoint.GetVectorTo(lx_nolimit.EndPoint), New Tolerance(0.1, 1))) _
                    .OrderBy(Function(x) TimGiaoCat.MinDist(x, Curves.MidPoint(lx_nolimit), False)) _
                    .ToList
            ' At least two such cuts are needed; with one or none the line is only reported.
            If nears.Count > 1 Then
                Dim ln = nears.FirstOrDefault()
                Dim ps = TimGiaoCat.IntersectWith(ln, lx_nolimit, Intersect.ExtendThis)
                If ps.Count > 0 Then
                    Dim pinter = ps(0)
                    ' This mirrors the point through the midpoint: for a centre line from (0,0) to
                    ' (0,6000) and a cut hitting it at (0,1000), p1 becomes (0,5000).
                    Dim p1 = pinter.TransformBy(Matrix3d.Mirroring(Curves.MidPoint(lx_nolimit)))
                    ' If no cut passes within 10 of the mirrored point, p1 moves to the nearest
                    ' cut lying beyond the midpoint as seen from ln. In the example, a cut at
                    ' y=4500 would make p1 (0,4500).
                    If Not nears.Any(Function(x) Maths.Eq(TimGiaoCat.MinDist(x, p1, True), 0, 10)) Then
                        Dim ln_Nextends = nears.Where(Function(x) TimGiaoCat.MinDist(x.StartPoint, ln, True) > TimGiaoCat.MinDist(Curves.MidPoint(lx_nolimit), ln, True)).OrderBy(Function(x) TimGiaoCat.MinDist(x.StartPoint, ln, True)).FirstOrDefault()

                        If ln_Nextends IsNot Nothing Then
                            Dim ln_p1_interx = TimGiaoCat.IntersectWith(ln_Nextends, lx_nolimit, Intersect.ExtendBoth)
                            If ln_p1_interx.Count > 0 Then
                                p1 = Point3dExtensions.Near(Curves.MidPoint(lx_nolimit), ln_p1_interx)
                            End If
                        End If
                    End If
                    ' Spans of 100 or less are skipped. The bar goes at the span's midpoint with
                    ' half-width half the span, e.g. 3500/2 = 1750 for the 1000 to 4500 case.
                    If Point3dExtensions.Dist2d(pinter, p1) > 100 Then
                        Dim pmid = Point3dExtensions.MidPointTo(pinter, p1, 0.5)
                        Dim pupright = Point3d.Origin
                        Dim pbotleft = Point3d.Origin
                        Dim isFound As Boolean
                        If IsEdgeBoundariesByRegion Then
                            ' Not _byX flips the up/down test because these centre lines run the
                            ' other way.
                            isFound = GetLeftRightMiddleLines(pmid, middlelines, drawnRegions, pupright, pbotleft, Not _byX, kcmd, pinter.GetVectorTo(p1).RotateBy(Math.PI / 2, Vector3d.ZAxis))
                        Else
                            isFound = GetLeftRightMiddleLines_cu(pmid, middlelines, drawnRegions, pupright, pbotleft, Not _byX, kcmd, pinter.GetVectorTo(p1).RotateBy(Math.PI / 2, Vector3d.ZAxis))
                        End If
                        If isFound Then
                            ' Built from bottom/left to up/right, the reverse order of the first
                            ' pass.
                            Dim lx_notHasHole = New Line(pbotleft, pupright)
                            If Not plan.Holes.Any(Function(x) Coords.Inside(Curves.MidPoint(lx_notHasHole), Curves.Coordinates(x))) Then
                                lx_notHasHole.ColorIndex = 2
                                drawnXlnsCut.Add(lx_notHasHole)
                                ' These bars add no region or cut, so they do not affect placement
                                ' for the remaining centre lines.
                                steelRects.Add(New SteelRectangle(lx_notHasHole, 0.5 * Point3dExtensions.Dist2d(pinter, p1), -1))
                                lx_notHasHole = TryCast(lx_notHasHole.Clone, Line)
                                ExtendToBoundaries50(lx_notHasHole, plan, 500, Intersect.ExtendThis)
                                InsertSteelBlocks.InsertSteel(lx_notHasHole, Xname, MyCommands.thepmien.DMT.Text, MyCommands.thepmien.tbMMT.Text, 0.5 * Point3dExtensions.Dist2d(pinter, p1), 0.5 * Point3dExtensions.Dist2d(pinter, p1), "THEP-LOAI 2", False, -0.25)
                            End If
                        Else
                            EDs.Princ($"drawnYlns: Error not found line p1/p2={EDs.ToXY(pinter, p1)} ps at {EDs.ToXY(lx_nolimit)}", "")
                        End If
                    Else
                        EDs.Princ($"drawnYlns: Error len < 100 p1/p2={EDs.ToXY(pinter, p1)} ps at {EDs.ToXY(lx_nolimit)}", "")
                    End If
                Else
                    EDs.Princ($"drawnYlns: Found {EDs.ToXY(ps)} ps at {EDs.ToXY(lx_nolimit)}", "")
                End If
            Else
                EDs.Princ($"drawnYlns: Found {nears.Count} nearleftspaces at {EDs.ToXY(lx_nolimit)}", "")
            End If
        Next

        ' Third pass: centre lines that are neither horizontal nor vertical within the 5 unit
        ' tolerance.
        Dim leftdrawn = centerlines.Except(drawnXlns).Except(drawnYlns).ToList
        EDs.Princ($"{vbLf}InsertAutoAtXMBMT: Find at leftdrawn={leftdrawn.Count}", "")

        For Each lx In leftdrawn
            EDs.Princ($"Left c: {EDs.ToXY(lx)}", "")

            ' Here all cuts count, whatever their angle, nearest first. With no cuts at all, the
            ' centre line's own ends define the span.
            nears = listCuts.OrderBy(Function(x) TimGiaoCat.MinDist(x, Curves.MidPoint(lx), False)).ToList()
            Dim p0 = lx.StartPoint
            Dim p1 = lx.EndPoint
            If nears.Count > 0 Then
                ' A cut that actually crosses the centre line is preferred over the merely nearest
                ' one. Its hit (extending the cut) and that hit mirrored through the midpoint
                ' become the span ends.
                Dim ln As Curve = If(nears.Any(Function(x) Curves.IntersectP(x, lx, Intersect.OnBothOperands)), nears.FirstOrDefault(Function(x) Curves.IntersectP(x, lx, Intersect.OnBothOperands)), nears.FirstOrDefault)
                Dim ps = TimGiaoCat.IntersectWith(ln, lx, Intersect.ExtendThis)
                If ps.Count > 0 Then
                    p0 = ps(0)
                    p1 = p0.TransformBy(Matrix3d.Mirroring(Curves.MidPoint(lx)))
                End If

            End If
            ' As in the second pass, spans of 100 or less get no bar.
            If Point3dExtensions.Dist2d(p0, p1) > 100 Then

                Dim pmid = Point3dExtensions.MidPointTo(p0, p1, 0.5)
                Dim pupright = Point3d.Origin
                Dim pbotleft = Point3d.Origin

                Dim isFound As Boolean
                If IsEdgeBoundariesByRegion Then
                    isFound = GetLeftRightMiddleLines(pmid, middlelines, drawnRegions, pupright, pbotleft, Not _byX, kcmd, p0.GetVectorTo(p1).RotateBy(Math.PI / 2, Vector3d.ZAxis))
                Else
                    isFound = GetLeftRightMiddleLines_cu(pmid, middlelines, drawnRegions, pupright, pbotleft, Not _byX, kcmd, p0.GetVectorTo(p1).RotateBy(Math.PI / 2, Vector3d.ZAxis))
                End If
                If isFound Then
                    Dim lx_notHasHole = New Line(pbotleft, pupright)
                    If Not plan.Holes.Any(Function(x) Coords.Inside(Curves.MidPoint(lx_notHasHole), Curves.Coordinates(x))) Then
                        ' The recorded bar keeps its helper-computed ends; only the clone is
                        ' extended to Boundary50 and inserted.
                        steelRects.Add(New SteelRectangle(lx_notHasHole, 0.5 * Point3dExtensions.Dist2d(p0, p1), -1))
                        lx_notHasHole = TryCast(lx_notHasHole.Clone, Line)
                        ExtendToBoundaries50(lx_notHasHole, plan, 500, Intersect.ExtendThis)
                        EDs.Princ($"   lx={EDs.ToXY(lx_notHasHole)}", "")
                        lx_notHasHole.ColorIndex = 3
                        drawnXlnsCut.Add(lx_notHasHole)
                        InsertSteelBlocks.InsertSteel(lx_notHasHole, Xname, MyCommands.thepmien.DMT.Text, MyCommands.thepmien.tbMMT.Text, 0.5 * Point3dExtensions.Dist2d(p0, p1), 0.5 * Point3dExtensions.Dist2d(p0, p1), "THEP-LOAI 2", True, -0.25)
                    End If
                End If
            End If
        Next

        EDs.Princ($"{vbLf}InsertAutoAtXMBMT: Find at steels={steelRects.Count}", "")
        ' Long bars from the second and third passes are grouped by their summed half-widths,
        ' rounded to 0.1. Groups summing under 3 are skipped, and each group's curves go through
        ' Curves.TryCombine (tolerance 0.01) before extension.
        For Each cs In steelRects.GroupBy(Function(x) Math.Round(x.Left + x.Right, 1))
            If cs.Key < 3 Then
                Continue For
            End If

            For Each ln As Curve In Curves.TryCombine(DBObjectCollections.ToCollection(cs.Select(Function(x) x.Curve)), False, 0.01)
                Dim l0 = Curves.Length(ln)
                ExtendToEdges(ln, plan, 500, Intersect.OnBothOperands)
                EDs.Princ($"ln={Curves.Length(ln)}/l0={l0} at {EDs.ToXY(ln)}", "")
                ' Each side gets half the group key, e.g. two 1750 half-widths give key 3500 and
                ' 1750 per side.
                InsertSteelBlocks.InsertSteel(ln, Xname, MyCommands.thepmien.DTCT.Text, MyCommands.thepmien.tbMMCT.Text, 0.5 * cs.Key, 0.5 * cs.Key, "THEP-LOAI 1", True, -0.25)
            Next
        Next
        MarkupExtensions.Markup(pCommand, 0.01, -1, -1, 1S)
    End Sub

    ''' <summary>
    ''' Finds a bar's two ends around pmid. Among middle lines within 500 running along v0, the
    ''' first whose start is at or above pmid (byX) or right of it is "up", and the first below or
    ''' left is "down". Each end is measured from that line's end nearest pmid toward its far end.
    ''' Both ends default to pmid, and the result is False only when neither side has a middle line.
    ''' </summary>
    Private Function GetLeftRightMiddleLines(pmid As Point3d, DrawMiddleLines As List(Of Curve),
                                 drawnRegions As List(Of Curve),
                                 ByRef pupright As Point3d, ByRef pbotleft As Point3d, byX As Boolean, kcmd As Double, v0 As Vector3d) As Boolean
        Dim middles = DrawMiddleLines.Where(Function(x) TimGiaoCat.MinDist(x, pmid, False) < 500)
        ' A near-zero v0 turns off the direction filter, so any nearby middle line qualifies. With
        ' several candidates, the order of the middle line list decides which is taken.
        Dim middleUp As Curve = If(v0.Length > 0.001, middles.Where(Function(x) x.StartPoint.GetVectorTo(x.EndPoint).IsParallelTo(v0, New Tolerance(0.1, 0.1))), middles).FirstOrDefault(Function(x) If(byX, x.StartPoint.Y >= pmid.Y, x.StartPoint.X >= pmid.X))
        Dim middleDown As Curve = If(v0.Length > 0.001, middles.Where(Function(x) x.StartPoint.GetVectorTo(x.EndPoint).IsParallelTo(v0, New Tolerance(0.1, 0.1))), middles).FirstOrDefault(Function(x) If(byX, x.StartPoint.Y < pmid.Y, x.StartPoint.X < pmid.X))

        ' The chosen curve is an element of the caller's list, so this displacement moves it for
        ' every later call as well.
        If middleUp IsNot Nothing AndAlso TimGiaoCat.MinDist(middleUp, pmid, True) > 0 Then
            middleUp.TransformBy(Matrix3d.Displacement(middleUp.GetClosestPointTo(pmid, True).GetVectorTo(pmid)))
        End If
        If middleDown IsNot Nothing AndAlso TimGiaoCat.MinDist(middleDown, pmid, True) > 0 Then
            middleDown.TransformBy(Matrix3d.Displacement(middleDown.GetClosestPointTo(pmid, True).GetVectorTo(pmid)))
        End If

        pupright = pmid
        pbotleft = pmid
        Dim m0 As Double = 0
        Dim m1 As Double = 0
        If middleUp IsNot Nothing Then
            Dim pmid0 = Curves.MidPoint(middleUp)
            ' The reach is capped by the middle line crossing this one nearest its midpoint,
            ' searched within 2000: m0 is the shorter length, e.g. 5000 and 3000 give 3000.
            Dim middles0 = DrawMiddleLines.Where(Function(x) TimGiaoCat.MinDist(x, pmid0, False) < 2000 AndAlso Not x.StartPoint.GetVectorTo(x.EndPoint).IsParallelTo(v0, New Tolerance(0.1, 0.1)))
            Dim m0_ = If(middles0.Any, Curves.Length(middles0.OrderBy(Function(x) TimGiaoCat.MinDist(x, pmid0, False)).First), Curves.Length(middleUp))
            m0 = Math.Min(Curves.Length(middleUp), m0_)
        End If
        If middleDown IsNot Nothing Then
            Dim pmid1 = Curves.MidPoint(middleDown)
            Dim middles1 = DrawMiddleLines.Where(Function(x) TimGiaoCat.MinDist(x, pmid1, False) < 2000 AndAlso Not x.StartPoint.GetVectorTo(x.EndPoint).IsParallelTo(v0, New Tolerance(0.1, 0.1)))
            Dim m1_ = If(middles1.Any, Curves.Length(middles1.OrderBy(Function(x) TimGiaoCat.MinDist(x, pmid1, False)).First), Curves.Length(middleDown))
            m1 = Math.Min(Curves.Length(middleDown), m1_)
        End If
        ' Without a middle line on either side there is no bar for this point.
        If middleUp Is Nothing AndAlso middleDown Is Nothing Then
            EDs.Princ($"GetLeftRightMiddleLines: Not found line at: pmid={EDs.ToXY(pmid)}", "")
            Return False
        End If


        If middleUp IsNot Nothing AndAlso middleDown IsNot Nothing Then
            ' The distance is 2*kcmd*length passed through SteelInfor.Round with 50; with kcmd
            ' 0.125 and m0 3000 that is 750 before rounding. An end falling inside an already
            ' drawn region is discarded, and that side stays at pmid.
            Dim p1 = Point3dExtensions.Polar(Coords.Near(pmid, middleUp.StartPoint, middleUp.EndPoint), Coords.Far(pmid, middleUp.StartPoint, middleUp.EndPoint), SteelInfor.Round((2 * kcmd * m0), 50))
            If Not drawnRegions.Any(Function(x) Coords.Inside(p1, Curves.Coordinates(x))) Then
                pupright = p1
            End If
            p1 = Point3dExtensions.Polar(Coords.Near(pmid, middleDown.StartPoint, middleDown.EndPoint), Coords.Far(pmid, middleDown.StartPoint, middleDown.EndPoint), SteelInfor.Round((2 * kcmd * m1), 50))
            If Not drawnRegions.Any(Function(x) Coords.Inside(p1, Curves.Coordinates(x))) Then
                pbotleft = p1
            End If
        Else
            ' With one side missing, the bar starts at the found line's end nearest pmid and
            ' reaches along it; the drawn region check is not applied in this case.
            If middleUp Is Nothing Then
                pupright = Coords.Near(pmid, middleDown.StartPoint, middleDown.EndPoint)
                pbotleft = Point3dExtensions.Polar(Coords.Near(pmid, middleDown.StartPoint, middleDown.EndPoint), Coords.Far(pmid, middleDown.StartPoint, middleDown.EndPoint), SteelInfor.Round((2 * kcmd * m1), 50))
            Else
                pupright = Point3dExtensions.Polar(Coords.Near(pmid, middleUp.StartPoint, middleUp.EndPoint), Coords.Far(pmid, middleUp.StartPoint, middleUp.EndPoint), SteelInfor.Round((2 * kcmd * m0), 50))
                pbotleft = Coords.Near(pmid, middleUp.StartPoint, middleUp.EndPoint)
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same selection, displacement and fallback as GetLeftRightMiddleLines, but the reach uses the
    ''' chosen middle line's own length, with no cap from crossing lines.
    ''' </summary>
    Private Function GetLeftRightMiddleLines_cu(pmid As Point3d, DrawMiddleLines As List(Of Curve),
                                 drawnRegions As List(Of Curve),
                                 ByRef pupright As Point3d, ByRef pbotleft As Point3d, byX As Boolean, kcmd As Double, v0 As Vector3d) As Boolean
        Dim middles = DrawMiddleLines.Where(Function(x) TimGiaoCat.MinDist(x, pmid, False) < 500)
        Dim middleUp As Curve = If(v0.Length > 0.001, middles.Where(Function(x) x.StartPoint.GetVectorTo(x.EndPoint).IsParallelTo(v0, New Tolerance(0.1, 0.1))), middles).FirstOrDefault(Function(x) If(byX, x.StartPoint.Y >= pmid.Y, x.StartPoint.X >= pmid.X))
        Dim middleDown As Curve = If(v0.Length > 0.001, middles.Where(Function(x) x.StartPoint.GetVectorTo(x.EndPoint).IsParallelTo(v0, New Tolerance(0.1, 0.1))), middles).FirstOrDefault(Function(x) If(byX, x.StartPoint.Y < pmid.Y, x.StartPoint.X < pmid.X))

        If middleUp IsNot Nothing AndAlso TimGiaoCat.MinDist(middleUp, pmid, True) > 0 Then
            middleUp.TransformBy(Matrix3d.Displacement(middleUp.GetClosestPointTo(pmid, True).GetVectorTo(pmid)))
        End If
        If middleDown IsNot Nothing AndAlso TimGiaoCat.MinDist(middleDown, pmid, True) > 0 Then
            middleDown.TransformBy(Matrix3d.Displacement(middleDown.GetClosestPointTo(pmid, True).GetVectorTo(pmid)))
        End If

        pupright = pmid
        pbotleft = pmid

        If middleUp Is Nothing AndAlso middleDown Is Nothing Then
            EDs.Princ($"GetLeftRightMiddleLines: Not found line at: pmid={EDs.ToXY(pmid)}", "")
            Return False
        End If


        If middleUp IsNot Nothing AndAlso middleDown IsNot Nothing Then
            Dim p1 = Point3dExtensions.Polar(Coords.Near(pmid, middleUp.StartPoint, middleUp.EndPoint), Coords.Far(pmid, middleUp.StartPoint, middleUp.EndPoint), SteelInfor.Round((2 * kcmd * Curves.Length(middleUp)), 50))
            If Not drawnRegions.Any(Function(x) Coords.Inside(p1, Curves.Coordinates(x))) Then
                pupright = p1
            End If
            p1 = Point3dExtensions.Polar(Coords.Near(pmid, middleDown.StartPoint, middleDown.EndPoint), Coords.Far(pmid, middleDown.StartPoint, middleDown.EndPoint), SteelInfor.Round((2 * kcmd * Curves.Length(middleDown)), 50))
            If Not drawnRegions.Any(Function(x) Coords.Inside(p1, Curves.Coordinates(x))) Then
                pbotleft = p1
            End If
        Else
            If middleUp Is Nothing Then
                pupright = Coords.Near(pmid, middleDown.StartPoint, middleDown.EndPoint)
                pbotleft = Point3dExtensions.Polar(Coords.Near(pmid, middleDown.StartPoint, middleDown.EndPoint), Coords.Far(pmid, middleDown.StartPoint, middleDown.EndPoint), SteelInfor.Round((2 * kcmd * Curves.Length(middleDown)), 50))
            Else
                pupright = Point3dExtensions.Polar(Coords.Near(pmid, middleUp.StartPoint, middleUp.EndPoint), Coords.Far(pmid, middleUp.StartPoint, middleUp.EndPoint), SteelInfor.Round((2 * kcmd * Curves.Length(middleUp)), 50))
                pbotleft = Coords.Near(pmid, middleUp.StartPoint, middleUp.EndPoint)

            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds chords across edge boundaries. For every centre line of length 10 or more, a line
    ''' through its midpoint at right angles is intersected with each edge boundary within 1000, and
    ''' a pair of hits more than 100 apart becomes a chord.
    ''' </summary>
    Public Function DrawMiddleLines(plan As Plan) As List(Of Curve)
        Dim result As New List(Of Curve)

        ' Edge boundaries are generated on demand so the search below has something to read.
        If plan.EdgeBoundaries Is Nothing OrElse plan.EdgeBoundaries.Count = 0 Then
            plan.GenerateEdgeBoundaries()
        End If

        For Each cl In plan.CenterLines
            If Curves.Length(cl) < 10 Then
                Continue For 'truong hop center lines bị kéo thành đường nhỏ 0 có đếm nữa
            End If
            Dim p0 = Curves.MidPoint(cl)
            Dim boundariesNearLn = plan.EdgeBoundaries.Where(Function(x) TimGiaoCat.MinDist(x, p0, False) < 1000).OrderBy(Function(x) TimGiaoCat.MinDist(x, p0, False)).ToList
            For Each ln In boundariesNearLn
                Dim vPerp = cl.StartPoint.GetVectorTo(cl.EndPoint).RotateBy(Math.PI / 2, Vector3d.ZAxis)
                Dim midLine = New Line(p0, p0 + vPerp)
                Dim p = TimGiaoCat.IntersectWith(midLine, ln, Intersect.ExtendThis)
                ' Exactly two hits are required, so a boundary crossed more than twice by the
                ' extended perpendicular yields no chord.
                If p.Count = 2 AndAlso Point3dExtensions.Dist2d(p(0), p(1)) > 100 Then
                    midLine = New Line(p(0), p(1))
                    midLine.ColorIndex = 3
                    ' Chords matching an existing one within 10 (by InsertSteelsAuto.Eq), or
                    ' centred inside a hole, are dropped, so a boundary reached from several
                    ' centre lines still gives one chord.
                    If midLine IsNot Nothing AndAlso Not result.Any(Function(x) InsertSteelsAuto.Eq(x, midLine, 10)) AndAlso Not plan.Holes.Any(Function(x) Coords.Inside(Curves.MidPoint(midLine), Curves.Coordinates(x))) Then
                        result.Add(midLine)
                    End If
                End If
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Builds middle lines from each edge boundary's own segments instead of centre lines. From the
    ''' midpoint of every segment 100 or longer, a line runs inward to the opposite parallel segment
    ''' or, failing that, across the boundary.
    ''' </summary>
    Public Function DrawMiddleLinesByEdgeRegions(plan As Plan) As List(Of Curve)
        Dim result As New List(Of Curve)

        If plan.EdgeBoundaries Is Nothing OrElse plan.EdgeBoundaries.Count = 0 Then
            plan.GenerateEdgeBoundaries()
        End If

        For Each edgeBoundary In plan.EdgeBoundaries
            Dim segs = DBObjectCollections.ToList(Of Curve)(DBObjectCollections.ToList(Curves.Explode(edgeBoundary)), Nothing)
            For Each cl In segs
                If Curves.Length(cl) < 100 Then
                    Continue For 'truong hop center lines bị kéo thành đường nhỏ 0 có đếm nữa
                End If
                Dim line As Line = Nothing
                ' The opposite segment is the first other segment parallel to this one whose two
                ' ends both lie more than 100 from this segment's extension, which excludes
                ' segments collinear with it.
                Dim boundaryClosest = segs.FirstOrDefault(Function(x) x <> cl AndAlso TimGiaoCat.MinDist(x.StartPoint, cl, True) > 100 AndAlso TimGiaoCat.MinDist(x.EndPoint, cl, True) > 100 AndAlso x.GetFirstDerivative(x.StartPoint).IsParallelTo(cl.GetFirstDerivative(cl.StartPoint), New Tolerance(0.1, 0.1)))
                Dim p0 = Curves.MidPoint(cl)
                Dim v0 = cl.GetFirstDerivative(p0)
                v0 = v0.RotateBy(Math.PI / 2, Vector3d.ZAxis)
                Dim v1 = v0.GetNormal
                ' The unit normal is flipped when stepping along it moves away from the boundary's
                ' bounding box centre, so the line points into the region.
                If Point3dExtensions.Dist2d(p0 + v1, Point3dExtensions.Center(edgeBoundary.Bounds.Value)) > Point3dExtensions.Dist2d(p0 - v1, Point3dExtensions.Center(edgeBoundary.Bounds.Value)) Then
                    v1 = v1.RotateBy(Math.PI, Vector3d.ZAxis)
                End If
                Dim p1 = p0 + v1 * 100
                If boundaryClosest IsNot Nothing Then
                    ' The length is the distance from the midpoint to the opposite segment, e.g.
                    ' 4000 for a strip 4000 wide.
                    line = New Line(p0, p0 + v1 * TimGiaoCat.MinDist(p0, boundaryClosest, True))
                    line.ColorIndex = 1
                Else
                    ' Without a parallel partner, a 100 unit probe is extended and intersected
                    ' with the whole boundary. Only exactly two hits more than 100 apart replace
                    ' it; otherwise the short probe itself is kept.
                    line = New Line(p0, p1)
                    Dim ps = TimGiaoCat.IntersectWith(line, edgeBoundary, Intersect.ExtendThis)
                    If ps.Count = 2 AndAlso Point3dExtensions.Dist2d(ps(0), ps(1)) > 100 Then
                        line = New Line(ps(0), ps(1))
                        line.ColorIndex = 3
                    End If
                End If
                ' Duplicates within 10 and lines centred in holes are dropped, as in
                ' DrawMiddleLines.
                If line IsNot Nothing AndAlso Not result.Any(Function(x) InsertSteelsAuto.Eq(x, line, 10)) AndAlso Not plan.Holes.Any(Function(x) Coords.Inside(Curves.MidPoint(line), Curves.Coordinates(x))) Then
                    result.Add(line)
                End If
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Extends the start to startEdges and the end to endEdges. Among edges within extend of that
    ''' end, the farthest one that the extended line meets wins, and the line is stretched to its
    ''' hit nearest that end.
    ''' </summary>
    Public Sub ExtendToSpecifyEdges(ln As Curve, extend As Double, startEdges As List(Of Curve), endEdges As List(Of Curve))
        Dim p0 = ln.StartPoint
        Dim s = startEdges.Where(Function(x) TimGiaoCat.MinDist(x, p0, True) < extend).OrderBy(Function(x) -TimGiaoCat.MinDist(x, p0, False)).FirstOrDefault(Function(x) Curves.IntersectP(x, ln, Intersect.ExtendThis))
        If s IsNot Nothing Then
            Dim pInters = Curves.Intersects(s, ln, Intersect.ExtendThis)
            If pInters.Count >= 1 Then
                FCExtends.MCRTryExtend(ln, Point3dExtensions.Near(p0, pInters))
            End If
        End If
        ' The end point is read after the start may have moved, so this search uses the updated
        ' curve.
        p0 = ln.EndPoint
        s = endEdges.Where(Function(x) TimGiaoCat.MinDist(x, p0, True) < extend).OrderBy(Function(x) -TimGiaoCat.MinDist(x, p0, False)).FirstOrDefault(Function(x) Curves.IntersectP(x, ln, Intersect.ExtendThis))
        If s IsNot Nothing Then
            Dim pt = Curves.Intersects(s, ln, Intersect.ExtendThis)
            If pt.Count >= 1 Then
                FCExtends.MCRTryExtend(ln, Point3dExtensions.Near(p0, pt))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the plan edges with an empty hole list, so there is no hole fallback.
    ''' </summary>
    Public Sub ExtendToEdges(ln As Curve, plan As Plan, extend As Double, Optional howIntersect As Intersect = Intersect.OnBothOperands)
        ExtendTo(ln, plan.Edges, extend, howIntersect, New List(Of Curve))
    End Sub
    ''' <summary>
    ''' Uses Boundaries50 and falls back to the plan's holes when no boundary qualifies for an end.
    ''' </summary>
    Public Sub ExtendToBoundaries50(ln As Curve, plan As Plan, extend As Double, Optional howIntersect As Intersect = Intersect.OnBothOperands)
        ExtendTo(ln, plan.Boundaries50, extend, howIntersect, plan.Holes)
    End Sub
    ''' <summary>
    ''' Stretches each end of ln in turn. The farthest edge within extend of that end that meets ln
    ''' under howIntersect is used, but only when it gives exactly one intersection; two or more
    ''' hits leave that end as it is and skip the hole fallback.
    ''' </summary>
    Public Sub ExtendTo(ln As Curve, Edges As List(Of Curve), extend As Double, howIntersect As Intersect, holes As List(Of Curve))
        Dim p0 = ln.StartPoint
        Dim s = Edges.Where(Function(x) TimGiaoCat.MinDist(x, p0, False) < extend).OrderBy(Function(x) -TimGiaoCat.MinDist(x, p0, False)).FirstOrDefault(Function(x) Curves.IntersectP(ln, x, howIntersect))
        If s IsNot Nothing Then
            Dim pInters = Curves.Intersects(ln, s, howIntersect)
            If pInters.Count = 1 Then
                FCExtends.MCRTryExtend(ln, pInters(0))
            End If
        Else
            ' The hole fallback runs only when no edge qualified. The farthest hole within extend
            ' is intersected, and the end moves to the hit nearest it only if that hit is closer
            ' than extend.
            If holes.Any Then
                s = holes.Where(Function(x) TimGiaoCat.MinDist(x, p0, False) < extend).OrderBy(Function(x) -TimGiaoCat.MinDist(x, p0, False)).FirstOrDefault
                If s IsNot Nothing Then
                    Dim pInters = Curves.Intersects(ln, s, howIntersect)
                    If pInters.Count >= 1 AndAlso Point3dExtensions.Dist2d(p0, Point3dExtensions.Near(p0, pInters)) < extend Then
                        FCExtends.MCRTryExtend(ln, Point3dExtensions.Polar(Point3dExtensions.Near(p0, pInters), Coords.Near(Point3dExtensions.Near(p0, pInters), ln.StartPoint, ln.EndPoint), 0))
                    End If
                    EDs.Princ("ExtendTo: Found edge and hole at: " & EDs.ToXY(p0) & " " & EDs.ToXY(ln), "")
                End If
            End If
        End If
        ' Read after the start extension, so the end search sees the stretched line.
        p0 = ln.EndPoint
        s = Edges.Where(Function(x) TimGiaoCat.MinDist(x, p0, False) < extend).OrderBy(Function(x) -TimGiaoCat.MinDist(x, p0, False)).FirstOrDefault(Function(x) Curves.IntersectP(ln, x, howIntersect))
        If s IsNot Nothing Then
            Dim pInters = Curves.Intersects(ln, s, howIntersect)
            If pInters.Count = 1 Then
                FCExtends.MCRTryExtend(ln, pInters(0))
            End If
        Else
            If holes.Any Then
                s = holes.Where(Function(x) TimGiaoCat.MinDist(x, p0, False) < extend).OrderBy(Function(x) -TimGiaoCat.MinDist(x, p0, False)).FirstOrDefault
                If s IsNot Nothing Then
                    Dim pInters = Curves.Intersects(ln, s, howIntersect)
                    If pInters.Count >= 1 AndAlso Point3dExtensions.Dist2d(p0, Point3dExtensions.Near(p0, pInters)) < extend Then
                        FCExtends.MCRTryExtend(ln, Point3dExtensions.Polar(Point3dExtensions.Near(p0, pInters), Coords.Near(Point3dExtensions.Near(p0, pInters), ln.StartPoint, ln.EndPoint), 0))
                    End If
                    EDs.Princ("ExtendTo: Found edge and hole at: " & EDs.ToXY(p0) & " " & EDs.ToXY(ln), "")
                End If
            End If
        End If
    End Sub

End Module
End Namespace
