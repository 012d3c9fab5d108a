Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module Intersect2dExtension
    ''' <summary>
    ''' Distance from a point to the line through p1 and p2,
    ''' measured along the perpendicular.
    ''' </summary>
    <Extension()>
    Function Dist2d(pt As Point3d, p1 As Point3d, p2 As Point3d, ByRef outval As Double) As Boolean
        Dim outpt As New Point3d
        Dim b = Project2d(pt, p1, p2, outpt)
        ' When no projection exists, outval is 0 and the result is False, so a 0 distance on its
        ' own does not mean the point lies on the line.
        If b Then
            outval = outpt.Dist2d(pt)
        Else
            outval = 0
        End If
        Return b
    End Function
    <Extension()>
    Function Project2d(pt As Point3d, p1 As Point3d, p2 As Point3d, ByRef outpt As Point3d) As Boolean
        ' The perpendicular through pt is built as a segment of length ten times the farther
        ' endpoint distance. Because the crossing below uses ExtendBoth, this length only needs to
        ' be non-zero.
        Dim dimClose = 5 * Math.Max(pt.DistanceTo(p1), pt.DistanceTo(p2))
        Dim pt1 = pt.Polar(p1.GetAngleTo(p2) + Math.PI / 2, dimClose)
        Dim pt2 = pt.Polar(p1.GetAngleTo(p2) - Math.PI / 2, dimClose)
        ' ExtendBoth finds the foot of the perpendicular even when it falls outside p1–p2, so the
        ' distance is to the whole line rather than to the segment.
        Return CrossP(pt1, pt2, p1, p2, outpt, Intersect.ExtendBoth)
    End Function
    <Extension()>
    Function Project2d(pt As Point3d, p1 As Point3d, p2 As Point3d) As Point3d
        Dim outpt = New Point3d
        Dim dimClose = 5 * Math.Max(pt.DistanceTo(p1), pt.DistanceTo(p2))
        Dim pt1 = pt.Polar(p1.GetAngleTo(p2) + Math.PI / 2, dimClose)
        Dim pt2 = pt.Polar(p1.GetAngleTo(p2) - Math.PI / 2, dimClose)
        Dim b = CrossP(pt1, pt2, p1, p2, outpt, Intersect.ExtendBoth)
        Return outpt
    End Function
    <Extension>
    Function Cross(p As Point3d, p2 As Point3d, q As Point3d, q2 As Point3d, Optional tp As Intersect = Intersect.OnBothOperands) As Point3d()
        Dim outpt = New Point3d
        ' Returns a one-element array on a hit and Nothing otherwise, never an empty array, so
        ' callers must test for Nothing.
        If CrossP(p, p2, q, q2, outpt, tp) Then Return {outpt}
        Return Nothing
    End Function
    <Extension>
    Function CrossP(p As Point3d, p2 As Point3d, q As Point3d, q2 As Point3d, Optional tp As Intersect = Intersect.OnBothOperands, Optional considerCollinearOverlapAsIntersect As Boolean = False) As Boolean
        ' Passing Nothing discards the point and keeps only the Boolean.
        Return CrossP(p, p2, q, q2, Nothing, tp, considerCollinearOverlapAsIntersect)
    End Function


    ''' <summary>
    ''' Determines the intersection point of the line segment defined by points A and B
    ''' with the line segment defined by points C and D.
    ''' </summary>
    ''' <param name="considerCollinearOverlapAsIntersect">
    ''' Do we consider overlapping lines as intersecting lines? True or false.
    ''' </param>
    ''' <returns>
    ''' True if an intersection happens.
    ''' </returns>
    <Extension()>
    Function CrossP(p As Point3d, p2 As Point3d, q As Point3d, q2 As Point3d, ByRef intersection As Point3d, Optional tp As Intersect = Intersect.OnBothOperands,
                  Optional considerCollinearOverlapAsIntersect As Boolean = False) As Boolean
        Dim v = New Vector
        ' Only X and Y take part, so the result always has Z = 0. When a collinear overlap counts
        ' as a hit, True comes back with X and Y still NaN, since no single point is set.
        Dim b = LineSegementsIntersect(p.ToVector, p2.ToVector, q.ToVector, q2.ToVector, v, tp, considerCollinearOverlapAsIntersect)
        intersection = v.ToPoint3d
        Return b
    End Function

    ''' <summary>
    ''' Returns True at the first pair of segments that cross within both. If either list is empty,
    ''' it returns False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Private Function IntersVector(lsA As List(Of VectorLine), lsB As List(Of VectorLine)) As Boolean
        For Each ia In lsA
            For Each ib In lsB
                Dim intersectionVect = New Vector
                If LineSegementsIntersect(ia.Start, ia.End, ib.Start, ib.End, intersectionVect, Intersect.OnBothOperands, False) Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function
    <Extension>
    Function ToVector(p As Point3d) As Vector
        Return New Vector(p.X, p.Y)
    End Function
    <Extension>
    Function ToPoint3d(p As Vector) As Point3d
        Dim pt As New Point3d(p.X, p.Y, 0)
        Return pt
    End Function
    ''' <summary>
    ''' Determines the intersection point of the line segment defined by points A and B
    ''' with the line segment defined by points C and D.
    ''' </summary>
    ''' <param name="intersection">
    ''' Returns the point of intersection if the lines intersect.
    ''' </param>
    ''' <param name="considerCollinearOverlapAsIntersect">
    ''' Do we consider overlapping lines as intersecting lines? True or false.
    ''' </param>
    ''' <returns>
    ''' True if an intersection happens.
    ''' </returns>
    <System.Runtime.CompilerServices.Extension>
    Private Function LineSegementsIntersect(p As Vector, p2 As Vector, q As Vector, q2 As Vector, ByRef intersection As Vector, Optional tp As Intersect = Intersect.OnBothOperands,
                                            Optional considerCollinearOverlapAsIntersect As Boolean = False) As Boolean
        ' The NaN default is what every failing path hands back to the caller.
        intersection = New Vector()

        Dim r = p2 - p
        Dim s = q2 - q
        Dim rxs = r.Cross(s)
        Dim qpxr = (q - p).Cross(r)

        ' If r x s = 0 and (q - p) x r = 0, then the two lines are collinear.
        If (Maths.IsZero(rxs) AndAlso Maths.IsZero(qpxr)) Then
            ' 1. If either  0 <= (q - p) * r <= r * r or 0 <= (p - q) * s <= s * s
            ' then the two lines are overlapping,
            If (considerCollinearOverlapAsIntersect) Then
                ' Example: p=(0,0), p2=(2,0), q=(1,0), q2=(3,0) gives r=(2,0), (q-p)*r = 2 and r*r
                ' = 4. Since 0 <= 2 <= 4, the segments overlap.
                If 0 <= (q - p) * r AndAlso (q - p) * r <= r * r OrElse
           0 <= (p - q) * s AndAlso (p - q) * s <= s * s Then
                    Return True
                End If
            End If

            ' 2. If neither 0 <= (q - p) * r <= r * r nor 0 <= (p - q) * s <= s * s
            ' then the two lines are collinear but disjoint.
            ' No need to implement this expression, as it follows from the expression above.
            Return False
        End If

        ' 3. If r x s = 0 and (q - p) x r != 0, then the two lines are parallel and non-intersecting.
        If (Maths.IsZero(rxs) AndAlso (Not Maths.IsZero(qpxr))) Then
            Return False
        End If

        ' t = (q - p) x s / (r x s)
        Dim t = (q - p).Cross(s) / rxs

        ' u = (q - p) x r / (r x s)

        Dim u = (q - p).Cross(r) / rxs

        ' 4. If r x s != 0 and 0 <= t <= 1 and 0 <= u <= 1
        ' the two line segments meet at the point p + t r = q + u s.
        Dim b As Boolean = True
        ' t runs from p (0) to p2 (1), and u runs from q (0) to q2 (1). ExtendThis only bounds u,
        ' so the first segment is taken as unbounded. The final branch only bounds t.
        If tp = Intersect.OnBothOperands Then
            b = 0 <= t AndAlso t <= 1 AndAlso 0 <= u AndAlso u <= 1
        ElseIf tp = Intersect.ExtendBoth Then
            b = True
        ElseIf tp = Intersect.ExtendThis Then
            b = 0 <= u AndAlso u <= 1
        Else
            b = 0 <= t AndAlso t <= 1
        End If
        If (Not Maths.IsZero(rxs)) AndAlso (b) Then
            ' Example: p=(0,0), p2=(2,0), q=(1,-1), q2=(1,1) gives rxs = 4, t = 2/4 = 0.5 and u =
            ' 0.5, so the point is (1,0).
            intersection = p + t * r
            Return True
        End If

        ' 5. Otherwise, the two line segments are not parallel but do not intersect.
        Return False
    End Function


End Module
End Namespace
