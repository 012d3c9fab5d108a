' Works out, for each beam segment in a run, which other beam supports each of its ends and how
' far each end sits from the boundary curves. TinhGoiDam sorts the segments, draws a line across
' the whole run and gets its crossings with the bounds from IntersectWithInside. It then sets
' G1/G2, BA/BB and B1A/B1B directly on the beam objects, using the crossings near each end to
' refine B1A/B1B. The sorted list is returned.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Namespace Mat_Bang_Dam
Module mdTinhGoiDam
    Function TinhGoiDam(input_allbeams As List(Of BeamInfor),
                        Beam As BeamInfor, bounds As List(Of Curve)) As List(Of BeamInfor)
        Dim allbeams = input_allbeams
        ' Sorts by midpoint X, then Y; rounding to 2 decimals makes nearly equal X values tie so Y
        ' decides. The first and last items then mark the ends of the run.
        Dim allbeams1 = (From x In allbeams Order By Math.Round(x.P01.MidPointTo(x.P02, 0.5).X, 2), Math.Round(x.P01.MidPointTo(x.P02, 0.5).Y, 2)).ToList
        If allbeams1.Count <= 0 Then Return allbeams1
        ' Fewer than two bound curves returns the sorted list with no support data set.
        If bounds.Count <= 1 Then Return allbeams1
        Dim ln1 = New Line(allbeams1.FirstOrDefault.P01, allbeams1.LastOrDefault.P02)
        ' Mirrors the start point away from the end (start + (start − end)). With start (0,0) and
        ' end (1000,0) this gives (-1000,0), a reference point used later to order crossings along
        ' the run.
        Dim p0dau = ln1.StartPoint + ln1.EndPoint.GetVectorTo(ln1.StartPoint)
        ' The temporary line is disposed on both paths, since it is never added to a database.
        If ln1.Length <= 10 Then ln1.Dispose() : Return allbeams1
        Dim p0hets = IntersectWithInside(ln1, bounds, 700, 0.001)
        ln1.Dispose()

        For Each b In allbeams1
            ' The supporting beam at the start is any other beam, not in Beam.Items, with an end
            ' point within 0.1 of this segment's start.
            b.G1 = allbeams1.Except(Beam.Items).FirstOrDefault(Function(x) Maths.Eq(x.P01.Dist2d(b.P01), 0, 0.1) OrElse
                                                                   Maths.Eq(x.P02.Dist2d(b.P01), 0, 0.1))

            ' Fallback: the start lies within 0.1 of another beam's line and more than 10 from
            ' both of its ends, so it meets that beam mid-span.
            If b.G1 Is Nothing Then b.G1 = allbeams1.Except(Beam.Items).FirstOrDefault(Function(x) Maths.Eq(TimGiaoCat.MinDist(x.Line, b.P01, False), 0, 0.1) AndAlso
                                    x.Line.StartPoint.Dist2d(b.P01) > 10 AndAlso x.Line.EndPoint.Dist2d(b.P01) > 10)


            If Not b.G1 Is Nothing Then b.BA = b.G1.B
            If Not b.G1 Is Nothing Then b.B1A = Maths.ToDouble(b.G1.Dx, 0)
            If Not b.G1 Is Nothing Then EDs.Princ(Beam.Name & " b.G1=" & b.G1.BxH, "")
            If b.G1 Is Nothing Then EDs.Princ(Beam.Name & " b.G1=null", "")

            b.G2 = allbeams1.Except(Beam.Items).FirstOrDefault(Function(x) Maths.Eq(x.P01.Dist2d(b.P02), 0, 0.1) OrElse
                                                                   Maths.Eq(x.P02.Dist2d(b.P02), 0, 0.1))

            If b.G2 Is Nothing Then b.G2 = allbeams1.Except(Beam.Items).FirstOrDefault(Function(x) Maths.Eq(TimGiaoCat.MinDist(x.Line, b.P02, False), 0, 0.1) AndAlso
                                    x.Line.StartPoint.Dist2d(b.P02) > 10 AndAlso x.Line.EndPoint.Dist2d(b.P02) > 10)

            If Not b.G2 Is Nothing Then b.BB = b.G2.B
            If Not b.G2 Is Nothing Then b.B1B = Maths.ToDouble(b.G2.Dx, 0)
            If Not b.G2 Is Nothing Then EDs.Princ(Beam.Name & " b.G2=" & b.G2.BxH, "")
            If b.G2 Is Nothing Then EDs.Princ(Beam.Name & " b.G2=null", "")

            EDs.Princ(vbCrLf & " beam " & Beam.Name & " " & allbeams1.IndexOf(b), "")
            Dim p1234 = (From x In p0hets Where x.Dist2d(b.P01) < 700).ToList
            Dim pos1 = (From x In p0hets Where x.Dist2d(b.P02) < 700).ToList
            ' Skips segments shorter than 10, and segments with fewer than two crossings within
            ' 700 of either end.
            If (b.P01.Dist2d(b.P02) < 10) OrElse p1234.Count < 2 OrElse pos1.Count < 2 Then Continue For

            Dim p2 = b.P01.Near(p1234)
            Dim p21 As Point3d
            Dim p22 As Point3d
            If p1234.Any(Function(x) x.Dist2d(p2) > 10) Then
                ' The second crossing must be more than 10 from the nearest one, so the pair is
                ' never the same point twice.
                p21 = p1234.Where(Function(x) x.Dist2d(p2) > 10).OrderBy(Function(x) x.Dist2d(p2)).FirstOrDefault
                p22 = b.P02.Near(pos1)
                If pos1.Any(Function(x) x.Dist2d(p22) > 10) Then
                    Dim p23 = pos1.Where(Function(x) x.Dist2d(p22) > 10).OrderBy(Function(x) x.Dist2d(p22)).FirstOrDefault
                    EDs.Princ("p1234=" & EDs.ToXY(p2, {p21, p22 _
                            , p23}), "")
                    Dim p3 As New List(Of Point3d) From {p2, p21, p22, p23}
                    ' Reorders all four points by distance from the mirrored start point. The two
                    ' nearest the run's start become p2/p21 and the two farther ones p22/p23,
                    ' whichever end found them.
                    p3 = p3.OrderBy(Function(x) x.Dist2d(p0dau)).ToList
                    p2 = p3(0)
                    p21 = p3(1)
                    p22 = p3(2)
                    p23 = p3(3)
                    EDs.Princ(" before B1A/B1B=" & b.B1A.ToString & "/" & b.B1B.ToString, "")
                    ' When InsideP accepts the end against its crossing pair, the end's rounded
                    ' distance to the nearer crossing replaces the value taken from the supporting
                    ' beam.
                    If InsertSteelBlocks.InsideP(b.P01, p2, p21, 0.001) Then b.B1A = Math.Round(p2.Dist2d(b.P01), 0)
                    If InsertSteelBlocks.InsideP(b.P02, p22, p23, 0.001) Then b.B1B = Math.Round(p22.Dist2d(b.P02), 0)
                    EDs.Princ(" after B1A/B1B=" & b.B1A.ToString & "/" & b.B1B.ToString, "")
                End If

            End If


        Next

        Return allbeams1
    End Function

    Function IntersectWithInside(e As Entity,
                                 dbs As List(Of Curve),
                                 max As Double,
                                 Optional tol As Double = 0.001) As List(Of Point3d)
        Dim Result = New List(Of Point3d)
        For Each oid As Curve In dbs
            ' Skips the entity when it appears in the curve list itself.
            If e = oid Then Continue For
            Dim pts As New Point3dCollection
            e.IntersectWith(oid, Intersect.ExtendBoth, pts, IntPtr.Zero, IntPtr.Zero)
            For Each pt As Point3d In pts
                Dim pn = TimGiaoCat.MinDist(oid, pt, False)

                If pn < max Then
                    ' Drops a point lying within tol of one already kept, such as a corner shared
                    ' by two touching curves.
                    If Not Result.Any(Function(x) x.DistanceTo(pt) < tol) Then
                        Result.Add(pt)
                    End If
                End If
            Next
        Next
        Return Result
    End Function
End Module
End Namespace
