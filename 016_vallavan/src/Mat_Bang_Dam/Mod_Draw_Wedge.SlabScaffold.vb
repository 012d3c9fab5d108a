' Implements an AutoCAD command that lays out a wedge-scaffold grid under slab regions. The user
' picks slab boundary polylines and, optionally, obstacle-hole polylines. For each region at least
' 1100 wide in both directions, the code builds a centred grid of nodes, inserts a prop block at
' each node and places bar blocks between neighbouring nodes. Settings are read from two WPF
' panels held on MyCommands, with fixed defaults when a panel or control is absent. A region is
' laid out in a user-chosen rotated frame when free-shape mode is on and a direction was returned;
' otherwise it uses its world-axis extents, and only that layout adds extra props beside holes.
' One transaction covers all regions, and a shared set of coordinate keys stops a prop from being
' inserted twice anywhere in the run.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Wedge

    ' ===================================================================
    ' LỆNH: VEGIAOSAN_NEM
    ' ===================================================================
    <CommandMethod("VWS_SXCAD")>
    Public Sub VeGiaoSan_Nem()
        ' The active document supplies the editor for all prompts and the transaction manager for
        ' both transactions below.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Call mdl_Chung.SetupDrawingScale()
        Dim ed As Editor = doc.Editor

        ' Any System.Exception below ends the command with an error message. Because the main
        ' transaction is disposed without Commit, its uncommitted changes are rolled back. The
        ' hole-XData transaction commits separately and earlier, so that XData survives a later
        ' failure.
        Try
            ' Kiem tra che do lo thung tu WPF
            Dim bTranhLoThung As Boolean = False
            ' The settings window or its checkbox may not exist, for example if the panel was
            ' never opened; in that case hole avoidance stays off. CBool turns the nullable
            ' IsChecked into False when it is Nothing.
            If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.cCHoChonLoThung IsNot Nothing Then
                bTranhLoThung = CBool(MyCommands._CaiDatGiaoWPF.cCHoChonLoThung.IsChecked)
            End If

            ' Kiem tra che do san bien dang bat ky tu WPF
            Dim bSanBienDang As Boolean = False
            ' Free-shape mode decides two things later on: whether a slab direction is prompted
            ' for, and whether nodes are clipped to the real boundary instead of the extents box.
            If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.cSanBienDangBatKy IsNot Nothing Then
                bSanBienDang = CBool(MyCommands._CaiDatGiaoWPF.cSanBienDangBatKy.IsChecked)
            End If

            ' The first prompt collects the slab regions; their ObjectIds drive the main loop.
            Dim optSolid As New PromptSelectionOptions()
            optSolid.MessageForAdding = vbLf & ">> Vẽ GIÁO SÀN: Quét chọn vùng sàn (Pline) / <Enter để chọn hết>: "
            ' DXF code 0 is the entity type, and the -4 "<OR"/"OR>" pair groups the alternatives,
            ' so only LWPOLYLINE or old-style POLYLINE entities can be picked. The same filter is
            ' reused for the hole prompt.
            Dim filterSolid As New SelectionFilter(New TypedValue() {
                New TypedValue(-4, "<OR"),
                New TypedValue(0, "LWPOLYLINE"),
                New TypedValue(0, "POLYLINE"),
                New TypedValue(-4, "OR>")
            })
            ' Selection happens before any transaction is opened, so the prompt is free to
            ' interact with the drawing.
            Dim resSolid As PromptSelectionResult = ed.GetSelection(optSolid, filterSolid)
            ' Any status other than OK, such as a cancel, ends the command before anything is
            ' drawn or tagged.
            If resSolid.Status <> PromptStatus.OK Then Exit Sub

            ' ======================================================
            ' QUET LO THUNG TREN MAT SAN
            ' Cho phep nguoi dung quet chon Pline lo thung vat can
            ' ======================================================
            Dim danhSachLoThung As New List(Of Polyline)()
            ' The hole prompt is shown only when the hole-avoidance checkbox is ticked. Otherwise
            ' danhSachLoThung stays empty, and every hole test below reduces to "no hole".
            If bTranhLoThung Then
                Dim optHole As New PromptSelectionOptions()
                optHole.MessageForAdding = vbLf & ">> Quét chọn các Polyline LỖ THỦNG vật cản (Enter = bỏ qua): "
                ' AllowDuplicates = False stops the same hole from being added twice when it is
                ' picked again, so each obstacle is cloned and tagged once.
                optHole.AllowDuplicates = False
                Dim resHole As PromptSelectionResult = ed.GetSelection(optHole, filterSolid)

                ' A cancel or an empty pick here just skips hole collection; the command continues
                ' with no holes.
                If resHole.Status = PromptStatus.OK Then
                    ' Thu nhan Polyline lo thung, gan XData ZW_HOLE
                    Using ptr As Transaction = doc.TransactionManager.StartTransaction()
                        ' This separate transaction exists only to read each hole and stamp XData
                        ' on it. It commits before the slab work starts.
                        For i As Integer = 0 To resHole.Value.Count - 1
                            ' The pick is opened for read. Any write access the XData helper needs
                            ' is up to that helper.
                            Dim holeEnt = CType(ptr.GetObject(resHole.Value(i).ObjectId, OpenMode.ForRead), Entity)
                            ' TypeOf ... Is Polyline matches LWPOLYLINE only. Old-style POLYLINE
                            ' picks open as Polyline2d/Polyline3d, so they are neither kept as
                            ' holes nor tagged.
                            If TypeOf holeEnt Is Polyline Then
                                ' Clone makes a copy that is not in the database. The hole
                                ' geometry can therefore still be used for the in-polygon and
                                ' crossing tests after this transaction is disposed.
                                danhSachLoThung.Add(CType(holeEnt.Clone(), Polyline))
                                ' Tu dong gan XData ZW_HOLE
                                Call ZoneData.AttachHoleXData(holeEnt, ptr, doc.Database)
                            End If
                        Next
                        ' Committing keeps the hole XData even if the slab transaction later
                        ' fails.
                        ptr.Commit()
                    End Using
                End If
                ' This message reports how many polylines were kept as holes. It reads 0 when the
                ' hole pick was skipped or cancelled.
                ed.WriteMessage(vbLf & $">> Đã chọn {danhSachLoThung.Count} lỗ thủng (đã gắn XData)")
            End If

            ' ======================================================
            ' LẤY BƯỚC GIÀO NÊM ĐỘNG TỪ cbBuocGiao
            ' ======================================================
            Dim buocGiaoIn As String = "1200-1000-600"
            ' The step list text comes from the wedge panel's combo box when it exists, else from
            ' the default above. The same string is passed later to GetGridStepsWedge for every
            ' axis of every region.
            If MyCommands._GiaoNemWPF IsNot Nothing AndAlso MyCommands._GiaoNemWPF.cbBuocGiao IsNot Nothing Then
                buocGiaoIn = MyCommands._GiaoNemWPF.cbBuocGiao.Text
            End If
            ' parsedGridSizes holds the candidate bay lengths parsed from the text. After sorting,
            ' these lengths are also the choices for the extra props beside holes.
            Dim parsedGridSizes As List(Of Double) = ZoneData.ParseArray(buocGiaoIn)

            ' Bước giáo nhỏ nhất
            Dim kichThuocCauChong As Double = 600
            ' If parsing yields no values, 600 is kept as the smallest bay.
            If parsedGridSizes.Count > 0 Then kichThuocCauChong = parsedGridSizes.Min()

            ' Đường kính vòng tròn hiển thị cầu chống khi không chèn được block
            Dim cauChongCircleDiameter As Double = 35.0

            ' Tập tọa độ đã chèn cầu chống block → loại bỏ trùng lặp
            Dim daChen As New HashSet(Of String)

            ' Đếm số vùng
            Dim dem As Integer = resSolid.Value.Count
            ' Every prop node is inserted from this block name, loaded through
            ' ScaffoldHelper.WedgeDwgPath.
            Dim blockName As String = "Cs_ChongNemMB"

            ' ===================================================================
            ' Chỉ hỏi hướng MỘT LẦN duy nhất, áp dụng cho TẤT CẢ mặt sàn
            ' ===================================================================
            Call ScaffoldHelper.EnsureLayer("VKW_GIAO_NUT", 1)
            ' slabDir holds the direction vector, the perpendicular vector and the origin of the
            ' rotated frame. It stays Nothing unless free-shape mode is on, and when it is Nothing
            ' every region falls through to the world-axis layout.
            Dim slabDir As Tuple(Of Vector3d, Vector3d, Point3d) = Nothing
            If bSanBienDang Then
                ' The direction is asked once, before the loop, so all selected regions share one
                ' frame.
                slabDir = ScaffoldHelper.PromptSlabDirection(ed)
            End If

            ' All regions are drawn inside this single transaction. Nothing from this stage is
            ' committed until every region has been processed.
            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                ' Regions are handled in selection order. The shared daChen set means a node
                ' already placed for an earlier region is not inserted again for a later one.
                For j As Integer = 0 To resSolid.Value.Count - 1
                    ' ent is any picked entity. solidEnt is non-Nothing only for an LWPOLYLINE, so
                    ' old-style POLYLINE regions always take the extents-based layout with no
                    ' boundary clipping.
                    Dim ent As Entity = DirectCast(tr.GetObject(resSolid.Value(j).ObjectId, OpenMode.ForRead), Entity)
                    Dim solidEnt As Polyline = TryCast(ent, Polyline)

                    ' === GẮN XDATA THAM SỐ VÙNG ===
                    Dim wedgeZoneXData As String = ""
                    ' Only an AutoCAD Runtime exception from building or attaching the XData is
                    ' swallowed, so the region is still laid out. In that case wedgeZoneXData
                    ' keeps whatever value was assigned before the throw, and that value is
                    ' stamped on the blocks.
                    Try
                        If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.Zone IsNot Nothing Then
                            ' The zone settings object builds the parameter string from its own
                            ' fields plus the three panel values gathered below.
                            Dim currentZone = MyCommands._CaiDatGiaoWPF.Zone

                            ' Thu tu xuat = 150;350;0
                            Dim dt As Double = 150.0
                            Dim xa As Double = 350.0  ' Mặc định khoảng cách xà gồ phụ
                            Dim lx As Integer = 0     ' Mặc định loại xà gồ chính

                            ' When the wedge panel is missing, the 150 / 350 / 0 defaults go into
                            ' the string unchanged.
                            If MyCommands._GiaoNemWPF IsNot Nothing Then
                                ' A non-numeric entry keeps the 150 or 350 default.
                                If MyCommands._GiaoNemWPF.daysan_giao_nem IsNot Nothing Then dt = ToDouble(MyCommands._GiaoNemWPF.daysan_giao_nem.Text, dt)
                                If MyCommands._GiaoNemWPF.tbKCXGPhuSan IsNot Nothing Then xa = ToDouble(MyCommands._GiaoNemWPF.tbKCXGPhuSan.Text, xa)
                                ' SelectedIndex is passed as-is, so a combo box with nothing
                                ' selected contributes -1.
                                If MyCommands._GiaoNemWPF.cbXaGoLoaiChinhSan IsNot Nothing Then lx = MyCommands._GiaoNemWPF.cbXaGoLoaiChinhSan.SelectedIndex
                            End If

                            ' Sinh String XData sẵn một lần, truyền thẳng vào các block
                            wedgeZoneXData = currentZone.BuildXDataString(dt, xa, lx)
                        Else
                            ' This fixed string is used when no zone settings object exists, so
                            ' each block still carries a full parameter set.
                            wedgeZoneXData = "0;3300;150;18;100;50;350;0;250;1;0;1;0;0;0;0;0"
                        End If
                        ' The region's own boundary entity is tagged with the same string that
                        ' every prop and bar inserted for it carries under SanNemXDataRegAppName.
                        ZoneData.AttachParamXData(ent, tr, doc.Database, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                    ' ===========================================

                    ' ===================================================================
                    ' SUY RA HƯỚNG TỪ slabDir ĐÃ HỎI BÊN NGOÀI
                    ' ===================================================================
                    If ent IsNot Nothing AndAlso solidEnt IsNot Nothing AndAlso slabDir IsNot Nothing Then
                        ' The rotated layout is used only for LWPOLYLINE regions when a slab
                        ' direction was returned. The frame's origin is finalOrigin, its u axis is
                        ' finalDir and its v axis is finalPerpDir.
                        Dim finalDir As Vector3d = slabDir.Item1
                        Dim finalPerpDir As Vector3d = slabDir.Item2
                        Dim finalOrigin As Point3d = slabDir.Item3
                        ' This is the world angle of the u axis, used to rotate bars along u. For
                        ' example, a direction of (0.7071, 0.7071) gives π/4, and the v bars then
                        ' get π/4 + π/2.
                        Dim finalAngleChinh As Double = Math.Atan2(finalDir.Y, finalDir.X)
                        Dim finalAngleCon As Double = finalAngleChinh + Math.PI / 2.0

                        ' Khai báo tường minh kiểu List(Of Double) để tránh lỗi Option Strict On
                        Dim projU_list As New List(Of Double)()
                        Dim projV_list As New List(Of Double)()
                        For vIdx As Integer = 0 To solidEnt.NumberOfVertices - 1
                            Dim vPt As Point3d = solidEnt.GetPoint3dAt(vIdx)
                            Dim vec As Vector3d = vPt - finalOrigin
                            projU_list.Add(vec.X * finalDir.X + vec.Y * finalDir.Y)
                            projV_list.Add(vec.X * finalPerpDir.X + vec.Y * finalPerpDir.Y)
                        Next

                        Dim minU As Double = projU_list.Min()
                        Dim maxU As Double = projU_list.Max()
                        Dim minV As Double = projV_list.Min()
                        Dim maxV As Double = projV_list.Max()

                        ' widthU and widthV are the region's sizes along the chosen direction and
                        ' across it. They take the place of the world bounding box.
                        Dim widthU As Double = maxU - minU
                        Dim widthV As Double = maxV - minV

                        ' Regions narrower than 1100 on either axis keep their XData but get no
                        ' props or bars.
                        If widthU >= 1100 AndAlso widthV >= 1100 Then
                            ' --- Thu nhỏ biên để đặt giáo vào trong ---
                            Dim khoangCachBien As Double = 400.0
                            If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.Zone IsNot Nothing Then
                                khoangCachBien = MyCommands._CaiDatGiaoWPF.Zone.KhoangCachBien
                            End If
                            ' The edge distance is doubled to cover both sides. The reduced width
                            ' is only used to choose the bay steps; centring below still uses the
                            ' full width.
                            Dim inset As Double = khoangCachBien * 2
                            ' --- TÍNH LẠI STEP VÀ COUNT ĐỂ AUTO-CENTER (Bám tâm 2 hướng) ---
                            Dim grFinalStepsU As List(Of Double) = ScaffoldHelper.GetGridStepsWedge(buocGiaoIn, widthU - inset)
                            Dim actualCountU As Double = 0
                            For Each _stepVal In grFinalStepsU
                                actualCountU += _stepVal
                            Next
                            ' Any slack left after the steps is split equally on both sides.
                            ' Example: widthU 5000, inset 800 and steps summing to 4200 give
                            ' startU = minU + 400, so both margins are 400.
                            Dim startU As Double = minU + (widthU - actualCountU) / 2.0
                            ' The grid lines are the start plus each running sum, so there is one
                            ' more line than steps. grFinalStepsU(iu) is the bay between line iu
                            ' and line iu+1, and it sets the bar length drawn from node iu.
                            Dim gridULines As New List(Of Double) From {startU}
                            Dim currentU As Double = startU
                            For Each utbU In grFinalStepsU
                                currentU += utbU
                                gridULines.Add(currentU)
                            Next

                            ' The v axis repeats the u computation on widthV, so the grid is
                            ' centred in both directions independently.
                            Dim grFinalStepsV As List(Of Double) = ScaffoldHelper.GetGridStepsWedge(buocGiaoIn, widthV - inset)
                            Dim actualCountV As Double = 0
                            For Each _stepVal In grFinalStepsV
                                actualCountV += _stepVal
                            Next
                            Dim startV As Double = minV + (widthV - actualCountV) / 2.0
                            Dim gridVLines As New List(Of Double) From {startV}
                            Dim currentV As Double = startV
                            For Each utbV In grFinalStepsV
                                currentV += utbV
                                gridVLines.Add(currentV)
                            Next
                            ' --- KẾT THÚC AUTO-CENTER 2 HƯỚNG ---

                            ' --- CHÈN CẦU CHỐNG TẠI NÚT LƯỚI VÀ THANH GIẰNG NỐI NÚT KỀ ---
                            For iu As Integer = 0 To gridULines.Count - 1
                                For iv As Integer = 0 To gridVLines.Count - 1
                                    ' Each node is rebuilt from its (u, v) position in the same
                                    ' frame used for the projection. Its Z is then flattened to 0,
                                    ' so props sit in the XY plane whatever the frame origin's
                                    ' elevation.
                                    Dim nodeW As Point3d = finalOrigin + finalDir * gridULines(iu) + finalPerpDir * gridVLines(iv)
                                    Dim nodePt As New Point3d(nodeW.X, nodeW.Y, 0.0)
                                    ' Nodes outside the actual boundary are skipped entirely,
                                    ' including the bars that would start from them. This is what
                                    ' lets a non-rectangular region follow its outline.
                                    If Not ScaffoldHelper.IsPointInPolygon(nodePt, solidEnt) Then
                                        Continue For
                                    End If
                                    Dim nodeInHole As Boolean = False
                                    ' A node inside any hole gets neither a prop nor outgoing
                                    ' bars.
                                    For Each holePoly In danhSachLoThung
                                        If ScaffoldHelper.IsPointInPolygon(nodePt, holePoly) Then
                                            nodeInHole = True
                                            Exit For
                                        End If
                                    Next
                                    If Not nodeInHole Then
                                        ' The key rounds to two decimals. For example, (1234.567,
                                        ' 50.1) becomes "1234.57_50.10", so nodes that differ only
                                        ' by tiny floating error between regions collapse to one
                                        ' prop.
                                        Dim nodeKey As String = $"{Format(nodePt.X, "0.00")}_{Format(nodePt.Y, "0.00")}"
                                        ' The duplicate check guards only the prop. The bar checks
                                        ' below run whether or not this node was new, so a node
                                        ' shared by two regions can receive bars from each.
                                        If Not daChen.Contains(nodeKey) Then
                                            Dim blkId As ObjectId = ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, nodePt, 0.0, "VKW_GIAO_NUT", 1.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                            ' If the block cannot be inserted, a 35-diameter
                                            ' circle on the same layer marks the node instead. The
                                            ' key is recorded either way.
                                            If blkId = ObjectId.Null Then ScaffoldHelper.DrawCircle(nodePt, cauChongCircleDiameter, "VKW_GIAO_NUT")
                                            daChen.Add(nodeKey)
                                        End If
                                        ' Bars are drawn only toward the next line in each
                                        ' direction, so each grid edge is tried once, from its
                                        ' lower-index end.
                                        If iu < gridULines.Count - 1 Then
                                            Dim nextUW As Point3d = finalOrigin + finalDir * gridULines(iu + 1) + finalPerpDir * gridVLines(iv)
                                            Dim nextUPt As New Point3d(nextUW.X, nextUW.Y, 0.0)
                                            ' A u bar needs its far end inside the region and
                                            ' outside every hole, and the segment must not cross
                                            ' any hole outline. The start node has already passed
                                            ' these tests.
                                            If ScaffoldHelper.IsPointInPolygon(nextUPt, solidEnt) AndAlso Not danhSachLoThung.Any(Function(h) ScaffoldHelper.IsPointInPolygon(nextUPt, h) OrElse ScaffoldHelper.LineIntersectsPolygon(nodePt, nextUPt, h)) Then Call ScaffoldHelper.InsertWedgeBarBlock(grFinalStepsU(iu), nodePt, nextUPt, finalAngleChinh, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                        End If
                                        If iv < gridVLines.Count - 1 Then
                                            Dim nextVW As Point3d = finalOrigin + finalDir * gridULines(iu) + finalPerpDir * gridVLines(iv + 1)
                                            Dim nextVPt As New Point3d(nextVW.X, nextVW.Y, 0.0)
                                            ' This is the v direction, with the same tests. The
                                            ' bar length is the v bay grFinalStepsV(iv), and the
                                            ' bar is rotated to the perpendicular angle.
                                            If ScaffoldHelper.IsPointInPolygon(nextVPt, solidEnt) AndAlso Not danhSachLoThung.Any(Function(h) ScaffoldHelper.IsPointInPolygon(nextVPt, h) OrElse ScaffoldHelper.LineIntersectsPolygon(nodePt, nextVPt, h)) Then Call ScaffoldHelper.InsertWedgeBarBlock(grFinalStepsV(iv), nodePt, nextVPt, finalAngleCon, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                        End If
                                    End If
                                Next
                            Next
                        End If

                    ElseIf ent IsNot Nothing Then
                        ' In this layout the grid is built on the world-axis extents box of the
                        ' entity, whatever its shape or type.
                        Dim bounds As Extents3d = ent.GeometricExtents
                        Dim width_X As Double = bounds.MaxPoint.X - bounds.MinPoint.X
                        Dim width_Y As Double = bounds.MaxPoint.Y - bounds.MinPoint.Y

                        ' The same 1100 minimum on both axes applies as in the rotated layout.
                        If width_X >= 1100 AndAlso width_Y >= 1100 Then
                            ' --- THU NHỎ BIÊN TỰ ĐỘNG ---
                            Dim khoangCachBien As Double = 400.0
                            If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.Zone IsNot Nothing Then
                                khoangCachBien = MyCommands._CaiDatGiaoWPF.Zone.KhoangCachBien
                            End If
                            ' The inset only reduces the width offered to GetGridStepsWedge;
                            ' centring uses the full box width.
                            Dim inset As Double = khoangCachBien * 2
                            ' --- TÍNH LẠI STEP VÀ COUNT ĐỂ AUTO-CENTER (Bám tâm 2 hướng) ---
                            Dim grFinalStepsX As List(Of Double) = ScaffoldHelper.GetGridStepsWedge(buocGiaoIn, width_X - inset)
                            Dim actualCountX As Double = 0
                            For Each _stepVal In grFinalStepsX : actualCountX += _stepVal : Next
                            ' Centring works the same way as in the rotated layout, but in
                            ' absolute world X coordinates. With MinPoint.X 1000, width 5000 and
                            ' steps summing to 4200, the first line is at 1400.
                            Dim startX As Double = bounds.MinPoint.X + (width_X - actualCountX) / 2.0
                            Dim gridXLines As New List(Of Double)
                            gridXLines.Add(startX)
                            Dim currentX As Double = startX
                            For Each _st In grFinalStepsX : currentX += _st : gridXLines.Add(currentX) : Next

                            Dim grFinalStepsY As List(Of Double) = ScaffoldHelper.GetGridStepsWedge(buocGiaoIn, width_Y - inset)
                            Dim actualCountY As Double = 0
                            For Each _stepVal In grFinalStepsY : actualCountY += _stepVal : Next
                            ' gridYLines has one more entry than grFinalStepsY, and entry yi's bay
                            ' is grFinalStepsY(yi).
                            Dim startY As Double = bounds.MinPoint.Y + (width_Y - actualCountY) / 2.0
                            Dim gridYLines As New List(Of Double)
                            gridYLines.Add(startY)
                            Dim currentY As Double = startY
                            For Each _st In grFinalStepsY : currentY += _st : gridYLines.Add(currentY) : Next
                            ' --- KẾT THÚC AUTO-CENTER 2 HƯỚNG ---

                            Dim offsetX As Double = (width_X - actualCountX) / 2.0
                            Dim offsetY As Double = (width_Y - actualCountY) / 2.0

                            ' Các nút đã chèn cầu chống cho vùng này
                            Dim daChenMB As New HashSet(Of String)()

                            ' --- CHÈN CẦU CHỐNG TẠI NÚT LƯỚI VÀ THANH GIẰNG NỐI NÚT KỀ ---
                            For xi As Integer = 0 To gridXLines.Count - 1
                                Dim curX As Double = gridXLines(xi)
                                For yi As Integer = 0 To gridYLines.Count - 1
                                    Dim curY As Double = gridYLines(yi)
                                    Dim nodePt As New Point3d(curX, curY, 0.0)
                                    ' This uses the same two-decimal key format as the rotated
                                    ' layout and shares the daChen set, so props do not duplicate
                                    ' across regions or layouts.
                                    Dim nodeKey As String = $"{Format(curX, "0.00")}_{Format(curY, "0.00")}"
                                    Dim nodeInHole As Boolean = False
                                    If danhSachLoThung.Count > 0 Then
                                        For Each holePoly In danhSachLoThung
                                            If ScaffoldHelper.IsPointInPolygon(nodePt, holePoly) Then
                                                nodeInHole = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' Boundary clipping happens only in free-shape mode with an
                                    ' LWPOLYLINE. Otherwise every node of the extents grid is kept
                                    ' unless it falls in a hole, which suits rectangular regions.
                                    If bSanBienDang AndAlso solidEnt IsNot Nothing Then
                                        If Not ScaffoldHelper.IsPointInPolygon(nodePt, solidEnt) Then
                                            Continue For
                                        End If
                                    End If
                                    ' Nodes in a hole are skipped along with their bars. Bars run
                                    ' only toward the next line in each direction, so each edge is
                                    ' tried once.
                                    If Not nodeInHole Then
                                        If Not daChen.Contains(nodeKey) Then
                                            Dim blkId As ObjectId = ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, nodePt, 0.0, "VKW_GIAO_NUT", 1.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                            ' If the block cannot be inserted, a circle of
                                            ' diameter 35 marks the node instead.
                                            If blkId = ObjectId.Null Then ScaffoldHelper.DrawCircle(nodePt, cauChongCircleDiameter, "VKW_GIAO_NUT")
                                            daChen.Add(nodeKey)
                                            daChenMB.Add(nodeKey)
                                        End If
                                        If xi < gridXLines.Count - 1 Then
                                            Dim endPtX As New Point3d(gridXLines(xi + 1), curY, 0.0)
                                            Dim veThanhX As Boolean = True
                                            If danhSachLoThung.Count > 0 Then
                                                For Each holePoly In danhSachLoThung
                                                    ' An X bar is dropped if its far end lies in a hole
                                                    ' or the segment crosses a hole outline. This stops
                                                    ' bars from spanning an opening even when both nodes
                                                    ' are clear.
                                                    If ScaffoldHelper.IsPointInPolygon(endPtX, holePoly) OrElse ScaffoldHelper.LineIntersectsPolygon(nodePt, endPtX, holePoly) Then
                                                        veThanhX = False
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If veThanhX Then
                                                If bSanBienDang AndAlso solidEnt IsNot Nothing Then
                                                    ' In free-shape mode the far end must also lie
                                                    ' inside the region, matching the node clipping
                                                    ' above.
                                                    If Not ScaffoldHelper.IsPointInPolygon(endPtX, solidEnt) Then veThanhX = False
                                                End If
                                            End If
                                            ' X bars use rotation 0 and the bay length between the
                                            ' two grid lines.
                                            If veThanhX Then Call ScaffoldHelper.InsertWedgeBarBlock(grFinalStepsX(xi), nodePt, endPtX, 0.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                        End If
                                        If yi < gridYLines.Count - 1 Then
                                            Dim endPtY As New Point3d(curX, gridYLines(yi + 1), 0.0)
                                            Dim veThanhY As Boolean = True
                                            If danhSachLoThung.Count > 0 Then
                                                For Each holePoly In danhSachLoThung
                                                    If ScaffoldHelper.IsPointInPolygon(endPtY, holePoly) OrElse ScaffoldHelper.LineIntersectsPolygon(nodePt, endPtY, holePoly) Then
                                                        veThanhY = False
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If veThanhY Then
                                                If bSanBienDang AndAlso solidEnt IsNot Nothing Then
                                                    If Not ScaffoldHelper.IsPointInPolygon(endPtY, solidEnt) Then veThanhY = False
                                                End If
                                            End If
                                            ' Y bars use rotation π/2 and the Y bay
                                            ' grFinalStepsY(yi).
                                            If veThanhY Then Call ScaffoldHelper.InsertWedgeBarBlock(grFinalStepsY(yi), nodePt, endPtY, Math.PI / 2.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                        End If
                                    End If
                                Next
                            Next

                            ' =========================================================================
                            ' LAP CAU CHONG BU QUANH LO THUNG
                            ' =========================================================================
                            If danhSachLoThung.Count > 0 Then
                                ' The sizes are copied and sorted ascending. The fitting loops
                                ' below overwrite their choice on each match, so they end with the
                                ' largest size that fits.
                                Dim loiThungSizes As New List(Of Double)(parsedGridSizes)
                                loiThungSizes.Sort()
                                For Each holePoly In danhSachLoThung

                                    ' --- VONG AT NGANG ---
                                    For Each yVal In gridYLines
                                        ' For each horizontal grid line, the helper returns spans
                                        ' of the hole along that line. Item1 and Item2 are used as
                                        ' the span's X bounds A and B.
                                        Dim cungSpans = ScaffoldHelper.FindHoleIntersectionsAtAxis(holePoly, yVal, True)
                                        For Each cungPt In cungSpans
                                            Dim A As Double = cungPt.Item1
                                            Dim B As Double = cungPt.Item2
                                            ' Double.MinValue is a sentinel. It stays in place
                                            ' when no grid line lies left of A, and then no
                                            ' left-side prop is added.
                                            Dim cauNamTraiGan As Double = Double.MinValue
                                            For Each gx In gridXLines
                                                If gx < A AndAlso gx > cauNamTraiGan Then cauNamTraiGan = gx
                                            Next
                                            ' Lat trai: ben trai lo thung
                                            If cauNamTraiGan > Double.MinValue Then
                                                ' khoangTrong is the clear distance from the nearest
                                                ' grid line to the hole edge.
                                                Dim khoangTrong As Double = A - cauNamTraiGan
                                                Dim buocNR As Double = 0.0
                                                For Each oneStep In loiThungSizes
                                                    ' A size fits if it leaves at least 50 clearance.
                                                    ' For example, with sizes 600, 1000 and 1200 and a
                                                    ' gap of 1100, the limit is 1050, so 1000 is chosen
                                                    ' and the extra prop lands 1000 right of the grid
                                                    ' line.
                                                    If oneStep <= khoangTrong - 50 Then buocNR = oneStep
                                                Next
                                                If buocNR > 0.0 Then
                                                    ' The extra prop is stepped in from the grid line by
                                                    ' the chosen size. It is joined back to that line
                                                    ' with a bar block of the same length.
                                                    Dim chamTrai As Double = cauNamTraiGan + buocNR
                                                    Dim ptTrai = New Point3d(chamTrai, yVal, 0.0)
                                                    Dim crTrai As String = $"{Format(chamTrai, "0.00")}_{Format(yVal, "0.00")}"
                                                    If Not daChen.Contains(crTrai) Then
                                                        Call ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, ptTrai, 0.0, "VKW_GIAO_NUT", 1.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                                        daChen.Add(crTrai)
                                                        Call ScaffoldHelper.InsertWedgeBarBlock(buocNR, New Point3d(cauNamTraiGan, yVal, 0.0), ptTrai, 0.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                                    End If
                                                ElseIf khoangTrong >= 200 Then
                                                    ' When no size fits (gap under 650 for the default
                                                    ' sizes) but the gap is at least 200, the prop goes
                                                    ' at the midpoint instead. For a 400 gap that is 200
                                                    ' from the grid line.
                                                    Dim chamTrai As Double = cauNamTraiGan + khoangTrong / 2.0
                                                    Dim ptTrai = New Point3d(chamTrai, yVal, 0.0)
                                                    Dim crTrai As String = $"{Format(chamTrai, "0.00")}_{Format(yVal, "0.00")}"
                                                    If Not daChen.Contains(crTrai) Then
                                                        Call ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, ptTrai, 0.0, "VKW_GIAO_NUT", 1.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                                        daChen.Add(crTrai)
                                                        ' With no standard length available, a plain line on
                                                        ' layer VKW_GIAO_THANH (colour index 2) joins the
                                                        ' midpoint prop to the grid line instead of a bar
                                                        ' block.
                                                        Call ScaffoldHelper.DrawLine(New Point3d(cauNamTraiGan, yVal, 0.0), ptTrai, ScaffoldHelper.EnsureLayer("VKW_GIAO_THANH", 2))
                                                    End If
                                                End If
                                            End If

                                            ' Lat phai: ben phai lo thung
                                            Dim cauNamPhaiGan As Double = Double.MaxValue
                                            ' This mirrors the left side: the nearest grid line
                                            ' beyond B is found, and Double.MaxValue stays when
                                            ' there is none.
                                            For Each gx In gridXLines
                                                If gx > B AndAlso gx < cauNamPhaiGan Then cauNamPhaiGan = gx
                                            Next
                                            If cauNamPhaiGan < Double.MaxValue Then
                                                Dim khoangTrongPhai As Double = cauNamPhaiGan - B
                                                Dim buocNRPhai As Double = 0.0
                                                For Each oneStep In loiThungSizes
                                                    If oneStep <= khoangTrongPhai - 50 Then buocNRPhai = oneStep
                                                Next
                                                If buocNRPhai > 0.0 Then
                                                    ' The extra prop is stepped back from the right-hand
                                                    ' grid line toward the hole. Its bar runs from the
                                                    ' new prop to that line.
                                                    Dim chamPhai As Double = cauNamPhaiGan - buocNRPhai
                                                    Dim ptPhai = New Point3d(chamPhai, yVal, 0.0)
                                                    Dim crPhai As String = $"{Format(chamPhai, "0.00")}_{Format(yVal, "0.00")}"
                                                    If Not daChen.Contains(crPhai) Then
                                                        Call ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, ptPhai, 0.0, "VKW_GIAO_NUT", 1.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                                        daChen.Add(crPhai)
                                                        Call ScaffoldHelper.InsertWedgeBarBlock(buocNRPhai, ptPhai, New Point3d(cauNamPhaiGan, yVal, 0.0), 0.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                                    End If
                                                ElseIf khoangTrongPhai >= 200 Then
                                                    ' The midpoint fallback is measured from the hole
                                                    ' edge B, which lands on the same point as measuring
                                                    ' from the grid line.
                                                    Dim chamPhai As Double = B + khoangTrongPhai / 2.0
                                                    Dim ptPhai = New Point3d(chamPhai, yVal, 0.0)
                                                    Dim crPhai As String = $"{Format(chamPhai, "0.00")}_{Format(yVal, "0.00")}"
                                                    If Not daChen.Contains(crPhai) Then
                                                        Call ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, ptPhai, 0.0, "VKW_GIAO_NUT", 1.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                                        daChen.Add(crPhai)
                                                        Call ScaffoldHelper.DrawLine(ptPhai, New Point3d(cauNamPhaiGan, yVal, 0.0), ScaffoldHelper.EnsureLayer("VKW_GIAO_THANH", 2))
                                                    End If
                                                End If
                                            End If
                                        Next
                                    Next

                                    ' --- VONG AT DOC ---
                                    For Each xVal In gridXLines
                                        ' For each vertical grid line, the span bounds E and F are
                                        ' used as Y values along that line. This repeats the
                                        ' horizontal logic with X and Y swapped.
                                        Dim docSpans = ScaffoldHelper.FindHoleIntersectionsAtAxis(holePoly, xVal, False)
                                        For Each holeSpan In docSpans
                                            Dim E As Double = holeSpan.Item1
                                            Dim F As Double = holeSpan.Item2
                                            ' The nearest grid line below E is found, with the
                                            ' same Double.MinValue sentinel when there is none.
                                            Dim cauNamDoiGanDuoi As Double = Double.MinValue
                                            For Each gy In gridYLines
                                                If gy < E AndAlso gy > cauNamDoiGanDuoi Then cauNamDoiGanDuoi = gy
                                            Next
                                            ' Lat duoi: ben duoi lo thung
                                            If cauNamDoiGanDuoi > Double.MinValue Then
                                                Dim khoangTrongTren As Double = E - cauNamDoiGanDuoi
                                                Dim buocNR As Double = 0.0
                                                For Each oneStep In loiThungSizes
                                                    If oneStep <= khoangTrongTren - 50 Then buocNR = oneStep
                                                Next
                                                If buocNR > 0.0 Then
                                                    ' The extra prop goes above the lower grid line by
                                                    ' the largest fitting size. Its bar is rotated π/2.
                                                    Dim chamDoi As Double = cauNamDoiGanDuoi + buocNR
                                                    Dim ptTren = New Point3d(xVal, chamDoi, 0.0)
                                                    Dim crTren As String = $"{Format(xVal, "0.00")}_{Format(chamDoi, "0.00")}"
                                                    If Not daChen.Contains(crTren) Then
                                                        Call ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, ptTren, 0.0, "VKW_GIAO_NUT", 1.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                                        daChen.Add(crTren)
                                                        Call ScaffoldHelper.InsertWedgeBarBlock(buocNR, New Point3d(xVal, cauNamDoiGanDuoi, 0.0), ptTren, Math.PI / 2.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                                    End If
                                                ElseIf khoangTrongTren >= 200 Then
                                                    ' The midpoint fallback below the hole applies when
                                                    ' the gap is at least 200 but no size leaves 50
                                                    ' clearance.
                                                    Dim chamDoi As Double = cauNamDoiGanDuoi + khoangTrongTren / 2.0
                                                    Dim ptTren = New Point3d(xVal, chamDoi, 0.0)
                                                    Dim crTren As String = $"{Format(xVal, "0.00")}_{Format(chamDoi, "0.00")}"
                                                    If Not daChen.Contains(crTren) Then
                                                        Call ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, ptTren, 0.0, "VKW_GIAO_NUT", 1.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                                        daChen.Add(crTren)
                                                        Call ScaffoldHelper.DrawLine(New Point3d(xVal, cauNamDoiGanDuoi, 0.0), ptTren, ScaffoldHelper.EnsureLayer("VKW_GIAO_THANH", 2))
                                                    End If
                                                End If
                                            End If

                                            ' Lat tren: ben tren lo thung
                                            Dim cauNamDoiGanTren As Double = Double.MaxValue
                                            ' The nearest grid line above F is found;
                                            ' Double.MaxValue stays when no line lies above the
                                            ' hole.
                                            For Each gy In gridYLines
                                                If gy > F AndAlso gy < cauNamDoiGanTren Then cauNamDoiGanTren = gy
                                            Next
                                            If cauNamDoiGanTren < Double.MaxValue Then
                                                Dim khoangTrongDuoi As Double = cauNamDoiGanTren - F
                                                Dim buocNRDuoi As Double = 0.0
                                                For Each oneStep In loiThungSizes
                                                    If oneStep <= khoangTrongDuoi - 50 Then buocNRDuoi = oneStep
                                                Next
                                                If buocNRDuoi > 0.0 Then
                                                    ' The extra prop is stepped down from the upper grid
                                                    ' line, and the bar runs from the new prop up to
                                                    ' that line.
                                                    Dim chamDuoi As Double = cauNamDoiGanTren - buocNRDuoi
                                                    Dim ptDuoi = New Point3d(xVal, chamDuoi, 0.0)
                                                    Dim crDuoi As String = $"{Format(xVal, "0.00")}_{Format(chamDuoi, "0.00")}"
                                                    If Not daChen.Contains(crDuoi) Then
                                                        Call ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, ptDuoi, 0.0, "VKW_GIAO_NUT", 1.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                                        daChen.Add(crDuoi)
                                                        Call ScaffoldHelper.InsertWedgeBarBlock(buocNRDuoi, ptDuoi, New Point3d(xVal, cauNamDoiGanTren, 0.0), Math.PI / 2.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                                    End If
                                                ElseIf khoangTrongDuoi >= 200 Then
                                                    ' The midpoint fallback above the hole is measured
                                                    ' from the hole edge F.
                                                    Dim chamDuoi As Double = F + khoangTrongDuoi / 2.0
                                                    Dim ptDuoi = New Point3d(xVal, chamDuoi, 0.0)
                                                    Dim crDuoi As String = $"{Format(xVal, "0.00")}_{Format(chamDuoi, "0.00")}"
                                                    If Not daChen.Contains(crDuoi) Then
                                                        Call ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, ptDuoi, 0.0, "VKW_GIAO_NUT", 1.0, ZoneData.SanNemXDataRegAppName, wedgeZoneXData)
                                                        daChen.Add(crDuoi)
                                                        Call ScaffoldHelper.DrawLine(ptDuoi, New Point3d(xVal, cauNamDoiGanTren, 0.0), ScaffoldHelper.EnsureLayer("VKW_GIAO_THANH", 2))
                                                    End If
                                                End If
                                            End If
                                        Next
                                    Next
                                Next
                            End If
                        End If
                    End If

                Next
                ' This is the single commit for every region's XData, props, bars and lines placed
                ' through this transaction.
                tr.Commit()
            End Using

            ' dem counts all selected regions, including ones skipped for being too small.
            ed.WriteMessage($"{vbLf}>> DA VE XONG {dem} VUNG GIAO SAN!" & If(danhSachLoThung.Count > 0, $" (Đã tránh {danhSachLoThung.Count} lỗ thủng)", ""))
        Catch ex As System.Exception
            ' Only the exception message is shown. The uncommitted slab transaction has already
            ' been disposed by the Using block.
            ed.WriteMessage(vbLf & $"[ERROR]: {ex.Message}")
        End Try
    End Sub

End Module
End Namespace
