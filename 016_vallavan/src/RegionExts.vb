' Turns AutoCAD entities into other forms. Block references are exploded into their visible parts,
' with attributes rewritten as plain text. Curves and hatch boundaries become regions, regions
' become polylines again, and a hatch can be clipped to a region and rebuilt. GetBoundaries
' rebuilds a hatch's loops as new curves, FromCurve and FromCurves turn curves into regions, and
' FromHatch merges those with an island rule. TrimByRegion chains FromHatch, a Boolean
' intersection and loop extraction to build a new hatch, then CopyProperties. Several routines
' swallow exceptions and return Nothing or a partial or empty result, so callers must check what
' comes back.
Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module RegionExts
    <System.Runtime.CompilerServices.Extension()>
    Public Function Burst(ByVal id As ObjectId) As DBObjectCollection
        ' Stays empty when the id does not open as a BlockReference, so callers get an empty
        ' collection rather than Nothing.
        Dim dbObjs As New DBObjectCollection
        Dim db As Database = id.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim br As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
            If Not br Is Nothing Then
                ' Runs the BlockReference overload below, which opens its own transaction on the
                ' working database while this one is still active.
                dbObjs = br.Burst
            End If
            tr.Commit()
        End Using
        Return dbObjs
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Burst(ByVal br As BlockReference, ByVal tr As Transaction, ByVal btr As BlockTableRecord) As ObjectIdCollection
        Dim objIds As New ObjectIdCollection
        If br Is Nothing Then Return objIds

        Dim dbObjs As DBObjectCollection = br.Burst
        objIds = dbObjs.ToDatabase(tr, btr)
        ' The reference may be open for read only; erasing needs write access, so it is upgraded
        ' first.
        br.UpgradeOpen()
        br.Erase()
        Return objIds
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function BurstDBS(ByVal br As BlockReference, ByVal tr As Transaction, ByVal btr As BlockTableRecord) As DBObjectCollection
        If br Is Nothing Then Return New DBObjectCollection

        Dim dbObjs As DBObjectCollection = br.Burst
        Call dbObjs.ToDatabase(tr, btr)
        br.UpgradeOpen()
        br.Erase()
        Return dbObjs
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Burst(ByVal br As BlockReference) As DBObjectCollection
        Dim dbObjs As New DBObjectCollection
        If br Is Nothing Then Return dbObjs

        Dim ret As New DBObjectCollection
        Dim db As Database = HostApplicationServices.WorkingDatabase

        Using tr As Transaction = db.TransactionManager.StartTransaction

            ' The original transform is kept so both the entities and the reference can be put
            ' back afterwards.
            Dim tol_t As Matrix3d = br.BlockTransform
            Dim flag As Boolean = False
            Try

                ' Moves the reference to its definition's frame so the pieces are gathered
                ' untransformed. If this throws, flag stays False and the reference is never
                ' moved.
                br.TransformBy(br.BlockTransform.Inverse)
                flag = True
            Catch
            End Try
            Dim btr As BlockTableRecord = TryCast(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)

            For Each id In btr
                ' The class name is compared so only attribute definitions are opened; other
                ' entities in the definition come from the explode further down.
                If Equals(id.ObjectClass.Name, "AcDbAttributeDefinition") Then
                    Dim ab_def As AttributeDefinition = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeDefinition)
                    If ab_def.Constant Then
                        If Not ab_def.Invisible Then
                            Dim byt As New DBText
                            byt.SetPropertiesFrom(ab_def)
                            byt.TextString = ab_def.TextString
                            byt.Position = ab_def.Position : byt.Height = ab_def.Height : byt.Rotation = ab_def.Rotation
                            ' When the reference could not be moved, this text is placed with the
                            ' block's transform right away. Otherwise the shared transform at the
                            ' end places it.
                            If Not flag Then byt.TransformBy(tol_t)
                            ret.Add(byt)
                        End If
                    End If
                End If
            Next

            For Each id In br.AttributeCollection
                ' The collection may hand back either opened attribute references or ObjectIds;
                ' both cases are handled by opening the id when the cast fails.
                Dim attRef = TryCast(id, AttributeReference)
                If attRef Is Nothing Then
                    attRef = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeReference)
                End If
                If Not attRef Is Nothing Then
                    If Not attRef.Invisible Then
                        Dim byt As New DBText
                        byt.SetPropertiesFrom(attRef)
                        byt.TextString = attRef.TextString
                        byt.Position = attRef.Position : byt.Height = attRef.Height : byt.Rotation = attRef.Rotation
                        ret.Add(byt)
                    End If
                End If
            Next
            Dim s = ThuVienScale.ThuVien_Scale.Explode(br)
            For Each item As Entity In s
                If TypeOf item Is AttributeDefinition Then
                    ' Skip Attribute Definition
                Else
                    If item.Visible Then
                        ret.Add(item)
                    End If
                End If
            Next

            ' Only when the inverse transform worked: every collected entity is carried back by
            ' the original transform, and the reference is restored to where it was.
            If flag = True Then
                ThuVienScale.ThuVien_Scale.TransformBy(ret, tol_t)
                br.TransformBy(tol_t)
            End If

            tr.Commit()
        End Using
        Return ret
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function FromCurves(ByVal dbs_Curve As DBObjectCollection) As Region
        Dim reggy As Region = Nothing
        For Each dbId As DBObject In dbs_Curve
            Dim da = FromCurve(TryCast(dbId, Curve))
            If da IsNot Nothing Then
                If reggy Is Nothing Then
                    reggy = da
                Else
                    reggy.BooleanOperation(BooleanOperationType.BoolUnite, da)
                End If
            End If
        Next
        Return reggy
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function FromCurve(ByVal curve As Curve) As Region
        Dim reggy As Region = Nothing
        Try
            Dim pline = TryCast(curve, Polyline)
            Dim pline2d = TryCast(curve, Polyline2d)
            ' Forcing the polyline closed lets an open polyline still bound a region; this changes
            ' the curve that was passed in.
            If pline IsNot Nothing Then pline.Closed = True
            If pline2d IsNot Nothing Then pline2d.Closed = True

            Dim dbs As New DBObjectCollection
            Dim reggys As DBObjectCollection
            dbs.Add(curve)
            reggys = Region.CreateFromCurves(dbs)
            If reggys.Count > 0 Then
                reggy = TryCast(reggys(0), Region)
            End If
        Catch ex As Exception
        End Try
        Return reggy
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function FromHatch(ByVal hatch As Hatch) As Region
        Dim reg As Region = Nothing
        Try
            Dim dbc As DBObjectCollection = hatch.GetBoundaries
            ' Loops are taken largest first; one lying within the area filled so far is an island
            ' and is cut out, any other is added.
            For Each r In dbc.OfType(Of Curve).Select(Function(x) x.FromCurve).Where(Function(x) x IsNot Nothing).OrderBy(Function(x) -x.Area).ToList
                If reg Is Nothing Then
                    reg = r
                Else
                    Dim common As Region = TryCast(reg.Clone, Region)
                    common.BooleanOperation(BooleanOperationType.BoolIntersect, TryCast(r.Clone, Region))
                    ' A loop with more than half its area inside the region so far is subtracted,
                    ' otherwise united. Example: with 100 units filled, a 20-unit loop fully
                    ' inside gives common 20 > 10, so it is cut out; a disjoint loop gives common
                    ' 0 and is added.
                    reg.BooleanOperation(If(common.Area > r.Area / 2, BooleanOperationType.BoolSubtract, BooleanOperationType.BoolUnite), r)
                End If
            Next
        Catch ex As Exception
        End Try
        Return reg
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPolylines(ByVal reg As Region) As DBObjectCollection
        Dim polys As New DBObjectCollection
        If reg Is Nothing OrElse reg.Area = 0 Then Return polys
        Dim dbOs As DBObjectCollection = ThuVienScale.ThuVien_Scale.Explode(reg)
        For Each dbO As DBObject In dbOs
            Dim reggy = TryCast(dbO, Region)
            If reggy IsNot Nothing Then

                ' Pieces of the explode that are themselves regions are broken down by this same
                ' method, and their curves join the explode result before everything is combined.
                For Each item As Entity In reggy.GetPolylines
                    dbOs.Add(item)
                Next
            End If
        Next
        Return ThuVienScale.ThuVien_Scale.TryCombine(dbOs, False)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function TrimByRegion(ByVal h As Hatch, ByVal pl_region0 As Region) As Hatch
        Dim ret As Hatch = Nothing
        Dim h2 As Region = h.FromHatch
        If h2 Is Nothing OrElse h2.Area <= 0.00001 Then Return ret
        Try

            ' The clip region is cloned because the Boolean operation consumes its argument,
            ' leaving the caller's region untouched.
            Dim pl_region = TryCast((pl_region0.Clone), Region)
            h2.BooleanOperation(BooleanOperationType.BoolIntersect, pl_region)
            If h2 IsNot Nothing AndAlso h2.Area > 0 Then
                ret = New Hatch
                Dim moreOs As New DBObjectCollection
                Dim bd = ThuVienScale.ThuVien_Scale.Explode(h2)
                For Each item As Entity In bd
                    Dim reggy = TryCast(item, Region)
                    If reggy IsNot Nothing Then
                        ' Sorted by area, largest first, so index 0 becomes the Outermost loop and
                        ' the rest are added as Default loops.
                        Dim curves = reggy.GetPolylines.OfType(Of Curve)().OrderBy(Function(x) -x.Area).ToList()
                        For Each ele In curves
                            Dim pl = TryCast(ele, Polyline)
                            If pl IsNot Nothing Then
                                Dim vts As New Point2dCollection
                                Dim bulges As New DoubleCollection
                                ' Each vertex's bulge is stored next to its point, so arc segments
                                ' of the polyline survive in the hatch loop.
                                For i = 0 To pl.NumberOfVertices - 1
                                    vts.Add(pl.GetPoint2dAt(i))
                                    bulges.Add(pl.GetBulgeAt(i))
                                Next
                                ret.AppendLoop(If(curves.IndexOf(pl) = 0, HatchLoopTypes.Outermost, HatchLoopTypes.Default), vts, bulges)
                            Else

                            End If
                        Next
                    Else
                        ' Explode pieces that are not regions are gathered so they can be joined
                        ' into closed curves below.
                        moreOs.Add(item)

                    End If
                Next
                ' The joined curves get the same treatment: largest first, with only that one
                ' marked Outermost. Non-polyline curves are passed over.
                Dim listRegions = ThuVienScale.ThuVien_Scale.TryCombine(moreOs, False).OfType(Of Curve)().OrderBy(Function(x) -x.Area).ToList()
                If listRegions.Any Then

                    For Each ele In listRegions
                        Dim pl = TryCast(ele, Polyline)
                        If pl IsNot Nothing Then
                            Dim vts As New Point2dCollection
                            Dim bulges As New DoubleCollection
                            For i = 0 To pl.NumberOfVertices - 1
                                vts.Add(pl.GetPoint2dAt(i))
                                bulges.Add(pl.GetBulgeAt(i))
                            Next
                            ret.AppendLoop(If(listRegions.IndexOf(pl) = 0, HatchLoopTypes.Outermost, HatchLoopTypes.Default), vts, bulges)
                        Else

                        End If
                    Next


                End If
                ' Layer, colour and pattern come from the source hatch before the new one is
                ' evaluated, so it is drawn with the original pattern.
                CopyProperties(h, ret)
                ret.EvaluateHatch(True)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Copies general entity properties, then type-specific ones when both objects share a type.
    ''' Any exception ends the copy silently, for example when the target is not an Entity.
    ''' </summary>
    Public Sub CopyProperties(ByVal source As DBObject, ByVal target As DBObject)
        Try


            Dim ent0 = TryCast(source, Entity)
            Dim ent1 = TryCast(target, Entity)
            ent1.SetPropertiesFrom(ent0)

            Dim pl0 = TryCast(source, Polyline)
            Dim pl1 = TryCast(target, Polyline)
            If pl0 IsNot Nothing AndAlso pl1 IsNot Nothing Then
                pl1.ConstantWidth = pl0.ConstantWidth
            End If

            Dim h0 = TryCast(source, Hatch)
            Dim h1 = TryCast(target, Hatch)
            If h0 IsNot Nothing AndAlso h1 IsNot Nothing Then
                h1.SetPropertiesFrom(h0)
                h1.PatternScale = h0.PatternScale
                h1.PatternAngle = h0.PatternAngle
                h1.PatternSpace = h0.PatternSpace
                ' The pattern is set from the source's type and name after scale, angle and
                ' spacing have been assigned.
                h1.SetHatchPattern(h0.PatternType, h0.PatternName)
            Else
                Dim b0 = TryCast(source, BlockReference)
                Dim b1 = TryCast(target, BlockReference)
                If b0 IsNot Nothing AndAlso b1 IsNot Nothing Then
                    b1.ScaleFactors = b0.ScaleFactors
                    b1.Position = b0.Position
                    b1.Rotation = b0.Rotation
                End If

                Dim t0 = TryCast(source, DBText)
                Dim t1 = TryCast(target, DBText)
                If t0 IsNot Nothing AndAlso t1 IsNot Nothing Then
                    t1.Height = t0.Height
                End If
            End If
        Catch Ex As Exception
        End Try
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Function GetBoundaries(ByVal hatch As Hatch) As DBObjectCollection
        Dim bullytruts As New DBObjectCollection
        Dim hatchPlane As Plane = hatch.GetPlane()

        Dim numLoops As Integer = hatch.NumberOfLoops
        Dim bulge As Double = 0

        For i As Integer = 0 To numLoops - 1
            Dim hatchLoop As HatchLoop = hatch.GetLoopAt(i)

            If hatchLoop.IsPolyline Then
                Dim newpolyline As New Polyline()
                Dim vn As Integer = 0
                For Each vertex As BulgeVertex In hatchLoop.Polyline
                    ' Increment returns the new count, and vn - 1 is the count before it, so Min
                    ' picks the old value: vertices go in at indexes 0, 1, 2 in loop order.
                    newpolyline.AddVertexAt(Math.Min(System.Threading.Interlocked.Increment(vn), vn - 1), vertex.Vertex, vertex.Bulge, 0, 0)
                Next
                bullytruts.Add(newpolyline)
            Else
                For Each curve As Curve2d In hatchLoop.Curves
                    Dim line = TryCast(curve, LineSegment2d)
                    Dim arc = TryCast(curve, CircularArc2d)
                    Dim ellipseArc = TryCast(curve, EllipticalArc2d)
                    Dim nurbs = TryCast(curve, NurbCurve2d)

                    If line IsNot Nothing Then
                        Dim newline = New Line(ThuVienScale.ThuVien_Scale.To3d(line.StartPoint), ThuVienScale.ThuVien_Scale.To3d(line.EndPoint))
                        bullytruts.Add(newline)
                    ElseIf arc IsNot Nothing Then
                        ' A closed arc, or one whose end and start angles differ by under 0.00001,
                        ' is written as a full circle.
                        If arc.IsClosed() OrElse Math.Abs(arc.EndAngle - arc.StartAngle) < 0.00001 Then
                            Dim newCircle = New Circle(New Point3d(hatchPlane, arc.Center), hatchPlane.Normal, arc.Radius)
                            bullytruts.Add(newCircle)
                        Else

                            If arc.IsClockWise Then
                                ' The 3D Arc is built counterclockwise, so a clockwise 2D arc is
                                ' reversed to keep the same span.
                                arc = TryCast(arc.GetReverseParameterCurve(), CircularArc2d)
                            End If

                            ' ... and we need to comp that rotation
                            Dim rotation As Double = New Vector3d(hatchPlane, arc.ReferenceVector).AngleOnPlane(hatchPlane)
                            ' The 2D arc's angles count from its reference vector, while the 3D
                            ' Arc's count from the plane's x axis. Example: a reference at π/2
                            ' with angles 0 to π/2 gives π/2 to π.
                            Dim startAngle As Double = arc.StartAngle + rotation
                            Dim endAngle As Double = arc.EndAngle + rotation

                            Dim newArc = New Arc(New Point3d(hatchPlane, arc.Center), hatchPlane.Normal, arc.Radius, startAngle, endAngle)
                            bullytruts.Add(newArc)
                        End If
                    ElseIf ellipseArc IsNot Nothing Then
                        Dim newEllipse = New Ellipse(New Point3d(hatchPlane, ellipseArc.Center), hatchPlane.Normal, New Vector3d(hatchPlane, ellipseArc.MajorAxis) * ellipseArc.MajorRadius, ellipseArc.MinorRadius / ellipseArc.MajorRadius, ellipseArc.StartAngle, ellipseArc.EndAngle)
                        ' After construction, the 2D arc's start and end angles are also set as
                        ' the ellipse's start and end parameters, through reflection by property
                        ' name.
                        newEllipse.GetType().InvokeMember("StartParam", BindingFlags.SetProperty, Nothing, newEllipse, New Object() {ellipseArc.StartAngle})
                        newEllipse.GetType().InvokeMember("EndParam", BindingFlags.SetProperty, Nothing, newEllipse, New Object() {ellipseArc.EndAngle})

                        bullytruts.Add(newEllipse)
                    ElseIf nurbs IsNot Nothing Then
                        If nurbs.HasFitData Then
                            Dim fitData = nurbs.FitData

                            Using fitPoints = New Point3dCollection()
                                For Each fitPoint In fitData.FitPoints
                                    fitPoints.Add(New Point3d(hatchPlane, fitPoint))
                                Next

                                ' With fit data, the spline is rebuilt through the fit points,
                                ' with the end tangents, degree and tolerance from the 2D curve.
                                Dim newSpline = New Spline(fitPoints, New Vector3d(hatchPlane, fitData.StartTangent), New Vector3d(hatchPlane, fitData.EndTangent), fitData.Degree, fitData.FitTolerance.EqualPoint)
                                bullytruts.Add(newSpline)
                            End Using
                        Else
                            Dim data = nurbs.DefinitionData

                            Using controlPoints = New Point3dCollection()
                                Dim weights = New DoubleCollection(data.Knots.Count)

                                For Each controlPoint In data.ControlPoints
                                    ' Without fit data, the control points are mapped onto the
                                    ' hatch plane and the spline takes degree, rational, closed
                                    ' and periodic flags from the 2D curve.
                                    controlPoints.Add(New Point3d(hatchPlane, controlPoint))
                                Next

                                For Each weight As Double In data.Knots
                                    weights.Add(weight)
                                Next

                                Dim newSpline = New Spline(data.Degree, data.Rational, nurbs.IsClosed(), nurbs.IsPeriodic(bulge), controlPoints, weights, data.Weights, data.Knots.Tolerance, data.Knots.Tolerance)
                                bullytruts.Add(newSpline)
                            End Using
                        End If
                    End If

                Next

                ' The combine runs over every entity gathered so far, including those from earlier
                ' loops, each time a segment loop finishes.
                bullytruts = ThuVienScale.ThuVien_Scale.TryCombine(bullytruts, False)
            End If
        Next

        For Each item As DBObject In bullytruts
            Dim ent = TryCast(item, Entity)
            Try
                ' Each result takes the hatch's layer and colour index; a failure on one item is
                ' ignored so the rest still get them.
                ent.Layer = hatch.Layer
                ent.ColorIndex = hatch.ColorIndex
            Catch
            End Try
        Next
        Return bullytruts

    End Function

End Module
