' Turns a wall centerline polyline into drawing geometry: it cuts the line into the pieces left
' between opening gaps, and draws jamb lines, U-shaped plaster returns, door-swing and window
' symbols, hidden lines across openings, and end caps. HuongTai is the shared step behind every
' drawing routine: it turns a distance along the centerline into a point, a unit tangent and a
' left normal. Each routine then offsets from that point by half the wall width, plus the plaster
' thickness on a side that has plaster. Every drawn entity goes into the given block record inside
' the caller's transaction, and then gets marker XData that links it to parentHandle.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Shop_KetCau

Namespace Shop_Tuong
Partial Public Module WallEngine

    ' ============================================================
    ' CAT THEO KHOANG LO
    ' ============================================================

    Private Function CatTheoKhoang(src As Polyline, gaps As List(Of Double())) _
        As List(Of Polyline)
        ' Returns the kept pieces as new polylines not added to any database, in order along the
        ' wall, except that a rejoined wrap-around piece moves to the end. Example: total 10 and
        ' gaps [2,3], [2.5,4], [7,8] merge into [2,4] and [7,8], which keeps [0,2], [4,7] and
        ' [8,10].
        Dim ketQua As New List(Of Polyline)
        Dim total = src.Length

        ' -- Lam sach + gop cac khoang CHONG CHEO (tranh vong lap vo han khi 2 lo chong nhau)
        Dim doans As New List(Of Double())
        If gaps IsNot Nothing Then
            For Each g In gaps
                ' Gaps are clamped to [0, total], so a gap that runs past either end only trims up
                ' to that end.
                Dim a = Math.Max(0.0, Math.Min(g(0), total))
                Dim b = Math.Max(0.0, Math.Min(g(1), total))
                If b - a > BULGE_EPS Then doans.Add(New Double() {a, b})
            Next
        End If

        ' With no usable gap, the caller still gets a single clone of the whole line, so it can
        ' dispose of the results the same way in every case.
        If doans.Count = 0 Then
            ketQua.Add(DirectCast(src.Clone(), Polyline))
            Return ketQua
        End If

        ' Sorting by start distance is required by the single-pass merge below, which only
        ' compares against the last merged gap.
        doans.Sort(Function(x, y) x(0).CompareTo(y(0)))

        ' Gop khoang chong cheo / chi cach nhau < 0.01m
        Dim gopDoans As New List(Of Double())
        For Each d In doans
            ' The end of the last merged array is changed in place. Those arrays are fresh copies,
            ' so the entries in doans are not touched.
            If gopDoans.Count > 0 AndAlso d(0) <= gopDoans(gopDoans.Count - 1)(1) + 0.01 Then
                If d(1) > gopDoans(gopDoans.Count - 1)(1) Then _
                    gopDoans(gopDoans.Count - 1)(1) = d(1)
            Else
                gopDoans.Add(New Double() {d(0), d(1)})
            End If
        Next

        ' -- Doan can giu = vung KHONG trung lo
        Dim conGiu As New List(Of Double())
        Dim cur As Double = 0.0
        For Each lo In gopDoans
            ' Stretches of wall 0.5 or shorter between gaps are dropped rather than drawn as
            ' slivers; cur only moves forward.
            If lo(0) - cur > 0.5 Then conGiu.Add(New Double() {cur, lo(0)})
            cur = Math.Max(cur, lo(1))
        Next
        If total - cur > 0.5 Then conGiu.Add(New Double() {cur, total})

        For Each dg In conGiu
            ' A piece that TrichDoan cannot extract returns Nothing and is silently skipped.
            Dim pl = TrichDoan(src, dg(0), dg(1), total)
            If pl IsNot Nothing Then ketQua.Add(pl)
        Next

        ' -- fix wrap-around: tuong kin (closed line) bi cat o mep vao/cuoi ke
        '   Neu doan dau va doan cuoi deu cham MOI 2 dau tuong (do=~0 va do=~total)
        '   va chung noi lien nhau o khop (< 0.01m) => cat nham. Ket thanh 1 Polyline.
        If src.Closed AndAlso ketQua.Count >= 2 AndAlso
           conGiu(0)(0) <= 0.01 AndAlso conGiu(conGiu.Count - 1)(1) >= total - 0.01 Then
            ' The end piece runs up to the wall's start point and the first piece leaves from it,
            ' so the end piece comes first and the first piece continues it.
            Dim plCuoi = ketQua(ketQua.Count - 1)
            Dim plDau = ketQua(0)
            Try
                Dim dauNoi = plCuoi.EndPoint
                Dim dauKet = plDau.StartPoint
                If dauNoi.DistanceTo(dauKet) < 0.02 Then
                    Dim plGhep As New Polyline()
                    Dim idx As Integer = 0
                    ' Copy vertices cua plCuoi, roi them plDau (tu index 1)
                    For i = 0 To plCuoi.NumberOfVertices - 1
                        ' The last vertex of plCuoi is the same point as the first vertex of
                        ' plDau, so it takes plDau's first bulge in order to keep the arc that
                        ' leaves the seam.
                        Dim bulge = If(i < plCuoi.NumberOfVertices - 1, plCuoi.GetBulgeAt(i), plDau.GetBulgeAt(0))
                        plGhep.AddVertexAt(idx, plCuoi.GetPoint2dAt(i), bulge, 0, 0)
                        idx += 1
                    Next
                    For i = 1 To plDau.NumberOfVertices - 1
                        ' The final vertex of an open polyline has no following segment, so its
                        ' bulge is 0.
                        Dim bulge = If(i < plDau.NumberOfVertices - 1, plDau.GetBulgeAt(i), 0.0)
                        plGhep.AddVertexAt(idx, plDau.GetPoint2dAt(i), bulge, 0, 0)
                        idx += 1
                    Next
                    ' Thay the plCuoi + plDau bang plGhep
                    ketQua.RemoveAt(ketQua.Count - 1)
                    ' The last item is removed before index 0, so that removing index 0 does not
                    ' shift the position of the last item.
                    ketQua.RemoveAt(0)
                    ketQua.Add(plGhep)
                    ' Any failure inside the join is swallowed, and the pieces already collected
                    ' are returned.
                    plCuoi.Dispose() : plDau.Dispose()
                End If
            Catch
            End Try
        End If

        ' The caller owns every returned polyline and must dispose of them or add them to a
        ' database.
        Return ketQua
    End Function

    ''' <summary>
    ''' Extracts the part of src between distances a and b by splitting at those points and keeping
    ''' the split piece that passes through the middle distance. It returns Nothing on any error, or
    ''' when no piece matches.
    ''' </summary>
    Private Function TrichDoan(src As Polyline, a As Double, b As Double, totalLen As Double) As Polyline
        Try
            ' A range within 0.01 of both ends is treated as the whole curve and needs no split.
            If a <= 0.01 AndAlso b >= totalLen - 0.01 Then
                Return DirectCast(src.Clone(), Polyline)
            End If

            Dim cells As New Point3dCollection()
            ' A closed wall is also split at its start point, so a range touching either end is cut off the loop.
            If src.Closed AndAlso (a <= 0.01 OrElse b >= totalLen - 0.01) Then cells.Add(src.StartPoint)
            ' A split point is added only for an end of the range that lies inside the curve. Ends
            ' within 0.01 of 0 or total are left off, because they coincide with the curve's own
            ' ends.
            If a > 0.01 Then cells.Add(src.GetPointAtDist(a))
            If b < totalLen - 0.01 Then cells.Add(src.GetPointAtDist(b))

            If cells.Count = 0 Then Return DirectCast(src.Clone(), Polyline)

            ' Example on a closed wall of length 10 with a=0 and b=3: the split points are the
            ' start point and the point at 3, giving pieces [0,3] and [3,10]. The midpoint at 1.5
            ' selects the first piece.
            Dim ketQua = src.GetSplitCurves(cells)
            Dim midPt = src.GetPointAtDist((a + b) / 2)
            Dim ketQuaPl As Polyline = Nothing
            For Each obj As DBObject In ketQua
                Dim pl = TryCast(obj, Polyline)
                If pl Is Nothing Then obj.Dispose() : Continue For
                ' Only the first piece within 0.01 of the midpoint is kept. Every other piece,
                ' including non-polylines, is disposed of here so nothing leaks.
                If ketQuaPl Is Nothing AndAlso pl.GetClosestPointTo(midPt, False).DistanceTo(midPt) < 0.01 Then
                    ketQuaPl = pl
                Else
                    pl.Dispose()
                End If
            Next
            Return ketQuaPl
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the distance along the centerline of the point nearest to p. A point off the line is
    ''' first projected onto it.
    ''' </summary>
    Private Function KhoangCachTrenTim(center As Polyline, p As Point3d) As Double
        Dim d = center.GetClosestPointTo(p, False)
        Return center.GetDistanceAtParameter(center.GetParameterAtPoint(d))
    End Function


    ''' <summary>
    ''' Returns +1 when a positive offset distance moves the curve to the left of its start tangent,
    ''' and -1 when it moves it to the right. This is found with a small trial offset of 1% of the
    ''' length, but at least 0.001; for example, a length of 50 gives 0.5.
    ''' </summary>
    Private Function DauOffsetTrai(center As Polyline) As Double
        Try
            Dim nho = Math.Max(center.Length / 100.0, 0.001)
            Dim tap = center.GetOffsetCurves(nho)
            Try
                For Each obj As DBObject In tap
                    Dim off = TryCast(obj, Curve)
                    If off Is Nothing Then Continue For
                    Dim dh = center.GetFirstDerivative(center.StartParam)
                    If dh.Length < BULGE_EPS Then Exit For
                    Dim dis = off.StartPoint - center.StartPoint
                    ' The Z of the tangent crossed with the start-point displacement is positive
                    ' when the offset lies to the left, viewed from +Z.
                    Dim cross = dh.CrossProduct(dis).Z
                    If Math.Abs(cross) < 1e-9 Then Exit For
                    Return If(cross > 0, 1.0, -1.0)
                Next
            Finally
                ' Trial offset curves are always disposed of, including on the early Return inside
                ' the loop.
                For Each obj As DBObject In tap
                    obj.Dispose()
                Next
            End Try
        Catch
        End Try
        ' A degenerate tangent, a zero cross product, no offset curve, or any exception all fall
        ' back to +1.
        Return 1.0
    End Function


    ''' <summary>
    ''' Fills p, dirV (unit tangent) and leftV (the tangent turned 90 degrees counterclockwise about
    ''' Z) for a distance along center. It returns False when the tangent has zero length or the
    ''' curve call throws, and callers then skip their drawing.
    ''' </summary>
    Private Function HuongTai(center As Polyline, dist As Double,
                               ByRef p As Point3d, ByRef dirV As Vector3d, ByRef leftV As Vector3d) As Boolean
        Try
            Dim L = center.Length
            ' Out-of-range distances are clamped, so asking for a distance past either end gives
            ' that end's point.
            dist = Math.Max(0.0, Math.Min(dist, L))

            p = center.GetPointAtDist(dist)
            ' The parameter comes from the closest point to p rather than from the distance
            ' directly. The derivative at that parameter gives the tangent.
            Dim param = center.GetParameterAtPoint(center.GetClosestPointTo(p, False))
            Dim d = center.GetFirstDerivative(param)

            If d.Length < BULGE_EPS Then Return False
            dirV = d.GetNormal()
            leftV = dirV.RotateBy(Math.PI / 2, Vector3d.ZAxis)
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Sub VeBoTuongDau(ms As BlockTableRecord, tr As Transaction, center As Polyline,
                              atStart As Boolean, width As Double,
                              layerId As ObjectId, appName As String,
                              parentHandle As String)
        ' The face line is drawn at distance 0 or at the full length, straight across the wall
        ' through the centerline point.
        Dim dist As Double = If(atStart, 0.0, center.Length)
        Dim p As Point3d, dir As Vector3d, left As Vector3d
        If Not HuongTai(center, dist, p, dir, left) Then Return

        ' Half the given width is used on each side of the centerline, so plaster is not included
        ' unless the caller passes a width that contains it.
        Dim m = width / 2.0

        ' Line bo mat (vuong goc cat trai-phai)
        Dim ln = New Line(p + left * m, p - left * m)
        ln.LayerId = layerId
        ms.AppendEntity(ln)
        tr.AddNewlyCreatedDBObject(ln, True)
        ln.XData = MakeMarkerXData(appName, MARK_FACE, parentHandle, "")
    End Sub

    ''' <summary>
    ''' Draws an open four-vertex polyline: up the left edge, across at depth t along outV, and back
    ''' to the right edge. eL and eR are distances from the centerline, so the U can be uneven when
    ''' only one side has plaster.
    ''' </summary>
    Private Sub VeBoTratU(ms As BlockTableRecord, tr As Transaction,
                           p As Point3d, outV As Vector3d, leftV As Vector3d,
                           eL As Double, eR As Double, t As Double,
                           layerId As ObjectId, appName As String, parentHandle As String)
        ' Order is left edge, left edge pushed out by t, right edge pushed out by t, right edge.
        ' The side facing p itself stays open.
        Dim pT As Point3d = p + leftV * eL
        Dim p2 As Point3d = pT + outV * t
        Dim p3 As Point3d = p - leftV * eR + outV * t
        Dim pB As Point3d = p - leftV * eR

        Dim plst = New Polyline()
        plst.AddVertexAt(0, New Point2d(pT.X, pT.Y), 0, 0, 0)
        plst.AddVertexAt(1, New Point2d(p2.X, p2.Y), 0, 0, 0)
        plst.AddVertexAt(2, New Point2d(p3.X, p3.Y), 0, 0, 0)
        plst.AddVertexAt(3, New Point2d(pB.X, pB.Y), 0, 0, 0)
        plst.LayerId = layerId
        ms.AppendEntity(plst)
        tr.AddNewlyCreatedDBObject(plst, True)
        plst.XData = MakeMarkerXData(appName, MARK_PLASTER, parentHandle, "")
    End Sub

    ''' <summary>
    ''' Widens the opening by tMa on both sides and clamps it to [0, L], then draws a jamb at each
    ''' widened end. Example: DistAlong 100, Width 90, tMa 15 put the jambs at 85 and 205.
    ''' </summary>
    Private Sub VeLoCua(ms As BlockTableRecord, tr As Transaction, center As Polyline,
                        op As WallOpening, data As WallData, tMa As Double,
                        doorLayerId As ObjectId, plasterLayerId As ObjectId,
                        st As WallSettings,
                        parentHandle As String)

        Dim L = center.Length
        Dim doT = Math.Max(0.0, op.DistAlong - tMa)
        Dim doP = Math.Min(L, op.DistAlong + op.Width + tMa)
        If doP - doT <= BULGE_EPS Then Return

        ' +1 at the start jamb and -1 at the end jamb point each plaster U toward the opening. In
        ' the example above, the U's cover 85 to 100 and 190 to 205.
        VeMepLo(ms, tr, center, doT, +1.0, data, tMa, doorLayerId, plasterLayerId, st.AppName, parentHandle)
        VeMepLo(ms, tr, center, doP, -1.0, data, tMa, doorLayerId, plasterLayerId, st.AppName, parentHandle)
    End Sub

    Private Sub VeKyHieuCanh(ms As BlockTableRecord, tr As Transaction, center As Polyline,
                              op As WallOpening, data As WallData,
                              doorLayerId As ObjectId, appName As String, parentHandle As String)

        ' The symbol code is compared trimmed and upper-cased. A missing code, an empty code or
        ' "OT" draws nothing.
        Dim ky = If(op.KyHieuCanh, "").Trim().ToUpperInvariant()
        If ky.Length = 0 OrElse ky = "OT" Then Return

        Dim L = center.Length
        Dim s = Math.Max(0.0, op.DistAlong)
        Dim e = Math.Min(L, op.DistAlong + op.Width)
        Dim doR = e - s
        If doR <= BULGE_EPS Then Return

        ' Cua so (CS): 2 duong doc theo truc tuong, lech 15 ve 2 ben.
        If ky = "CS" Then
            Dim pS As Point3d, ds As Vector3d, ls As Vector3d
            Dim pE As Point3d, de2 As Vector3d, le As Vector3d
            If Not HuongTai(center, s, pS, ds, ls) Then Return
            If Not HuongTai(center, e, pE, de2, le) Then Return
            ' The window lines are drawn 15 units either side of the centerline, not from the wall
            ' width.
            For Each nudge As Double In {15, -15}
                Dim lna = New Line(pS + ls * nudge, pE + le * nudge)
                lna.LayerId = doorLayerId
                ms.AppendEntity(lna)
                tr.AddNewlyCreatedDBObject(lna, True)
                lna.XData = MakeMarkerXData(appName, MARK_FACE, parentHandle, "")
            Next
            Return
        End If

        ' Cua quay / cua di: bat dau bang D
        If Not ky.StartsWith("D") OrElse ky.Length < 2 Then Return

        ' Cua quay phai (R): canh mo ben phai tren ban ve => y dao voi trai.
        Dim dir As Double = If(ky.Contains("R"), -1.0, +1.0)
        ' R selects the right side and sign -1; any other door code uses the left side and +1. The
        ' sign also decides which side's plaster thickness pushes the hinge out.
        Dim sideData As PlasterSide = If(dir > 0, data.PlasterLeft, data.PlasterRight)
        ' Mep tim = nua tuong + day tran ben do (0 neu khong cu trat).
        Dim mep = data.Width / 2.0 + If(sideData.CoTrat(), sideData.Thickness, 0.0)

        ' Cac moc trong khoang lo, chia theo cu phap ky hieu.
        Dim moc = New List(Of Double())
        ' Each entry is a hinge distance and a leaf-tip distance along the axis. Example: D2 with
        ' s=100 and e=180 gives leaves {100,140} and {180,140}, each 40 long.
        Select Case ky.Chars(1)
            Case "2"c
                Dim mid As Double = (s + e) / 2.0
                moc.Add(New Double() {s, mid})
                moc.Add(New Double() {e, mid})    ' them canh -> 2 mat, chieu dai tam L/2
            ' D4 splits the opening into quarters. The outer leaves hinge at each end, and the
            ' inner pair hinge a quarter in and meet at the middle.
            Case "4"c
                Dim c2 As Double = (s + e) / 2.0
                Dim qt As Double = doR / 4.0
                moc.Add(New Double() {s, s + qt})
                moc.Add(New Double() {s + qt, c2})
                moc.Add(New Double() {e - qt, c2})     ' them canh -> 4 mat
                moc.Add(New Double() {e, e - qt})
            Case Else
                ' Cua 1 canh: co P -> canh bat dau tu mep cuoi lo.
                If ky.Contains("P") Then moc.Add(New Double() {e, s}) Else moc.Add(New Double() {s, e})
        End Select

        For Each m In moc
            Dim pS As Point3d, ds As Vector3d, ls As Vector3d
            Dim pE As Point3d, de2 As Vector3d, le As Vector3d
            If Not HuongTai(center, m(0), pS, ds, ls) Then Continue For
            If Not HuongTai(center, m(1), pE, de2, le) Then Continue For

            Dim w = Math.Abs(m(1) - m(0))
            If w <= BULGE_EPS Then Continue For

            ' Diem bat dau canh mo (tren mep tuong ben do) va dau canh
            ' khi mo vuong goc (chieu dai canh = chieu dai moc).
            Dim A As Point3d = pS + ls * (mep * dir)
            ' The leaf is drawn open, square to the wall from hinge A, with length equal to the
            ' leaf's span along the axis.
            Dim B As Point3d = A + ls * (dir * w)

            ' Cung mo cua tam A, tu B den diem mep tuong tai cuoi moc.
            Dim arcEnd As Point3d = pE + le * (mep * dir)

            Dim lnOpen = New Line(A, B)
            lnOpen.LayerId = doorLayerId
            ms.AppendEntity(lnOpen)
            tr.AddNewlyCreatedDBObject(lnOpen, True)
            lnOpen.XData = MakeMarkerXData(appName, MARK_FACE, parentHandle, "")

            Dim a1 As Double = Math.Atan2(B.Y - A.Y, B.X - A.X)
            Dim a2 As Double = Math.Atan2(arcEnd.Y - A.Y, arcEnd.X - A.X)
            Dim crossZ As Double = (B.X - A.X) * (arcEnd.Y - A.Y) - (B.Y - A.Y) * (arcEnd.X - A.X)
            ' AutoCAD arcs sweep counterclockwise from the start angle. The sign of the cross
            ' product picks the angle order so the arc runs the short way between the open leaf
            ' and the closed position.
            Dim arc As New Arc(A, w, If(crossZ > 0, a1, a2), If(crossZ > 0, a2, a1))
            arc.LayerId = doorLayerId
            ' The swing arc alone gets color index 8, while the leaf line keeps the layer color.
            arc.ColorIndex = 8
            ms.AppendEntity(arc)
            tr.AddNewlyCreatedDBObject(arc, True)
            arc.XData = MakeMarkerXData(appName, MARK_FACE, parentHandle, "")
        Next
    End Sub

    ''' <summary>
    ''' Draws the jamb across the bare wall width at dist. When tMa is positive and a plaster layer
    ''' is given, it also draws a U of depth tMa along huongVao times the tangent. The U's sides sit
    ''' on the plaster faces.
    ''' </summary>
    Private Sub VeMepLo(ms As BlockTableRecord, tr As Transaction,
                         center As Polyline, dist As Double, huongVao As Double,
                         data As WallData, tMa As Double,
                         doorLayerId As ObjectId, plasterLayerId As ObjectId,
                         appName As String, parentHandle As String)

        Dim p As Point3d, dir As Vector3d, leftV As Vector3d
        If Not HuongTai(center, dist, p, dir, leftV) Then Return

        Dim waySign As Double = huongVao
        Dim maBar As Vector3d = dir * waySign

        Dim m = data.Width / 2.0

        ' Net cua - 1 duong Line vuong goc tai mep lo
        Dim lnD = New Line(p + leftV * m, p - leftV * m)
        lnD.LayerId = doorLayerId
        ms.AppendEntity(lnD)
        tr.AddNewlyCreatedDBObject(lnD, True)

        lnD.XData = MakeMarkerXData(appName, MARK_FACE, parentHandle, "")

        ' Tran U o mat lo cat tuong
        If tMa > 0 AndAlso Not plasterLayerId.IsNull Then
            ' A side's edge moves out by its thickness only when CoTrat() is true for that side.
            Dim eLTran As Double = m + If(data.PlasterLeft.CoTrat(), data.PlasterLeft.Thickness, 0)
            Dim eRTran As Double = m + If(data.PlasterRight.CoTrat(), data.PlasterRight.Thickness, 0)
            VeBoTratU(ms, tr, p, maBar, leftV, eLTran, eRTran, tMa, plasterLayerId, appName, parentHandle)
        End If
    End Sub

    ''' <summary>
    ''' Draws straight hidden lines across the opening, one on each wall face, from the opening's
    ''' start point to its end point. On a curved wall they are chords, not arcs.
    ''' </summary>
    Private Sub VeNetMoQuaLo(db As Database, ms As BlockTableRecord, tr As Transaction,
                              center As Polyline, op As WallOpening, data As WallData, tMa As Double,
                              wallLayerId As ObjectId, appName As String, parentHandle As String)

        Dim L = center.Length
        Dim s = Math.Max(0.0, op.DistAlong)
        Dim e = Math.Min(L, op.DistAlong + op.Width)
        If e - s <= BULGE_EPS Then Return

        Dim pS As Point3d, dS As Vector3d, lS As Vector3d
        If Not HuongTai(center, s, pS, dS, lS) Then Return
        Dim pE As Point3d, dE As Vector3d, lE As Vector3d
        If Not HuongTai(center, e, pE, dE, lE) Then Return

        For Each sign As Integer In {+1, -1}
            Dim phiaTrat = If(sign = +1, data.PlasterLeft, data.PlasterRight)
            Dim coTran As Boolean = phiaTrat.CoTrat()
            ' sign +1 is the left face and -1 the right face. The line sits on the plaster surface
            ' when that side has plaster, and on the bare face otherwise.
            Dim ow As Double = data.Width / 2.0 + If(coTran, phiaTrat.Thickness, 0.0)

            Dim ln = New Line(pS + lS * (ow * sign), pE + lE * (ow * sign))
            ' A line on a plastered side goes on the plaster layer chosen by that side's Mode, and
            ' is marked as plaster rather than face.
            ln.LayerId = If(coTran, LayerTrat(db, tr, phiaTrat.Mode), wallLayerId)
            Try
                ' Setting the linetype throws when HIDDEN is not in the drawing, so the error is
                ' caught and the line keeps its default linetype.
                ln.Linetype = "HIDDEN"
            Catch
            End Try
            ms.AppendEntity(ln)
            tr.AddNewlyCreatedDBObject(ln, True)
            ln.XData = MakeMarkerXData(appName, If(coTran, MARK_PLASTER, MARK_FACE), parentHandle, "")
        Next
    End Sub

    ''' <summary>
    ''' Only the exact string "Ngoai" picks the outer plaster layer and color. Any other mode,
    ''' including a different case or Nothing, picks the inner one. EnsureLayer is given the layer
    ''' name and color from the current settings.
    ''' </summary>
    Private Function LayerTrat(db As Database, tr As Transaction, mode As String) As ObjectId
        Dim st = WallSettings.Current
        If mode = "Ngoai" Then
            Return LayerHelper.EnsureLayer(db, tr, st.PlasterOutLayer, st.PlasterOutColor)
        Else
            Return LayerHelper.EnsureLayer(db, tr, st.PlasterInLayer, st.PlasterInColor)
        End If
    End Function

    Private Sub EnsureLinetype(db As Database, tr As Transaction, tenNet As String)
        Try
            Dim ltt = DirectCast(tr.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
            If Not ltt.Has(tenNet) Then
                ' Loads the named linetype from acad.lin only when the table lacks it. Errors,
                ' such as a name not present in the file, are ignored.
                db.LoadLineTypeFile(tenNet, "acad.lin")
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Caps a wall end with a plaster U when that end has plaster. The start uses PlasterTop and
    ''' the end uses PlasterBottom, and the U's depth is that thickness.
    ''' </summary>
    Private Sub AddEndCap(db As Database, ms As BlockTableRecord, tr As Transaction,
                          center As Polyline, atStart As Boolean, data As WallData, appName As String, parentHandle As String)
        Dim ps = If(atStart, data.PlasterTop, data.PlasterBottom)
        ' Only Thickness is checked here, not CoTrat(), so a positive thickness draws the cap.
        If ps.Thickness <= 0 Then Return

        Dim trl = LayerTrat(db, tr, ps.Mode)

        Dim dist As Double = If(atStart, 0.0, center.Length)
        Dim p As Point3d, dir As Vector3d, leftV As Vector3d
        If Not HuongTai(center, dist, p, dir, leftV) Then Return

        ' The U points away from the wall body: backward along the tangent at the start, forward
        ' at the end.
        Dim maBar As Vector3d = If(atStart, -dir, dir)

        Dim eL As Double = data.Width / 2.0 + If(data.PlasterLeft.CoTrat(), data.PlasterLeft.Thickness, 0)
        Dim eR As Double = data.Width / 2.0 + If(data.PlasterRight.CoTrat(), data.PlasterRight.Thickness, 0)
        VeBoTratU(ms, tr, p, maBar, leftV, eL, eR, ps.Thickness, trl, appName, parentHandle)
    End Sub

End Module
End Namespace
