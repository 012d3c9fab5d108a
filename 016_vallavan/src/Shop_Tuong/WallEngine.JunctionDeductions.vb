' Works out how much masonry (xây) and plaster (trát) to deduct where a wall meets other walls or
' column blocks in model space. TinhTruGiao takes one wall's point of view and scans model space
' twice: first it scans polylines that carry wall data, then block references classified as
' columns. The other three routines take a column's point of view: the total plaster it removes,
' the exposed lengths of its perimeter, and masonry/plaster terms appended to lists the caller
' owns. Every routine only reads objects through the caller's transaction. Intervals come from
' CacKhoangGiaoTrenTim as pairs of start and end distances along a polyline's length.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.Doan_Ket_Cau

Namespace Shop_Tuong
Partial Public Module WallEngine

    ''' <summary>
    ''' Tính thông tin trừ xây/trát của một tường tại các đoạn giao với tường
    ''' khác và với cấu kiện (cột) cắm vào thân tường.
    ''' </summary>
    Public Function TinhTruGiao(db As Database, tr As Transaction,
                                centerId As ObjectId, data As WallData,
                                center As Polyline) As TruGiaoInfo
        ' An empty TinhTruGiao is returned when the width is not positive or the axis is shorter
        ' than 1 unit, so later code can assume W > 0 and L ≥ 1.
        Dim result As New TruGiaoInfo
        Dim W As Double = data.Width
        Dim L As Double = center.Length
        If W <= 0 OrElse L < 1 Then Return result

        ' footprintT is used only to test whether the other wall's open ends butt onto this wall.
        Dim footprintT = CacRectThan(center, W)      ' tường tâm không dịch
        ' The handle string is the last tie-breaker when deciding which of two walls takes the
        ' junction masonry.
        Dim hT As String = center.Handle.ToString()

        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)

        ' ===== Tường sở hữu: xây + trát tại các đoạn giao =====
        For Each oid As ObjectId In btr
            If oid = centerId Then Continue For
            Dim plO As Polyline = TryCast(tr.GetObject(oid, OpenMode.ForRead), Polyline)
            If plO Is Nothing Then Continue For
            ' Polylines without wall data are not walls and are skipped.
            Dim other = ReadWallData(tr, oid)
            If other Is Nothing Then Continue For
            If Not CoQuanHeGiao(center, W, plO, other.Width) Then Continue For

            ' Xây: đoạn giao với hình norlazo tường đối.
            Dim footprintO = CacRectThan(plO, other.Width)
            ' gap0 holds the distances along this wall's axis that lie inside the other wall's
            ' body rectangles. It drives the masonry deduction and is also the fallback for
            ' plaster.
            Dim gap0 = CacKhoangGiaoTrenTim(center, footprintO)

            ' Trát: tường đối hở được kéo dài hai đầu trước khi tính đoạn giao
            Dim gapTrat As List(Of Double()) = gap0
            ' Any failure while building the extended copy leaves gapTrat equal to gap0.
            Try
                If Not plO.Closed AndAlso plO.NumberOfVertices >= 2 Then
                    Dim plM As Polyline = plO.Clone()
                    ' Each open end is pushed out by half the summed widths plus 2. For example, W
                    ' = 200 and other.Width = 100 give ex = 152. The extended wall's rectangles
                    ' then cross the whole thickness of this wall even when the other wall stops
                    ' at its face.
                    Dim ex As Double = (W + other.Width) / 2 + 2
                    Dim v0 As Vector3d = plM.GetPoint3dAt(1) - plM.GetPoint3dAt(0)
                    ' End segments of length 1 or less are left unextended, since their direction
                    ' is too unstable to normalise.
                    If v0.Length > 1 Then
                        Dim p0 = plM.GetPoint3dAt(0) - v0.GetNormal() * ex
                        plM.SetPointAt(0, New Point2d(p0.X, p0.Y))
                    End If
                    Dim nM As Integer = plM.NumberOfVertices
                    Dim v1 As Vector3d = plM.GetPoint3dAt(nM - 1) - plM.GetPoint3dAt(nM - 2)
                    If v1.Length > 1 Then
                        Dim p1 = plM.GetPoint3dAt(nM - 1) + v1.GetNormal() * ex
                        plM.SetPointAt(nM - 1, New Point2d(p1.X, p1.Y))
                    End If
                    gapTrat = CacKhoangGiaoTrenTim(center, CacRectThan(plM, other.Width))
                    plM.Dispose()
                End If
            Catch
                gapTrat = gap0
            End Try

            ' Walls whose footprints produce no interval either way contribute nothing.
            If gap0.Count = 0 AndAlso gapTrat.Count = 0 Then Continue For

            ' gaCap means an end of this open wall lies within 1 unit of the other's footprint, so
            ' this wall butts onto it. gaDoi is the reverse.
            Dim gaCap As Boolean = False
            If Not center.Closed Then
                If GanThan(center.StartPoint, footprintO, 1.0) Then gaCap = True
                If GanThan(center.EndPoint, footprintO, 1.0) Then gaCap = True
            End If
            Dim gaDoi As Boolean = False
            If Not plO.Closed Then
                If GanThan(plO.StartPoint, footprintT, 1.0) Then gaDoi = True
                If GanThan(plO.EndPoint, footprintT, 1.0) Then gaDoi = True
            End If
            ' nhanh decides whether this wall, rather than the other, deducts the junction
            ' masonry. The tests run in order: the butting wall deducts; otherwise the thinner
            ' wall deducts; otherwise the shorter wall deducts; otherwise the handle order
            ' decides. Each test has a 0.01 tolerance. Example: W = 200, other.Width = 220, no
            ' butting ends, so this wall deducts.
            Dim nhanh As Boolean
            If gaCap AndAlso Not gaDoi Then
                nhanh = True
            ElseIf gaDoi AndAlso Not gaCap Then
                nhanh = False
            ElseIf other.Width > W + 0.01 Then
                nhanh = True
            ElseIf other.Width < W - 0.01 Then
                nhanh = False
            ElseIf plO.Length > L + 0.01 Then
                nhanh = True
            ElseIf plO.Length < L - 0.01 Then
                nhanh = False
            Else
                nhanh = String.CompareOrdinal(plO.Handle.ToString(), hT) > 0
            End If

            If nhanh Then
                ' Masonry height is the lower of the two walls. Example: interval [1000, 1200], W
                ' = 200, heights 3000 and 2800 give the term {200, 200, 2800}.
                Dim hXay As Double = Math.Min(data.Height, other.Height)
                For Each g As Double() In gap0
                    Dim gl As Double = g(1) - g(0)
                    If gl > 1 AndAlso hXay > 0 Then
                        result.XayGiao.Add(New Double() {gl, W, hXay})
                    End If
                Next
            End If

            ' Trát: theo đoạn giao gapTrat.
            Dim trSides() As PlasterSide = {data.PlasterLeft, data.PlasterRight}
            If Not trSides(0).CoTrat AndAlso Not trSides(1).CoTrat Then Continue For
            For Each g As Double() In gapTrat
                Dim gl As Double = g(1) - g(0)
                If gl <= 1 Then Continue For
                ' The midpoint of the interval is clamped to [0, L]. The tangent there gives a
                ' normal rotated 90° counter-clockwise, so a positive dot product with nrm means
                ' the left side.
                Dim d As Double = Math.Max(0, Math.Min(L, (g(0) + g(1)) / 2))
                Dim pt As Point3d, tg As Vector3d
                Try
                    pt = center.GetPointAtDist(d)
                    tg = center.GetFirstDerivative(center.GetParameterAtDistance(d)).GetNormal()
                Catch
                    Continue For
                End Try
                Dim nrm As New Vector3d(-tg.Y, tg.X, 0)
                ' Xác định cạnh nào của tường tâm có đoạn giao (trong/ngoài).
                Dim capCuoi As Boolean = (g(0) < 1.0 OrElse g(1) > L - 1.0) AndAlso gaCap
                Dim nx As Boolean, nt As Boolean
                If capCuoi Then
                    nx = True : nt = True
                Else
                    ' Đoạn giao giữa: xét vị trí tường đối so với hai cạnh.
                    Dim nV As Integer = plO.NumberOfVertices - If(plO.Closed, 0, 1)
                    Dim segIdx As Integer = 0
                    Try
                        Dim ptClosest As Point3d = plO.GetClosestPointTo(pt, False)
                        segIdx = Math.Min(CInt(Math.Floor(plO.GetParameterAtPoint(ptClosest))), nV - 1)
                    Catch
                    End Try
                    ' d0 and d1 are the signed offsets of that segment's endpoints from this
                    ' wall's axis. The left face counts when the segment reaches past W/2 − 1, and
                    ' the right face when it reaches below −W/2 + 1. Example: W = 200, d0 = 50, d1
                    ' = 800 gives nx = True and nt = False.
                    Dim d0 As Double = (plO.GetPoint3dAt(segIdx) - pt).DotProduct(nrm)
                    Dim d1 As Double = (plO.GetPoint3dAt((segIdx + 1) Mod plO.NumberOfVertices) - pt).DotProduct(nrm)
                    nx = Math.Max(d0, d1) > W / 2 - 1
                    nt = Math.Min(d0, d1) < -W / 2 + 1
                End If
                For k = 0 To 1
                    If Not trSides(k).CoTrat() Then Continue For
                    Dim apply As Boolean = If(k = 0, nx, nt)
                    If Not apply Then Continue For
                    ' The plaster height is the face's plaster height (derived from this wall's
                    ' height), capped by the other wall's height. The term is {length, height} and
                    ' goes to the inner list for mode "Trong", or to the outer list for any other
                    ' mode.
                    Dim hTr As Double = Math.Min(trSides(k).ChieuCaoTrat(data.Height), other.Height)
                    If hTr <= 0 Then Continue For
                    Dim term As Double() = {gl, hTr}
                    If trSides(k).Mode = "Trong" Then
                        result.TratGiaoTrong.Add(term)
                    Else
                        result.TratGiaoNgoai.Add(term)
                    End If
                Next
            Next
        Next

        ' ===== Cấu kiện cắm vào thân tường sở hữu (cột, trụ...) =====
        ' Trát được tính trên phần mép tường tâm lọt trong cấu kiện.
        For Each oid As ObjectId In btr
            ' Second pass: columns whose bounding box crosses this wall remove plaster only. This
            ' pass adds no masonry terms.
            Dim brc As BlockReference =
                TryCast(tr.GetObject(oid, OpenMode.ForRead), BlockReference)
            If brc Is Nothing Then Continue For
            Dim dCk As CauKienData = CauKienEngine.DocData(tr, oid)
            If dCk Is Nothing Then Continue For
            Dim dm As LoaiCauKien = LoaiCauKienStore.FindBySymbol(dCk.Loai)
            ' Only blocks whose catalogue type has TinhChat "COT" are treated as columns.
            If dm Is Nothing OrElse Not dm.TinhChat = "COT" Then Continue For

            Dim bb As Extents3d
            Try
                ' Blocks whose extents cannot be computed are skipped.
                bb = brc.GeometricExtents
            Catch
                Continue For
            End Try
            Dim ptsCk As New List(Of Point3d())
            ' The column is approximated by its axis-aligned XY bounding rectangle at z = 0,
            ' passed as a single footprint.
            ptsCk.Add(New Point3d() {
                New Point3d(bb.MinPoint.X, bb.MinPoint.Y, 0),
                New Point3d(bb.MaxPoint.X, bb.MinPoint.Y, 0),
                New Point3d(bb.MaxPoint.X, bb.MaxPoint.Y, 0),
                New Point3d(bb.MinPoint.X, bb.MaxPoint.Y, 0)})
            Dim gap = CacKhoangGiaoTrenTim(center, ptsCk)
            If gap.Count = 0 Then Continue For

            ' A column without a positive height takes this wall's height.
            Dim hCk As Double = If(dCk.Cao > 0, dCk.Cao, data.Height)
            Dim trSidesC() As PlasterSide = {data.PlasterLeft, data.PlasterRight}
            ' A column with no plaster mode set removes no plaster, so its intervals are skipped
            ' below.
            Dim coTratC As Boolean = dCk.TratMode IsNot Nothing AndAlso
                                     dCk.TratMode.Trim().Length > 0
            For Each g As Double() In gap
                Dim gl As Double = g(1) - g(0)
                If gl <= 1 Then Continue For
                If Not coTratC Then Continue For
                Dim d As Double = Math.Max(0, Math.Min(L, (g(0) + g(1)) / 2))
                Dim pt As Point3d, tg As Vector3d
                Try
                    pt = center.GetPointAtDist(d)
                    tg = center.GetFirstDerivative(center.GetParameterAtDistance(d)).GetNormal()
                Catch
                    Continue For
                End Try
                Dim nrm As New Vector3d(-tg.Y, tg.X, 0)

                ' These are the extreme signed offsets of the rectangle corners from the axis,
                ' measured along the left normal. Example: W = 200 and a 400-wide column centred
                ' on the axis give dMax = 200 and dMin = −200, so both faces are deducted.
                Dim dMax As Double = Double.MinValue, dMin As Double = Double.MaxValue
                For Each cn In ptsCk(0)
                    Dim dt As Double = (cn - pt).DotProduct(nrm)
                    If dt > dMax Then dMax = dt
                    If dt < dMin Then dMin = dt
                Next
                For k = 0 To 1
                    If Not trSidesC(k).CoTrat() Then Continue For
                    Dim chanCk As Boolean
                    If k = 0 Then chanCk = dMax > W / 2 - 1 Else chanCk = dMin < -W / 2 + 1
                    If Not chanCk Then Continue For
                    Dim hTr As Double = Math.Min(trSidesC(k).ChieuCaoTrat(data.Height), hCk)
                    If hTr <= 0 Then Continue For
                    Dim term As Double() = {gl, hTr}
                    If trSidesC(k).Mode = "Trong" Then
                        result.TratGiaoTrong.Add(term)
                    Else
                        result.TratGiaoNgoai.Add(term)
                    End If
                Next
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' Diện tích trát tường bị trừ do cấu kiện giao với tường:
    ''' 2 mặt × dài đoạn giao × min(cao trát cột, cao tường).
    ''' </summary>
    Public Function TruTratCotChon(db As Database, tr As Transaction,
                                   brId As ObjectId, caoTratCot As Double) As Double
        ' Returns 0 when the id is not a block or the column plaster height is not positive.
        Dim br As BlockReference = TryCast(tr.GetObject(brId, OpenMode.ForRead), BlockReference)
        If br Is Nothing OrElse caoTratCot <= 0 Then Return 0
        Dim bb As Extents3d
        Try
            bb = br.GeometricExtents
        Catch
            Return 0
        End Try
        Dim pts As New List(Of Point3d())
        pts.Add(New Point3d() {
            New Point3d(bb.MinPoint.X, bb.MinPoint.Y, 0),
            New Point3d(bb.MaxPoint.X, bb.MinPoint.Y, 0),
            New Point3d(bb.MaxPoint.X, bb.MaxPoint.Y, 0),
            New Point3d(bb.MinPoint.X, bb.MaxPoint.Y, 0)})
        Dim tru As Double = 0
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
        For Each oid As ObjectId In btr
            Dim pl As Polyline = TryCast(tr.GetObject(oid, OpenMode.ForRead), Polyline)
            If pl Is Nothing Then Continue For
            Dim dW = ReadWallData(tr, oid)
            If dW Is Nothing Then Continue For
            ' Every wall polyline is measured along its own axis against the column's bounding
            ' box. Each interval longer than 1 unit counts on both faces. Example: gl = 300,
            ' caoTratCot = 3000, wall height 2800 give 2 × 300 × 2800 = 1,680,000.
            For Each g As Double() In CacKhoangGiaoTrenTim(pl, pts)
                Dim gl As Double = g(1) - g(0)
                If gl <= 1 Then Continue For
                tru += 2 * gl * Math.Min(caoTratCot, dW.Height)
            Next
        Next
        Return tru
    End Function

    ''' <summary>
    ''' Các đoạn mép cột nằm ngoài tường (hở trát); đoạn ngắn hơn 10 bị bỏ qua,
    ''' chiều dài làm tròn 1 chữ số thập phân.
    ''' </summary>
    Public Function DoanHoTratCot(db As Database, tr As Transaction,
                                  brId As ObjectId) As List(Of Double)
        Dim result As New List(Of Double)
        Dim br As BlockReference = TryCast(tr.GetObject(brId, OpenMode.ForRead), BlockReference)
        If br Is Nothing Then Return result
        ' Only the first outline from HinhCotWorld is used, and it needs at least 3 points to form
        ' a perimeter.
        Dim cot = DamEngine.HinhCotWorld(tr, br)
        If cot.Count = 0 OrElse cot(0).Count < 3 Then Return result
        Dim bd As List(Of Point2d) = cot(0)

        ' Thu thập tường
        Dim walls As New List(Of Polyline)
        Dim widths As New List(Of Double)
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
        For Each oid As ObjectId In btr
            Dim pl As Polyline = TryCast(tr.GetObject(oid, OpenMode.ForRead), Polyline)
            If pl Is Nothing Then Continue For
            Dim dW = ReadWallData(tr, oid)
            If dW Is Nothing OrElse dW.Width <= 0 Then Continue For
            walls.Add(pl) : widths.Add(dW.Width)
        Next

        ' Duyệt vi phân theo mép chu vi cột, xét phần lọt trong tường
        Dim areaB As Double = 0
        ' The shoelace sum is twice the signed area, so a positive areaB means the outline runs
        ' counter-clockwise.
        For i = 0 To bd.Count - 1
            Dim pa As Point2d = bd(i), pb As Point2d = bd((i + 1) Mod bd.Count)
            areaB += pa.X * pb.Y - pb.X * pa.Y
        Next
        Dim chieuDuong As Boolean = areaB > 0
        For i = 0 To bd.Count - 1
            Dim a As Point2d = bd(i), b As Point2d = bd((i + 1) Mod bd.Count)
            Dim doDai As Double = a.GetDistanceTo(b)
            If doDai < 1 Then Continue For
            Dim ux As Double = (b.X - a.X) / doDai, uy As Double = (b.Y - a.Y) / doDai
            Dim nx As Double, ny As Double
            ' The normal is chosen to point outward from the column. For a counter-clockwise
            ' outline, an edge along +X gets the normal (0, −1).
            If chieuDuong Then
                nx = uy : ny = -ux
            Else
                nx = -uy : ny = ux
            End If
            ' Each edge is sampled at the midpoints of steps of about 10 units, each sample 5
            ' units outside the edge. Example: an edge of length 35 gives 4 steps of 8.75, sampled
            ' at 4.375, 13.125 and so on.
            Dim buoc As Integer = Math.Max(1, CInt(Math.Ceiling(doDai / 10.0)))
            Dim dBuoc As Double = doDai / buoc
            Dim trangTrocTruoc As Boolean = False, doanHo As Double = 0
            For j = 0 To buoc - 1
                Dim dd As Double = (j + 0.5) * dBuoc
                Dim ptM As New Point3d(a.X + ux * dd + nx * 5.0, a.Y + uy * dd + ny * 5.0, 0)
                Dim lot As Boolean = False
                For w = 0 To walls.Count - 1
                    Try
                        Dim ps As Point3d = walls(w).GetClosestPointTo(ptM, False)
                        ' A sample counts as covered when it is within half the wall width plus 1
                        ' of a wall axis. Walls whose closest-point query throws are ignored.
                        If ps.DistanceTo(ptM) <= widths(w) / 2 + 1 Then
                            lot = True : Exit For
                        End If
                    Catch
                    End Try
                Next
                ' Consecutive samples in the same state merge into runs. An exposed run of at
                ' least 10 is recorded, rounded to one decimal. Runs restart on each edge, so
                ' exposure never joins across corners. Example: an edge of 40 with samples
                ' exposed, exposed, covered, exposed records 20 and then 10.
                Dim tratTroc As Boolean = Not lot
                If j = 0 Then
                    trangTrocTruoc = tratTroc : doanHo = dBuoc
                ElseIf tratTroc = trangTrocTruoc Then
                    doanHo += dBuoc
                Else
                    If trangTrocTruoc AndAlso doanHo >= 10.0 Then
                        result.Add(Math.Round(doanHo, 1))
                    End If
                    trangTrocTruoc = tratTroc : doanHo = dBuoc
                End If
            Next
            If trangTrocTruoc AndAlso doanHo >= 10.0 Then
                result.Add(Math.Round(doanHo, 1))
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Thống kê phần xây/trát tường bị trừ do cấu kiện giao với các tường,
    ''' ghi vào các danh sách truyền vào.
    ''' </summary>
    Public Sub TruThamKhaoCot(db As Database, tr As Transaction,
                                 brId As ObjectId, dCk As CauKienData,
                                 xayTerms As List(Of Double()),
                                 tratTrongTerms As List(Of Double()),
                                 tratNgoaiTerms As List(Of Double()))
        ' Nothing is appended when the id is not a block or its extents fail.
        Dim br As BlockReference = TryCast(tr.GetObject(brId, OpenMode.ForRead), BlockReference)
        If br Is Nothing Then Return
        Dim bb As Extents3d
        Try
            bb = br.GeometricExtents
        Catch
            Return
        End Try
        ' The same four bounding corners serve as the footprint and as the points for the face
        ' tests.
        Dim ptsCk(3) As Point3d
        ptsCk(0) = New Point3d(bb.MinPoint.X, bb.MinPoint.Y, 0)
        ptsCk(1) = New Point3d(bb.MaxPoint.X, bb.MinPoint.Y, 0)
        ptsCk(2) = New Point3d(bb.MaxPoint.X, bb.MaxPoint.Y, 0)
        ptsCk(3) = New Point3d(bb.MinPoint.X, bb.MaxPoint.Y, 0)
        Dim cotRect As New List(Of Point3d())
        cotRect.Add(ptsCk)
        Dim coTratC As Boolean = dCk.TratMode IsNot Nothing AndAlso
                                 dCk.TratMode.Trim().Length > 0
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
        For Each oid As ObjectId In btr
            Dim pl As Polyline = TryCast(tr.GetObject(oid, OpenMode.ForRead), Polyline)
            If pl Is Nothing Then Continue For
            Dim dWl = ReadWallData(tr, oid)
            If dWl Is Nothing Then Continue For
            ' For each wall, the column height falls back to that wall's height when Cao is not
            ' positive.
            Dim hCk As Double = If(dCk.Cao > 0, dCk.Cao, dWl.Height)
            Dim trSidesC() As PlasterSide = {dWl.PlasterLeft, dWl.PlasterRight}
            For Each g As Double() In CacKhoangGiaoTrenTim(pl, cotRect)
                Dim gl As Double = g(1) - g(0)
                If gl <= 1 Then Continue For
                ' A masonry term {length, wall width, min(wall height, column height)} is appended
                ' for every interval longer than 1, whether or not the column has plaster.
                xayTerms.Add(New Double() {gl, dWl.Width, Math.Min(dWl.Height, hCk)})
                If Not coTratC Then Continue For
                ' The face test matches TinhTruGiao's column pass, but uses each crossed wall's
                ' own width and plaster sides. Terms go to the caller's inner or outer list by
                ' mode.
                Dim d As Double = Math.Max(0, Math.Min(pl.Length, (g(0) + g(1)) / 2))
                Dim pt As Point3d, tg As Vector3d
                Try
                    pt = pl.GetPointAtDist(d)
                    tg = pl.GetFirstDerivative(pl.GetParameterAtDistance(d)).GetNormal()
                Catch
                    Continue For
                End Try
                Dim nrm As New Vector3d(-tg.Y, tg.X, 0)
                Dim dMax As Double = Double.MinValue, dMin As Double = Double.MaxValue
                For Each cn In ptsCk
                    Dim dt As Double = (cn - pt).DotProduct(nrm)
                    If dt > dMax Then dMax = dt
                    If dt < dMin Then dMin = dt
                Next
                For k = 0 To 1
                    If Not trSidesC(k).CoTrat() Then Continue For
                    Dim chanCk As Boolean =
                        If(k = 0, dMax > dWl.Width / 2 - 1, dMin < -dWl.Width / 2 + 1)
                    If Not chanCk Then Continue For
                    Dim term As Double() = {gl, Math.Min(trSidesC(k).ChieuCaoTrat(dWl.Height), hCk)}
                    If trSidesC(k).Mode = "Trong" Then
                        tratTrongTerms.Add(term)
                    Else
                        tratNgoaiTerms.Add(term)
                    End If
                Next
            Next
        Next
    End Sub

End Module
End Namespace
