' Finds intersection points among a set of curves. Each unordered pair is intersected with both
' curves extended, and only points lying within tol of both actual curves are kept. A candidate is
' skipped when Mat_Bang_Dam.TimGiaoCat.Contains reports it for the result so far. The pairwise
' Intersects default to tol 0.001 and pass it on, while a direct IntersectWith call defaults to
' 0.0001.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Cot
Module TimGiaoCats
    ''' <summary>
    ''' Visits each pair i&lt;j once, e.g. three items give (0,1),(0,2),(1,2); fewer than two items
    ''' yield an empty collection.
    ''' </summary>
    Public Function Intersects(dbs As DBObjectCollection, Optional tol As Double = 0.001) As Point3dCollection
        Dim result As Point3dCollection = New Point3dCollection()
        For i As Integer = 0 To dbs.Count - 1 - 1
            For j = i + 1 To dbs.Count - 1
                Dim cv1 As Curve = TryCast(dbs(i), Curve)
                Dim cv2 As Curve = TryCast(dbs(j), Curve)

                For Each pt As Point3d In IntersectWith(cv1, cv2, tol)
                    If Mat_Bang_Dam.TimGiaoCat.Contains(result, pt, tol) Then Continue For
                    result.Add(pt)
                Next
            Next
        Next

        Intersects = result
    End Function

    ''' <summary>
    ''' Same pairwise scan over an already typed list of curves.
    ''' </summary>
    Public Function Intersects(dbs As List(Of Curve), Optional tol As Double = 0.001) As Point3dCollection
        Dim result As Point3dCollection = New Point3dCollection()
        For i As Integer = 0 To dbs.Count - 1 - 1
            For j = i + 1 To dbs.Count - 1
                Dim cv1 As Curve = dbs(i)
                Dim cv2 As Curve = dbs(j)

                For Each pt As Point3d In IntersectWith(cv1, cv2, tol)
                    If Mat_Bang_Dam.TimGiaoCat.Contains(result, pt, tol) Then Continue For
                    result.Add(pt)
                Next
            Next
        Next

        Intersects = result
    End Function

    Public Function IntersectWith(e As Curve, other As Curve, Optional tol As Double = 0.0001) As Point3dCollection
        ' ExtendBoth also yields crossings of the curves' extensions. The MinDist filter (extend
        ' False) then keeps only points within tol of both real curves.
        Dim pts = Mat_Bang_Dam.TimGiaoCat.ToList(IntersectWith1(e, other, Intersect.ExtendBoth))
        Dim ret = pts.Where(Function(x) MinDist(e, x) < tol AndAlso MinDist(other, x) < tol).ToList
        If ret IsNot Nothing AndAlso ret.Any Then
            Return New Point3dCollection(ret.ToArray)
        End If

        ' No surviving point gives a new empty collection rather than Nothing.
        Return New Point3dCollection
    End Function

    Public Function IntersectWith1(e As Entity, other As Entity, its As Intersect) As Point3dCollection
        Dim collect As Point3dCollection = New Point3dCollection()
        ' New Plane is the XY plane through the origin, and IntPtr.Zero for both GS markers
        ' intersects the whole entities.
        e.IntersectWith(other, its, New Plane, collect, IntPtr.Zero, IntPtr.Zero)
        IntersectWith1 = collect
    End Function

    ''' <summary>
    ''' Distance from p to its closest point on cv; extend False limits the search to the curve's
    ''' actual span. Both overloads compute the same value and differ only in argument order.
    ''' </summary>
    Public Function MinDist(cv As Curve, p As Point3d, Optional extend As Boolean = False) As Double
        Return p.DistanceTo(cv.GetClosestPointTo(p, extend))
    End Function

    Public Function MinDist(p As Point3d, cv As Curve, Optional extend As Boolean = False) As Double
        Return p.DistanceTo(cv.GetClosestPointTo(p, extend))
    End Function

    Public Function Any(pts As List(Of Point3d), pt As Point3d, tol As Double) As Boolean
        ' Strict comparison: a point exactly tol away does not count as a match.
        Return pts.Any(Function(x) x.DistanceTo(pt) < tol)
    End Function

    Public Function ToArray(pts As Point3dCollection) As Point3d()
        ' The upper bound is Count-1, so an empty collection gives a zero-length array.
        Dim arr(pts.Count - 1) As Point3d

        pts.CopyTo(arr, 0)

        ToArray = arr
    End Function

End Module
End Namespace
