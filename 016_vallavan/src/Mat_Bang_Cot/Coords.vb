' Point helpers for AutoCAD geometry: polar offsets that move only in the XY plane and keep the
' base Z, interpolation between points, picking the nearer or farther of two points, and
' translation. Coordinates turns a database object into a list of representative points, chosen by
' its concrete type, and falls back to a bounding rectangle for other entities. It reads the
' active document's UCS, so an open document must exist. For database-resident 2D and 3D polylines
' it also opens its own transaction. FromExtents and FromVertexs build lightweight polylines from
' corner points.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Cot
Module Coords
    ''' <summary>
    ''' Returns the point halfway from MaxPoint to MinPoint. Direction and distance are measured in
    ''' 3D, so Z is halfway as well.
    ''' </summary>
    Public Function Center(ext As Extents3d) As Point3d
        Return MidPointTo(ext.MaxPoint, ext.MinPoint)
    End Function

    ''' <summary>
    ''' The angle comes from the XY projection of basepoint→pt, so pt's Z is ignored and the result
    ''' keeps basepoint.Z; e.g. basepoint (0,0,5), pt (3,4,9), distance 10 gives (6,8,5).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function Polar(basepoint As Point3d, pt As Point3d, distance As Double) As Point3d
        Dim angle = GetAngleTo(basepoint, pt)
        Polar = New Point3d(basepoint.X + distance * Math.Cos(angle), basepoint.Y + distance * Math.Sin(angle), basepoint.Z)
    End Function

    ''' <summary>
    ''' Angle is in radians from +X in the XY plane; a negative distance lands on the opposite side
    ''' of basepoint.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function Polar(basepoint As Point3d, angle As Double, distance As Double) As Point3d
        Polar = New Point3d(basepoint.X + distance * Math.Cos(angle), basepoint.Y + distance * Math.Sin(angle), basepoint.Z)
    End Function

    ''' <summary>
    ''' Tries both directions, angle and angle+π, at |distance| and keeps whichever gives the larger
    ''' Y, then applies the signed distance along it; e.g. angle -π/2, distance 2 picks π/2 and
    ''' returns basepoint+(0,2,0), while distance -2 returns the point below. If pt.Y does not
    ''' strictly exceed pt2.Y, angle+π is used.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function PolarUp(basepoint As Point3d, angle As Double, distance As Double) As Point3d
        Dim pt = Polar(basepoint, angle, Maths.Abs(distance))
        Dim pt2 = Polar(basepoint, angle + Math.PI, Maths.Abs(distance))
        Return If(pt.Y > pt2.Y, Polar(basepoint, angle, distance), Polar(basepoint, angle + Math.PI, distance))
    End Function

    ''' <summary>
    ''' Mirror of PolarUp: keeps the direction whose |distance| point has the smaller Y, with
    ''' angle+π used when pt.Y is not strictly smaller.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function PolarDown(basepoint As Point3d, angle As Double, distance As Double) As Point3d
        Dim pt = Polar(basepoint, angle, Maths.Abs(distance))
        Dim pt2 = Polar(basepoint, angle + Math.PI, Maths.Abs(distance))
        Return If(pt.Y < pt2.Y, Polar(basepoint, angle, distance), Polar(basepoint, angle + Math.PI, distance))
    End Function

    ''' <summary>
    ''' Linear interpolation: param 0 gives p1, 1 gives p2, and values outside 0..1 extrapolate;
    ''' e.g. (0,0,0) to (10,0,0) with param 0.25 gives (2.5,0,0).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function MidPointTo(p1 As Point3d, p2 As Point3d, Optional param As Double = 0.5) As Point3d
        Return p1 + p1.GetVectorTo(p2) * param
    End Function

    ''' <summary>
    ''' New Plane is the XY plane through the origin, so Z is dropped before the angle of the 2D
    ''' vector from +X is taken.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function GetAngleTo(pt1 As Point3d, pt2 As Point3d) As Double
        Return pt1.GetVectorTo(pt2).Convert2d(New Plane).Angle
    End Function

    ''' <summary>
    ''' On equal distances p1 is returned, since only a strictly smaller distance switches to p2.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function Near(givenpt As Point3d, p1 As Point3d, p2 As Point3d) As Point3d
        Near = p1
        If p2.DistanceTo(givenpt) < p1.DistanceTo(givenpt) Then
            Near = p2
        End If
    End Function

    ''' <summary>
    ''' On equal distances p1 is returned, since only a strictly larger distance switches to p2.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function Far(givenpt As Point3d, p1 As Point3d, p2 As Point3d) As Point3d
        Far = p1
        If p2.DistanceTo(givenpt) > p1.DistanceTo(givenpt) Then
            Far = p2
        End If
    End Function

    ''' <summary>
    ''' Omitted offsets default to 0, so p3.Move(y:=2) shifts only Y.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function Move(p3 As Point3d, Optional x As Double = 0, Optional y As Double = 0, Optional z As Double = 0) As Point3d
        Return New Point3d(p3.X + x, p3.Y + y, p3.Z + z)
    End Function

    ''' <summary>
    ''' Type tests run in a fixed order and the first match decides the points. Nothing, or a
    ''' non-entity that matches no branch, yields an empty collection. The UCS is read before the
    ''' Nothing check, so even that case needs an active document.
    ''' </summary>
    Function Coordinates(obj As DBObject) As Point3dCollection
        Dim ucs = Core.Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem
        Dim pts As Point3dCollection = New Point3dCollection()
        If obj Is Nothing Then Return pts
        Dim lwPline As Polyline = TryCast(obj, Polyline)
        If lwPline IsNot Nothing Then
            Dim count = lwPline.NumberOfVertices

            For i = 0 To count - 1
                Dim coord = lwPline.GetPoint3dAt(i)
                pts.Add(coord)
            Next

            ' A closed polyline repeats its first vertex at the end so the point list forms a
            ' closed ring.
            If lwPline.Closed Then pts.Add(pts(0))

        Else
            Dim pline2d As Polyline2d = TryCast(obj, Polyline2d)

            If pline2d IsNot Nothing Then
                ' Polyline2d vertices are separate objects reached by ObjectId, so they are read
                ' through a transaction on the owning database; an object without an ObjectId adds
                ' nothing.
                If obj.ObjectId <> ObjectId.Null Then
                    Dim id = obj.ObjectId
                    Using Trans As Transaction = id.Database.TransactionManager.StartTransaction
                        For Each vertexId As ObjectId In pline2d
                            ' Items that are not Vertex2d are skipped.
                            Dim PlineVertex = TryCast(Trans.GetObject(vertexId, OpenMode.ForRead), Vertex2d)
                            If PlineVertex IsNot Nothing Then
                                pts.Add(PlineVertex.Position)
                            End If
                        Next

                        If pline2d.Closed Then pts.Add(pts(0))

                        ' Nothing is modified; the transaction is committed after the read-only
                        ' access.
                        Trans.Commit()
                    End Using
                End If

            Else
                Dim pline3d As Polyline3d = TryCast(obj, Polyline3d)

                If pline3d IsNot Nothing Then
                    If obj.ObjectId <> ObjectId.Null Then
                        Dim id = obj.ObjectId
                        ' Same vertex walk as the Polyline2d branch, for PolylineVertex3d objects.
                        Using Trans As Transaction = id.Database.TransactionManager.StartTransaction
                            For Each vertexId As ObjectId In pline3d
                                Dim PlineVertex = DirectCast(Trans.GetObject(vertexId, OpenMode.ForRead), PolylineVertex3d)
                                If PlineVertex Is Nothing Then Continue For
                                pts.Add(PlineVertex.Position)
                            Next

                            If pline3d.Closed Then pts.Add(pts(0))
                            Trans.Commit()
                        End Using
                    End If

                Else
                    Dim arcEnt As Arc = TryCast(obj, Arc)

                    If arcEnt IsNot Nothing Then
                        ' Only the two ends of an arc are reported, not its center or midpoint.
                        pts.Add(arcEnt.StartPoint)
                        pts.Add(arcEnt.EndPoint)

                    Else
                        Dim lineEnt As Line = TryCast(obj, Line)

                        If lineEnt IsNot Nothing Then
                            pts.Add(lineEnt.StartPoint)
                            pts.Add(lineEnt.EndPoint)

                        Else
                            Dim circleEnt As Circle = TryCast(obj, Circle)

                            If circleEnt IsNot Nothing Then
                                ' A circle contributes its center alone.
                                pts.Add(circleEnt.Center)

                            Else
                                Dim blockRef As BlockReference = TryCast(obj, BlockReference)

                                If blockRef IsNot Nothing Then
                                    pts.Add(blockRef.Position)

                                Else
                                    Dim pointEnt As DBPoint = TryCast(obj, DBPoint)

                                    If pointEnt IsNot Nothing Then
                                        pts.Add(pointEnt.Position)

                                    Else
                                        Dim textEnt As DBText = TryCast(obj, DBText)

                                        If textEnt IsNot Nothing Then
                                            ' Any justification other than left/baseline places
                                            ' the text by AlignmentPoint; the default
                                            ' left/baseline text uses Position.
                                            If textEnt.VerticalMode <> TextVerticalMode.TextBase OrElse textEnt.HorizontalMode <> TextHorizontalMode.TextLeft Then
                                                pts.Add(textEnt.AlignmentPoint)
                                            Else
                                                pts.Add(textEnt.Position)
                                            End If
                                        Else
                                            Dim mtextEnt As MText = TryCast(obj, MText)

                                            If mtextEnt IsNot Nothing Then
                                                pts.Add(mtextEnt.Location)
                                            Else
                                                Dim splineEnt = TryCast(obj, Spline)

                                                If splineEnt IsNot Nothing Then
                                                    ' Only fit points are collected; with NumFitPoints 0
                                                    ' the loop runs from 0 to -1 and adds nothing.
                                                    Dim lastIndex = splineEnt.NumFitPoints - 1

                                                    For i = 0 To lastIndex
                                                        pts.Add(splineEnt.GetFitPointAt(i))
                                                    Next
                                                Else
                                                    Dim regionEnt As Region = TryCast(obj, Region)

                                                    If regionEnt IsNot Nothing Then
                                                        Dim DbCollection As DBObjectCollection = New DBObjectCollection()

                                                        ' The region is exploded into curves, and each curve
                                                        ' is passed back through Coordinates; a point is
                                                        ' skipped when pts.Contains already reports it.
                                                        regionEnt.Explode(DbCollection)

                                                        For Each dbo As DBObject In DbCollection
                                                            Dim curveEnt As Curve = TryCast(dbo, Curve)
                                                            If curveEnt Is Nothing Then Continue For
                                                            Dim curvePts = Coordinates(curveEnt)
                                                            For Each curvePt As Point3d In curvePts
                                                                If Not pts.Contains(curvePt) Then pts.Add(curvePt)
                                                            Next
                                                        Next
                                                        ' The exploded pieces are in-memory objects created
                                                        ' here, so they are disposed once their points are
                                                        ' read.
                                                        For Each dbo As DBObject In DbCollection
                                                            dbo.Dispose()
                                                        Next
                                                    Else
                                                        Dim ent = TryCast(obj, Entity)

                                                        If ent IsNot Nothing Then
                                                            ' Fallback for any other entity: its extents are
                                                            ' mapped into the current UCS with the inverse UCS
                                                            ' matrix, and five points trace the rectangle closed
                                                            ' back to MinPoint.
                                                            Dim ext As Extents3d = ent.GeometricExtents
                                                            ext.TransformBy(ucs.Inverse())
                                                            Dim MinPoint = ext.MinPoint
                                                            Dim MaxPoint = ext.MaxPoint
                                                            pts.Add(MinPoint)
                                                            ' The two built corners take Z 0, while MinPoint and
                                                            ' MaxPoint keep theirs; e.g. min (0,0,2) and max
                                                            ' (4,3,5) give
                                                            ' (0,0,2),(0,3,0),(4,3,5),(4,0,0),(0,0,2).
                                                            pts.Add(New Point3d(MinPoint.X, MaxPoint.Y, 0))
                                                            pts.Add(MaxPoint)
                                                            pts.Add(New Point3d(MaxPoint.X, MinPoint.Y, 0))
                                                            pts.Add(MinPoint)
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

        Return pts
    End Function


    ''' <summary>
    ''' The rectangle runs min → top-left → max → bottom-right → min, so five vertices close it by
    ''' repetition rather than by the Closed flag. Only X and Y survive in the polyline.
    ''' </summary>
    Public Function FromExtents(MinPoint As Point3d, MaxPoint As Point3d) As Polyline
        Return FromVertexs(MinPoint, New Point3d(MinPoint.X, MaxPoint.Y, 0), MaxPoint, New Point3d(MaxPoint.X, MinPoint.Y, 0), MinPoint)
    End Function

    ''' <summary>
    ''' Returns Nothing for fewer than two points. Otherwise it appends each point's X and Y as a
    ''' vertex with no bulge or width.
    ''' </summary>
    Public Function FromVertexs(ParamArray pts() As Point3d) As Polyline
        Dim pline As Polyline = Nothing
        If pts.Length > 1 Then
            pline = New Polyline(pts.Length)
            Dim index As Integer = 0
            For Each pt In pts
                ' Interlocked.Increment returns the new index and also updates index, so index-1
                ' is the old value and Min picks it; the first pass turns 0 into 1 and inserts at
                ' 0, so vertices go at 0,1,2… in input order.
                pline.AddVertexAt(Math.Min(Threading.Interlocked.Increment(index), index - 1), New Point2d(pt.X, pt.Y), 0, 0, 0)
            Next
        End If
        Return pline
    End Function

End Module
End Namespace
