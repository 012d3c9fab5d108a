Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.thep_thanh_giang
Imports System.Windows.Forms
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Math

Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Wedge
    ''' <summary>
    ''' VE GIAO DAM (TUYEN)
    ''' Chọn các đường LINE/POLYLINE, gắn XData dầm và chèn block nút cùng thanh giằng dọc theo tuyến.
    ''' </summary>
    <CommandMethod("VGD_SXCAD")>
    Public Sub VeGiaoDamTuyenTuyen_Nem()

        Dim doc = acadApp.DocumentManager.MdiActiveDocument
        SetupDrawingScale() ' Tự động quy đổi khoảng cách gốc sang đơn vị bản vẽ (TLV)
        Dim ed = doc.Editor

        Try
            ' 1. Select duong tren ban ve
            Dim pso As New PromptSelectionOptions()
            pso.MessageForAdding = vbLf & ">> VE GIAO DAM (Tuyen): Quet chon cac duong LINE/POLYLINE: "
            Dim filt As New SelectionFilter(New TypedValue() {
                New TypedValue(-4, "<OR"),
                New TypedValue(0, "LINE"),
                New TypedValue(0, "LWPOLYLINE"),
                New TypedValue(-4, "OR>")})
            Dim psr = ed.GetSelection(pso, filt)
            If psr.Status <> PromptStatus.OK Then Return

            ' Lay buoc giao dam tu _GiaoNemWPF
            Dim sBuoc As String = "1200-1000"
            ' The panel text is a dash-separated list. The first value is the spacing across the
            ' line and the rest are bay spacings along it.
            If MyCommands._GiaoNemWPF IsNot Nothing AndAlso MyCommands._GiaoNemWPF.cbBuocGiaoDam IsNot Nothing Then sBuoc = MyCommands._GiaoNemWPF.cbBuocGiaoDam.Text
            Dim arrBuoc As List(Of Double) = ZoneData.ParseArray(sBuoc)
            Dim khoangGiao As Double = 1200.0
            If arrBuoc.Count > 0 Then khoangGiao = arrBuoc(0)
            ' A missing or non-positive first value falls back to 1200.
            If khoangGiao <= 0 Then khoangGiao = 1200.0
            ' Nodes sit half the spacing to each side, so the two rows are khoangGiao apart.
            Dim khoangGiaoParallel As Double = khoangGiao / 2.0
            Dim khoangCachNut As Double = 20 + 15 ' Theo yeu cau: 35
            Dim parallelSpacings As New List(Of Double)

            If arrBuoc.Count > 1 Then
                For i As Integer = 1 To arrBuoc.Count - 1
                    Dim val = arrBuoc(i)
                    If val > 0 Then parallelSpacings.Add(val)
                Next
            End If
            ' Largest bays are used first. With no extra values, khoangGiao also serves as the
            ' bay. Example: "1200-800-1000" gives cross 1200 and bays [1000, 800].
            If parallelSpacings.Count > 0 Then
                parallelSpacings.Sort()
                parallelSpacings.Reverse() ' Reverse de lon nam goc
            Else
                parallelSpacings.Add(khoangGiao)
            End If

            Dim blockName As String = "Cs_ChongNemMB"
            ScaffoldHelper.EnsureLayer("VKW_GIAO_NUT", 2)
            ScaffoldHelper.EnsureLayer("VKW_GIAO_THANH", 2)
            Dim count As Integer = 0

            Using tr = doc.TransactionManager.StartTransaction()
                For idx = 0 To psr.Value.Count - 1
                    Dim obj = CType(tr.GetObject(psr.Value(idx).ObjectId, OpenMode.ForRead), Entity)

                    ' ── Gan XData de du lieu he thong mo rong ──
                    ZoneData.AttachBeamScaffoldXData(obj, tr, doc.Database)

                    Dim xData As String = ""
                    Try
                        ' The defaults below apply only when the panel or the individual box is
                        ' absent.
                        If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.Zone IsNot Nothing Then
                            Dim bd As ZoneData = MyCommands._CaiDatGiaoWPF.Zone
                            Dim hDam As Double = 500
                            Dim wDam As Double = 300
                            Dim lDai As Double = 1500
                            Dim lPhu As Double = 350
                            Dim vX As Integer = 0
                            If MyCommands._GiaoNemWPF IsNot Nothing Then
                                If MyCommands._GiaoNemWPF.tbCaoDam IsNot Nothing Then hDam = ToDouble(MyCommands._GiaoNemWPF.tbCaoDam.Text, hDam)
                                If MyCommands._GiaoNemWPF.tbRongDam IsNot Nothing Then wDam = ToDouble(MyCommands._GiaoNemWPF.tbRongDam.Text, wDam)
                                If MyCommands._GiaoNemWPF.tbDaiXGChinhDam IsNot Nothing Then lDai = ToDouble(MyCommands._GiaoNemWPF.tbDaiXGChinhDam.Text, lDai)
                                If MyCommands._GiaoNemWPF.tbKCXGPhuDam IsNot Nothing Then lPhu = ToDouble(MyCommands._GiaoNemWPF.tbKCXGPhuDam.Text, lPhu)
                                If MyCommands._GiaoNemWPF.cbXaGoDam IsNot Nothing Then vX = MyCommands._GiaoNemWPF.cbXaGoDam.SelectedIndex
                            End If
                            xData = bd.BuildXDataString(hDam, lPhu, vX, {wDam.ToString(), lDai.ToString()})
                        Else
                            ' Without a Zone, every line gets this fixed parameter string.
                            xData = "0;3300;500;18;100;50;350;0;250;1;0;1;0;0;0;0;0;300;1500"
                        End If
                        ' A CAD exception here leaves the line without parameter XData. Drawing
                        ' still goes on with whatever xData already holds.
                        ZoneData.AttachParamXData(obj, tr, doc.Database, ZoneData.DamNemXDataRegAppName, xData)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ' Khong them XData danh dau loi
                    End Try
                    ' ── Lay toa do thanh tu LINE / POLYLINE ──
                    Dim ptA As Point3d, ptB As Point3d
                    Dim gotLine As Boolean = False

                    If TypeOf obj Is Line Then
                        Dim ln = CType(obj, Line)
                        ptA = ln.StartPoint : ptB = ln.EndPoint
                        gotLine = True
                    ElseIf TypeOf obj Is Polyline Then
                        Dim pl = CType(obj, Polyline)
                        ' Only the first segment of a polyline is used.
                        If pl.NumberOfVertices >= 2 Then
                            ptA = pl.GetPoint3dAt(0) : ptB = pl.GetPoint3dAt(1)
                            gotLine = True
                        End If
                    End If


                    ' Lines shorter than 500 and polylines with fewer than 2 vertices are skipped.
                    If Not gotLine OrElse ptA.DistanceTo(ptB) < 500 Then Continue For

                    ' ── Vector thanh va vector phap (huong cam nem) ──
                    Dim vThanh = ptB - ptA
                    Dim uX = vThanh.GetNormal()
                    ' Left-hand normal in the XY plane. Z is dropped, so 3D lines are laid out in
                    ' plan.
                    Dim uY = New Vector3d(-uX.Y, uX.X, 0) ' Vector phap vuong goc thanh
                    Dim lThanh = ptA.DistanceTo(ptB)

                    ' ── Chia khoang de bo tri cac cap thanh song song, chan bien nut ──
                    Dim durationReserve As Double = 400.0 ' Fallback distance to avoid ending node area
                    If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.Zone IsNot Nothing Then
                        durationReserve = MyCommands._CaiDatGiaoWPF.Zone.KhoangCachBien
                    End If
                    ' Both ends keep a margin of durationReserve, the Zone's KhoangCachBien or 400
                    ' without a Zone, and the usable length never drops below 0. Example: a 5000
                    ' line with a 400 margin leaves lPrimary = 4200.
                    Dim lPrimary As Double = Math.Max(0, lThanh - (durationReserve * 2.0))
                    Dim spacingsList As New List(Of Double)
                    Dim currentQ As Double = lPrimary

                    ' Thuat toan chia muc do dai giua (tranh chat cac cep 1200-1000, 1200-800-600)
                    For Each sp In parallelSpacings
                        ' Ep Toleranse (Dung ep cac so le 4500->4300)
                        While currentQ >= sp - 50
                            spacingsList.Add(sp)
                            currentQ -= sp
                        End While
                    Next

                    Dim totalParSpace As Double = 0
                    For Each s In spacingsList
                        totalParSpace += s
                    Next

                    ' Whatever the bays do not cover is split evenly between the two ends, so the
                    ' node rows sit centred on the line. Example: 5000 - 4000 gives 500, so
                    ' positions are 500, 1500 … 4500. With no bays there is one position at
                    ' mid-length.
                    Dim remainder As Double = (lThanh - totalParSpace) / 2.0
                    Dim positions As New List(Of Double)
                    positions.Add(remainder) ' Nut dau (bat dau vien)
                    Dim curPos As Double = remainder
                    For Each sp In spacingsList
                        curPos += sp
                        positions.Add(curPos) ' Nut tiep theo
                    Next

                    ' Goc xoay block tuyen tuyen
                    Dim angleBlock As Double = vThanh.AngleOnPlane(New Autodesk.AutoCAD.Geometry.Plane())
                    ' Cross bars run perpendicular to the line.
                    Dim xoayMB As Double = angleBlock + Math.PI / 2.0

                    ' ════════════════════════════════════════════════════════════
                    ' LAT 1: CHAY PHAN TU DAU DEN CUOI (Theo ngat)
                    ' ════════════════════════════════════════════════════════════
                    For i As Integer = 0 To positions.Count - 1
                        ' -- Vẽ Cọc / Nút ở vị trí hiện tại --
                        Dim d1 As Double = positions(i)
                        Dim pGoc As Point3d = ptA + (uX * d1)

                        ' Hai diem nam 2 ben mep theo phuong ngang
                        Dim pDam1 As Point3d = pGoc + (uY * khoangGiaoParallel)
                        Dim pDam2 As Point3d = pGoc - (uY * khoangGiaoParallel)

                        Dim idAction1 = ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, pDam1, 0, "VKW_GIAO_NUT", 1.0, ZoneData.DamNemXDataRegAppName, xData)
                        ' If the block cannot be inserted, a circle sized by khoangCachNut marks
                        ' the node instead.
                        If idAction1 = ObjectId.Null Then ScaffoldHelper.DrawCircle(pDam1, khoangCachNut, "VKW_GIAO_NUT")

                        Dim idAction2 = ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blockName, pDam2, 0, "VKW_GIAO_NUT", 1.0, ZoneData.DamNemXDataRegAppName, xData)
                        If idAction2 = ObjectId.Null Then ScaffoldHelper.DrawCircle(pDam2, khoangCachNut, "VKW_GIAO_NUT")

                        ' Ve thanh ngang noi 2 nut hai ben
                        ScaffoldHelper.InsertWedgeBarBlock(khoangGiao, pDam2, pDam1, xoayMB, ZoneData.DamNemXDataRegAppName, xData)

                        ' -- Ve Xa Go va Giang theo Chieu Doc ngoai tru diem cuoi cung --
                        If i < positions.Count - 1 Then
                            Dim d2 As Double = positions(i + 1)
                            Dim doanPhuongDo As Double = d2 - d1

                            Dim pGocTiep As Point3d = ptA + (uX * d2)
                            Dim pDam1Tiep As Point3d = pGocTiep + (uY * khoangGiaoParallel)
                            Dim pDam2Tiep As Point3d = pGocTiep - (uY * khoangGiaoParallel)

                            ' Giang doc noi toi nut tiep theo
                            ScaffoldHelper.InsertWedgeBarBlock(doanPhuongDo, pDam1, pDam1Tiep, angleBlock, ZoneData.DamNemXDataRegAppName, xData)
                            ScaffoldHelper.InsertWedgeBarBlock(doanPhuongDo, pDam2, pDam2Tiep, angleBlock, ZoneData.DamNemXDataRegAppName, xData)
                        End If
                    Next
                Next

                ' Objects opened through tr are committed only after every line is done. An
                ' exception skips the commit, and the Using disposes tr uncommitted.
                tr.Commit()
            End Using

            ed.WriteMessage(vbLf & ">> VGD DA VE XONG.")

        Catch ex As System.Exception
            ed.WriteMessage(String.Format(vbLf & "[ERROR]: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' CHONG DAM - Chen block chong dam tai cac nut giao da chon.
    ''' Tu dong nhan dien phuong thanh giang (neu co), sau do chon phuong chong dam theo diem click.
    ''' </summary>
    <CommandMethod("VWD_SXCAD")>
    Public Sub VeChongDam_Nem()

        Dim doc = acadApp.DocumentManager.MdiActiveDocument
        SetupDrawingScale() ' Tu dong quy doi khoang cach goc sang don vi ban ve (TLV)
        Dim ed = doc.Editor

        Try
            ' 1. Select cac doi tuong: nut giao dam, cay an, hoac cac thanh giang ngang
            Dim pso As New PromptSelectionOptions()
            pso.MessageForAdding = vbLf & ">> VE CHONG DAM: Quet chon cac nut VA thanh giang ngang lam phuong chuan: "
            Dim filt As New SelectionFilter(New TypedValue() {
                New TypedValue(-4, "<OR"),
                New TypedValue(0, "INSERT"),
                New TypedValue(0, "LINE"),
                New TypedValue(-4, "OR>")})
            Dim psr = ed.GetSelection(pso, filt)
            If psr.Status <> PromptStatus.OK Then Return

            ' -- Tu dong tim toa do cac nut VA goc quay thanh giang --
            Dim snappedNuts As New List(Of Point3d)
            Dim autoAngle As Double? = Nothing ' Defaults to nothing, meaning use splitting closest

            Using tr = doc.TransactionManager.StartTransaction()
                For i = 0 To psr.Value.Count - 1
                    Dim ent = CType(tr.GetObject(psr.Value(i).ObjectId, OpenMode.ForRead), Entity)
                    If TypeOf ent Is BlockReference Then
                        Dim br = CType(ent, BlockReference)
                        Dim blkName = br.Name.ToUpper()
                        ' A dynamic block reference can carry an anonymous name, so the definition
                        ' name is what gets matched.
                        If br.IsDynamicBlock Then
                            Dim btr = CType(tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                            blkName = btr.Name.ToUpper()
                        End If

                        ' Nodes are recognised only by these substrings in the upper-cased name. A
                        ' LINE never counts as a node.
                        If blkName.Contains("CHONGNEM") OrElse blkName.Contains("CHONGDAM") OrElse blkName.Contains("CHONGCONSOL") OrElse blkName.Contains("CHONG_DA") OrElse blkName.Contains("MCGIAONEM") OrElse blkName.Contains("SN_CHONG_DA") Then
                            snappedNuts.Add(br.Position)
                        End If
                        ' The reference angle comes from the last such block or LINE met in the
                        ' selection. An earlier one is overwritten.
                        If blkName.Contains("MBGIAONEMGN") Then
                            ' Lay goc quay thanh giang
                            autoAngle = br.Rotation
                        End If
                    ElseIf TypeOf ent Is Line Then
                        Dim ln = CType(ent, Line)
                        autoAngle = ln.Angle
                    End If
                Next
                tr.Commit()
            End Using

            ' Without any recognised node, nothing is drawn and no direction is asked for.
            If snappedNuts.Count = 0 Then
                ed.WriteMessage(vbLf & ">> Loi: Khong tim thay nut giao nao trong vung quet.")
                Return
            End If

            If autoAngle.HasValue Then
                ed.WriteMessage(vbLf & ">> Da tu dong nhan dien duoc phuong cua thanh giang!")
            End If

            Dim blkDocThue As String = "ChongDaMB"
            Dim count = 0

            ' Kích thước cọc
            Dim half As Double = 25.0 ' Nửa size cọc

            ' BUOC 4: Chon huong chong dam (vector phap)
            Dim ptDirResult As PromptPointResult = ed.GetPoint(vbLf & ">> Click 1 diem chi huong chong dam quay ra: ")
            If ptDirResult.Status <> PromptStatus.OK Then
                ed.WriteMessage(vbLf & ">> Ban da huy chon huong.")
                Return
            End If
            Dim ptDir As Point3d = ptDirResult.Value

            Dim bx0 As Double = snappedNuts.Min(Function(p) p.X)
            Dim bx1 As Double = snappedNuts.Max(Function(p) p.X)
            Dim by0 As Double = snappedNuts.Min(Function(p) p.Y)
            Dim by1 As Double = snappedNuts.Max(Function(p) p.Y)
            ' The pick direction is measured from the centre of the nodes' bounding box, not from
            ' each node.
            Dim cx As Double = (bx0 + bx1) / 2.0
            Dim cy As Double = (by0 + by1) / 2.0

            ' Tu dong nhan dien goc phuong tru tim (Pha tu goc quay cua thanh giang). 
            Dim dirToObj As Double = New Vector3d(ptDir.X - cx, ptDir.Y - cy, 0).AngleOnPlane(New Autodesk.AutoCAD.Geometry.Plane())

            ' Brings any angle into 0..2π so that the differences below can be compared.
            Dim NormalizeAngle As Func(Of Double, Double) =
            Function(a)
                While a >= PI * 2
                    a -= PI * 2
                End While
                While a < 0
                    a += PI * 2
                End While
                Return a
            End Function

            Dim bestAxis As Double
            If autoAngle.HasValue Then
                ' Neu tu dong nhan dien dc thanh giang ngang, chi duoc phep quay phuong tru hoac phuong ngang
                Dim anglePerp As Double = NormalizeAngle(autoAngle.Value + PI / 2.0)
                Dim angleParal As Double = NormalizeAngle(autoAngle.Value - PI / 2.0)

                ' Angular distances are folded into 0..π so that the candidate nearer to the pick
                ' wins across the 0/2π seam.
                Dim dp = Math.Abs(NormalizeAngle(dirToObj) - anglePerp)
                If dp > PI Then dp = Math.Abs(2 * PI - dp)

                Dim da = Math.Abs(NormalizeAngle(dirToObj) - angleParal)
                If da > PI Then da = Math.Abs(2 * PI - da)

                bestAxis = If(dp < da, anglePerp, angleParal)
            Else
                ' Ep vao cac goc thang hoac tru tim
                bestAxis = (Math.Truncate(dirToObj / (PI / 2.0) + 0.5)) * (PI / 2.0)
            End If

            Dim nx As Double = Math.Cos(bestAxis)
            Dim ny As Double = Math.Sin(bestAxis)

            ' 2. Phan tich vi tri Line (nut) chay theo phuong vuong goc de bo tri
            Dim spacingDirs As New List(Of Double)
            ' Each node's position along the chosen axis decides which row it belongs to.
            For Each ptNut As Point3d In snappedNuts
                spacingDirs.Add(ptNut.X * nx + ptNut.Y * ny)
            Next

            ' 3. Xep so le (Staggering) -> Tao Grid can deu nhau
            Dim gridPositions As New List(Of Double)
            Dim threshold As Double = 50.0

            ' Projections within 50 of an existing row join that row, and the first value seen is
            ' kept. The row set therefore depends on selection order, and rows can end up less
            ' than 100 apart.
            For Each val As Double In spacingDirs
                Dim exists As Boolean = False
                For Each gp In gridPositions
                    If Math.Abs(gp - val) < threshold Then
                        exists = True
                        Exit For
                    End If
                Next
                If Not exists Then
                    gridPositions.Add(val)
                End If
            Next

            gridPositions.Sort()

            Dim totalCount As Integer = gridPositions.Count

            Using tr = doc.TransactionManager.StartTransaction()
                ScaffoldHelper.EnsureLayer("VKW_GIAO_DAM", 2)
                ' With zero or one row, every block faces bestAxis.
                If totalCount <= 1 Then
                    Dim rot As Double = bestAxis - Math.PI / 2.0 'phuong ngang theo yeu cau
                    For Each oPt In snappedNuts
                        mdl_ve.pt = oPt ' Gan cho bien toan cuc de su dung
                        ' The block is pushed half (25) out from the node in its facing direction
                        ' and turned a quarter turn back from that facing.
                        Dim pDam As Point3d = mdl_ve.pt + New Vector3d(Math.Cos(bestAxis) * half, Math.Sin(bestAxis) * half, 0)
                        ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blkDocThue, pDam, rot, "VKW_GIAO_DAM", 1.0, ZoneData.DamNemXDataRegAppName, "")
                        count += 1
                    Next
                Else
                    ' Vi du 3 nut: Alignment chinh thang (vi tri chinh la l, l+2, l+4..)
                    ' -> Day chinh: huong bestAxis, so le
                    ' -> Day phu (l+1, l+3...): huong la bestAxis + PI (nguoc lai)

                    For Each oPt In snappedNuts
                        mdl_ve.pt = oPt ' Gan cho bien toan cuc de su dung
                        Dim ptDir1 As Double = mdl_ve.pt.X * nx + mdl_ve.pt.Y * ny

                        ' Tim xem no nam o grid so may.
                        Dim bestIdx As Integer = 0
                        Dim minDesc As Double = 1.0E+99
                        For j = 0 To gridPositions.Count - 1
                            If Math.Abs(ptDir1 - gridPositions(j)) < minDesc Then
                                minDesc = Math.Abs(ptDir1 - gridPositions(j))
                                bestIdx = j
                            End If
                        Next

                        ' Rows alternate facing by their sorted index: even rows face bestAxis and
                        ' odd rows face the opposite way. Each node takes the row with the nearest
                        ' projection.
                        Dim localAxis As Double = If(bestIdx Mod 2 = 0, bestAxis, NormalizeAngle(bestAxis + PI))

                        Dim localRot As Double = localAxis - Math.PI / 2.0 'phuong ngang
                        Dim pDam As Point3d = mdl_ve.pt + New Vector3d(Math.Cos(localAxis) * half, Math.Sin(localAxis) * half, 0)
                        ScaffoldHelper.InsertBlock(ScaffoldHelper.WedgeDwgPath, blkDocThue, pDam, localRot, "VKW_GIAO_DAM", 1.0, ZoneData.DamNemXDataRegAppName, "")
                        count += 1
                    Next
                End If
                tr.Commit()
            End Using
            ' count counts insert calls. The returned id is not checked.
            ed.WriteMessage(vbLf & String.Format(">> DA VE XONG {0} CAY CHONG DAM", count))

        Catch ex As System.Exception
            ed.WriteMessage(String.Format(vbLf & "[ERROR]: {0}", ex.Message))
        End Try
    End Sub

End Module
End Namespace
