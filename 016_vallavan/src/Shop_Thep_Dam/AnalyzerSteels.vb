' Helper routines that build label text for steel point profiles, read diameter strings, and join
' drawn curves into leaders. Dimension strings are stripped of diameter symbols and spaces, then
' split into numbers or parts. Point-to-curve distance can fall back to MyGetClosestPointTo, which
' also projects onto the outward extensions of an open polyline's end segments. FindLeader and
' FindLeader0 gather the curves connected to a starting curve, join them into one leader oriented
' from a given point, and remove the used curves from the caller's list; the local TryCombine does
' the joining by walking from curve to curve. The intersection helpers return a crossing point or
' a nearest point.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.PR_Tool
Imports vallavan.sxBasic

Namespace Shop_Thep_Dam
Partial Module AnalyzerSteels
    ''' <summary>
    ''' Builds a label whose text defaults to pp.SteelInfor.DK; when pp has diameter items, each is
    ''' written as an optional bracketed SH, then SL, "d" and DK, joined by commas.
    ''' </summary>
    Public Function GetDBText(pp As PointProfile) As DBText
        Dim txt = New DBText With {
            .TextString = pp.SteelInfor.DK
            }
        If pp.Diameters.IsNN AndAlso pp.Diameters.Count > 0 Then
            txt.TextString = String.Join(",", pp.Diameters.Select(
                        Function(x As SteelItem) If(Not String.IsNullOrEmpty(x.SH), "(" + x.SH + ")", "") + CStr(x.SL) + "d" + CStr(x.DK)
                        ))
        End If
        ' Height comes from DK read as a number (0 if it can't be read), clamped to 100..300; DK
        ' "12" gives Max(100,12)=100, so small values all give 100 and only values above 300 are
        ' capped.
        txt.Height = Maths.Min(300, Maths.Max(100, mdl_MatBangLuoi.ToDouble(pp.SteelInfor.DK, 0)))
        txt.Position = pp.Position
        Return txt
    End Function
    ''' <summary>
    ''' Symbols removed from a dimension string before it is read, by both Diameters and Dimensions;
    ''' "%%c" and "%%C" are AutoCAD's text codes for the diameter sign.
    ''' </summary>
    Public Property DiaSymbols As New List(Of String) From {"φ", "∅", "%%c", "%%C", "Þ", "d", "D", "p", "P", "t", "T", "/G", "`"}
    ''' <summary>
    ''' Returns the numbers in a dimension string after symbols and spaces are stripped, split at
    ''' the full-width bracket and "+"; values of 1 or less are dropped, and an empty or null string
    ''' yields the single value 1.
    ''' </summary>
    Public Function Diameters(Dimension As String) As List(Of Double)
        If Not String.IsNullOrEmpty(Dimension) Then
            Dim result As List(Of Double) = StringExtensions.SplitToDoubleExtra(StringExtensions.[Rem](StringExtensions.[Rem](Dimension, DiaSymbols.ToArray()), " "), "（", "+") _
                .Where(Function(x As Double) x > 1).ToList
            Return result
        Else
            Dim result As New List(Of Double)
            result.Add(1)
            Return result

        End If
    End Function
    ''' <summary>
    ''' Same stripping as Diameters, but keeps the parts as trimmed strings, splitting at commas
    ''' with the full-width bracket treated as a comma.
    ''' </summary>
    Public Function Dimensions(Dimension As String) As List(Of String)
        Dim s As String = StringExtensions.[Rem](StringExtensions.[Rem](Dimension, DiaSymbols.ToArray), " ")
        Return (From x In s.Replace("（", ",").Split(",")
                Select x.Trim
                ).ToList

    End Function
    ''' <summary>
    ''' Sorts the points by distance to cv, then measures again from the nearest one.
    ''' </summary>
    Public Function MinDist(cv As Curve, pts As IEnumerable(Of Point3d)) As Double
        Return pts.OrderBy(Function(x As Point3d) x.DistanceTo(cv, False)).
            FirstOrDefault.DistanceTo(cv, False)
    End Function
    ''' <summary>
    ''' With extend on a Polyline, MyGetClosestPointTo is used so the open end segments are
    ''' extended; other curves rely on GetClosestPointTo's own extend flag.
    ''' </summary>
    Public Function MinDist(p As Point3d, cv As Curve, Optional extend As Boolean = False) As Double
        If extend AndAlso TypeOf cv Is Polyline Then
            Return p.DistanceTo(MyGetClosestPointTo(cv, p, extend))
        Else
            Return p.DistanceTo(cv.GetClosestPointTo(p, extend))
        End If
    End Function
    ''' <summary>
    ''' min dist from curve to p
    ''' </summary>
    ''' <param name="cv"></param>
    ''' <param name="p"></param>
    ''' <returns></returns>
    Public Function MinDist(cv As Curve, p As Point3d, Optional extend As Boolean = False) As Double
        ' Gives the same result as the overload with p first.
        If extend AndAlso TypeOf cv Is Polyline Then
            Return p.DistanceTo(MyGetClosestPointTo(cv, p, extend))
        Else
            Return p.DistanceTo(cv.GetClosestPointTo(p, extend))
        End If
    End Function

    ''' <summary>
    ''' for polyline
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <param name="pCheck"></param>
    ''' <returns></returns>
    ''' <remarks>extend only for polyline</remarks>
    Public Function MyGetClosestPointTo(curve As Curve, pCheck As Point3d, Optional extend As Boolean = False) As Point3d
        ' The origin is returned for a null curve.
        Dim pClosest As Point3d = Point3d.Origin

        If curve Is Nothing Then Return pClosest

        pClosest = curve.GetClosestPointTo(pCheck, extend)

        If Not extend Then Return pClosest

        Dim pl As Polyline = TryCast(curve, Polyline)
        Dim n As Integer = If(pl Is Nothing, 0,
            pl.NumberOfVertices)

        ' Closed or single-vertex polylines have no free end, so the built-in result stands;
        ' non-polylines also stop here because n is 0.
        If n < 2 OrElse
           pl.Closed Then Return pClosest

        Dim testParams As Point3d = Nothing

        ' The True pass tests the first segment extended back past vertex 0, the False pass the
        ' last segment extended past the final vertex.
        For Each reverseDir As Boolean In {True, False}
            Dim idx As Integer = If(reverseDir, 0, n - 2)
            Dim segType As SegmentType = pl.GetSegmentType(idx)

            If segType = SegmentType.Line Then
                Dim lineSeg As LineSegment3d = pl.GetLineSegmentAt(idx)
                If lineSeg IsNot Nothing Then
                    ' With a single segment both ends are free, so the whole infinite line is
                    ' used.
                    If n <= 2 Then
                        Using end2 As New Line(lineSeg.StartPoint, lineSeg.EndPoint)
                            testParams = end2.GetClosestPointTo(pCheck, True)
                        End Using
                    Else
                        ' The ray starts at the segment's inner vertex and points outward,
                        ' covering the segment plus its extension past the free end. For
                        ' (0,0)-(10,0)-(10,10) and pCheck (-5,1), the first pass builds a ray from
                        ' (10,0) heading -X and finds (-5,0), 1 away, which replaces (0,0) at
                        ' about 5.1.
                        Using end3 As New Ray()
                            Dim vec As Vector3d = (lineSeg.EndPoint - lineSeg.StartPoint).GetNormal()
                            end3.UnitDir = If(reverseDir, vec.Negate(), vec)
                            end3.BasePoint = If(reverseDir, lineSeg.EndPoint, lineSeg.StartPoint)
                            testParams = end3.GetClosestPointTo(pCheck, False)
                        End Using
                    End If
                End If
            ElseIf segType = SegmentType.Arc Then
                ' An arc end is tested against its full circle; with a single arc segment the
                ' first pass has already covered it, so the second pass stops.
                If reverseDir OrElse
                   n > 2 Then
                    Dim arcSeg As CircularArc3d = pl.GetArcSegmentAt(idx)
                    If arcSeg IsNot Nothing Then
                        Using end4 As New Arc(arcSeg.Center, arcSeg.Radius, arcSeg.StartAngle, arcSeg.EndAngle)
                            testParams = end4.GetClosestPointTo(pCheck, True)
                        End Using
                    End If
                Else
                    Exit For
                End If
            End If

            Dim distClosest As Double = pCheck.DistanceTo(pClosest)
            Dim distTest As Double = pCheck.DistanceTo(testParams)

            ' Keeps whichever candidate is nearer to pCheck.
            If distTest < distClosest Then pClosest = testParams
        Next

        Return pClosest
    End Function
    ''' <summary>
    ''' Collects the curves connected to below, merges them with Curves.TryCombine at 0.01 and keeps
    ''' the longest result. The used curves, below included, are removed from all_Curves, and the
    ''' leader is reversed if needed so it starts at the end nearer pt in 2D.
    ''' </summary>
    Public Function FindLeader(below As Curve, near_curves As List(Of Curve), ByRef all_Curves As List(Of Curve), pt As Point3d) As Curve
        If below Is Nothing Then Return Nothing
        Dim cvsall As List(Of Curve) = AnalyzerLayers.FindConnected(below, near_curves, 1)
        If Not cvsall.Contains(below) Then cvsall.Add(below)
        Dim cvLeaders As IEnumerable(Of Curve) = Curves.TryCombine(DBObjectCollections.ToCollection(cvsall), True, 0.01).OfType(Of Curve)()
        Dim cvLeader As Curve = cvLeaders.OrderBy(Function(x As Curve) -Curves.Length(x)).FirstOrDefault
        ListExtensions.Remove(all_Curves, cvsall)
        If pt.Dist2d(cvLeader.StartPoint) > pt.Dist2d(cvLeader.EndPoint) Then cvLeader.ReverseCurve()
        Return cvLeader
    End Function
    ''' <summary>
    ''' Like FindLeader, but joins with the local TryCombine at tolerance 1 and returns a new curve
    ''' built from the cleaned vertex list; below is taken out of cvsall first, so it stays in
    ''' all_Curves.
    ''' </summary>
    Public Function FindLeader0(below As Curve, near_curves As List(Of Curve), ByRef all_Curves As List(Of Curve), pt As Point3d) As Curve
        If below Is Nothing Then Return Nothing
        Dim cvsall As List(Of Curve) = AnalyzerLayers.FindConnected(below, near_curves, 1)
        cvsall.Remove(below)
        Dim nearBelow As Curve = TryCombine(below, cvsall, 1)
        Dim ptsBelow As Point3dCollection = Curves.Coordinates(nearBelow).RemoveDuplicate(1).RemoveStraight(0.01)
        ListExtensions.Remove(all_Curves, cvsall)
        ' Orders the vertices so the first one is the one nearer pt.
        If pt.Dist2d(ptsBelow(0)) > pt.Dist2d(ptsBelow.Last) Then ptsBelow = ptsBelow.Reverse()
        Return Curves.FromVertexs(ptsBelow.ToArray)
    End Function

    ''' <summary>
    ''' Midpoints of the box's four edges, in the order left, top, right, bottom.
    ''' </summary>
    Public Function MidPointList(ext As Extents3d) As List(Of Point3d)
        Return New List(Of Point3d) From {ext.MiddleLeft, ext.TopCenter, ext.MiddleRight, ext.BottomCenter}
    End Function

    ''' <summary>
    ''' Grows a vertex chain from below by repeatedly appending a connected, unused curve at the
    ''' chain's free end ptMax; with no curves to join, it returns a clone of below.
    ''' </summary>
    Public Function TryCombine(below As Curve, cvs As List(Of Curve), Optional tol As Double = 0.00001) As Curve
        Dim trys As New List(Of Curve)
        If cvs Is Nothing OrElse cvs.Count < 1 Then Return TryCast(below.Clone, Curve)
        Dim isReverseTryCombine As Boolean = False
        Dim ptsBelow As Point3dCollection = Curves.Coordinates(below)
        trys.Add(below)
        Dim ptMax As Point3d = ptsBelow.Last
        ' cvs is never shortened, so the loop ends through the return once neither end of the
        ' chain can grow.
        While cvs.Any
            Dim cvs_Near As List(Of Curve) = cvs.Where(Function(x) Not trys.Contains(x) AndAlso Curves.IsConnectedTo(x, ptMax, tol)).ToList
            ' When the current end is stuck, the chain is reversed once to grow from below's other
            ' end; when it is stuck a second time, the chain is returned.
            If cvs_Near Is Nothing OrElse cvs_Near.Count = 0 Then
                If isReverseTryCombine Then
                    Return Curves.FromVertexs(ptsBelow.ToArray)
                Else
                    ptsBelow = ptsBelow.Reverse()
                    ptMax = ptsBelow.Last
                    isReverseTryCombine = True
                End If
            ElseIf cvs_Near.Count >= 1 Then
                ' Direction of the last chain segment, used to prefer a candidate running parallel
                ' to it in either sense, within AnalyzerLayers.Tolerance, at the end Coords.Near
                ' picks for ptMax.
                Dim dir1 As Vector3d = ptsBelow(ptsBelow.Count - 2).GetVectorTo(ptsBelow.Last)
                Dim dir1R As Vector3d = -dir1
                Dim cvs_NearCodir = cvs_Near.FirstOrDefault(
                    Function(x) x.GetFirstDerivative(Coords.Near(ptMax, x.StartPoint, x.EndPoint)).IsCodirectionalTo(dir1, AnalyzerLayers.Tolerance) OrElse x.GetFirstDerivative(Coords.Near(ptMax, x.StartPoint, x.EndPoint)).IsCodirectionalTo(dir1R, AnalyzerLayers.Tolerance)
                    )
                If cvs_NearCodir Is Nothing Then
                    ' Otherwise the candidate whose far end lies farthest from ptMax is taken; far
                    ' ends 5 and 8 away pick the 8.
                    cvs_NearCodir = cvs_Near.OrderBy(Function(x) ptMax.Dist2d(Coords.Far(ptMax, x.StartPoint, x.EndPoint))).LastOrDefault
                End If
                If cvs_NearCodir IsNot Nothing Then
                    trys.Add(cvs_NearCodir)
                    ' Appends the candidate's vertices, reversed if needed so that its end nearer
                    ' ptMax comes first.
                    ptsBelow.Add(If(ptMax.Dist2d(cvs_NearCodir.StartPoint) < ptMax.Dist2d(cvs_NearCodir.EndPoint),
                        Curves.Coordinates(cvs_NearCodir),
                        Curves.Coordinates(cvs_NearCodir).Reverse))

                    ptMax = ptsBelow.Last
                End If
            End If
        End While
        If isReverseTryCombine Then ptsBelow.Reverse()
        Return Curves.FromVertexs(ptsBelow.RemoveDuplicate(tol).RemoveStraight(0.1 * tol).ToArray)
    End Function
    ''' <summary>
    ''' Returns the first crossing of cv and pl, or, when they don't cross, the point of cv nearest
    ''' pl's end point.
    ''' </summary>
    Public Function IntersectOrNearest(cv As Curve, pl As Curve) As Point3d
        Dim pc As Point3d
        If Not Curves.IntersectP(cv, pl, Intersect.OnBothOperands) Then
            pc = cv.GetClosestPointTo(pl.EndPoint, False)
        Else
            pc = CType(FirstIntersects(cv, pl, Intersect.OnBothOperands), Point3d)
        End If
        Return pc
    End Function
    ''' <summary>
    ''' Only pl's end point is measured against cv, not its start.
    ''' </summary>
    Public Function IntersectOrNearThan(cv As Curve, pl As Curve, Optional d As Double = 20) As Boolean
        ' This is true when the curves cross or when pl's end point lies within d units of cv.
        Return Curves.IntersectP(cv, pl, Intersect.OnBothOperands) OrElse MinDist(cv, pl.EndPoint, False) < d
    End Function
    ''' <summary>
    ''' Returns the first intersection point as an Object, or Nothing when there is none. In the
    ''' extend modes it picks the point nearest the unextended curve being extended; crossings 3 and
    ''' 7 units beyond its end return the one 3 away.
    ''' </summary>
    Public Function FirstIntersects(db1 As DBObject, db2 As DBObject, Optional itype As Intersect = Intersect.OnBothOperands) As Object
        Dim pc3s As Point3dCollection = Curves.Intersects(db1, db2, itype)
        If pc3s IsNot Nothing AndAlso pc3s.Count > 0 Then
            If itype = Intersect.ExtendThis OrElse itype = Intersect.ExtendArgument Then
                Dim cvTarget As Curve
                If itype = Intersect.ExtendThis Then
                    cvTarget = TryCast(db1, Curve)
                Else
                    cvTarget = TryCast(db2, Curve)
                End If
                If cvTarget IsNot Nothing Then
                    Dim pc As Point3d = pc3s(0)
                    Dim dMin As Double = pc.DistanceTo(cvTarget.GetClosestPointTo(pc, False))
                    For Each p As Point3d In pc3s
                        Dim d1 As Double = p.DistanceTo(cvTarget.GetClosestPointTo(p, False))
                        If d1 < dMin Then
                            pc = p
                            dMin = pc.DistanceTo(cvTarget.GetClosestPointTo(pc, False))
                        End If
                    Next
                    Return pc
                End If
            End If
            Return pc3s(0)
        End If
        Return Nothing
    End Function


End Module
End Namespace
