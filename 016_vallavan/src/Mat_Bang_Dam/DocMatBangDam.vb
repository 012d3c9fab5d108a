' Works out the length of each beam segment on a floor plan in the active AutoCAD drawing.
' CalculateLength takes a FloorSumary and breaks its boundaries and LTS curves into pieces. It
' turns each beam segment into a line, stretches the outer ends to nearby edges with ExtendTo, and
' then trims the line with TimLVanKhuon, falling back to MatchBoundary on the segment's CLeft and
' CRight curves. All drawing happens inside one document lock and one transaction, which is
' committed before unresolved segments are reported. TongHopDam and the Clone extension are small
' helpers around BeamInfor.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Namespace Mat_Bang_Dam
Module DocMatBangDam

    'Tính toán chiều dài của dầm
    Public Sub CalculateLength(ByVal fsum As FloorSumary, Optional ByVal todatabase As Boolean = True)
        Dim NotFounds As New List(Of BeamInfor)
        Dim Beams = fsum.Beams
        'Lấy hết các object của đường viền trong dgmd
        Dim Boundaries As New List(Of Curve)
        For Each bound In fsum.Boundaries
            For Each cur As Curve In bound.Explode
                If cur.Length > 10 Then
                    Boundaries.Add(cur)
                End If
            Next
        Next
        Dim boundsExtends As New List(Of Curve)
        boundsExtends.Add(Boundaries)
        ' LTS curves join Boundaries, the list MatchBoundary searches in the fallback below, after
        ' boundsExtends has already been filled.
        For Each cur In fsum.LTS.Select(Function(x) x.Curve)
            For Each c As Curve In cur.Explode()
                If c.Length > 10 Then
                    Boundaries.Add(c)
                End If
            Next
        Next

        Princ($"{vbLf}CalculateLength: Boundaries={Boundaries.Count}/Beams={Beams.Count}")
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Using doc.LockDocument
            Dim db = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                For Each b In Beams
                    ' The colour index is the beam's position plus one. Every beam past the 250th
                    ' gets colour 1; for example, index 299 gives 300, which is reset to 1.
                    Dim ci = (Beams.IndexOf(b) + 1)
                    If ci > 250 Then ci = 1
                    Princ($"CalculateLength: beam: P01/P02={ToXY(b.P01, b.P02)} {ToXY(b.Line)}")

                    For Each CBeamInfor In b.Items
                        CBeamInfor.Curve = New Line(CBeamInfor.P01, CBeamInfor.P02)

                        ' Only the beam's outer ends, the start of its first segment and the end of
                        ' its last, are stretched to an edge within 500 units; inner ends stay.
                        If b.Items.IndexOf(CBeamInfor) = 0 OrElse b.Items.IndexOf(CBeamInfor) = (b.Items.Count - 1) Then
                            ' A beam with a single segment is both first and last, so both of its
                            ' ends are stretched.
                            ExtendTo(CBeamInfor.Curve, boundsExtends, 500, Intersect.ExtendThis, b.Items.IndexOf(CBeamInfor) = 0, b.Items.IndexOf(CBeamInfor) = (b.Items.Count - 1))
                        End If

                        If todatabase Then CBeamInfor.Curve.ToDatabase(tr, btr, ci)

                        ' CurveVK starts as a copy of the stretched line, so later changes to it
                        ' leave Curve alone.
                        CBeamInfor.CurveVK = TryCast(CBeamInfor.Curve.Clone, Curve)

                        Dim CurveVK = TimLVanKhuon(CBeamInfor, fsum.Boundaries)
                        ' TimLVanKhuon returns Nothing only for segments under 10 units long. In
                        ' that case the segment's CLeft and CRight curves are matched against the
                        ' boundary pieces instead.
                        If CurveVK Is Nothing Then
                            EDs.WriteLine($"{vbLf}TimLVanKhuon: Không tìm thấy CurveVK với dầm: {b.Name} từ {ToXY(CBeamInfor.P01, CBeamInfor.P02)}")
                            ' Without both side curves no fallback is possible, so the segment
                            ' keeps its stretched line and the copy made above.
                            If CBeamInfor.CLeft Is Nothing OrElse CBeamInfor.CRight Is Nothing Then
                                Continue For
                            End If
                            Dim maxLeft = MatchBoundary(CBeamInfor.CLeft, Boundaries)
                            Dim maxRight = MatchBoundary(CBeamInfor.CRight, Boundaries)
                            If maxLeft Is Nothing AndAlso maxRight Is Nothing Then
                                EDs.WriteLine($"{vbLf}CalculateLength: Không tìm thấy chiều dài với dầm: {b.Name} từ {ToXY(CBeamInfor.P01, CBeamInfor.P02)}")
                                ' An unresolved segment is drawn as a polyline of width B in the
                                ' beam's colour and listed for the message at the end.
                                Dim ln = Curves.FromVertexs({CBeamInfor.P01, CBeamInfor.P02})
                                ln.ColorIndex = ci
                                ln.ConstantWidth = CBeamInfor.B
                                ln.ToDatabase(tr, btr)
                                NotFounds.Add(CBeamInfor)
                                Continue For
                            Else
                                ' If only one side matched, that curve stands in for both sides,
                                ' so the length comparison below never meets Nothing.
                                If maxLeft IsNot Nothing AndAlso maxRight Is Nothing Then
                                    maxRight = maxLeft
                                End If
                                If maxRight IsNot Nothing AndAlso maxLeft Is Nothing Then
                                    maxLeft = maxRight
                                End If
                            End If
                            ' The shorter matched boundary piece wins; on equal lengths the right
                            ' side is used.
                            If maxLeft.Length < maxRight.Length Then
                                CBeamInfor.CurveVK = maxLeft
                            Else
                                CBeamInfor.CurveVK = maxRight
                            End If
                        Else
                            CBeamInfor.CurveVK = CurveVK
                        End If
                        ' When a Rectangle is present, a horizontal segment (end Y values equal
                        ' within 0.1) keeps its stretched line, and every other segment takes
                        ' CurveVK. Segments that reached Continue For above skip this step.
                        If fsum.Rectangle IsNot Nothing AndAlso Maths.Eq(CBeamInfor.P01.Y, CBeamInfor.P02.Y, 0.1) Then

                        Else
                            CBeamInfor.Curve = CBeamInfor.CurveVK
                        End If
                    Next
                Next
                ' Committing here means the drawn lines are already saved when the modal message
                ' box appears.
                tr.Commit()
            End Using
            If NotFounds.Any Then
                System.Windows.MessageBox.Show($"Không xác định được chiều dài chính xác đoạn dầm: {vbLf} - " & String.Join($"{vbLf} - ", NotFounds.Select(Function(x) x.Name)), "Chương trình Mặt bằng dầm")
            End If
        End Using
    End Sub

    Public Function TimLVanKhuon(ByVal b As BeamInfor, ByVal bounds As List(Of Curve)) As Curve
        ' Segments under 10 units give Nothing, which CalculateLength treats as the signal to use
        ' its fallback.
        If b.P01.Dist2d(b.P02) < 10 Then Return Nothing
        Dim line As New Line(b.P01, b.P02)
        ' Crossings within 10 units of each other are merged, then sorted by distance from P01 +
        ' (P01 − P02), the point one segment length beyond P01. For P01=(0,0) and P02=(1000,0)
        ' that point is (-1000,0), so points on the line are ordered from the P01 end.
        Dim pts = Point3dCollectionExtensions.RemoveDuplicate(mdTinhGoiDam.IntersectWithInside(line, bounds, 700, 0.001), 10).OrderBy(Function(x) x.Dist2d(b.P01 + b.P02.GetVectorTo(b.P01))).ToList
        ' pts1 and pts2 hold the crossings within 700 of each end. A crossing can fall in both
        ' when the segment is shorter than 1400.
        Dim pts1 = pts.Where(Function(x) x.Dist2d(b.P01) < 700).ToList
        Dim pts2 = pts.Where(Function(x) x.Dist2d(b.P02) < 700).ToList
        ' Only an end with at least two crossings is moved. For example, two crossings near P02
        ' and one near P01 keep P01 and replace the other end with a point from pts2.
        If pts1.Count < 2 AndAlso pts2.Count >= 2 Then
            Return New Line(b.P01, b.P01.Near(pts2))
        ElseIf pts1.Count >= 2 AndAlso pts2.Count < 2 Then
            Return New Line(b.P02.Near(pts1), b.P02)
        ElseIf pts1.Count >= 2 AndAlso pts2.Count >= 2 Then
            Return New Line(b.P02.Near(pts1), b.P01.Near(pts2))
        End If
        ' With fewer than two crossings at both ends, the untrimmed segment is returned.
        Return New Line(b.P01, b.P02)
    End Function

    ''' <summary>
    ''' Tim lo van khuon
    ''' </summary>
    Private Function TimLVanKhuon1(ByVal b As BeamInfor, ByVal bounds As List(Of Curve)) As Curve
        ' Stays Nothing unless the segment is at least 10 long and each end has two crossings more
        ' than 10 apart.
        Dim cur As Curve = Nothing
        Dim line As New Line(b.P01, b.P02)
        Dim pts As List(Of Point3d) = mdTinhGoiDam.IntersectWithInside(line, bounds, 700, 0.001)

        Dim pts1 As List(Of Point3d) = pts.Where(Function(x) x.Dist2d(b.P01) < 700).ToList
        Dim pts2 As List(Of Point3d) = pts.Where(Function(x) x.Dist2d(b.P02) < 700).ToList
        'Chọn ra điểm nằm riêng bên ngoài
        If b.P01.Dist2d(b.P02) >= 10 AndAlso pts1.Count >= 2 AndAlso pts2.Count >= 2 Then
            Dim p11 As Point3d = b.P01.Near(pts1)
            If pts1.Any(Function(x) x.Dist2d(p11) > 10) Then
                ' p12 is the crossing in pts1 closest to p11 among those more than 10 away from
                ' it.
                Dim p12 As Point3d = pts1.Where(Function(x) x.Dist2d(p11) > 10).OrderBy(Function(x) x.Dist2d(p11)).FirstOrDefault
                Dim p21 As Point3d = b.P02.Near(pts2)
                If pts2.Any(Function(x) x.Dist2d(p21) > 10) Then
                    Dim p22 As Point3d = pts2.Where(Function(x) x.Dist2d(p21) > 10).OrderBy(Function(x) x.Dist2d(p21)).FirstOrDefault

                    Princ($"p1234={ToXY(p11, p12, p21, p22)}")

                    ' The four points are re-sorted by distance from P01, and the line runs
                    ' between the second and third. For example, distances 0, 200, 4800 and 5000
                    ' give a line from 200 to 4800.
                    Dim points = New List(Of Point3d)({p11, p12, p21, p22}).OrderBy(Function(x) x.Dist2d(b.P01)).ToList
                    p11 = points(0)
                    p12 = points(1)
                    p21 = points(2)
                    p22 = points(3)
                    cur = New Line(p12, p21)
                End If
            End If
        End If
        Return cur
    End Function

    Public Sub ExtendTo(ByVal ln As Curve, ByVal Edges As List(Of Curve), ByVal extend As Double, ByVal howIntersect As Intersect, Optional ByVal start As Boolean = True, Optional ByVal [end] As Boolean = True)
        If start Then
            Dim sp = ln.StartPoint
            ' Among edges closer than extend to the start point, the farthest is tried first
            ' (negative sort key), and the first one that IntersectP accepts is used. With edges
            ' at 100 and 400 and extend 500, the edge at 400 is tried first.
            Dim e = Edges.Where(Function(x) TimGiaoCat.MinDist(x, sp, False) < extend).OrderBy(Function(x) -TimGiaoCat.MinDist(x, sp, False)).FirstOrDefault(Function(x) Curves.IntersectP(ln, x, howIntersect))
            If e IsNot Nothing Then
                Dim pts = Curves.Intersects(ln, e, howIntersect)
                ' The line is changed only when the chosen edge gives exactly one intersection;
                ' zero or several intersections leave it as it is.
                If pts.Count = 1 Then
                    FCExtends.MCRTryExtend(ln, pts(0))
                End If
            End If
        End If
        If [end] Then
            ' EndPoint is read after the start step, which may already have changed ln.
            Dim ep = ln.EndPoint
            Dim e = Edges.Where(Function(x) TimGiaoCat.MinDist(x, ep, False) < extend).OrderBy(Function(x) -TimGiaoCat.MinDist(x, ep, False)).FirstOrDefault(Function(x) Curves.IntersectP(ln, x, howIntersect))
            If e IsNot Nothing Then
                Dim pts = Curves.Intersects(ln, e, howIntersect)
                If pts.Count = 1 Then
                    FCExtends.MCRTryExtend(ln, pts(0))
                End If
            End If
        End If
    End Sub

    'Tìm đường boundary fit với đường CLeft
    Public Function MatchBoundary(ByVal CLeft As Curve, ByVal Boundaries As List(Of Curve)) As Curve
        ' Only pieces longer than 100 whose distance to CLeft's midpoint is zero within 0.1
        ' qualify, closest first. Returns Nothing when none qualifies.
        Return Boundaries.Where(Function(x) x.Length > 100 AndAlso Maths.Eq(TimGiaoCat.MinDist(CLeft.MidPoint, x, False), 0, 0.1)).OrderBy(Function(x) TimGiaoCat.MinDist(x, CLeft.MidPoint, False)).FirstOrDefault
    End Function

    Public Function TongHopDam(ByVal ids As List(Of ObjectId), ByRef rows As List(Of String), ByVal FLS As FloorSumary) As List(Of BeamInfor)
        ' The Extents3d handed to TongHopDams.TongHopDam is dropped after the call. rows is ByRef
        ' and is passed straight through to the same call.
        Dim ext As New Extents3d
        Dim result As List(Of BeamInfor) = TongHopDams.TongHopDam(ids, rows, FLS, ext)
        Return result
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Clone(ByVal that As BeamInfor) As BeamInfor
        Dim result As New BeamInfor
        result.Line = TryCast(that.Line.Clone, Line)
        ' P01 and P02 are rebuilt from the cloned line's ends through GetUpperLeft and
        ' GetLowerRight, not copied from the source. Items, Name, Curve and CurveVK are not set on
        ' the result.
        result.P01 = that.Line.StartPoint.GetUpperLeft(that.Line.EndPoint)
        result.P02 = that.Line.StartPoint.GetLowerRight(that.Line.EndPoint)
        result.B = that.B
        result.H = that.H
        result.L = that.L
        result.BList = that.BList
        result.HList = that.HList
        result.LList = that.LList
        result.Thick = that.Thick
        Return result
    End Function

End Module
End Namespace
