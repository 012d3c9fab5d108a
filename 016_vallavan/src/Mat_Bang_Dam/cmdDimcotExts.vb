' Builds a chain of rotated dimensions along a sorted run of points and clusters block references
' by how close their insertion points are. SplitDimensionBotRight sorts the points, offsets them
' to one side of a curve, removes duplicates and makes one dimension for each consecutive pair.
' Both grouping functions take the list ByRef and remove every grouped reference from the caller's
' list.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.lorlaVik.AutoCad

Namespace Mat_Bang_Dam
Public Module cmdDimcotExts
    ' Phân vạch
    ' <param name="cv">Polyline or Curve</param>
    ' <param name="pts">Point3d cần 
    <Extension()>
    Public Function SplitDimensionBotRight(pts As List(Of Point3d), cv As Curve, pts0 As List(Of Point3d), Htext As Integer, Optional tol As Double = 1) As DBObjectCollection
        Dim Results As New DBObjectCollection
        ' Sorting by distance to a far lower-left point orders the run from lower-left toward
        ' upper-right, so pts(0) and the last point are the two ends.
        pts = pts.OrderBy(Function(x) x.DistanceTo(New Point3d(pts(0).X - 10000000000, pts(0).Y - 10000000000, 0))).ToList
        Dim d As Double = pts(0).GetAngleTo(pts(pts.Count - 1))
        Dim p0 As Point3d = If(Maths.Eq(pts(0).X, pts.Last.X, 0.1), pts(0).Polar(0, 750), pts(0).PolarDown(d + HALFPI, 800))
        Dim vDir As Vector3d = pts(0).GetVectorTo(p0)
        Dim ln As New Line(pts(0) + 2 * vDir, pts.Last + 2 * vDir)
        ' Picks the reference point nearest a parallel line set at twice the offset; its distance
        ' to cv sets the shift size.
        Dim bPt As Point3d = pts0.OrderBy(Function(x) MinDist(ln, x, True)).FirstOrDefault
        Dim nlen As Double = MinDist(bPt, cv, True)
        vDir = vDir.GetNormal * nlen
        ' If moving bPt by the shift keeps it on the same side of the cv chord, the points and
        ' dimension line move by that shift.
        If bPt.IsLeft(cv.StartPoint, cv.EndPoint) = (bPt + vDir).IsLeft(cv.StartPoint, cv.EndPoint) Then
            pts = pts.Select(Function(x) x + vDir).ToList
            p0 = p0 + vDir
        End If
        Dim hh As Double = Htext / 2.5
        ' The style name ends in Htext/2.5, so Htext 250 looks up the style suffixed 100.
        Dim ds As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, SYS_DIMSTYLE_SXC & hh, Tbls.TBType.DimStyle)
        Dim deltaY As Boolean = True
        pts = pts.RemoveDuplicate(tol)
        For i As Integer = 0 To pts.Count - 1 - 1
            Dim dim0 As New RotatedDimension(d, pts(i), pts(i + 1), p0, "", ds)
            If dim0.Measurement > tol Then Results.Add(dim0)
            If dim0.Measurement < Htext * 1.8 Then
                If deltaY AndAlso i > 0 Then DimensionSettings.SetVerticalMode(dim0, DimensionSettings.DimTextVerticalMode.Below)
            End If
            ' Dimtad 4 places text below the line, so deltaY alternates: a short dimension right
            ' after one moved below keeps its default placement.
            deltaY = Not dim0.Dimtad = 4
        Next
        Return Results
    End Function
    <Extension()>
    Public Function GroupByDist(ByRef brs As List(Of BlockReference), distance As Double) As List(Of List(Of BlockReference))
        Dim results As New List(Of List(Of BlockReference))
        Dim dB As New List(Of BlockReference)
        For Each br In brs
            If dB.Contains(br) Then Continue For
            Dim gr As New List(Of BlockReference) From {br}
            dB.Add(br)
            ' Grows the group transitively, repeating until no remaining reference is within
            ' distance of any member.
            Dim current As List(Of BlockReference) = brs.Except(dB).Where(Function(x) gr.Any(Function(x1) x.Position.DistanceTo(x1.Position) < distance)).ToList
            Do While current.Count > 0
                gr.Add(current)
                dB.AddRange(current)
                current = brs.Except(dB).Where(Function(x) gr.Any(Function(x1) x.Position.DistanceTo(x1.Position) < distance)).ToList
            Loop
            results.Add(gr)
        Next
        ' Every reference ends up in dB, so the caller's list returns empty.
        brs = brs.Except(dB).ToList
        Return results
    End Function

    Public Function GroupByDist1(ByRef brs As List(Of BlockReference), distance As Double) As List(Of List(Of BlockReference))
        Dim results As New List(Of List(Of BlockReference))
        Dim db As New List(Of BlockReference)
        For Each br In brs
            If db.Contains(br) Then Continue For
            ' Groups only around each unassigned seed, without chaining, so members can be up to
            ' twice distance apart; the seed joins at zero distance when distance is positive.
            Dim gr As List(Of BlockReference) = brs.Except(db).Where(Function(x) x.Position.Dist2d(br.Position) < distance).toList
            If gr.count > 0 Then results.Add(gr)
            db.addrange(gr)
        Next
        brs = brs.except(db).ToList
        Return results
    End Function
End Module
End Namespace
