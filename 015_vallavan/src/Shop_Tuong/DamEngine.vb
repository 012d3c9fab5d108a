' Computes how a beam centerline overlaps other beams, walls and columns in model space, and
' redraws the beam's outline edges. TinhGiaoDam walks each model-space entity once and sorts it
' into the beam–beam, beam–wall or beam–column case. It adds the resulting volumes and areas into
' one DamGiaoInfo, using the polygon helpers below (clipping, signed area, point-in-polygon) for
' overlap areas. VeVoDam first erases the edges it generated earlier for a centerline, then
' offsets the centerline by half the width, trims the edges against neighbouring beams and tags
' each new entity with xdata "CKMEP|" plus the centerline handle. XoaVoDam and MepChaHandle read
' that tag back, so the format written in GanTheMep and the one parsed in MepChaHandle must stay
' in step.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Namespace Shop_Tuong
Public Module DamEngine

    ''' <summary>
    ''' Prefix of the xdata string that links a generated edge to its centerline; MepChaHandle skips
    ''' MEP_TAG.Length + 1 characters, which also covers the "|" separator.
    ''' </summary>
    Public Const MEP_TAG As String = "CKMEP"

    ''' <summary>
    ''' True only when the type found for d.Loai has TinhChat "DAM" and the symbol is neither "LT"
    ''' nor "GT" in any letter case; a null d or an unknown symbol gives False. Both the overlap
    ''' scan and DamLanCan use this to decide which polylines count as beams.
    ''' </summary>
    Public Function LaDamDM(ByVal d As CauKienData) As Boolean
        If d Is Nothing Then Return False
        Dim l As LoaiCauKien = LoaiCauKienStore.FindBySymbol(d.Loai)
        If l Is Nothing OrElse l.TinhChat <> "DAM" Then Return False
        Return Not String.Equals(d.Loai, "LT", StringComparison.OrdinalIgnoreCase) AndAlso
               Not String.Equals(d.Loai, "GT", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Concrete height used for volumes: Cao minus CaoSan when TruSan is set, otherwise the full
    ''' Cao, never below zero. Example: Cao 500 and CaoSan 120 give 380 with TruSan True and 500
    ''' with TruSan False.
    ''' </summary>
    Public Function CaoBtDam(ByVal d As CauKienData) As Double
        Return Math.Max(0, If(d.TruSan, d.Cao - d.CaoSan, d.Cao))
    End Function

    ''' <summary>
    ''' Side-form height always subtracts CaoSan regardless of TruSan and is clamped at zero, so Cao
    ''' 100 with CaoSan 120 gives 0 and no side-form deduction follows.
    ''' </summary>
    Public Function CaoThanhDam(ByVal d As CauKienData) As Double
        Return Math.Max(0, d.Cao - d.CaoSan)
    End Function

    ''' <summary>
    ''' Accumulates every overlap of this beam with other model-space entities into a fresh
    ''' DamGiaoInfo; a zero or negative width, or a centerline shorter than 1, returns the empty
    ''' info.
    ''' </summary>
    Public Function TinhGiaoDam(ByVal db As Database, ByVal tr As Transaction,
                                 ByVal myId As ObjectId, ByVal d As CauKienData,
                                 ByVal pl As Polyline) As DamGiaoInfo
        Dim info As New DamGiaoInfo
        Dim s As WallSettings = WallSettings.Current
        Dim d1 As Double = d.Day
        Dim len As Double = pl.Length
        If d1 <= 0 OrElse len < 1.0 Then Return info
        Dim TD As Double = s.FloorTopElev
        ' Elevation of the beam bottom below FloorTopElev. Example: FloorTopElev 3300 and Cao 500
        ' give zSan 2800.
        Dim zSan As Double = TD - d.Cao
        Dim zBt As Double = CaoBtDam(d)
        Dim zThanh As Double = CaoThanhDam(d)
        ' Body rectangles of this beam, reused as clip shapes for walls and columns and as targets
        ' for the other beam's end test.
        Dim rects As List(Of Point3d()) = CacRectThan(pl, d1)
        Dim handleMe As String = pl.Handle.ToString()

        Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim ms As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
        For Each objId As ObjectId In ms
            ' Skipping myId keeps the beam from overlapping itself.
            If objId = myId Then Continue For

            ' Polylines are tried as beams, then as walls; anything else goes to the column
            ' branch.
            Dim plOther As Polyline = TryCast(tr.GetObject(objId, OpenMode.ForRead), Polyline)
            If plOther IsNot Nothing Then
                ' ===== GIAO DẦM-DẦM =====
                Dim dOther As CauKienData = DocData(tr, objId)
                ' Another polyline counts here only when its data marks it as a beam with positive
                ' width; CoQuanHeGiao rejects unrelated pairs before the interval work.
                If dOther IsNot Nothing AndAlso LaDamDM(dOther) AndAlso dOther.Day > 0 Then
                    If Not CoQuanHeGiao(pl, d1, plOther, dOther.Day) Then Continue For

                    Dim rectsO As List(Of Point3d()) = CacRectThan(plOther, dOther.Day)
                    ' Các khoảng trên tim dầm này nằm trong thân dầm kia
                    Dim khoangGiao As List(Of Double()) = CacKhoangGiaoTrenTim(pl, rectsO)
                    ' Only parts of this centerline lying inside the other beam's body produce a
                    ' deduction.
                    If khoangGiao.Count = 0 Then Continue For

                    Dim cuoiToi As Boolean = False ' đầu dầm này chạm thân dầm kia
                    ' A closed centerline has no free ends, so it never counts as ending on the
                    ' other beam.
                    If Not pl.Closed Then
                        If GanThan(pl.StartPoint, rectsO, 1.0) Then cuoiToi = True
                        If GanThan(pl.EndPoint, rectsO, 1.0) Then cuoiToi = True
                    End If

                    Dim daThep As Boolean = False ' đầu dầm kia chạm thân dầm này
                    If Not plOther.Closed Then
                        If GanThan(plOther.StartPoint, rects, 1.0) Then daThep = True
                        If GanThan(plOther.EndPoint, rects, 1.0) Then daThep = True
                    End If

                    ' xác định dầm này có phải là dầm bị trừ phần giao hay không
                    Dim dauMinhDo As Boolean
                    ' Picks which of the two beams gives up the shared block so it is counted
                    ' once: a beam whose end rests on the other's body yields; otherwise the
                    ' narrower beam yields, then the shorter, each with 0.01 tolerance. Example:
                    ' this beam is 200 wide, the other 300, and neither ends on the other, so 300
                    ' > 200.01 makes this beam yield.
                    If cuoiToi AndAlso Not daThep Then
                        dauMinhDo = True
                    ElseIf daThep AndAlso Not cuoiToi Then
                        dauMinhDo = False
                    ElseIf dOther.Day > d1 + 0.01 Then
                        dauMinhDo = True
                    ElseIf dOther.Day < d1 - 0.01 Then
                        dauMinhDo = False
                    ElseIf plOther.Length > len + 0.01 Then
                        dauMinhDo = True
                    ElseIf plOther.Length < len - 0.01 Then
                        dauMinhDo = False
                    Else
                        ' When the other handle sorts after this one in ordinal order, this beam
                        ' yields; the same comparison run from the other beam gives the opposite
                        ' result.
                        dauMinhDo = String.CompareOrdinal(plOther.Handle.ToString(), handleMe) > 0
                    End If
                    If dauMinhDo Then
                        ' Khối giao: mỗi khoảng tim dầm-dầm × bề rộng × min(cao bê tông hai dầm)
                        Dim zBoDam As Double = Math.Min(zBt, CaoBtDam(dOther))
                        For Each kg As Double() In khoangGiao
                            ' Example: interval {1200, 1500} gives w 300; with width 200 and
                            ' zBoDam 380 it adds 300 × 200 × 380 = 22,800,000 mm³, bottom form
                            ' 60,000 and, with zThanh 380, side form 228,000.
                            Dim w As Double = kg(1) - kg(0)
                            ' Slivers of length 1 or less are ignored.
                            If w <= 1.0 Then Continue For
                            If zBoDam > 0 Then info.GiaoDamMm3 += w * d1 * zBoDam
                            ' Ván khuôn đáy (w x d1) và thành (2 × w × cao thành)
                            info.GiaoDamDayMm2 += w * d1
                            If zThanh > 0 Then info.GiaoDamThanhMm2 += 2 * w * zThanh
                        Next
                    End If
                Else
                    ' ===== GIAO DẦM–TƯỜNG =====
                    Dim br As WallData = ReadWallData(tr, objId)
                    ' A polyline that is not a beam counts as a wall only when ReadWallData gives
                    ' data with positive width.
                    If br IsNot Nothing AndAlso br.Width > 0 Then
                        ' Bounding boxes farther apart than half of both widths plus 1 cannot
                        ' overlap, so the rectangle clipping is skipped.
                        If Not BboxGan(pl, plOther, (d1 + br.Width) / 2 + 1.0) Then Continue For
                        Dim rectsW As List(Of Point3d()) = CacRectThan(plOther, br.Width)
                        ' Diện tích tường nằm dưới dầm
                        Dim dienTich As Double = DienTichGiaoRects(rects, rectsW)
                        If dienTich < 1.0 Then Continue For
                        ' Wall top elevation; when it reaches within 10 of the beam bottom or
                        ' higher, the overlapped area is counted as bottom form taken up by the
                        ' wall.
                        Dim dinhTuong As Double = s.FloorBottomElev + br.Height
                        If dinhTuong >= zSan - 10 Then info.VatDoDayMm2 += dienTich
                        ' Phần tường xây lên trong chiều cao dầm: trừ khối xây và trát
                        Dim hTren As Double = Math.Min(dinhTuong, TD) - zSan
                        If hTren > 10 Then
                            info.TruTuongXayMm3 += dienTich * hTren
                            ' Each Terms list holds the factors of each product added to the
                            ' matching total, in the same order.
                            info.TruTuongXayTerms.Add(New Double() {dienTich, hTren})
                            ' tt is the length of the wall centerline lying inside this beam's
                            ' rectangles, used as the plaster strip length on each face.
                            Dim tt As Double = TongKhoang(CacKhoangGiaoTrenTim(plOther, rects))
                            If tt > 1.0 Then
                                ' Left and right faces are checked separately; each plastered face
                                ' deducts tt × hTren, into the inner totals when Mode is "Trong"
                                ' and into the outer totals otherwise. Example: tt 200 and hTren
                                ' 500 with both faces plastered add 100,000 twice.
                                Dim sides As PlasterSide() = {br.PlasterLeft, br.PlasterRight}
                                For i As Integer = 0 To 1
                                    If Not sides(i).CoTrat() Then Continue For
                                    Dim dt As Double = tt * hTren
                                    If sides(i).Mode = "Trong" Then
                                        info.TruTratTrongMm2 += dt
                                        info.TruTratTrongTerms.Add(New Double() {tt, hTren})
                                    Else
                                        info.TruTratNgoaiMm2 += dt
                                        info.TruTratNgoaiTerms.Add(New Double() {tt, hTren})
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Else
                ' ===== GIAO DẦM–CỘT =====
                Dim br2 As BlockReference = TryCast(tr.GetObject(objId, OpenMode.ForRead), BlockReference)
                ' A non-polyline entity is considered only when it is a block reference whose data
                ' type has TinhChat "COT".
                If br2 Is Nothing Then Continue For
                Dim dCot As CauKienData = DocData(tr, objId)
                If dCot Is Nothing Then Continue For
                Dim lk As LoaiCauKien = LoaiCauKienStore.FindBySymbol(dCot.Loai)
                If lk Is Nothing OrElse lk.TinhChat <> "COT" Then Continue For
                Dim ext2 As Extents3d
                ' Reading GeometricExtents can throw; such an entity is skipped rather than ending
                ' the scan.
                Try
                    ext2 = br2.GeometricExtents
                Catch
                    Continue For
                End Try
                Dim extD As Extents3d
                Try
                    extD = pl.GeometricExtents
                Catch
                    Continue For
                End Try
                ' The margin is half the beam width plus 1, because the beam body extends beyond
                ' the extents of its centerline.
                Dim eps1 As Double = d1 / 2.0 + 1.0
                If ext2.MinPoint.X > extD.MaxPoint.X + eps1 OrElse
                   ext2.MaxPoint.X < extD.MinPoint.X - eps1 OrElse
                   ext2.MinPoint.Y > extD.MaxPoint.Y + eps1 OrElse
                   ext2.MaxPoint.Y < extD.MinPoint.Y - eps1 Then Continue For
                ' HinhCotWorld returns outlines sorted by area, largest first, so index 0 is the
                ' outer boundary.
                Dim columns As List(Of List(Of Point2d)) = HinhCotWorld(tr, br2)
                If columns.Count = 0 Then Continue For
                Dim dientichGiao As Double = 0
                ' The first outline's overlap is added and the rest are subtracted as holes.
                ' Example: outer overlap 90,000 and hole overlap 10,000 give 80,000.
                For t As Integer = 0 To columns.Count - 1
                    Dim giao As Double = DienTichGiaoPoly(rects, columns(t))
                    If t = 0 Then dientichGiao += giao Else dientichGiao -= giao
                Next
                If dientichGiao < 1.0 Then Continue For
                ' Column top elevation, from its base elevation plus its height.
                Dim tDatCot As Double = dCot.CaoDo + dCot.Cao
                If tDatCot >= zSan - 10 Then info.VatDoDayMm2 += dientichGiao
                ' Height of column inside the beam concrete, from the beam bottom up to the lower
                ' of the column top and zSan + zBt.
                Dim tTren As Double = Math.Min(tDatCot, zSan + zBt) - zSan
                If tTren > 10 Then
                    info.VatDoBtMm3 += dientichGiao * tTren
                    ' Thành dầm bị cột che: chiều dài thành nằm trong cột × cao thành
                    Dim tThan As Double = Math.Min(Math.Min(tDatCot, TD) - zSan, zThanh)
                    If tThan > 10 Then
                        info.VatDoThanhMm2 += DoanThanhBiChe(pl, d1, columns(0)) * tThan
                    End If
                End If
            End If
        Next
        Return info
    End Function

    ''' <summary>
    ''' True when the plan extents of a and b, each grown by mo, overlap; Z is ignored, and failure
    ''' to read extents gives False.
    ''' </summary>
    Private Function BboxGan(ByVal a As Curve, ByVal b As Curve, ByVal mo As Double) As Boolean
        Try
            Dim ea As Extents3d = a.GeometricExtents
            Dim eb As Extents3d = b.GeometricExtents
            Return Not (ea.MinPoint.X > eb.MaxPoint.X + mo OrElse
                        ea.MaxPoint.X < eb.MinPoint.X - mo OrElse
                        ea.MinPoint.Y > eb.MaxPoint.Y + mo OrElse
                        ea.MaxPoint.Y < eb.MinPoint.Y - mo)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Total length of the intervals, with reversed ones counted as zero. Example: {100,300} and
    ''' {500,450} give 200.
    ''' </summary>
    Private Function TongKhoang(ByVal khoang As List(Of Double())) As Double
        Dim sum As Double = 0
        For Each k As Double() In khoang
            sum += Math.Max(0.0, k(1) - k(0))
        Next
        Return sum
    End Function

    ' Chiều dài thành dầm (hai mép cách tim w1/2) nằm trong đa giác biên.
    ' Lấy mẫu theo từng đoạn nhỏ, mỗi đoạn kiểm 2 mép.
    Private Function DoanThanhBiChe(ByVal pl As Polyline, ByVal w1 As Double,
                                    ByVal bien As List(Of Point2d)) As Double
        Dim maxDoanThang As Double = 100.0 ' Độ dài 1 đoạn lấy mẫu (mm)
        ' The centerline is split into steps of 100, the last one shorter. Example: length 250
        ' gives 3 steps, 0–100, 100–200 and 200–250.
        Dim dem As Integer = Math.Max(1, CInt(Math.Ceiling(pl.Length / maxDoanThang)))
        Dim cheDai As Double = 0
        For i As Integer = 0 To dem - 1
            Dim a As Double = i * maxDoanThang
            Dim b As Double = Math.Min(pl.Length, (i + 1) * maxDoanThang)
            Dim dDai As Double = b - a
            If dDai <= 0.01 Then Continue For
            Try
                ' The midpoint is held 0.01 before the end so the distance stays inside the
                ' curve's range.
                Dim tmid As Double = Math.Min(pl.Length - 0.01, (a + b) / 2.0)
                Dim m As Point3d = pl.GetPointAtDist(tmid)
                Dim dt As Vector3d = pl.GetFirstDerivative(pl.GetParameterAtDistance(tmid))
                Dim nv As Vector3d = dt.GetNormal()
                ' Rotating the unit tangent by 90° gives the side normal; points at ±w1/2 along it
                ' sit on the two side edges.
                Dim pv As Vector3d = New Vector3d(-nv.Y, nv.X, 0)
                Dim hP As New Point2d(m.X + pv.X * w1 / 2.0, m.Y + pv.Y * w1 / 2.0)
                Dim hM As New Point2d(m.X - pv.X * w1 / 2.0, m.Y - pv.Y * w1 / 2.0)
                ' Each edge point inside the outline adds the whole step length, so a step whose
                ' two sides are both covered counts twice, once per face.
                If PointInPoly(hP, bien) Then cheDai += dDai
                If PointInPoly(hM, bien) Then cheDai += dDai
            Catch
            End Try
        Next
        Return cheDai
    End Function

    ''' <summary>
    ''' Sums, over each rectangle of rectsB, its overlap area with the rectangles of rectsA.
    ''' </summary>
    Private Function DienTichGiaoRects(ByVal rectsA As List(Of Point3d()),
                                       ByVal rectsB As List(Of Point3d())) As Double
        Dim total As Double = 0
        For Each r As Point3d() In rectsB
            Dim poly As New List(Of Point2d)
            For i As Integer = 0 To 3
                poly.Add(New Point2d(r(i).X, r(i).Y))
            Next
            total += DienTichGiaoPoly(rectsA, poly)
        Next
        Return total
    End Function

    ''' <summary>
    ''' Sums the area of poly clipped by each rectangle; the clipper keeps what lies left of each
    ''' edge, so clockwise rectangles are reversed first to make them counterclockwise.
    ''' </summary>
    Private Function DienTichGiaoPoly(ByVal rects As List(Of Point3d()),
                                      ByVal poly As List(Of Point2d)) As Double
        Dim total As Double = 0
        For Each r As Point3d() In rects
            Dim rect As New List(Of Point2d)
            For i As Integer = 0 To 3
                rect.Add(New Point2d(r(i).X, r(i).Y))
            Next
            If DienTichCoDau(rect) < 0 Then rect.Reverse()
            Dim ph As List(Of Point2d) = ClipPoly(poly, rect)
            ' Fewer than three points means no area; Abs accepts either orientation of the clipped
            ' result.
            If ph.Count >= 3 Then total += Math.Abs(DienTichCoDau(ph))
        Next
        Return total
    End Function

    ''' <summary>
    ''' Sutherland–Hodgman clipping: for each clip edge, a subject vertex on or left of the edge is
    ''' kept, and a crossing point is added wherever a subject edge crosses. The clip polygon must
    ''' be convex and counterclockwise; an emptied result stops the loop early.
    ''' </summary>
    Private Function ClipPoly(ByVal subject As List(Of Point2d), ByVal clip As List(Of Point2d)) As List(Of Point2d)
        Dim result As New List(Of Point2d)(subject)
        For i As Integer = 0 To clip.Count - 1
            If result.Count = 0 Then Exit For
            Dim pA As Point2d = clip(i)
            Dim pB As Point2d = clip((i + 1) Mod clip.Count)
            ' The current result is copied before clearing because each clip edge consumes the
            ' output of the previous one.
            Dim input As New List(Of Point2d)(result)
            result.Clear()
            For j As Integer = 0 To input.Count - 1
                Dim pC As Point2d = input(j)
                Dim pD As Point2d = input((j + 1) Mod input.Count)
                Dim cC As Double = BenTrai(pA, pB, pC)
                Dim cD As Double = BenTrai(pA, pB, pD)
                If cC >= 0 Then
                    result.Add(pC)
                    If cD < 0 Then result.Add(GiaoDoan(pA, pB, pC, pD))
                ElseIf cD >= 0 Then
                    result.Add(GiaoDoan(pA, pB, pC, pD))
                End If
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Twice the signed area of triangle a, b, p: positive when p is left of a→b and zero on the
    ''' line. Example: a(0,0), b(1,0), p(0,1) give 1.
    ''' </summary>
    Private Function BenTrai(ByVal a As Point2d, ByVal b As Point2d, ByVal p As Point2d) As Double
        Return (b.X - a.X) * (p.Y - a.Y) - (b.Y - a.Y) * (p.X - a.X)
    End Function

    ''' <summary>
    ''' Intersection of the infinite lines through a–b and p–q by Cramer's rule; near-parallel
    ''' lines, with a determinant below 1e-7, return p.
    ''' </summary>
    Private Function GiaoDoan(ByVal a As Point2d, ByVal b As Point2d, ByVal p As Point2d, ByVal q As Point2d) As Point2d
        Dim y1 As Double = b.Y - a.Y
        Dim x1 As Double = a.X - b.X
        Dim p1 As Double = y1 * a.X + x1 * a.Y
        Dim y2 As Double = q.Y - p.Y
        Dim x2 As Double = p.X - q.X
        Dim p2 As Double = y2 * p.X + x2 * p.Y
        Dim D As Double = y1 * x2 - y2 * x1
        If Math.Abs(D) < 0.0000001 Then Return p
        Return New Point2d((x2 * p1 - x1 * p2) / D, (y1 * p2 - y2 * p1) / D)
    End Function

    ''' <summary>
    ''' Shoelace formula, positive for counterclockwise order and 0 for an empty list. Example:
    ''' (0,0),(2,0),(2,1),(0,1) give (0 + 2 + 2 + 0) / 2 = 2.
    ''' </summary>
    Friend Function DienTichCoDau(ByVal pts As List(Of Point2d)) As Double
        Dim s As Double = 0
        For i As Integer = 0 To pts.Count - 1
            Dim p As Point2d = pts(i)
            Dim q As Point2d = pts((i + 1) Mod pts.Count)
            s += p.X * q.Y - q.X * p.Y
        Next
        Return s / 2.0
    End Function

    ''' <summary>
    ''' Even-odd ray casting toward +X, toggling on each edge that crosses the horizontal through p.
    ''' The first test ensures the two Y values differ, and AndAlso skips the division otherwise.
    ''' </summary>
    Friend Function PointInPoly(ByVal p As Point2d, ByVal poly As List(Of Point2d)) As Boolean
        Dim inside As Boolean = False
        Dim j As Integer = poly.Count - 1
        For i As Integer = 0 To poly.Count - 1
            If ((poly(i).Y > p.Y) <> (poly(j).Y > p.Y)) AndAlso
               (p.X < (poly(j).X - poly(i).X) * (p.Y - poly(i).Y) / (poly(j).Y - poly(i).Y) + poly(i).X) Then
                inside = Not inside
            End If
            j = i
        Next
        Return inside
    End Function

    '  VẼ VỎ DẦM
    Public Sub VeLaiVoDamVaLanCan(ByVal db As Database, ByVal tr As Transaction,
                                  ByVal timId As ObjectId, ByVal d As CauKienData)
        ' Redraws this beam's outline, then each related beam's, because a neighbour's trimming
        ' and end extension depend on this beam's body.
        VeVoDam(db, tr, timId, d)
        Dim plMe As Polyline = TryCast(tr.GetObject(timId, OpenMode.ForRead), Polyline)
        If plMe Is Nothing OrElse d.Day <= 0 Then Return
        For Each op As Object() In DamLanCan(db, tr, timId, plMe, d.Day)
            VeVoDam(db, tr, CType(op(0), ObjectId), CType(op(1), CauKienData))
        Next
    End Sub

    ''' <summary>
    ''' Lists every other model-space beam with positive width that CoQuanHeGiao relates to this
    ''' one, as pairs of ObjectId and its data.
    ''' </summary>
    Public Function DamLanCan(ByVal db As Database, ByVal tr As Transaction,
                              ByVal timId As ObjectId, ByVal pl As Polyline,
                              ByVal w1 As Double) As List(Of Object())
        Dim tranh As New List(Of Object())
        Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim ms As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
        For Each objId As ObjectId In ms
            If objId = timId Then Continue For
            Dim pl2 As Polyline = TryCast(tr.GetObject(objId, OpenMode.ForRead), Polyline)
            If pl2 Is Nothing Then Continue For
            Dim d2 As CauKienData = DocData(tr, objId)
            If d2 Is Nothing OrElse Not LaDamDM(d2) OrElse d2.Day <= 0 Then Continue For
            If CoQuanHeGiao(pl, w1, pl2, d2.Day) Then tranh.Add(New Object() {objId, d2})
        Next
        Return tranh
    End Function

    Public Sub VeVoDam(ByVal db As Database, ByVal tr As Transaction,
                       ByVal timId As ObjectId, ByVal d As CauKienData)
        ' Edges from an earlier run are erased first, so repeated calls do not stack duplicates.
        XoaVoDam(db, tr, timId)
        Dim pl As Polyline = TryCast(tr.GetObject(timId, OpenMode.ForRead), Polyline)
        If pl Is Nothing OrElse d.Day <= 0 OrElse pl.Length < 1.0 Then Return
        Dim w1 As Double = d.Day
        Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim mspace As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
        ' Bodies of related beams: the side edges are cut where they enter these, and free ends
        ' are capped only where no body is met.
        Dim myRects As New List(Of Point3d())
        For Each o As Object() In DamLanCan(db, tr, timId, pl, w1)
            Dim dOp As Polyline = TryCast(tr.GetObject(CType(o(0), ObjectId), OpenMode.ForRead), Polyline)
            Dim daOp As CauKienData = CType(o(1), CauKienData)
            If dOp IsNot Nothing Then myRects.AddRange(CacRectThan(dOp, daOp.Day))
        Next

        Dim tenLayer As String = pl.Layer
        Dim hTim As String = pl.Handle.ToString()
        ' Working on a clone leaves the stored centerline unchanged; the clone is disposed after
        ' offsetting.
        Dim myPl As Polyline = CType(pl.Clone(), Polyline)
        If Not pl.Closed AndAlso myRects.Count > 0 AndAlso myPl.NumberOfVertices >= 2 Then
            Try
                ' An end resting on a neighbour's body is pushed along its outward tangent by the
                ' distance from KeoDaiToiMepXa, so the offset edges reach through the neighbour
                ' before trimming. If the end segment is an arc, a vertex is added instead of
                ' moving the end point, which keeps the arc.
                If GanThan(pl.StartPoint, myRects, 1.0) Then
                    Dim out As Vector3d = -pl.GetFirstDerivative(pl.StartParam)
                    If out.Length > 0.0001 Then
                        Dim ex As Double = KeoDaiToiMepXa(pl.StartPoint, out.GetNormal(), myRects)
                        If ex > 0.1 Then
                            Dim ne As Point3d = myPl.GetPoint3dAt(0) + out.GetNormal() * ex
                            If Math.Abs(myPl.GetBulgeAt(0)) > 0.0001 Then
                                myPl.AddVertexAt(0, New Point2d(ne.X, ne.Y), 0, 0, 0)
                            Else
                                myPl.SetPointAt(0, New Point2d(ne.X, ne.Y))
                            End If
                        End If
                    End If
                End If
                ' The vertex count is read after the start step, because inserting a start vertex
                ' shifts the end index.
                Dim nn As Integer = myPl.NumberOfVertices
                If GanThan(pl.EndPoint, myRects, 1.0) Then
                    Dim out As Vector3d = pl.GetFirstDerivative(pl.EndParam)
                    If out.Length > 0.0001 Then
                        Dim ex As Double = KeoDaiToiMepXa(pl.EndPoint, out.GetNormal(), myRects)
                        If ex > 0.1 Then
                            Dim ne As Point3d = myPl.GetPoint3dAt(nn - 1) + out.GetNormal() * ex
                            ' nn - 2 is the bulge index of the last segment of an open polyline.
                            If Math.Abs(myPl.GetBulgeAt(nn - 2)) > 0.0001 Then
                                myPl.AddVertexAt(nn, New Point2d(ne.X, ne.Y), 0, 0, 0)
                            Else
                                myPl.SetPointAt(nn - 1, New Point2d(ne.X, ne.Y))
                            End If
                        End If
                    End If
                End If
            Catch
            End Try
        End If

        ' Offsets of +w1/2 and −w1/2 give the two side edges.
        Dim offsets As Double() = {w1 / 2.0, -w1 / 2.0}
        For Each ofs As Double In offsets
            Dim curves As DBObjectCollection = Nothing
            Try
                curves = myPl.GetOffsetCurves(ofs)
            Catch
                Continue For
            End Try
            For Each dbObj As Object In curves
                Dim plKq As Polyline = TryCast(dbObj, Polyline)
                ' Offset results that are not polylines are disposed and dropped.
                If plKq Is Nothing Then
                    Dim cKhac As Curve = TryCast(dbObj, Curve)
                    If cKhac IsNot Nothing Then cKhac.Dispose()
                    Continue For
                End If
                If myRects.Count > 0 Then
                    ' With neighbours present, CatNgoaiThan supplies the pieces of the edge that
                    ' are kept.
                    For Each dv As Curve In CatNgoaiThan(plKq, myRects)
                        GanTheMep(db, tr, mspace, dv, tenLayer, hTim)
                    Next
                Else
                    GanTheMep(db, tr, mspace, plKq, tenLayer, hTim)
                End If
            Next
        Next
        myPl.Dispose()

        ' Free ends get a cross line of length w1, with the tangent taken 0.01 inside the end;
        ' ends resting on a neighbour stay open. Example: width 200, start (0,0), heading +X gives
        ' a cap from (0,100) to (0,−100).
        If Not pl.Closed Then
            For Each dauIdx As Integer In {0, 1}
                Dim t As Double = If(dauIdx = 0, 0.01, pl.Length - 0.01)
                Dim dauMut As Point3d = If(dauIdx = 0, pl.StartPoint, pl.EndPoint)
                If myRects.Count > 0 AndAlso GanThan(dauMut, myRects, 1.0) Then Continue For
                Try
                    Dim huong As Vector3d = pl.GetFirstDerivative(pl.GetParameterAtDistance(t)).GetNormal()
                    Dim ph As New Vector3d(-huong.Y, huong.X, 0)
                    Dim nap As New Line(dauMut + ph * (w1 / 2.0), dauMut - ph * (w1 / 2.0))
                    GanTheMep(db, tr, mspace, nap, tenLayer, hTim)
                Catch
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Erases entities whose xdata tag names this centerline's handle and that ConGanCha places
    ''' near it; an id whose handle cannot be read leaves everything in place.
    ''' </summary>
    Public Sub XoaVoDam(ByVal db As Database, ByVal tr As Transaction, ByVal timId As ObjectId)
        Dim hT As String
        Try
            hT = timId.Handle.ToString()
        Catch
            Return
        End Try

        Dim phaThai As String = "CKMEP|" & hT
        Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim ms As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
        ' Matches are collected first and erased afterwards, so model space is not changed while
        ' it is being enumerated; a failed erase is ignored.
        Dim xoa As New List(Of ObjectId)
        For Each objId As ObjectId In ms
            If String.Equals(MepChaHandle(tr, objId), hT, StringComparison.OrdinalIgnoreCase) AndAlso
               ConGanCha(tr, objId, timId) Then
                xoa.Add(objId)
            End If
        Next
        For Each objId As ObjectId In xoa
            Try
                CType(tr.GetObject(objId, OpenMode.ForWrite), Entity).Erase()
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Returns the text after "CKMEP|" in the first matching string (code 1000) of the entity's
    ''' APP_CK xdata, or "" when there is none or reading fails. Example: "CKMEP|2A3F" gives "2A3F".
    ''' </summary>
    Public Function MepChaHandle(ByVal tr As Transaction, ByVal id As ObjectId) As String
        Try
            Dim e As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If e Is Nothing Then Return ""
            Dim rb As ResultBuffer = e.GetXDataForApplication(APP_CK)
            If rb Is Nothing Then Return ""
            For Each tv As TypedValue In rb.AsArray()
                If tv.TypeCode = 1000 Then
                    Dim ch As String = CStr(tv.Value)
                    If ch.StartsWith("CKMEP|") Then Return ch.Substring(MEP_TAG.Length + 1).Trim()
                End If
            Next
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Parses handleHex as base 16 and looks it up without creating an id; any exception yields
    ''' ObjectId.Null. Example: "2A3F" is handle 10815.
    ''' </summary>
    Public Function IdTuHandle(ByVal db As Database, ByVal handleHex As String) As ObjectId
        Try
            Dim h As New Handle(Convert.ToInt64(handleHex, 16))
            Return db.GetObjectId(False, h, 0)
        Catch
            Return ObjectId.Null
        End Try
    End Function

    ''' <summary>
    ''' Treats a child as belonging to the parent when the centre of the child's extents lies within
    ''' 5000 plus the parent's width of the parent curve, or of the parent's extents box when the
    ''' parent is not a curve. Missing entities or any exception return True, leaving the tag match
    ''' alone to decide.
    ''' </summary>
    Public Function ConGanCha(ByVal tr As Transaction, ByVal idCon As ObjectId, ByVal idCha As ObjectId) As Boolean
        Try
            Dim cCon As Entity = TryCast(tr.GetObject(idCon, OpenMode.ForRead), Entity)
            Dim cCha As Entity = TryCast(tr.GetObject(idCha, OpenMode.ForRead), Entity)
            If cCon Is Nothing OrElse cCha Is Nothing Then Return True
            Dim e As Extents3d = cCon.GeometricExtents
            Dim mid As Point3d = New Point3d((e.MinPoint.X + e.MaxPoint.X) / 2,
                                             (e.MinPoint.Y + e.MaxPoint.Y) / 2, 0)
            ' Example: a parent 200 wide gives a threshold of 5200.
            Dim nguong As Double = 5000
            Dim dCha As CauKienData = DocData(tr, idCha)
            If dCha IsNot Nothing AndAlso dCha.Day > 0 Then nguong += dCha.Day
            Dim chaCv As Curve = TryCast(cCha, Curve)
            If chaCv IsNot Nothing Then
                Return chaCv.GetClosestPointTo(mid, False).DistanceTo(mid) <= nguong
            End If
            Dim extC As Extents3d = cCha.GeometricExtents
            ' Distance outside the box along each axis, zero when inside. Example: box X 0–1000
            ' and mid.X 1300 give gx 300.
            Dim gx As Double = Math.Max(0, Math.Max(extC.MinPoint.X - mid.X, mid.X - extC.MaxPoint.X))
            Dim gy As Double = Math.Max(0, Math.Max(extC.MinPoint.Y - mid.Y, mid.Y - extC.MaxPoint.Y))
            Return Math.Sqrt(gx * gx + gy * gy) <= nguong
        Catch
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Puts a new edge on the centerline's layer with Continuous linetype and zero width, then adds
    ''' it to model space and the transaction and writes the tag that MepChaHandle reads. Each
    ''' property is set in its own Try, so one failure does not stop the rest.
    ''' </summary>
    Private Sub GanTheMep(ByVal db As Database, ByVal tr As Transaction,
                          ByVal ms As BlockTableRecord, ByVal ent As Entity,
                          ByVal tenLayer As String, ByVal hTim As String)
        Try
            ent.Layer = tenLayer
        Catch
        End Try
        Try
            ent.Linetype = "Continuous"
        Catch
        End Try
        Dim pl As Polyline = TryCast(ent, Polyline)
        If pl IsNot Nothing Then
            Try
                pl.ConstantWidth = 0.0
            Catch
            End Try
        End If
        ms.AppendEntity(ent)
        tr.AddNewlyCreatedDBObject(ent, True)
        ' The application name must be registered in the drawing before xdata under it can be set.
        EnsureRegAppCK(db, tr)
        ent.XData = New ResultBuffer(
            New TypedValue(1001, APP_CK),
            New TypedValue(1000, "CKMEP|" & hTim))
    End Sub

    ''' <summary>
    ''' Largest distance reported by TiaCatRect from p along huong over all rectangles; 0 when none
    ''' is hit, which VeVoDam treats as no extension.
    ''' </summary>
    Private Function KeoDaiToiMepXa(ByVal p As Point3d, ByVal huong As Vector3d,
                                    ByVal rects As List(Of Point3d())) As Double
        Dim xa As Double = 0.0
        For Each r As Point3d() In rects
            Dim tDo As Double, hm As Double
            If TiaCatRect(p, huong, r, tDo, hm, -0.5) Then
                If hm > xa Then xa = hm
            End If
        Next
        Return xa
    End Function

    ''' <summary>
    ''' Merges intervals after sorting them by start, joining gaps of 0.5 or less. Example:
    ''' {300,400},{0,100},{100.3,200} give {0,200},{300,400}. The input list is copied, so its order
    ''' is left as it was.
    ''' </summary>
    Private Function HopKhoang(ByVal khoang As List(Of Double())) As List(Of Double())
        Dim ketQua As New List(Of Double())
        If khoang Is Nothing OrElse khoang.Count = 0 Then Return ketQua
        Dim ds As New List(Of Double())(khoang)
        ds.Sort(Function(a, b) a(0).CompareTo(b(0)))
        Dim curA As Double = ds(0)(0)
        Dim curB As Double = ds(0)(1)
        For i As Integer = 1 To ds.Count - 1
            If ds(i)(0) <= curB + 0.5 Then
                curB = Math.Max(curB, ds(i)(1))
            Else
                ketQua.Add(New Double() {curA, curB})
                curA = ds(i)(0)
                curB = ds(i)(1)
            End If
        Next
        ketQua.Add(New Double() {curA, curB})
        Return ketQua
    End Function

    ''' <summary>
    ''' Returns the parts of cv outside khoangBo, which must be sorted by start, as new polylines
    ''' through the original vertices within each kept range. Example: length 1000 with {200,300}
    ''' removed keeps 0–200 and 300–1000. A null or empty khoangBo returns one clone.
    ''' </summary>
    Private Function CatTheoKhoang(ByVal cv As Polyline,
                                   ByVal khoangBo As List(Of Double())) As List(Of Polyline)
        Dim ketQua As New List(Of Polyline)
        Dim L As Double = cv.Length
        If khoangBo Is Nothing OrElse khoangBo.Count = 0 Then
            ketQua.Add(CType(cv.Clone(), Polyline))
            Return ketQua
        End If
        Dim giu As New List(Of Double())
        Dim cur As Double = 0.0
        For Each k As Double() In khoangBo
            Dim a As Double = Math.Max(0.0, k(0))
            Dim b As Double = Math.Min(L, k(1))
            ' Gaps of 1 or less are not kept.
            If a - cur > 1.0 Then giu.Add(New Double() {cur, a})
            cur = Math.Max(cur, b)
        Next
        If L - cur > 1.0 Then giu.Add(New Double() {cur, L})
        Dim dinh As New List(Of Double)
        For i As Integer = 0 To cv.NumberOfVertices - 1
            ' Vertices whose distance cannot be found are skipped.
            Try : dinh.Add(cv.GetDistAtPoint(cv.GetPoint3dAt(i))) : Catch : End Try
        Next
        dinh.Sort()
        For Each g As Double() In giu
            Try
                Dim pk As New Polyline()
                Dim mi As Integer = 0
                Dim pS As Point3d = cv.GetPointAtDist(g(0))
                pk.AddVertexAt(mi, New Point2d(pS.X, pS.Y), 0, 0, 0) : mi += 1
                For Each dinhD As Double In dinh
                    ' Vertices within 0.5 of a cut are dropped, since the cut point itself is
                    ' added.
                    If dinhD > g(0) + 0.5 AndAlso dinhD < g(1) - 0.5 Then
                        Dim pd As Point3d = cv.GetPointAtDist(dinhD)
                        pk.AddVertexAt(mi, New Point2d(pd.X, pd.Y), 0, 0, 0) : mi += 1
                    End If
                Next
                Dim pE As Point3d = cv.GetPointAtDist(Math.Min(L, g(1)))
                pk.AddVertexAt(mi, New Point2d(pE.X, pE.Y), 0, 0, 0)
                ketQua.Add(pk)
            Catch
            End Try
        Next
        Return ketQua
    End Function

    ''' <summary>
    ''' Gathers each closed polyline of the block definition in world coordinates with its area, and
    ''' returns the outlines sorted largest first.
    ''' </summary>
    Friend Function HinhCotWorld(ByVal tr As Transaction,
                                 ByVal br As BlockReference) As List(Of List(Of Point2d))
        Dim daCo As New List(Of KeyValuePair(Of Double, List(Of Point2d)))()
        Try
            Dim btr As BlockTableRecord =
                CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            For Each oid As ObjectId In btr
                Dim pl As Polyline = TryCast(tr.GetObject(oid, OpenMode.ForRead), Polyline)
                If pl Is Nothing OrElse Not pl.Closed Then Continue For
                Dim pw As Polyline = CType(pl.Clone(), Polyline)
                ' The clone is transformed, so the block definition itself is not modified.
                pw.TransformBy(br.BlockTransform)
                Dim pts As New List(Of Point2d)
                Dim cung As Boolean = False
                For i As Integer = 0 To pw.NumberOfVertices - 1
                    If Math.Abs(pw.GetBulgeAt(i)) > 0.000001 Then cung = True : Exit For
                Next
                ' Outlines with arcs are sampled evenly, at least 24 points or one per 50 of
                ' perimeter. Example: a circle of diameter 400 has a perimeter of about 1256.6,
                ' giving 26 points.
                If cung Then
                    Dim chu As Double = pw.Length
                    Dim dem As Integer = Math.Max(24, CInt(Math.Ceiling(chu / 50)))
                    For t As Integer = 0 To dem - 1
                        Dim m As Point3d = pw.GetPointAtDist(chu * t / dem)
                        pts.Add(New Point2d(m.X, m.Y))
                    Next
                Else
                    For i As Integer = 0 To pw.NumberOfVertices - 1
                        pts.Add(pw.GetPoint2dAt(i))
                    Next
                End If
                Dim dt As Double = Math.Abs(DienTichCoDau(pts))
                pw.Dispose()
                ' Loops with area 1 or less are dropped.
                If dt > 1.0 Then
                    daCo.Add(New KeyValuePair(Of Double, List(Of Point2d))(dt, pts))
                End If
            Next
        Catch
        End Try
        ' After an exception, the loops collected so far are still sorted and returned.
        daCo.Sort(Function(x, y) y.Key.CompareTo(x.Key))
        Dim ketQua As New List(Of List(Of Point2d))
        For Each kv As KeyValuePair(Of Double, List(Of Point2d)) In daCo
            ketQua.Add(kv.Value)
        Next
        Return ketQua
    End Function

End Module
End Namespace
