' Extension helpers for AutoCAD geometry: bands built around a segment, tangent angles, free end
' points, end-to-end connectivity, intersections, extending and offsetting curves, lengths,
' characteristic coordinates, and lightweight polylines built from point lists or extents.
' Splitting runs from BreakInSets or BreakInSetWithPoints, which clone the input curves, collect
' their mutual intersections through IntersectWith and cut each clone with BreakByPoints. Joining
' runs from GetPolylines or ToPolyline, which explode a region and chain the loose pieces end to
' end into polylines, turning arcs into vertex bulges through BulgeFromCurve and recursing into
' nested regions. TryCombine removes every piece it uses from the collection passed to it. Most
' helpers keep no state; Coordinates reads the active document's current UCS.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Public Module Curves
    '-----------------------------------------------------------------------------------------
    <System.Runtime.CompilerServices.Extension>
    Public Function RecOffset(ln As Line, left As Double, right As Double) As Polyline
        ' The line's end points become a two-vertex lightweight polyline, with Z dropped by
        ' FromVertexs, so that the polyline overload in WallInforExtensions can do the work.
        Dim pl = FromVertexs(ln.StartPoint, ln.EndPoint)
        Return WallInforExtensions.RecOffset(pl, left, right)
    End Function
    ''' <summary>
    ''' Builds the four corners with RecOffsetTo and joins them with FromVertexs; the result has
    ''' four vertices and is not marked Closed, so no segment runs from the last corner back to the
    ''' first.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function RecOffset(_p1 As Point3d, _p2 As Point3d, left As Double, Optional extend As Boolean = False, Optional closed As Boolean = True) As Polyline
        Dim pts = RecOffsetTo(_p1, _p2, left, -If(extend, 1, 0), False)
        Return FromVertexs(pts.ToArray)
    End Function
    ''' <summary>
    ''' Returns the four corners of a band of half-width left around the segment p1-p2, two at each
    ''' end, with the direction taken from the normalised p1-to-p2 vector.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function RecOffsetTo(_p1 As Point3d, _p2 As Point3d, left As Double, Optional extend As Double = 0, Optional closed As Boolean = True) As List(Of Point3d)
        Dim p1 = _p1
        Dim p2 = _p2
        Dim v = p1.GetVectorTo(p2).GetNormal
        ' Only a positive extend lengthens the segment, by that amount at each end: p1=(0,0),
        ' p2=(10,0), extend=1 gives (-1,0) and (11,0); zero or negative values leave the ends in
        ' place.
        If extend > 0 Then
            p1 -= v * extend
            p2 += v * extend
        End If
        ' Rotating the unit vector v about the Z axis by HALFPI and by -HALFPI gives the two sides
        ' of the segment; pt1 and pt3 lie on one side, pt2 and pt4 on the other, each left units
        ' from its end point.
        Dim pt1 = p1 + v.RotateBy(HALFPI, Vector3d.ZAxis) * left
        Dim pt2 = p1 + v.RotateBy(-HALFPI, Vector3d.ZAxis) * left
        Dim pt3 = p2 + v.RotateBy(HALFPI, Vector3d.ZAxis) * left
        Dim pt4 = p2 + v.RotateBy(-HALFPI, Vector3d.ZAxis) * left
        ' pt2 and pt4 share a side, so the order pt1, pt2, pt4, pt3 walks round the band (end,
        ' side, end, side) instead of crossing it diagonally.
        Dim pts As New List(Of Point3d) From {pt1, pt2, pt4, pt3}
        Return pts
    End Function
    ''' <summary>
    ''' Measures the curve's direction at the point returned by
    ''' Point3dCollectionExtensions.GetClosestPointTo as the angle of the first derivative from the
    ''' X axis. GetAngleTo without a reference vector is unsigned, in 0 to pi, so (0,1) and (0,-1)
    ''' both give pi/2. If anything in that chain throws, the angle of the chord from start point to
    ''' end point is used instead.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function AngleAtPoint(cv As Curve, pt As Point3d) As Double
        Dim ang As Double
        Try
            ang = cv.GetFirstDerivative(Point3dCollectionExtensions.GetClosestPointTo(pt, cv, False)).GetAngleTo(Vector3d.XAxis)
        Catch ex As Exception
            GoTo line1
        End Try
        Return ang
line1:
        Dim v = cv.StartPoint.GetVectorTo(cv.EndPoint)
        ang = v.GetAngleTo(Vector3d.XAxis)
        Return ang
    End Function
    ' Get LonelyPoints(1 point only) of Curves 
    <Runtime.CompilerServices.Extension()>
    Public Function LonelyPoints(dbs As DBObjectCollection, Optional tol As Double = 0.001) As Point3dCollection
        ' Gathers both end points of every curve and keeps each point with no other end point
        ' within tol; a point always matches itself, hence Count > 1. Lines (0,0)-(5,0) and
        ' (5,0)-(5,5) share (5,0), so only (0,0) and (5,5) come back. A closed curve's start and
        ' end coincide, so it adds nothing. Every item in dbs must be a Curve, or the For Each
        ' cast throws.
        Dim onP As New List(Of Point3d)
        Dim allP As New List(Of Point3d)
        For Each cv As Curve In dbs
            allP.Add(cv.StartPoint)
            allP.Add(cv.EndPoint)
        Next
        For Each pt In allP
            If allP.Where(Function(x) x.DistanceTo(pt) < tol).Count > 1 Then
                Continue For
            End If
            onP.Add(pt)
        Next
        Return onP.ToCollection
    End Function


    '------------------------------------------------------------------dbObjects-------------
    <Runtime.CompilerServices.Extension()>
    Public Function MidPoint(cv As Curve) As Point3d
        ' Lines take the midpoint of their end points directly; any other curve takes the point
        ' half its Length along it. Length returns 0 for types it does not handle, an Ellipse for
        ' one, and GetPointAtDist(0) is then the start point.
        Dim ln1 = TryCast(cv, Line)
        If ln1 IsNot Nothing Then
            Return ln1.StartPoint.MidPointTo(ln1.EndPoint, 0.5)
        End If
        Return cv.GetPointAtDist(0.5 * Length(cv))
    End Function

    ''' <summary>
    ''' Two curves count as connected only when some end of one lies within tol of some end of the
    ''' other; crossing or touching mid-span does not count.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IsConnectedTo(cv As Curve, cv1 As Curve, Optional tol As Double = 0.000001) As Boolean
        If cv1.StartPoint.DistanceTo(cv.StartPoint) <= tol _
        OrElse cv1.StartPoint.DistanceTo(cv.EndPoint) <= tol _
        OrElse cv1.EndPoint.DistanceTo(cv.StartPoint) <= tol _
        OrElse cv1.EndPoint.DistanceTo(cv.EndPoint) <= tol Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same end-point test against a single point; a point on the curve away from its ends gives
    ''' False.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IsConnectedTo(cv As Curve, EndPoint As Point3d, Optional tol As Double = 0.000001) As Boolean
        If EndPoint.DistanceTo(cv.StartPoint) <= tol _
        OrElse EndPoint.DistanceTo(cv.EndPoint) <= tol Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Both objects must be Entity instances for the IntersectWith call. Zero subentity markers
    ''' make the whole of each entity take part, and itype decides whether either operand is treated
    ''' as extended. The result is a new collection, empty when nothing meets.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function Intersects(db1 As DBObject, db2 As DBObject, Optional itype As Intersect = Intersect.OnBothOperands) As Point3dCollection
        Dim pts As New Point3dCollection
        Dim ent1 = TryCast(db1, Entity)
        Dim ent2 = TryCast(db2, Entity)
        ent1.IntersectWith(ent2, itype, pts, IntPtr.Zero, IntPtr.Zero)
        Return pts
    End Function
    ''' <summary>
    ''' True when Intersects finds at least one point.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IntersectP(db1 As DBObject, db2 As DBObject, Optional itype As Intersect = Intersect.OnBothOperands) As Boolean
        Dim pts = db1.Intersects(db2, itype)
        Return pts.Count > 0
    End Function
    ''' <summary>
    ''' Stops at the first member of dbs that meets db and gives False for an empty collection. Each
    ''' member is the first operand of IntersectWith, so with an itype such as ExtendThis it is that
    ''' member, not db, that is treated as extended.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IntersectP(db As DBObject, dbs As DBObjectCollection,
                               itype As Intersect) As Boolean
        Dim rc As Boolean = False
        For Each dbx As DBObject In dbs
            rc = dbx.IntersectP(db, itype)
            If rc Then Exit For
        Next
        Return rc
    End Function

    ''' <summary>
    ''' Extends the end nearer p first, a tie picking the end point; if AutoCAD refuses, it tries
    ''' the other end, and if that also fails the curve is left as it was. Only
    ''' Autodesk.AutoCAD.Runtime.Exception is caught; other exceptions reach the caller.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub TryExtend(cv As Curve, p As Point3d)
        Dim tf = p.DistanceTo(cv.StartPoint) < p.DistanceTo(cv.EndPoint)
        Try
            cv.Extend(tf, p)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Try
                cv.Extend(Not tf, p)
            Catch exx As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Offsets by +offset and by -offset and returns both sets in one list, the +offset pieces
    ''' first; either side may contribute no curve or several.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetTwoOffset1(cv As Curve, offset As Double) As List(Of Curve)
        Dim cvs = cv.GetOffsetCurves(offset)
        Dim cvs2 = cv.GetOffsetCurves(-offset)
        For Each cv2 As DBObject In cvs2
            cvs.Add(cv2)
        Next

        Dim ccc = cvs.ToList()
        Return ccc.ToList(Of Curve)()
    End Function

    ''' <summary>
    ''' Reads the sign of offset as grow or shrink rather than as a side: positive should not reduce
    ''' Area, negative should not increase it. The first piece of the +offset result, or of -offset
    ''' when +offset gives nothing, is tested, and if its area moves the wrong way the first -offset
    ''' piece is taken. Example: closed shape of area 100, offset 1, landing inside at area 64, so
    ''' the -1 offset supplies the outer curve. An offset within 0.0001 of zero returns a clone;
    ''' Nothing comes back when no offset exists.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Function GetFirstOffset(cv As Curve, offset As Double) As Curve
        If Math.Abs(offset) < 0.0001 Then Return TryCast(cv.Clone, Curve)
        Dim ar0 = cv.Area
        Dim cvs = cv.GetOffsetCurves(offset)

        Dim cv1 As Curve = Nothing
        If cvs.Count > 0 Then
            cv1 = TryCast(cvs.Item(0), Curve)
        Else
            cvs = cv.GetOffsetCurves(-offset)
            If cvs.Count > 0 Then
                cv1 = TryCast(cvs.Item(0), Curve)
            End If
        End If
        If cv1 Is Nothing Then Return Nothing
        If offset < 0 Then
            If cv1.Area > ar0 Then
                cvs = cv.GetOffsetCurves(-offset)
                If cvs.Count > 0 Then
                    cv1 = TryCast(cvs.Item(0), Curve)
                    Return cv1
                Else
                    Return Nothing
                End If
            Else
                Return cv1
            End If
        Else
            If cv1.Area < ar0 Then
                cvs = cv.GetOffsetCurves(-offset)
                If cvs.Count > 0 Then
                    cv1 = TryCast(cvs.Item(0), Curve)
                    Return cv1
                Else
                    Return Nothing
                End If
            Else
                Return cv1
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Lines, arcs, circles, ellipses and single-line text are returned as one clone rather than
    ''' exploded, so the caller gets new objects separate from e. Any other entity is exploded into
    ''' its parts; if that throws, the message goes to EDs.Princ and a clone is added instead.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Explode(e As Entity) As DBObjectCollection
        Dim rc As New DBObjectCollection
        Try
            If TypeOf e Is Line _
            OrElse TypeOf e Is Arc _
            OrElse TypeOf e Is Circle _
            OrElse TypeOf e Is Ellipse _
            OrElse TypeOf e Is DBText Then
                rc.Add(TryCast(e.Clone, DBObject))
            Else
                e.Explode(rc)
            End If
        Catch ex As Exception
            EDs.Princ("Explode: " & ex.Message, "")
            rc.Add(TryCast(e.Clone, DBObject))
        End Try
        Return rc
    End Function
    ''' <summary>
    ''' Matches exact runtime types, so a subclass of Line or Polyline falls through; only Circle
    ''' has a TryCast fallback that accepts subclasses. A circle of radius 2 gives 4π ≈ 12.566. A
    ''' spline's length is the distance at its end parameter minus that at its start. Nothing and
    ''' every other type, ellipses and rays included, give 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Length(cv As Curve) As Double
        If cv Is Nothing Then Return 0
        If cv.GetType Is GetType(Line) Then Return TryCast(cv, Line).Length
        If cv.GetType Is GetType(Polyline) Then Return TryCast(cv, Polyline).Length
        If cv.GetType Is GetType(Polyline2d) Then Return TryCast(cv, Polyline2d).Length
        If cv.GetType Is GetType(Polyline3d) Then Return TryCast(cv, Polyline3d).Length

        If cv.GetType Is GetType(Arc) Then Return TryCast(cv, Arc).Length
        If cv.GetType Is GetType(Circle) Then Return TryCast(cv, Circle).Radius * 2 * Math.PI

        Dim ci As Circle = Nothing
        ci = TryCast(cv, Circle)
        If ci IsNot Nothing Then
            Return ci.Radius * Math.PI * 2
        End If
        If cv.GetType Is GetType(Spline) Then
            Dim sp = TryCast(cv, Spline)
            Dim stp As Double = sp.GetDistanceAtParameter(sp.StartParam), enp As Double = sp.GetDistanceAtParameter(sp.EndParam)
            Return enp - stp
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Rounds to i decimals and formats with exactly i digits after the point: i=2 builds "0.00",
    ''' so 3.14159 becomes "3.14" and 2 becomes "2.00"; i=0 builds "0". Math.Round rounds halves to
    ''' even by default, so 2.5 with i=0 gives "2", and a negative i makes Math.Round throw. The
    ''' decimal separator follows the current culture.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function ToString(d As Double, i As Integer) As String
        Dim ds As String = "0"
        If i > 0 Then
            ds = "0."
            Dim n As Integer = i - 1
            For j As Integer = 0 To n
                ds &= "0"
            Next
        End If
        Return Math.Round(d, i).ToString(ds)
    End Function

    ''' <summary>
    ''' Returns characteristic points by type: polyline vertices (first repeated when Closed), ends
    ''' of lines and arcs, a circle's centre, insertion points of blocks, points, text and mtext,
    ''' spline fit points, de-duplicated points of a region's pieces, and otherwise a five-point
    ''' rectangle around the extents. An active document is required even where its UCS goes unused,
    ''' because it is read first. Nothing gives an empty collection.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> ' Get Coordinates of Polylines and Curves 
    Public Function Coordinates(obj As DBObject) As Point3dCollection
        Dim uc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.
            CurrentUserCoordinateSystem

        Dim coors As New Point3dCollection
        If obj Is Nothing Then Return coors
        Dim ply As Polyline = TryCast(obj, Polyline)
        If ply IsNot Nothing Then
            With ply
                Dim num = .NumberOfVertices - 1

                For i = 0 To num
                    Dim pt = .GetPoint3dAt(i)
                    coors.Add(pt)
                Next
                If ply.Closed Then
                    ' Repeating the first vertex lets callers treat a closed polyline as a ring
                    ' whose last point equals its first.
                    coors.Add(coors(0))
                End If
            End With
        Else
            Dim ply2d = TryCast(obj, Polyline2d)
            If ply2d IsNot Nothing Then
                ' Vertices of Polyline2d and Polyline3d are separate objects reached through
                ' ObjectIds, so a polyline not in a database yields no points; a short transaction
                ' opens each vertex for reading.
                If obj.ObjectId <> ObjectId.Null Then
                    Dim objId = obj.ObjectId
                    Using tr As Transaction = objId.Database.TransactionManager.StartTransaction()
                        For Each objId0 As ObjectId In ply2d
                            Dim v2d = TryCast(tr.GetObject(objId0, OpenMode.ForRead), Vertex2d)
                            If v2d IsNot Nothing Then
                                coors.Add(v2d.Position)
                            End If
                        Next
                        If ply2d.Closed Then
                            coors.Add(coors(0))
                        End If
                        tr.Commit()
                    End Using
                End If
            Else
                Dim ply3d = TryCast(obj, Polyline3d)
                If ply3d IsNot Nothing Then
                    If obj.ObjectId <> ObjectId.Null Then
                        Dim objId = obj.ObjectId
                        Using tr As Transaction = objId.Database.TransactionManager.StartTransaction()
                            For Each objId0 As ObjectId In ply3d
                                Dim v3d = DirectCast(tr.GetObject(objId0, OpenMode.ForRead), PolylineVertex3d)
                                If v3d Is Nothing Then Continue For
                                coors.Add(v3d.Position)
                            Next
                            If ply3d.Closed Then
                                coors.Add(coors(0))
                            End If
                            tr.Commit()
                        End Using
                    End If
                Else
                    Dim ar = TryCast(obj, Arc)
                    If ar IsNot Nothing Then
                        coors.Add(ar.StartPoint)
                        coors.Add(ar.EndPoint)
                    Else
                        Dim ln = TryCast(obj, Line)
                        If ln IsNot Nothing Then
                            coors.Add(ln.StartPoint)
                            coors.Add(ln.EndPoint)
                        Else
                            Dim ci = TryCast(obj, Circle)
                            If ci IsNot Nothing Then
                                coors.Add(ci.Center)
                            Else
                                Dim bl = TryCast(obj, BlockReference)
                                If bl IsNot Nothing Then
                                    coors.Add(bl.Position)
                                Else
                                    Dim db = TryCast(obj, DBPoint)
                                    If db IsNot Nothing Then
                                        coors.Add(db.Position)
                                    Else
                                        Dim dt = TryCast(obj, DBText)
                                        If dt IsNot Nothing Then
                                            ' Left-baseline text is anchored at Position; any
                                            ' other justification is anchored at AlignmentPoint,
                                            ' so that point is reported.
                                            If dt.VerticalMode <> TextVerticalMode.TextBase OrElse dt.HorizontalMode <> TextHorizontalMode.TextLeft Then
                                                coors.Add(dt.AlignmentPoint)
                                            Else
                                                coors.Add(dt.Position)
                                            End If
                                        Else
                                            Dim mt = TryCast(obj, MText)
                                            If mt IsNot Nothing Then
                                                coors.Add(mt.Location)
                                            Else
                                                Dim sp = TryCast(obj, Spline)
                                                If sp IsNot Nothing Then
                                                    ' Only fit points are read; a spline defined by
                                                    ' control points alone has NumFitPoints of 0 and
                                                    ' adds nothing.
                                                    For i As Integer = 0 To sp.NumFitPoints - 1
                                                        coors.Add(sp.GetFitPointAt(i))
                                                    Next
                                                Else
                                                    Dim reg = TryCast(obj, Region)
                                                    If reg IsNot Nothing Then
                                                        ' The region is exploded into temporary pieces; each
                                                        ' curve piece goes back through Coordinates and only
                                                        ' points not already present are kept, so a corner
                                                        ' shared by two edges appears once. The pieces are
                                                        ' disposed afterwards.
                                                        Dim dbs As New DBObjectCollection
                                                        reg.Explode(dbs)
                                                        For Each dbx As DBObject In dbs
                                                            Dim cv = TryCast(dbx, Curve)
                                                            If cv IsNot Nothing Then
                                                                Dim pts = Coordinates(cv)
                                                                For Each pt As Point3d In pts
                                                                    If coors.Contains(pt) Then Continue For
                                                                    coors.Add(pt)
                                                                Next
                                                            End If
                                                        Next
                                                        For Each dbx As DBObject In dbs
                                                            dbx.Dispose()
                                                        Next
                                                    Else
                                                        Dim o3o = TryCast(obj, Entity)
                                                        If o3o IsNot Nothing Then
                                                            ' GeometricExtents are in world coordinates;
                                                            ' transforming the box by the inverse UCS gives
                                                            ' corners in UCS terms, and the five points trace
                                                            ' min, upper-left, max, lower-right and back to min.
                                                            ' Only this branch maps through the UCS, and the two
                                                            ' built corners take Z = 0.
                                                            Dim ex = o3o.GeometricExtents
                                                            ex.TransformBy(uc.Inverse())
                                                            Dim minPt = ex.MinPoint
                                                            Dim maxPt = ex.MaxPoint
                                                            coors.Add(minPt)
                                                            coors.Add(New Point3d(minPt.X, maxPt.Y, 0))
                                                            coors.Add(maxPt)
                                                            coors.Add(New Point3d(maxPt.X, minPt.Y, 0))
                                                            coors.Add(minPt)
                                                        End If

                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return coors
    End Function
    ''' <summary>
    ''' Five vertices with the last repeating MinPoint, so the rectangle looks closed while Closed
    ''' stays False; only X and Y are kept.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Function FromExtents(MinPoint As Point3d, MaxPoint As Point3d) As Polyline
        Dim rc = FromVertexs(MinPoint, New Point3d(MinPoint.X, MaxPoint.Y, 0),
            MaxPoint, New Point3d(MaxPoint.X, MinPoint.Y, 0), MinPoint
                             )
        Return rc
    End Function
    ''' <summary>
    ''' Four corners with Closed set, giving the same outline as FromExtents without a duplicate
    ''' vertex.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Function FromExtents2Closed(MinPoint As Point3d, MaxPoint As Point3d) As Polyline
        Dim rc = FromVertexs(MinPoint, New Point3d(MinPoint.X, MaxPoint.Y, 0),
            MaxPoint, New Point3d(MaxPoint.X, MinPoint.Y, 0))
        rc.Closed = True
        Return rc
    End Function
    ''' <summary>
    ''' Returns Nothing for fewer than two points. Interlocked.Increment returns the increased i and
    ''' i - 1 is read after it, so Math.Min picks the old value: vertices go in at 0, 1, 2 and on,
    ''' in array order. Only X and Y are used, with zero bulge and width; the constructor argument
    ''' is only a capacity.
    ''' </summary>
    Function FromVertexs(ParamArray pts() As Point3d) As Polyline
        Dim pl As Polyline = Nothing

        If pts.Length > 1 Then
            pl = New Polyline(pts.Length)
            Dim i As Integer = 0
            For Each pt In pts
                pl.AddVertexAt(Math.Min(System.Threading.Interlocked.Increment(i), i - 1), New Point2d(pt.X, pt.Y), 0, 0, 0)
            Next
        End If
        Return pl
    End Function
    ''' <summary>
    ''' Collects where e meets each curve in dbs, skipping an entry equal to e so a curve in its own
    ''' list is not tested against itself. A point within tol of one already kept is dropped, so
    ''' three lines meeting at (0,0) give e one (0,0) rather than one per neighbour.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IntersectWith(e As Entity, dbs As List(Of Curve), its As Intersect,
                                   Optional tol As Double = 0.001) As List(Of Point3d)
        Dim rc As New List(Of Point3d)
        For Each dbx As Curve In dbs
            If e = dbx Then Continue For
            Dim ptc As New Point3dCollection
            e.IntersectWith(dbx, its, ptc, IntPtr.Zero, IntPtr.Zero)
            For Each pt As Point3d In ptc
                If rc.Any(Function(x) x.DistanceTo(pt) < tol) Then Continue For
                rc.Add(pt)
            Next
        Next
        Return rc
    End Function

    ''' <summary>
    ''' Splits cv at those of pts that lie on it strictly between its ends, copying cv's XData to
    ''' every piece. When no point qualifies the list holds cv itself, not a copy; a successful
    ''' split returns new curves and a failed split returns a clone, so callers that dispose or add
    ''' results must allow for all three.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function BreakByPoints(cv As Curve, pts As List(Of Point3d)) As List(Of Curve)
        Dim rc As New List(Of Curve)

        Dim ptcas As New Point3dCollection
        If cv Is Nothing Then Return rc
        Dim rb = cv.XData
        Dim doubleCollection = New DoubleCollection()
        For Each pt In pts
            Dim p1 = Point3d.Origin
            Dim r As Double = 0
            Try
                p1 = cv.GetClosestPointTo(pt, False)
                p1 = cv.GetClosestPointTo(p1, False)

                ' The 1.0 defaults stand when reading an end point throws (the log below reports
                ' such a curve as infinite or closed), so that end never rules the point out.
                Dim d1 = 1.0
                Dim d2 = 1.0
                Try
                    d1 = p1.DistanceTo(cv.StartPoint)
                Catch ex As Exception

                End Try
                Try
                    d2 = p1.DistanceTo(cv.EndPoint)
                Catch ex As Exception

                End Try
                ' Points more than 1e-5 off the curve or on either end are skipped, as a split
                ' there gives no piece. Line (0,0)-(10,0) with pts (5,0), (5,1), (10,0): (5,1) is
                ' 1 from its projection and (10,0) is the end, so only (5,0) remains, at parameter
                ' 5.
                If p1.DistanceTo(pt) > 0.00001 OrElse d2 < 0.00001 OrElse d1 < 0.00001 Then
                    Continue For
                End If
                r = cv.GetParameterAtPoint(p1)
                ' Parameters are compared exactly, so two points at one parameter give a single
                ' split; ptcas keeps the accepted points only for the failure log.
                If Not doubleCollection.Contains(r) Then
                    doubleCollection.Add(r)
                    ptcas.Add(pt)
                End If

            Catch ex As System.Exception
                EDs.WriteLine("GetParameterAtPoint:" & ex.Message, "")
                Try
                    EDs.WriteLine(pt.ToString & " d=" & p1.DistanceTo(pt).ToString & " cv: " & EDs.ToXY(cv.StartPoint) & "/" & EDs.ToXY(cv.EndPoint), "")
                Catch exx As System.Exception
                    EDs.WriteLine(pt.ToString & " d=" & p1.DistanceTo(pt).ToString & " cv: Infinite Curve/Closed", "")
                End Try

                EDs.WriteLine("Alll pr=" & String.Join(" ", doubleCollection.ToArray), "")
                EDs.WriteLine("p1=" & EDs.ToXY(p1) & " r=" & r.ToString(), "")
            End Try
        Next
        If doubleCollection.Count = 0 Then
            rc.Add(cv)
            Return rc
        End If

        ' GetSplitCurves needs the parameters in ascending order, so the collection is sorted in
        ' place by exchanging out-of-order pairs.
        If doubleCollection.Count > 1 Then
            For i As Integer = 0 To doubleCollection.Count - 1 - 1
                For j As Integer = i + 1 To doubleCollection.Count - 1
                    If doubleCollection(i) > doubleCollection(j) Then
                        Dim t As Double = doubleCollection(i)
                        doubleCollection(i) = doubleCollection(j)
                        doubleCollection(j) = t
                    End If
                Next
            Next
        End If
        Try
            Dim cvs = cv.GetSplitCurves(doubleCollection)
            For Each o As DBObject In cvs
                Dim cvx = TryCast(o, Curve)
                If cvx Is Nothing Then Continue For
                ' A failed XData copy is ignored and the piece is kept without it.
                Try
                    cvx.XData = rb
                Catch exxx As System.Exception

                End Try

                rc.Add(cvx)
            Next
        Catch ex As System.Exception
            EDs.Princ("GetSplitCurves:" & ex.Message, "")
            For Each pt As Point3d In ptcas
                EDs.WriteLine(pt.ToString, "")
            Next
            rc.Add(TryCast(cv.Clone, Curve))
        End Try


        Return rc
    End Function
    ''' <summary>
    ''' Works on clones, leaving dbs0 untouched. Each clone is cut where it meets any other clone
    ''' and at the extra pts0 points, Union dropping exact duplicates; BreakByPoints ignores extra
    ''' points not on that clone. pts0 must not be Nothing, as Union needs both sequences.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function BreakInSetWithPoints(dbs0 As List(Of Curve), pts0 As List(Of Point3d), Optional tol As Double = 0.001) As List(Of Curve)
        Dim rc As New List(Of Curve)
        Dim dbs = dbs0.Select(Function(x) TryCast(x.Clone, Curve)).ToList()
        For Each cvi In dbs
            Dim pts = cvi.IntersectWith(dbs, Intersect.OnBothOperands, tol).OfType(Of Point3d)().Union(pts0).ToList()
            If pts.Count = 0 Then
                rc.Add(cvi)
            Else
                For Each dbx As Curve In cvi.BreakByPoints(pts)
                    rc.Add(dbx)
                Next
            End If
        Next

        Return rc
    End Function
    ''' <summary>
    ''' Cuts clones of the curves at their mutual intersections only: two lines crossing as an X
    ''' come back as four pieces. A clone meeting nothing passes through whole, and the input curves
    ''' are not modified.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function BreakInSets(dbs0 As List(Of Curve), Optional tol As Double = 0.001) As List(Of Curve)
        Dim rc As New List(Of Curve)
        Dim dbs = dbs0.Select(Function(x) TryCast(x.Clone, Curve)).ToList()
        For Each cvi In dbs
            Dim pts = cvi.IntersectWith(dbs, Intersect.OnBothOperands, tol)
            If pts.Count = 0 Then
                rc.Add(cvi)
            Else
                For Each dbx As Curve In cvi.BreakByPoints(pts)
                    rc.Add(dbx)
                Next
            End If
        Next

        Return rc
    End Function
    ''' <summary>
    ''' Chains open curves that meet end to end, within tol and optionally only on the same layer,
    ''' into lightweight polylines with arcs as bulges. Closed curves and curves whose ends meet
    ''' within 1e-6 pass into the result unchanged; regions among the non-curves go through
    ''' GetPolylines. Chained curves are removed from cvs and not added to the result, and each
    ''' outer pass builds one polyline. An empty input is returned as it is, not as a new
    ''' collection.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function TryCombine(cvs As DBObjectCollection, Optional samelayer As Boolean = False, Optional tol As Double = 0.01) As DBObjectCollection
        Dim rc As New DBObjectCollection()
        If cvs.Count < 1 Then Return cvs
        Dim tf As Boolean = False
        While Not tf AndAlso cvs.Count > 0
            Dim numOfCurve = 0 : Dim num0OfCurve = 0
            Dim n As Integer = -1
            For i As Integer = 0 To cvs.Count - 1
                ' The For bound was fixed when the loop started but items are removed inside it,
                ' so i is checked against the current count and stepped back after each removal.
                If i > cvs.Count - 1 Then Exit For
                Dim cv = TryCast(cvs.Item(i), Curve)
                If cv Is Nothing Then
                    num0OfCurve += 1
                    Continue For
                End If

                If cv.Closed Then
                    rc.Add(cv) : cvs.Remove(cv) : i -= 1 : Continue For
                End If
                If cv.StartPoint.DistanceTo(cv.EndPoint) < 0.000001 Then
                    rc.Add(cv) : cvs.Remove(cv) : i -= 1 : Continue For
                End If


                numOfCurve += 1
                ' n marks the first open curve; later removals sit at higher indices, so n stays
                ' valid.
                If n = -1 Then n = i
            Next
            If n >= 0 Then

                Dim cv0 = TryCast(cvs(n), Curve)
                Dim plt = New Polyline()
                ' The chain starts as cv0's two ends, carrying cv0's bulge on the first segment
                ' when it is an arc.
                plt.AddVertexAt(plt.NumberOfVertices, cv0.StartPoint.To2d, BulgeFromCurve(cv0, False), 0, 0)
                plt.AddVertexAt(plt.NumberOfVertices, cv0.EndPoint.To2d, 0, 0, 0)
                cvs.Remove(cv0)
                Dim ptx = cv0.EndPoint
                Try
                    If cv0.Layer <> "" Then
                        plt.Layer = cv0.Layer
                    End If

                Catch ex As System.Exception

                End Try

                Dim num1 = cvs.Count + 1
                ' Repeats while curves beyond the non-curves remain and the last pass attached
                ' one; num1 starts at Count + 1 so the first pass always runs. Each pass attaches
                ' at most one curve and leaves the For Each at once, so cvs is not changed while
                ' being enumerated.
                While cvs.Count > num0OfCurve AndAlso cvs.Count < num1

                    num1 = cvs.Count
                    For Each dbx As DBObject In cvs
                        Dim cv = TryCast(dbx, Curve)
                        If cv Is Nothing Then Continue For
                        If samelayer AndAlso cv.Layer <> plt.Layer Then Continue For
                        If cv.StartPoint.Equal(ptx, tol) OrElse cv.EndPoint.Equal(ptx, tol) Then
                            ' The bulge goes on the segment starting at the current last vertex,
                            ' its sign flipped when the arc is walked from its end point back to
                            ' its start.
                            Dim bx1 = BulgeFromCurve(cv, cv.EndPoint.Equal(ptx, tol))
                            If bx1 <> 0 Then
                                plt.SetBulgeAt(plt.NumberOfVertices - 1, bx1)
                            End If
                            If cv.StartPoint.Equal(ptx, tol) Then
                                ptx = cv.EndPoint
                            Else
                                ptx = cv.StartPoint
                            End If
                            plt.AddVertexAt(plt.NumberOfVertices, ptx.To2d, 0, 0, 0)
                            cvs.Remove(cv)
                            Exit For
                        End If
                    Next

                End While
                ' Reversing puts cv0's start point at the end, so the second loop extends the
                ' chain backwards from there; the final ReverseCurve restores cv0's direction,
                ' bulges included.
                plt.ReverseCurve()
                ptx = plt.EndPoint

                num1 = cvs.Count + 1
                While cvs.Count > num0OfCurve AndAlso cvs.Count < num1

                    num1 = cvs.Count

                    For Each dbx As DBObject In cvs
                        Dim cv = TryCast(dbx, Curve)
                        If cv Is Nothing Then Continue For
                        If samelayer AndAlso cv.Layer <> plt.Layer Then Continue For
                        If cv.StartPoint.Equal(ptx, tol) OrElse cv.EndPoint.Equal(ptx, tol) Then
                            Dim bx1 = BulgeFromCurve(cv, cv.EndPoint.Equal(ptx, tol))
                            If bx1 <> 0 Then
                                plt.SetBulgeAt(plt.NumberOfVertices - 1, bx1)
                            End If
                            If cv.StartPoint.Equal(ptx, tol) Then
                                ptx = cv.EndPoint
                            Else
                                ptx = cv.StartPoint
                            End If
                            plt.AddVertexAt(plt.NumberOfVertices, ptx.To2d, 0, 0, 0)
                            cvs.Remove(cv)
                            Exit For
                        End If
                    Next

                End While
                plt.ReverseCurve()

                rc.Add(plt)


                If cvs.Count = num0OfCurve Then
                    tf = True
                End If
            End If
            ' Non-curve items that are regions become polylines through GetPolylines and are
            ' removed; other non-curves stay in cvs.
            If num0OfCurve > 0 AndAlso cvs.Count > 0 Then
                For Each dbx As DBObject In cvs.ToList()
                    Dim reg1 = TryCast(dbx, Region)
                    If reg1 IsNot Nothing Then
                        DBObjectCollections.Add(rc, GetPolylines(reg1))
                        cvs.Remove(reg1)
                    End If
                Next
            End If
            If cvs.Count = 0 Then
                tf = True
            End If
            ' With no open curve found nothing more can be chained, so the loop ends even if
            ' non-curves remain.
            If n < 0 Then Exit While
        End While
        Return rc
    End Function
    ''' <summary>
    ''' Explodes the region and chains its pieces with TryCombine at 0.01 tolerance on any layer; a
    ''' null or zero-area region gives an empty collection.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetPolylines(reg As Region) As DBObjectCollection
        Dim rc As New DBObjectCollection
        If reg Is Nothing OrElse reg.Area = 0 Then Return rc
        Dim cvs = Explode(reg)
        For Each dbx As DBObject In cvs.ToList()
            Dim reg1 = TryCast(dbx, Region)
            If reg1 IsNot Nothing Then
                ' Loops from nested regions take the nested region's place among the pieces
                ' before they are chained together with a tolerance of 0.01.
                DBObjectCollections.Add(cvs, GetPolylines(reg1))
                cvs.Remove(reg1)
            End If
        Next
        Return TryCombine(cvs, False, 0.01)
    End Function

    ''' <summary>
    ''' An arc's bulge is tan of a quarter of its included angle; when StartAngle exceeds EndAngle
    ''' the arc crosses angle 0, so 2π (8 × atan 1) is taken off the start. Arc 0 to π/2 gives
    ''' tan(π/8) ≈ 0.414; arc 3π/2 to π/2 spans π and gives 1. clockwise negates it for an arc
    ''' walked end to start; a non-arc gives 0.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Private Function BulgeFromCurve(cv As Curve, clockwise As Boolean) As Double
        Dim rc As Double = 0
        Dim ar = TryCast(cv, Arc)
        If ar IsNot Nothing Then
            Dim t As Double
            If ar.StartAngle > ar.EndAngle Then
                t = ar.StartAngle - 8 * Math.Atan(1)
            Else
                t = ar.StartAngle
            End If
            rc = Math.Tan((ar.EndAngle - t) / 4)
            If clockwise Then
                rc = -rc
            End If
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Picks the curve of largest Area among the loops from ToPolyline, so for a region with holes
    ''' the outer loop wins; Nothing when there are no loops.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPolylineSingle(reg As Region) As Curve
        Dim bnd As DBObjectCollection = reg.ToPolyline
        If bnd.Count <= 0 Then Return Nothing
        Dim bndx = bnd.OfType(Of Curve)()
        Dim bnds = bndx.OrderBy(Function(x) x.Area)
        Return bnds.LastOrDefault
    End Function
    ''' <summary>
    ''' Like TryCombine but for one region's own pieces: points match by Point3d's = operator rather
    ''' than an explicit tolerance, vertices are taken in a plane through the origin with the
    ''' region's normal, the polyline copies the region's properties, and used pieces are disposed.
    ''' Closed pieces such as circles are returned as they are; nested regions are converted
    ''' recursively and disposed.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPolyline(reg As Region) As DBObjectCollection
        Dim rc As New DBObjectCollection
        Dim cvs As New DBObjectCollection
        reg.Explode(cvs)

        Dim plane = New Plane(New Point3d(0, 0, 0), reg.Normal)
        Dim tf = False
        While Not tf AndAlso cvs.Count > 0
            Dim numOfCurve = 0 : Dim num0OfCurve = 0
            Dim n As Integer = -1
            For i As Integer = 0 To cvs.Count - 1
                ' As in TryCombine: closed curves are removed and i steps back, so i is kept inside
                ' the shrinking collection.
                If i > cvs.Count - 1 Then Exit For
                Dim cv = TryCast(cvs.Item(i), Curve)
                If cv Is Nothing Then
                    num0OfCurve += 1
                    Continue For
                End If

                If cv.Closed Then
                    rc.Add(cv) : cvs.Remove(cv) : i -= 1 : Continue For
                End If

                numOfCurve += 1
                If n = -1 Then n = i
            Next
            If n >= 0 Then

                ' The chain grows only from cv0's end point; a region loop is closed, so when its
                ' pieces meet end to end that single direction walks round to cv0's start.
                Dim cv0 As Curve = DirectCast(cvs(n), Curve)
                Dim plt = New Polyline
                plt.SetPropertiesFrom(reg)
                plt.AddVertexAt(plt.NumberOfVertices, cv0.StartPoint.Convert2d(plane), BulgeFromCurve(cv0, False), 0, 0)
                plt.AddVertexAt(plt.NumberOfVertices, cv0.EndPoint.Convert2d(plane), 0, 0, 0)
                cvs.Remove(cv0)
                Dim ptx = cv0.EndPoint
                ' cv0 belongs only to the exploded set, so it is disposed once its end points are
                ' copied.
                cv0.Dispose()
                Dim num1 = cvs.Count + 1
                While cvs.Count > num0OfCurve AndAlso cvs.Count < num1

                    num1 = cvs.Count
                    For Each dbx As DBObject In cvs
                        Dim cv = TryCast(dbx, Curve)
                        If cv IsNot Nothing Then
                            If cv.StartPoint = ptx OrElse cv.EndPoint = ptx Then
                                Dim bx1 = BulgeFromCurve(cv, cv.EndPoint = ptx)
                                If bx1 <> 0 Then
                                    plt.SetBulgeAt(plt.NumberOfVertices - 1, bx1)
                                End If
                                If cv.StartPoint = ptx Then
                                    ptx = cv.EndPoint
                                Else
                                    ptx = cv.StartPoint
                                End If
                                plt.AddVertexAt(plt.NumberOfVertices, ptx.Convert2d(plane), 0, 0, 0)
                                cvs.Remove(cv)
                                cv.Dispose()
                                Exit For
                            End If
                        End If
                    Next
                End While
                ' Vertices were stored as 2D coordinates in the plane, so PlaneToWorld moves the
                ' polyline back onto the region's plane in world space.
                plt.TransformBy(Matrix3d.PlaneToWorld(plane))

                rc.Add(plt)

                If cvs.Count = num0OfCurve Then
                    tf = True
                End If
            End If
            If num0OfCurve > 0 AndAlso cvs.Count > 0 Then
                For Each dbx As DBObject In cvs.ToList()
                    Dim reg1 = TryCast(dbx, Region)
                    If reg1 IsNot Nothing Then
                        DBObjectCollections.Add(rc, ToPolyline(reg1))
                        cvs.Remove(reg1)
                        reg1.Dispose()
                    End If
                Next
            End If
            If cvs.Count = 0 Then
                tf = True
            End If
        End While
        Return rc
    End Function
End Module
End Namespace
