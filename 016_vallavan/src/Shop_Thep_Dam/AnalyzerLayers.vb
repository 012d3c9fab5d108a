' Recognises bent reinforcing-bar shapes drawn as AutoCAD curves and cleans up the geometry they
' are read from. FindMatchSteel is the entry point: it writes the curve length into a SteelInfor,
' normalises the curve direction, and reduces the curve to its de-duplicated vertices. Those
' vertices go through the IsTH* tests, which set the block name and the segment lengths. Shapes
' that none of the tests match fall back to an angle comparison against the vector templates in
' Tao_Thep.Defs.BlockTHVector. The remaining helpers merge fillet arcs into sharp corners, collect
' chains of touching curves, test whether one curve lies on another, and test whether extents
' overlap.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

Namespace Shop_Thep_Dam
Partial Module AnalyzerLayers
    Public Tolerance As New Tolerance(0.01, 0.01)
    Public Const d3# = 1

    Public Property d1000 = 1000.0#


    ''' <summary>
    ''' Returns the leader's vertices in index order; a leader with no vertices gives an empty list.
    ''' </summary>
    Public Function GetCoordinates(ld As Leader) As List(Of Point3d)
        ' Create a list to store the coordinates
        Dim coordinates As New List(Of Point3d)()

        For index As Integer = 0 To ld.NumVertices - 1
            coordinates.Add(ld.VertexAt(index))
        Next

        Return coordinates
    End Function
    Public Property NoiSole = True

    <System.Runtime.CompilerServices.Extension()>
    Public Function Flatten(cv As Curve) As Curve
        ' Get the coordinates of the original curve
        If IsNothing(cv) OrElse Not cv.Bounds.HasValue Then Return cv
        Dim cvPts = Curves.Coordinates(cv).RemoveDuplicate(1)

        ' Drops a short leading hook, meaning a first segment under 100 units whose InternalAngle
        ' over the first three vertices is below 0.4π radians (72 degrees). The Count > 2 guard
        ' keeps at least two vertices.
        If cvPts.Count > 2 AndAlso cvPts(0).InternalAngle(cvPts(1), cvPts(2)) < 1.2566370614359172 AndAlso cvPts(0).Dist2d(cvPts(1)) < 100 Then
            cvPts.RemoveAt(0)
        End If

        ' Applies the same hook test at the tail, using the last three vertices and the length of
        ' the final segment.
        If cvPts.Count > 2 AndAlso cvPts(cvPts.Count - 3).InternalAngle(cvPts(cvPts.Count - 2), cvPts(cvPts.Count - 1)) < 1.2566370614359172 AndAlso cvPts(cvPts.Count - 2).Dist2d(cvPts(cvPts.Count - 1)) < 100 Then
            cvPts.RemoveAt(cvPts.Count - 1)
        End If
        ' Create a new polyline
        Dim cvFl = Curves.FromVertexs(cvPts.ToArray)
        ' Copy the properties from the original curve
        If IsNN(cvFl) Then
            cvFl.SetPropertiesFrom(cv)
            Return cvFl
        Else
            Return cv
        End If
    End Function
    Public Function Move(e3d As Extents3d, v3d As Vector3d) As Extents3d
        Return New Extents3d(e3d.MinPoint.Move(v3d), e3d.MaxPoint.Move(v3d))
    End Function
    ''' <summary>
    ''' Snaps st to the nearest multiple of space, then rounds to int decimals. For example,
    ''' st=1234, space=50, int=0 gives 24.68, then 25, then 1250. Math.Round defaults to
    ''' round-half-to-even, so 24.5 steps rounds down to 24.
    ''' </summary>
    Function RoundStep(st As Double, space As Double, int As Integer) As Double

        Return Math.Round(Math.Round(st / space, 0) * space, int)
    End Function
    Public Sub FindMatchSteel(st As SteelInfor, plc As Curve)
        ' DAI is the curve length rounded to a whole number. The L1 values of TH.6 and TH.18 are
        ' later derived from it.
        st.DAI = Math.Round(Curves.Length(plc), 0).ToString()
        ' Reverses the curve when its end lies left of or below its start, so that equal shapes
        ' drawn in opposite directions produce the same vertex order.
        If plc.EndPoint.X < plc.StartPoint.X OrElse plc.EndPoint.Y < plc.StartPoint.Y Then plc.ReverseCurve()
        ' The merge tolerance scales with the curve, at 0.1% of its length; a 5000-unit bar merges
        ' vertices closer than 5 units.
        Dim pts = Curves.Coordinates(plc).RemoveDuplicate(0.001 * Curves.Length(plc))
        ' Tests run in order and the first match wins, so every later branch only sees shapes that
        ' the earlier tests rejected.
        If IsTH2(st, plc, pts, True) Then
        ElseIf IsTH6(st, plc, pts, True) Then
        ElseIf IsTH9(st, plc, pts, True) Then
        ElseIf IsTH21(st, plc, pts, True) Then
        ElseIf IsTH18(st, plc, pts, True) Then
        ElseIf pts.Count = 2 Then
            Dim tfg = Tao_Thep.Defs.BlockTHVector.Where(Function(x) x.Value.Count = 2)
            If tfg.Any Then
                st.Block = Tao_Thep.Defs.BlockTHVector.Where(Function(x) x.Value.Count = 2).FirstOrDefault().Key
            End If
        Else

            ' Fallback: only templates with the same vertex count as the curve are candidates.
            Dim tfk = Tao_Thep.Defs.BlockTHVector.Where(Function(x) x.Value.Count = pts.Count)

            Dim SteelV = pts(0).GetVectorTo(pts(1))
            For Each sb In tfk
                Dim SteelV0 = sb.Value(0).GetVectorTo(sb.Value(1))
                ' angleStart is the rotation that carries the template's first segment onto the
                ' curve's first segment, with both angles measured on the default plane.
                Dim angleStart = SteelV.AngleOnPlane(New Plane()) - SteelV0.AngleOnPlane(New Plane())
                Dim isBl As Boolean = True
                ' Checks the template segments from index 1 up to the one ending at the last
                ' vertex. Each must equal the template angle plus angleStart within 0.1 radians,
                ' with ±2π variants so that angles wrapping past 0 or 2π still match.
                For i = 1 To sb.Value.Count - 1 - 1
                    Dim SteelVi = pts(i).GetVectorTo(pts(i + 1))
                    Dim SteelV0i = sb.Value(i).GetVectorTo(sb.Value(i + 1))
                    If Not Maths.Eq(SteelVi.AngleOnPlane(New Plane()), angleStart + SteelV0i.AngleOnPlane(New Plane()), 0.1) AndAlso Not Maths.Eq(SteelVi.AngleOnPlane(New Plane()), angleStart + SteelV0i.AngleOnPlane(New Plane()) - 2 * Math.PI, 0.1) AndAlso Not Maths.Eq(SteelVi.AngleOnPlane(New Plane()), angleStart + SteelV0i.AngleOnPlane(New Plane()) + 2 * Math.PI, 0.1) Then
                        isBl = False
                        Exit For
                    End If
                Next
                ' The first template whose segments all match wins. If no template matches,
                ' st.Block keeps whatever value it had before.
                If isBl Then
                    st.Block = sb.Key
                    Exit For
                End If
            Next
        End If
    End Sub
    Public Function IsTH2(st As SteelInfor, plc As Curve, pts As Point3dCollection, Optional recal As Boolean = True) As Boolean
        If pts.Count = 2 Then
            st.Block = "TH.2"
            ' L2 is the whole bar length taken from DAI.
            If recal Then st.L2 = Mat_Bang_Dam.Maths.[CInt](st.DAI, 0).ToString
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsTH6(st As SteelInfor, plc As Curve, pts As Point3dCollection, Optional recal As Boolean = True) As Boolean
        If pts.Count = 3 AndAlso Maths.Eq(pts(0).InternalAngle(pts(1), pts(2)), Math.PI / 2, 0.1) Then
            st.Block = "TH.6"
            If recal Then
                ' L2 is the longer leg and L1 is the rest of DAI. For legs of 300 and 1200 with
                ' DAI 1500, L2 is 1200 and L1 is 300.
                st.L2 = Math.Max(pts(0).Dist2d(pts(1)), pts(2).Dist2d(pts(1))).ToString()
                st.L1 = (Mat_Bang_Dam.Maths.CDouble(st.DAI, 0) - Mat_Bang_Dam.Maths.CDouble(st.L2, 0)).ToString()
            End If
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsTH18(st As SteelInfor, plc As Curve, pts As Point3dCollection, Optional recal As Boolean = True) As Boolean
        If pts.Count = 3 Then
            Dim v = pts(0).InternalAngle(pts(1), pts(2))
            ' This is the complement of the TH.6 test: a 3-vertex bar whose angle is not within
            ' 0.1 radians of π/2.
            If Not Maths.Eq(v, Math.PI / 2, 0.1) Then
                st.Block = "TH.18"
                If recal Then
                    st.L2 = Math.Max(pts(0).Dist2d(pts(1)), pts(2).Dist2d(pts(1))).ToString()
                    st.L1 = (Mat_Bang_Dam.Maths.CDouble(st.DAI, 0) - Mat_Bang_Dam.Maths.CDouble(st.L2, 0)).ToString()
                End If
                Return True
            End If
        End If
        Return False
    End Function
    Public Function IsTH21(st As SteelInfor, plc As Curve, pts As Point3dCollection, Optional recal As Boolean = True) As Boolean
        ' This is a 4-vertex bar whose two bends are not right angles and whose first and last
        ' segments point the same way. L1, L2 and L3 are the first, middle and last segment
        ' lengths.
        If pts.Count = 4 AndAlso Not Maths.Eq(pts(0).InternalAngle(pts(1), pts(2)), Math.PI / 2, 0.1) AndAlso Not Maths.Eq(pts(1).InternalAngle(pts(2), pts(3)), Math.PI / 2, 0.1) AndAlso pts(0).GetVectorTo(pts(1)).IsCodirectionalTo(pts(2).GetVectorTo(pts(3))) Then
            st.Block = "TH.21"
            If recal Then
                st.L2 = pts(2).Dist2d(pts(1)).ToString()
                st.L1 = pts(0).Dist2d(pts(1)).ToString()
                st.L3 = pts(2).Dist2d(pts(3)).ToString()

            End If
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsTH9(st As SteelInfor, plc As Curve, pts As Point3dCollection, Optional recal As Boolean = True) As Boolean
        ' This is a 4-vertex bar whose two bends are both within 0.1 radians of right angles. The
        ' segment lengths are assigned as in TH.21.
        If pts.Count = 4 AndAlso Maths.Eq(pts(0).InternalAngle(pts(1), pts(2)), Math.PI / 2, 0.1) AndAlso Maths.Eq(pts(1).InternalAngle(pts(2), pts(3)), Math.PI / 2, 0.1) Then
            st.Block = "TH.9"
            If recal Then
                st.L2 = pts(2).Dist2d(pts(1)).ToString()
                st.L1 = pts(0).Dist2d(pts(1)).ToString()
                st.L3 = pts(2).Dist2d(pts(3)).ToString()

            End If
            Return True
        Else
            Return False
        End If
    End Function
    Public Function IsTH14(st As SteelInfor, plc As Curve, pts As Point3dCollection, Optional recal As Boolean = True) As Boolean
        If pts.Count = 5 AndAlso Maths.Eq(pts(1).InternalAngle(pts(2), pts(3)), Math.PI / 2, 0.1) AndAlso Maths.Eq(pts(2).InternalAngle(pts(3), pts(4)), Math.PI / 2, 0.1) AndAlso Maths.Eq(pts(3).InternalAngle(pts(4), pts(5)), Math.PI / 2, 0.1) Then
            st.Block = "TH.14"
            If recal Then
                st.L2 = pts(2).Dist2d(pts(1)).ToString()
                st.L1 = pts(0).Dist2d(pts(1)).ToString()
                st.L3 = pts(2).Dist2d(pts(3)).ToString()

            End If
            Return True
        Else
            Return False
        End If
    End Function


    <System.Runtime.CompilerServices.Extension()>
    Public Function RemoveArcs(_cvs As List(Of Curve), Optional exp As Double = 0.1) As DBObjectCollection
        Dim Arcs As List(Of Arc) = DBObjectCollections.ToList(Of Arc)(_cvs, Nothing)
        Dim otherCurves = _cvs.Except(Arcs).ToList()
        If Arcs.Any AndAlso otherCurves.Any Then

            For Each ac In Arcs
                Dim cv1 As Curve = otherCurves.FirstOrDefault(Function(x) x.IsConnectedTo(ac.StartPoint, exp))
                Dim cv2 As Curve = otherCurves.FirstOrDefault(Function(x) x.IsConnectedTo(ac.EndPoint, exp))
                Dim cross As Point3d
                ' When both ends of the arc touch other curves, each curve is asked to extend to
                ' the point where the two curves cross once both are extended.
                If IsNN(cv1) AndAlso IsNN(cv2) Then
                    cross = FirstIntersects(cv1, cv2, Intersect.ExtendBoth)
                    cv1.TryExtend(cross)
                    cv2.TryExtend(cross)

                Else
                    ' When only one end touches another curve, the corner is taken where that
                    ' curve meets the line from the arc's centre through its midpoint. If neither
                    ' end touches a curve, the arc is simply dropped.
                    Dim elas As New Line(ac.Center, ac.MidPoint())
                    If IsNN(cv1) Then
                        cross = FirstIntersects(cv1, elas, Intersect.ExtendBoth)
                        cv1.TryExtend(cross)
                    ElseIf IsNN(cv2) Then
                        cross = FirstIntersects(cv2, elas, Intersect.ExtendBoth)
                        cv2.TryExtend(cross)
                    End If
                End If
            Next
        End If

        Return DBObjectCollections.ToCollection(otherCurves)
    End Function

    ''' <summary>
    ''' Recursively gathers every curve connected to cv0, directly or through other curves. Curves
    ''' that lie on cv0, or that cv0 lies on, within 1 unit are excluded, so overlapping duplicates
    ''' do not join the chain.
    ''' </summary>
    Public Function FindConnected(cv0 As Curve, _cvs As IEnumerable(Of Curve), Optional exp As Double = 1.0E-05) As List(Of Curve)
        Dim cvs As New List(Of Curve)
        Dim otherCurves As List(Of Curve) = _cvs.ToList()
        otherCurves.Remove(cv0)
        Dim cvCos = otherCurves.Where(Function(x) x IsNot cv0 AndAlso
                                                           cv0.CanIntersectsWith(x, 0.51) AndAlso
                                                           cv0.IsConnectedTo(x, exp) AndAlso
                                                           Not IsLieOn(x, cv0, 1) AndAlso
                                                           Not IsLieOn(cv0, x, 1)).ToList()
        If cvCos.Any Then
            ' Direct neighbours are removed before recursing, so a sibling cannot be collected
            ' again through another branch.
            otherCurves = otherCurves.Except(cvCos).ToList()
            cvs.Add(cvCos)

            For Each cvo In cvCos
                Dim cvsSub = FindConnected(cvo, otherCurves, exp)
                If cvsSub.Any Then
                    ' Each recursive call works on its own copy of the list. The parent therefore
                    ' removes whatever the call found, so later siblings do not collect those
                    ' curves a second time.
                    otherCurves = otherCurves.Except(cvsSub).ToList()
                    cvs.Add(cvsSub)
                End If
            Next
        End If
        Return cvs
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function FindConnected1(cv0 As Curve, _cvs As IEnumerable(Of Curve), Optional exp As Double = 1.0E-05) As List(Of Curve)
        Dim cvs As New List(Of Curve)
        Dim otherCurves As List(Of Curve) = _cvs.ToList()
        otherCurves.Remove(cv0)
        Dim cvCos = otherCurves.Where(Function(x) x IsNot cv0 AndAlso
                                                           cv0.CanIntersectsWith(x, 1) AndAlso
                                                           cv0.IsConnectedTo(x, exp)).ToList()
        If cvCos.Any Then
            otherCurves = otherCurves.Except(cvCos).ToList()
            cvs.Add(cvCos)

            For Each cvo In cvCos
                Dim cvsSub = FindConnected1(cvo, otherCurves, exp)
                If cvsSub.Any Then
                    otherCurves = otherCurves.Except(cvsSub).ToList()
                    cvs.Add(cvsSub)
                End If
            Next
        End If
        Return cvs
    End Function

    Public Function IsLieOn(cv As Curve, othercv As Curve, Optional tol As Double = 0.001) As Boolean
        Dim cvArc As Arc = TryCast(cv, Arc)
        Dim oarc = TryCast(othercv, Arc)
        ' Arcs are never treated as lying on another curve.
        If IsNN(cvArc) OrElse IsNN(oarc) Then
            Return False
        ElseIf MinDist(cv.StartPoint, othercv, False) > tol OrElse MinDist(cv.EndPoint, othercv, False) > tol OrElse MinDist(cv.MidPoint(), othercv, False) > tol Then
            Return False
        Else
            ' Get the start and end parameter of the curve 
            Dim startParam = cv.GetParameterAtPoint(cv.StartPoint)
            Dim endParam = cv.EndParam
            ' Loop through all parameter increments between the 
            ' start and end parameters 
            Dim sparam As Integer = CInt(Math.Floor(startParam))
            Dim eparam As Integer = CInt(endParam - 1)
            ' Samples each whole parameter and each half-step after it. On a polyline, whose
            ' parameters are vertex indices, this checks every vertex and every segment midpoint
            ' against othercv.
            For i As Integer = sparam To eparam
                ' Get the point corresponding to the parameter 
                Dim pt As Point3d = cv.GetPointAtParameter(i)
                If MinDist(pt, othercv, False) > tol Then
                    Return False
                End If
                pt = cv.GetPointAtParameter(0.5 + i)
                If MinDist(pt, othercv, False) > tol Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function


    Public Function InsideXY(e3d As Extents3d, x As Extents3d, Optional tol As Double = 0.01)
        ' This is true when the extents overlap on both axes, so it tests whether the boxes
        ' intersect, not whether one contains the other.
        Return InsideX(e3d, x, tol) AndAlso InsideY(e3d, x, tol)
    End Function


    Public Function InsideX(e3d As Extents3d, x As Extents3d, Optional tol As Double = 0.01)
        ' Two ranges overlap when any end of one lies inside the other. For example, X ranges
        ' 0..10 and 10.005..20 count as overlapping under tol 0.01, because 10 is at least 10.005
        ' - 0.01.
        Return InsideWithTol(e3d.MinPoint.X, x.MaxPoint.X, x.MinPoint.X, tol) OrElse
            InsideWithTol(e3d.MaxPoint.X, x.MaxPoint.X, x.MinPoint.X, tol) OrElse
            InsideWithTol(x.MinPoint.X, e3d.MaxPoint.X, e3d.MinPoint.X, tol) OrElse
            InsideWithTol(x.MaxPoint.X, e3d.MaxPoint.X, e3d.MinPoint.X, tol)
    End Function

    Public Function InsideY(e3d As Extents3d, x As Extents3d, Optional tol As Double = 0.01)
        Return InsideWithTol(e3d.MinPoint.Y, x.MaxPoint.Y, x.MinPoint.Y, tol) OrElse
            InsideWithTol(e3d.MaxPoint.Y, x.MaxPoint.Y, x.MinPoint.Y, tol) OrElse
            InsideWithTol(x.MinPoint.Y, e3d.MaxPoint.Y, e3d.MinPoint.Y, tol) OrElse
            InsideWithTol(x.MaxPoint.Y, e3d.MaxPoint.Y, e3d.MinPoint.Y, tol)
    End Function

    Public Function InsideWithTol(ByVal a As Double, ByVal val1 As Double, ByVal val2 As Double, Optional ByVal tol As Double = 0.001) As Boolean
        ' Min and Max make the order of val1 and val2 irrelevant, and tol widens the range at both
        ' ends.
        Return a <= Math.Max(val1, val2) + tol AndAlso
            a >= Math.Min(val1, val2) - tol
    End Function
End Module
End Namespace
