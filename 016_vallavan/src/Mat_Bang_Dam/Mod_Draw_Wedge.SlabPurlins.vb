' Lays AutoCAD purlin blocks, main or secondary, over slab boundaries the user selects, lining
' them up with scaffold base blocks found in that selection or, failing that, anywhere in the
' drawing. Settings come from the Ringlock or the wedge palette, depending on the ring flag. One
' purlin block is ensured per stock length, and the selection is split into boundaries, XData hole
' polylines and base points. Each boundary then goes through one of two paths: an angled
' local-frame path, used when slab direction data exists and the boundary is a polyline, or an
' axis-aligned path. Base positions within 50 units of each other are clustered into axes. All
' drawing happens in one transaction that commits once at the end.
Imports System.Windows.Controls.Primitives
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Wedge
    ''' <summary>ring: giáo Ringlock (palette GIÁO RINGLOCK, chân CHONGRING) thay cho giáo nêm.</summary>
    Friend Sub RaiXaGoS_Nem_Core(ByVal isPhu As Boolean, Optional ByVal ring As Boolean = False)
        ' The active document supplies both the editor used for prompts and messages and the
        ' transaction manager used by all three transactions below.
        Dim asd As Document = Core.Application.DocumentManager.MdiActiveDocument
        ' The drawing scale is set up first, before the user is asked for a selection.
        mdl_Chung.SetupDrawingScale()
        Dim vn As Editor = asd.Editor

        ' Any exception thrown below, including one raised inside a drawing transaction, lands in
        ' the single Catch and is only written to the command line.
        Try
            ' The command name is used only to label the selection prompt.
            Dim cmdName As String = If(isPhu, "RAI XA GO PHU SAN", "RAI XA GO CHINH SAN")
            Dim pmtSelect As New PromptSelectionOptions With {
            .MessageForAdding = vbLf & String.Format(">> {0}: Quét chọn toàn bộ vùng sàn (Polyline) và giáo nêm: ", cmdName)}
            Dim selRes As PromptSelectionResult = vn.GetSelection(pmtSelect)

            ' A cancelled or empty selection ends the command before any block is defined or
            ' drawn.
            If selRes.Status <> PromptStatus.OK Then Exit Sub
            ' --- 1. LẤY THÔNG SỐ ---
            Dim doanKhoangSan As String = "6000, 4000, 3000, 2000, 1000"
            ' These are defaults: 350 for secondary purlins and 1200 for main purlins. A palette
            ' value can replace the secondary spacing further down.
            Dim giuCachGiat As Double = If(isPhu, 350, 1200)
            Dim loaiXaGo As Integer = 1
            Dim keXaGo As String = If(isPhu, "XGP-50x50", "XGC-50x100")
            ' This 50-unit clearance is trimmed from each end of every angled run and is also
            ' passed to EnsurePurlinBlock. The axis-aligned path uses the literal 50 instead.
            Dim doaSon As Double = 50
            Dim isXaGoBB As Boolean = False
            ' The free-form slab option is read from the settings window only when that window and
            ' its checkbox both exist; otherwise it stays False.
            If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.cSanBienDangBatKy IsNot Nothing Then
                isXaGoBB = MyCommands._CaiDatGiaoWPF.cSanBienDangBatKy.IsChecked
            End If
            Dim dataBB As Tuple(Of Vector3d, Vector3d, Point3d) = Nothing
            If isXaGoBB Then
                ' The tuple's Item1 and Item2 are the local X and Y direction vectors, and Item3
                ' is the local origin. When it is Nothing, every boundary takes the axis-aligned
                ' path.
                dataBB = ScaffoldHelper.PromptSlabDirection(vn)
            End If
            ' The Ringlock palette is consulted only when ring is True. If ring is True but that
            ' palette is Nothing, neither branch runs and the defaults above are kept.
            If ring AndAlso MyCommands._GiaoRinglockWPF IsNot Nothing Then
                Dim pr = MyCommands._GiaoRinglockWPF
                If isPhu Then
                    ' A failed parse sets the spacing to 0, and so does an entry of "0". The next
                    ' line turns any result of zero or less back into 350.
                    Double.TryParse(pr.tbKCXGPhuSan.Text, giuCachGiat)
                    If giuCachGiat <= 0 Then giuCachGiat = 350
                Else
                    ' SelectedIndex 0 gives type 1 and index 1 gives type 2. No selection (-1)
                    ' falls back to 1. Only type 2 adds the second run offset by 60 further down.
                    loaiXaGo = If(pr.cbXaGoLoaiChinhSan.SelectedIndex > -1, pr.cbXaGoLoaiChinhSan.SelectedIndex + 1, 1)
                End If
                ' The palette text replaces the default length list completely, so an empty box
                ' produces no stock lengths.
                doanKhoangSan = pr.tbXaGoKhoSan.Text
            ElseIf Not ring AndAlso MyCommands._GiaoNemWPF IsNot Nothing Then
                If isPhu Then
                    Double.TryParse(MyCommands._GiaoNemWPF.tbKCXGPhuSan.Text, giuCachGiat)
                    If giuCachGiat <= 0 Then giuCachGiat = 350
                Else
                    loaiXaGo = If(MyCommands._GiaoNemWPF.cbXaGoLoaiChinhSan.SelectedIndex > -1, MyCommands._GiaoNemWPF.cbXaGoLoaiChinhSan.SelectedIndex + 1, 1)
                End If
                doanKhoangSan = MyCommands._GiaoNemWPF.tbXaGoKhoSan.Text
            End If
            Dim giaoList As New List(Of ScaffoldHelper.PurlinDef)()
            ' With the default text this yields 6000, 4000, 3000, 2000 and 1000.
            Dim khoangList As List(Of Double) = ZoneData.ParseArray(doanKhoangSan)
            ' Colour is picked by position in the parsed list, modulo 8. A ninth length therefore
            ' gets index 8 Mod 8 = 0, which is colour 6.
            Dim colors() As Integer = {6, 4, 3, 2, 1, 5, 7, 8}

            For i As Integer = 0 To khoangList.Count - 1
                Dim val As Double = khoangList(i)
                ' Zero and negative lengths are skipped, but i still advances, so every kept
                ' length keeps the colour of its original position.
                If val > 0 Then
                    giaoList.Add(New ScaffoldHelper.PurlinDef(val, CShort(colors(i Mod colors.Length))))
                End If
            Next
            ' The list is sorted longest first. The colours stay with their lengths, not with
            ' their new positions.
            giaoList = giaoList.OrderByDescending(Function(x) x.Length).ToList()
            For Each item In giaoList
                ' Each block name is the purlin prefix plus "X" plus the rounded length; for
                ' example, main purlins of 6000 give "XGC-50x100X6000". Duplicate lengths ask for
                ' the same name twice.
                ScaffoldHelper.EnsurePurlinBlock(keXaGo & "X" & Math.Round(item.Length, 0).ToString, item.Length, doaSon, item.Color)
            Next

            ' --- 2. QUÉT DATA ---
            Dim colLines As New List(Of ObjectId)
            Dim colNems As New List(Of Point3d)
            Dim colPolyHole As New List(Of Polyline)
            ' This transaction only reads entities. Boundaries are kept as ObjectIds and reopened
            ' in the drawing transaction below.
            Using tr As Transaction = asd.TransactionManager.StartTransaction()
                For i As Integer = 0 To selRes.Value.Count - 1
                    Dim ent As Entity = tr.GetObject(selRes.Value(i).ObjectId, OpenMode.ForRead)
                    If TypeOf ent Is Polyline OrElse TypeOf ent Is Line Then
                        ' Polylines carrying hole XData are cloned so they stay usable after this
                        ' transaction closes; every other Line or Polyline counts as a slab
                        ' boundary.
                        If TypeOf ent Is Polyline AndAlso ZoneData.HasHoleXData(ent) Then
                            colPolyHole.Add(CType(ent.Clone(), Polyline))
                        Else
                            colLines.Add(selRes.Value(i).ObjectId)
                        End If
                    ElseIf TypeOf ent Is BlockReference Then
                        Dim br As BlockReference = ent
                        Dim effectiveName As String = br.Name.ToUpper()
                        ' A dynamic block reference can carry an anonymous name, so the name of
                        ' its dynamic definition is read instead.
                        If br.IsDynamicBlock Then
                            Dim btr As BlockTableRecord = tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead)
                            effectiveName = btr.Name.ToUpper()
                        End If
                        ' Matching is by substring of the upper-cased name: CHONGRING in Ringlock
                        ' mode, CHONGNEM otherwise, and CHONG_DA in both modes.
                        If effectiveName.Contains(If(ring, "CHONGRING", "CHONGNEM")) OrElse effectiveName.Contains("CHONG_DA") Then
                            colNems.Add(br.Position)
                        End If
                    End If
                Next
                tr.Commit()
            End Using
            If colPolyHole.Count > 0 Then
                vn.WriteMessage(vbLf & String.Format(">> Phát hiện {0} lỗ thủng (XData)", colPolyHole.Count))
            End If
            ' Only when the selection held no base blocks does the whole drawing get scanned. This
            ' scan matches on br.Name alone and does not resolve dynamic definitions.
            If colNems.Count = 0 Then
                ' DXF group code 0 with "INSERT" limits SelectAll to block references.
                Dim crit As New SelectionFilter({New TypedValue(0, "INSERT")})
                Dim crtRes As PromptSelectionResult = vn.SelectAll(crit)
                If crtRes.Status = PromptStatus.OK Then
                    Using tr As Transaction = asd.TransactionManager.StartTransaction()
                        For i As Integer = 0 To crtRes.Value.Count - 1
                            Dim ent As Entity = tr.GetObject(crtRes.Value(i).ObjectId, OpenMode.ForRead)
                            Dim br As BlockReference = TryCast(ent, BlockReference)
                            If br IsNot Nothing Then
                                If br.Name.ToUpper().Contains(If(ring, "CHONGRING", "CHONGNEM")) OrElse br.Name.ToUpper().Contains("CHONG_DA") Then colNems.Add(br.Position)
                            End If
                        Next
                        tr.Commit()
                    End Using
                End If
            End If
            ' Without at least one boundary nothing can be drawn. The stock blocks defined above
            ' stay in the drawing regardless.
            If colLines.Count = 0 Then Exit Sub

            ' --- 3. LOOP CHÍNH ---
            Dim totalPurlins As Integer = 0
            ' Every purlin for every boundary is placed inside this one transaction, so an
            ' exception before the commit on its closing line discards all of them.
            Using tr As Transaction = asd.TransactionManager.StartTransaction()
                For i As Integer = 0 To colLines.Count - 1
                    Dim ent As Entity = tr.GetObject(colLines(i), OpenMode.ForRead)
                    Dim ext As Extents3d = ent.GeometricExtents
                    Dim isVertical As Boolean = False
                    Dim rangeX As Double = ext.MaxPoint.X - ext.MinPoint.X
                    Dim rangeY As Double = ext.MaxPoint.Y - ext.MinPoint.Y
                    ' A boundary counts as vertical only when it is strictly taller than it is
                    ' wide; a square counts as horizontal.
                    isVertical = rangeX < rangeY
                    ' 1. XÁC ĐỊNH HƯỚNG CHIẾU (Projection Axis)
                    Dim polyTemp As Polyline = TryCast(ent, Polyline)
                    ' Neu let Bang phang thi tach len kho shat canh
                    If polyTemp IsNot Nothing AndAlso dataBB IsNot Nothing Then
                        ' Unpack Data
                        Dim vBB_X As Vector3d = dataBB.Item1
                        Dim vBB_Y As Vector3d = dataBB.Item2
                        Dim origin As Point3d = dataBB.Item3
                        ' den is the angle of the local X axis. deg turns it a further 90 degrees
                        ' and is passed as the rotation for main runs, while secondary runs use
                        ' den.
                        Dim den As Double = Math.Atan2(vBB_X.Y, vBB_X.X)

                        Dim deg As Double = den + (Math.PI / 2)
                        Dim listNemBB As New List(Of Point3d)()
                        For Each nem In colNems
                            If ScaffoldHelper.IsPointInPolygon(nem, polyTemp) Then
                                ' Each base inside the polygon is projected into the local frame
                                ' by dot products with the two direction vectors, and Z is
                                ' dropped. For example, with X = (0.6, 0.8) and Y = (-0.8, 0.6), a
                                ' base at origin + (1000, 0) gives u = 600 and v = -800.
                                Dim vLocal As Vector3d = nem - origin
                                Dim u As Double = (vLocal.X * vBB_X.X) + (vLocal.Y * vBB_X.Y)
                                Dim v As Double = (vLocal.X * vBB_Y.X) + (vLocal.Y * vBB_Y.Y)
                                listNemBB.Add(New Point3d(u, v, 0))
                            End If
                        Next
                        Dim groupMaps As New Dictionary(Of Double, List(Of Point3d)) 'Chua cac truc ngang
                        Dim groupMaps2 As New Dictionary(Of Double, List(Of Point3d)) ' chua cac truc doc
                        ' Phan nhom enyyt cot noi
                        For Each nemPt In listNemBB
                            Dim foundX As Boolean = False
                            Dim keyBucket_X As Double = nemPt.X

                            ' Each bucket takes the coordinate of its first member as its key, and
                            ' a point joins the first key within 50 units. So 1000, 1030, 1075
                            ' gives keys 1000 and 1075, because 1075 is 75 from 1000.
                            For Each k In groupMaps.Keys
                                If Math.Abs(k - nemPt.X) < 50.0 Then
                                    foundX = True : keyBucket_X = k : Exit For
                                End If
                            Next
                            If foundX Then
                                groupMaps(keyBucket_X).Add(nemPt)
                            Else
                                groupMaps.Add(keyBucket_X, New List(Of Point3d) From {nemPt})
                            End If
                            Dim foundY As Boolean = False : Dim keyBucket_Y As Double = nemPt.Y
                            For Each k In groupMaps2.Keys
                                If Math.Abs(k - nemPt.Y) < 50.0 Then
                                    foundY = True : keyBucket_Y = k : Exit For
                                End If
                            Next
                            If foundY Then
                                groupMaps2(keyBucket_Y).Add(nemPt)
                            Else
                                groupMaps2.Add(keyBucket_Y, New List(Of Point3d) From {nemPt})
                            End If
                        Next
                        ' The sorted u keys become the positions of the main runs, and the sorted
                        ' v keys become their crossing supports.
                        Dim doiTrucNumList_x As List(Of Double) = groupMaps.Keys.OrderBy(Function(k) k).ToList()
                        Dim doiTrucNumList_y As List(Of Double) = groupMaps2.Keys.OrderBy(Function(k) k).ToList()
                        ' Bat dau raii
                        If isPhu = False Then
                            For Each aC As Double In doiTrucNumList_x
                                ' Main runs sit at a constant u and span along the local Y vector.
                                ' Each span found inside the polygon becomes its own run.
                                Dim spans As List(Of Tuple(Of Double, Double)) = ScaffoldHelper.FindSlabSpansAtAxisAngled(polyTemp, aC, vBB_Y, vBB_X, origin)
                                For Each sp In spans
                                    ' Each run is shortened by doaSon at both ends. totalPurlins
                                    ' counts runs drawn, not individual purlin pieces.
                                    ScaffoldHelper.DrawPurlinRunAngled(sp.Item1 + doaSon, sp.Item2 - doaSon, doiTrucNumList_y, aC, keXaGo, giaoList, origin, vBB_Y, vBB_X, deg, polyTemp, colPolyHole)
                                    totalPurlins += 1
                                Next
                                If loaiXaGo = 2 Then
                                    ' Type 2 repeats the run 60 units further along local X, with
                                    ' spans recomputed at that offset.
                                    Dim spans2 As List(Of Tuple(Of Double, Double)) = ScaffoldHelper.FindSlabSpansAtAxisAngled(polyTemp, aC + 60, vBB_Y, vBB_X, origin)
                                    For Each sp In spans2
                                        ScaffoldHelper.DrawPurlinRunAngled(sp.Item1 + doaSon, sp.Item2 - doaSon, doiTrucNumList_y, aC + 60, keXaGo, giaoList, origin, vBB_Y, vBB_X, deg, polyTemp, colPolyHole)
                                        totalPurlins += 1
                                    Next
                                End If
                            Next
                        Else
                            Dim minP As Double = Double.MaxValue
                            Dim maxP As Double = Double.MinValue
                            For k As Integer = 0 To polyTemp.NumberOfVertices - 1
                                ' The extremes of the vertices projected on local Y bound the
                                ' secondary rows.
                                Dim proj As Double = (polyTemp.GetPoint3dAt(k) - origin).DotProduct(vBB_Y)
                                If proj < minP Then minP = proj
                                If proj > maxP Then maxP = proj
                            Next
                            Dim pStart As Double = minP + doaSon
                            Dim pEnd As Double = maxP - doaSon
                            Dim dsTruc As New List(Of Double)
                            Dim currP As Double = pStart
                            ' Rows start at min + 50 and step by the spacing. With minP 0, maxP
                            ' 1300 and spacing 350 they fall at 50, 400, 750 and 1100; the next
                            ' line then appends 1250. If the slab is narrower than 100 along Y,
                            ' the list stays empty.
                            While currP <= pEnd
                                dsTruc.Add(currP)
                                currP += giuCachGiat
                            End While
                            If dsTruc.Count > 0 AndAlso Math.Abs(dsTruc.Last() - pEnd) > 1.0 Then dsTruc.Add(pEnd)
                            For Each aC As Double In dsTruc
                                ' The frame vectors are swapped relative to the main path, so each
                                ' secondary run lies at a constant v and spans along local X,
                                ' crossing the main axes in doiTrucNumList_x.
                                Dim spans As List(Of Tuple(Of Double, Double)) = ScaffoldHelper.FindSlabSpansAtAxisAngled(polyTemp, aC, vBB_X, vBB_Y, origin)
                                For Each sp In spans
                                    ' Phu san
                                    ScaffoldHelper.DrawPurlinRunAngled(sp.Item1 + doaSon, sp.Item2 - doaSon, doiTrucNumList_x, aC, keXaGo, giaoList, origin, vBB_X, vBB_Y, den, polyTemp, colPolyHole)
                                    totalPurlins += 1
                                Next
                            Next
                        End If
                    Else
                        ' 1. CHUẨN BỊ DỮ LIỆU NỆM (Vẫn giữ nguyên để dùng cho trường hợp Nhà thường)
                        Dim nemsCandidates As New List(Of Point3d)
                        For Each nem In colNems
                            If nem.X >= ext.MinPoint.X - 100 And nem.X <= ext.MaxPoint.X + 100 And
                               nem.Y >= ext.MinPoint.Y - 100 And nem.Y <= ext.MaxPoint.Y + 100 Then
                                nemsCandidates.Add(nem)
                            End If
                        Next
                        ' Sorting along the grouping coordinate makes each bucket key the smallest
                        ' member of its cluster. Chaining is not followed, though: 0, 40, 80 gives
                        ' keys 0 and 80.
                        Dim listAllNems As List(Of Point3d) = nemsCandidates.OrderBy(Function(pt) If(isVertical, pt.Y, pt.X)).ToList()
                        Dim groupMaps As New Dictionary(Of Double, List(Of Point3d))
                        For Each nemPt In listAllNems
                            'Gia su giao chay ngang 
                            Dim currentAxis As Double = If(isVertical, nemPt.Y, nemPt.X)
                            Dim foundKey As Boolean = False : Dim keyBucket As Double = currentAxis
                            For Each k In groupMaps.Keys
                                If Math.Abs(k - currentAxis) < 50.0 Then
                                    foundKey = True : keyBucket = k : Exit For
                                End If
                            Next
                            If foundKey Then
                                groupMaps(keyBucket).Add(nemPt)
                            Else
                                groupMaps.Add(currentAxis, New List(Of Point3d) From {nemPt})
                            End If
                        Next
                        Dim uniqueNemGroups As List(Of KeyValuePair(Of Double, List(Of Point3d))) = groupMaps.OrderBy(Function(k) k.Key).ToList()
                        Dim listAxisOfNems As New List(Of Double)
                        ' The cross coordinate of every base is collected once within a 50-unit
                        ' tolerance. These values are the support positions handed to each run.
                        For Each kvp In uniqueNemGroups
                            For Each ptNem In kvp.Value
                                ' Every base is written to the shared mdl_ve.pt field, so after
                                ' the loop that field holds the last base processed.
                                mdl_ve.pt = ptNem
                                Dim val As Double = If(isVertical, mdl_ve.pt.X, mdl_ve.pt.Y)
                                Dim existsNear As Boolean = False
                                For Each exVal As Double In listAxisOfNems
                                    If Math.Abs(exVal - val) < 50.0 Then
                                        existsNear = True : Exit For
                                    End If
                                Next
                                If Not existsNear Then listAxisOfNems.Add(val)
                            Next
                        Next
                        listAxisOfNems.Sort() ' Sắp xếp tăng dần: [200, 3400, 6600...]
                        ' For a plain Line boundary, runs use the extents inset by 50 in place of
                        ' polygon spans.
                        Dim spanMin As Double = If(isVertical, ext.MinPoint.X + 50, ext.MinPoint.Y + 50)
                        Dim spanMax As Double = If(isVertical, ext.MaxPoint.X - 50, ext.MaxPoint.Y - 50)
                        ' --- BẮT ĐẦU VẼ ---
                        If isPhu = False Then
                            For Each kvp In uniqueNemGroups
                                Dim axisNeo As Double = kvp.Key ' Vị trí nệm (VD: X=600)
                                ' This path is reached with a polyline only when the direction
                                ' prompt returned no data, because otherwise the angled branch
                                ' above handles polylines.
                                If isXaGoBB AndAlso polyTemp IsNot Nothing Then
                                    ' Tinh cac khoang cua xa go bathjg phang
                                    Dim currentSpans As List(Of Tuple(Of Double, Double)) = ScaffoldHelper.FindSlabSpansAtAxis(polyTemp, axisNeo, isVertical)
                                    For Each sp In currentSpans
                                        ScaffoldHelper.DrawPurlinRun(sp.Item1 + 50, sp.Item2 - 50, listAxisOfNems, isVertical, axisNeo, keXaGo, giaoList, colPolyHole)
                                        totalPurlins += 1
                                    Next
                                    ' Type 2 adds a parallel run offset by 60 from each base axis,
                                    ' with spans recomputed at that offset.
                                    If loaiXaGo = 2 Then
                                        Dim currentSpans2 As List(Of Tuple(Of Double, Double)) = ScaffoldHelper.FindSlabSpansAtAxis(polyTemp, axisNeo + 60, isVertical)
                                        For Each sp In currentSpans2
                                            ScaffoldHelper.DrawPurlinRun(sp.Item1 + 50, sp.Item2 - 50, listAxisOfNems, isVertical, axisNeo + 60, keXaGo, giaoList, colPolyHole)
                                            totalPurlins += 1
                                        Next
                                    End If
                                Else
                                    ' Xa go vuong goc
                                    If polyTemp IsNot Nothing Then
                                        Dim currentSpans As List(Of Tuple(Of Double, Double)) = ScaffoldHelper.FindSlabSpansAtAxis(polyTemp, axisNeo, isVertical)
                                        For Each sp In currentSpans
                                            ScaffoldHelper.DrawPurlinRun(sp.Item1 + 50, sp.Item2 - 50, listAxisOfNems, isVertical, axisNeo, keXaGo, giaoList, colPolyHole)
                                            totalPurlins += 1
                                        Next
                                        If loaiXaGo = 2 Then
                                            Dim currentSpans2 As List(Of Tuple(Of Double, Double)) = ScaffoldHelper.FindSlabSpansAtAxis(polyTemp, axisNeo + 60, isVertical)
                                            For Each sp In currentSpans2
                                                ScaffoldHelper.DrawPurlinRun(sp.Item1 + 50, sp.Item2 - 50, listAxisOfNems, isVertical, axisNeo + 60, keXaGo, giaoList, colPolyHole)
                                                totalPurlins += 1
                                            Next
                                        End If
                                    Else
                                        ' A Line has no interior to intersect, so each base axis
                                        ' gets one run across the whole inset extent.
                                        ScaffoldHelper.DrawPurlinRun(spanMin, spanMax, listAxisOfNems, isVertical, axisNeo, keXaGo, giaoList, colPolyHole)
                                        totalPurlins += 1
                                        If loaiXaGo = 2 Then
                                            ScaffoldHelper.DrawPurlinRun(spanMin, spanMax, listAxisOfNems, isVertical, axisNeo + 60, keXaGo, giaoList, colPolyHole)
                                            totalPurlins += 1
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            ' The orientation is flipped so secondary runs lie perpendicular to
                            ' the main runs.
                            Dim vHuong As Boolean = Not isVertical
                            Dim dauH As Double = If(vHuong, ext.MinPoint.X + 50, ext.MinPoint.Y + 50)
                            Dim cuoiH As Double = If(vHuong, ext.MaxPoint.X - 50, ext.MaxPoint.Y - 50)
                            ' --- CẤU HÌNH TRỤ DỌC ---
                            ' Nếu vHuong=True: Trụ ngang ta đếm theo Y (MinY -> MaxY)
                            ' Nếu vHuong=False: Trụ ngang ta đếm theo X (MinX -> MaxX)
                            Dim dauT As Double = If(vHuong, ext.MinPoint.Y + 50, ext.MinPoint.X + 50)
                            Dim cuoiT As Double = If(vHuong, ext.MaxPoint.Y - 50, ext.MaxPoint.X - 50)
                            Dim dsT As New List(Of Double)
                            Dim curT As Double = dauT
                            ' Rows step by the spacing from the inset start. A final row is
                            ' appended at the inset end when the last step stops more than 1 unit
                            ' short of it.
                            While curT <= cuoiT
                                dsT.Add(curT)
                                curT += giuCachGiat
                            End While
                            If dsT.Count > 0 AndAlso Math.Abs(dsT.Last() - cuoiT) > 1.0 Then dsT.Add(cuoiT)
                            Dim realNem As New List(Of Double) ' Chứa tọa độ thực tế của nệm theo phương ngang
                            ' The bucket keys, which are the positions where main runs were
                            ' placed, serve as the supports the secondary runs cross.
                            For Each kvp In uniqueNemGroups
                                realNem.Add(kvp.Key)
                            Next
                            realNem.Sort()

                            For Each vI As Double In dsT
                                If isXaGoBB AndAlso polyTemp IsNot Nothing Then
                                    ' CASE 2: Đặt duong ngang theo bat duy vi tri
                                    Dim subSpans As List(Of Tuple(Of Double, Double)) = ScaffoldHelper.FindSlabSpansAtAxis(polyTemp, vI, vHuong)
                                    For Each sp In subSpans
                                        ScaffoldHelper.DrawPurlinRun(sp.Item1 + 50, sp.Item2 - 50, realNem, vHuong, vI, keXaGo, giaoList, colPolyHole)
                                        totalPurlins += 1
                                    Next
                                Else
                                    ' CASE 1: Đặt duong ngang theo nen nha
                                    If polyTemp IsNot Nothing Then
                                        Dim subSpans As List(Of Tuple(Of Double, Double)) = ScaffoldHelper.FindSlabSpansAtAxis(polyTemp, vI, vHuong)
                                        For Each sp In subSpans
                                            ScaffoldHelper.DrawPurlinRun(sp.Item1 + 50, sp.Item2 - 50, realNem, vHuong, vI, keXaGo, giaoList, colPolyHole)
                                            totalPurlins += 1
                                        Next
                                    Else
                                        ' For a Line boundary, each row spans the full inset
                                        ' extents along the flipped orientation.
                                        ScaffoldHelper.DrawPurlinRun(dauH, cuoiH, realNem, vHuong, vI, keXaGo, giaoList, colPolyHole)
                                        totalPurlins += 1
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
                ' This single commit makes every run placed for every boundary permanent together.
                tr.Commit()
            End Using

            ' The reported total is the number of runs placed across all boundaries.
            vn.WriteMessage(vbLf & String.Format(">> DA RAI XONG {0} TRUC XA GO", totalPurlins))
        Catch ex As Exception
            ' Only the message is shown. Any runs from an uncommitted drawing transaction are
            ' discarded when its Using block disposes it.
            vn.WriteMessage(vbLf & String.Format("[ERROR]: {0}", ex.Message))
        End Try
    End Sub

End Module

End Namespace
