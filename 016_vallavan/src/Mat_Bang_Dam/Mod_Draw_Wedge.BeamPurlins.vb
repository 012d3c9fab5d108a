Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Wedge

    ''' <summary>
    ''' Gom cụm các điểm Beam (Để xác định vùng xà gồ ảo sinh ra).
    ''' Nếu khoảng khít X và Y nhỏ hơn BWIDTH + 2000, chúng đi chung 1 cụm (do 1 lần quét dọc Beam)
    ''' </summary>
    Private Function ClusterBeamNodes(nodes As List(Of Point3d), BWIDTH As Double) As List(Of List(Of Point3d))
        ' Flood-fill grouping: a node joins a cluster when it is within 2500 on one axis and
        ' within BWIDTH + 2000 on the other of any node already in that cluster, so chains of
        ' nodes merge transitively. For example, BWIDTH = 300 gives a limit of 2300. Every input
        ' node ends up in exactly one cluster, and an empty input returns an empty list.
        Dim clusters As New List(Of List(Of Point3d))()
        Dim remainingNodes As New List(Of Point3d)(nodes)
        Dim distYMax As Double = BWIDTH + 2000.0
        
        While remainingNodes.Count > 0
            Dim curNode = remainingNodes(0)
            remainingNodes.RemoveAt(0)
            
            Dim cluster As New List(Of Point3d) From {curNode}
            Dim queue As New List(Of Point3d) From {curNode}
            
            While queue.Count > 0
                Dim node = queue(0)
                queue.RemoveAt(0)
                
                Dim nextRemaining As New List(Of Point3d)
                For Each other In remainingNodes
                    Dim dx = Math.Abs(node.X - other.X)
                    Dim dy = Math.Abs(node.Y - other.Y)
                    ' Nếu tính cả theo trục góc thì quy đổi. Ở đây gom cùng trục chính
                    If (dx < 2500 AndAlso dy < distYMax) OrElse (dy < 2500 AndAlso dx < distYMax) Then
                        cluster.Add(other)
                        queue.Add(other)
                    Else
                        nextRemaining.Add(other)
                    End If
                Next
                ' Absorbed nodes are dropped from the pool here, so no node can be pulled into a
                ' second cluster.
                remainingNodes = nextRemaining
            End While
            clusters.Add(cluster)
        End While
        Return clusters
    End Function

    <CommandMethod("THXGDAM_SXCAD")>
    Public Sub RaiXaGoDam_Nem()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        mdl_Chung.SetupDrawingScale()
        Dim ed As Editor = doc.Editor

        Try
            ' --- BƯỚC 1: Đọc tham số từ UI WPF ---
            Dim xgcLen As Double = 1500.0
            Dim kcxg As Double = 300.0
            Dim rongDiTuong As Double = 150.0
            Dim soHangXG As Integer = 2
            Dim kc_TabString As String = "6000, 4000, 3000, 2000, 1000"

            If Not (MyCommands._GiaoNemWPF Is Nothing) Then
                xgcLen = ToDouble(MyCommands._GiaoNemWPF.tbDaiXGChinhDam.Text, xgcLen)
                kcxg = ToDouble(MyCommands._GiaoNemWPF.tbRongDam.Text, kcxg)
                rongDiTuong = ToDouble(MyCommands._GiaoNemWPF.tbKCXGPhuDam.Text, rongDiTuong)
                ' Index 0 means one row and index 1 means two rows. Nothing selected falls back to
                ' 2, and only the value 2 adds the second row.
                soHangXG = If(MyCommands._GiaoNemWPF.cbXaGoDam.SelectedIndex > -1, MyCommands._GiaoNemWPF.cbXaGoDam.SelectedIndex + 1, 2)
                kc_TabString = MyCommands._GiaoNemWPF.tbXaGoKhoSan.Text
            End If
            ' A zero or negative step would never advance currentV in the station loop below, so
            ' it is forced back to 150.
            If rongDiTuong <= 0 Then rongDiTuong = 150.0

            ' Định nghĩa trục và cấu trúc xà gồ
            Dim purlins As New List(Of ScaffoldHelper.PurlinDef)
            Dim valueList As List(Of Double) = ZoneData.ParseArray(kc_TabString)
            Dim colors As Integer() = {6, 4, 3, 2, 1, 5, 7, 8}
            For i As Integer = 0 To valueList.Count - 1
                Dim val As Double = valueList(i)
                If val > 0 Then
                    ' Colours follow the position in the typed list and cycle after 8. Skipped
                    ' entries still use up a colour slot.
                    purlins.Add(New ScaffoldHelper.PurlinDef(val, CShort(colors(i Mod colors.Length))))
                End If
            Next
            ' Longest first. Each length keeps the colour it was given above.
            purlins = purlins.OrderByDescending(Function(x) x.Length).ToList()

            ' Block names are built from the rounded length, so 1500.4 gives "XGC-50x100X1500".
            ' The insert step builds purlinStr the same way and must match.
            ScaffoldHelper.EnsurePurlinBlock("XGC-50x100X" & Math.Round(xgcLen, 0).ToString(), xgcLen, 50.0, 4)
            For Each p In purlins
                ScaffoldHelper.EnsurePurlinBlock("XGP-50x50X" & Math.Round(p.Length, 0).ToString(), p.Length, 50.0, p.Color)
            Next

            ' --- BƯỚC 2: Chọn đối tượng đề-ca Dầm (Để lấy XData : BEAM_SCAFFOLD_XDATA) ---
            Dim pso As New PromptSelectionOptions()
            pso.MessageForAdding = vbLf & ">> RAI XA GO DAM (NEM): Quet chon vung (Norlazo gom Giao va Tuyen Dam): "
            Dim psr As PromptSelectionResult = ed.GetSelection(pso)
            If psr.Status <> PromptStatus.OK Then Return

            Dim selectedLines As New List(Of ObjectId)()
            Dim selectedPileBlocks As New List(Of Point3d)()

            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                For i As Integer = 0 To psr.Value.Count - 1
                    Dim ent As Entity = DirectCast(tr.GetObject(psr.Value(i).ObjectId, OpenMode.ForRead), Entity)

                    ' Lọc ra Đường Dầm Sinh Xà Gồ
                    If (TypeOf ent Is Polyline OrElse TypeOf ent Is Line) AndAlso ZoneData.HasBeamScaffoldXData(ent) Then
                        selectedLines.Add(ent.ObjectId)
                    ElseIf TypeOf ent Is BlockReference Then
                        ' Lọc ra Node Ngã Ba, Ngã Tư, Cọc Chống Dầm
                        Dim br As BlockReference = DirectCast(ent, BlockReference)
                        Dim brName As String = br.Name.ToUpper()
                        If br.IsDynamicBlock Then
                            ' A dynamic block reference can point to an anonymous definition, so
                            ' the dynamic definition's name is used for matching.
                            Dim btr = DirectCast(tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                            brName = btr.Name.ToUpper()
                        End If
                        ' Cọc Chống Dầm (CHONGNEMMB, CHONGDAMB...) hoặc khối CHONGCONSOL dời đến
                        If brName.Contains("CHONGNEMMB") OrElse brName.Contains("CHONGDAMB") OrElse brName.Contains("SN_CHONG_DA") OrElse brName.Contains("CHONGCONSOL") Then
                            selectedPileBlocks.Add(br.Position)
                        End If
                    End If
                Next
                ' Read-only pass; committing just ends the transaction.
                tr.Commit()
            End Using

            If selectedLines.Count = 0 Then
                ed.WriteMessage(vbLf & ">> KHONG tim thay tuyen dam nao co danh dau XData trong vung chon! (Phai dung Pline/Line duoc sinh tu lenh VGD_SXCAD)")
                Return
            End If

            ' --- BƯỚC 3: Xử lý sinh xà gồ dọc theo Tuyến Dầm ---
            Dim linesPurlinCount As Integer = 0

            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                For i As Integer = 0 To selectedLines.Count - 1
                    Dim lineId As ObjectId = selectedLines(i)
                    Dim lineEnt As Entity = DirectCast(tr.GetObject(lineId, OpenMode.ForRead), Entity)
                    Dim bounds As Extents3d = lineEnt.GeometricExtents ' Lấy Bounds thay curve.StartPoint/EndPoint

                    ' Khai báo tạm Curve để tìm điểm gần nhất trên tuyến dầm
                    Dim curve2d As Curve = TryCast(lineEnt, Curve)
                    If curve2d Is Nothing Then Continue For

                    ' Tìm tất cả các Block Chóng Đóng Dọc (Nằm gần tuyến dầm này)
                    Dim connectedPilePoints As New List(Of Point3d)()
                    For Each p In selectedPileBlocks
                        ' Check rẻ tiền: Khoảng cách từ P tới đoạn Dầm này
                        mdl_ve.pt = p
                        ' With extend False, piles beyond the ends are measured to the nearest
                        ' endpoint.
                        Dim cp = curve2d.GetClosestPointTo(mdl_ve.pt, False)
                        ' Sai số cho phép (vd 1500) coi như p nằm tựa lên line
                        Dim distSq = Math.Sqrt((mdl_ve.pt.X - cp.X) * (mdl_ve.pt.X - cp.X) + (mdl_ve.pt.Y - cp.Y) * (mdl_ve.pt.Y - cp.Y))
                        ' Planar distance only, since Z is ignored. Piles within 1500 count as
                        ' resting on this beam.
                        If distSq < 1500 Then connectedPilePoints.Add(mdl_ve.pt)
                    Next

                    ' Beams with no nearby pile get no purlins.
                    If connectedPilePoints.Count = 0 Then Continue For ' Không có cọc thì không rải

                    ' Sắp xếp lại tọa độ (Xoay theo trục dầm để dễ chia nhóm)
                    Dim PT_BEAM_START = New Point3d
                    Dim PT_BEAM_END = New Point3d
                    If TypeOf lineEnt Is Line Then
                        Dim l As Line = DirectCast(lineEnt, Line)
                        PT_BEAM_START = l.StartPoint
                        PT_BEAM_END = l.EndPoint
                    ElseIf TypeOf lineEnt Is Polyline Then
                        Dim pl As Polyline = DirectCast(lineEnt, Polyline)
                        If pl.NumberOfVertices >= 2 Then
                            PT_BEAM_START = pl.GetPoint3dAt(0)
                            ' Only the first polyline segment defines the beam axis and length.
                            PT_BEAM_END = pl.GetPoint3dAt(1)
                        End If
                    End If
                    If PT_BEAM_START.Equals(Nothing) OrElse PT_BEAM_END.Equals(Nothing) Then Continue For
                    Dim BEAM_DIR As Vector3d = (PT_BEAM_END - PT_BEAM_START).GetNormal()
                    Dim BEAM_NORMAL As New Vector3d(-BEAM_DIR.Y, BEAM_DIR.X, 0) ' Pháp tuyến (Vuông góc)
                    Dim BEAM_ANGLE As Double = Math.Atan2(BEAM_DIR.Y, BEAM_DIR.X)
                    Dim PURLIN_ANGLE As Double = BEAM_ANGLE + (Math.PI / 2.0)

                    ' Hệ tọa độ mới: u thuộc trục dầm (chạy chiều dài), v thuộc trục Normal (Vuông góc)
                    Dim mappedPiles As New List(Of Tuple(Of Double, Double)) ' (u, v)
                    For Each p In connectedPilePoints
                        mdl_ve.pt = p
                        Dim vec = mdl_ve.pt - PT_BEAM_START
                        ' Projection onto the beam axis: u is the distance along the beam from the
                        ' start, and v is the signed offset to the left of the direction. For
                        ' example, start (0,0), end (1000,0) and pile (400,-200) give u = 400 and
                        ' v = -200.
                        Dim u = vec.X * BEAM_DIR.X + vec.Y * BEAM_DIR.Y
                        Dim v = vec.X * BEAM_NORMAL.X + vec.Y * BEAM_NORMAL.Y
                        mappedPiles.Add(Tuple.Create(u, v))
                    Next

                    ' Nhóm u của các cọc (Làm xà dọc đi qua)
                    Dim uGroups As New Dictionary(Of Double, List(Of Double))() ' Key = tâm u, Value = List v
                    For Each tp In mappedPiles
                        Dim foundKey As Double? = Nothing
                        For Each kv In uGroups.Keys
                            ' A pile joins the first group whose key is within 50 of its u. The
                            ' key stays at the first u seen, so the grouping depends on selection
                            ' order.
                            If Math.Abs(kv - tp.Item1) < 50 Then ' Sai số nhóm
                                foundKey = kv
                                Exit For
                            End If
                        Next
                        If foundKey.HasValue Then
                            uGroups(foundKey.Value).Add(tp.Item2)
                        Else
                            uGroups.Add(tp.Item1, New List(Of Double) From {tp.Item2})
                        End If
                    Next

                    ' Xếp danh sách từng cụm u theo thứ tự tăng dần
                    Dim sortedU As List(Of KeyValuePair(Of Double, List(Of Double))) = uGroups.OrderBy(Function(k) k.Key).ToList()

                    ' Tìm max min của U, tâm của V
                    Dim uList As List(Of Double) = mappedPiles.Select(Function(uv) uv.Item1).ToList()
                    Dim minU As Double = uList.Min()
                    Dim maxU As Double = uList.Max()
                    Dim vList As List(Of Double) = mappedPiles.Select(Function(uv) uv.Item2).ToList()
                    ' Midpoint of the v range, used as the centre line for both purlin types.
                    Dim commonV As Double = (vList.Min() + vList.Max()) / 2.0

                    ' XGC-50x100X (Rải thẳng dọc)
                    Dim purlinStr = "XGC-50x100X" & Math.Round(xgcLen, 0).ToString()
                    For Each g As KeyValuePair(Of Double, List(Of Double)) In sortedU
                        Dim uCenter As Double = g.Key ' Tâm xà trên trục dầm
                        ' The insertion point sits half a main-purlin length to the right of
                        ' commonV.
                        Dim vPurlin As Double = commonV - (xgcLen / 2.0)
                        Dim pAcuteBottom As Point3d = PT_BEAM_START + BEAM_DIR * uCenter + BEAM_NORMAL * vPurlin
                        ScaffoldHelper.InsertPurlinAngled(pAcuteBottom.X, pAcuteBottom.Y, purlinStr, PURLIN_ANGLE, 4)

                        If soHangXG = 2 Then
                            ' CỘNG THÊM 60 VÀO TỌA ĐỘ U ĐỂ TẠO HÀNG GẠCH GỐI SONG SONG
                            Dim du As Double = uCenter + 60.0
                            Dim p As Point3d = PT_BEAM_START + BEAM_DIR * du + BEAM_NORMAL * vPurlin
                            ScaffoldHelper.InsertPurlinAngled(p.X, p.Y, purlinStr, PURLIN_ANGLE, 4)
                        End If
                    Next

                    ' XGP-50x50X
                    Dim sortedUKeys As List(Of Double) = sortedU.Select(Function(g) g.Key).ToList()
                    Dim segBefore As Double = 0.0 ' Đoạn đầu dầm (U = 0)
                    ' Beam length measured along the first segment only.
                    Dim segAfter As Double = PT_BEAM_START.DistanceTo(PT_BEAM_END)


                    ' =========================================================================
                    ' XGP-50x50X (Rải ngang dọc theo chiều dầm với giãn cách đều)
                    ' =========================================================================
                    ' Khoảng cách giữa các xà gồ = khoảng cách xà gồ phụ dầm
                    ' Chạy trục V: commonV - width/2 => till commonV + width/2
                    Dim startV = commonV - (kcxg / 2.0)
                    Dim endV = commonV + (kcxg / 2.0)
                    
                    Dim vPoints As New List(Of Double)
                    Dim currentV = startV
                    ' Stations run from startV in steps of rongDiTuong. With kcxg = 300 and a step
                    ' of 150, the stations relative to commonV are -150, 0 and 150. With a step of
                    ' 200 they are -150 and 50, and endV is appended below.
                    While currentV <= endV
                        vPoints.Add(currentV)
                        currentV += rongDiTuong
                    End While
                    
                    ' Nếu có điểm rơi dư do chia ko, ta add điểm cuối cùng vào (Giữ Padding chóp mép dưới vk)
                    If vPoints.Count > 0 AndAlso Math.Abs(vPoints.Last() - endV) > 1.0 Then
                        vPoints.Add(endV)
                    End If

                    ' Rải xà gồ theo phương dọc với châm U cố định (Xà chéo)
                    For Each vp In vPoints
                        ScaffoldHelper.DrawPurlinRunAngled(segBefore, segAfter, sortedUKeys, vp, "XGP-50x50", purlins, PT_BEAM_START, BEAM_DIR, BEAM_NORMAL, BEAM_ANGLE, Nothing, Nothing)

                        ' This counts purlin runs, not beams.
                        linesPurlinCount += 1
                    Next

                Next
                tr.Commit()
            End Using

            ed.WriteMessage(vbLf & String.Format(">> DA RAI XONG XA GO {0} DAM", linesPurlinCount))
        Catch ex As System.Exception
            ' Any exception ends the whole command. The Using block disposes the open transaction
            ' without Commit.
            ed.WriteMessage(vbLf & String.Format("[ERROR_THXGDAM]: {0}", ex.Message))
        End Try

    End Sub


End Module
End Namespace
