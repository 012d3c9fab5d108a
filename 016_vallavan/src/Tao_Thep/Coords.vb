' Point and geometry helpers for AutoCAD drawings: removing near-duplicate or collinear vertices,
' measuring planar angles and distances, projecting points by angle and distance, and extracting
' representative coordinates from database objects. RemoveStraight combines Last, Dist2d and
' InternalAngle to filter a cyclic vertex list, while the deduplication variants share one greedy
' keep-first scan and hand their lists to ToCollection. Coordinates1 dispatches on the object's
' runtime type and calls itself on the curves exploded from a region. FromExtents and FromVertexs
' go the other way and build a lightweight Polyline from points, dropping Z.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Tao_Thep
Module Coords
    ''' <summary>
    ''' An empty collection makes the index -1; any exception from the indexer is replaced by one
    ''' whose message names the zero count.
    ''' </summary>
    Function Last(pts As Point3dCollection) As Point3d
        Try
            Return pts(pts.Count - 1)
        Catch
            Throw New Exception("PointListCount = 0")
        End Try
    End Function
    ''' <summary>
    ''' Greedy scan that keeps the first point of each cluster: a point is dropped if its 3D
    ''' distance to any already kept point is below tol, so input order matters and cost grows
    ''' quadratically. With tol 1, the points at x = 0, 0.6 and 1.2 give 0 and 1.2, because 0.6 is
    ''' too close to 0 but 1.2 is not.
    ''' </summary>
    Public Function RemoveDuplicate(pts As List(Of Point3d), Optional tol As Double = 1) As List(Of Point3d)
        Dim out As New List(Of Point3d)
        For Each pt In pts
            If Not out.Any(Function(x) x.DistanceTo(pt) < tol) Then
                out.Add(pt)
            End If
        Next
        Return out
    End Function
    ''' <summary>
    ''' Same keep-first scan over a Point3dCollection, with a much finer default tolerance,
    ''' returning a new collection.
    ''' </summary>
    Function RemoveDuplicateT(pts As Point3dCollection, Optional tol As Double = 0.001) As Point3dCollection
        Dim out As New List(Of Point3d)
        For Each pt As Point3d In pts
            If Not out.Any(Function(x) x.DistanceTo(pt) < tol) Then
                out.Add(pt)
            End If
        Next
        Return ToCollection(out)
    End Function
    ''' <summary>
    ''' Z is ignored; Vector2d.Angle gives the direction from pt1 to pt2 measured from the X axis,
    ''' in the range 0 to 2π.
    ''' </summary>
    Public Function Angle2d(pt1 As Point3d, pt2 As Point3d) As Double
        Dim vec As New Vector2d(pt2.X - pt1.X, pt2.Y - pt1.Y)
        Return vec.Angle
    End Function
    ''' <summary>
    ''' The absolute difference of the two arm directions is folded back when above π, so the result
    ''' is the unsigned angle between the arms, from 0 to π. Directions 0.1 and 6.2 differ by 6.1,
    ''' which folds to about 0.18.
    ''' </summary>
    Public Function InternalAngle(pt1 As Point3d, pcenter As Point3d, pt2 As Point3d) As Double
        Dim angle1 = Angle2d(pcenter, pt1)
        Dim angle2 = Angle2d(pcenter, pt2)
        Dim angleDiff = Math.Abs(angle1 - angle2)
        If angleDiff > Math.PI Then angleDiff = 2 * Math.PI - angleDiff
        Return angleDiff
    End Function
    ''' <summary>
    ''' Treats the points as a cycle and drops each vertex whose arms form a straight angle within
    ''' tol. Collections of three or fewer points come back as the same instance, unfiltered.
    ''' Trailing points that coincide with the first are removed from pts itself before filtering.
    ''' </summary>
    Public Function RemoveStraight(pts As Point3dCollection, Optional tol As Double = 0.001) As Point3dCollection
        If pts.Count <= 3 Then
            Return pts
        End If
        Dim output As New Point3dCollection
        Dim ct = pts.Count
        ' Closure is detected in 2D before trimming, so that a closed outline can get its closing
        ' point back after filtering.
        Dim isclosed = Dist2d(Last(pts), pts(0)) < tol
        While Dist2d(Last(pts), pts(0)) < tol
            pts.RemoveAt(pts.Count - 1)
        End While
        For i = 0 To pts.Count - 1
            ' The first vertex takes the last as its previous neighbour, and the last takes the
            ' first as its next one.
            Dim prev = If(i = 0, Last(pts), pts(i - 1))
            Dim centerPt = pts(i)
            Dim nextpt = If(i = pts.Count - 1, pts(0), pts(i + 1))
            Dim angle = InternalAngle(prev, centerPt, nextpt)
            ' Prev (0,0), center (1,0), next (2,0) give directions π and 0, a difference of π, so
            ' the center is dropped; a right-angle corner gives π/2 and is kept.
            If Not Maths.Eq(angle, Math.PI, tol) Then
                output.Add(centerPt)
            End If
        Next
        If isclosed Then
            ' The closing point repeats the first kept vertex, which differs from the original
            ' start when that start was itself collinear and dropped.
            output.Add(output(0))
        End If
        Return output
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Dist2d(pt As Point3d, pt2 As Point3d) As Double
        Return NoZ(pt).DistanceTo(NoZ(pt2))
    End Function
    Public Function To2d(p As Point3d) As Point2d
        Dim p2 As New Point2d(p.X, p.Y)
        Return p2
    End Function
    Public Function NoZ(p As Point3d) As Point3d
        Dim p3 As New Point3d(p.X, p.Y, 0)
        Return p3
    End Function
    ''' <summary>
    ''' Same keep-first scan as the List overload, but tol has no default here.
    ''' </summary>
    Public Function RemoveDuplicate(pts As Point3dCollection, tol As Double) As Point3dCollection
        Dim out As New List(Of Point3d)
        For Each pt As Point3d In pts
            If Not out.Any(Function(x) x.DistanceTo(pt) < tol) Then
                out.Add(pt)
            End If
        Next
        Return ToCollection(out)
    End Function
    Public Function ToCollection(dbs As IEnumerable(Of Point3d)) As Point3dCollection
        ' Empty input gets a plain new collection rather than one built from an empty array.
        If dbs.Count > 0 Then
            Return New Point3dCollection(dbs.ToArray)
        Else
            Return New Point3dCollection
        End If
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Center(ext As Extents3d) As Point3d
        Return ext.MinPoint + (ext.MaxPoint - ext.MinPoint) * 0.5
    End Function
    ''' <summary>
    ''' The direction comes from GetAngleTo and so is planar; the result keeps basepoint's Z
    ''' whatever pt's Z is, and a negative distance goes the opposite way.
    ''' </summary>
    Public Function Polar(basepoint As Point3d, pt As Point3d, distance As Double) As Point3d
        Dim angle = GetAngleTo(basepoint, pt)
        Dim v As New Point3d(basepoint.X + distance * Math.Cos(angle), basepoint.Y + distance * Math.Sin(angle), basepoint.Z)
        Return v
    End Function
    Public Function Polar(basepoint As Point3d, angle As Double, distance As Double) As Point3d
        Dim v As New Point3d(basepoint.X + distance * Math.Cos(angle), basepoint.Y + distance * Math.Sin(angle), basepoint.Z)
        Return v
    End Function
    ''' <summary>
    ''' Tries angle and angle + π with the absolute distance and keeps the signed distance along
    ''' whichever lands higher in Y. From (0,0), angle 3π/2 and distance 5, the first lands at Y -5
    ''' and the second at Y 5, so the result is (0,5).
    ''' </summary>
    Public Function PolarUp(basepoint As Point3d, angle As Double, distance As Double) As Point3d
        Dim p1 = Polar(basepoint, angle, distance.Abs)
        Dim p2 = Polar(basepoint, angle + Math.PI, distance.Abs)
        If p1.Y > p2.Y Then
            Return Polar(basepoint, angle, distance)
        Else
            Return Polar(basepoint, angle + Math.PI, distance)
        End If
    End Function
    ''' <summary>
    ''' Mirror of PolarUp: it keeps whichever of the two opposite directions lands lower in Y.
    ''' </summary>
    Public Function PolarDown(basepoint As Point3d, angle As Double, distance As Double) As Point3d
        Dim p1 = Polar(basepoint, angle, distance.Abs)
        Dim p2 = Polar(basepoint, angle + Math.PI, distance.Abs)
        If p1.Y < p2.Y Then
            Return Polar(basepoint, angle, distance)
        Else
            Return Polar(basepoint, angle + Math.PI, distance)
        End If
    End Function
    Public Function MidPointTo(p1 As Point3d, p2 As Point3d, Optional param As Double = 0.5) As Point3d
        ' param scales the 3D distance from p1 to p2, which is laid off along the planar direction
        ' from p1; the result keeps p1's Z.
        Return Polar(p1, p2, param * p1.DistanceTo(p2))
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetAngleTo(pt1 As Point3d, pt2 As Point3d) As Double
        ' The vector is converted into a default Plane (the XY plane through the origin), so its Z
        ' part is ignored and the angle lies between 0 and 2π.
        Return pt1.GetVectorTo(pt2).Convert2d(New Plane).Angle
    End Function
    Public Function Near(givenpt As Point3d, p1 As Point3d, p2 As Point3d) As Point3d
        ' On equal distances p1 is kept; Far below keeps p1 in the same way.
        Dim out = p1
        If p2.DistanceTo(givenpt) < p1.DistanceTo(givenpt) Then
            out = p2
        End If
        Return out
    End Function
    Public Function Far(givenpt As Point3d, p1 As Point3d, p2 As Point3d) As Point3d
        Dim out = p1
        If p2.DistanceTo(givenpt) > p1.DistanceTo(givenpt) Then
            out = p2
        End If
        Return out
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Move(p3 As Point3d, Optional x As Double = 0, Optional y As Double = 0, Optional z As Double = 0) As Point3d
        Dim p4 As New Point3d(p3.X + x, p3.Y + y, p3.Z + z)
        Return p4
    End Function

    ''' <summary>
    ''' Returns type-specific points: vertices for polylines, with the first repeated when the
    ''' polyline is Closed; end points for arcs and lines; a single anchor point for circles, block
    ''' references, points and text; fit points for splines; distinct curve points for regions; and
    ''' for any other entity its extents rectangle. Nothing and non-entity objects give an empty
    ''' collection. The active document's UCS is read before anything else.
    ''' </summary>
    Public Function Coordinates1(obj As DBObject) As Point3dCollection
        Dim curUCS As Matrix3d = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem
        Dim coords As New Point3dCollection

        If obj Is Nothing Then Return coords

        'Polyline
        Dim pline As Polyline = TryCast(obj, Polyline)
        If pline IsNot Nothing Then
            Dim ct = pline.NumberOfVertices
            For i = 0 To ct - 1
                Dim point As Point3d = pline.GetPoint3dAt(i)
                coords.Add(point)
            Next
            If pline.Closed Then
                coords.Add(coords(0))
            End If
            Return coords
        End If
        '2d polyline
        Dim pline2d As Polyline2d = TryCast(obj, Polyline2d)
        If pline2d IsNot Nothing Then
            ' Vertices of 2d and 3d polylines are separate objects, opened read-only through a
            ' transaction; an object not in a database yields an empty list.
            If obj.ObjectId <> ObjectId.Null Then
                Using tr As Transaction = obj.ObjectId.Database.TransactionManager.StartTransaction()
                    For Each vId As ObjectId In pline2d
                        Dim v As Vertex2d = TryCast(tr.GetObject(vId, OpenMode.ForRead), Vertex2d)
                        If v IsNot Nothing Then coords.Add(v.Position)
                    Next
                    If pline2d.Closed Then coords.Add(coords(0))
                    tr.Commit()
                End Using
            End If
            Return coords
        End If
        '3d polyline
        Dim pline3d As Polyline3d = TryCast(obj, Polyline3d)
        If pline3d IsNot Nothing Then
            If obj.ObjectId <> ObjectId.Null Then
                Using tr As Transaction = obj.ObjectId.Database.TransactionManager.StartTransaction()
                    For Each vId As ObjectId In pline3d
                        Dim v As PolylineVertex3d = DirectCast(tr.GetObject(vId, OpenMode.ForRead), PolylineVertex3d)
                        If v Is Nothing Then
                            Continue For
                        End If
                        coords.Add(v.Position)
                    Next
                    If pline3d.Closed Then coords.Add(coords(0))
                    tr.Commit()
                End Using
            End If
            Return coords
        End If
        'Arc
        Dim arcObj As Arc = TryCast(obj, Arc)
        If arcObj IsNot Nothing Then
            coords.Add(arcObj.StartPoint)
            coords.Add(arcObj.EndPoint)
            Return coords
        End If
        'Line
        Dim lineObj As Line = TryCast(obj, Line)
        If lineObj IsNot Nothing Then
            coords.Add(lineObj.StartPoint)
            coords.Add(lineObj.EndPoint)
            Return coords
        End If
        'Circle
        Dim circleObj As Circle = TryCast(obj, Circle)
        If circleObj IsNot Nothing Then
            coords.Add(circleObj.Center)
            Return coords
        End If
        'Block Reference
        Dim blkRef As BlockReference = TryCast(obj, BlockReference)
        If blkRef IsNot Nothing Then
            coords.Add(blkRef.Position)
            Return coords
        End If
        'Point
        Dim pointObj As DBPoint = TryCast(obj, DBPoint)
        If pointObj IsNot Nothing Then
            coords.Add(pointObj.Position)
            Return coords
        End If
        'Text
        Dim textObj As DBText = TryCast(obj, DBText)
        If textObj IsNot Nothing Then
            ' Text with any alignment other than left-baseline is placed by its AlignmentPoint;
            ' left-baseline text uses Position.
            If textObj.VerticalMode <> TextVerticalMode.TextBase OrElse textObj.HorizontalMode <> TextHorizontalMode.TextLeft Then
                coords.Add(textObj.AlignmentPoint)
            Else
                coords.Add(textObj.Position)
            End If
            Return coords
        End If
        'MText
        Dim mtextObj As MText = TryCast(obj, MText)
        If mtextObj IsNot Nothing Then
            coords.Add(mtextObj.Location)
            Return coords
        End If
        'Spline
        Dim splineObj As Spline = TryCast(obj, Spline)
        If splineObj IsNot Nothing Then
            ' Only fit points are read, so a spline with no fit points yields an empty list.
            For i = 0 To splineObj.NumFitPoints - 1
                coords.Add(splineObj.GetFitPointAt(i))
            Next
            Return coords
        End If
        'Region
        Dim reg As Autodesk.AutoCAD.DatabaseServices.Region = TryCast(obj, Autodesk.AutoCAD.DatabaseServices.Region)
        If reg IsNot Nothing Then
            Dim rObjs = New DBObjectCollection
            ' Explode creates new curves that are disposed once their points are collected; points
            ' already present are skipped.
            reg.Explode(rObjs)
            For Each rObj As DBObject In rObjs
                Dim c As Curve = TryCast(rObj, Curve)
                If c IsNot Nothing Then
                    Dim tmp = Coordinates1(c)
                    For Each point As Point3d In tmp
                        If Not coords.Contains(point) Then coords.Add(point)
                    Next
                End If
            Next
            For Each dObj As DBObject In rObjs
                dObj.Dispose()
            Next
            Return coords
        End If

        Dim ent As Entity = TryCast(obj, Entity)
        If ent IsNot Nothing Then
            Dim ext = ent.GeometricExtents
            ' Extents are in world coordinates and are transformed into the current UCS; the five
            ' points trace the rectangle and close back at MinPoint, with the two mixed corners at
            ' Z = 0.
            ext.TransformBy(curUCS.Inverse)

            Dim MinPoint As Point3d = ext.MinPoint
            Dim MaxPoint As Point3d = ext.MaxPoint
            coords.Add(MinPoint)
            coords.Add(New Point3d(MinPoint.X, MaxPoint.Y, 0))
            coords.Add(MaxPoint)
            coords.Add(New Point3d(MaxPoint.X, MinPoint.Y, 0))
            coords.Add(MinPoint)
        End If
        Return coords
    End Function

    Public Function FromExtents(MinPoint As Point3d, MaxPoint As Point3d) As Polyline
        ' The rectangle is closed by repeating MinPoint as a fifth vertex.
        Return FromVertexs(MinPoint,
                           New Point3d(MinPoint.X, MaxPoint.Y, 0),
                           MaxPoint,
                           New Point3d(MaxPoint.X, MinPoint.Y, 0),
                           MinPoint
                           )
    End Function
    Public Function FromVertexs(ParamArray pts() As Point3d) As Polyline
        Dim pline As Polyline = Nothing
        ' Fewer than two points return Nothing.
        If pts.Length > 1 Then
            pline = New Polyline(pts.Length)
            Dim index As Integer = 0
            For Each pt As Point3d In pts
                ' Interlocked.Increment returns the new index, and index - 1 is then the old one,
                ' so Min gives the old index and vertices are appended at 0, 1, 2 and on; Z is
                ' dropped and bulge and widths are zero.
                pline.AddVertexAt(Math.Min(Threading.Interlocked.Increment(index), index - 1), New Point2d(pt.X, pt.Y), 0, 0, 0)
            Next
        End If
        Return pline
    End Function
End Module
End Namespace
