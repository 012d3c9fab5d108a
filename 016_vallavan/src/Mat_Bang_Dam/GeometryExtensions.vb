' Geometry helpers for AutoCAD: named points and sizes of an Extents3d, offset and containment
' tests, point moves, mirrors, rotations and scales built from Matrix3d, and comparisons of curve
' boundaries. GetPoint maps an ExtentsAlign value onto the named-point functions. The corner lists
' from GetBound and CoordinatesFull feed polygon work such as selection and the segment-crossing
' test in CrossP. Most named points are built with Z set to 0, while BottomLeft, TopRight and
' Center1 take Z from the extents, so mixing them on boxes away from Z 0 gives points at different
' heights.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Namespace Mat_Bang_Dam
Module GeometryExtensions

    <Extension()>
    Public Function GetOffset(ext As Extents3d, d As Double) As Extents3d
        Dim eds As New Extents3d(ext.MinPoint.Move(-d, -d), ext.MaxPoint.Move(d, d))
        Return eds
    End Function

    Public Enum ExtentsAlign
        MiddleLeft
        MiddleRight
        MiddleCenter
        BottomLeft
        BottomCenter
        BottomRight
        TopLeft
        TopRight
        TopCenter
    End Enum

    <Extension()>
    Public Function GetPoint(Extent As Extents3d, nal As ExtentsAlign) As Point3d
        ' Center1 averages the corners' Z, unlike MiddleCenter below, which fixes Z at 0. For a
        ' box from (0,0,2) to (4,2,6), GetPoint gives (2,1,4) where MiddleCenter gives (2,1,0).
        Dim p As Point3d = Extent.Center1

        If nal = ExtentsAlign.BottomLeft Then
            p = Extent.BottomLeft

        ElseIf nal = ExtentsAlign.BottomCenter Then
            p = Extent.BottomCenter

        ElseIf nal = ExtentsAlign.BottomRight Then
            p = Extent.BottomRight

        ElseIf nal = ExtentsAlign.TopLeft Then
            p = Extent.TopLeft

        ElseIf nal = ExtentsAlign.TopCenter Then
            p = Extent.TopCenter

        ElseIf nal = ExtentsAlign.TopRight Then
            p = Extent.TopRight

        ElseIf nal = ExtentsAlign.MiddleLeft Then
            p = Extent.MiddleLeft


        ElseIf nal = ExtentsAlign.MiddleRight Then
            p = Extent.MiddleRight

        End If

        Return p
    End Function

#Region "Extents3d"

    <Extension()>
    Public Function MiddleCenter(ext As Extents3d) As Point3d
        Dim p As New Point3d(0.5 * (ext.MaxPoint.X + ext.MinPoint.X), 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
        Return p
    End Function
    <Extension()>
    Public Function MiddleCenter(ext As Entity) As Point3d
        ' Bounds is a nullable Extents3d, so reading Value throws for an entity without bounds.
        Return ext.Bounds.Value.MiddleCenter
    End Function


    <Extension()>
    Public Function MiddleLeft(ext As Extents3d) As Point3d
        Dim p As New Point3d(ext.MinPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
        Return p
    End Function

    <Extension()>
    Public Function MiddleRight(ext As Extents3d) As Point3d
        Dim p As New Point3d(ext.MaxPoint.X, 0.5 * (ext.MinPoint.Y + ext.MaxPoint.Y), 0)
        Return p
    End Function

    <Extension()>
    Public Function TopLeft(ext As Extents3d) As Point3d
        Dim p As New Point3d(ext.MinPoint.X, ext.MaxPoint.Y, 0)
        Return p
    End Function

    <Extension()>
    Public Function TopCenter(ext As Extents3d) As Point3d
        Dim p As New Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MaxPoint.Y, 0)
        Return p
    End Function

    <Extension()>
    Public Function BottomCenter(ext As Extents3d) As Point3d
        Dim p As New Point3d(0.5 * (ext.MinPoint.X + ext.MaxPoint.X), ext.MinPoint.Y, 0)
        Return p
    End Function

    <Extension()>
    Public Function TopRight(ext As Extents3d) As Point3d
        Return ext.MaxPoint
    End Function

    <Extension()>
    Public Function BottomRight(ext As Extents3d) As Point3d
        Dim p As New Point3d(ext.MaxPoint.X, ext.MinPoint.Y, 0)
        Return p
    End Function

    <Extension()>
    Public Function GetBound(ext As Extents3d) As Point3dCollection
        ' Four corners counterclockwise from the minimum, not closed; CoordinatesFull below runs
        ' the other way and repeats its first point.
        Return New Point3dCollection From {ext.MinPoint, ext.BottomRight, ext.MaxPoint, ext.TopLeft}
    End Function

    <Extension()>
    Public Function BottomLeft(ext As Extents3d) As Point3d
        ' Like TopRight, this returns the stored corner with its own Z.
        Return ext.MinPoint
    End Function

#End Region

#Region "Point3d"
    <Extension()>
    Public Function Move(p As Point3d, v3d As Vector3d) As Point3d
        Return (p + v3d)
    End Function
    <Extension()>
    Public Function Move(p As Point3d, p1 As Point3d) As Point3d
        ' Treats p1 as an offset and adds it componentwise: (1,2,0) moved by (3,4,1) gives
        ' (4,6,1).
        Dim pb As New Point3d(p.X + p1.X, p.Y + p1.Y, p.Z + p1.Z)
        Return pb
    End Function

    <Extension()>
    Public Function Move(p As Point3d, p1 As Point3d, p2 As Point3d) As Point3d
        ' Moves by the vector from p1 to p2: with p1 (1,1,0) and p2 (4,5,0), the origin becomes
        ' (3,4,0).
        Return p.TransformBy(Matrix3d.Displacement(p1.GetVectorTo(p2)))
    End Function

    <Extension()>
    Public Function Mirroring(p As Point3d, p1 As Point3d, p2 As Point3d) As Point3d
        ' Mirrors across the line through p1 and p2, which must differ to define it; for points
        ' and a line in the XY plane this is the ordinary 2D reflection.
        Return p.TransformBy(Matrix3d.Mirroring(New Line3d(p1, p2)))
    End Function

    <Extension()>
    Public Function Mirroring(p As Point3d, pcenter As Point3d) As Point3d
        ' Point reflection through pcenter, giving 2·pcenter − p: (1,2,0) about the origin becomes
        ' (-1,-2,0).
        Return p.TransformBy(Matrix3d.Mirroring(pcenter))
    End Function

    <Extension()>
    Public Function MirroringX(p As Point3d, x As Double) As Point3d
        ' Reflects across the vertical line X = x; the second point at Y 10000 only sets the
        ' direction. With x = 5, (2,3,0) becomes (8,3,0).
        Return p.TransformBy(Matrix3d.Mirroring(New Line3d(New Point3d(x, 0, 0), New Point3d(x, 10000, 0))))
    End Function


    <Extension()>
    Public Function MirroringY(p As Point3d, y As Double) As Point3d
        ' Reflects across the horizontal line Y = y: with y = 1, (4,3,0) becomes (4,-1,0).
        Return p.TransformBy(Matrix3d.Mirroring(New Line3d(New Point3d(0, y, 0), New Point3d(10000, y, 0))))
    End Function

    <Extension()>
    Public Function Rotate(p As Point3d, center As Point3d, angle As Double) As Point3d
        ' angle is in radians, counterclockwise about the Z axis through center: (1,0,0) turned
        ' about the origin by π/2 becomes (0,1,0).
        Return p.TransformBy(Matrix3d.Rotation(angle, Vector3d.ZAxis, center))
    End Function
    <Extension()>
    Public Function Scale(p As Point3d, center As Point3d, sc As Double) As Point3d
        ' Uniform scaling about center: with sc = 2 and center (1,1,0), (2,3,0) becomes (3,5,0).
        Return p.TransformBy(Matrix3d.Scaling(sc, center))
    End Function

#End Region

#Region "End Code Mod Extract"
    <Extension()>
    Public Function Center1(ext As Extents3d) As Point3d
        Return ext.MaxPoint.MidPointTo(ext.MinPoint)
    End Function

    <Extension()>
    Public Function Inside(ext As Extents3d, extother As Extents3d) As Boolean

        ' True when ext lies within extother, edges included, comparing X and Y only; (1,1)-(2,2)
        ' is inside both (0,0)-(5,5) and itself.
        Return extother.MinPoint.X <= ext.MinPoint.X _
           AndAlso extother.MinPoint.Y <= ext.MinPoint.Y _
           AndAlso extother.MaxPoint.X >= ext.MaxPoint.X _
           AndAlso extother.MaxPoint.Y >= ext.MaxPoint.Y

    End Function


    <Extension()>
    Public Function Inside(ext As Point3d, p1 As Point3d, p2 As Point3d, Optional ByVal checkvalue As Double = 0.000001) As Boolean

        ' The two distances add up to the segment length only for points on the segment p1–p2. For
        ' p1 (0,0) and p2 (2,0), the point (1,0) gives 1+1 = 2, while (1,1) gives about 2.83.
        ' Distances are 3D, so a point off the plane of the segment fails.
        Return Maths.Eq(ext.DistanceTo(p1) + ext.DistanceTo(p2), p1.DistanceTo(p2), checkvalue)

    End Function

    <Extension()>
    Public Function Inside(ext As Point3d, extother As Extents3d) As Boolean

        ' Edges count as inside, and Z is ignored.
        Return extother.MinPoint.X <= ext.X _
           AndAlso extother.MinPoint.Y <= ext.Y _
           AndAlso extother.MaxPoint.X >= ext.X _
           AndAlso extother.MaxPoint.Y >= ext.Y

    End Function

    <Extension()>
    Public Function Width(ext As Extents3d) As Double
        Return ext.MaxPoint.X - ext.MinPoint.X
    End Function

    <Extension()>
    Public Function Height(ext As Extents3d) As Double
        Return ext.MaxPoint.Y - ext.MinPoint.Y
    End Function

    <Extension()>
    Public Function CoordinatesFull(ext As Extents3d) As List(Of Point3d)
        ' Closed clockwise outline of five points that starts and ends at the minimum corner;
        ' because the last point repeats the first, SelectCrossingPolygon appends nothing.
        Return New List(Of Point3d) From {
            ext.MinPoint,
            ext.TopLeft,
            ext.MaxPoint,
            ext.BottomRight,
            ext.MinPoint}
    End Function

    <Extension()>
    Public Function CrossP(ext1 As Extents3d, ext2 As Extents3d) As Boolean

        ' Each path walks the outline max, top-left, min, bottom-right, back to max, then goes
        ' from max to the center to min. Its segments are therefore the four edges plus the
        ' max-to-min diagonal split at the center, so a box lying across the other box's diagonal
        ' can register a crossing even when no edges meet.
        Dim pp1 As New List(Of Point3d) From {
            ext1.MaxPoint,
            ext1.TopLeft,
            ext1.MinPoint,
            ext1.BottomRight,
            ext1.MaxPoint,
            ext1.Center1,
            ext1.MinPoint}
        Dim pp2 As New List(Of Point3d) From {
            ext2.MaxPoint,
            ext2.TopLeft,
            ext2.MinPoint,
            ext2.BottomRight,
            ext2.MaxPoint,
            ext2.Center1,
            ext2.MinPoint}

        Return CrossP(pp1, pp2)

    End Function

    <Extension()>
    Public Function CrossP(ext1 As IEnumerable(Of Point3d), ext2 As IEnumerable(Of Point3d)) As Boolean

        Dim lst1 As List(Of Point3d) = ext1.ToList
        Dim lst2 As List(Of Point3d) = ext2.ToList
        Dim p1 As Point3d = Nothing
        For i = 0 To lst1.Count - 1 - 1
            For j = 0 To lst2.Count - 1 - 1
                If lst1(i).CrossP(lst1(i + 1), lst2(j), lst2(j + 1), p1) Then
                    Return True
                End If
            Next
        Next

        Return False

    End Function

#End Region

    ''' <summary>Width and height of an entity's bounds (0 without bounds), as Tao_Thep's DBObject helpers give them.</summary>
    <Extension()>
    Public Function Width(d As DBObject) As Double
        Return Tao_Thep.DBObjectCollectionExtensions.Width(d)
    End Function

    <Extension()>
    Public Function Height(d As DBObject) As Double
        Return Tao_Thep.DBObjectCollectionExtensions.Height(d)
    End Function

    ''' <summary>The region both closed curves cover, or Nothing when their bounds or areas do not overlap.</summary>
    <Extension()>
    Public Function Intersection(cv As Curve, other As Curve) As Region
        ' Missing curves or bounds are rejected first, then boxes that are apart or only share an
        ' edge (the tests use >=), all before any region work.
        If cv Is Nothing OrElse other Is Nothing OrElse Not cv.Bounds.HasValue OrElse Not other.Bounds.HasValue Then Return Nothing
        Dim e1 = cv.Bounds.Value, e2 = other.Bounds.Value
        If e1.MinPoint.X >= e2.MaxPoint.X OrElse e2.MinPoint.X >= e1.MaxPoint.X OrElse e1.MinPoint.Y >= e2.MaxPoint.Y OrElse e2.MinPoint.Y >= e1.MaxPoint.Y Then Return Nothing
        Try
            ' Regions are built from clones of the curves. A curve that yields no region makes
            ' this line fail, and the Catch returns Nothing.
            Dim r1 = TryCast(Region.CreateFromCurves(New DBObjectCollection From {cv.Clone()})(0), Region)
            Dim r2 = TryCast(Region.CreateFromCurves(New DBObjectCollection From {other.Clone()})(0), Region)
            ' BooleanOperation changes r1 in place to the shared area; r1 is a new object outside
            ' any database and, when returned, belongs to the caller.
            r1.BooleanOperation(BooleanOperationType.BoolIntersect, r2)
            ' An area of 0.000001 or less, as for shapes touching only along a line, counts as no
            ' overlap.
            Return If(r1.Area > 0.000001, r1, Nothing)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>Same curve type, length, bounds and (closed) area within tol: the same boundary drawn twice.</summary>
    <Extension()>
    Public Function IsEqual(cv As Curve, other As Curve, Optional tol As Double = 0.001) As Boolean
        ' Two Nothing curves are equal; a single Nothing is not.
        If cv Is Nothing OrElse other Is Nothing Then Return cv Is other
        ' Types must match exactly, so curves of different classes never compare equal, even with
        ' the same shape.
        If cv.GetType() IsNot other.GetType() OrElse Not cv.Bounds.HasValue OrElse Not other.Bounds.HasValue Then Return False
        Dim t As New Tolerance(tol, tol)
        If Not cv.Bounds.Value.MinPoint.IsEqualTo(other.Bounds.Value.MinPoint, t) OrElse Not cv.Bounds.Value.MaxPoint.IsEqualTo(other.Bounds.Value.MaxPoint, t) Then Return False
        If Math.Abs(cv.GetDistanceAtParameter(cv.EndParam) - other.GetDistanceAtParameter(other.EndParam)) > tol Then Return False
        ' Area is compared only when cv is closed, with the tolerance scaled by length: length 40
        ' with tol 0.001 allows 0.04, so areas 100 and 100.02 match. Start point and direction are
        ' not compared, so a reversed copy also matches.
        Return Not cv.Closed OrElse Math.Abs(cv.Area - other.Area) <= tol * Math.Max(1, cv.GetDistanceAtParameter(cv.EndParam))
    End Function
End Module

End Namespace
