' Builds 3D scaffold solids in model space from a picked 2D scaffold layout through the
' TAO3DGIAO_SXCAD command. Sizes come from the open palettes and from parameter XData on picked
' outlines. The picked entities are sorted into prop nodes, braces, purlins, beam centre lines and
' formwork blocks, and everything is then built in one write transaction. Each node gets a base
' jack, standard column segments from ComputeStack3D and GetBars3D, a top jack and a U-head.
' Braces repeat at levels derived from the slab-node stack, and purlins and extruded formwork sit
' at elevations subtracted down from the storey height. Every repeated part is a block definition
' that Ensure3DBlock makes once from CreateBox or CreateCylinder and that is then inserted with
' VALLAVAN_3D_GIAO XData.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Colors
Imports System.Text.RegularExpressions
Imports sxcad.sxCAD.Commands

Namespace Mat_Bang_Dam
''' <summary>
''' Holds the command and its private geometry helpers. All working state lives in locals of the
''' command, so only block definitions and layers left in the drawing carry over between runs.
''' </summary>
Public Module cmd3DGiao

    ''' <summary>
    ''' Runs in three phases. It classifies the selection and gathers sizes in read-only
    ''' transactions, then decides for each node whether it stands under a beam, then creates
    ''' definitions and inserts in one transaction.
    ''' </summary>
    <CommandMethod("TAO3DGIAO_SXCAD")>
    Public Sub Tao3DGiaoSXCAD()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        Try
            ' Chiều cao tầng
            Dim H_giao_mat_day_cot As Double = 3300 ' Mặc định

            ' Độ dày sàn và ván
            Dim H_giao As Double = 150
            ' Form board thickness. It is subtracted in every elevation below the slab, and it is
            ' the extrusion height of slab and beam-bottom boards.
            Dim aH_san As Double = 18
            ' From here on, H_chan_kich acts as the secondary purlin height, H_xago_phu as the
            ' main purlin height and H_xago_chinh as the beam depth (the messages print it as
            ' H_dam). Keep that mapping when editing any formula below.
            Dim H_chan_kich As Double = 50

            Dim H_xago_phu As Double = 100 ' Mặc định
            Dim H_xago_chinh As Double = 500 ' Mặc định
            ' Beam width only sets how far from a beam centre line a prop still counts as a beam
            ' prop.
            Dim W_dam As Double = 300 ' Mặc định

            ' --- ĐỌC THAM SỐ TỰ ĐỘNG TỪ UI ---
            Dim hasSavedParams As Boolean = False
            ' Zone settings override the defaults first, then palette boxes, then XData read
            ' later, so the last source that supplies a value wins.
            If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.Zone IsNot Nothing Then
                Dim zone As ZoneData = MyCommands._CaiDatGiaoWPF.Zone
                H_giao_mat_day_cot = zone.CaoTang
                aH_san = zone.DayVan
                ' The zone's CaoXGPhu feeds H_chan_kich and CaoXGChinh feeds H_xago_phu, matching
                ' the secondary and main purlin roles those variables play below.
                H_chan_kich = zone.CaoXGPhu
                H_xago_phu = zone.CaoXGChinh
            End If
            If MyCommands._GiaoRinglockWPF IsNot Nothing Then
                Dim txtSan = TryCast(MyCommands._GiaoRinglockWPF.FindName("daysan_giao_Ringlock"), System.Windows.Controls.TextBox)
                If txtSan IsNot Nothing Then H_giao = ToDouble(txtSan.Text, H_giao)
            ElseIf MyCommands._GiaoNemWPF IsNot Nothing Then
                If MyCommands._GiaoNemWPF.daysan_giao_nem IsNot Nothing Then H_giao = ToDouble(MyCommands._GiaoNemWPF.daysan_giao_nem.Text, H_giao)
            End If

            ' Đọc TextBox Rộng Dầm (W_dam) từ Palette
            If MyCommands._GiaoRinglockWPF IsNot Nothing Then
                Dim txtWDam = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbRongDam"), System.Windows.Controls.TextBox)
                If txtWDam IsNot Nothing Then W_dam = ToDouble(txtWDam.Text, W_dam)
            ElseIf MyCommands._GiaoNemWPF IsNot Nothing Then
                Dim txtWDam2 = TryCast(MyCommands._GiaoNemWPF.FindName("tbRongDam"), System.Windows.Controls.TextBox)
                If txtWDam2 IsNot Nothing Then W_dam = ToDouble(txtWDam2.Text, W_dam)
            End If

            ed.WriteMessage(vbLf & ">> TAO 3D GIAO: Quét chọn các ô sàn / dầm (norlazo gồm giáo + xà gồ)...")
            Dim selOpt As New PromptSelectionOptions() With {.MessageForAdding = vbLf & ">> Quét chọn vùng: "}
            Dim selRes = ed.GetSelection(selOpt)
            ' Cancelling or an empty pick ends the command before anything is read or written.
            If selRes.Status <> PromptStatus.OK Then Exit Sub

            ' Node, brace and purlin data are kept as plain values (position, rotation, length,
            ' flags), so they stay usable after the reading transaction ends. The curve lists hold
            ' DBObjects that are reopened by ObjectId later.
            Dim _chongGiao As New List(Of Tuple(Of Point3d, String)) ' Tuple(pos, blockName)
            Dim giao_Nut_Chong As New List(Of Tuple(Of Point3d, Boolean))
            ' Các thanh giằng (Tuple: pos, angle, length, giằng chéo?)
            Dim giao_Ngang As New List(Of Tuple(Of Point3d, Double, Double, Boolean))
            ' Item3 is the length parsed from the block name. It becomes both the 3D length and
            ' part of the definition name.
            Dim _xagoData As New List(Of Tuple(Of Point3d, Double, Double, Boolean)) ' Tuple(pos, angle, lenStorage, isChinh)

            Dim _slabPolys As New List(Of Autodesk.AutoCAD.DatabaseServices.Polyline)
            Dim _beamCurves As New List(Of Autodesk.AutoCAD.DatabaseServices.Curve) ' Lưu cả Line và Polyline
            Dim _scaPolys As New List(Of Autodesk.AutoCAD.DatabaseServices.Polyline)
            Dim _vanKhuons As New List(Of BlockReference)

            ' Read-only pass: committing only closes it. Each entity is classified on its own,
            ' without reference to the others.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For i As Integer = 0 To selRes.Value.Count - 1
                    Dim ent As Entity = CType(tr.GetObject(selRes.Value(i).ObjectId, OpenMode.ForRead), Entity)
                    ' A Line is kept only when it carries beam-scaffold XData. A Polyline with
                    ' neither marker is treated as a slab outline whose parameter XData is read
                    ' later.
                    If TypeOf ent Is Polyline OrElse TypeOf ent Is Line Then
                        If ZoneData.HasHoleXData(ent) AndAlso TypeOf ent Is Polyline Then
                            _slabPolys.Add(TryCast(ent, Polyline)) ' Sàn có lỗ
                        ElseIf ZoneData.HasBeamScaffoldXData(ent) Then
                            ' Tim dầm: chấp nhận cả Line và Polyline
                            _beamCurves.Add(CType(ent, Curve))
                        ElseIf TypeOf ent Is Polyline Then
                            _scaPolys.Add(TryCast(ent, Polyline))
                        End If
                    ElseIf TypeOf ent Is BlockReference Then
                        Dim br As BlockReference = TryCast(ent, BlockReference)
                        If br Is Nothing Then Continue For
                        ' Nhận diện ván khuôn
                        Dim hasVanKhuon = br.XData IsNot Nothing AndAlso br.XData.AsArray().Any(Function(tv) tv.TypeCode = 1001 AndAlso tv.Value.ToString() = "VALLAVAN_VANKHUON")
                        If hasVanKhuon Then
                            _vanKhuons.Add(br)
                        End If

                        Dim bName As String = br.Name.ToUpper()

                        ' A dynamic block's insert can reference an anonymous definition, so the
                        ' dynamic definition's name is used for all the name matching that
                        ' follows.
                        If br.IsDynamicBlock Then
                            Dim btr = CType(tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                            bName = btr.Name.ToUpper()
                        End If

                        ' 1. Consoles / Đầu Chống
                        If bName.Contains("CHONG") OrElse bName.Contains("CONSOL") Then
                            _chongGiao.Add(New Tuple(Of Point3d, String)(br.Position, bName))
                        End If

                        ' 2. Giằng ngang (GIAONEMGN / RINGGN) và giằng chéo (RINGGC)
                        If bName.Contains("GIAONEMGN") OrElse bName.Contains("RINGGN") Then
                            ' The first digit run in the name is the brace length, e.g. RINGGN1500
                            ' gives 1500. 900 is passed as the fallback argument.
                            Dim lenStr As String = System.Text.RegularExpressions.Regex.Match(bName, "\d+").Value
                            Dim len As Double = ToDouble(lenStr, 900)
                            giao_Ngang.Add(New Tuple(Of Point3d, Double, Double, Boolean)(br.Position, br.Rotation, len, False))
                        ElseIf bName.Contains("RINGGC") Then
                            ' Giàn Giáo Ringlock CHÉO
                            Dim lenStr As String = System.Text.RegularExpressions.Regex.Match(bName, "\d+").Value
                            Dim len As Double = ToDouble(lenStr, 900)
                            giao_Ngang.Add(New Tuple(Of Point3d, Double, Double, Boolean)(br.Position, br.Rotation, len, True))
                        End If

                        If ent.Layer IsNot Nothing AndAlso ent.Layer.ToUpper().Contains("XAGO") Then
                            ' Purlins use the last digit run, so a section size earlier in the
                            ' name is passed over. For example, XAGO_50X50_3000 gives 3000 and
                            ' counts as secondary through 50X50. With no digits the length stays
                            ' 4000.
                            Dim matches = System.Text.RegularExpressions.Regex.Matches(bName, "\d+")
                            Dim storageLen As Double = 4000
                            If matches.Count > 0 Then Double.TryParse(matches(matches.Count - 1).Value, storageLen)

                            ' Name markers decide main versus secondary first. Only unmarked names
                            ' fall back to length, where 4000 or more counts as main.
                            Dim isChinh As Boolean = False
                            If bName.ToUpper().Contains("CHINH") OrElse bName.ToUpper().Contains("100X") OrElse bName.ToUpper().Contains("X100") Then
                                isChinh = True
                            ElseIf bName.ToUpper().Contains("PHU") OrElse bName.ToUpper().Contains("50X50") Then
                                isChinh = False
                            Else
                                ' Fallback nếu tên không ghi gì, dựa vào chiều dài
                                isChinh = storageLen >= 4000
                            End If
                            _xagoData.Add(New Tuple(Of Point3d, Double, Double, Boolean)(br.Position, br.Rotation, storageLen, isChinh))
                        End If
                    End If
                Next
                tr.Commit()
            End Using

            ' === ĐỌC XDATA NẾU CÓ ===
            Using tr_dam As Transaction = db.TransactionManager.StartTransaction()
                ' Đọc Tim Dầm
                For Each beamCrv In _beamCurves
                    ' Only the first beam centre line with a complete parameter string is used;
                    ' the flag ends the loop once it is set.
                    If hasSavedParams Then Exit For
                    Dim dEnt As Entity = CType(tr_dam.GetObject(beamCrv.ObjectId, OpenMode.ForRead), Entity)
                    ' Nem application data is tried first, and Ringlock data only when that is
                    ' absent.
                    Dim dAppData As String = ZoneData.ReadParamXData(dEnt, ZoneData.DamNemXDataRegAppName)
                    If dAppData Is Nothing Then dAppData = ZoneData.ReadParamXData(dEnt, ZoneData.DamRinglockXDataRegAppName)

                    If dAppData IsNot Nothing Then
                        Dim dp As String() = dAppData.Split(";"c)
                        ' Fields (ZoneData): 1 story height, 2 beam depth, 3 form thickness, 4 main
                        ' purlin, 5 secondary purlin, 17 beam width.
                        If dp.Length >= 19 Then
                            ' Field 0 is not read. Double.TryParse writes 0 when a field does not
                            ' parse, so a blank field here sets the value to 0 instead of keeping
                            ' the earlier one.
                            Double.TryParse(dp(1), H_giao_mat_day_cot)
                            Double.TryParse(dp(2), H_xago_chinh)
                            Double.TryParse(dp(17), W_dam)
                            Double.TryParse(dp(3), aH_san)
                            Double.TryParse(dp(4), H_xago_phu)
                            Double.TryParse(dp(5), H_chan_kich)
                            ' The flag also skips the palette fallback for the beam depth below.
                            hasSavedParams = True
                            ed.WriteMessage(vbLf & String.Format(">> 3D: Đọc H_dam={0}, W_dam={1} từ XData tim dầm.", H_xago_chinh, W_dam))
                        End If
                    End If
                Next

                ' Đọc Bo Sàn / Giáo Sàn
                For Each scaPoly In _scaPolys
                    ' Slab outlines are read after the beam line, so their storey height, board
                    ' thickness and purlin heights replace the beam's. Only the slab thickness
                    ' H_giao is unique to this source, and the first outline with at least 17
                    ' fields wins.
                    Dim sEnt As Entity = CType(tr_dam.GetObject(scaPoly.ObjectId, OpenMode.ForRead), Entity)
                    Dim sAppData As String = ZoneData.ReadParamXData(sEnt, ZoneData.SanNemXDataRegAppName)
                    If sAppData Is Nothing Then sAppData = ZoneData.ReadParamXData(sEnt, ZoneData.SanRinglockXDataRegAppName)

                    If sAppData IsNot Nothing Then
                        Dim sp As String() = sAppData.Split(";"c)
                        ' Fields (ZoneData): 1 story height, 2 slab thickness, 3 form thickness, 4
                        ' main purlin, 5 secondary purlin.
                        If sp.Length >= 17 Then
                            Double.TryParse(sp(1), H_giao_mat_day_cot)
                            Double.TryParse(sp(2), H_giao)
                            Double.TryParse(sp(3), aH_san)
                            Double.TryParse(sp(4), H_xago_phu)
                            Double.TryParse(sp(5), H_chan_kich)
                            ed.WriteMessage(vbLf & String.Format(">> 3D: Đọc H_betong={0} từ XData bo sàn.", H_giao))
                            Exit For
                        End If
                    End If
                Next
                tr_dam.Commit()
            End Using

            ' Fallback: Nếu không đọc được từ XData tim dầm
            If Not hasSavedParams Then
                ' Without beam XData, the beam depth comes from the tbCaoDam box of whichever
                ' palette is open. If no box is found, the default 500 stays.
                If MyCommands._GiaoRinglockWPF IsNot Nothing Then
                    Dim txtDam = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbCaoDam"), System.Windows.Controls.TextBox)
                    If txtDam IsNot Nothing Then H_xago_chinh = ToDouble(txtDam.Text, H_xago_chinh)
                ElseIf MyCommands._GiaoNemWPF IsNot Nothing Then
                    If MyCommands._GiaoNemWPF.tbCaoDam IsNot Nothing Then H_xago_chinh = ToDouble(MyCommands._GiaoNemWPF.tbCaoDam.Text, H_xago_chinh)
                End If
                ed.WriteMessage(vbLf & String.Format(">> 3D: Fallback - đọc H_dam={0} từ Palette.", H_xago_chinh))
            End If

            ' Xác định nút chống nằm dưới dầm
            Using tr_b As Transaction = db.TransactionManager.StartTransaction()
            ' Each node is flagged as under a beam or not. A beam node's column is later shortened
            ' by the beam depth instead of the slab thickness.
            For Each chongInf In _chongGiao
                Dim chongPos As Point3d = chongInf.Item1
                Dim blockName As String = chongInf.Item2
                ' Names with DAM, CONSOL or CHONG_DA are beam props outright. Other nodes are
                ' tested by their distance to the beam centre lines.
                Dim isConsole As Boolean = blockName.Contains("DAM") OrElse blockName.Contains("CONSOL") OrElse blockName.Contains("CHONG_DA")
                If Not isConsole AndAlso _beamCurves.Count > 0 Then
                    For Each b In _beamCurves
                        Try
                            ' With extend set to False, the distance is measured to the curve
                            ' itself, not to its prolongation. A curve that throws here is skipped
                            ' by the empty Catch.
                            Dim pt = CType(tr_b.GetObject(b.ObjectId, OpenMode.ForRead), Curve).GetClosestPointTo(chongPos, False)
                            Dim d_giao As Double = chongPos.DistanceTo(pt)
                            ' Example: W_dam 300 gives a reach of 150 + 300 = 450. A node 420 from
                            ' the centre line is then a beam prop, and one 460 away is a slab
                            ' prop.
                            Dim maxReach = W_dam / 2 + 300
                            If d_giao < maxReach Then
                                isConsole = True
                                Exit For
                            End If
                        Catch
                        End Try
                    Next
                End If
                giao_Nut_Chong.Add(New Tuple(Of Point3d, Boolean)(chongPos, isConsole))
            Next
            tr_b.Commit()
            End Using

            ' This exit comes before the write transaction, so nothing is created without a node,
            ' even if braces or formwork were picked.
            If giao_Nut_Chong.Count = 0 Then
                ed.WriteMessage(vbLf & "[LOI] Không tìm thấy block Chân Giáo nào.")
                Exit Sub
            End If

            ' These counts come from the picked 2D blocks and are repeated in the final message;
            ' they are not counts of created 3D inserts.
            Dim numNganh As Integer = giao_Ngang.Where(Function(ngang) ngang.Item4 = False).Count
            Dim numCheo As Integer = giao_Ngang.Where(Function(ngang) ngang.Item4 = True).Count
            Dim soVanDaTao As Integer = 0
            ed.WriteMessage(vbLf & String.Format(">> Tìm thấy {0} nút chống, {1} giằng ngang, {2} giằng chéo, {3} xà gồ.",
                            giao_Nut_Chong.Count, numNganh, numCheo, _xagoData.Count))

            ' Ro_base is the column radius and 0.8 of it the jack radius. Ro_col is the brace
            ' radius, W_san the base plate side and W_ngang the U-head side.
            Dim Ro_base As Double = 24
            Dim Ro_col As Double = 21
            Dim W_san As Double = 150
            Dim W_ngang As Double = 120

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' Opened for write because Ensure3DBlock adds definitions. InsertBlock looks names
                ' up in this same table.
                Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
                Dim btr_model = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim reg3dGiao As RegAppTable = CType(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                ' XData can only name an application registered in the drawing, so the name is
                ' registered before any insert is tagged.
                If Not reg3dGiao.Has("VALLAVAN_3D_GIAO") Then
                    reg3dGiao.UpgradeOpen()
                    Dim regapp As New RegAppTableRecord()
                    regapp.Name = "VALLAVAN_3D_GIAO"
                    reg3dGiao.Add(regapp)
                    tr.AddNewlyCreatedDBObject(regapp, True)
                End If

                ' Gắn XData đánh dấu để export Dynamo
                Dim MarkXDataForDynamo As Action(Of Entity) = Sub(ent)
                                                                  ' Attaches a single group under VALLAVAN_3D_GIAO
                                                                  ' holding the text SXCAD, the tag that marks every
                                                                  ' generated insert and formwork solid.
                                                                  Dim rb_dyn As New ResultBuffer(
                                                                      New TypedValue(1001, "VALLAVAN_3D_GIAO"),
                                                                      New TypedValue(1000, "SXCAD")
                                                                  )
                                                                  ent.XData = rb_dyn
                                                              End Sub

                ' Chèn block 3D vào Model
                Dim InsertBlock As Action(Of String, Point3d, Double, String) = Sub(bName, pos, rot, lyr)
                                                                                    ' A name missing from the block table is skipped
                                                                                    ' without a message, so every caller runs
                                                                                    ' Ensure3DBlock for the name first. Inserts take the
                                                                                    ' given point, a rotation about Z and unit scale.
                                                                                    If bt.Has(bName) Then
                                                                                        ScaffoldHelper.EnsureLayer(lyr, 4)
                                                                                        Dim br As New BlockReference(New Point3d(pos.X, pos.Y, pos.Z), bt(bName))
                                                                                        br.Rotation = rot
                                                                                        br.Layer = lyr
                                                                                        MarkXDataForDynamo(br)
                                                                                        btr_model.AppendEntity(br)
                                                                                        tr.AddNewlyCreatedDBObject(br, True)
                                                                                    End If
                                                                                End Sub

                ' Đĩa nêm giữa các đốt cột
                Dim diaNemName = "3D_GIAO_DIA_NEM"
                ' The wedge disc is centred on its insertion point in X, Y and Z, so it straddles
                ' each joint between column segments.
                Ensure3DBlock(db, tr, diaNemName, Sub(btr)
                                                      Dim solidDia = CreateBox(80, 80, 10)
                                                      solidDia.TransformBy(Matrix3d.Displacement(New Vector3d(-40, -40, -5)))
                                                      solidDia.ColorIndex = 1
                                                      btr.AppendEntity(solidDia)
                                                      tr.AddNewlyCreatedDBObject(solidDia, True)
                                                  End Sub)
                ' Bát U đầu cột
                Dim batUName = "3D_GIAO_BAT_U"
                ' The U-head is centred in X and Y but rises from its insertion point, so it sits
                ' on top of the stack.
                Ensure3DBlock(db, tr, batUName, Sub(btr)
                                                    Dim solidBatU = CreateBox(W_ngang, W_ngang, 10)
                                                    solidBatU.TransformBy(Matrix3d.Displacement(New Vector3d(-W_ngang / 2, -W_ngang / 2, 0)))
                                                    solidBatU.ColorIndex = 3
                                                    btr.AppendEntity(solidBatU)
                                                    tr.AddNewlyCreatedDBObject(solidBatU, True)
                                                End Sub)

                ' --- STEP 1: Dựng cột chống tại từng nút ---
                For Each nut In giao_Nut_Chong

                    Dim basePos = nut.Item1

                    Dim isNutDamChong As Boolean = nut.Item2
                    Dim H_target As Double

                    If isNutDamChong Then
                        ' Height up to the U-head is the storey height minus the beam depth (beam
                        ' node) or slab thickness (slab node), the board and both purlin layers.
                        ' With defaults, a slab node gives 3300 - 150 - 18 - 50 - 100 = 2982 and a
                        ' beam node gives 3300 - 500 - 18 - 50 - 100 = 2632.
                        H_target = H_giao_mat_day_cot - H_xago_chinh - aH_san - H_chan_kich - H_xago_phu
                    Else
                        H_target = H_giao_mat_day_cot - H_giao - aH_san - H_chan_kich - H_xago_phu
                    End If

                    ' Tách chiều cao thành các đốt cột tiêu chuẩn
                    Dim rep = ComputeStack3D(H_target)
                    Dim sumRep = rep.Sum()
                    Dim lenClear As Double = H_target - sumRep

                    Dim H_base_jack As Double = 0
                    Dim H_extra_top As Double = 0

                    ' More than 700 left means the segments fall short. For example, H_target 1100
                    ' gets an empty list (GetBars3D has no case for 500), so 1000 is added here
                    ' and 100 remains. Below 1000 the list is {0} and no stick fits, so the jacks
                    ' take the whole height.
                    If lenClear > 700 Then
                        ' Quá 700 => bổ sung thêm đốt tiêu chuẩn
                        Dim rem3 As Double = lenClear
                        Dim stdSticks3 As Double() = {3000, 2500, 2000, 1500, 1000}

                        For Each s As Double In stdSticks3
                            While rem3 > 0 AndAlso rem3 >= s
                                rep.Add(s)
                                rem3 -= s
                            End While
                        Next
                        sumRep = rep.Sum()
                        lenClear = H_target - sumRep
                    End If

                    ' Chia phần dư cho kích chân và kích đầu
                    If lenClear < 200 Then
                        H_base_jack = 0
                        H_extra_top = lenClear
                    Else
                        ' Nếu 1/2 < 100 thì vẫn giữ kích chân là 100
                        If (lenClear / 2) < 100 Then
                            H_base_jack = 100
                            H_extra_top = lenClear - 100
                        Else
                            H_base_jack = Math.Min(350.0, lenClear / 2)
                            H_extra_top = lenClear - H_base_jack
                        End If
                    End If

                    ' Kích chân
                    If H_base_jack > 0 Then
                        ' Definitions are keyed by rounded height, so equal jacks across nodes
                        ' share one block. The geometry uses the rounded height, while the
                        ' stacking uses the exact one.
                        Dim H_base_jack_gio = Math.Round(H_base_jack, 0)
                        Dim jackBaseName = "3D_GIAO_BASE_JACK_" & H_base_jack_gio
                        Ensure3DBlock(db, tr, jackBaseName, Sub(btr)
                                                                Dim solidJackBase = CreateCylinder(Ro_base * 0.8, H_base_jack_gio)
                                                                solidJackBase.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, 5)))
                                                                solidJackBase.ColorIndex = 252
                                                                Dim solidDe = CreateBox(W_san, W_san, 10)
                                                                solidDe.TransformBy(Matrix3d.Displacement(New Vector3d(-W_san / 2, -W_san / 2, 0)))
                                                                solidDe.ColorIndex = 8
                                                                btr.AppendEntity(solidJackBase)
                                                                tr.AddNewlyCreatedDBObject(solidJackBase, True)
                                                                btr.AppendEntity(solidDe)
                                                                tr.AddNewlyCreatedDBObject(solidDe, True)
                                                            End Sub)
                        ' Base jacks always sit at Z 0. The node's own Z is ignored for every part
                        ' of the stack.
                        InsertBlock(jackBaseName, New Point3d(basePos.X, basePos.Y, 0), 0, "3D_CHAN_KICH")
                    End If

                    ' Segments stack from the top of the base jack. The zero entry that
                    ' ComputeStack3D returns for low heights is skipped.
                    Dim stackZ = H_base_jack
                    For Each segH In rep
                        If segH <= 0 Then Continue For

                        Dim segH_gio = Math.Round(segH, 0)
                        Dim colName = "3D_GIAO_COT_" & segH_gio
                        Ensure3DBlock(db, tr, colName, Sub(btr)
                                                           Dim solidCol = CreateCylinder(Ro_base, segH_gio)
                                                           solidCol.ColorIndex = 6
                                                           btr.AppendEntity(solidCol)
                                                           tr.AddNewlyCreatedDBObject(solidCol, True)
                                                       End Sub)
                        ' Đẩy 1 đoạn cột lên trên
                        InsertBlock(colName, New Point3d(basePos.X, basePos.Y, stackZ), 0, "3D_COT_CHONG")
                        ' Đĩa nêm ở đỉnh đốt cột
                        InsertBlock(diaNemName, New Point3d(basePos.X, basePos.Y, stackZ + segH), 0, "3D_COT_CHONG")

                        stackZ += segH
                    Next

                    ' Kích đầu
                    If H_extra_top > 0 Then
                        Dim h_extra_gio = Math.Round(H_extra_top, 0)
                        Dim extraUName = "3D_GIAO_U_JACK_" & h_extra_gio
                        Ensure3DBlock(db, tr, extraUName, Sub(btr)
                                                              Dim sU = CreateCylinder(Ro_base * 0.8, h_extra_gio)
                                                              sU.ColorIndex = 252
                                                              btr.AppendEntity(sU) : tr.AddNewlyCreatedDBObject(sU, True)
                                                          End Sub)
                        InsertBlock(extraUName, New Point3d(basePos.X, basePos.Y, stackZ), 0, "3D_BAT_KICH")
                        stackZ += H_extra_top
                    End If

                    ' Bát U trên cùng
                    InsertBlock(
                        batUName, New Point3d(basePos.X, basePos.Y, stackZ), 0, "3D_BAT_KICH")
                Next

                ' --- STEP 1B: Cao độ các tầng giằng ---
                Dim H_san_actual As Double = H_giao_mat_day_cot - H_giao - aH_san - H_chan_kich - H_xago_phu
                ' Brace levels are computed once from the slab-node height with the same base-jack
                ' rule, then reused at every brace position, whatever node is nearby. The
                ' extra-stick step used for columns is not applied here.
                Dim rep_san = ComputeStack3D(H_san_actual)
                Dim sum_san = rep_san.Sum()
                Dim len_san_clear = H_san_actual - sum_san

                Dim H_base_san As Double = 0 : If len_san_clear >= 200 Then H_base_san = Math.Min(350.0, len_san_clear / 2)
                Dim danhSachTaiTrongXungDieuKhien As New List(Of Double) ' Cao độ các tầng giằng
                Dim cur_sum_san = H_base_san
                ' Each segment adds levels offset from its bottom: 250, 1250 and 2250 for 3000 and
                ' 2500; 250 and 1250 for 2000 and 1500; 250 and 750 for 1000 (only 250 when it is
                ' the last segment); 250 alone for any other length. With defaults, base 241 and
                ' segment 2500 give 491, 1491 and 2491.
                For stage As Integer = 0 To rep_san.Count - 1
                    Dim seg = rep_san(stage)
                    If seg > 0 Then
                        If seg = 3000 OrElse seg = 2500 Then
                            danhSachTaiTrongXungDieuKhien.AddRange({cur_sum_san + 250, cur_sum_san + 1250, cur_sum_san + 2250})
                        ElseIf seg = 2000 OrElse seg = 1500 Then
                            danhSachTaiTrongXungDieuKhien.AddRange({cur_sum_san + 250, cur_sum_san + 1250})
                        ElseIf seg = 1000 Then
                            If stage = rep_san.Count - 1 Then ' Top chót
                                danhSachTaiTrongXungDieuKhien.Add(cur_sum_san + 250)
                            Else
                                danhSachTaiTrongXungDieuKhien.AddRange({cur_sum_san + 250, cur_sum_san + 750})
                            End If
                        Else
                            danhSachTaiTrongXungDieuKhien.Add(cur_sum_san + 250)
                        End If
                        cur_sum_san += seg
                    End If
                Next

                ' Sorted so that neighbouring entries bound the gaps the diagonals fill.
                danhSachTaiTrongXungDieuKhien.Sort()

                ' Dựng và chèn giằng ngang / giằng chéo
                For Each ngangInf In giao_Ngang
                    Dim ngangPos = ngangInf.Item1
                    Dim ngangRot = ngangInf.Item2
                    Dim ngangLen = ngangInf.Item3
                    Dim isGiangCheo = ngangInf.Item4

                    If Not isGiangCheo Then
                        ' GIANG NGANG
                        Dim gnName = "3D_GIAO_GIANG_GN_" & Math.Round(ngangLen, 0)
                        ' One definition per rounded length. The bar is built along Z centred on
                        ' the origin, then turned onto X, so each insert is centred on the 2D
                        ' brace's position and follows its rotation.
                        Ensure3DBlock(db, tr, gnName, Sub(btr)
                                                          ' Ống tròn theo trục Z
                                                          Dim horizBarSolid As New Solid3d()
                                                          horizBarSolid.CreateFrustum(ngangLen, Ro_col, Ro_col, Ro_col)
                                                          ' Xoay trục Z thành X
                                                          horizBarSolid.TransformBy(Matrix3d.Rotation(Math.PI / 2, Vector3d.YAxis, Point3d.Origin))
                                                          horizBarSolid.ColorIndex = 5
                                                          btr.AppendEntity(horizBarSolid)
                                                          tr.AddNewlyCreatedDBObject(horizBarSolid, True)
                                                      End Sub)
                        ' Chèn giằng tại mỗi cao độ
                        For Each z In danhSachTaiTrongXungDieuKhien
                            InsertBlock(gnName, New Point3d(ngangPos.X, ngangPos.Y, z), ngangRot, "3D_GIANG")
                        Next

                    Else
                        ' GIANG CHÉO
                        Dim pairStages3D = danhSachTaiTrongXungDieuKhien.Count - 1
                        ' Duyệt qua từng khoảng giữa 2 tầng giằng
                        For pr = 0 To pairStages3D - 1
                            Dim zB = danhSachTaiTrongXungDieuKhien(pr)
                            Dim zT = danhSachTaiTrongXungDieuKhien(pr + 1)
                            Dim hPair = zT - zB
                            If hPair < 300 Then Continue For ' Quá bé thì bỏ qua
                            ' Example: length 1500 between levels 491 and 1491 gives hPair 1000, a
                            ' bar about 1803 long and a slope of atan2(1000, 1500), about 33.7
                            ' degrees.
                            Dim c_len = Math.Sqrt(ngangLen * ngangLen + hPair * hPair)
                            ' Even and odd gaps lean opposite ways, which makes a zigzag up the
                            ' bay.
                            Dim isDown = (pr Mod 2 = 0)
                            Dim angle3d = Math.Atan2(hPair, ngangLen)

                            ' Đặt tên duy nhất dựa trên hPair để không lẫn đoạn dài ngắn
                            Dim gcName = "3D_GIAO_GIANG_GC_" & Math.Round(ngangLen, 0) & "_" & Math.Round(hPair, 0) & If(isDown, "_Z", "_S")
                            Ensure3DBlock(db, tr, gcName, Sub(btr)
                                                              Dim solidDiag = New Solid3d()
                                                              solidDiag.CreateFrustum(c_len, Ro_col, Ro_col, Ro_col)
                                                              ' Xoay quanh Y để thành thanh chéo xuôi/ngược
                                                              Dim rotY = If(isDown, (Math.PI / 2) - angle3d, (Math.PI / 2) + angle3d)
                                                              solidDiag.TransformBy(Matrix3d.Rotation(rotY, Vector3d.YAxis, Point3d.Origin))
                                                              solidDiag.ColorIndex = 40 ' Khác màu
                                                              btr.AppendEntity(solidDiag)
                                                              tr.AddNewlyCreatedDBObject(solidDiag, True)
                                                          End Sub)

                            ' Trung tâm Giằng chéo
                            Dim zCenter = (zB + zT) / 2
                            ' Inserted at mid-height of the gap, so the centred bar spans from zB
                            ' to zT.
                            InsertBlock(gcName, New Point3d(ngangPos.X, ngangPos.Y, zCenter), ngangRot, "3D_GIANG")
                        Next
                    End If
                Next

                ' --- STEP 3: Vẽ Xà Gồ ---
                For Each xagoInfo In _xagoData
                    Dim pos = xagoInfo.Item1
                    Dim angle = xagoInfo.Item2
                    Dim storageLen = xagoInfo.Item3
                    Dim isChinh = xagoInfo.Item4
                    Dim xagoHCao = 50.0
                    ' Main purlins take H_xago_phu as their height and secondary ones H_chan_kich.
                    ' The 50 is the width across the run.
                    Dim xagoW = If(isChinh, H_xago_phu, H_chan_kich)
                    Dim xagoName = "3D_GIAO_XAGO_" & If(isChinh, "C_", "P_") & Math.Round(storageLen, 0)

                    ' The box runs along +X from the insertion point and is centred across it, so
                    ' the 2D purlin's position becomes one end of the 3D piece.
                    Ensure3DBlock(db, tr, xagoName, Sub(btr)
                                                        ' Khối dọc trục X, xoay theo góc khi chèn
                                                        Dim xagoBox = CreateBox(storageLen, xagoHCao, xagoW)
                                                        ' Căn giữa theo trục Y
                                                        xagoBox.TransformBy(Matrix3d.Displacement(New Vector3d(0, -xagoHCao / 2, 0)))

                                                        xagoBox.ColorIndex = If(isChinh, 2, 3) ' Vàng: chính, xanh lá: phụ

                                                        btr.AppendEntity(xagoBox)
                                                        tr.AddNewlyCreatedDBObject(xagoBox, True)
                                                    End Sub)

                    ' Cao độ theo nút chống gần nhất (dưới dầm hay dưới sàn)
                    Dim nearestNut = giao_Nut_Chong.OrderBy(Function(n) n.Item1.DistanceTo(pos)).FirstOrDefault()
                    Dim isNearDam As Boolean = nearestNut IsNot Nothing AndAlso nearestNut.Item2
                    Dim Z_top As Double
                    If isNearDam Then
                        ' This is the underside of the purlin box. With slab defaults, a secondary
                        ' purlin starts at 3300 - 150 - 18 - 50 = 3082 and reaches 3132, just
                        ' under the board. A main purlin starts at 3082 - 100 = 2982, the
                        ' elevation of the slab-node U-heads.
                        Z_top = H_giao_mat_day_cot - H_xago_chinh - aH_san - If(isChinh, H_xago_phu + H_chan_kich, H_chan_kich)
                    Else
                        Z_top = H_giao_mat_day_cot - H_giao - aH_san - If(isChinh, H_xago_phu + H_chan_kich, H_chan_kich)
                    End If

                    InsertBlock(xagoName, New Point3d(pos.X, pos.Y, Z_top), angle, If(isChinh, "3D_XAGO_CHINH", "3D_XAGO_PHU"))
                Next

                ' --- STEP 4: VẼ VÁN KHUÔN (CHÈN THẲNG SOLID) ---
                For Each vkSel In _vanKhuons
                    ' A failure on one formwork block is reported and the loop moves on; the other
                    ' blocks still go into the same transaction.
                    Try
                        Dim vk As BlockReference = CType(tr.GetObject(vkSel.ObjectId, OpenMode.ForRead), BlockReference)
                        ' Lấy mã ván (VD_San, VD_Dam) từ XData
                        Dim rbVK = vk.XData
                        ' The first 1000 string containing VD_ is taken as the formwork code, and
                        ' blocks without one are skipped.
                        Dim vdName As String = ""
                        If rbVK IsNot Nothing Then
                            Dim vkArray = rbVK.AsArray()
                            For idx As Integer = 0 To vkArray.Length - 1
                                Dim tv = vkArray(idx)
                                If tv.TypeCode = 1000 Then
                                    If tv.Value.ToString().Contains("VD_") Then
                                        vdName = tv.Value.ToString()
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        If String.IsNullOrEmpty(vdName) Then Continue For

                        ' Tìm biên dạng trong định nghĩa block
                        Dim vkBlkDef As BlockTableRecord = CType(tr.GetObject(vk.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                        Dim localCurves As New DBObjectCollection()
                        Dim localPolyline As Polyline = Nothing


                        ' The first Polyline in the definition wins and ends the scan. Loose
                        ' curves are used only when no Polyline exists, and curves met before a
                        ' Polyline are dropped.
                        For Each entId As ObjectId In vkBlkDef
                            Dim subEnt As Entity = TryCast(tr.GetObject(entId, OpenMode.ForRead), Entity)
                            If subEnt Is Nothing Then Continue For

                            If TypeOf subEnt Is Polyline Then
                                localPolyline = TryCast(subEnt, Polyline)
                                Exit For
                            ElseIf TypeOf subEnt Is Curve Then
                                localCurves.Add(subEnt)
                            End If
                        Next

                        Dim localFace As Autodesk.AutoCAD.DatabaseServices.Region = Nothing
                        Dim extMaxMin As Extents3d

                        ' Tạo mặt phẳng (Region) từ biên dạng
                        If localPolyline IsNot Nothing Then
                            ' Extents are taken in block-local coordinates, before the insert
                            ' transform. The beam side or bottom test below therefore measures the
                            ' drawn profile, not the placed one.
                            extMaxMin = localPolyline.GeometricExtents

                            Dim sanCols As New DBObjectCollection()
                            sanCols.Add(localPolyline)
                            Try
                                Dim sRes = Autodesk.AutoCAD.DatabaseServices.Region.CreateFromCurves(sanCols)
                                If sRes.Count > 0 Then localFace = CType(sRes(0), Autodesk.AutoCAD.DatabaseServices.Region)
                            Catch : End Try

                        ElseIf localCurves.Count > 0 Then
                            Try
                                Dim bRes = Autodesk.AutoCAD.DatabaseServices.Region.CreateFromCurves(localCurves)
                                If bRes.Count > 0 Then localFace = CType(bRes(0), Autodesk.AutoCAD.DatabaseServices.Region)
                            Catch : End Try

                            If localFace IsNot Nothing Then
                                extMaxMin = localFace.GeometricExtents
                            End If
                        End If

                        ' A profile that does not form a region, or a definition with no curves,
                        ' is skipped without a message.
                        If localFace Is Nothing Then Continue For

                        Dim Z_day As Double = 0.0
                        ' Any VD_ code that is neither a slab code nor exactly VD_Dam keeps Z 0
                        ' and the board thickness.
                        Dim replacement_h As Double = aH_san

                        ' Cấu hình dựa trên Tên VD
                        If vdName.Contains("San") Then
                            ' Ván sàn nằm dưới mặt đáy sàn
                            Z_day = H_giao_mat_day_cot - H_giao - aH_san
                            ' Slab boards sit directly under the slab: with defaults, from 3300 -
                            ' 150 - 18 = 3132 up to 3150.
                            replacement_h = aH_san

                        ElseIf vdName = "VD_Dam" Then
                            Dim loc_len As Double = extMaxMin.MaxPoint.X - extMaxMin.MinPoint.X
                            Dim loc_wid As Double = extMaxMin.MaxPoint.Y - extMaxMin.MinPoint.Y
                            ' The narrower side of the profile separates the two beam boards. A
                            ' strip no wider than the board thickness plus 2 is a side board drawn
                            ' edge-on.
                            Dim grp As Double = Math.Min(loc_len, loc_wid)

                            If grp <= aH_san + 2 Then
                                ' Ván thành dầm
                                Z_day = H_giao_mat_day_cot - H_xago_chinh
                                ' With defaults, a side board runs from 3300 - 500 = 2800 up 350
                                ' to 3150, the slab underside, and a bottom board runs from 2782
                                ' to 2800.
                                replacement_h = H_xago_chinh - H_giao
                            Else
                                ' Ván đáy dầm
                                Z_day = H_giao_mat_day_cot - H_xago_chinh - aH_san
                                replacement_h = aH_san
                            End If
                        End If
                        ' Đưa mặt phẳng về vị trí của block trong bản vẽ
                        localFace.TransformBy(vk.BlockTransform)

                        Dim s3d As New Solid3d()
                        ' The region is extruded along its normal after the block transform, so
                        ' the insert's position, rotation and elevation carry over. The
                        ' displacement below then adds Z_day on top of the insert's own Z.
                        s3d.Extrude(localFace, replacement_h, 0)

                        ' Nâng lên cao độ đáy ván
                        s3d.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, Z_day)))

                        ' Đưa vào Model
                        If vdName.Contains("San") Then
                            s3d.Layer = ScaffoldHelper.EnsureLayer("3D_VAN_SAN", 4)
                        Else
                            ' Non-slab boards extruded by the board thickness go to the
                            ' beam-bottom layer, including any VD_ code other than VD_Dam. The
                            ' rest go to the side layer.
                            If replacement_h = aH_san Then
                                s3d.Layer = ScaffoldHelper.EnsureLayer("3D_VAN_DAY_DAM", 4)
                            Else
                                s3d.Layer = ScaffoldHelper.EnsureLayer("3D_VAN_THANH_DAM", 4)
                            End If
                        End If
                        s3d.ColorIndex = 42

                        MarkXDataForDynamo(s3d)

                        btr_model.AppendEntity(s3d)
                        tr.AddNewlyCreatedDBObject(s3d, True)
                        ' The region is a temporary object never added to the database, so it is
                        ' disposed here. The solid now belongs to the transaction.
                        localFace.Dispose()
                        soVanDaTao += 1

                    Catch exVK As System.Exception
                        ' Bỏ qua ván vẽ lỗi
                        ed.WriteMessage(vbLf & "[LOI] Không tạo được tấm ván: " & exVK.Message)
                    End Try
                Next

                ' Commit writes all definitions and inserts together. An exception outside the
                ' formwork loop skips it, and disposing the uncommitted transaction discards
                ' everything created.
                tr.Commit()
            End Using
            ' The counts are the 2D items found, not the 3D inserts made; only the board count
            ' reflects created solids.
            ed.WriteMessage(vbLf & String.Format(">> ĐÃ TẠO 3D BẰNG BLOCK THÀNH CÔNG! ({0} cột, {1} giằng ngang, {2} giằng chéo, {3} xà gồ, {4} tấm ván)", giao_Nut_Chong.Count, numNganh, numCheo, _xagoData.Count, soVanDaTao))
        Catch ex As System.Exception
            ed.WriteMessage(String.Format("{0}[ERROR_3D_GIAO]: {1}", vbLf, ex.Message))
        End Try
    End Sub

    '--------------------------------------------------------------------------------------------------
    ' Tạo định nghĩa block 3D nếu chưa có
    '--------------------------------------------------------------------------------------------------
    Private Sub Ensure3DBlock(db As Database, tr As Transaction, bName As String, createFunc As Action(Of BlockTableRecord))
        ' Looks up by name only. An existing definition, including one left by an earlier run, is
        ' reused and never rebuilt, so a changed builder lambda does not update drawings that
        ' already hold that name.
        Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
        If bt.Has(bName) Then Return
        Dim btr As New BlockTableRecord() With {.Name = bName}
        Dim btrId As ObjectId = bt.Add(btr)
        ' The record is added to the table and the transaction before createFunc runs, because the
        ' builder appends entities to it and registers them in that transaction.
        tr.AddNewlyCreatedDBObject(btr, True)
        createFunc.Invoke(btr)
    End Sub

    ''' <summary>
    ''' Returns the column segments for a clear height and leaves the rest to the jacks. Below 1000
    ''' it returns the single entry 0, which callers skip. Otherwise it keeps the largest multiple
    ''' of 500, giving 500 back when the remainder is under 200 and stays within 700: 2632 goes from
    ''' 2500 + 132 to 2000 + 632. Only the segment part is returned.
    ''' </summary>
    Private Function ComputeStack3D(H_clear As Double) As List(Of Double)
        ' Nếu quá thấp (< 1m) thì không tách đốt
        If H_clear < 1000 Then Return New List(Of Double) From {0} ' Trả về duy nhất 1 đoạn 0

        Dim BottomLen As Double = 500 * Math.Floor(H_clear / 500)
        Dim TopLen As Double = H_clear - BottomLen
        If TopLen < 200 AndAlso (TopLen + 500) <= 700 Then
            BottomLen -= 500
            TopLen += 500
        End If

        Return GetBars3D(BottomLen)
    End Function

    ''' <summary>
    ''' Splits a multiple of 500 into standard lengths: 3000 pieces while the sum is over 4500, then
    ''' one or two pieces for 1000 to 4500. For example, 8000 gives 3000, 3000, 2000 and 3500 gives
    ''' 2000, 1500. A sum of 500 matches no case and adds nothing, which the caller's over-700 check
    ''' handles.
    ''' </summary>
    Private Function GetBars3D(sum As Double) As List(Of Double)
        Dim res As New List(Of Double)()
        While sum > 4500
            res.Add(3000)
            sum -= 3000
        End While
        Select Case sum
            Case 1000 : res.Add(1000)
            Case 1500 : res.Add(1500)
            Case 2000 : res.Add(2000)
            Case 2500 : res.Add(2500)
            Case 3000 : res.Add(3000)
            Case 3500 : res.AddRange({2000, 1500})
            Case 4000 : res.AddRange({3000, 1000})
            Case 4500 : res.AddRange({3000, 1500})
        End Select
        Return res
    End Function

    ' Khối hộp có góc đáy tại gốc toạ độ
    Private Function CreateBox(length As Double, width As Double, height As Double) As Solid3d
        Dim solid As New Solid3d()
        solid.CreateBox(length, width, height)
        ' Solid3d.CreateBox centres the box on the origin. The half-size shift moves its minimum
        ' corner there instead, which the callers' placement offsets rely on.
        solid.TransformBy(Matrix3d.Displacement(New Vector3d(length / 2, width / 2, height / 2)))
        Return solid
    End Function

    Private Function CreateCylinder(radius As Double, height As Double) As Solid3d
        Dim solid As New Solid3d()
        solid.CreateFrustum(height, radius, radius, radius)
        ' CreateFrustum centres the cylinder on the origin along Z. Lifting it by half the height
        ' makes it run from 0 to the height, so stacked inserts only need to add heights.
        solid.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, height / 2)))
        Return solid
    End Function

End Module
End Namespace
