' Finds points where curves meet, keeping only points within a tolerance of both curves and
' merging points closer together than that tolerance. Intersects visits every pair of curves, gets
' each pair's points from IntersectWithTol, and adds a point only if Contains finds no earlier
' point near it. IntersectWithTol takes the crossings of both curves extended at both ends, then
' keeps those whose MinDist to each real curve is below tol. So curves that stop just short of
' meeting, with a gap under tol, still give a point.
Imports sxcad.Cad_Utils
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Namespace Mat_Bang_Dam
Module TimGiaoCat
    Public Function Intersects(dbs As DBObjectCollection, Optional tol As Double = 0.001) As Point3dCollection
        Dim pts As New Point3dCollection()
        ' Each unordered pair is tested once. With fewer than two items the result is empty.
        For i As Integer = 0 To dbs.Count - 1 - 1
            For j As Integer = i + 1 To dbs.Count - 1
                Dim e As Curve = TryCast(dbs(i), Curve)
                Dim other As Curve = TryCast(dbs(j), Curve)
                ' Items that are not Curve objects are skipped and add no points.
                If e Is Nothing OrElse other Is Nothing Then Continue For
                For Each pt As Point3d In IntersectWithTol(e, other, tol)
                    ' A point shared by several pairs is kept only once, compared within tol.
                    If Not Contains(pts, pt, tol) Then pts.Add(pt)
                Next
            Next
        Next
        Return pts
    End Function
    ''' <summary>
    ''' Same pairwise search for a list already typed as curves, so no type check is made and tol
    ''' has no default.
    ''' </summary>
    Public Function Intersects(dbs As List(Of Curve), tol As Double) As Point3dCollection
        Dim pts As New Point3dCollection()
        For i As Integer = 0 To dbs.Count - 1 - 1
            For j As Integer = i + 1 To dbs.Count - 1
                Dim e As Curve = dbs(i)
                Dim other As Curve = dbs(j)
                For Each pt As Point3d In IntersectWithTol(e, other, tol)
                    If Not Contains(pts, pt, tol) Then pts.Add(pt)
                Next
            Next
        Next
        Return pts
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function IntersectWithTol(e As Curve, other As Curve, tol As Double) As Point3dCollection
        ' Extension also finds crossings past the curve ends, so a line ending 0.0005 short of
        ' another, with tol 0.001, still gives a point, while one ending 0.01 short is dropped by
        ' the next line.
        Dim pts1 As List(Of Point3d) = ToList(IntersectWith(e, other, Intersect.ExtendBoth))
        Dim pts As List(Of Point3d) = (From x In pts1 Where MinDist(e, x) < tol AndAlso MinDist(other, x) < tol).ToList()
        If pts Is Nothing OrElse Not pts.Any() Then Return New Point3dCollection()
        Return New Point3dCollection(pts.ToArray())
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function IntersectWith(e As Entity, other As Entity, its As Intersect) As Point3dCollection
        Dim pts As New Point3dCollection()
        e.IntersectWith(other, its, New Plane(), pts, IntPtr.Zero, IntPtr.Zero)
        Return pts
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function MinDist(cv As Curve, p As Point3d, Optional extend As Boolean = False) As Double
        ' extend False measures to the curve itself, not to its extension.
        Return p.DistanceTo(cv.GetClosestPointTo(p, extend))
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function MinDist(p As Point3d, cv As Curve, Optional extend As Boolean = False) As Double
        Return p.DistanceTo(cv.GetClosestPointTo(p, extend))
    End Function

    Public Function Contains(pts As Point3dCollection, pt As Point3d, tol As Double) As Boolean
        ' The collection is copied to a list on each call, so every check scans all points found
        ' so far.
        Return Any(ToList(pts), pt, tol)
    End Function
    Public Function Any(pts As List(Of Point3d), pt As Point3d, tol As Double) As Boolean
        ' This uses strict less-than, so a point exactly tol away counts as distinct.
        Return pts.Any(Function(x) x.DistanceTo(pt) < tol)
    End Function
    Public Function ToList(pts As Point3dCollection) As List(Of Point3d)
        Return New List(Of Point3d)(pts.ToArray())
    End Function
End Module
End Namespace
