' Lays out straight slab rebar inside a slab outline, guided by a block reference that marks the
' bar direction, spacing and end lengths. RaiThepPline offsets the outline inward, sweeps parallel
' scan lines across it at an evenly adjusted spacing, and keeps the inside chords plus the
' outline's own edges that run the same way. It then breaks those bars around optional hole
' curves, adds end legs, and writes each bar to the current space with its steel data and label.
' All of this runs in one transaction, and the marker block is erased only when bars are
' generated.
Imports System.Drawing
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports ACondition
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.My_MdlCheckRoom_Styles_Data

Imports vallavan.sxBasic

Imports vallavan.Shop_Thep_Dam

Namespace Mat_Bang_Dam
Module RaiThepSanMdl


    ''' <summary>
    ''' Returns how many bar geometries were drawn, or 0 when the block's steel has no count or a
    ''' spacing of 10 or less. startIndex offsets the "T" suffix numbering so that repeated calls
    ''' can continue a sequence.
    ''' </summary>
    Public Function RaiThepPline(id As ObjectId, plineSan As Curve, isX As Boolean,
                                 Optional startIndex As Integer = 0,
                                 Optional holes As List(Of Curve) = Nothing) As Integer

        ' Every boundary below is this inward offset of the slab outline, so bars stop this far
        ' short of the slab edge.
        Dim W_Norlazo_Ve = SYS_Config_SAN.D_Lop_norlazo_ve
        Dim tenCK = "S1"
        Dim soluongCK = 1
        Dim kichthuocTen = SYS_Draw_Scale_SAN_SAN * 2.5

        ' When the input windows are open, their member name, member count and drawing scale
        ' override the defaults; an empty name falls back to "S1".
        If IsNN(MyCommands.taodamwpf) Then
            soluongCK = Math.Max(1, Maths.CInt(MyCommands.taodamwpf.SoluongCK.Text, 1))
            tenCK = MyCommands.taodamwpf.TenCK.Text
            If String.IsNullOrEmpty(tenCK) Then
                tenCK = "S1"
            End If
        End If

        If IsNN(MyCommands.thepsan) Then
            kichthuocTen = CDouble(MyCommands.thepsan.tTyLeBanVe.Text, kichthuocTen) * 2.5
        End If

        Dim countSteels = 0

        Dim db = Curs.Database
        Using tr = Curs.StartTransaction(db)
            Dim ms = CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim plockref = TryCast(tr.GetObject(id, OpenMode.ForWrite), BlockReference)

            Dim plan = New Plan With {
                    .Boundaries50 = Curves.Explode(Curves.GetFirstOffset(plineSan, -W_Norlazo_Ve)).OfType(Of Curve).ToList,
                    .Edges = Curves.Explode(plineSan).OfType(Of Curve).ToList
                    }

            Dim boundary = Curves.GetFirstOffset(plineSan, -W_Norlazo_Ve)

            ' Builds a cross from the block's dynamic properties: L3 ahead along its rotation, L1
            ' behind it, D1 to its left and D2 to its right. D1P1–D1P2 sets the bar direction and
            ' D1P3–D1P4 the spreading direction.
            Dim D1P1 = plockref.Position.Polar(plockref.Rotation, plockref.DoubleProperty("L3", 0))
            Dim D1P2 = plockref.Position.Polar(plockref.Rotation + Math.PI, plockref.DoubleProperty("L1", 0))
            Dim D1P3 = plockref.Position.Polar(plockref.Rotation + Math.PI / 2, plockref.DoubleProperty("D1", 0))
            Dim D1P4 = plockref.Position.Polar(plockref.Rotation - Math.PI / 2, plockref.DoubleProperty("D2", 0))

            Dim scanLine As New Line(D1P1, D1P2)

            Dim vt1 = D1P1.GetVectorTo(D1P2)
            Dim vt2 = D1P3.GetVectorTo(D1P4)


            Dim A1P1 = Coords.Intersect1(D1P3, D1P3 + vt1, D1P1, D1P1 + vt2)
            Dim A1P2 = Coords.Intersect1(D1P4, D1P4 + vt1, D1P1, D1P1 + vt2)
            Dim A1P3 = Coords.Intersect1(D1P4, D1P4 + vt1, D1P2, D1P2 + vt2)
            Dim A1P4 = Coords.Intersect1(D1P3, D1P3 + vt1, D1P2, D1P2 + vt2)

            Dim FirstBoundary = Curves.FromVertexs(A1P1, A1P2, A1P3, A1P4, A1P1)

            Dim steel1 = New SteelInfor(
                                plockref,
                                tenCK,
                                soluongCK,
                                plockref.RealName)
            ' Nothing is drawn and the block is kept unless the bar count is positive and the
            ' spacing A exceeds 10.
            If Maths.CInt(steel1.SL1, 0) > 0 AndAlso CDouble(steel1.A, 0) > 10 Then
                ' Starts the bar list with inner-outline edges that are roughly parallel to the
                ' bars: horizontal within 10 units for X bars, vertical otherwise.
                Dim steellines = plan.Boundaries50.OfType(Of Line).Where(Function(x) x.Length > 10 AndAlso
                            If(isX,
                                Maths.Eq(x.Bounds.Value.Height, 0, 10),
                                Maths.Eq(x.Bounds.Value.Width, 0, 10))).ToList

                Dim dmm = CDouble(steel1.A, 0)

                Dim boundaryPoints = Coordinates(boundary)
                ' Moves the scan line onto the boundary vertex nearest to it, so the sweep starts
                ' at the outline rather than at the block.
                Dim vertexStart = boundaryPoints.OfType(Of Point3d).OrderBy(
                    Function(x) MinDist(x, scanLine, True)).FirstOrDefault()

                Dim MidBounday = boundary.MiddleCenter
                Dim midCurve = scanLine.MidPoint().Project(scanLine.StartPoint, scanLine.EndPoint, True)
                Project2d(vertexStart, scanLine.StartPoint, scanLine.EndPoint, midCurve)

                scanLine.TransformBy(Matrix3d.Displacement(scanLine.MidPoint.GetVectorTo(vertexStart)))

                ' Flips the spreading vector so that it points toward the middle of the boundary,
                ' which makes the forward sweep head into the slab first.
                If MidBounday.Dist2d(midCurve + vt2.GetNormal) > MidBounday.Dist2d(midCurve - vt2.GetNormal) Then
                    vt2 = -vt2
                End If


                've duong scan
                Dim samplePnts = SampleBoundaryPoints(plan.Boundaries50)
                If samplePnts.Count = 0 Then
                    samplePnts = boundaryPoints.OfType(Of Point3d).ToList()
                End If
                ' Uses the largest perpendicular distance of any sampled outline point from the
                ' scan line as the full width to cover.
                Dim maxPerp = samplePnts.Max(Function(x) x.Dist2d(Project2d(x, scanLine.StartPoint, scanLine.EndPoint)))

                ' Rounds the bar count up and shrinks the spacing to divide the width evenly; for
                ' example, a width of 1000 and A 300 give 4 gaps of 250. The small tolerance keeps
                ' an exact multiple such as 900/300 at 3 instead of 4.
                Dim count = Math.Ceiling(maxPerp / dmm - 0.0001)
                If count < 1 Then count = 1
                dmm = maxPerp / (count)
                ' --- Scan-line approach: find ALL internal boundaries ---
                For ii = 0 To 999
                    ' Forward sweep, including offset 0. It stops at the first clone whose
                    ' extended line misses the boundary, with at most 1000 lines.
                    Dim scanLineClone As Curve = scanLine.Clone()
                    scanLineClone.TransformBy(Matrix3d.Displacement(CDbl(ii) * vt2.GetNormal * dmm))
                    Dim pointX = Curves.Intersects(scanLineClone, boundary, Intersect.ExtendThis)
                    If pointX.Count = 0 Then Exit For
                    AddScanLineSegments(pointX, scanLineClone, boundary, steellines)
                Next

                ' Backward sweep starts at 1 so that offset 0 is not added twice.
                For ii = 1 To 999
                    Dim scanLineClone As Curve = scanLine.Clone()
                    scanLineClone.TransformBy(Matrix3d.Displacement(-CDbl(ii) * vt2.GetNormal * dmm))
                    Dim pointX = Curves.Intersects(scanLineClone, boundary, Intersect.ExtendThis)
                    If pointX.Count = 0 Then Exit For
                    AddScanLineSegments(pointX, scanLineClone, boundary, steellines)
                Next

                ' Orders the bars across the slab so that the numbered suffixes run from bottom to
                ' top or from left to right.
                If isX Then
                    steellines = steellines.OrderBy(Function(x) x.StartPoint.Y).ToList()
                Else
                    steellines = steellines.OrderBy(Function(x) x.StartPoint.X).ToList()
                End If


                Dim geometries = New List(Of BarSeg)

                ' ── Cat thep tai dao giao super beam / ERROR zone ──
                For Each stLine In steellines
                    ' Without holes each bar stays whole with no cut ends, so both end legs can be
                    ' added.
                    If holes Is Nothing OrElse holes.Count = 0 Then
                        geometries.Add(New BarSeg With {.A = stLine.StartPoint, .B = stLine.EndPoint, .CutA = False, .CutB = False})
                    Else
                        geometries.AddRange(ClipBarAgainstHoles(stLine.StartPoint, stLine.EndPoint, holes, W_Norlazo_Ve))
                    End If
                Next


                For iG = 0 To geometries.Count - 1
                    Dim LL = GetLowerLeft(geometries(iG).A, geometries(iG).B)
                    Dim UR = GetUpperRight(geometries(iG).A, geometries(iG).B)
                    ' Compares both ends with the lower-left corner to decide which stored cut
                    ' flag belongs to the start and which to the end.
                    Dim aIsStart As Boolean = LL.Dist2d(geometries(iG).A) <= LL.Dist2d(geometries(iG).B)
                    Dim cutStart As Boolean = If(aIsStart, geometries(iG).CutA, geometries(iG).CutB)
                    Dim cutEnd As Boolean = If(aIsStart, geometries(iG).CutB, geometries(iG).CutA)

                    ' A unit vector perpendicular to the bar, at its angle minus 90°, gives the
                    ' direction in which both end legs are bent.
                    Dim udir2 = -LL.GetVectorTo(LL.PolarUp(LL.GetAngleTo(UR) + Math.PI / 2, 1))
                    Dim supp2 As New List(Of Point3d) From {LL, UR}
                    ' End legs L1 and L3 are added only to ends longer than 1 unit that were not
                    ' shortened at a hole, giving a polyline of two to four vertices.
                    If steel1.L1 > 1 AndAlso Not cutStart Then supp2.Insert(0, LL + udir2 * steel1.L1)
                    If steel1.L3 > 1 AndAlso Not cutEnd Then supp2.Add(UR + udir2 * steel1.L3)

                    Dim ca = Curves.FromVertexs(supp2.ToArray)
                    Dim ss1 = steel1.Clone
                    ss1.CauKien = tenCK
                    ss1.SL1 = "1"
                    ss1.SLA = Maths.CInt(ss1.SL1, 1) * soluongCK
                    ' Each cloned steel item counts as one bar times the member count and gets a
                    ' unique "T" number after startIndex.
                    ss1.SH &= "T" & (startIndex + 1 + iG).ToString

                    AnalyzerLayers.FindMatchSteel(ss1, ca)

                    SetLayer(ca, LA_TC)

                    ' Colour 256 is ByLayer, so the bar takes the colour of its steel layer.
                    ca.ColorIndex = 256
                    ca.ToDatabase(tr, ms)

                    ss1.SaveTo(ca)

                    ss1.TaoGhiChu(ca, tr, ms, Nothing, True, True, kichthuocTen)

                Next

                ' The guide block is removed only after its bars exist; if steel data is missing,
                ' it stays in the drawing.
                plockref.Erase(True)


                countSteels = geometries.Count

            End If

            tr.Commit()
        End Using

        RaiThepPline = countSteels
    End Function

    '═══════════════════════════════════════════════════════════════════════════
    '  STEEL CLIP AGAINST INTERNAL HOLES
    '  A rebar line is broken at each hole crossing.
    '  Only the part OUTSIDE every hole is returned.
    '
    '  Returns:
    '    List of BarSeg (A, B, CutA, CutB) for each kept sub-segment of
    '    the bar.  Empty list if the entire bar is inside a hole.
    '
    '  Cutback rule (straight steel, no bends):
    '    A hole-crossing endpoint of a GEOMETRY gets a cutback of D50.
    '═══════════════════════════════════════════════════════════════════════════
    Private Function ClipBarAgainstHoles(s As Point3d, e As Point3d,
                                  holes As List(Of Curve),
                                  D50 As Double) As List(Of BarSeg)
        Dim results As New List(Of BarSeg)

        ' ── Step 1: collect all points where the bar touches a hole ──
        Dim tList As New List(Of Tuple(Of Point3d, Boolean))
        ' Bar ends are flagged False and hole crossings True; the flag later decides whether a
        ' segment end gets cut back.
        tList.Add(Tuple.Create(s, False))
        tList.Add(Tuple.Create(e, False))

        Dim scanLine As New Line(s, e)
        For Each hole In holes
            If hole Is Nothing Then Continue For
            For Each pt As Point3d In Curves.Intersects(scanLine, hole, Intersect.OnBothOperands)
                tList.Add(Tuple.Create(pt, True))
            Next
        Next
        scanLine.Dispose()

        ' A bar crossing no hole edge is kept whole unless its midpoint lies in a hole; such a bar
        ' goes on to the walk below, which drops it.
        If tList.Count = 2 AndAlso Not PointInsideAnyHole(s.Polar(e, s.Dist2d(e) / 2), holes) Then
            results.Add(New BarSeg With {.A = s, .B = e, .CutA = False, .CutB = False})
            Return results
        End If

        ' Sorting by distance from s puts the crossings in order along the bar.
        tList = tList.OrderBy(Function(t) s.Dist2d(t.Item1)).ToList()

        ' ── Step 2: remove duplicate adjacent points (closer than 1 unit) ──
        Dim deduped As New List(Of Tuple(Of Point3d, Boolean))
        ' When points lie within 1 unit of each other, the first one sorted is kept, so a crossing
        ' right at s merges into the uncut end.
        For Each entry In tList
            If deduped.Count = 0 OrElse
           deduped(deduped.Count - 1).Item1.Dist2d(entry.Item1) > 1 Then
                deduped.Add(entry)
            End If
        Next

        ' ── Step 3: walk consecutive pairs, keep outside segments ──
        For iii = 0 To deduped.Count - 2
            Dim ptA As Point3d = deduped(iii).Item1
            Dim ptB As Point3d = deduped(iii + 1).Item1
            Dim mid As Point3d = ptA.Polar(ptB, ptA.Dist2d(ptB) / 2)

            ' A gap whose midpoint lies in a hole is the part of the bar inside the hole and is
            ' dropped.
            If PointInsideAnyHole(mid, holes) Then Continue For

            ' ★ Cutback at hole-crossing endpoints of STRAIGHT GEOMETRY
            Dim cutStart As Boolean = deduped(iii).Item2
            Dim cutEnd As Boolean = deduped(iii + 1).Item2

            ' ★ Move the hole-crossing point inward by D50
            Dim segStart As Point3d = ptA
            Dim segEnd As Point3d = ptB
            ' For example, a bar from 0 to 1000 with a hole from 400 to 600 and D50 = 50 keeps
            ' 0–350 (CutB) and 650–1000 (CutA).
            If cutStart Then segStart = ptA.Polar(ptB, D50)
            If cutEnd Then segEnd = ptB.Polar(ptA, D50)

            ' Pieces shorter than 10 units after cutback are discarded.
            If segStart.Dist2d(segEnd) < 10 Then Continue For
            results.Add(New BarSeg With {.A = segStart, .B = segEnd,
                                     .CutA = cutStart, .CutB = cutEnd})
        Next

        Return results
    End Function

    Private Function PointInsideCurve(pt As Point3d, c As Curve) As Boolean
        If c Is Nothing Then Return False
        ' Even-odd ray test: a very long ray with a slight Y rise is intersected with the curve,
        ' and an odd hit count means inside.
        Dim farPt As New Point3d(pt.X + 1000000000, pt.Y + 0.137, pt.Z)
        Dim rayLine As New Line(pt, farPt)
        Dim cnt = Curves.Intersects(rayLine, c, Intersect.OnBothOperands).Count
        rayLine.Dispose()
        Return (cnt Mod 2 = 1)
    End Function

    '  Returns True if pt is inside ANY hole in the list.
    Private Function PointInsideAnyHole(pt As Point3d,
                                         holes As List(Of Curve)) As Boolean
        For Each hole In holes
            If PointInsideCurve(pt, hole) Then Return True
        Next
        Return False
    End Function

    Private Sub AddScanLineSegments(ps As Point3dCollection, ln As Curve,
                                 boundary As Curve, steelLines As List(Of Line))

        ' Fewer than two hits give no chord to keep.
        If ps.Count < 2 Then Return

        If ps.Count = 2 Then
            ' A single chord is skipped if an existing bar already passes within 1 unit of its
            ' start, such as an outline edge found earlier.
            If Not steelLines.Any(Function(x) MinDist(x, ps(0), False) < 1) Then
                steelLines.Add(New Line(ps(0), ps(1)))
            End If
        Else
            Dim stA = ln.StartPoint
            Dim vtAB = stA.GetVectorTo(ln.EndPoint).GetNormal()
            ' With several hits, as on a concave outline, the points are ordered along the scan
            ' direction so that consecutive pairs form candidate chords.
            Dim sorted = ps.OfType(Of Point3d).OrderBy(
                            Function(p) stA.GetVectorTo(p).DotProduct(vtAB)
                            ).ToList()


            For iii = 0 To sorted.Count - 2
                Dim s0 = sorted(iii)
                Dim s1 = sorted(iii + 1)

                If s0.Dist2d(s1) < 10 Then Continue For

                Dim testPt = s0.Polar(s1, s0.Dist2d(s1) / 2)

                ' Only chords whose midpoint lies inside the boundary are real bars; the others
                ' span notches outside the slab.
                If Not PointInsideCurve(testPt, boundary) Then Continue For

                ' A chord is a duplicate when both of its ends lie on one existing bar.
                If steelLines.Any(Function(x) MinDist(x, s0, False) < 1 AndAlso MinDist(x, s1, False) < 1) Then Continue For

                steelLines.Add(New Line(s0, s1))
            Next
        End If


    End Sub

    Private Function SampleBoundaryPoints(segs As List(Of Curve)) As List(Of Point3d)
        Dim pts As New List(Of Point3d)
        If segs Is Nothing Then Return pts
        For Each seg In segs
            If seg Is Nothing Then Continue For
            Dim p0 As Double = seg.StartParam
            Dim p1 As Double = seg.EndParam
            ' Takes 51 evenly spaced parameter samples per curve, so curved edges also count
            ' toward the sweep width; a sample that throws is skipped.
            Dim nSub As Integer = 50
            For k = 0 To nSub
                Try
                    pts.Add(seg.GetPointAtParameter(p0 + (p1 - p0) * k / nSub))
                Catch
                End Try
            Next

        Next
        Return pts
    End Function

    ''' <summary>
    ''' One straight bar piece; CutA and CutB record which ends were shortened at a hole, and those
    ''' ends get no end leg.
    ''' </summary>
    Private Structure BarSeg
        Public A As Point3d
        Public B As Point3d
        Public CutA As Boolean
        Public CutB As Boolean
    End Structure


End Module
End Namespace
