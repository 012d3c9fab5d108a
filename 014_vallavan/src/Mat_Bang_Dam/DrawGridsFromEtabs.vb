' Turns a floor's grids and beams into lines on layer LA.TRUC and builds the floor-plan title
' text. DrawGrids and DrawGrid1s follow one flow. They skip degenerate members and drop beams that
' lie along a grid. They merge touching pieces that point the same way through
' TryCombineOnDirection. Then they transform each result by the caller's matrix and add it to the
' given block table record within the caller's transaction. The collection overload of
' TryCombineOnDirection does the chaining, with BulgeFromCurve supplying arc bulges and
' IsCodirectionalTo with Angle deciding which pieces may join.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Publishing
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_bang_dam.Agents
Imports vallavan.Mat_bang_dam.ListDbTexts
Namespace Mat_Bang_Dam
Module DrawGridsFromEtabs
    ''' <summary>
    ''' Distance in drawing units by which grid lines are lengthened past both ends.
    ''' </summary>
    Dim dextra As Double = 700
    ''' <summary>
    ''' Returns a 200-high centred title made of the fixed heading plus the upper-cased floor name,
    ''' placed half the extents width right of pt and 4000 below it; it is not added to the database
    ''' here.
    ''' </summary>
    Function DrawMBName(wpf As SanEtabsWPF, e3d As Extents3d, pt As Point3d) As DBText
        DrawMBName = New DBText
        DrawMBName.Height = 200
        DrawMBName.TextString = "MẶT BẰNG SÀN TẦNG " & wpf.FLS.Name.ToUpper
        DrawMBName.HorizontalMode = TextHorizontalMode.TextMid
        DrawMBName.VerticalMode = TextVerticalMode.TextVerticalMid
        DrawMBName.AlignmentPoint = pt.Move(0.5 * e3d.Width, -4000, 0)

    End Function
    Function DrawGrids(wpf As SanEtabsWPF, m3d As Matrix3d, tr As Transaction, btr As BlockTableRecord) As List(Of Curve)
        Khoi_Tao_Moi_Truong_Do_Hoa()

        DrawGrids = New List(Of Curve)
        Dim x_grid As New List(Of Double), y_grid As New List(Of Double)
        With wpf.FLS
            For Each g In .Grids
                ' Grids shorter than 10 units are ignored, as are such beams below.
                If g.P02.Dist2d(g.P01) < 10 Then Continue For
                Dim v = g.P01.GetVectorTo(g.P02).GetNormal
                Dim l As New Line(g.P01 - v * dextra, g.P02 + v * dextra)
                ' A grid whose ends share X within 0.1 counts as vertical and gives its X to
                ' x_grid. Every other grid, slanted ones included, gives the Y of its second point
                ' to y_grid. Here grids supply only these coordinates; the drawn lines come from
                ' beams.
                If Maths.Eq(g.P01.X, g.P02.X, 0.1) Then
                    x_grid.Add(g.P01.X)
                Else
                    y_grid.Add(g.P02.Y)
                End If
            Next
            For Each bnd In .Beams
                If bnd.P02.Dist2d(bnd.P01) < 10 Then Continue For
                ' A beam is skipped when both its ends pass InsideP against one grid's end points
                ' with tolerance 1, so pieces lying along a grid are not drawn.
                If .Grids.Any(Function(x) InsertSteelBlocks.InsideP(bnd.P01, x.P01, x.P02, 1) AndAlso InsertSteelBlocks.InsideP(bnd.P02, x.P01, x.P02, 1)) _
                    Then Continue For
                Dim l As New Line(bnd.P01, bnd.P02)
                DrawGrids.Add(l)
            Next
            ' Touching beam lines that point the same way are chained into polylines, and the
            ' merged input lines are disposed.
            DrawGrids = TryCombineOnDirection(DrawGrids)

            For Each cv In DrawGrids
                ' Each merged result is redrawn as one Line from its start to its end point, so
                ' intermediate vertices and bulges are not kept.
                Dim lsg As Line = New Line(cv.StartPoint, cv.EndPoint)
                lsg.TransformBy(m3d)
                lsg.SetLayer("LA.TRUC")
                lsg.ToDatabase(tr, btr)
                lsg.AddXdata("MIVELIA.MBD.GRI", "MIVELIA.MBD.GRI")
            Next
            ' Axes are drawn from the transformed origin with the collected vertical X and
            ' other-grid Y coordinates.
            Drawwing_Axis(Point3d.Origin.TransformBy(m3d), x_grid, y_grid)
            Exit Function
        End With


    End Function
    ''' <summary>
    ''' Same flow as DrawGrids, except that every grid is also drawn, extended by dextra at both
    ''' ends, and no axes are drawn.
    ''' </summary>
    Function DrawGrid1s(wpf As SanEtabsWPF, m3d As Matrix3d, tr As Transaction, btr As BlockTableRecord) As List(Of Curve)
        Khoi_Tao_Moi_Truong_Do_Hoa()

        DrawGrid1s = New List(Of Curve)
        With wpf.FLS


            For Each g In .Grids
                If g.P02.Dist2d(g.P01) < 10 Then Continue For
                Dim v = g.P01.GetVectorTo(g.P02).GetNormal
                Dim l As New Line(g.P01 - v * dextra, g.P02 + v * dextra)
                DrawGrid1s.Add(l)
            Next
            For Each bnd In .Beams
                If bnd.P02.Dist2d(bnd.P01) < 10 Then Continue For
                If .Grids.Any(Function(x) InsertSteelBlocks.InsideP(bnd.P01, x.P01, x.P02, 1) AndAlso InsertSteelBlocks.InsideP(bnd.P02, x.P01, x.P02, 1)) _
                    Then Continue For
                Dim l As New Line(bnd.P01, bnd.P02)
                DrawGrid1s.Add(l)
            Next
            ' The empty argument keeps the default tolerance of 0.001.
            DrawGrid1s = TryCombineOnDirection(DrawGrid1s, )

            For Each cv In DrawGrid1s
                Dim lsg As Line = New Line(cv.StartPoint, cv.EndPoint)
                lsg.TransformBy(m3d)
                lsg.SetLayer("LA.TRUC")
                lsg.ToDatabase(tr, btr)
                lsg.AddXdata("MIVELIA.MBD.GRI", "MIVELIA.MBD.GRI")
            Next
            Exit Function
        End With


    End Function

    Public Function TryCombineOnDirection(Of T As Curve)(ByVal cvs As List(Of T), Optional ByVal tol As Double = 0.001) As List(Of T)
        ' The typed list is converted to a DBObjectCollection, merged, and converted back to a
        ' list of T.
        TryCombineOnDirection = DBObjectCollections.ToList(Of T)(DBObjectCollections.ToList(TryCombineOnDirection(DBObjectCollections.ToCollection(cvs), tol)), Nothing)
    End Function

    Public Function TryCombineOnDirection(ByVal pl0 As Curve) As DBObjectCollection
        Dim cvs As DBObjectCollection = Curves.Explode(pl0)
        TryCombineOnDirection = TryCombineOnDirection(cvs)
    End Function

    ''' <summary>
    ''' Each outer pass takes the first open curve and grows a polyline from it. It extends first at
    ''' the end, then at the start, joining codirectional curves whose end lies within tol of the
    ''' current end, and adds the polyline to res. Closed or zero-length curves go to res unchanged.
    ''' Joined input curves are removed from cvs and disposed. With fewer than two items the input
    ''' collection itself is returned.
    ''' </summary>
    Public Function TryCombineOnDirection(ByVal cvs As DBObjectCollection, Optional ByVal tol As Double = 0.001) As DBObjectCollection
        Dim merge As Boolean = True
        ' merge curves on a same direction
        Dim res As DBObjectCollection
        res = New DBObjectCollection
        If cvs.Count < 2 Then Return cvs
        Dim pl As New Plane
        ' dem so curve
        Using pl
            Dim flag As Boolean = False
            Do While (Not flag AndAlso cvs.Count > 0)
                Dim i As Integer = 0
                Dim j As Integer = 0
                ' bien xac dinh chi so cua curve bat dau 1 nhom curve
                Dim l_start As Integer = -1
                ' Each scan recounts j, the non-curve items, and finds l_start, the first open
                ' curve; the bound is fixed at loop start, so removals step k back and rely on the
                ' guard below.
                For k As Integer = 0 To cvs.Count - 1
                    If k >= cvs.Count Then Exit For
                    ' kiem tra cvs(k) la curve, neu khong la curve thi bo qua
                    Dim cv As Curve = TryCast(cvs(k), Curve)
                    If cv Is Nothing Then
                        j += 1
                    Else
                        ' neu curv cv khep kin, khong cong vao đường rets
                        If cv.[Closed] OrElse cv.StartPoint.DistanceTo(cv.EndPoint) < tol Then
                            res.Add(cv)
                            cvs.Remove(cv)
                            k -= 1
                        Else
                            i += 1
                            ' xac dinh lai l_start
                            If l_start = -1 Then
                                l_start = k
                            End If
                        End If
                    End If
                Next
                If l_start >= 0 Then
                    Dim cvs_start As Curve = CType(cvs(l_start), Curve)
                    ' xac dinh cvx: curve ban dau, cur: curve noi
                    Dim cvx As Curve, cur As Curve
                    cvx = cvs_start
                    ' tao pline
                    Dim pl1 As New Polyline
                    ' lấy layer, linetype, linecolor cho pline
                    If cvx.LayerId <> ObjectId.Null Then pl1.LayerId = cvx.LayerId
                    If cvx.Linetype <> "" Then pl1.Linetype = cvx.Linetype
                    If cvx.ColorIndex >= 0 AndAlso cvx.ColorIndex <= 256 Then pl1.ColorIndex = cvx.ColorIndex
                    pl1.LinetypeScale = cvx.LinetypeScale
                    pl1.LineWeight = cvx.LineWeight
                    ' them cvx vao pl1
                    pl1.AddVertexAt(pl1.NumberOfVertices, cvx.StartPoint.Convert2d(pl), BulgeFromCurve(cvx, False), 0, 0)
                    pl1.AddVertexAt(pl1.NumberOfVertices, cvx.EndPoint.Convert2d(pl), 0, 0, 0)
                    cvs.Remove(cvx)
                    Dim p_end As Point3d = cvx.EndPoint
                    ' The start curve is disposed once its end point is read; the polyline stands
                    ' in for it.
                    cvx.Dispose()
                    If True Then
                        Dim p_chk As Integer = cvs.Count + 1
                        ' Passes repeat while curve items remain and the last pass removed one; a
                        ' pass that joins nothing ends the chain.
                        Do While cvs.Count > j AndAlso cvs.Count < p_chk
                            p_chk = cvs.Count
                            For Each ob As DBObject In cvs
                                Dim dxc_f As Curve = TryCast(ob, Curve)
                                If dxc_f Is Nothing Then Continue For
                                ' neu merge la True, kiem tra xem cung huong
                                If merge AndAlso Not IsCodirectionalTo(dxc_f, pl1) Then Continue For
                                If (dxc_f.StartPoint.Dist2d(p_end) < tol OrElse dxc_f.EndPoint.Dist2d(p_end) < tol) Then
                                    ' A piece touching by its end point is walked backwards, so an
                                    ' arc's bulge is negated.
                                    Dim blg2 As Double = BulgeFromCurve(dxc_f, dxc_f.EndPoint.Dist2d(p_end) < tol)
                                    If blg2 <> 0 Then pl1.SetBulgeAt(pl1.NumberOfVertices - 1, blg2)
                                    If (dxc_f.StartPoint.Dist2d(p_end) < tol) Then
                                        p_end = dxc_f.EndPoint
                                    Else
                                        p_end = dxc_f.StartPoint
                                    End If
                                    ' When both segments at the joint are straight, this pass moves
                                    ' the end vertex instead of adding one. The second pass below
                                    ' appends a vertex for each piece.
                                    If blg2 = 0 AndAlso pl1.GetBulgeAt(pl1.NumberOfVertices - 2) = 0 Then pl1.RemoveVertexAt(pl1.NumberOfVertices - 1)
                                    pl1.AddVertexAt(pl1.NumberOfVertices, p_end.Convert2d(pl), 0, 0, 0)
                                    cvs.Remove(dxc_f)
                                    dxc_f.Dispose()
                                    Exit For
                                End If
                            Next
                        Loop
                    End If
                    ' Reversing makes the original start the open end, so the next pass extends
                    ' the chain the other way.
                    pl1.ReverseCurve()
                    p_end = pl1.EndPoint
                    ' sau vua merge them vao pl1
                    If True Then

                        ' tiep tuc them vao pl1

                        Dim p_chk As Integer = cvs.Count + 1
                        Do While cvs.Count > j AndAlso cvs.Count < p_chk
                            p_chk = cvs.Count
                            For Each ob As DBObject In cvs
                                Dim cvO As Curve = TryCast(ob, Curve)
                                If cvO Is Nothing Then Continue For
                                If merge AndAlso Not IsCodirectionalTo(cvO, pl1) Then Continue For
                                If (cvO.StartPoint.Dist2d(p_end) < tol OrElse cvO.EndPoint.Dist2d(p_end) < tol) Then
                                    Dim bulge2 As Double = BulgeFromCurve(cvO, cvO.EndPoint.Dist2d(p_end) < tol)
                                    If bulge2 <> 0 Then pl1.SetBulgeAt(pl1.NumberOfVertices - 1, bulge2)
                                    If (cvO.StartPoint.Dist2d(p_end) < tol) Then
                                        p_end = cvO.EndPoint
                                    Else
                                        p_end = cvO.StartPoint
                                    End If
                                    '' It is kho to merge bulge
                                    pl1.AddVertexAt(pl1.NumberOfVertices, p_end.Convert2d(pl), 0, 0, 0)
                                    cvs.Remove(ob)
                                    cvO.Dispose()
                                    Exit For
                                End If
                            Next
                        Loop
                    End If
                    ' The second reverse restores the start curve's direction before the plane's
                    ' 2D coordinates are mapped back to world space.
                    pl1.ReverseCurve()
                    pl1.TransformBy(Matrix3d.PlaneToWorld(pl))
                    res.Add(pl1)
                    If (cvs.Count = j) Then flag = True
                    ' chuyen den vong lap tiep
                End If
                If (cvs.Count = 0) Then flag = True
            Loop
        End Using
        Return res
    End Function

    ''' <summary>return the bulge of an arc, 0 for other curves;
    ''' the bulge is tan(angle/4), its sign is reversed when clockwise
    ''' </summary>
    Public Function BulgeFromCurve(ByVal cv As Curve, ByVal clockwise As Boolean) As Double
        Dim res As Double = 0
        Dim aa As Double
        Dim arc As Arc = TryCast(cv, Arc)
        If Not arc Is Nothing Then
            ' An arc whose start angle exceeds its end crosses angle zero, so 2π (8·atan 1) is
            ' taken off the start to get a positive sweep; start 3π/2 and end π/2 give a sweep of
            ' π and bulge tan(π/4) = 1.
            If arc.StartAngle > arc.EndAngle Then
                aa = arc.StartAngle - 8 * Math.Atan(1)
            Else
                aa = arc.StartAngle
            End If
            res = Math.Tan((arc.EndAngle - aa) / 4)
            If clockwise = True Then res = -res
        End If
        Return res
    End Function
    ''' <summary>
    ''' A difference above 0.9π has π taken off up to twice, so opposite directions match. For
    ''' example, angles 0 and π give df = π, which reduces to 0 and counts as codirectional; 0.1 and
    ''' 2π − 0.1 reduce to about 0.2 and do not.
    ''' </summary>
    Public Function IsCodirectionalTo(ByVal cv As Curve, ByVal cv1 As Curve, Optional ByVal tol As Double = 0.0001) As Boolean
        ' check if curve cv is condirectionalt to cv1
        Dim anga As Double = Angle(cv)
        Dim angb As Double = Angle(cv1)
        Dim df As Double = Math.Abs(anga - angb)
        If df > 2.827433388230814 Then df = Math.Abs(df - Math.PI)
        If df > 2.827433388230814 Then df = Math.Abs(df - Math.PI)
        Return df < tol
    End Function
    ''' <summary>
    ''' Uses the 2D angle of the chord from the start point to the end point, whatever the curve's
    ''' shape between them.
    ''' </summary>
    Public Function Angle(ByVal cv As Curve) As Double
        Return Coords.Angle2d(cv.StartPoint, cv.EndPoint)
    End Function

End Module
End Namespace
