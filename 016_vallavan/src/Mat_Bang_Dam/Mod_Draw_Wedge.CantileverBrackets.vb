Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Mat_Bang_Dam

    Partial Public Module Mod_Draw_Wedge

        ' ============================================================
        ' HỆ CONSOL NEM — nút + thanh giằng ngang tại biên
        ' Logic: user quét chọn (crossing window) các block chống nêm / chống dầm
        '         và các đoạn thanh giằng nằm TRONG vùng biên.
        '         Vẽ thanh consol tại từng nút + thanh giằng giữa các nút kề nhau.
        ' ============================================================
        <CommandMethod("VCC2_SXCAD")>
        Public Sub VeHeConsol_Nem()
            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            mdl_Chung.SetupDrawingScale()
            Dim oEd = doc.Editor

            Try
                ' --------------------------------------------------------
                ' BƯỚC 1: Chọn nhanh toàn bộ Blocks (nút đứng) và Lines (thanh giằng ngang)
                ' --------------------------------------------------------
                Dim psrOpts As New PromptSelectionOptions()
                psrOpts.MessageForAdding = vbLf & ">> VE HE CONSOL: Quet chon cac nut VA thanh giang ngang bien: "
                Dim filter As New SelectionFilter(New TypedValue() {
                New TypedValue(DxfCode.Operator, "<OR"),
                New TypedValue(DxfCode.Start, "INSERT"),
                New TypedValue(DxfCode.Start, "LINE"),
                New TypedValue(DxfCode.Operator, "OR>")
            })
                Dim psr As PromptSelectionResult = oEd.GetSelection(psrOpts, filter)
                ' A cancelled selection, or one with nothing selected, ends the command silently.
                If psr.Status <> PromptStatus.OK Then Return

                ' list chứa tọa độ tâm các hệ giao
                Dim pts As New List(Of Point3d)()
                Dim segAngle As Double? = Nothing ' Góc ghi nhận từ đoạn giang
                Using tr = doc.TransactionManager.StartTransaction()
                    For i As Integer = 0 To psr.Value.Count - 1
                        Dim ent As Entity = CType(tr.GetObject(psr.Value(i).ObjectId, OpenMode.ForRead), Entity)
                        If TypeOf ent Is BlockReference Then
                            Dim br = CType(ent, BlockReference)
                            Dim bName = br.Name.ToUpper()
                            ' A modified dynamic block reference carries an anonymous name, so the
                            ' name of its dynamic definition is used for matching.
                            If br.IsDynamicBlock Then
                                Dim btr = CType(tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                                bName = btr.Name.ToUpper()
                            End If

                            ' Các block khóa dầm/nêm (để xác định tọa độ)
                            If bName.Contains("CHONGNEM") OrElse bName.Contains("CHONGDAM") OrElse
                           bName.Contains("CHONGCONSOL") OrElse bName.Contains("CHONG_DA") OrElse
                           bName.Contains("MCGIAONEM") OrElse bName.Contains("SN_CHONG_DA") Then
                                ' The insertion point of each support block is used as the node
                                ' position. Blocks matching none of these names are ignored.
                                pts.Add(br.Position)
                            End If

                            ' Lấy góc quay của thanh giang ngang từ block dạng đường giang
                            If bName.Contains("MBGIAONEMGN") Then
                                segAngle = br.Rotation
                            End If

                        ElseIf TypeOf ent Is Line Then
                            Dim ln = CType(ent, Line)
                            ' If several lines or brace blocks are selected, the last one in
                            ' selection order sets the angle.
                            segAngle = ln.Angle
                        End If
                    Next
                    tr.Commit()
                End Using

                ' --------------------------------------------------------
                ' BƯỚC 2: Xác định tọa độ giữa
                ' --------------------------------------------------------
                If pts.Count = 0 Then
                    oEd.WriteMessage(vbLf & ">> Loi: Khong tim thay nut giao nao trong vung quet.")
                    Return
                End If

                Dim blockName As String = "ChongConSol"
                Dim baseStep As Double = 1200.0
                ' Lấy bước giao mặc định từ UI chính nếu có
                If MyCommands._GiaoNemWPF IsNot Nothing AndAlso Not String.IsNullOrEmpty(MyCommands._GiaoNemWPF.cbBuocGiao.Text) Then
                    Dim arr = ZoneData.ParseArray(MyCommands._GiaoNemWPF.cbBuocGiao.Text)
                    If arr.Count > 0 Then baseStep = arr(0)
                End If
                Dim horBlockName As String = "MBGiaoNemGN" & Math.Round(baseStep, 0).ToString()
                Dim vertCOffset As Double = 600.0 ' Độ lấy ra ngoài của thanh vàng
                Dim horCOffset As Double = 25.0   ' Offset Sang Trái/Phải

                ' Tọa độ giữa vùng quét
                Dim minX As Double = pts.Min(Function(p) p.X)
                Dim maxX As Double = pts.Max(Function(p) p.X)
                Dim minY As Double = pts.Min(Function(p) p.Y)
                Dim maxY As Double = pts.Max(Function(p) p.Y)
                ' This is the centre of the nodes' bounding box, not their centroid. The click
                ' direction is measured from this point.
                Dim centerX As Double = (minX + maxX) / 2.0
                Dim centerY As Double = (minY + maxY) / 2.0

                ' --------------------------------------------------------
                ' BƯỚC 3: Hỏi hướng Chống RA NGOÀI (Lấy hệ vector)
                ' --------------------------------------------------------
                Dim pPoint = oEd.GetPoint(vbLf & ">> Click 1 diem de xac dinh huong Consol chong ra ngoai: ")
                If pPoint.Status <> PromptStatus.OK Then Return

                ' The angle is measured from the X axis in the XY plane, giving a value in [0,
                ' 2π).
                Dim userOutAngle As Double = New Vector3d(pPoint.Value.X - centerX, pPoint.Value.Y - centerY, 0).AngleOnPlane(New Plane())

                ' Local function for angles normalization within [0, 2PI)
                Dim _NormalizeAngle = Function(a As Double) As Double
                                          While a >= 2 * Math.PI : a -= (2 * Math.PI) : End While
                                          While a < 0 : a += (2 * Math.PI) : End While
                                          Return a
                                      End Function

                Dim targetAngle As Double
                ' The console is made perpendicular to the recorded brace, on whichever side lies
                ' closer to the click.
                If segAngle.HasValue Then
                    ' Phương án 1: Lấy phương vuông góc với thanh giang, chọn phía gần hướng click
                    Dim rawBestCA = _NormalizeAngle(segAngle.Value + Math.PI / 2)
                    Dim rawWrongCA = _NormalizeAngle(segAngle.Value - Math.PI / 2)

                    ' This is a circular difference folded into [0, π]. For example, a click at
                    ' 350° against 10° gives a raw difference of 340°, which folds to 20°.
                    Dim diffBest = Math.Abs(_NormalizeAngle(userOutAngle) - rawBestCA)
                    If diffBest > Math.PI Then diffBest = (2 * Math.PI) - diffBest

                    Dim diffWrong = Math.Abs(_NormalizeAngle(userOutAngle) - rawWrongCA)
                    If diffWrong > Math.PI Then diffWrong = (2 * Math.PI) - diffWrong

                    If diffBest < diffWrong Then targetAngle = rawBestCA Else targetAngle = rawWrongCA

                    ' Quay cấu trúc đối xứng theo chuẩn consol (vuông góc bù)
                    segAngle = _NormalizeAngle(targetAngle - Math.PI / 2)
                Else
                    ' Phương án 2: Khóa theo click (Ghim trục vuông 90 độ)
                    targetAngle = Math.Truncate((userOutAngle / (Math.PI / 2)) + 0.5) * (Math.PI / 2)
                    segAngle = _NormalizeAngle(targetAngle - Math.PI / 2)
                End If

                ' Góc quay của block consol
                Dim fixedBraceAngle As Double = targetAngle - Math.PI / 2.0

                ' Vector theo phương thanh giằng để sắp xếp các nút
                Dim cX = Math.Cos(segAngle.Value)
                Dim cY = Math.Sin(segAngle.Value)

                ' Sắp xếp các nút theo phương thanh giằng
                pts = pts.OrderBy(Function(p) (p.X * cX) + (p.Y * cY)).ToList()

                ' --------------------------------------------------------
                ' BƯỚC 4: Import dynamic blocks và vẽ thanh
                ' --------------------------------------------------------
                Dim cLay As String = ScaffoldHelper.EnsureLayer("VKW_GIAO_CONSOL", 4) ' Màu Cyan
                Dim horLay As String = ScaffoldHelper.EnsureLayer("VKW_GIAO_THANH", 2) ' Màu Yellow
                Dim countBlk As Integer = 0
                Using tr = doc.TransactionManager.StartTransaction()

                    ' A. Đổ Khối Consol tại từng nút
                    For Each p In pts
                        ' Each console is shifted 25 units outward from its node.
                        Dim pEnd As Point3d = p + New Vector3d(Math.Cos(targetAngle) * horCOffset, Math.Sin(targetAngle) * horCOffset, 0)
                        ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, pEnd, fixedBraceAngle, cLay, 1.0, Nothing, Nothing)
                        countBlk += 1
                    Next

                    ' B. Đổ Khối Thanh Giang Ngang VÀNG giữa các nút kề nhau
                    For i As Integer = 0 To pts.Count - 2
                        Dim p1 = pts(i)
                        Dim p2 = pts(i + 1)
                        ' Khoảng đẩy ra ngoài của thanh giang
                        Dim dOut As Double = horCOffset + vertCOffset + 325.0
                        Dim pStart As Point3d = p1 + New Vector3d(Math.Cos(targetAngle) * dOut, Math.Sin(targetAngle) * dOut, 0)
                        Dim pStop As Point3d = p2 + New Vector3d(Math.Cos(targetAngle) * dOut, Math.Sin(targetAngle) * dOut, 0)
                        Dim pHorMid As New Point3d((pStart.X + pStop.X) / 2.0, (pStart.Y + pStop.Y) / 2.0, 0)
                        ' Tên block theo khoảng cách giữa hai nút
                        Dim segLen As Double = p1.DistanceTo(p2)
                        ' The block name comes from the rounded node spacing, so 1199.6 gives
                        ' "MBGiaoNemGN1200". Math.Round uses banker's rounding, so 1200.5 also
                        ' gives 1200.
                        Dim segBlockName As String = "MBGiaoNemGN" & Math.Round(segLen, 0).ToString()

                        Dim horId As ObjectId = ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, segBlockName, pHorMid, segAngle.Value, horLay, 1.0, Nothing, Nothing)
                        ' Không có block phù hợp thì vẽ đường thẳng
                        If horId = ObjectId.Null Then ScaffoldHelper.DrawLine(pStart, pStop, horLay)
                    Next

                    tr.Commit()
                End Using

                ' The count covers console blocks only, not braces or fallback lines.
                oEd.WriteMessage(vbLf & String.Format(">> DA VE XONG {0} CAY CONSOL & THANH GIANG NGANG", countBlk))
            Catch ex As System.Exception
                ' Errors are only reported on the command line. Anything already committed stays
                ' in the drawing.
                oEd.WriteMessage(String.Format(vbLf & "[ERROR]: {0}", ex.Message))
            End Try
        End Sub

        ' ============================================================
        ' HỆ RÃI GỖ SÀN THÉP — chính/phụ
        ' ============================================================
        <CommandMethod("THXG_SXCAD")>
        Public Sub RaiXaGoSChinh_Nem()
            RaiXaGoS_Nem_Core(False)
        End Sub

        <CommandMethod("THXG2_SXCAD")>
        Public Sub RaiXaGoSPhu_Nem()
            RaiXaGoS_Nem_Core(True)
        End Sub
    End Module

End Namespace
