' Places beam-support purlins on ringlock scaffolding in AutoCAD, and also holds the section
' commands and a block builder for ringlock standards. The purlin command reads sizes from the
' shared WPF panel when it is open and makes sure the purlin blocks it needs exist. It then asks
' the user for a selection that must contain both XData-marked beam lines and ringlock node
' blocks. For each beam line, nearby nodes are converted to coordinates along and across the
' line's first segment and grouped into rows. Main purlins are placed across the beam at each row,
' and runs of secondary purlins are laid along it. The two section commands choose a drawing path
' from CachMoi_Ring; the older path differs only in hiding the panel reference while it runs.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Controls

Imports sxcad.mdl_Chung
Imports sxcad.mdl_ve

Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Ringlock

    <CommandMethod("THXGDAM1_SXCAD")>
    Public Sub RaiXaGoDam_Ring()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        SetupDrawingScale()
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Try
            ' Defaults, in mm, used when the panel is not open or a field cannot be found.
            Dim ringDamWidth As Double = 1500.0 ' mm, Chieu dai xa go chinh dam
            Dim rongDamVung As Double = 300.0

            Dim khoangCachXG_Phu As Double = 150.0 ' mm, K / C 2 Xa go phu nhau (K01)

            Dim purlinLengths As String = "6000, 4000, 3000, 2000, 1000"
            Dim doXaGoDamChung As Boolean = False

            If MyCommands._GiaoRinglockWPF IsNot Nothing Then
                Dim txtChieuDai = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbDaiXGChinhDam"), TextBox)
                ' The value is only replaced when the text parses, so a bad entry keeps the
                ' default. The same applies to the two fields below.
                If txtChieuDai IsNot Nothing Then ringDamWidth = ToDouble(txtChieuDai.Text, ringDamWidth)

                Dim txtRong = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbRongDam"), TextBox)
                If txtRong IsNot Nothing Then rongDamVung = ToDouble(txtRong.Text, rongDamVung)

                Dim txtKC = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbKCXGPhuDam"), TextBox)
                If txtKC IsNot Nothing Then khoangCachXG_Phu = ToDouble(txtKC.Text, khoangCachXG_Phu)

                Dim txtXaGoKhoSan = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbXaGoKhoSan"), TextBox)
                ' The stock lengths are kept as raw text here; an empty or unreadable list falls
                ' back to the standard set inside ParsePurlinLengths.
                If txtXaGoKhoSan IsNot Nothing Then purlinLengths = txtXaGoKhoSan.Text

                Dim cbXaGoDam = TryCast(MyCommands._GiaoRinglockWPF.FindName("cbXaGoDam"), ComboBox)
                ' Only the second combo entry turns on doubled main purlins; any other index,
                ' including -1 for no selection, leaves them single.
                If cbXaGoDam IsNot Nothing Then doXaGoDamChung = (cbXaGoDam.SelectedIndex = 1)
            End If

            Dim precomputedDamPurlinLengths As List(Of ScaffoldHelper.PurlinDef) = ParsePurlinLengths(purlinLengths)

            Dim baseDamPurlinName As String = "XGP-50x50"


            For Each pDef In precomputedDamPurlinLengths
                ' One secondary purlin block is made per stock length, named by the rounded length
                ' (4000 gives XGP-50x50X4000). The base name is later passed with the same
                ' definitions to DrawPurlinRunAngled.
                ScaffoldHelper.EnsurePurlinBlock(baseDamPurlinName & "X" & Math.Round(pDef.Length, 0).ToString(), pDef.Length, 50.0, pDef.Color)
            Next

            Dim xdcChinhDamName = "XGC-50x100X" & Math.Round(ringDamWidth, 0).ToString() ' VD: "XGC-50x100X1500"
            ' The main purlin block is sized by the beam width, so a width of 1499.6 rounds into
            ' the name XGC-50x100X1500.
            ScaffoldHelper.EnsurePurlinBlock(xdcChinhDamName, ringDamWidth, 50.0, 4)

            Dim peBeam As New PromptSelectionOptions
            peBeam.MessageForAdding = vbLf & ">> RẢI XÀ GỒ DẦM RINGLOCK: Quét chọn vùng:"

            Dim selBeam = ed.GetSelection(peBeam)

            If selBeam.Status = PromptStatus.OK Then
                Dim selSet As New List(Of ObjectId)
                Dim ringNodes As New List(Of Point3d)

                Using tx As Transaction = db.TransactionManager.StartTransaction()
                    ' 1. Quét toàn bộ Object trong vùng chọn
                    For i As Integer = 0 To selBeam.Value.Count - 1
                        Dim ent = CType(tx.GetObject(selBeam.Value(i).ObjectId, OpenMode.ForRead), Entity)

                        ' Lọc Tuyến Ringlock (Chỉ lấy Đường Thẳng/Pline có XData Ringlock)
                        If (TypeOf ent Is Polyline OrElse TypeOf ent Is Line) AndAlso ZoneData.HasBeamScaffoldXData(ent) Then
                            selSet.Add(ent.ObjectId)
                        Else
                            ' Lọc Block re-bar (Khối Thép Tròn trắng) để lấy Tim làm tâm chốt xà gồ
                            If TypeOf ent Is BlockReference Then
                                Dim br As BlockReference = CType(ent, BlockReference)
                                Dim blkName As String = br.Name.ToUpper()
                                ' Retrieve the effective name for Anonymous Blocks
                                If br.IsDynamicBlock Then
                                    Dim btr As BlockTableRecord = CType(tx.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                                    blkName = btr.Name.ToUpper()
                                End If
                                If blkName.Contains("CHONGRINGMB") Then
                                    ' Only the insertion point is kept; these points are the
                                    ' ringlock nodes that decide where purlins go.
                                    ringNodes.Add(br.Position)
                                End If
                            End If
                        End If
                    Next
                    ' Nothing was modified, so committing only ends the read pass.
                    tx.Commit()
                End Using

                ' When no nodes are selected, the command ends without any message, unlike the
                ' missing-line case below.
                If ringNodes.Count = 0 Then
                    Return
                End If

                If selSet.Count = 0 Then
                    ed.WriteMessage(vbLf & ">> KHONG tim thay tuyen dam nao co danh dau XData trong vung chon! (Phai dung Pline/Line duoc sinh tu lenh VRD1_SXCAD)")
                    Return
                End If

                Using tx As Transaction = db.TransactionManager.StartTransaction()
                    ' 2 Duyệt chạy qua từng Đường (Pline Đơn)
                    For Each id As ObjectId In selSet
                        Dim ent = CType(tx.GetObject(id, OpenMode.ForRead), Entity)
                        Dim pS As Point3d = Nothing
                        Dim pE As Point3d = Nothing

                        ' Only the first segment of a polyline is used, so later vertices affect
                        ' neither the direction nor the length of the run.
                        If TypeOf ent Is Line Then
                            Dim ln = CType(ent, Line)
                            pS = ln.StartPoint
                            pE = ln.EndPoint
                        ElseIf TypeOf ent Is Polyline Then
                            Dim pl = CType(ent, Polyline)
                            If Not pl.NumberOfVertices < 2 Then
                                pS = pl.GetPoint3dAt(0)
                                pE = pl.GetPoint3dAt(1)
                            End If
                        End If

                        ' When a polyline has fewer than two vertices, it has no first segment,
                        ' so the polyline is skipped.
                        If Not (TypeOf ent Is Line OrElse (TypeOf ent Is Polyline AndAlso CType(ent, Polyline).NumberOfVertices >= 2)) Then Continue For

                        ' 3. Lọc riêng cho Đường Thẳng (Pline) Này: Tìm Các Tim Ringlock mọc trên Nó
                        Dim clonedNodes As New List(Of Point3d)
                        Dim curve As Curve = TryCast(ent, Curve)
                        If curve Is Nothing Then Continue For

                        For Each pt In ringNodes
                            ' False keeps the closest point on the curve itself, so a node beyond
                            ' an end is measured to that end rather than to the extended line.
                            Dim closeP As Point3d = curve.GetClosestPointTo(pt, False)
                            ' Distance is taken in plan, with Z ignored. Any node within 1500 mm
                            ' on either side counts for this line, so one node can serve several
                            ' nearby lines.
                            Dim dist As Double = Math.Sqrt(Math.Pow(pt.X - closeP.X, 2) + Math.Pow(pt.Y - closeP.Y, 2))
                            If dist < 1500.0 Then
                                clonedNodes.Add(pt)
                            End If
                        Next

                        If clonedNodes.Count = 0 Then Continue For

                        ' 4. Bắt đầu cho DrawNgang X
                        Dim vX As Vector3d = (pE - pS).GetNormal()
                        ' vY is vX turned 90 degrees anticlockwise in plan, giving the across-beam
                        ' axis.
                        Dim vY As New Vector3d(-vX.Y, vX.X, 0) ' Pháp tuyến
                        Dim angleRad As Double = Math.Atan2(vX.Y, vX.X)
                        Dim angleYRad As Double = angleRad + Math.PI / 2.0

                        ' 5. Tính X cục bộ
                        Dim nodeCoords As New List(Of Tuple(Of Double, Double)) ' X_local, Y_local
                        For Each pt In clonedNodes
                            Dim v As Vector3d = pt - pS
                            ' Dot products give the node's position along the line (locX) and
                            ' across it (locY), measured from pS. Example: for a line from (0,0)
                            ' to (0,1000), vX is (0,1) and vY is (-1,0), so node (200,400) maps to
                            ' locX 400 and locY -200.
                            Dim locX As Double = v.X * vX.X + v.Y * vX.Y
                            Dim locY As Double = v.X * vY.X + v.Y * vY.Y
                            nodeCoords.Add(Tuple.Create(locX, locY))
                        Next
                        ' 6. Gom nhóm theo Trục X
                        Dim clusters As New Dictionary(Of Double, List(Of Double))
                        ' A node joins the first row whose key lies within 50 mm of its locX. The
                        ' key stays at the first node's locX and is never averaged. Example: nodes
                        ' at 0, 40 and 80 give row 0 (holding 0 and 40) and row 80, because 80 is
                        ' 80 away from key 0.
                        For Each nc In nodeCoords
                            Dim key As Double? = Nothing
                            For Each k In clusters.Keys
                                If Math.Abs(k - nc.Item1) < 50 Then
                                    key = k
                                    Exit For
                                End If
                            Next
                            If key.HasValue Then
                                clusters(key.Value).Add(nc.Item2)
                            Else
                                clusters.Add(nc.Item1, New List(Of Double) From {nc.Item2})
                            End If
                        Next
                        ' Sorting by key puts the rows in order along the line; these become the
                        ' main purlin stations and the support points for the secondary runs.
                        Dim sortedPurlinCoords = clusters.OrderBy(Function(k) k.Key).ToList()

                        ' 7. Tính Y trung vị
                        Dim allX As List(Of Double) = nodeCoords.Select(Function(uv) uv.Item1).ToList()
                        Dim minLocX As Double = allX.Min()
                        Dim maxLocX As Double = allX.Max()
                        Dim allY As List(Of Double) = nodeCoords.Select(Function(uv) uv.Item2).ToList()
                        ' centerY is the midpoint of the nodes' spread across the line, not their
                        ' mean.
                        Dim centerY As Double = (allY.Min() + allY.Max()) / 2.0

                        ' 8. Đặt Xà Gồ Đỡ Dầm
                        For Each g In sortedPurlinCoords
                            Dim offsetX As Double = g.Key
                            ' Each main purlin is inserted half the beam width before centerY on
                            ' the across axis and rotated to angleYRad, so it lies across the
                            ' beam.
                            Dim offsetY As Double = centerY - ringDamWidth / 2.0

                            Dim ptInsert As Point3d = pS + vX * offsetX + vY * offsetY
                            ScaffoldHelper.InsertPurlinAngled(ptInsert.X, ptInsert.Y, xdcChinhDamName, angleYRad, 4)

                            If doXaGoDamChung Then
                                ' Dich qua 60mm de đè nhau
                                Dim ptInsert2 As Point3d = pS + vX * (offsetX + 60.0) + vY * offsetY
                                ScaffoldHelper.InsertPurlinAngled(ptInsert2.X, ptInsert2.Y, xdcChinhDamName, angleYRad, 4)
                            End If
                        Next

                        ' ------------------- NHÁNH 2: Vẽ Xà Gồ Phụ ------------------
                        Dim sortedXCoords As List(Of Double) = sortedPurlinCoords.Select(Function(g) g.Key).ToList()
                        Dim minX As Double = 0 ' 0 = Bắt đầu tại Điểm Đầu
                        ' The secondary runs cover the whole first segment, from pS at 0 to its
                        ' full length, and not just the span between the outermost rows.
                        Dim maxX As Double = pS.DistanceTo(pE)

                        ' Secondary purlins are spread over a band of width rongDamVung centred on
                        ' centerY.
                        Dim miniStart As Double = centerY - rongDamVung / 2.0
                        Dim miniEnd As Double = centerY + rongDamVung / 2.0
                        Dim cascadeDistances As New List(Of Double)

                        ' A step that is not positive gives only the two edges. Example:
                        ' centerY 0, width 300, step 200 gives -150 and 50. Since 50 is more than
                        ' 1 mm short of 150, the next check adds 150.
                        Do While miniStart <= miniEnd
                            cascadeDistances.Add(miniStart)
                            If khoangCachXG_Phu <= 0 Then Exit Do
                            miniStart += khoangCachXG_Phu ' step between secondary purlins
                        Loop
                        ' When the loop lands within 1 mm of the far edge, no extra run is added,
                        ' which avoids a near-duplicate. A negative band width never enters the
                        ' loop, so the list stays empty and no secondary purlins are drawn.
                        If cascadeDistances.Count > 0 AndAlso Math.Abs(cascadeDistances.Last() - miniEnd) > 1.0 Then
                            cascadeDistances.Add(miniEnd)
                        End If

                        For Each smalls In cascadeDistances
                            ' Each across-beam offset becomes one run along the line. The row
                            ' positions are passed as supports, together with the stock-length
                            ' definitions sorted longest first.
                            ScaffoldHelper.DrawPurlinRunAngled(minX, maxX, sortedXCoords, smalls, baseDamPurlinName, precomputedDamPurlinLengths, pS, vX, vY, angleRad, Nothing, Nothing)
                        Next
                    Next
                    tx.Commit()
                End Using
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are reported here; any other exception type leaves
            ' the command.
            ed.WriteMessage(vbLf & "[ERROR THXGDAM1]: " & ex.Message)
        End Try
    End Sub

    ' === HÀM GOM NHÓM NÚT (Clustering Theo Hai Trục) ===

    Private Function ClusterBeamNodes(nodes As List(Of Point3d), bwidth As Double) As List(Of List(Of Point3d))
        ' Groups plan points by flood fill. Two points link when they are under 2500 mm apart on
        ' one axis and under bwidth + 200 on the other, and links chain, so a cluster can stretch
        ' far. Example with bwidth 300: (0,0) and (2000,100) link, and (3000,0), too far from
        ' (0,0), still joins through (2000,100). Each point ends in exactly one cluster, and an
        ' empty input gives no clusters.
        Dim clusters As New List(Of List(Of Point3d))
        Dim unassigned As New List(Of Point3d)(nodes)
        Dim searchTol As Double = bwidth + 200.0 ' tim nhung nut nam ngoai tran dam

        Do While unassigned.Count > 0
            Dim newCluster As New List(Of Point3d) From {unassigned(0)}
            unassigned.RemoveAt(0)

            ' The queue holds members whose neighbours are still to be searched.
            Dim q As New Queue(Of Point3d)(newCluster)
            Do While q.Count > 0
                Dim current As Point3d = q.Dequeue()
                Dim trashList As New List(Of Point3d)
                For Each u In unassigned
                    Dim dx As Double = Math.Abs(current.X - u.X)
                    Dim dy As Double = Math.Abs(current.Y - u.Y)
                    If (dx < 2500 AndAlso dy < searchTol) OrElse (dy < 2500 AndAlso dx < searchTol) Then
                        newCluster.Add(u)
                        q.Enqueue(u)
                        trashList.Add(u)
                    End If
                Next
                ' Matches are removed only after the scan, so unassigned is not changed while it
                ' is being enumerated.
                For Each tr In trashList
                    unassigned.Remove(tr)
                Next
            Loop
            clusters.Add(newCluster)
        Loop
        Return clusters
    End Function

    ''' <summary>
    ''' Turns the stock-length text into purlin definitions, each with a colour index. Zero and
    ''' negative values are dropped, and duplicates are kept. The five standard lengths get their
    ''' own colours (6000 gives 6, 1000 gives 1, and so on), and any other length gets 6. If nothing
    ''' valid remains, the standard five are used instead. The result is sorted longest first.
    ''' </summary>
    Private Function ParsePurlinLengths(str As String) As List(Of ScaffoldHelper.PurlinDef)
        Dim defs As New List(Of ScaffoldHelper.PurlinDef)
        Dim tokens As List(Of Double) = ZoneData.ParseArray(str)
        For Each t As Double In tokens
            If t > 0 Then
                Dim col As Short = 6
                If t = 6000 Then col = 6
                If t = 4000 Then col = 4
                If t = 3000 Then col = 3
                If t = 2000 Then col = 2
                If t = 1000 Then col = 1

                defs.Add(New ScaffoldHelper.PurlinDef(t, col))
            End If
        Next

        If defs.Count = 0 Then
            defs = New List(Of ScaffoldHelper.PurlinDef) From {
                New ScaffoldHelper.PurlinDef(6000, 6),
                New ScaffoldHelper.PurlinDef(4000, 4),
                New ScaffoldHelper.PurlinDef(3000, 3),
                New ScaffoldHelper.PurlinDef(2000, 2),
                New ScaffoldHelper.PurlinDef(1000, 1)
            }
        End If

        Return defs.OrderByDescending(Function(p) p.Length).ToList()
    End Function

    <CommandMethod("MCSAN1_SXCAD")>
    Public Sub VeMatCatSan_Ring()
        ' CachMoi_Ring picks the drawing path; False here selects the slab section, and the beam
        ' command below passes True.
        If CachMoi_Ring Then
            DrawElevRinglock(False)
        Else
            DrawElevRinglock_Old(False)
        End If
    End Sub

    <CommandMethod("MCDAM1_SXCAD")>
    Public Sub VeMatCatDam_Ring()
        If CachMoi_Ring Then
            DrawElevRinglock(True)
        Else
            DrawElevRinglock_Old(True)
        End If
    End Sub

    Private Sub DrawElevRinglock_Old(is_dam As Boolean)
        ' The shared panel reference is cleared for the call and restored in Finally, even if
        ' drawing throws. Anything that reads MyCommands._GiaoRinglockWPF during DrawElevRinglock
        ' therefore finds Nothing.
        Dim wpfPtr As GiaoRinglockWPF = MyCommands._GiaoRinglockWPF
        MyCommands._GiaoRinglockWPF = Nothing
        Try
            DrawElevRinglock(is_dam)
        Finally
            MyCommands._GiaoRinglockWPF = wpfPtr
        End Try
    End Sub

    ' Dynamic block tạo ringlock khối sàn
    Private Sub EnsureRinglockGiaoBlock(height As Double)
        ' The name uses the rounded height, so heights that round alike share one definition. For
        ' example, 1499.6 and 1500.4 both map to CsGiaoRingLock1500, and the second call reuses
        ' the geometry drawn for the first.
        Dim blkName As String = "CsGiaoRingLock" & Math.Round(height, 0).ToString()

        ' Kích thước aluminium: 60mm (mỗi bên 30mm), node steel pipe Ø44: bán kính 22mm
        Dim w As Double = 60.0 ' chiều rộng đầy đủ (60mm)
        Dim hw As Double = w / 2.0 ' nửa chiều rộng (30mm) để insertion point nằm giữa

        ' Kiểm tra xem block đã tồn tại chưa
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        SetupDrawingScale()
        Using tx As Transaction = doc.TransactionManager.StartTransaction()
            ' The table is opened for write up front so a new record can be added in the same
            ' transaction. When the name already exists, the transaction is committed unchanged.
            Dim bt As BlockTable = CType(tx.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
            If bt.Has(blkName) Then
                tx.Commit()
                Return
            End If

            Dim btr As New Autodesk.AutoCAD.DatabaseServices.BlockTableRecord()
            btr.Name = blkName

            ' Insertion point ở giữa thanh ringlock theo chiều rộng
            ' Vẽ Cạnh rộng 60mm
            Dim outline As New Polyline
            outline.AddVertexAt(0, New Point2d(-hw, 0), 0, 0, 0)
            outline.AddVertexAt(1, New Point2d(hw, 0), 0, 0, 0)
            outline.AddVertexAt(2, New Point2d(hw, height), 0, 0, 0)
            outline.AddVertexAt(3, New Point2d(-hw, height), 0, 0, 0)
            outline.Closed = True
            outline.ColorIndex = 8
            btr.AppendEntity(outline)

            ' Vẽ Núm 44mm ống thép
            Dim nodeOutline As New Polyline
            ' The inner rectangle is 44 mm wide and inset 5 mm from both ends of the 60 mm outer
            ' outline.
            nodeOutline.AddVertexAt(0, New Point2d(-22, 5), 0, 0, 0)
            nodeOutline.AddVertexAt(1, New Point2d(22, 5), 0, 0, 0)
            nodeOutline.AddVertexAt(2, New Point2d(22, height - 5), 0, 0, 0)
            nodeOutline.AddVertexAt(3, New Point2d(-22, height - 5), 0, 0, 0)
            nodeOutline.Closed = True
            nodeOutline.ColorIndex = 8
            btr.AppendEntity(nodeOutline)

            ' Thanh ngang mỗi 500mm
            For h As Double = 500 To height Step 500
                ' Cross lines run from -55 to 55, wider than the outline, at every 500 mm from 500
                ' up to and including the height. A height of 1500 gives lines at 500, 1000 and
                ' 1500, and a height under 500 gives none.
                Dim diagLine As New Line(New Point3d(-55, h, 0), New Point3d(55, h, 0))
                diagLine.ColorIndex = 30
                btr.AppendEntity(diagLine)
            Next

            ' Adding the record to the table and registering it with the transaction lets the name
            ' check above find it on later calls.
            bt.Add(btr)
            tx.AddNewlyCreatedDBObject(btr, True)
            tx.Commit()
        End Using
    End Sub

End Module
End Namespace
