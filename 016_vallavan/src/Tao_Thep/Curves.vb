' Extension helpers for 2D geometry on AutoCAD curves, points and extents. They cover curve length
' by concrete type, point and line distances, intersections and an even-odd point-in-polygon test.
' They also give named points on an extents box and build lightweight polylines from point lists
' or extents. AlignMaxLengthToXAxis relies on this module's Length and MiddleCenter, InsideP
' relies on Inside and the corner helpers, and every extents builder ends in the ParamArray
' FromVertexs. All extents point helpers except TopRight set Z to 0, and the polyline builders
' keep only X and Y.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Tao_Thep
Public Module Curves
    <Extension()>
    Public Function AlignMaxLengthToXAxis(cv As Curve) As Curve
        ' Explodes the curve and sorts the pieces by this module's Length, so the last element is
        ' the longest piece; the curve must yield at least one piece, or MaxLengthCv is Nothing
        ' when the rotation step uses it.
        Dim Curves = cv.Explode().ToList(Of Curve)(Nothing).OrderBy(Function(x) x.Length).ToList()
        Dim MaxLengthCv = Curves.LastOrDefault()
        Dim Result As Curve = cv.Clone()
        ' The clone is rotated about Z, through the centre of the longest piece's bounding box, by
        ' the angle GetAngleTo returns from that piece's start to its end; the original curve is
        ' not changed.
        Result.TransformBy(Matrix3d.Rotation(MaxLengthCv.StartPoint.GetAngleTo(MaxLengthCv.EndPoint), Vector3d.ZAxis, MiddleCenter(MaxLengthCv.Bounds.Value)))
        Return Result
    End Function
    <Extension()>
    Public Function IntersectWithE(e As Entity, other As Entity, its As Intersect) As Point3dCollection
        Dim result As New Point3dCollection
        ' A default Plane and zero graphics-system markers make the whole entities intersect;
        ' found points go into the new collection, which stays empty if there are none.
        e.IntersectWith(other, its, New Plane, result, IntPtr.Zero, IntPtr.Zero)
        Return result
    End Function

    <Extension()>
    Public Function MinDist(cv As Curve, p As Point3d, Optional extend As Boolean = False) As Double
        ' extend lets the closest point lie on the curve's extension past its ends.
        Return p.DistanceTo(cv.GetClosestPointTo(p, extend))
    End Function
    <Extension()>
    Public Function MinDist(p As Point3d, cv As Curve, Optional extend As Boolean = False) As Double
        ' Same as the overload above with the arguments swapped, so it can be called on a point.
        Return p.DistanceTo(cv.GetClosestPointTo(p, extend))
    End Function
    <Extension()>
    Public Function MinDist(p As Point3d, lineStart As Point3d, lineEnd As Point3d) As Double
        ' Gives the distance from p to the infinite line through both points in XY only, as the
        ' absolute cross product divided by the segment length. Example: p=(0,1) and line
        ' (0,0)-(2,0) give dx=2, dy=0 and |0*0 - 1*2|/2 = 1. A point past either end still
        ' measures to the line, not to the endpoint.
        Dim dx1 As Double = lineEnd.X - lineStart.X
        Dim dy1 As Double = lineEnd.Y - lineStart.Y
        Dim length1 As Double = Math.Sqrt(dx1 * dx1 + dy1 * dy1)
        ' Below 0.0001 the two points count as one, and the full 3D distance to lineStart is
        ' returned, which avoids dividing by a near-zero length.
        If length1 < 0.0001 Then
            'Đoạn 1 là điểm
            Return p.DistanceTo(lineStart)
        End If
        ' Công thức khoảng cách từ điểm đến đường thẳng
        Return Math.Abs((p.X - lineStart.X) * dy1 - (p.Y - lineStart.Y) * dx1) / length1
    End Function
    <Extension()>
    Public Function Any(pts As List(Of Point3d), pt As Point3d, tol As Double) As Boolean
        ' Uses strict less-than, so a point exactly tol away does not match; an empty list gives
        ' False.
        Return pts.Any(Function(x) x.DistanceTo(pt) < tol)
    End Function

    <Extension()>
    Public Function ToArray(pts As Point3dCollection) As Point3d()
        ' With Count - 1 as the upper bound the array holds exactly Count items; an empty
        ' collection gives an empty array.
        Dim Pt3ds As Point3d() = New Point3d(pts.Count - 1) {}
        pts.CopyTo(Pt3ds, 0)
        Return Pt3ds
    End Function
    <Extension()>
    Public Function Length(cv As Curve) As Double
        If cv Is Nothing Then Return 0

        ' These are exact type comparisons, so a class derived from one of these types skips its
        ' branch and reaches the Else part.
        If cv.GetType() = GetType(Line) Then
            Return TryCast(cv, Line).Length
        ElseIf cv.GetType() = GetType(Polyline) Then
            Return TryCast(cv, Polyline).Length
        ElseIf cv.GetType() = GetType(Polyline2d) Then
            Return TryCast(cv, Polyline2d).Length
        ElseIf cv.GetType() = GetType(Polyline3d) Then
            Return TryCast(cv, Polyline3d).Length
        ElseIf cv.GetType() = GetType(Arc) Then
            Return TryCast(cv, Arc).Length
        ElseIf cv.GetType() = GetType(Circle) Then
            ' The circumference is computed as 2πr; for example, radius 5 gives about 31.42.
            Return TryCast(cv, Circle).Radius * 2 * Math.PI
        Else
            ' Catches types derived from Circle that missed the exact match above.
            Dim circle As Circle = TryCast(cv, Circle)
            If circle IsNot Nothing Then
                Return circle.Radius * Math.PI * 2
            End If
            If cv.GetType() = GetType(Spline) Then
                Dim spline As Spline = TryCast(cv, Spline)
                ' The length is the distance along the spline between its start and end
                ' parameters; curve types not handled here, such as ellipses, return 0.
                Dim startParam = spline.GetDistanceAtParameter(spline.StartParam)
                Dim endParam = spline.GetDistanceAtParameter(spline.EndParam)
                Return endParam - startParam
            End If
        End If

        Return 0
    End Function

    <Extension()>
    Public Function Inside(testPoint As Point3d, polygon As Point3dCollection) As Boolean
        ' Uses even-odd ray casting: the flag flips for each edge that crosses the point's
        ' horizontal line to the left of the point, so an odd number of crossings leaves True.
        Dim intersectionsCount As Boolean = False
        ' j starts at the last vertex, so the first edge tested is the closing edge from the last
        ' vertex back to the first.
        Dim j As Integer = polygon.Count() - 1

        For i = 0 To polygon.Count() - 1
            ' The half-open test (< at one end, >= at the other) counts an edge only when it
            ' straddles the point's Y. A vertex shared by two edges is therefore counted once, and
            ' horizontal edges are skipped, which keeps the division below from dividing by zero.
            If polygon(i).Y < testPoint.Y AndAlso polygon(j).Y >= testPoint.Y OrElse
               polygon(j).Y < testPoint.Y AndAlso polygon(i).Y >= testPoint.Y Then

                ' Gives the X where the edge meets the point's Y. Example: for the square
                ' (0,0),(2,0),(2,2),(0,2) and point (1,1), only the edges at x=2 and x=0 straddle
                ' Y=1; 0 < 1 flips the flag once and 2 does not, so the result is True.
                If polygon(i).X + (testPoint.Y - polygon(i).Y) / (polygon(j).Y - polygon(i).Y) * (polygon(j).X - polygon(i).X) < testPoint.X Then
                    intersectionsCount = Not intersectionsCount
                End If
            End If
            j = i
        Next
        Return intersectionsCount
    End Function
    <Extension()>
    Public Function InsideP(pt As Point3d, ext2 As Extents3d) As Boolean
        ' The corners are listed in ring order around the box, and only their X and Y take part in
        ' the test.
        Return pt.Inside(New Point3dCollection() From {ext2.MaxPoint, ext2.TopLeft, ext2.MinPoint, ext2.BottomRight})
    End Function
    ''' <summary>
    ''' Returns center point of Extents.
    ''' </summary>
    ''' <param name="ext">Extents.</param>
    ''' <returns>Middle Point</returns>
    <Extension()>
    Public Function MiddleCenter(ext As Extents3d) As Point3d
        ' Z is set to 0 here, as in the other extents helpers below except TopRight.
        Return New Point3d(0.5 * (ext.MaxPoint.X + ext.MinPoint.X), 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
    End Function

    ''' <summary>
    ''' Returns middle-left point of Extents.
    ''' </summary>
    ''' <param name="ext">Extents.</param>
    ''' <returns>Middle-Left Point</returns>
    <Extension()>
    Public Function MiddleLeft(ext As Extents3d) As Point3d
        Return New Point3d(ext.MinPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
    End Function

    ''' <summary>
    ''' Returns middle-right point of Extents.
    ''' </summary>
    ''' <param name="ext">Extents.</param>
    ''' <returns>Middle-Right Point</returns>
    <Extension()>
    Public Function MiddleRight(ext As Extents3d) As Point3d
        Return New Point3d(ext.MaxPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
    End Function
    ''' <summary>
    ''' Returns top-left point of Extents.
    ''' </summary>
    ''' <param name="ext">Extents.</param>
    ''' <returns>Top-Left Point</returns>
    <Extension()>
    Public Function TopLeft(ext As Extents3d) As Point3d
        Return New Point3d(ext.MinPoint.X, ext.MaxPoint.Y, 0)
    End Function
    ''' <summary>
    ''' Returns top-center point of Extents.
    ''' </summary>
    ''' <param name="ext">Extents.</param>
    ''' <returns>Top-Center Point</returns>
    <Extension()>
    Public Function TopCenter(ext As Extents3d) As Point3d
        Return New Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MaxPoint.Y, 0)
    End Function

    ''' <summary>
    ''' Returns bottom-center point of Extents.
    ''' </summary>
    ''' <param name="ext">Extents.</param>
    ''' <returns>Bottom-Center Point</returns>
    <Extension()>
    Public Function BottomCenter(ext As Extents3d) As Point3d
        Return New Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MinPoint.Y, 0)
    End Function

    ''' <summary>
    ''' Returns top-right point of Extents.
    ''' </summary>
    ''' <param name="ext">Extents.</param>
    ''' <returns>Top-Right Point</returns>
    <Extension()>
    Public Function TopRight(ext As Extents3d) As Point3d
        ' Returns MaxPoint as it is, so its Z is kept rather than set to 0.
        Return ext.MaxPoint
    End Function

    ''' <summary>
    ''' Returns bottom-right point of Extents.
    ''' </summary>
    ''' <param name="ext">Extents.</param>
    ''' <returns>Bottom-Right Point</returns>
    <Extension()>
    Public Function BottomRight(ext As Extents3d) As Point3d
        Return New Point3d(ext.MaxPoint.X, ext.MinPoint.Y, 0)
    End Function

    <Extension()>
    Public Function FromVertexs(pts As Point3dCollection) As Polyline
        Dim pline As Polyline = Nothing
        Dim num As Int32
        ' Fewer than two points give Nothing, so callers must check the result.
        If pts.Count > 1 Then
            pline = New Polyline(pts.Count)
            num = 0

            For Each pt3d As Point3d In pts
                Dim pt As Point3d = pt3d
                ' Interlocked.Increment runs first and raises num, then num - 1 gives the old
                ' value, so Min yields 0, 1, 2 and so on; each vertex is appended in input order,
                ' with Z dropped and widths and bulge set to 0.
                pline.AddVertexAt(System.Math.Min(System.Threading.Interlocked.Increment(num), num - 1), New Point2d(pt.X, pt.Y), 0, 0, 0)
            Next pt3d
        End If
        Return pline
    End Function

    Public Function FromVertexs(ParamArray pts As Point3d()) As Polyline
        Dim pline As Polyline = Nothing
        ' Same rule as the collection overload: fewer than two points give Nothing.
        If pts.Length > 1 Then
            pline = New Polyline()
            Dim num As Int32 = 0

            For Each pt3d As Point3d In pts
                Dim pt As Point3d = pt3d
                pline.AddVertexAt(System.Math.Min(System.Threading.Interlocked.Increment(num), num - 1), New Point2d(pt.X, pt.Y), 0, 0, 0)
            Next pt3d
        End If
        Return pline
    End Function

    <Extension()>
    Public Function ToPolyline(ext As Extents3d) As Polyline
        ' Gives the same result as FromExtents.
        Return FromExtents(ext.MinPoint, ext.MaxPoint)
    End Function

    <Extension()>
    Public Function FromExtents(ext As Extents3d) As Polyline
        Return FromExtents(ext.MinPoint, ext.MaxPoint)
    End Function
    <Extension()>
    Public Function FromExtents(ByVal MinPoint As Point3d, ByVal MaxPoint As Point3d) As Polyline
        ' The five points run min, top-left, max, bottom-right and back to min, so the repeated
        ' first vertex closes the outline; FromVertexs then drops every Z.
        Return FromVertexs(New Point3d() {MinPoint, New Point3d(MinPoint.X, MaxPoint.Y, 0), MaxPoint, New Point3d(MaxPoint.X, MinPoint.Y, 0), MinPoint})
    End Function

End Module
End Namespace
