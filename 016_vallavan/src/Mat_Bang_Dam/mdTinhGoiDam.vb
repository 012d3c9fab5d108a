' Finds the beams that support each end of a group of beams, and the bearing distance at each end.
' TinhGoiDam sorts the group and runs one axis line through all of it. IntersectWithInside
' collects where that line crosses the boundary curves. Each beam end is then matched to a support
' beam and to the pair of crossings around it. The beams are updated in place (G1/G2, BA/BB,
' B1A/B1B) and returned in sorted order.
Imports vallavan.System
Imports quameLin
Imports vallavan.Cao_Do
Imports dorreVel.ModuleVe2D
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.InsideSTEEL
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Colors
Imports vallavan.Bar_Rebar
Imports Autodesk.AutoCAD.Runtime

Namespace Mat_Bang_Dam
Public Module mdTinhGoiDam
    ''' <summary>
    ''' Beams listed in Beam.Items are never chosen as supports. When the list is empty or fewer
    ''' than two bounds are given, the sorted list comes back with no beam changed.
    ''' </summary>
    Public Function TinhGoiDam(input_allbeams As List(Of BeamInfor), Beam As BeamInfor, bounds As List(Of Curve)) As List(Of BeamInfor)
        '===input_allbeams la tat ca cac dam can de lay goi dam G1 va G2 ===
        Dim a As List(Of BeamInfor)
        ' Midpoints are rounded to 2 decimals so that beams differing only by float noise in X are
        ' then ordered by Y. The first and last entries define the axis.
        Dim s = input_allbeams.OrderBy(Function(x) Math.Round(Point3dExtensions.MidPointTo(x.P01, x.P02, 0.5).X, 2)
                  ).ThenBy(Function(x) Math.Round(Point3dExtensions.MidPointTo(x.P01, x.P02, 0.5).Y, 2)).ToList()
        If s.Count > 0 AndAlso bounds.Count > 1 Then
            Dim axisLine = New Line(s.FirstOrDefault.P01, s.LastOrDefault.P02)
            ' Reflects the end across the start. For a start of (0,0) and an end of (100,0), eq is
            ' (-100,0), a point beyond the start side used later to order crossings along the
            ' axis.
            Dim eq = axisLine.StartPoint + axisLine.EndPoint.GetVectorTo(axisLine.StartPoint)
            If axisLine.Length > 10 Then
                Dim lspPt = IntersectWithInside(
                            e:=axisLine, dbs:=bounds, max:=700, tol:=0.001
                )

                For Each b In s
                    b.G1 = s.Except(Beam.Items).FirstOrDefault(Function(x) Maths.Eq(Point3dExtensions.Dist2d(x.P01, b.P01), 0, 0.1) OrElse Maths.Eq(Point3dExtensions.Dist2d(x.P02, b.P01), 0, 0.1))
                    ' The fallback accepts a beam whose line passes within 0.1 of b.P01 with both
                    ' of its ends more than 10 away, meaning b frames into the middle of that
                    ' beam.
                    If b.G1 Is Nothing Then b.G1 = s.Except(Beam.Items).FirstOrDefault(Function(x) Maths.Eq((TimGiaoCat.MinDist(x.Line, b.P01, False)), 0, 0.1) AndAlso (Point3dExtensions.Dist2d(x.Line.StartPoint, b.P01) > 10) AndAlso (Point3dExtensions.Dist2d(x.Line.EndPoint, b.P01) > 10))
                    If Not b.G1 Is Nothing Then
                        ' An unparsable Dx gives 0.
                        b.BA = b.G1.B : b.B1A = Maths.ToDouble(b.G1.Dx, 0)
                        EDs.Princ(Beam.Name & " b.G1=" & b.G1.BxH, "")
                    Else
                        EDs.Princ(Beam.Name & " b.G1=null", "")
                    End If
                    b.G2 = s.Except(Beam.Items).FirstOrDefault(Function(x) Maths.Eq(Point3dExtensions.Dist2d(x.P01, b.P02), 0, 0.1) OrElse Maths.Eq(Point3dExtensions.Dist2d(x.P02, b.P02), 0, 0.1))
                    If b.G2 Is Nothing Then b.G2 = s.Except(Beam.Items).FirstOrDefault(Function(x) Maths.Eq((TimGiaoCat.MinDist(x.Line, b.P02, False)), 0, 0.1) AndAlso (Point3dExtensions.Dist2d(x.Line.StartPoint, b.P02) > 10) AndAlso (Point3dExtensions.Dist2d(x.Line.EndPoint, b.P02) > 10))
                    If Not b.G2 Is Nothing Then
                        b.BB = b.G2.B : b.B1B = Maths.ToDouble(b.G2.Dx, 0)
                        EDs.Princ(Beam.Name & " b.G2=" & b.G2.BxH, "")
                    Else
                        EDs.Princ(Beam.Name & " b.G2=" & "null", "")
                    End If

                    EDs.Princ(vbCrLf & " beam " & Beam.Name & " " & s.IndexOf(b), "")
                    ' Only crossings within 700 of an end count. Each end needs at least two of
                    ' them, so it can be bracketed by a pair.
                    Dim p01 As List(Of Point3d) = lspPt.Where(Function(x) Point3dExtensions.Dist2d(x, b.P01) < 700).ToList
                    Dim p02 As List(Of Point3d) = lspPt.Where(Function(x) Point3dExtensions.Dist2d(x, b.P02) < 700).ToList
                    If Not (Point3dExtensions.Dist2d(b.P01, b.P02) < 10) AndAlso p01.Count >= 2 AndAlso p02.Count >= 2 Then
                        Dim p1 = Point3dExtensions.Near(b.P01, p01)
                        If p01.Any(Function(x) Point3dExtensions.Dist2d(x, p1) > 10) Then
                            ' The partner is the closest crossing more than 10 from p1. This keeps
                            ' near-duplicate points from forming a zero-width pair.
                            Dim p2 = p01.Where(Function(x) Point3dExtensions.Dist2d(x, p1) > 10).OrderBy(Function(x) Point3dExtensions.Dist2d(x, p1)).FirstOrDefault
                            Dim p4 = Point3dExtensions.Near(b.P02, p02)
                            If p02.Any(Function(x) Point3dExtensions.Dist2d(x, p4) > 10) Then
                                Dim p3 = p02.Where(Function(x) Point3dExtensions.Dist2d(x, p4) > 10).OrderBy(Function(x) Point3dExtensions.Dist2d(x, p4)).FirstOrDefault()

                                EDs.Princ("p1234=" & EDs.ToXY(p1, p2, p4, p3), "")
                                Dim pts = New List(Of Point3d)({p1, p2, p4, p3})
                                ' After sorting by distance from eq, the four points run along the
                                ' axis from its start. This reassigns them so that p1/p2 and p4/p3
                                ' become consecutive pairs in that order.
                                pts = pts.OrderBy(Function(x) Point3dExtensions.Dist2d(x, eq)).ToList()
                                p1 = pts(0) : p2 = pts(1) : p4 = pts(2) : p3 = pts(3)
                                EDs.Princ(" before B1A/B1B=" & b.B1A.ToString & "/" & b.B1B.ToString, "")
                                ' When InsideP places the beam end within its pair, the measured
                                ' distance to p1, rounded to a whole unit, replaces the width
                                ' taken from the support beam.
                                If InsertSteelBlocks.InsideP(b.P01, p1, p2, 0.001) Then b.B1A = Math.Round(Point3dExtensions.Dist2d(p1, b.P01), 0)
                                If InsertSteelBlocks.InsideP(b.P02, p4, p3, 0.001) Then b.B1B = Math.Round(Point3dExtensions.Dist2d(p4, b.P02), 0)
                                EDs.Princ(" after B1A/B1B=" & b.B1A.ToString & "/" & b.B1B.ToString, "")
                            End If
                        End If
                    End If
                Next
            End If
            ' The axis line is only a temporary entity and is never added to a drawing, so it is
            ' disposed here.
            axisLine.Dispose()
        End If

        a = s
        Return a
    End Function
    Public Function IntersectWithInside(ByVal e As Entity, ByVal dbs As List(Of Curve), ByVal max As Double, Optional tol As Double = 0.001) As List(Of Point3d)
        Dim pts As New List(Of Point3d)
        For Each o As Curve In dbs
            ' Skips the entity itself when it also appears in the curve list.
            If e = o Then Continue For
            Dim ptss As New Point3dCollection()
            ' ExtendBoth intersects the infinite extensions of both objects. This can report
            ' points far outside either one.
            e.IntersectWith(o, Intersect.ExtendBoth, ptss, IntPtr.Zero, IntPtr.Zero)
            For Each pt As Point3d In ptss
                ' Keeps only points within 700 of the curve itself. Points closer than tol to one
                ' already kept are dropped as duplicates.
                If TimGiaoCat.MinDist(o, pt, False) < 700 AndAlso Not pts.Any(Function(x) x.DistanceTo(pt) < tol) Then pts.Add(pt)
            Next
        Next
        Return pts
    End Function

End Module
End Namespace
