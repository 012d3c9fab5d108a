' Builds plan-view grid and beam lines for one floor from the floor data carried by a SanEtabsWPF
' object, and produces the floor's title text. DrawGrids and DrawGrid1s filter out degenerate
' members and beams that lie along a grid line, then merge collinear touching pieces with
' TryCombineOnDirection. Each merged result is redrawn as one straight line, moved by the caller's
' matrix, put on the axis layer and tagged with xdata. TryCombineOnDirection chains open curves
' into polylines, using IsCodirectionalTo to accept only pieces running the same way and
' BulgeFromCurve to carry arc segments across.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module DrawGridsFromEtabs

    ''' <summary>
    ''' Distance in drawing units that grid lines are extended past both endpoints, so they overhang
    ''' the framing they cross.
    ''' </summary>
    Dim dextra As Double = 700

    ''' <summary>
    ''' The returned text is not added to any database; the caller must append it. It is centred
    ''' horizontally over the extents width measured from pt.
    ''' </summary>
    Public Function DrawMBName(wpf As SanEtabsWPF, e3d As Extents3d, pt As Point3d) As DBText

        Dim txt As New DBText
        txt.Height = 200
        txt.TextString = "MẶT BẰNG SÀN TẦNG " & wpf.FLS.Name.ToUpper
        txt.HorizontalMode = TextHorizontalMode.TextMid
        txt.VerticalMode = TextVerticalMode.TextVerticalMid
        ' Example: pt at (0,0) and an extents width of 30000 give an alignment point of
        ' (15000,-4000), centred below the plan.
        txt.AlignmentPoint = pt.Move(0.5 * e3d.Width, -4000, 0)

        Return txt

    End Function
    ''' <summary>
    ''' Returns the merged beam lines in untransformed model coordinates, while the copies written
    ''' to btr are transformed by m3d. Grid positions are gathered separately and drawn as axes.
    ''' </summary>
    Public Function DrawGrids(wpf As SanEtabsWPF, m3d As Matrix3d, tr As Transaction, btr As BlockTableRecord) As List(Of Curve)

        mdl_setup_sxcad.Khoi_Tao_sxcad()

        Dim res As List(Of Curve) = New List(Of Curve)

        Dim xk As List(Of Double) = New List(Of Double)
        Dim yk As List(Of Double) = New List(Of Double)

        For Each itm In wpf.FLS.Grids
            ' Members shorter than 10 units are treated as noise and skipped.
            If itm.P02.Dist2d(itm.P01) < 10 Then Continue For
            Dim v1 As Vector3d = itm.P01.GetVectorTo(itm.P02).GetNormal
            Dim cv As Line = New Line(itm.P01 - v1 * dextra, itm.P02 + v1 * dextra)

            ' A grid whose endpoints share X within 0.1 is taken as vertical and contributes its
            ' X; every other grid is taken as horizontal and contributes the Y of its second
            ' point.
            If Maths.Eq(itm.P01.X, itm.P02.X, 0.1) Then
                xk.Add(itm.P01.X)
            Else
                yk.Add(itm.P02.Y)
            End If

        Next

        For Each itm In wpf.FLS.Beams
            If itm.P02.Dist2d(itm.P01) < 10 Then Continue For
            ' A beam is dropped when both its endpoints lie on the same grid line within a
            ' tolerance of 1, because the grid already draws it.
            If wpf.FLS.Grids.Any(Function(x) InsertSteelBlocks.InsideP(itm.P01, x.P01, x.P02, 1) AndAlso
                                      InsertSteelBlocks.InsideP(itm.P02, x.P01, x.P02, 1)
                              ) Then
                Continue For
            End If
            Dim cv As Line = New Line(itm.P01, itm.P02)
            res.Add(cv)
        Next
        res = TryCombineOnDirection(res)

        For Each cv In res
            ' A merged polyline becomes a single straight line from its start to its end; this
            ' holds because only codirectional touching pieces are ever joined.
            Dim newCv As Line = New Line(cv.StartPoint, cv.EndPoint)
            newCv.TransformBy(m3d)
            newCv.SetLayer(mdl_setup_sxcad.LA_TRUC)
            newCv.ToDatabase(tr, btr)

            Xdatas.AddXdata(newCv, "MIVELIA.MBD.GRI", "MIVELIA.MBD.GRI")
        Next

        ' The axis origin is the world origin moved by the same matrix as the lines, so the axes
        ' stay aligned with them.
        DrawGrids2.Drawwing_Axis(Point3d.Origin.TransformBy(m3d), xk, yk)

        Return res

    End Function
    ''' <summary>
    ''' Unlike DrawGrids, the extended grid lines themselves go into the merge with the beams, and
    ''' no axes are drawn.
    ''' </summary>
    Public Function DrawGrid1s(wpf As SanEtabsWPF, m3d As Matrix3d, tr As Transaction, btr As BlockTableRecord) As List(Of Curve)

        mdl_setup_sxcad.Khoi_Tao_sxcad()

        Dim res As List(Of Curve) = New List(Of Curve)

        For Each itm In wpf.FLS.Grids
            If itm.P02.Dist2d(itm.P01) < 10 Then Continue For
            Dim v1 As Vector3d = itm.P01.GetVectorTo(itm.P02).GetNormal
            ' Example: a grid from (0,0) to (6000,0) becomes a line from (-700,0) to (6700,0).
            Dim cv As Line = New Line(itm.P01 - v1 * dextra, itm.P02 + v1 * dextra)
            res.Add(cv)

        Next

        For Each itm In wpf.FLS.Beams
            If itm.P02.Dist2d(itm.P01) < 10 Then Continue For
            If wpf.FLS.Grids.Any(Function(x) InsertSteelBlocks.InsideP(itm.P01, x.P01, x.P02, 1) AndAlso
                                      InsertSteelBlocks.InsideP(itm.P02, x.P01, x.P02, 1)
                              ) Then
                Continue For
            End If
            Dim cv As Line = New Line(itm.P01, itm.P02)
            res.Add(cv)
        Next

        res = TryCombineOnDirection(res)

        For Each cv In res
            Dim newCv As Line = New Line(cv.StartPoint, cv.EndPoint)
            newCv.TransformBy(m3d)
            newCv.SetLayer(mdl_setup_sxcad.LA_TRUC)
            newCv.ToDatabase(tr, btr)

            Xdatas.AddXdata(newCv, "MIVELIA.MBD.GRI", "MIVELIA.MBD.GRI")
        Next

        Return res

    End Function
    ''' <summary>
    ''' Typed wrapper that moves the list into a DBObjectCollection, merges it, and converts the
    ''' result back to a list of T.
    ''' </summary>
    Public Function TryCombineOnDirection(Of T As Curve)(cvs As List(Of T), Optional tol As Double = 0.001) As List(Of T)
        Return DBObjectCollections.ToList(Of T)(DBObjectCollections.ToList(TryCombineOnDirection(DBObjectCollections.ToCollection(cvs), tol)), Nothing)
    End Function

    ''' <summary>
    ''' Explodes a compound curve into its pieces and merges them again by direction with the
    ''' default tolerance.
    ''' </summary>
    Public Function TryCombineOnDirection(pl0 As Curve) As DBObjectCollection
        Dim dbos As DBObjectCollection = Curves.Explode(pl0)
        Return TryCombineOnDirection(dbos)
    End Function
    ''' <summary>
    ''' Consumes cvs: each curve merged into a chain is removed from the collection and disposed.
    ''' Each outer pass seeds one polyline from the first open curve, grows it forward from its end,
    ''' then backward from its start.
    ''' </summary>
    Public Function TryCombineOnDirection(cvs As DBObjectCollection, Optional tol As Double = 0.001) As DBObjectCollection

        Dim sameDirect As Boolean = True

        Dim res As DBObjectCollection = New DBObjectCollection()

        ' With fewer than two items the input collection itself is returned, so no polyline is
        ' created.
        If cvs.Count < 2 Then Return cvs

        Using plane As Plane = New Plane()
            Dim stop_while As Boolean = False

            While Not stop_while AndAlso cvs.Count > 0

                ' Option 3 : Sort and check curves
                Dim cvNor As Integer = 0
                Dim cvNotCurve As Integer = 0
                Dim cvNotCurve_index As Integer = -1

                For i As Integer = 0 To cvs.Count - 1 Step 1
                    ' The loop bound is fixed when the loop starts, so removals inside it need
                    ' this guard.
                    If i > cvs.Count - 1 Then Exit For
                    Dim cv As Curve = TryCast(cvs(i), Curve)

                    If cv Is Nothing Then
                        cvNotCurve += 1
                        Continue For
                    End If

                    ' Closed or zero-length curves cannot be chained, so they go straight to the
                    ' result.
                    If cv.Closed OrElse cv.StartPoint.DistanceTo(cv.EndPoint) < tol Then
                        res.Add(cv)
                        cvs.Remove(cv)

                        ' Stepping back keeps the item that slid into the removed slot from being
                        ' skipped.
                        i = i - 1

                    Else
                        cvNor += 1
                        If cvNotCurve_index = -1 Then cvNotCurve_index = i

                    End If

                Next

                If cvNotCurve_index >= 0 Then

                    Dim cv_ As Curve = TryCast(cvs(cvNotCurve_index), Curve)

                    Dim pl As Polyline = New Polyline()

                    ' The polyline copies the seed's layer, linetype, colour, linetype scale and
                    ' lineweight.
                    If cv_.LayerId <> Nothing Then
                        pl.LayerId = cv_.LayerId
                    End If

                    If cv_.Linetype <> "" Then
                        pl.Linetype = cv_.Linetype
                    End If

                    If cv_.ColorIndex >= 0 AndAlso cv_.ColorIndex <= 256 Then pl.ColorIndex = cv_.ColorIndex
                    pl.LinetypeScale = cv_.LinetypeScale
                    pl.LineWeight = cv_.LineWeight

                    ' The first vertex takes the seed's bulge computed counterclockwise, so an arc
                    ' seed keeps its curvature.
                    pl.AddVertexAt(pl.NumberOfVertices, cv_.StartPoint.Convert2d(plane), BulgeFromCurve(cv_, False), 0, 0)
                    pl.AddVertexAt(pl.NumberOfVertices, cv_.EndPoint.Convert2d(plane), 0, 0, 0)

                    Dim eCurve As Point3d = cv_.EndPoint

                    cvs.Remove(cv_)
                    cv_.Dispose()

                    ' Starting one above the count forces at least one pass; each later pass runs
                    ' only if the previous one removed a curve.
                    Dim i_old As Integer = cvs.Count + 1

                    ' Stops when a pass joins nothing, or when only non-curve items remain.
                    While cvs.Count > cvNotCurve AndAlso cvs.Count < i_old

                        i_old = cvs.Count

                        For Each itm As DBObject In cvs

                            Dim cv As Curve = TryCast(itm, Curve)

                            If cv Is Nothing Then Continue For

                            ' Only pieces running along the polyline's current start-to-end
                            ' direction, either way, may join.
                            If sameDirect AndAlso Not IsCodirectionalTo(cv, pl, 0.0001) Then Continue For

                            If cv.StartPoint.Dist2d(eCurve) < tol OrElse cv.EndPoint.Dist2d(eCurve) < tol Then


                                Dim bg As Double = BulgeFromCurve(cv, cv.EndPoint.Dist2d(eCurve) < tol)
                                If bg <> 0 Then pl.SetBulgeAt(pl.NumberOfVertices - 1, bg)

                                If cv.StartPoint.Dist2d(eCurve) < tol Then
                                    eCurve = cv.EndPoint
                                Else
                                    eCurve = cv.StartPoint
                                End If

                                ' When both segments at the joint are straight, the forward pass
                                ' replaces the last vertex instead of adding one.
                                If bg = 0 AndAlso pl.GetBulgeAt(pl.NumberOfVertices - 2) = 0 Then pl.RemoveVertexAt(pl.NumberOfVertices - 1)
                                pl.AddVertexAt(pl.NumberOfVertices, eCurve.Convert2d(plane), 0, 0, 0)

                                cvs.Remove(cv)
                                cv.Dispose()

                                ' After a removal the enumerator is no longer valid, so the scan
                                ' restarts through the While loop.
                                Exit For
                            End If

                        Next

                    End While

                    ' Reversing turns the start into the end, so the same append logic now grows
                    ' the chain at its other side.
                    pl.ReverseCurve()
                    eCurve = pl.EndPoint

                    i_old = cvs.Count + 1

                    While cvs.Count > cvNotCurve AndAlso cvs.Count < i_old


                        i_old = cvs.Count

                        For Each itm As DBObject In cvs

                            Dim cv As Curve = TryCast(itm, Curve)

                            If cv Is Nothing Then Continue For

                            If sameDirect AndAlso Not IsCodirectionalTo(cv, pl, 0.0001) Then Continue For

                            If cv.StartPoint.Dist2d(eCurve) < tol OrElse cv.EndPoint.Dist2d(eCurve) < tol Then

                                Dim bg As Double = BulgeFromCurve(cv, cv.EndPoint.Dist2d(eCurve) < tol)
                                If bg <> 0 Then pl.SetBulgeAt(pl.NumberOfVertices - 1, bg)

                                If cv.StartPoint.Dist2d(eCurve) < tol Then
                                    eCurve = cv.EndPoint
                                Else
                                    eCurve = cv.StartPoint
                                End If

                                ' No vertex is collapsed on this side, so straight joints reached
                                ' backward stay as separate vertices.
                                pl.AddVertexAt(pl.NumberOfVertices, eCurve.Convert2d(plane), 0, 0, 0)

                                cvs.Remove(cv)
                                cv.Dispose()

                                Exit For
                            End If

                        Next

                    End While

                    ' Reversing again restores the seed's original direction.
                    pl.ReverseCurve()

                    pl.TransformBy(Matrix3d.PlaneToWorld(plane))
                    res.Add(pl)
                    ' If only non-curve items remain, no further chain can start.
                    If cvs.Count = cvNotCurve Then stop_while = True
                End If

                If cvs.Count = 0 Then stop_while = True

            End While

        End Using

        Return res

    End Function

    ''' <summary>
    ''' The angle difference is folded by pi so that opposite directions count as parallel. Example:
    ''' angles 0.1 and 0.1+pi give 0. A second fold handles a difference near 2pi.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsCodirectionalTo(cv As Curve, cv1 As Curve, Optional tol As Double = 0.0001) As Boolean
        Dim a1 As Double = Angle(cv)
        Dim a2 As Double = Angle(cv1)

        Dim ad As Double = Math.Abs(a1 - a2)
        If ad > 0.9 * Math.PI Then ad = Math.Abs(ad - Math.PI)
        If ad > 0.9 * Math.PI Then ad = Math.Abs(ad - Math.PI)

        Return ad < tol
    End Function
    Public Function Angle(cv As Curve) As Double
        Return Coords.Angle2d(cv.StartPoint, cv.EndPoint)
    End Function

    ''' <summary>
    ''' Returns 0 for non-arcs. For arcs, a start angle greater than the end angle is shifted down
    ''' by 2pi so the sweep is positive. Example: start 3pi/2 and end pi/2 give a sweep of pi and a
    ''' bulge of tan(pi/4)=1, a semicircle; clockwise negates it.
    ''' </summary>
    Public Function BulgeFromCurve(cv As Curve, clockwise As Boolean) As Double

        Dim bg As Double = 0

        Dim startA As Double

        Dim ac As Arc = TryCast(cv, Arc)
        If ac IsNot Nothing Then
            If ac.StartAngle > ac.EndAngle Then
                startA = ac.StartAngle - 4 * Math.PI / 2
            Else
                startA = ac.StartAngle
            End If
            bg = Math.Tan((ac.EndAngle - startA) / 4)
            If clockwise Then bg = -bg
        End If

        Return bg
    End Function

End Module
End Namespace
