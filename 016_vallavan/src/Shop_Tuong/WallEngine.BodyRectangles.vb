' Builds wall bodies as chains of four-corner rectangles around a polyline and answers geometric
' queries against them. CacRectThan2 walks each segment, splitting bulged arcs into chords with
' ChiaCung, and ThemRectDoan offsets each chord by a left and a right width to form one rectangle.
' InsideRect, InsideBodies, GanThan, TiaCatRect and CacKhoangGiaoTrenTim test points, rays and a
' polyline against those rectangle lists. KeoDaiQuaGiao casts rays from both ends of a polyline
' into each partner's rectangles through DoKeoDaiDau to choose how far each end should go.
' PartnerTroiHon ranks a partner against this wall by width, then length, then handle.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Shop_Tuong
    Partial Public Module WallEngine

#Region "=== HÌNH H?C: P-LINE CONG & HÌNH CH? NCF ==="

        ''' <summary>
        ''' Produces rectangles in vertex order: one for each straight segment and one for each
        ''' chord of an arc segment. An open polyline has NumberOfVertices-1 segments. A closed one
        ''' also gets the last-to-first segment through the Mod. ThemRectDoan drops zero-length
        ''' pieces, so the count can be lower.
        ''' </summary>
        Private Function CacRectThan2(ByVal c As Polyline,
                                       ByVal eTrai As Double, ByVal ePhai As Double) As List(Of Point3d())
            Dim res As New List(Of Point3d())
            Dim nc As Integer = If(c.Closed, c.NumberOfVertices, c.NumberOfVertices - 1)
            For i As Integer = 0 To nc - 1
                Dim a2 = c.GetPoint2dAt(i)
                Dim b2 = c.GetPoint2dAt((i + 1) Mod c.NumberOfVertices)
                Dim bg = c.GetBulgeAt(i)
                ' Bulges within BULGE_EPS count as straight. Otherwise fp holds the arc's start,
                ' its interior points and its end, which gives fp.Count-1 chords.
                If Math.Abs(bg) > BULGE_EPS Then
                    Dim fp = ChiaCung(a2, b2, bg)
                    For k As Integer = 0 To fp.Count - 2
                        ThemRectDoan(res, fp(k), fp(k + 1), eTrai, ePhai)
                    Next
                Else
                    ThemRectDoan(res, a2, b2, eTrai, ePhai)
                End If
            Next
            Return res
        End Function

        Private Sub ThemRectDoan(ByVal res As List(Of Point3d()),
                                 ByVal a2 As Point2d, ByVal b2 As Point2d,
                                 ByVal eTrai As Double, ByVal ePhai As Double)
            Dim a As New Point3d(a2.X, a2.Y, 0), b As New Point3d(b2.X, b2.Y, 0)
            Dim v = b - a
            ' A chord shorter than 0.001 has no usable direction to normalise, so it adds no
            ' rectangle.
            If v.Length < 0.001 Then Exit Sub
            v = v.GetNormal()
            ' p is the unit left normal of a→b, so the corners run a+left, b+left, b−right,
            ' a−right. Example: a=(0,0), b=(10,0), eTrai=1 and ePhai=2 give
            ' (0,1),(10,1),(10,-2),(0,-2).
            Dim p = v.RotateBy(Math.PI / 2, Vector3d.ZAxis)
            res.Add(New Point3d() {a + p * eTrai, b + p * eTrai, b - p * ePhai, a - p * ePhai})
        End Sub

        ''' <summary>
        ''' Returns a2, the n−1 interior points at equal arc length, and then b2. A temporary
        ''' two-vertex Polyline supplies the arc length and the points. If any step throws, the
        ''' empty Catch keeps only the points gathered so far, so at worst the result is just a2 and
        ''' b2.
        ''' </summary>
        Private Function ChiaCung(ByVal a2 As Point2d, ByVal b2 As Point2d,
                                  ByVal bulge As Double) As List(Of Point2d)
            Dim res As New List(Of Point2d) From {a2}
            Using pl As New Polyline()
                Try
                    pl.AddVertexAt(0, a2, bulge, 0.0, 0.0)
                    pl.AddVertexAt(1, b2, 0.0, 0.0, 0.0)
                    Dim cArc As Double = pl.Length
                    ' Included angle from bulge = tan(angle/4). Example: bulge 1 gives π, a half
                    ' circle.
                    Dim angle As Double = 4.0 * Math.Atan(Math.Abs(bulge))
                    Dim n As Integer = 8
                    If angle > 0.0001 AndAlso cArc > 0.001 Then
                        ' Radius is arc length over angle. Each chord may span at most
                        ' 2·acos(1−1/r), the angle whose sagitta equals one unit, with the
                        ' argument clamped to acos's domain. Example: a half circle of radius 10
                        ' gives 2·acos(0.9) ≈ 0.902, so n = ceil(3.1416/0.902) = 4.
                        Dim radiusEst As Double = cArc / angle
                        If radiusEst > 1.0 Then
                            Dim maxAngleSeg As Double = 2.0 * Math.Acos(Math.Max(-1.0, Math.Min(1.0, 1.0 - 1.0 / radiusEst)))
                            If maxAngleSeg > 0.0001 Then
                                n = CInt(Math.Ceiling(angle / maxAngleSeg))
                            End If
                        End If
                    End If
                    ' Whatever the estimate, an arc gets between 2 and 128 pieces. Radii of 1 or
                    ' less keep the default of 8.
                    n = Math.Max(2, Math.Min(n, 128))
                    For k As Integer = 1 To n - 1
                        Dim p As Point3d = pl.GetPointAtDist(cArc * k / n)
                        res.Add(New Point2d(p.X, p.Y))
                    Next
                Catch
                End Try
            End Using
            res.Add(b2)
            Return res
        End Function

        ''' <summary>
        ''' The caller owns the returned Polyline and must dispose it, as CacKhoangGiaoTrenTim does.
        ''' rect needs at least four points.
        ''' </summary>
        Private Function RectToPolyline(ByVal rect As Point3d()) As Polyline
            Dim p As New Polyline()
            For i As Integer = 0 To 3
                p.AddVertexAt(i, New Point2d(rect(i).X, rect(i).Y), 0, 0, 0)
            Next
            p.Closed = True
            Return p
        End Function
        ''' <summary>
        ''' Strict interior test for a convex quadrilateral of either winding. dpt is pt's signed
        ''' distance from each edge line. pt is inside only if every distance has the same sign and
        ''' is larger than eps. Points within eps of an edge, and rectangles with a degenerate edge,
        ''' count as outside.
        ''' </summary>
        Private Function InsideRect(ByVal pt As Point3d, ByVal rect As Point3d(), ByVal eps As Double) As Boolean
            Dim s As Integer = 0
            For i As Integer = 0 To 3
                Dim a = rect(i), b = rect((i + 1) Mod 4)
                Dim ex = b.X - a.X, ey = b.Y - a.Y, L = Math.Sqrt(ex * ex + ey * ey)
                If L < BULGE_EPS Then Return False
                Dim dpt = (ex * (pt.Y - a.Y) - ey * (pt.X - a.X)) / L
                If Math.Abs(dpt) <= eps Then Return False
                Dim si = If(dpt > 0, 1, -1)
                ' s keeps the side found for the first edge, and any later edge giving the other
                ' side rejects the point.
                If s = 0 Then s = si Else If si <> s Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' True if pt is strictly inside any rectangle. An empty list gives False.
        ''' </summary>
        Private Function InsideBodies(ByVal pt As Point3d,
                                       ByVal rects As List(Of Point3d())) As Boolean
            For Each r In rects
                If InsideRect(pt, r, EPS_TRONG) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Unlike InsideBodies, this also accepts points on or outside a boundary if they lie
        ''' within tol of any edge.
        ''' </summary>
        Friend Function GanThan(ByVal pt As Point3d,
                               ByVal rects As List(Of Point3d()),
                               ByVal tol As Double) As Boolean
            For Each r In rects
                If InsideRect(pt, r, EPS_TRONG) Then Return True
                For i As Integer = 0 To 3
                    If KcDiemDoan(pt, r(i), r((i + 1) Mod 4)) <= tol Then Return True
                Next
            Next
            Return False
        End Function

        ''' <summary>
        ''' XY distance from p to segment a–b. The projection parameter is clamped to [0,1], so
        ''' points beyond an end measure to that end. A near-zero segment falls back to the distance
        ''' to a.
        ''' </summary>
        Private Function KcDiemDoan(ByVal p As Point3d,
                                      ByVal a As Point3d, ByVal b As Point3d) As Double
            Dim v = b - a
            Dim n2 = v.X * v.X + v.Y * v.Y
            If n2 < BULGE_EPS Then Return p.DistanceTo(a)
            Dim tt = ((p.X - a.X) * v.X + (p.Y - a.Y) * v.Y) / n2
            tt = Math.Max(0, Math.Min(1, tt))
            Return p.DistanceTo(New Point3d(a.X + v.X * tt, a.Y + v.Y * tt, 0))
        End Function

        ''' <summary>
        ''' Solves the 2D intersection of the line p + t·dirV with each edge, where t is measured in
        ''' units of dirV's length and u is the position along the edge. The lowest and highest
        ''' accepted t go to tMin and tMax. Edges parallel to dirV and hits before tThap are
        ''' skipped. Returns False, with tMin=MaxValue and tMax=MinValue, when nothing qualifies.
        ''' </summary>
        Friend Function TiaCatRect(ByVal p As Point3d,
                             ByVal dirV As Vector3d,
                             ByVal rect As Point3d(),
                             ByRef tMin As Double, ByRef tMax As Double,
                             Optional ByVal tThap As Double = -0.5) As Boolean
            Dim had = False
            tMin = Double.MaxValue : tMax = Double.MinValue
            For e As Integer = 0 To 3
                Dim p1 = rect(e), p2 = rect((e + 1) Mod 4)
                Dim ex = p2.X - p1.X, ey = p2.Y - p1.Y
                Dim det = ex * dirV.Y - ey * dirV.X
                If Math.Abs(det) < 1e-9 Then Continue For
                Dim dpx = p1.X - p.X, dpy = p1.Y - p.Y
                ' Example: p=(0,0), dirV=(1,0) and edge (5,-1)→(5,1) give det=−2, t=−10/−2=5 and
                ' u=−1/−2=0.5, a hit halfway along the edge.
                Dim t = (ex * dpy - ey * dpx) / det
                Dim u = (dirV.X * dpy - dirV.Y * dpx) / det
                If u >= -0.000001 AndAlso u <= 1.000001 AndAlso t >= tThap Then
                    had = True
                    If t < tMin Then tMin = t
                    If t > tMax Then tMax = t
                End If
            Next
            Return had
        End Function

        ''' <summary>
        ''' Returns a signed distance along outDir for end p: the largest-magnitude candidate over
        ''' all rectangles, or 0 if none qualifies. cham is only ever set to True, so its starting
        ''' value is the caller's.
        ''' </summary>
        Private Function DoKeoDaiDau(ByVal p As Point3d,
                                ByVal outDir As Vector3d,
                                ByVal myHalf As Double,
                                ByVal rects As List(Of Point3d()),
                                ByVal otherEnds As List(Of Point3d),
                                ByVal capMax As Double,
                                ByRef cham As Boolean) As Double
            Dim nVong = outDir.RotateBy(Math.PI / 2, Vector3d.ZAxis)

            ' bnh marks that one of the partner's end points lies within capMax/4 of p, so the two
            ' ends meet. That case uses the far-exit rule below.
            Dim bnh As Boolean = False
            If otherEnds IsNot Nothing Then
                For Each oth In otherEnds
                    If oth.DistanceTo(p) < capMax / 4 Then bnh = True : Exit For
                Next
            End If

            Dim baiTruthuoc As Double = capMax / 4
            Dim s As Double = 0.0
            For Each rect In rects
                ' Over the three rays, kxMin takes the latest entry and kxMax the earliest exit,
                ' so together they give the span every ray crosses. vM takes the farthest exit of
                ' any ray.
                Dim kxMin As Double = Double.MinValue, kxMax As Double = Double.MaxValue, vM As Double = Double.MinValue
                Dim had = False
                Dim ins = InsideRect(p, rect, EPS_TRONG)

                ' Rays start at p and at myHalf to either side, so the full end width is tested.
                Dim pv() = {p, p + nVong * myHalf, p - nVong * myHalf}
                For Each pt In pv
                    Dim x1min, x1max As Double
                    If TiaCatRect(pt, outDir, rect, x1min, x1max, -capMax) Then
                        had = True
                        If x1min > kxMin Then kxMin = x1min
                        If x1max < kxMax Then kxMax = x1max
                        If x1max > vM Then vM = x1max
                    End If
                Next

                ' No ray crosses this rectangle. It still counts as touched if p lies inside it,
                ' but it yields no candidate.
                If Not had Then
                    If ins Then cham = True
                    Continue For
                End If

                ' When p is outside, rectangles that start 1 or more ahead, or end capMax/4 or
                ' more behind, are ignored.
                If Not ins AndAlso (kxMin >= 1.0 OrElse kxMax <= -baiTruthuoc) Then Continue For
                cham = True

                Dim cand As Double
                If bnh Then
                    ' For meeting ends, a ray within about 8.6° of the rectangle's first edge
                    ' (|sin| < 0.15) is skipped. Otherwise the end runs to the farthest exit,
                    ' which may reach capMax/dotp on slanted crossings.
                    Dim edgeV As Vector3d = rect(1) - rect(0)
                    Dim dotp As Double = 1.0
                    If edgeV.Length > 0.001 Then
                        dotp = Math.Abs(outDir.CrossProduct(edgeV.GetNormal()).Z)
                    End If
                    If dotp < 0.15 Then Continue For
                    cand = vM
                    If cand > capMax / dotp Then Continue For
                Else
                    ' The end goes 1 past the common entry but stays 0.5 short of the common exit.
                    ' Example: kxMin=2 and kxMax=2.8 give min(3, 2.3)=2.3. A span of 0.5 or less
                    ' falls back to the midpoint.
                    cand = Math.Min(kxMin + 1.0, kxMax - 0.5)
                    If cand <= kxMin Then cand = (kxMin + kxMax) / 2.0
                    If cand > capMax Then Continue For
                End If

                If Math.Abs(cand) > Math.Abs(s) Then s = cand
            Next
            Return s
        End Function

        ''' <summary>
        ''' Runs DoKeoDaiDau at both ends against every partner, using RectsTrat when dungTrat is
        ''' set and Rects otherwise. The cap is 4·(myWidth+partner width), and the partner's DauCuoi
        ''' supplies the ends it may meet. Outward means the reversed start tangent or the end
        ''' tangent. The winning distances go to DichDau: the start result is returned and the end
        ''' result is stored in endExt. A near-zero tangent skips that end, leaving 0.
        ''' </summary>
        Private Function KeoDaiQuaGiao(ByVal work As Polyline,
                                       ByVal partners As List(Of PartnerInfo),
                                       ByVal myWidth As Double,
                                       ByVal dungTrat As Boolean,
                                       ByRef dauChim As Boolean,
                                       ByRef cuoiChim As Boolean,
                                       ByRef endExt As Double) As Double
            Dim pivotDist As Double = 0.0
            Dim dv As Vector3d = work.GetFirstDerivative(work.StartParam)

            If dv.Length > BULGE_EPS Then
                Dim outDir = -dv.GetNormal()
                Dim s As Double = 0.0
                For Each pn In partners
                    Dim rCase As List(Of Point3d()) = If(dungTrat, pn.RectsTrat, pn.Rects)
                    Dim cand = DoKeoDaiDau(work.StartPoint, outDir, myWidth / 2, rCase, pn.DauCuoi, 4 * (myWidth + pn.Width), dauChim)
                    If Math.Abs(cand) > Math.Abs(s) Then s = cand
                Next
                pivotDist = DichDau(work, True, outDir, s)
            End If

            endExt = 0.0
            Dim dv2 = work.GetFirstDerivative(work.EndParam)
            If dv2.Length > BULGE_EPS Then
                Dim outDir = dv2.GetNormal()
                Dim s As Double = 0.0
                For Each pn In partners
                    Dim rCase As List(Of Point3d()) = If(dungTrat, pn.RectsTrat, pn.Rects)
                    Dim cand = DoKeoDaiDau(work.EndPoint, outDir, myWidth / 2, rCase, pn.DauCuoi, 4 * (myWidth + pn.Width), cuoiChim)
                    If Math.Abs(cand) > Math.Abs(s) Then s = cand
                Next
                endExt = DichDau(work, False, outDir, s)
            End If

            Return pivotDist
        End Function

        ''' <summary>
        ''' For each rectangle, returns the ranges of distance along work that lie inside it.
        ''' Crossing points become distances, 0 and the length are added, and after sorting each gap
        ''' whose midpoint is strictly inside is kept. Example: crossings at 3 and 6 on a length of
        ''' 10 give gaps 0–3, 3–6 and 6–10, and only {3, 6} is kept.
        ''' </summary>
        Friend Function CacKhoangGiaoTrenTim(ByVal work As Polyline, ByVal rects As List(Of Point3d())) As List(Of Double())
            Dim ds As New List(Of Double())
            Dim L As Double = work.Length
            For Each rect In rects
                Dim pRanges As New List(Of Double)
                Dim pRect = RectToPolyline(rect)
                ' If IntersectWith throws, pRanges holds only the two ends and the whole length is
                ' tested as one range. pRect is disposed either way.
                Try
                    Dim pts As New Point3dCollection()
                    work.IntersectWith(pRect, Intersect.OnBothOperands, pts, IntPtr.Zero, IntPtr.Zero)
                    For Each p As Point3d In pts
                        pRanges.Add(KhoangCachTrenTim(work, p))
                    Next
                Catch
                Finally
                    pRect.Dispose()
                End Try
                pRanges.Add(0.0) : pRanges.Add(L)
                pRanges.Sort()
                For i As Integer = 0 To pRanges.Count - 2
                    Dim d1, d2 As Double
                    d1 = pRanges(i) : d2 = pRanges(i + 1)
                    If d2 - d1 <= BULGE_EPS Then Continue For
                    ' A failed point lookup drops only that range.
                    Try
                        Dim pM As Point3d = work.GetPointAtDist((d1 + d2) / 2.0)
                        If InsideRect(pM, rect, EPS_TRONG) Then ds.Add({d1, d2})
                    Catch
                    End Try
                Next
            Next
            Return ds
        End Function

        ''' <summary>
        ''' Wider by more than 0.01 wins, then longer by more than 0.01. Differences within 0.01
        ''' pass to the next test, and the final tie-break is the ordinally larger handle.
        ''' </summary>
        Private Function PartnerTroiHon(ByVal pn As PartnerInfo, ByVal myData As WallData, ByVal myLen As Double, ByVal myHandle As String) As Boolean
            If pn.Width > myData.Width + 0.01 Then Return True
            If pn.Width < myData.Width - 0.01 Then Return False

            If pn.Length > myLen + 0.01 Then Return True
            If pn.Length < myLen - 0.01 Then Return False

            Return String.CompareOrdinal(pn.Handle, myHandle) > 0
        End Function

#End Region

    End Module
End Namespace
