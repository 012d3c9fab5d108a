' Two AutoCAD commands draw ringlock scaffold parts into model space, each inside one transaction
' that is committed at the end, with Autodesk runtime exceptions reported on the command line.
' VRD1 takes selected beam axes and tags each with parameter XData, built from the settings window
' or a fixed fallback string. It then spaces cross positions symmetrically along the axis and
' inserts ledger blocks, bar blocks and two end dimensions. VTG1 maps selected scaffold blocks to
' brace blocks by name and groups their centres into X and Y grid lines. It then uses the cbPA
' pattern index and the cell helpers at the end to decide which scaffolds get a brace.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports quameLin.Tu_dong_hoa_Cau_hinh
Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Ringlock
    ''' <summary>
    ''' beamW stays 600 unless the parsed spacing list has an element; its half, distToCenter, is
    ''' the sideways offset of both ledger lines from each axis, so a width of 600 puts them 300
    ''' either side.
    ''' </summary>
    <CommandMethod("VRD1_VALLAVAN")>
    Public Sub VeGiaoDam_Ring()
        Dim mdoc As Document = Application.DocumentManager.MdiActiveDocument
        SetupDrawingScale()
        Dim db As Database = mdoc.Database
        Dim ed As Editor = mdoc.Editor

        Try
            EnsureRinglockBlocks()
            ScaffoldHelper.EnsureLayer("VRS_GRID", 7)

            ' --- LẤY THÔNG TIN TỪ UI ---
            Dim uiText As String = "600x1200"
            Dim beamW As Double = 600.0
            If MyCommands._GiaoRinglockWPF IsNot Nothing Then
                Dim cb = TryCast(MyCommands._GiaoRinglockWPF.FindName("cbBuocGiaoDam"), System.Windows.Controls.ComboBox)
                If cb IsNot Nothing AndAlso cb.Text IsNot Nothing Then uiText = cb.Text
            End If
            Dim arr As List(Of Double) = ZoneData.ParseArray(uiText)
            If arr.Count >= 1 Then beamW = arr(0)
            Dim distToCenter As Double = beamW / 2.0

            Dim cm As String = "ChongRingMB"
            Dim vgn4 As String = "RingGN1200MB"
            Dim vgn12 As String = "RingGN900MB"
            Dim vgn22 As String = "RingGN600MB"


            ' --- LẤY TỶ LỆ ĐẦU VÀO TỪ BLOCK GỐC ---
            Dim vgn4Ratio As Double = GetBlockInsRatio(db, vgn4)
            Dim vgn12Ratio As Double = GetBlockInsRatio(db, vgn12)
            Dim vgn22Ratio As Double = GetBlockInsRatio(db, vgn22)

            Dim pso As New PromptSelectionOptions() With {
                .MessageForAdding = vbLf & ">> Vẽ GIÁO DẦM RINGLOCK: Quét chọn trục dầm (Line/Pline):"}
            ' The filter also admits old-style POLYLINE entities, but those are not Polyline
            ' objects, so they reach the Else branch below and are skipped after being tagged.
            Dim filter As New SelectionFilter(New TypedValue() {
                New TypedValue(DxfCode.Start, "LINE,LWPOLYLINE,POLYLINE")})
            Dim psr As PromptSelectionResult = ed.GetSelection(pso, filter)
            If psr.Status <> PromptStatus.OK Then Return

            ' When Kiem_Tra_Ban_Quyen99 is False the window is shown modally and nothing is drawn;
            ' the transaction only runs when it is True.
            Dim wpf As New Active_main()
            If Not wpf.Kiem_Tra_Ban_Quyen99 Then
                Application.ShowModalDialog(wpf)
            Else
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    ' Every block and dimension for all selected axes goes into this one model
                    ' space record and is committed together; an escaping runtime exception
                    ' disposes the transaction uncommitted, so nothing is kept.
                    Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                    For i As Integer = 0 To psr.Value.Count - 1
                        Dim curveEnt As Entity = CType(tr.GetObject(psr.Value(i).ObjectId, OpenMode.ForRead), Entity)
                        ' Each axis is tagged before its geometry is checked, so axes later
                        ' skipped as unsupported or too short still carry this XData.
                        ZoneData.AttachBeamScaffoldXData(curveEnt, tr, mdoc.Database)

                        ' --- GẮN XDATA DAM RINGLOCK VÀO DẦM ---
                        Dim dmXData As String = ""
                        Try
                            If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.Zone IsNot Nothing Then
                                Dim z As ZoneData = MyCommands._CaiDatGiaoWPF.Zone
                                ' These defaults apply when the window or a given control is
                                ' missing.
                                Dim dmCao As Double = 500.0
                                Dim dmRong As Double = 300.0
                                Dim dmXg As Double = 1500.0
                                Dim dmKcXg As Double = 350.0
                                Dim dmXg_Go As Integer = 0

                                If MyCommands._GiaoRinglockWPF IsNot Nothing Then
                                    Dim tbCao As System.Windows.Controls.TextBox = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbCaoDam"), System.Windows.Controls.TextBox)
                                    ' The value is only replaced when the text parses, so a bad
                                    ' entry keeps the default.
                                    If tbCao IsNot Nothing Then dmCao = ToDouble(tbCao.Text, dmCao)

                                    Dim tbRong As System.Windows.Controls.TextBox = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbRongDam"), System.Windows.Controls.TextBox)
                                    If tbRong IsNot Nothing Then dmRong = ToDouble(tbRong.Text, dmRong)

                                    Dim tbXg As System.Windows.Controls.TextBox = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbDaiXGChinhDam"), System.Windows.Controls.TextBox)
                                    If tbXg IsNot Nothing Then dmXg = ToDouble(tbXg.Text, dmXg)

                                    Dim tbKcXg As System.Windows.Controls.TextBox = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbKCXGPhuDam"), System.Windows.Controls.TextBox)
                                    If tbKcXg IsNot Nothing Then dmKcXg = ToDouble(tbKcXg.Text, dmKcXg)

                                    Dim cbXaGoDam As System.Windows.Controls.ComboBox = TryCast(MyCommands._GiaoRinglockWPF.FindName("cbXaGoDam"), System.Windows.Controls.ComboBox)
                                    ' SelectedIndex is -1 when nothing is chosen, which keeps
                                    ' dmXg_Go at 0.
                                    If cbXaGoDam IsNot Nothing AndAlso cbXaGoDam.SelectedIndex >= 0 Then dmXg_Go = cbXaGoDam.SelectedIndex
                                End If

                                ' dmRong and dmXg are passed as text through the extra array,
                                ' formatted with the current culture by ToString.
                                dmXData = z.BuildXDataString(dmCao, dmKcXg, dmXg_Go, New String() {dmRong.ToString(), dmXg.ToString()})
                            Else
                                ' Used whenever the settings window or its zone is missing.
                                dmXData = "1;3300;500;18;100;50;350;0;250;1;0;1;0;0;0;0;0;300;1500"
                            End If
                            ZoneData.AttachParamXData(curveEnt, tr, mdoc.Database, ZoneData.DamRinglockXDataRegAppName, dmXData)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        End Try


                        Dim pt1 As Point3d
                        Dim pt2 As Point3d
                        ' For a polyline only its first segment, vertices 0 and 1, is used; later
                        ' vertices and any bulge are ignored.
                        If TypeOf curveEnt Is Line Then
                            Dim ln As Line = CType(curveEnt, Line)
                            pt1 = ln.StartPoint
                            pt2 = ln.EndPoint
                        ElseIf TypeOf curveEnt Is Polyline Then
                            Dim pl As Polyline = CType(curveEnt, Polyline)
                            If pl.NumberOfVertices < 2 Then Continue For
                            pt1 = pl.GetPoint3dAt(0)
                            pt2 = pl.GetPoint3dAt(1)
                        Else
                            Continue For
                        End If

                        ' Z is dropped so span, direction and every inserted point lie in the Z=0
                        ' plane even for an elevated axis.
                        pt1 = New Point3d(pt1.X, pt1.Y, 0)
                        pt2 = New Point3d(pt2.X, pt2.Y, 0)

                        Dim span As Double = pt1.DistanceTo(pt2)
                        ' Axes shorter than 1100 get no blocks or dimensions.
                        If span < 1100 Then Continue For

                        ' dirRight is dir turned 90° counterclockwise: for an axis along +X,
                        ' dirRight is +Y, so pL lands on the +Y side and pR on the -Y side;
                        ' rotAngle is the axis angle in radians.
                        Dim dir As Vector3d = (pt2 - pt1).GetNormal()
                        Dim dirRight As New Vector3d(-dir.Y, dir.X, 0)
                        Dim rotAngle As Double = Math.Atan2(dir.Y, dir.X)

                        ' usableSpan is what the steps may fill, e.g. span 6000 with the default
                        ' 400 gives 5200.
                        Dim innerOffset As Double = 400.0
                        If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.Zone IsNot Nothing Then
                            innerOffset = MyCommands._CaiDatGiaoWPF.Zone.KhoangCachBien
                        End If
                        Dim usableSpan As Double = span - (innerOffset * 2.0)

                        ' --- LẤY PHÂN ĐOẠN D1, D2... ---
                        Dim stepsList As List(Of Double) = GetGridStepsRinglock(uiText, usableSpan)
                        ' The steps are centred: the leftover span is split evenly into dL at both
                        ' ends. Example: span 6000 with four 1200 steps gives gridArchTot 4800, dL
                        ' 600 and positions 600, 1800, 3000, 4200, 5400; an empty step list gives
                        ' one position at span/2.
                        Dim gridArchTot As Double = 0
                        For Each s As Double In stepsList
                            gridArchTot += s
                        Next
                        Dim dL As Double = (span - gridArchTot) / 2.0
                        Dim currentD As Double = dL
                        Dim dPositions As New List(Of Double) From {currentD}
                        For Each stepVal As Double In stepsList
                            currentD += stepVal
                            dPositions.Add(currentD)
                        Next
                        ' --- VẼ ĐÀ NGANG RINGLOCK ---
                        For idxPos As Integer = 0 To dPositions.Count - 1
                            Dim currentDist As Double = dPositions(idxPos)
                            Dim pC As Point3d = pt1 + dir * currentDist

                            Dim pL As Point3d = pC + dirRight * distToCenter
                            Dim pR As Point3d = pC - dirRight * distToCenter

                            ' Vẽ Đà ngang
                            If bt.Has(cm) Then
                                Dim br1 As New BlockReference(New Point3d(pL.X, pL.Y, 0), bt(cm))
                                br1.Rotation = rotAngle
                                ' EnsureLayer's return value is used as the layer name.
                                br1.Layer = ScaffoldHelper.EnsureLayer("VK_GIAO_NUT", 1) ' Layer Đà ngang
                                btr.AppendEntity(br1)
                                tr.AddNewlyCreatedDBObject(br1, True)
                                Call ZoneData.AttachParamXData(br1, tr, mdoc.Database, ZoneData.DamRinglockXDataRegAppName, dmXData)

                                Dim br2 As New BlockReference(New Point3d(pR.X, pR.Y, 0), bt(cm))
                                br2.Rotation = rotAngle
                                br2.Layer = ScaffoldHelper.EnsureLayer("VK_GIAO_NUT", 1) ' Layer Đà ngang
                                btr.AppendEntity(br2)
                                tr.AddNewlyCreatedDBObject(br2, True)
                                Call ZoneData.AttachParamXData(br2, tr, mdoc.Database, ZoneData.DamRinglockXDataRegAppName, dmXData)
                            End If

                            ' grRotAngle points from pR to pL, i.e. along dirRight, which is
                            ' rotAngle plus 90°; for an axis along X it is π/2, and the bar of
                            ' length beamW spans the two sides.
                            Dim grRotAngle As Double = Math.Atan2(pL.Y - pR.Y, pL.X - pR.X)
                            InsertRingBarBlock(db, btr, tr, beamW, pR.X, pR.Y, grRotAngle, vgn4, vgn12, vgn22, vgn4Ratio, vgn12Ratio, vgn22Ratio, ZoneData.DamRinglockXDataRegAppName, dmXData)

                            If idxPos < dPositions.Count - 1 Then
                                ' stepsList(idxPos) is the gap from this position to the next, so
                                ' each side bar is exactly as long as the spacing it covers.
                                Dim stepVal As Double = stepsList(idxPos)
                                InsertRingBarBlock(db, btr, tr, stepVal, pL.X, pL.Y, rotAngle, vgn4, vgn12, vgn22, vgn4Ratio, vgn12Ratio, vgn22Ratio, ZoneData.DamRinglockXDataRegAppName, dmXData)
                                InsertRingBarBlock(db, btr, tr, stepVal, pR.X, pR.Y, rotAngle, vgn4, vgn12, vgn22, vgn4Ratio, vgn12Ratio, vgn22Ratio, ZoneData.DamRinglockXDataRegAppName, dmXData)
                            End If
                        Next

                        ' --- VẼ KÍCH THƯỚC DÀI irong cho giáo đầm ---
                        Try
                            ' The two dimensions measure the end margins dL, from pt1 to the first
                            ' position and from the last position (span - dL) to pt2. Both sit on
                            ' the dirRight side, distToCenter + 150 out, which is 450 for a beam
                            ' width of 600.
                            Dim pt_n As Point3d = pt1 + dir * dL
                            Dim pt_m As Point3d = pt1 + dir * (span - dL)
                            Dim offset_val As Double = distToCenter + 150.0
                            Dim dimPos1 As Point3d = pt1 + dir * (dL / 2.0) + dirRight * offset_val
                            ' pt_m + dir * dL/2 is the midpoint of the second margin, mirroring
                            ' dimPos1 on the first.
                            Dim dimPos2 As Point3d = pt_m + dir * (dL / 2.0) + dirRight * offset_val
                            Dim dim1 As New AlignedDimension()
                            dim1.XLine1Point = pt1
                            dim1.XLine2Point = New Point3d(pt_n.X, pt_n.Y, 0)
                            dim1.DimLinePoint = New Point3d(dimPos1.X, dimPos1.Y, 0)
                            dim1.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                            dim1.ColorIndex = 1
                            ' When no current style id is set, the dimension keeps the database's
                            ' default style.
                            If CURRENT_DIMSTYLE_ID <> ObjectId.Null Then dim1.DimensionStyle = CURRENT_DIMSTYLE_ID
                            btr.AppendEntity(dim1)
                            tr.AddNewlyCreatedDBObject(dim1, True)
                            Dim dim2 As New AlignedDimension()
                            dim2.XLine1Point = New Point3d(pt_m.X, pt_m.Y, 0)
                            dim2.XLine2Point = pt2
                            dim2.DimLinePoint = New Point3d(dimPos2.X, dimPos2.Y, 0)
                            dim2.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                            dim2.ColorIndex = 1
                            If CURRENT_DIMSTYLE_ID <> ObjectId.Null Then dim2.DimensionStyle = CURRENT_DIMSTYLE_ID
                            btr.AppendEntity(dim2)
                            tr.AddNewlyCreatedDBObject(dim2, True)
                        Catch
                        End Try
                    Next
                    tr.Commit()
                End Using
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ed.WriteMessage($"{vbLf}[ERROR VRD1]: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' VTG1 has no selection filter; only block references are collected as scaffolds.
    ''' </summary>
    <CommandMethod("VTG1_VALLAVAN")>
    Public Sub VeGiangCheo_Ring()
        Dim mdoc As Document = Application.DocumentManager.MdiActiveDocument
        SetupDrawingScale()
        Dim db As Database = mdoc.Database
        Dim ed As Editor = mdoc.Editor
        Try
            EnsureRinglockBlocks()

            ' --- TÊN CÁC BLOCK VẼ GIẰNG CHÉO ---
            Dim vCheo1200 As String = "RingGC1200MB"
            Dim vCheo900 As String = "RingGC900MB"
            Dim vCheo600 As String = "RingGC600MB"

            ' --- LẤY TÙY CHỌN PHƯƠNG ÁN THI CÔNG ---
            Dim pa_Go As Integer = 0
            If MyCommands._GiaoRinglockWPF IsNot Nothing Then
                Dim cbPA As System.Windows.Controls.ComboBox = TryCast(MyCommands._GiaoRinglockWPF.FindName("cbPA"), System.Windows.Controls.ComboBox)
                If cbPA IsNot Nothing AndAlso cbPA.SelectedIndex >= 0 Then pa_Go = cbPA.SelectedIndex
            End If

            ' --- QUÉT CHỌN GIÁO ---
            Dim pso As New PromptSelectionOptions() With {
                .MessageForAdding = vbLf & ">> Vẽ GIẰNG CHÉO RINGLOCK: Quét chọn giáo (Block + Pline):"}
            Dim psr As PromptSelectionResult = ed.GetSelection(pso)
            If psr.Status <> PromptStatus.OK Then Return

            Dim scaffoldsData As New List(Of Object())
            Dim plineIds As New List(Of ObjectId)()

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

                ' --- THU THẬP DỮ LIỆU ---
                For i As Integer = 0 To psr.Value.Count - 1
                    Dim ent As Entity = CType(tr.GetObject(psr.Value(i).ObjectId, OpenMode.ForRead), Entity)

                    If TypeOf ent Is Polyline OrElse TypeOf ent Is Line Then
                        plineIds.Add(ent.ObjectId)
                    ElseIf TypeOf ent Is BlockReference Then
                        Dim br As BlockReference = CType(ent, BlockReference)
                        Dim bName As String = br.Name.ToUpper()
                        ' A dynamic block reference may point to an anonymous definition, so the
                        ' name is read from its dynamic block record instead.
                        If br.IsDynamicBlock Then
                            Dim dynRecord As BlockTableRecord = CType(tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                            bName = dynRecord.Name.ToUpper()
                        End If

                        ' Bounds are world-axis extents; a block no wider than 300 in both X and Y
                        ' is ignored.
                        If Not ent.Bounds.HasValue Then Continue For
                        Dim w As Double = ent.Bounds.Value.MaxPoint.X - ent.Bounds.Value.MinPoint.X
                        Dim h As Double = ent.Bounds.Value.MaxPoint.Y - ent.Bounds.Value.MinPoint.Y
                        Dim maxLen As Double = Math.Max(w, h)
                        If maxLen <= 300 Then Continue For

                        Dim targetBlockName As String = Nothing
                        ' Later checks overwrite earlier ones, so a name containing both "1200"
                        ' and "600" maps to the 600 brace.
                        If bName.Contains("1200") Then targetBlockName = vCheo1200
                        If bName.Contains("900") OrElse bName.Contains("850") Then targetBlockName = vCheo900
                        If bName.Contains("600") OrElse bName.Contains("550") Then targetBlockName = vCheo600

                        If targetBlockName Is Nothing Then Continue For

                        ' The brace is placed at the bounding-box centre, not at the scaffold's
                        ' insertion point.
                        Dim cx As Double = (ent.Bounds.Value.MinPoint.X + ent.Bounds.Value.MaxPoint.X) / 2.0
                        Dim cy As Double = (ent.Bounds.Value.MinPoint.Y + ent.Bounds.Value.MaxPoint.Y) / 2.0

                        Dim ang As Double = br.Rotation
                        ' A scaffold counts as horizontal when its rotation is within about 11.5°
                        ' of 0 or 180°.
                        Dim isHorizontal As Boolean = (Math.Abs(Math.Sin(ang)) < 0.2)

                        ' Tuple layout: 0 centre X, 1 centre Y, 2 rotation, 3 brace block name, 4
                        ' horizontal flag.
                        scaffoldsData.Add(New Object() {cx, cy, ang, targetBlockName, isHorizontal})
                    End If
                Next

                If scaffoldsData.Count = 0 Then
                    tr.Commit()
                    Return
                End If

                ' --- XÁC ĐỊNH TẦNG ---
                Dim hLevels As New List(Of Double)
                Dim vLevels As New List(Of Double)
                ' Horizontal scaffolds give their Y to vLevels and all others give their X to
                ' hLevels, so vLevels are row lines along Y and hLevels are column lines along X.
                For Each data As Object() In scaffoldsData
                    If CBool(data(4)) Then
                        vLevels.Add(CDbl(data(1)))
                    Else
                        hLevels.Add(CDbl(data(0)))
                    End If
                Next

                hLevels = GetUniqueLevels(hLevels)
                vLevels = GetUniqueLevels(vLevels)
                ' GetUniqueLevels never returns Nothing, so an empty list (e.g. every scaffold
                ' horizontal) makes the count -1.
                Dim maxR As Integer = If(hLevels IsNot Nothing, hLevels.Count - 1, 0)
                Dim maxC As Integer = If(vLevels IsNot Nothing, vLevels.Count - 1, 0)

                Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                ' --- SINH GIẰNG CHÉO ---
                For Each data As Object() In scaffoldsData
                    Dim sx As Double = CDbl(data(0))
                    Dim sy As Double = CDbl(data(1))
                    Dim sAng As Double = CDbl(data(2))
                    Dim targetBlk As String = CStr(data(3))
                    Dim isHoriz As Boolean = CBool(data(4))

                    Dim insertBrace As Boolean = False

                    If pa_Go = 0 Then
                        insertBrace = True
                    ElseIf pa_Go = 1 Then
                        If isHoriz Then
                            ' A horizontal scaffold must sit within 100 of a Y line; nearLevel is
                            ' that line and spanIdx the X interval holding its centre. The cells
                            ' on either side of the line are rows nearLevel-1 and nearLevel, and
                            ' the column checks use maxR.
                            Dim nearLevel As Integer = GetExactIndex(sy, vLevels)
                            Dim spanIdx As Integer = GetSpanIndex(sx, hLevels)
                            If nearLevel >= 0 Then
                                insertBrace = Not ((Not IsOuterBoundary(nearLevel, spanIdx, True, maxC, maxR)) AndAlso (Not IsOldRedCell(nearLevel - 1, spanIdx, maxC, maxR))) OrElse IsOldRedCell(nearLevel, spanIdx, maxC, maxR)
                            End If
                        Else
                            ' The vertical case swaps roles: nearLevel indexes the X lines and
                            ' spanIdx the Y interval, so the index arguments are passed in swapped
                            ' order.
                            Dim nearLevel As Integer = GetExactIndex(sx, hLevels)
                            Dim spanIdx As Integer = GetSpanIndex(sy, vLevels)
                            If nearLevel >= 0 Then
                                insertBrace = Not ((Not IsOuterBoundary(spanIdx, nearLevel, False, maxC, maxR)) AndAlso (Not IsOldRedCell(spanIdx, nearLevel - 1, maxC, maxR))) OrElse IsOldRedCell(spanIdx, nearLevel, maxC, maxR)
                            End If
                        End If
                    ElseIf pa_Go = 2 Then
                        ' midRow is (maxR - 1) \ 2, so maxR 3 or 4 both give 1; zero lines give 0.
                        Dim midRow As Integer = If(maxR > 0, (maxR - 1) \ 2, 0)
                        Dim midCol As Integer = If(maxC > 0, (maxC - 1) \ 2, 0)
                        If isHoriz Then
                            Dim nearLevel As Integer = GetExactIndex(sy, vLevels)
                            Dim spanIdx As Integer = GetSpanIndex(sx, hLevels)
                            If nearLevel >= 0 Then
                                ' A brace is drawn when either cell beside the line lies in the
                                ' middle row or column band.
                                insertBrace = IsCrossCell(nearLevel - 1, spanIdx, midCol, midRow, maxC, maxR) OrElse IsCrossCell(nearLevel, spanIdx, midCol, midRow, maxC, maxR)
                            End If
                        Else
                            Dim nearLevel As Integer = GetExactIndex(sx, hLevels)
                            Dim spanIdx As Integer = GetSpanIndex(sy, vLevels)
                            If nearLevel >= 0 Then
                                insertBrace = IsCrossCell(spanIdx, nearLevel - 1, midCol, midRow, maxC, maxR) OrElse IsCrossCell(spanIdx, nearLevel, midCol, midRow, maxC, maxR)
                            End If
                        End If
                    ElseIf pa_Go = 3 Then
                        If isHoriz Then
                            Dim nearLevel As Integer = GetExactIndex(sy, vLevels)
                            Dim spanIdx As Integer = GetSpanIndex(sx, hLevels)
                            If nearLevel >= 0 Then
                                Dim isOpt4Prev As Boolean = IsOpt4Cell(nearLevel - 1, spanIdx, maxC, maxR)
                                Dim isOpt4Curr As Boolean = IsOpt4Cell(nearLevel, spanIdx, maxC, maxR)
                                ' Xor braces only lines separating an IsOpt4Cell cell from one
                                ' that is not, tracing the borders between alternating rings.
                                insertBrace = isOpt4Prev Xor isOpt4Curr
                            End If
                        Else
                            Dim nearLevel As Integer = GetExactIndex(sx, hLevels)
                            Dim spanIdx As Integer = GetSpanIndex(sy, vLevels)
                            If nearLevel >= 0 Then
                                Dim isOpt4Prev As Boolean = IsOpt4Cell(spanIdx, nearLevel - 1, maxC, maxR)
                                Dim isOpt4Curr As Boolean = IsOpt4Cell(spanIdx, nearLevel, maxC, maxR)
                                insertBrace = isOpt4Prev Xor isOpt4Curr
                            End If
                        End If
                    End If

                    If insertBrace Then
                        ' Each possible target name contains one of the three sizes, so one of the
                        ' EnsureLayer layers replaces this initial value.
                        Dim lyr As String = "VK_GIAO_OTHER"
                        If targetBlk.Contains("1200") Then lyr = ScaffoldHelper.EnsureLayer("VK_GIAO_1200", 1)
                        If targetBlk.Contains("900") Then lyr = ScaffoldHelper.EnsureLayer("VK_GIAO_900", 3)
                        If targetBlk.Contains("600") Then lyr = ScaffoldHelper.EnsureLayer("VK_GIAO_600", 4)
                        If bt.Has(targetBlk) Then
                            Dim br As New BlockReference(New Point3d(sx, sy, 0), bt(targetBlk))
                            br.Rotation = sAng
                            br.Layer = lyr
                            btr.AppendEntity(br)
                            tr.AddNewlyCreatedDBObject(br, True)
                        End If
                    End If
                Next

                tr.Commit()
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ed.WriteMessage(vbLf & "[ERROR VTG1]: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sorts the caller's list in place, then keeps a value only when it is more than 100 from the
    ''' last kept one. Example: 0, 80, 160, 1200 yields 0, 160, 1200, since 80 merges into 0 but 160
    ''' does not.
    ''' </summary>
    Private Function GetUniqueLevels(vals As List(Of Double)) As List(Of Double)
        If vals Is Nothing OrElse vals.Count = 0 Then Return New List(Of Double)()
        vals.Sort()
        Dim uniq As New List(Of Double) From {vals(0)}
        For i As Integer = 1 To vals.Count - 1
            If Math.Abs(vals(i) - uniq.Last()) > 100.0 Then uniq.Add(vals(i))
        Next
        Return uniq
    End Function

    ''' <summary>
    ''' The first level within 100 wins; -1 means no match, and callers then leave insertBrace
    ''' False.
    ''' </summary>
    Private Function GetExactIndex(val As Double, levels As List(Of Double)) As Integer
        If levels Is Nothing Then Return -1
        For i As Integer = 0 To levels.Count - 1
            If Math.Abs(val - levels(i)) < 100.0 Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns the interval between levels(i) and levels(i+1) that holds val, clamped to
    ''' 0..Count-2. Example: levels 0, 1200, 2400, 3600 give 1 for 1800, 2 for 5000 and 0 for -50.
    ''' </summary>
    Private Function GetSpanIndex(val As Double, levels As List(Of Double)) As Integer
        If levels Is Nothing OrElse levels.Count < 2 Then Return 0
        Dim spanIdx As Integer = 0
        While spanIdx + 2 < levels.Count AndAlso val > levels(spanIdx + 1)
            spanIdx += 1
        End While
        Return spanIdx
    End Function

    ''' <summary>
    ''' Valid cells are rows 0..maxR-1 and columns 0..maxC-1; a cell qualifies when its row is even
    ''' or the last one and its column is even or the last one. Out-of-range indices, such as -1
    ''' from nearLevel - 1, give False.
    ''' </summary>
    Private Function IsOldRedCell(sr As Integer, sc As Integer, maxR As Integer, maxC As Integer) As Boolean
        If sr >= 0 AndAlso sr < maxR AndAlso sc >= 0 AndAlso sc < maxC Then
            If sr Mod 2 = 0 OrElse sr = maxR - 1 Then Return (sc Mod 2 = 0 OrElse sc = maxC - 1)
        End If
        Return False
    End Function

    Private Function IsOuterBoundary(nr As Integer, nc As Integer, isH As Boolean, maxR As Integer, maxC As Integer) As Boolean
        If isH Then Return (nr = 0 OrElse nr = maxR)
        Return (nc = 0 OrElse nc = maxC)
    End Function

    ''' <summary>
    ''' Out-of-range cells, including index -1, return False; otherwise the cell is on the middle
    ''' row or the middle column.
    ''' </summary>
    Private Function IsCrossCell(sr As Integer, sc As Integer, midRow As Integer, midCol As Integer, maxR As Integer, maxC As Integer) As Boolean
        If sr >= 0 AndAlso sr < maxR AndAlso sc >= 0 AndAlso sc < maxC Then
            Return (sr = midRow OrElse sc = midCol)
        End If
        Return False
    End Function

    ''' <summary>
    ''' offset is the cell's ring depth from the nearest grid edge; even rings return True. In a 4×4
    ''' cell grid the outer ring (offset 0) is True and the inner 2×2 (offset 1) is False.
    ''' </summary>
    Private Function IsOpt4Cell(sr As Integer, sc As Integer, maxR As Integer, maxC As Integer) As Boolean
        If sr >= 0 AndAlso sr < maxR AndAlso sc >= 0 AndAlso sc < maxC Then
            Dim offset As Integer = Math.Min(Math.Min(sr, sc), Math.Min(maxR - 1 - sr, maxC - 1 - sc))
            Return (offset Mod 2 = 0)
        End If
        Return False
    End Function
End Module
End Namespace
