' Provides geometry helpers for AutoCAD drawings: picking extreme, near or far points,
' intersections, polar offsets, angles, midpoints and bounding-box centers, ray-cast
' point-in-polygon tests, winding order, UCS/WCS conversion and rewriting an entity's vertices in
' place. Most functions are pure calculations on Point3d values, and many higher-level helpers
' here delegate to lower ones (Polar to Angle2d, CenterPoint to MidPoint, IntersectX to the
' line-line Intersect1). Functions that touch the current UCS read the active document's editor at
' call time, so they need an open drawing. Set changes database objects and relies on the caller's
' transaction for polyline vertex objects.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Namespace Mat_Bang_Dam
Module Coords
    ''' <summary>
    ''' Sentinel points placed at the most negative representable coordinate, on both axes or on
    ''' one.
    ''' </summary>
    Public Absolute As Point3d = New Point3d(-Double.MaxValue, -Double.MaxValue, 0)
    Public AbsoluteX As Point3d = New Point3d(-Double.MaxValue, 0, 0)
    Public AbsoluteY As Point3d = New Point3d(0, -Double.MaxValue, 0)
    ''' <summary>
    ''' The start point is returned only when it lies strictly further left; on equal X the end
    ''' point wins.
    ''' </summary>
    Public Function LeftPT(ln As Line) As Point3d
        Dim p As Point3d
        p = If(ln.StartPoint.X < ln.EndPoint.X, ln.StartPoint, ln.EndPoint)
        Return p
    End Function
    ''' <summary>
    ''' The start point is returned only when it lies strictly further right; on equal X the end
    ''' point wins.
    ''' </summary>
    Public Function RightPT(ln As Line) As Point3d
        Dim p As Point3d
        p = If(ln.StartPoint.X > ln.EndPoint.X, ln.StartPoint, ln.EndPoint)
        Return p
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function Bottom(ln As Autodesk.AutoCAD.DatabaseServices.Line) As Point3d
        Return Bottom(ln.StartPoint, ln.EndPoint)
    End Function
    Public Function Top(ln As Autodesk.AutoCAD.DatabaseServices.Line) As Point3d
        Return Top(ln.StartPoint, ln.EndPoint)
    End Function
    ''' <summary>
    ''' OrderBy is a stable sort, so among points sharing the highest Y the last one passed is
    ''' returned; an empty argument list has no Last element to return.
    ''' </summary>
    Public Function Top(ParamArray pts() As Point3d) As Point3d
        Dim l As List(Of Point3d) = New List(Of Point3d)(pts)
        Return l.OrderBy(Function(x) x.Y).Last
    End Function
    ''' <summary>
    ''' Because the sort is stable, ties on the lowest Y return the first point passed.
    ''' </summary>
    Public Function Bottom(ParamArray pts() As Point3d) As Point3d
        Dim l As New List(Of Autodesk.AutoCAD.Geometry.Point3d)(pts)
        Return l.OrderBy(Function(x) x.Y).First
    End Function
    ''' <summary>
    ''' Equal radii on the X and Y axes make the elliptical arc a full circle in the XY plane
    ''' centred on pt, and Line3d is unbounded, so the line through p1 and p2 is tested along its
    ''' whole length.
    ''' </summary>
    Public Function Intersect1(pt As Point3d, r As Double, p1 As Point3d, p2 As Point3d) As Point3d()
        Dim ln = New Line3d(p1, p2)
        Dim arc = New EllipticalArc3d(pt, Vector3d.XAxis, Vector3d.YAxis, r, r)
        Return arc.IntersectWith(ln)
    End Function
    ''' <summary>
    ''' ExtendBoth treats both segments as infinite lines, so the crossing may lie outside either
    ''' segment; parallel lines give no point, and pCol(0) then has nothing to read.
    ''' </summary>
    Public Function Intersect1(p1 As Point3d, p2 As Point3d, p3 As Point3d, p4 As Point3d) As Point3d
        Dim ln1 As New Autodesk.AutoCAD.DatabaseServices.Line(p1, p2)
        Dim ln2 As New Autodesk.AutoCAD.DatabaseServices.Line(p3, p4)
        Dim pCol As New Autodesk.AutoCAD.Geometry.Point3dCollection()
        ln1.IntersectWith(
            ln2, Autodesk.AutoCAD.DatabaseServices.Intersect.ExtendBoth,
            pCol, System.IntPtr.Zero, System.IntPtr.Zero)
        Return pCol(0)
    End Function
    ''' <summary>
    ''' A vertical line at the given X is built from two points 1000 apart, and because Intersect1
    ''' extends both lines, its length only sets the direction. Example: p1 (0,0), p2 (10,10), x 4
    ''' gives (4,4).
    ''' </summary>
    Public Function IntersectX(p1 As Point3d, p2 As Point3d, x As Double) As Point3d
        Dim p3 As New Point3d(x, p1.Y, 0)
        Dim p4 As New Point3d(x, p1.Y + 1000, 0)
        Return Intersect1(p1, p2, p3, p4)
    End Function
    Public Function IntersectY(p1 As Point3d, p2 As Point3d, y As Double) As Point3d
        Dim p3 As New Point3d(p1.Y, y, 0)
        Dim p4 As New Point3d(p1.Y + 1000, y, 0)
        Return Intersect1(p1, p2, p3, p4)
    End Function
    ''' <summary>
    ''' New Plane() is the WCS XY plane, so the result is the rotation of the current UCS X axis as
    ''' seen in plan.
    ''' </summary>
    Public Function Rot0() As Double
        Return acadApp.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Xaxis.AngleOnPlane(New Plane())
    End Function
    ''' <summary>
    ''' The five points form a closed outline that repeats the first corner; it visits min, then
    ''' (min.X,max.Y), then max, then (max.X,min.Y), and drops Z.
    ''' </summary>
    Public Function FromRectang(min As Point3d, max As Point3d) As Point2dCollection
        Dim pts As New Point2dCollection
        pts.Add(min.To2d)
        pts.Add(New Point2d(min.X, max.Y))
        pts.Add(max.To2d)
        pts.Add(New Point2d(max.X, min.Y))
        pts.Add(min.To2d)
        Return pts
    End Function
    ''' <summary>
    ''' When both points are equally distant, p1 is kept.
    ''' </summary>
    Public Function Near(ByVal givenpt As Point3d, p1 As Point3d, p2 As Point3d) As Point3d
        Dim nearPt As Point3d = p1
        Dim d1 As Double = p1.DistanceTo(givenpt)
        Dim d2 = p2.DistanceTo(givenpt)
        If p2.DistanceTo(givenpt) < p1.DistanceTo(givenpt) Then
            nearPt = p2
        End If
        Return nearPt
    End Function
    ''' <summary>
    ''' When both points are equally distant, p1 is kept.
    ''' </summary>
    Public Function Far(ByVal givenpt As Point3d, p1 As Point3d, p2 As Point3d) As Point3d
        Dim farPt As Point3d = p1
        If p2.DistanceTo(givenpt) > p1.DistanceTo(givenpt) Then
            farPt = p2
        End If
        Return farPt
    End Function

    Public Function IsClockwise(pts As Point3dCollection) As Boolean
        ' Converts the collection to a list and applies the list version.
        Return IsClockwise(pts.ToList1)
    End Function
    ''' <summary>
    ''' Sums (x2-x1)(y2+y1) over every edge, including the closing edge from the last point back to
    ''' the first, and a positive total means clockwise with Y up. Fewer than two points are
    ''' reported as clockwise.
    ''' </summary>
    Public Function IsClockwise(pts As List(Of Point3d)) As Boolean
        If pts.Count < 2 Then Return True

        Dim plSum As Double = 0

        For i As Integer = 0 To pts.Count - 1 - 1
            ' Subtracting 2*pts(0).Y from every term keeps the numbers small; over a closed loop
            ' the X differences sum to zero, so the sign is unchanged. Square
            ' (0,0),(0,1),(1,1),(1,0): only the edge from (0,1) to (1,1) adds 1*2, so the total is
            ' 2 and the result is clockwise.
            plSum += (pts(i + 1).X - pts(i).X) * (pts(i + 1).Y + pts(i).Y - 2 * pts(0).Y)
        Next

        plSum += (pts(0).X - pts(pts.Count - 1).X) * (pts(0).Y + pts(pts.Count - 1).Y - 2 * pts(0).Y)

        Return plSum > 0
    End Function


    ''' <summary>
    ''' Ray-casting test: each edge crossing the horizontal line through testPoint to its left flips
    ''' the result, so an odd count means inside. The polygon does not need to repeat its first
    ''' point, because j starts at the last vertex and the closing edge is included. An empty
    ''' polygon gives False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Inside(ByVal testPoint As Point3d, polygon As Point3dCollection) As Boolean
        Dim result As Boolean = False
        Dim j As Integer = polygon.Count() - 1
        For i As Integer = 0 To polygon.Count - 1
            ' The half-open test (one end strictly below, the other at or above) counts a vertex
            ' on the ray once, skips horizontal edges, and guarantees the two Y values differ, so
            ' the division below is never by zero.
            If polygon(i).Y < testPoint.Y AndAlso polygon(j).Y >= testPoint.Y OrElse
                polygon(j).Y < testPoint.Y AndAlso polygon(i).Y >=
                    testPoint.Y Then

                ' X where the edge meets the ray. Square (0,0),(2,0),(2,2),(0,2) with test point
                ' (1,1): the right edge meets at X 2, which is not less than 1, and the left edge
                ' meets at X 0, so one flip gives inside.
                If polygon(i).X + (testPoint.Y - polygon(i).Y) / (polygon(j).Y - polygon(i).Y) * (polygon(j).X - polygon(i).X) < testPoint.X Then

                    result = Not result

                End If

            End If

            j = i

        Next

        Return result
    End Function

    ''' <summary>
    ''' Copies the sequence to an array and uses the ParamArray version, which runs the same
    ''' crossing test.
    ''' </summary>
    Public Function Inside(testPoint As Point3d, polygon As IEnumerable(Of Point3d)) As Boolean
        Return Inside(testPoint, polygon.ToArray)
    End Function

    Public Function Inside(testPoint As Point3d, ParamArray polygon() As Point3d) As Boolean
        Dim result As Boolean = False
        Dim j As Integer = polygon.Length() - 1
        For i As Integer = 0 To polygon.Length - 1
            If polygon(i).Y < testPoint.Y AndAlso polygon(j).Y >= testPoint.Y OrElse
                polygon(j).Y < testPoint.Y AndAlso polygon(i).Y >=
                    testPoint.Y Then

                If polygon(i).X + (testPoint.Y - polygon(i).Y) / (polygon(j).Y - polygon(i).Y) * (polygon(j).X - polygon(i).X) < testPoint.X Then

                    result = Not result

                End If

            End If

            j = i

        Next

        Return result
    End Function


    ''' <summary>
    ''' Same crossing test as Inside over a Point3dCollection, but callable only as an ordinary
    ''' function.
    ''' </summary>
    Public Function InsideP(ByVal testPoint As Point3d, polygon As Point3dCollection) As Boolean
        Dim result As Boolean = False
        Dim j As Integer = polygon.Count() - 1
        For i As Integer = 0 To polygon.Count - 1
            If polygon(i).Y < testPoint.Y AndAlso polygon(j).Y >= testPoint.Y OrElse
                polygon(j).Y < testPoint.Y AndAlso polygon(i).Y >=
                    testPoint.Y Then

                If polygon(i).X + (testPoint.Y - polygon(i).Y) / (polygon(j).Y - polygon(i).Y) * (polygon(j).X - polygon(i).X) < testPoint.X Then

                    result = Not result

                End If

            End If

            j = i

        Next

        Return result
    End Function
    ''' <summary>
    ''' The current UCS matrix maps UCS to WCS, so its inverse brings a world point into the UCS.
    ''' </summary>
    Public Function ToUCS(p As Point3d) As Point3d
        Return p.TransformBy(acadApp.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem.Inverse)
    End Function

    Public Function ToWCS(ByVal p As Point3d) As Point3d
        Dim m As Matrix3d = acadApp.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem
        Return p.TransformBy(m)
    End Function

    ''' <summary>
    ''' Replaces each element in place; a Nothing or empty collection is left untouched.
    ''' </summary>
    Public Sub ToUCS(ByRef pts As Point3dCollection)
        If pts IsNot Nothing AndAlso pts.Count > 0 Then
            For i As Integer = 0 To pts.Count - 1
                pts(i) = ToUCS(pts(i))
            Next
        End If
    End Sub

    Public Sub ToWCS(ByRef pts As Point3dCollection)
        If pts IsNot Nothing AndAlso pts.Count > 0 Then
            For i As Integer = 0 To pts.Count - 1
                pts(i) = ToWCS(pts(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' A Nothing collection, or one with a single point, is returned as the same instance;
    ''' otherwise a new reversed collection is built and the input is not changed.
    ''' </summary>
    Public Function Reverse(pts As Point3dCollection) As Point3dCollection
        Dim res As Point3dCollection = pts
        If pts IsNot Nothing AndAlso pts.Count > 1 Then
            res = New Point3dCollection
            For i As Integer = pts.Count - 1 To 0 Step -1
                res.Add(pts(i))
            Next
        End If
        Return res
    End Function

    ''' <summary>
    ''' Points the caller's variable at the reversed collection.
    ''' </summary>
    Public Sub Reverse1(ByRef pts As Point3dCollection)
        pts = Reverse(pts)
    End Sub
    ' = = = 0
    <System.Runtime.CompilerServices.Extension>
    Public Function InternalAngle(ByVal pt1 As Point3d, ByVal pcenter As Point3d, ByVal pt2 As Point3d) As Double
        ' Both angles are measured about pcenter in the XY plane; a gap larger than pi is folded
        ' back, so the result lies in 0..pi. Example: 350 and 10 degrees differ by 340, which
        ' gives 20 degrees.
        Dim a1 As Double = Angle2d(pcenter, pt1)
        Dim a2 As Double = Angle2d(pcenter, pt2)
        Dim a3 As Double = Math.Abs(a1 - a2)
        If (a3 > Math.PI) Then
            a3 = (2 * Math.PI) - a3
        End If
        Return a3
    End Function
    ' = = = 1
    Public Function MidPoint(ByVal p1 As Point3d, ByVal p2 As Point3d) As Point3d
        ' Z is always set to 0, whatever the input Z values are.
        Dim cen As New Point3d((p1.X + p2.X) * 0.5, (p1.Y + p2.Y) * 0.5, 0)
        Return cen
    End Function
    ' = = = 2
    Public Function MidPoint(ByVal ln As Autodesk.AutoCAD.DatabaseServices.Curve) As Point3d
        ' Uses the chord between the end points, so for an arc this is not the point on the curve.
        Return MidPoint(ln.StartPoint, ln.EndPoint)
    End Function
    ' = = = 3
    Public Function MidPoint(ByVal ext As Autodesk.AutoCAD.DatabaseServices.Extents3d) As Point3d
        Dim cen As New Point3d(0.5 * (ext.MaxPoint.X + ext.MinPoint.X),
                                0.5 * (ext.MaxPoint.Y + ext.MinPoint.Y), 0)
        Return cen
    End Function
    ' = = = 4
    Public Function CenterPoint(ByVal id As Autodesk.AutoCAD.DatabaseServices.ObjectId) As Point3d
        Dim cen As Point3d = Point3d.Origin
        ' Opens the object read-only in a transaction of its own on the working database and
        ' commits it once the center has been read.
        Using Tran As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Dim obj As Autodesk.AutoCAD.DatabaseServices.DBObject = Tran.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            cen = CenterPoint(obj)
            Tran.Commit()
        End Using
        Return cen
    End Function
    ' = = = 5
    Public Function CenterPoint(d As Autodesk.AutoCAD.DatabaseServices.DBObject) As Point3d
        Dim cen As Point3d
        Dim ent = TryCast(d, Autodesk.AutoCAD.DatabaseServices.Entity)
        ' The center is the middle of the entity's bounding box, with Z 0.
        cen = MidPoint(ent.Bounds.Value)
        Return cen
    End Function
    ' = = = 6
    Public Function Polar(ByVal basepoint As Point3d, ByVal angle As Double, ByVal distance As Double) As Point3d
        ' The base point's Z is kept; only X and Y are moved.
        Return New Point3d(basepoint.X + distance * Math.Cos(angle), basepoint.Y + distance * Math.Sin(angle), basepoint.Z)
    End Function
    ' = = = 7
    <System.Runtime.CompilerServices.Extension>
    Public Function Polar(ByVal basepoint As Point3d, ByVal pt1 As Point3d, ByVal pt2 As Point3d, ByVal distance As Double) As Point3d
        ' The direction comes from pt1 to pt2 in plan. Example: base (0,0), pt1 (0,0), pt2 (0,5),
        ' distance 3 gives angle pi/2 and the point (0,3).
        Return Polar(basepoint, Angle2d(pt1, pt2), distance)
    End Function

    ' = = = 8
    Public Function Polar(ByVal pt1 As Point3d, ByVal pt2 As Point3d, ByVal distance As Double) As Point3d
        ' Moves from pt1 by the given distance toward pt2.
        Return Polar(pt1, pt1, pt2, distance)
    End Function
    ' = = = 9
    Public Function VectorPolar(ByVal angle As Double, ByVal distance As Double) As Vector3d
        Return New Vector3d(distance * Math.Cos(angle), distance * Math.Sin(angle), 0)
    End Function
    ' = = = 10
    Public Function VectorPolar(ByVal pt1 As Point3d, ByVal pt2 As Point3d, ByVal distance As Double) As Vector3d
        Return VectorPolar(Angle2d(pt1, pt2), distance)
    End Function
    ' = = = 11
    Public Function Angle2d(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As Double
        ' Z is ignored; Vector2d.Angle measures the direction from the X axis.
        Dim v As Vector2d = New Vector2d(pt2.X - pt1.X, pt2.Y - pt1.Y)
        Return v.Angle
    End Function
    ' = = = 12
    Public Function Dist2d(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As Double
        Dim v As Vector2d = New Vector2d(pt2.X - pt1.X, pt2.Y - pt1.Y)
        Return v.Length
    End Function
    ' = = = 13
    Public Function To2d(ByVal pt As Point3d) As Point3d
        ' Flattens the point onto Z 0.
        Return New Point3d(pt.X, pt.Y, 0)
    End Function
    Public Function To2dCollection(ByVal pts As Point3dCollection) As Point2dCollection
        Dim res As New Point2dCollection
        For Each p As Point3d In pts
            res.Add(New Point2d(p.X, p.Y))
        Next
        Return res
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub [Set](obj As DBObject, pts As Point3dCollection, Optional tr As Transaction = Nothing)
        Dim ucs = acadApp.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem
        Try
            ' Database-resident objects are raised to write mode; a failure there, for example on
            ' an object already open for write, is ignored.
            If obj.ObjectId <> ObjectId.Null Then obj.UpgradeOpen()
        Catch
        End Try
        ' Case order matters: the specific curve types are tested before Curve, and Curve before
        ' Entity, so arcs and splines are never displaced.
        Select Case True
            Case TypeOf obj Is Polyline
                Dim p As Polyline = TryCast(obj, Polyline)
                Dim nop = p.NumberOfVertices
                ' Overwrites the vertices both sides share, taking only X and Y; new vertices get
                ' zero bulge and zero widths.
                For i As Integer = 0 To Math.Min(nop, pts.Count) - 1
                    p.SetPointAt(i, New Point2d(pts(i).X, pts(i).Y))
                Next
                Select Case Math.Sign(nop - pts.Count)
                    Case 1
                        ' Each pass deletes the vertex at index pts.Count, so the surplus tail is
                        ' removed. Example: 5 vertices and 3 points remove index 3 twice.
                        For i As Integer = pts.Count To nop - 1
                            p.RemoveVertexAt(pts.Count)
                        Next
                    Case -1
                        For i As Integer = nop To pts.Count - 1
                            p.AddVertexAt(i, New Point2d(pts(i).X, pts(i).Y), 0, 0, 0)
                        Next
                End Select

            Case TypeOf obj Is Polyline2d
                Dim pl = TryCast(obj, Polyline2d)
                Dim ids As ObjectIdCollection = New ObjectIdCollection
                ' Old-style polyline vertices are separate database objects, so their ids are
                ' gathered first and each is opened through tr, which must be supplied for this
                ' type.
                For Each id As ObjectId In pl
                    ids.Add(id)
                Next
                For i As Integer = 0 To Math.Min(ids.Count - 1, pts.Count - 1)
                    Dim v As Vertex2d = TryCast(tr.GetObject(ids(i), OpenMode.ForWrite), Vertex2d)
                    v.Position = pts(i)
                Next
                If pts.Count > ids.Count Then
                    For i As Integer = ids.Count To pts.Count - 1
                        Dim vertex As Vertex2d = New Vertex2d(pts(i), 0, 0, 0, 0)
                        pl.AppendVertex(vertex)
                        ' New vertices must be added to the caller's transaction after being
                        ' appended so they commit with it.
                        tr.AddNewlyCreatedDBObject(vertex, True)
                    Next
                Else
                    For i As Integer = pts.Count To ids.Count - 1
                        Dim v As Vertex2d = TryCast(tr.GetObject(ids(i), OpenMode.ForWrite), Vertex2d)
                        v.Erase(True)
                    Next
                End If


            Case TypeOf obj Is Polyline3d
                Dim pl = TryCast(obj, Polyline3d)
                Dim ids As ObjectIdCollection = New ObjectIdCollection
                ' Same scheme as the 2d polyline: update the shared vertices, then erase the
                ' surplus or append new vertices through tr.
                For Each id As ObjectId In pl
                    ids.Add(id)
                Next
                For i As Integer = 0 To Math.Min(ids.Count - 1, pts.Count - 1)
                    Dim v As PolylineVertex3d = TryCast(tr.GetObject(ids(i), OpenMode.ForWrite), PolylineVertex3d)
                    v.Position = pts(i)
                Next
                If ids.Count > pts.Count Then
                    For i As Integer = pts.Count To ids.Count - 1
                        Dim v As PolylineVertex3d = TryCast(tr.GetObject(ids(i), OpenMode.ForWrite), PolylineVertex3d)
                        v.Erase(True)
                    Next
                Else
                    For i As Integer = ids.Count To pts.Count - 1
                        Dim vertex As PolylineVertex3d = New PolylineVertex3d(pts(i))
                        pl.AppendVertex(vertex)
                        tr.AddNewlyCreatedDBObject(vertex, True)
                    Next
                End If
            Case TypeOf obj Is Line
                Dim ln = TryCast(obj, Line)
                ' A line takes exactly the first two points; a circle only takes a new center.
                ln.StartPoint = pts(0)
                ln.EndPoint = pts(1)
            Case TypeOf obj Is Circle
                Dim c = TryCast(obj, Circle)
                c.Center = pts(0)
            Case TypeOf obj Is Curve
                ' Other curves, such as arcs and splines, are left as they are.
            Case TypeOf obj Is Entity
                ' Any other entity, such as a text or a block reference, is moved so that its
                ' point as Coordinates gives it lands on pts(0).
                Dim ent = TryCast(obj, Entity)
                ent.TransformBy(Matrix3d.Displacement(pts(0) - Curves.Coordinates(ent)(0)))
        End Select
    End Sub
    ''' <summary>
    ''' Samples the curve at whole parameters 0, 1, 2 up to the end parameter; on polylines these
    ''' fall on the vertices. CInt rounds to the nearest value (2.5 gives 2), and any parameter the
    ''' curve rejects is skipped.
    ''' </summary>
    Public Function GetOffsetVertexs(c As Autodesk.AutoCAD.DatabaseServices.Curve) As Point3dCollection
        Dim res As New Point3dCollection
        Dim ds As Double = c.GetParameterAtPoint(c.StartPoint)
        Dim de As Double = c.GetParameterAtPoint(c.EndPoint)
        For i As Integer = 0 To CInt(de)
            Try
                res.Add(c.GetPointAtParameter(i))
            Catch ex As Exception

            End Try
        Next
        Return res
    End Function
    ''' <summary>
    ''' Keeps the first occurrence of each point in its original order.
    ''' </summary>
    Public Function RemoveDuplicate(ByVal inpts As Point3dCollection) As Point3dCollection
        Dim pts As New Point3dCollection
        For Each p As Point3d In inpts
            If pts.Contains(p) = False Then
                pts.Add(p)
            End If
        Next
        Return pts
    End Function
    ''' <summary>
    ''' Appends into pts in place, so points already in pts, or repeated within inpts, are added
    ''' only once.
    ''' </summary>
    Public Sub AddRange(ByVal pts As Point3dCollection, ByVal inpts As Point3dCollection)
        If inpts.Count > 0 Then
            For Each p As Point3d In inpts
                If pts.Contains(p) = False Then
                    pts.Add(p)
                End If
            Next
        End If
    End Sub
    Public Function Last(pts As Point3dCollection) As Point3d
        ' The collection must hold at least one point.
        Return pts(pts.Count - 1)
    End Function
End Module
End Namespace
