' Draws the reinforcement plan of a tank base or lid slab into the active AutoCAD drawing, and
' separately computes the weight of the same steel. VeThepSlab makes two passes over the axis
' grid. The first pass groups bars by rounded clear length into count dictionaries and gives each
' distinct length a mark number. The second pass, inside one document lock and transaction, draws
' the outline, lid openings, wall-opening ticks, cell outlines, bars and dimensions, then builds
' the steel schedule table. TinhKhoiLuongThepSlab repeats the counting pass without drawing and
' sums weights. Both share the same helpers: void cells come from MakePanelId strings matched
' against inactive panels, runs of solid cells come from GetActiveXSpans/GetActiveYSpans, and lid
' openings are handled by SplitByOpenings and ClipAgainstOpenings.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.BE_NUOC_3D
Imports vallavan.Tao_Thep

''' <summary>
''' Keeps no state between calls: every method builds its own dictionaries and lists from the grid
''' and slab data it is given, so calls can run in any order.
''' </summary>
Public Module SlabDrawModule_Be3D

    ' =========================================================
    ' VẼ THÉP ĐÁY BỂ / NẮP BỂ THEO TRỤC 3D
    ' slabType: 0 = Đáy bể (Base), 1 = Nắp bể (Lid)
    ' Opening: tự động cắt thép theo lỗ trên bản
    ' =========================================================
    Public Sub VeThepSlab(d As SlabSteelData,
                           grid As TankGridSystem,
                           slabType As SlabBeType)

        ' With fewer than two axes in a direction, nX or nY would be zero and there would be no
        ' cell to reinforce, so the user is told and nothing is drawn.
        If grid.AxesX.Count < 2 OrElse grid.AxesY.Count < 2 Then
            MsgBox("Chưa khai báo đủ trục bể (cần ít nhất 2 trục X và 2 trục Y).", vbApplicationModal)
            Exit Sub
        End If
        ' If Kiem_Tra_Ban_Quyen99 returns False, the Active_main form is shown modally and the
        ' command ends before any prompt or drawing.
        Dim frm As New Active_main
        If frm.Kiem_Tra_Ban_Quyen99() = False Then
            Call Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
            Exit Sub
        End If


        ' Runs once, before the insertion-point prompt and before any of the drawing helpers below
        ' are used.
        Call Khoi_Tao_sxcad()

        ' Overhang of the slab beyond the outer faces of the outermost wall sections, chosen per
        ' slab type; it widens every outer boundary below.
        Dim extraW As Double = If(slabType = SlabBeType.Base, grid.BaseExtraWidth, grid.LidExtraWidth)
        ' Mark prefix added to every bar number in both the drawing and the table, so mark 3
        ' becomes "Đ3" on a base and "N3" on a lid.
        Dim prefix As String = If(slabType = SlabBeType.Base, "Đ", "N")
        ' Counts cells, not axes: four X axes give nX = 3, with cells 0..2 lying between axes
        ' 0..3.
        Dim nX As Integer = grid.AxesX.Count - 1
        Dim nY As Integer = grid.AxesY.Count - 1

        ' VB array bounds are inclusive, so these arrays hold nX + 1 and nY + 1 values, one per
        ' axis, as BuildExtCoords expects.
        Dim extX(nX) As Double, extY(nY) As Double
        BuildExtCoords(grid, extraW, extX, extY)

        Dim khoang_ct As Point3d = Point3d.Origin
        ' Asks for the plan's insertion point; when the prompt is cancelled, SYS_GET_OUT2 is set
        ' and the command returns before anything is created.
        ChonDiemChen(Point3d.Origin, khoang_ct, {"Chọn vị trí đặt mặt bằng thép..."})
        If SYS_GET_OUT2 Then Exit Sub
        ' The picked point is rounded to whole units and used only as an offset (X0, Y0) added to
        ' every drawn coordinate; all geometry below stays in local grid coordinates.
        Dim X0 As Double = Math.Round(khoang_ct.X)
        Dim Y0 As Double = Math.Round(khoang_ct.Y)
        Dim TyLeBanVe As Double = grid.TyLeBanVe
        Dim NorlazoVe As Double = grid.NorlazoVeThep
        ' chonLoaiThep 1 selects "THEP-LOAI 3", 2 selects "THEP-LOAI 2", and any other value
        ' selects "THEP-LOAI 1"; the string is passed unchanged to every bar insertion.
        Dim LoaiThep As String = If(d.chonLoaiThep = 1, "THEP-LOAI 3",
                                    If(d.chonLoaiThep = 2, "THEP-LOAI 2", "THEP-LOAI 1"))
        ' Hook length used at both ends of each drawn bar; the schedule uses its own integer copy,
        ' Mocthep1, further down.
        Dim Mocthep As Double = Convert.ToDouble(grid.Mocthep)
        ' ChenThepKhoangRai receives the flag as the text "ON" or "OFF", not as a Boolean.
        Dim KRai As String = If(d.cKHOANG_RAI, "ON", "OFF")
        Dim xaydung As String = If(slabType = SlabBeType.Base, "ĐÁY BỂ", "NẮP BỂ")

        ' Sets up the dimension style for this drawing scale before any AddDimSXC call inside the
        ' transaction.
        Khoi_Tao_Dim_Style(TyLeBanVe)

        ' Spacing unit for the annotation rows. At scale 100 it is 500, so the first dimension row
        ' sits 500 below the slab, the overall row 1000 below, and the title 2500 below.
        Dim Khoang_moi As Double = TyLeBanVe * 5.0
        ' Title text height, which also grows with the drawing scale: 250 at scale 100.
        Dim Th_chu_bang As Double = TyLeBanVe * 2.5
        Dim t2 As Double = Th_chu_bang / 300.0

        ' Inactive panels of this slab type become void cells. Their Id strings must match the
        ' format built by MakePanelId, or no cell is treated as void.
        Dim hasVoids As Boolean = False
        Dim voidIds As New HashSet(Of String)()
        If grid.SlabBePanels IsNot Nothing Then
            For Each pnl In grid.SlabBePanels.Panels
                If pnl.SlabType = slabType AndAlso Not pnl.IsActive Then
                    voidIds.Add(pnl.Id)
                End If
            Next
        End If
        ' Decides below whether the slab outline is traced cell by cell or drawn as one rectangle.
        hasVoids = voidIds.Count > 0

        ' Only a lid takes openings. For a base the list stays empty, so SplitByOpenings returns
        ' the whole strip and ClipAgainstOpenings returns the uncut bar.
        Dim blocks As New List(Of SlabOpeningData)
        If slabType = SlabBeType.Lid Then blocks.AddRange(grid.LidOpenings)

        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database

        ' Outer concrete boundary: the outer face of the first or last axis section plus the
        ' overhang. With axis 0 at 0, SectionB 300 and extraW 200, owX0 = -150 - 200 = -350.
        Dim owX0 As Double = grid.AxesX(0).Coordinate - grid.AxesX(0).SectionB / 2.0 - extraW
        Dim owXN As Double = grid.AxesX(nX).Coordinate + grid.AxesX(nX).SectionB / 2.0 + extraW
        Dim owY0 As Double = grid.AxesY(0).Coordinate - grid.AxesY(0).SectionB / 2.0 - extraW
        Dim owYN As Double = grid.AxesY(nY).Coordinate + grid.AxesY(nY).SectionB / 2.0 + extraW

        ''''''''''''''''''''''
        ' DEM KẾT QUẢ
        Dim dic_CTHEP_Y As New Dictionary(Of Integer, Integer)
        ' Each dictionary maps a rounded bar length in mm to a total bar count. The _CTHEP_ pair
        ' is for the bottom layer and the _Lbar_ pair for the top layer; the _Y entries are bars
        ' running along X placed across Y strips, and the _X entries are the reverse.
        Dim dic_CTHEP_X As New Dictionary(Of Integer, Integer)
        Dim dic_Lbar_Y As New Dictionary(Of Integer, Integer)
        Dim dic_Lbar_X As New Dictionary(Of Integer, Integer)

        'Dọc trục 2
        For iy As Integer = 0 To nY - 1
            Dim ySec_s As Double = If(iy = 0, owY0, extY(iy))
            Dim ySec_e As Double = If(iy = nY - 1, owYN, extY(iy + 1))
            ' Cutting the strip at lid-opening edges gives each piece its own bar count, so bars
            ' beside an opening and bars through it are counted separately.
            For Each Sec As Tuple(Of Double, Double) In SplitByOpenings(ySec_s, ySec_e, blocks, True)
                Dim ycLo As Double = Sec.Item1
                Dim Ldoan_cl As Double = Sec.Item2 - Sec.Item1
                If Ldoan_cl <= 0.0 Then Continue For
                ' Probe line at a quarter of the piece. ClipAgainstOpenings cuts a bar only when
                ' this line lies inside an opening's band. The drawing pass uses the same quarter
                ' point, so the counted and the drawn bar lengths agree.
                Dim y_cat_1 As Double = ycLo + 0.25 * Ldoan_cl

                ' A bar runs across one unbroken run of solid cells in this row. It starts at the
                ' outer face of the run's first axis and ends at the outer face of the axis after
                ' its last cell, or at the slab boundary when the run reaches the slab edge.
                For Each sp_txy As Tuple(Of Integer, Integer) In GetActiveXSpans(grid, voidIds, iy, nX, slabType)
                    Dim xLo As Double = If(sp_txy.Item1 = 0, owX0, grid.AxesX(sp_txy.Item1).Coordinate - grid.AxesX(sp_txy.Item1).SectionB / 2.0)
                    Dim xHi As Double = If(sp_txy.Item2 = nX - 1, owXN, grid.AxesX(sp_txy.Item2 + 1).Coordinate + grid.AxesX(sp_txy.Item2 + 1).SectionB / 2.0)

                    ' Each piece left after removing crossed openings becomes a separate bar
                    ' length.
                    For Each ClipAb As Tuple(Of Double, Double) In ClipAgainstOpenings(xLo, xHi, y_cat_1, blocks, True)
                        ' Clear length minus cover at both ends, rounded. A bar from 0 to 6000
                        ' with NorlazoVe 50 gives key 5900. The drawing pass rebuilds this exact
                        ' key to find the bar's mark.
                        Dim Lbar_mm As Integer = CInt(Math.Round(ClipAb.Item2 - ClipAb.Item1 - 2.0 * NorlazoVe))
                        ' Bars per piece are floor(length / spacing) + 1: a 2450 piece at a_X 200
                        ' gives 12.25, floored to 12, plus 1 = 13. The count comes from the strip
                        ' piece, so every clipped segment in it adds the same number.
                        Dim SL As Integer = CInt(Math.Round(Math.Floor((Ldoan_cl / d.a_X)) + 1))
                        ' Bars of equal rounded length from different strips or runs merge into
                        ' one count.
                        If dic_CTHEP_Y.ContainsKey(Lbar_mm) Then
                            dic_CTHEP_Y(Lbar_mm) += SL
                        Else
                            dic_CTHEP_Y.Add(Lbar_mm, SL)
                        End If
                    Next
                Next
            Next
        Next

        'Dọc trục 1
        For ix As Integer = 0 To nX - 1
            ' Same walk with the axes swapped: X strips from the extended coordinates, bars
            ' running in Y across solid runs of each column, spaced by a_Y.
            Dim xSec_s As Double = If(ix = 0, owX0, extX(ix))
            Dim xSec_e As Double = If(ix = nX - 1, owXN, extX(ix + 1))
            For Each Sec As Tuple(Of Double, Double) In SplitByOpenings(xSec_s, xSec_e, blocks, False)
                Dim Lo As Double = Sec.Item1
                Dim Ldoan_cl As Double = Sec.Item2 - Sec.Item1
                If Ldoan_cl <= 0.0 Then Continue For
                Dim x_cat_1 As Double = Lo + 0.25 * Ldoan_cl

                For Each sp_txy As Tuple(Of Integer, Integer) In GetActiveYSpans(grid, voidIds, ix, nY, slabType)
                    Dim yLo As Double = If(sp_txy.Item1 = 0, owY0, grid.AxesY(sp_txy.Item1).Coordinate - grid.AxesY(sp_txy.Item1).SectionB / 2.0)
                    Dim yHi As Double = If(sp_txy.Item2 = nY - 1, owYN, grid.AxesY(sp_txy.Item2 + 1).Coordinate + grid.AxesY(sp_txy.Item2 + 1).SectionB / 2.0)

                    For Each ClipAb As Tuple(Of Double, Double) In ClipAgainstOpenings(yLo, yHi, x_cat_1, blocks, False)
                        Dim Lbar_mm As Integer = CInt(Math.Round(ClipAb.Item2 - ClipAb.Item1 - 2.0 * NorlazoVe))
                        Dim SL As Integer = CInt(Math.Round(Math.Floor((Ldoan_cl / d.a_Y)) + 1))
                        ' Single-line form of the same merge-by-length step used above.
                        If dic_CTHEP_X.ContainsKey(Lbar_mm) Then dic_CTHEP_X(Lbar_mm) += SL Else dic_CTHEP_X.Add(Lbar_mm, SL)
                    Next
                Next
            Next
        Next

        'Dọc trục 2 trên
        If d.cLOP_TREN Then
            For iy As Integer = 0 To nY - 1
                Dim ySec_s As Double = If(iy = 0, owY0, extY(iy))
                Dim ySec_e As Double = If(iy = nY - 1, owYN, extY(iy + 1))
                For Each Sec As Tuple(Of Double, Double) In SplitByOpenings(ySec_s, ySec_e, blocks, True)
                    Dim ycLo As Double = Sec.Item1
                    Dim Ldoan_cl As Double = Sec.Item2 - Sec.Item1
                    If Ldoan_cl <= 0.0 Then Continue For
                    Dim y_cat_1 As Double = ycLo + 0.75 * Ldoan_cl

                    For Each sp_txy As Tuple(Of Integer, Integer) In GetActiveXSpans(grid, voidIds, iy, nX, slabType)
                        Dim xLo As Double = If(sp_txy.Item1 = 0, owX0, grid.AxesX(sp_txy.Item1).Coordinate - grid.AxesX(sp_txy.Item1).SectionB / 2.0)
                        Dim xHi As Double = If(sp_txy.Item2 = nX - 1, owXN, grid.AxesX(sp_txy.Item2 + 1).Coordinate + grid.AxesX(sp_txy.Item2 + 1).SectionB / 2.0)

                        For Each ClipAb As Tuple(Of Double, Double) In ClipAgainstOpenings(xLo, xHi, y_cat_1, blocks, True)
                            Dim Lbar_mm As Integer = CInt(Math.Round(ClipAb.Item2 - ClipAb.Item1 - 2.0 * NorlazoVe))
                            ' Top-layer bars along X use a_X_TREN, so the same strip can give a
                            ' different count than the bottom layer.
                            Dim SL As Integer = CInt(Math.Round(Math.Floor((Ldoan_cl / d.a_X_TREN)) + 1))
                            If dic_Lbar_Y.ContainsKey(Lbar_mm) Then
                                dic_Lbar_Y(Lbar_mm) += SL
                            Else
                                dic_Lbar_Y.Add(Lbar_mm, SL)
                            End If
                        Next
                    Next
                Next
            Next

            'Dọc trục 1
            For ix As Integer = 0 To nX - 1
                Dim xSec_s As Double = If(ix = 0, owX0, extX(ix))
                Dim xSec_e As Double = If(ix = nX - 1, owXN, extX(ix + 1))
                For Each Sec As Tuple(Of Double, Double) In SplitByOpenings(xSec_s, xSec_e, blocks, False)
                    Dim Lo As Double = Sec.Item1
                    Dim Ldoan_cl As Double = Sec.Item2 - Sec.Item1
                    If Ldoan_cl <= 0.0 Then Continue For
                    Dim x_cat_1 As Double = Lo + 0.75 * Ldoan_cl

                    For Each sp_txy As Tuple(Of Integer, Integer) In GetActiveYSpans(grid, voidIds, ix, nY, slabType)
                        Dim yLo As Double = If(sp_txy.Item1 = 0, owY0, grid.AxesY(sp_txy.Item1).Coordinate - grid.AxesY(sp_txy.Item1).SectionB / 2.0)
                        Dim yHi As Double = If(sp_txy.Item2 = nY - 1, owYN, grid.AxesY(sp_txy.Item2 + 1).Coordinate + grid.AxesY(sp_txy.Item2 + 1).SectionB / 2.0)

                        For Each ClipAb As Tuple(Of Double, Double) In ClipAgainstOpenings(yLo, yHi, x_cat_1, blocks, False)
                            Dim Lbar_mm As Integer = CInt(Math.Round(ClipAb.Item2 - ClipAb.Item1 - 2.0 * NorlazoVe))
                            ' Top-layer bars along Y use a_Y_TREN.
                            Dim SL As Integer = CInt(Math.Round(Math.Floor((Ldoan_cl / d.a_Y_TREN)) + 1))
                            If dic_Lbar_X.ContainsKey(Lbar_mm) Then dic_Lbar_X(Lbar_mm) += SL Else dic_Lbar_X.Add(Lbar_mm, SL)
                        Next
                    Next
                Next
            Next

        End If

        ' Tạo dic số hiệu thép
        Dim dic_SH_THEPy_Y As New Dictionary(Of Integer, Integer)
        Dim dic_SH_THEPy_X As New Dictionary(Of Integer, Integer)
        Dim dic_SH_THEP_Y As New Dictionary(Of Integer, Integer)
        Dim dic_SH_THEP_X As New Dictionary(Of Integer, Integer)
        'Số hiệu thép
        Dim sh As Integer = 1
        Dim lisSH As New List(Of Integer)

        'Lớp dưới
        lisSH = New List(Of Integer)(dic_CTHEP_Y.Keys)
        ' Sort then Reverse gives descending order, so the longest bar in each group gets the
        ' lowest mark.
        lisSH.Sort()
        lisSH.Reverse()
        For Each L In lisSH
            dic_SH_THEPy_Y.Add(L, sh)
            sh += 1
        Next
        lisSH = New List(Of Integer)(dic_CTHEP_X.Keys)
        lisSH.Sort()
        lisSH.Reverse()
        For Each L In lisSH
            dic_SH_THEPy_X.Add(L, sh)
            sh += 1
        Next

        ' With no top layer these two dictionaries stay empty, and their loops in the drawing and
        ' schedule are skipped too.
        If d.cLOP_TREN Then
            lisSH = New List(Of Integer)(dic_Lbar_Y.Keys)
            lisSH.Sort()
            lisSH.Reverse()
            For Each L In lisSH
                dic_SH_THEP_Y.Add(L, sh)
                sh += 1
            Next
            lisSH = New List(Of Integer)(dic_Lbar_X.Keys)
            lisSH.Sort()
            lisSH.Reverse()
            For Each L In lisSH
                dic_SH_THEP_X.Add(L, sh)
                sh += 1
            Next
        End If

        ' SỐ HIỆU BẢN
        Dim SHbar As Integer = 1
        ' All entities created through tr below belong to this one transaction. If anything throws
        ' before Commit, the Using blocks dispose it without committing.
        Using xaydung_0 As DocumentLock = doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                ' The same outer boundary values as owX0..owYN, recomputed under the names the
                ' outline and dimension code uses.
                Dim xL = grid.AxesX(0).Coordinate - grid.AxesX(0).SectionB / 2.0 - extraW
                Dim xR = grid.AxesX(nX).Coordinate + grid.AxesX(nX).SectionB / 2.0 + extraW
                Dim yB = grid.AxesY(0).Coordinate - grid.AxesY(0).SectionB / 2.0 - extraW
                Dim yT = grid.AxesY(nY).Coordinate + grid.AxesY(nY).SectionB / 2.0 + extraW

                ' ---------------------------------------------------------
                ' VẼ ĐƯỜNG NORLAZO BẢN
                ' ---------------------------------------------------------
                If hasVoids Then
                    ' With void cells the outline is not a rectangle, so DrawBoundaryPolygons
                    ' traces the edges of solid cells into one or more closed polylines.
                    DrawBoundaryPolygons(grid, voidIds, nX, nY, xL, xR, yB, yT, X0, Y0, slabType, LA_BT())
                Else
                    ' With no voids the outline is the outer rectangle, closed by repeating the
                    ' first corner.
                    Dim pl_var As New ArrayList()
                    pl_var.Add(New Point2d(xL + X0, yB + Y0))
                    pl_var.Add(New Point2d(xR + X0, yB + Y0))
                    pl_var.Add(New Point2d(xR + X0, yT + Y0))
                    pl_var.Add(New Point2d(xL + X0, yT + Y0))
                    pl_var.Add(New Point2d(xL + X0, yB + Y0))
                    Add_PLine2c(pl_var, LA_BT, -1)
                End If

                ' Vẽ Hộp Lỗ (nếu là Nắp bể)
                If slabType = SlabBeType.Lid Then
                    ' Each opening is drawn from its lower-left corner (X, Y) with Width and
                    ' Height, offset to the insertion point.
                    For Each blk In blocks
                        Dim pl1 As New ArrayList()
                        pl1.Add(New Point2d(blk.X + X0, blk.Y + Y0))
                        pl1.Add(New Point2d(blk.X + blk.Width + X0, blk.Y + Y0))
                        pl1.Add(New Point2d(blk.X + blk.Width + X0, blk.Y + blk.Height + Y0))
                        pl1.Add(New Point2d(blk.X + X0, blk.Y + blk.Height + Y0))
                        pl1.Add(New Point2d(blk.X + X0, blk.Y + Y0))
                        Add_PLine2c(pl1, LA_BT, -1)

                        ' Vẽ đường gạch chéo qua lỗ
                        Dim pl_line As New ArrayList()
                        ' Three-point open polyline from the top-left corner, through a point at
                        ' 65% of the width and 79% of the height, to the bottom-right corner, in
                        ' colour 6.
                        pl_line.Add(New Point2d(blk.X + X0, blk.Y + blk.Height + Y0))
                        pl_line.Add(New Point2d(blk.X + blk.Width * 0.65 + X0, blk.Y + blk.Height * 0.79 + Y0))
                        pl_line.Add(New Point2d(blk.X + blk.Width + X0, blk.Y + Y0))
                        AddPLineColor(tr, db, pl_line, LA_BT, 6)
                    Next
                End If

                ' ---------------------------------------------------------
                ' VẠCH ĐÁNH DẤU LỖ TƯỜNG
                ' ---------------------------------------------------------

                For Each kvp As KeyValuePair(Of String, WallDesignData) In grid.WallDesigns
                    Dim wallDes = kvp.Value
                    If wallDes.WallOpenings.Count = 0 Then Continue For

                    If wallDes.AxisDir = "X" Then
                        ' Tường theo trục X: vẽ các vạch ngang tại mép lỗ
                        Dim axis = grid.AxesX.FirstOrDefault(Function(a) a.Id = wallDes.AxisId)
                        If axis Is Nothing Then Continue For
                        ' The axis coordinate is used as the X position of the tick and half the
                        ' section width as its reach, so the tick spans the wall thickness
                        ' horizontally.
                        Dim gt_Y = axis.Coordinate
                        Dim chieucao = axis.SectionB / 2
                        For Each opening In wallDes.WallOpenings
                            ' Opening edges are measured from the first Y axis. PosAlongWall 1000
                            ' and Width 800 with AxesY(0) at 0 give ticks at Y = 1000 and Y =
                            ' 1800.
                            Dim opy = grid.AxesY(0).Coordinate + opening.PosAlongWall
                            Dim opy1 = grid.AxesY(0).Coordinate + opening.PosAlongWall + opening.Width
                            AddTickLineColor(tr, gt_Y - chieucao, opy, gt_Y + chieucao, opy, X0, Y0, 6)
                            AddTickLineColor(tr, gt_Y - chieucao, opy1, gt_Y + chieucao, opy1, X0, Y0, 6)
                        Next
                    ElseIf wallDes.AxisDir = "Y" Then
                        ' Mirror case: the axis coordinate becomes the Y position, and opening
                        ' edges are measured from the first X axis.
                        Dim axis = grid.AxesY.FirstOrDefault(Function(a) a.Id = wallDes.AxisId)
                        If axis Is Nothing Then Continue For
                        Dim gt_X = axis.Coordinate
                        Dim chrong = axis.SectionB / 2
                        For Each opening In wallDes.WallOpenings
                            Dim opx = grid.AxesX(0).Coordinate + opening.PosAlongWall
                            Dim opx1 = grid.AxesX(0).Coordinate + opening.PosAlongWall + opening.Width
                            AddTickLineColor(tr, opx, gt_X - chrong, opx, gt_X + chrong, X0, Y0, 6)
                            AddTickLineColor(tr, opx1, gt_X - chrong, opx1, gt_X + chrong, X0, Y0, 6)
                        Next
                    End If
                Next
                ' ---------------------------------------------------------
                ' ĐƯỜNG NORLAZO Ô BẢN (NÉT ĐỨT)
                ' ---------------------------------------------------------

                For ix As Integer = 0 To nX - 1
                    For iy As Integer = 0 To nY - 1

                        ' Kiểm tra panel void: bỏ qua ô trống
                        If IsCellVoid(grid, voidIds, ix, iy, slabType) Then Continue For

                        Dim x_min As Double = grid.AxesX(ix).Coordinate + grid.AxesX(ix).SectionB / 2.0 + X0
                        Dim x_max As Double = grid.AxesX(ix + 1).Coordinate - grid.AxesX(ix + 1).SectionB / 2.0 + X0
                        Dim y_min As Double = grid.AxesY(iy).Coordinate + grid.AxesY(iy).SectionB / 2.0 + Y0
                        Dim y_max As Double = grid.AxesY(iy + 1).Coordinate - grid.AxesY(iy + 1).SectionB / 2.0 + Y0

                        Dim pl_var As New ArrayList()
                        pl_var.Add(New Point2d(x_min, y_min))
                        pl_var.Add(New Point2d(x_max, y_min))
                        pl_var.Add(New Point2d(x_max, y_max))
                        pl_var.Add(New Point2d(x_min, y_max))
                        pl_var.Add(New Point2d(x_min, y_min))
                        Add_PLine2c(pl_var, LA_DUT, -1)
                    Next
                Next

                ' ── Thép trục 1 lớp dưới ──
                For iy As Integer = 0 To nY - 1
                    Dim ySec_s As Double = If(iy = 0, owY0, extY(iy))
                    Dim ySec_e As Double = If(iy = nY - 1, owYN, extY(iy + 1))

                    For Each Sec As Tuple(Of Double, Double) In SplitByOpenings(ySec_s, ySec_e, blocks, True)
                        Dim ycLo As Double = Sec.Item1
                        Dim ycHi As Double = Sec.Item2
                        If ycHi - ycLo <= 0.0 Then
                            Continue For
                        End If
                        Dim y_cat_1 As Double = ycLo + 0.25 * (ycHi - ycLo)

                        For Each sp_txy As Tuple(Of Integer, Integer) In GetActiveXSpans(grid, voidIds, iy, nX, slabType)
                            Dim xLo As Double = If(sp_txy.Item1 = 0, owX0, grid.AxesX(sp_txy.Item1).Coordinate - grid.AxesX(sp_txy.Item1).SectionB / 2.0)
                            Dim xHi As Double = If(sp_txy.Item2 = nX - 1, owXN, grid.AxesX(sp_txy.Item2 + 1).Coordinate + grid.AxesX(sp_txy.Item2 + 1).SectionB / 2.0)

                            For Each ClipAb As Tuple(Of Double, Double) In ClipAgainstOpenings(xLo, xHi, y_cat_1, blocks, True)
                                Dim xa As Double = ClipAb.Item1
                                Dim xb As Double = ClipAb.Item2
                                ' Ends of the clipped bar on the probe line, shifted to the
                                ' insertion point.
                                Dim goc As New Point3d(xa + X0, y_cat_1 + Y0, 0.0)
                                Dim goi As New Point3d(xb + X0, y_cat_1 + Y0, 0.0)
                                ' Polar pulls each end toward the other by NorlazoVe, so the drawn
                                ' bar is as long as its counted Lbar_mm.
                                Dim grp As New Line(Polar(goc, goi, NorlazoVe), Polar(goi, goc, NorlazoVe))
                                ' Distribution line across the strip piece at the bar's start. The
                                ' top layer uses the bar's far end instead, so the two layers'
                                ' distribution marks fall at opposite ends.
                                Dim ids As New Line(New Point3d(xa + X0, ycLo + Y0, 0.0), New Point3d(xa + X0, ycHi + Y0, 0.0))

                                Dim SHthep As Integer = 1
                                ' Rebuilds the counting key from the same clipped ends to fetch
                                ' the mark assigned earlier.
                                dic_SH_THEPy_Y.TryGetValue(CInt(Math.Round(xb - xa - 2.0 * NorlazoVe)), SHthep)
                                ' Label is diameter, "a", spacing, so DK_X 12 with a_X 200 reads
                                ' "12a200", with hook length Mocthep at both ends and a mark such
                                ' as "Đ1".
                                clsThepCoKhoangRai.ChenThepKhoangRai(grp, d.DK_X.ToString + "a" + d.a_X.ToString, Mocthep, Mocthep, ids, TyLeBanVe, KRai, LoaiThep, 0, prefix + SHthep.ToString)

                            Next
                        Next
                    Next
                Next

                ' Top-layer bars along X are drawn only when that layer was counted.
                If d.cLOP_TREN Then

                    ' ── Thép trục 1 lớp trên ──
                    For iy As Integer = 0 To nY - 1
                        Dim ySec_s As Double = If(iy = 0, owY0, extY(iy))
                        Dim ySec_e As Double = If(iy = nY - 1, owYN, extY(iy + 1))

                        For Each Sec As Tuple(Of Double, Double) In SplitByOpenings(ySec_s, ySec_e, blocks, True)
                            Dim ycLo As Double = Sec.Item1
                            Dim ycHi As Double = Sec.Item2
                            If ycHi - ycLo <= 0.0 Then
                                Continue For
                            End If
                            Dim y_cat_1 As Double = ycLo + 0.75 * (ycHi - ycLo)

                            For Each sp_txy As Tuple(Of Integer, Integer) In GetActiveXSpans(grid, voidIds, iy, nX, slabType)
                                Dim xLo As Double = If(sp_txy.Item1 = 0, owX0, grid.AxesX(sp_txy.Item1).Coordinate - grid.AxesX(sp_txy.Item1).SectionB / 2.0)
                                Dim xHi As Double = If(sp_txy.Item2 = nX - 1, owXN, grid.AxesX(sp_txy.Item2 + 1).Coordinate + grid.AxesX(sp_txy.Item2 + 1).SectionB / 2.0)

                                For Each ClipAb As Tuple(Of Double, Double) In ClipAgainstOpenings(xLo, xHi, y_cat_1, blocks, True)
                                    Dim xa As Double = ClipAb.Item1
                                    Dim xb As Double = ClipAb.Item2
                                    Dim goc As New Point3d(xa + X0, y_cat_1 + Y0, 0.0)
                                    Dim goi As New Point3d(xb + X0, y_cat_1 + Y0, 0.0)
                                    Dim grp As New Line(Polar(goc, goi, NorlazoVe), Polar(goi, goc, NorlazoVe))
                                    ' Distribution line placed at the far end xb, opposite the
                                    ' bottom layer's.
                                    Dim ids As New Line(New Point3d(xb + X0, ycLo + Y0, 0.0), New Point3d(xb + X0, ycHi + Y0, 0.0))

                                    Dim SHthep As Integer = 1
                                    dic_SH_THEP_Y.TryGetValue(CInt(Math.Round(xb - xa - 2.0 * NorlazoVe)), SHthep)
                                    ' Uses the top-layer diameter and spacing in the label, and a
                                    ' mark from the top-layer dictionary.
                                    clsThepCoKhoangRai.ChenThepKhoangRai(grp, d.DK_X_TREN.ToString & "a" & d.a_X_TREN.ToString, Mocthep, Mocthep, ids, TyLeBanVe, KRai, LoaiThep, 0, prefix + SHthep.ToString)
                                Next
                            Next
                        Next
                    Next
                End If

                ' ── Thép trục 2 lớp dưới ──
                For ix As Integer = 0 To nX - 1
                    Dim xSec_s As Double = If(ix = 0, owX0, extX(ix))
                    Dim xSec_e As Double = If(ix = nX - 1, owXN, extX(ix + 1))

                    For Each Sec As Tuple(Of Double, Double) In SplitByOpenings(xSec_s, xSec_e, blocks, False)
                        Dim xcLo As Double = Sec.Item1
                        Dim xcHi As Double = Sec.Item2
                        If xcHi - xcLo <= 0.0 Then
                            Continue For
                        End If
                        Dim x_cat_1 As Double = xcLo + 0.25 * (xcHi - xcLo)

                        For Each sp_txy As Tuple(Of Integer, Integer) In GetActiveYSpans(grid, voidIds, ix, nY, slabType)
                            Dim yLo As Double = If(sp_txy.Item1 = 0, owY0, grid.AxesY(sp_txy.Item1).Coordinate - grid.AxesY(sp_txy.Item1).SectionB / 2.0)
                            Dim yHi As Double = If(sp_txy.Item2 = nY - 1, owYN, grid.AxesY(sp_txy.Item2 + 1).Coordinate + grid.AxesY(sp_txy.Item2 + 1).SectionB / 2.0)

                            For Each ClipAb As Tuple(Of Double, Double) In ClipAgainstOpenings(yLo, yHi, x_cat_1, blocks, False)
                                Dim ya As Double = ClipAb.Item1
                                Dim yb1 As Double = ClipAb.Item2
                                Dim goc As New Point3d(x_cat_1 + X0, ya + Y0, 0.0)
                                Dim goi As New Point3d(x_cat_1 + X0, yb1 + Y0, 0.0)
                                Dim grp As New Line(Polar(goc, goi, NorlazoVe), Polar(goi, goc, NorlazoVe))
                                ' Distribution line runs horizontally across the strip piece at
                                ' the bar's lower end.
                                Dim ids As New Line(New Point3d(xcLo + X0, ya + Y0, 0.0), New Point3d(xcHi + X0, ya + Y0, 0.0))

                                Dim SHthep As Integer = 1
                                ' The key is built from the clipped Y ends, matching the counting
                                ' pass for dic_CTHEP_X.
                                dic_SH_THEPy_X.TryGetValue(CInt(Math.Round(yb1 - ya - 2.0 * NorlazoVe)), SHthep)
                                clsThepCoKhoangRai.ChenThepKhoangRai(grp, d.DK_Y.ToString & "a" & d.a_Y.ToString, Mocthep, Mocthep, ids, TyLeBanVe, KRai, LoaiThep, 0, prefix + SHthep.ToString)
                            Next
                        Next
                    Next
                Next

                If d.cLOP_TREN Then

                    ' ── Thép trục 2 lớp trên ──
                    For ix As Integer = 0 To nX - 1
                        Dim xSec_s As Double = If(ix = 0, owX0, extX(ix))
                        Dim xSec_e As Double = If(ix = nX - 1, owXN, extX(ix + 1))

                        For Each Sec As Tuple(Of Double, Double) In SplitByOpenings(xSec_s, xSec_e, blocks, False)
                            Dim xcLo As Double = Sec.Item1
                            Dim xcHi As Double = Sec.Item2
                            If xcHi - xcLo <= 0.0 Then
                                Continue For
                            End If
                            Dim x_cat_1 As Double = xcLo + 0.75 * (xcHi - xcLo)

                            For Each sp_txy As Tuple(Of Integer, Integer) In GetActiveYSpans(grid, voidIds, ix, nY, slabType)
                                Dim yLo As Double = If(sp_txy.Item1 = 0, owY0, grid.AxesY(sp_txy.Item1).Coordinate - grid.AxesY(sp_txy.Item1).SectionB / 2.0)
                                Dim yHi As Double = If(sp_txy.Item2 = nY - 1, owYN, grid.AxesY(sp_txy.Item2 + 1).Coordinate + grid.AxesY(sp_txy.Item2 + 1).SectionB / 2.0)

                                For Each ClipAb As Tuple(Of Double, Double) In ClipAgainstOpenings(yLo, yHi, x_cat_1, blocks, False)
                                    Dim ya As Double = ClipAb.Item1
                                    Dim yb1 As Double = ClipAb.Item2
                                    Dim goc As New Point3d(x_cat_1 + X0, ya + Y0, 0.0)
                                    Dim goi As New Point3d(x_cat_1 + X0, yb1 + Y0, 0.0)
                                    Dim grp As New Line(Polar(goc, goi, NorlazoVe), Polar(goi, goc, NorlazoVe))
                                    ' Top-layer distribution line at the bar's upper end, opposite
                                    ' the bottom layer.
                                    Dim ids As New Line(New Point3d(xcLo + X0, yb1 + Y0, 0.0), New Point3d(xcHi + X0, yb1 + Y0, 0.0))

                                    Dim SHthep As Integer = 1
                                    dic_SH_THEP_X.TryGetValue(CInt(Math.Round(yb1 - ya - 2.0 * NorlazoVe)), SHthep)
                                    clsThepCoKhoangRai.ChenThepKhoangRai(grp, d.DK_Y_TREN.ToString & "a" & d.a_Y_TREN.ToString, Mocthep, Mocthep, ids, TyLeBanVe, KRai, LoaiThep, 0, prefix + SHthep.ToString)
                                Next
                            Next
                        Next
                    Next
                End If

                ' Bottom dimension chain: overhang plus first half-section, each clear span, each
                ' interior section width, and the last half-section plus overhang. With axes at 0
                ' and 6000, SectionB 300 and extraW 200 this gives 500, 5700, 500.
                Dim XKP As Double = yB - 2.0 * Khoang_moi
                AddDimSXC(xL, yB - Khoang_moi, grid.AxesX(0).Coordinate + grid.AxesX(0).SectionB / 2.0, yB - Khoang_moi, 0, XKP, 0.0, X0, Y0, TyLeBanVe)
                For ix As Integer = 0 To nX - 1
                    Dim xcL = grid.AxesX(ix).Coordinate + grid.AxesX(ix).SectionB / 2.0
                    Dim xcR = grid.AxesX(ix + 1).Coordinate - grid.AxesX(ix + 1).SectionB / 2.0
                    AddDimSXC(xcL, yB - Khoang_moi, xcR, yB - Khoang_moi, 0, XKP, 0.0, X0, Y0, TyLeBanVe)
                    ' Interior sections only; the first and last sections are already in the end
                    ' pieces.
                    If ix < nX - 1 Then
                        Dim xcL2 = grid.AxesX(ix + 1).Coordinate - grid.AxesX(ix + 1).SectionB / 2.0
                        Dim xcR2 = grid.AxesX(ix + 1).Coordinate + grid.AxesX(ix + 1).SectionB / 2.0
                        AddDimSXC(xcL2, yB - Khoang_moi, xcR2, yB - Khoang_moi, 0, XKP, 0.0, X0, Y0, TyLeBanVe)
                    End If
                Next
                AddDimSXC(grid.AxesX(nX).Coordinate - grid.AxesX(nX).SectionB / 2.0, yB - Khoang_moi, xR, yB - Khoang_moi, 0, XKP, 0.0, X0, Y0, TyLeBanVe)
                ' Overall dimension one row further down: 7000 in the example above.
                AddDimSXC(xL, yB - 2.0 * Khoang_moi, xR, yB - 2.0 * Khoang_moi, 0, yB - 3.0 * Khoang_moi, 0.0, X0, Y0, TyLeBanVe)

                ' Left dimension chain, built like the bottom one but rotated 90 degrees.
                Dim YKP As Double = xL - 2.0 * Khoang_moi
                AddDimSXC(xL - Khoang_moi, yB, xL - Khoang_moi, grid.AxesY(0).Coordinate + grid.AxesY(0).SectionB / 2.0, YKP, 0, 90.0, X0, Y0, TyLeBanVe)
                For iy As Integer = 0 To nY - 1
                    Dim ycB = grid.AxesY(iy).Coordinate + grid.AxesY(iy).SectionB / 2.0
                    Dim ycT = grid.AxesY(iy + 1).Coordinate - grid.AxesY(iy + 1).SectionB / 2.0
                    AddDimSXC(xL - Khoang_moi, ycB, xL - Khoang_moi, ycT, YKP, 0, 90.0, X0, Y0, TyLeBanVe)
                    If iy < nY - 1 Then
                        Dim ycB2 = grid.AxesY(iy + 1).Coordinate - grid.AxesY(iy + 1).SectionB / 2.0
                        Dim ycT2 = grid.AxesY(iy + 1).Coordinate + grid.AxesY(iy + 1).SectionB / 2.0
                        AddDimSXC(xL - Khoang_moi, ycB2, xL - Khoang_moi, ycT2, YKP, 0, 90.0, X0, Y0, TyLeBanVe)
                    End If
                Next
                AddDimSXC(xL - Khoang_moi, grid.AxesY(nY).Coordinate - grid.AxesY(nY).SectionB / 2.0, xL - Khoang_moi, yT, YKP, 0, 90.0, X0, Y0, TyLeBanVe)
                ' Overall height dimension, one row further left.
                AddDimSXC(xL - 2.0 * Khoang_moi, yB, xL - 2.0 * Khoang_moi, yT, xL - 3.0 * Khoang_moi, 0, 90.0, X0, Y0, TyLeBanVe)

                ' "%%u" is the AutoCAD underline control code. The title is centred under the
                ' plan.
                AddTextSXC((xL + xR) / 2.0, yB - 5.0 * Khoang_moi, "%%uMẶT BẰNG THÉP " + xaydung, Th_chu_bang, LA_TEXT_MC(), 0.7, 0, X0, Y0, True)
                ' Commit happens only after every entity has been added; nothing from this pass is
                ' kept without it.
                tr.Commit()
            End Using

        End Using

        ' Table anchor is derived from the last extended axis coordinates plus the insertion
        ' offset. It is then shifted by -150 in X and +230 in Y when the table is drawn.
        Dim P_max As Decimal = CDec(extX(nX) + X0 + 5 * Khoang_moi)
        Dim R_max As Decimal = CDec(extY(nY) + Y0)

        ' ═══════════════════════════════════════════════════════════════════
        '  VẼ BẢNG THỐNG KÊ THÉP VÀO CAD
        ' ═══════════════════════════════════════════════════════════════════
        Dim XXXXXXXXX1 As New Tao_Thep.CauKienInfor()
        XXXXXXXXX1.TenCK = xaydung
        XXXXXXXXX1.SoluongCK = "1"
        XXXXXXXXX1.Steels = New List(Of Tao_Thep.SteelInfor)

        ' Block name follows chonLoaiThep the same way LoaiThep did: 1 gives "TH.3", 2 gives
        ' "TH.9", anything else gives "TH.2".
        Dim Blockname As String = If(d.chonLoaiThep = 1, "TH.3", If(d.chonLoaiThep = 2, "TH.9", "TH.2"))
        ' When chonLoaiThep is 0 the hook is taken as 0, so schedule lengths add nothing for
        ' hooks. Other types use grid.Mocthep converted to an integer.
        Dim Mocthep1 As Integer = If(d.chonLoaiThep = 0, 0, Convert.ToInt32(grid.Mocthep))
        Dim ymocthep As String = Mocthep1.ToString()

        ' Thép lớp dưới theo trục 1 (DK_X)
        lisSH = New List(Of Integer)(dic_CTHEP_Y.Keys)
        lisSH.Sort()
        lisSH.Reverse()
        For Each L In lisSH
            Dim ThepCoKRai1 As New Tao_Thep.SteelInfor()
            ThepCoKRai1.Block = Blockname
            ' The key always exists here, because the mark dictionary was built from these same
            ' keys.
            ThepCoKRai1.SH = prefix & dic_SH_THEPy_Y(L).ToString
            ThepCoKRai1.DK = Convert.ToInt32(d.DK_X).ToString()
            ThepCoKRai1.SL1 = dic_CTHEP_Y(L).ToString
            ThepCoKRai1.SLA = ThepCoKRai1.SL1
            ' L1 and L3 carry the hook length only for chonLoaiThep 2; L2 is always the straight
            ' clear length.
            ThepCoKRai1.L1 = If(d.chonLoaiThep = 2, ymocthep, "")
            ThepCoKRai1.L2 = L.ToString
            ThepCoKRai1.L3 = If(d.chonLoaiThep = 2, ymocthep, "")
            ThepCoKRai1.M = ymocthep
            ' Schedule length is the clear length plus a hook at each end, passed to
            ' Hieu_Chinh_Chieu_Dai with the diameter. L 5900 with a hook of 100 passes 6100.
            ThepCoKRai1.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(L + 2 * Mocthep1, Convert.ToInt32(d.DK_X))).ToString
            ' Called after every field is set, so it works from final values.
            ThepCoKRai1.Convert()

            XXXXXXXXX1.Steels.Add(ThepCoKRai1)
        Next

        ' Thép lớp dưới theo trục 2 (DK_Y)
        lisSH = New List(Of Integer)(dic_CTHEP_X.Keys)
        lisSH.Sort()
        lisSH.Reverse()
        For Each L In lisSH
            Dim ThepCoKRai1 As New Tao_Thep.SteelInfor()
            ThepCoKRai1.Block = Blockname
            ThepCoKRai1.SH = prefix & dic_SH_THEPy_X(L).ToString
            ThepCoKRai1.DK = Convert.ToInt32(d.DK_Y).ToString()
            ThepCoKRai1.SL1 = dic_CTHEP_X(L).ToString
            ThepCoKRai1.SLA = ThepCoKRai1.SL1
            ThepCoKRai1.L1 = If(d.chonLoaiThep = 2, ymocthep, "")
            ThepCoKRai1.L2 = L.ToString
            ThepCoKRai1.L3 = If(d.chonLoaiThep = 2, ymocthep, "")
            ThepCoKRai1.M = ymocthep
            ThepCoKRai1.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(L + 2 * Mocthep1, Convert.ToInt32(d.DK_Y))).ToString
            ThepCoKRai1.Convert()

            XXXXXXXXX1.Steels.Add(ThepCoKRai1)
        Next

        ' Top-layer rows are added only when the top layer exists, keeping the row count equal to
        ' the number of marks issued.
        If d.cLOP_TREN Then

            ' Thép lớp trên theo trục 1 (DK_X_TREN)
            lisSH = New List(Of Integer)(dic_Lbar_Y.Keys)
            lisSH.Sort()
            lisSH.Reverse()
            For Each L In lisSH
                Dim ThepCoKRai1 As New Tao_Thep.SteelInfor()
                ThepCoKRai1.Block = Blockname
                ThepCoKRai1.SH = prefix & dic_SH_THEP_Y(L).ToString
                ThepCoKRai1.DK = Convert.ToInt32(d.DK_X_TREN).ToString()
                ThepCoKRai1.SL1 = dic_Lbar_Y(L).ToString
                ThepCoKRai1.SLA = ThepCoKRai1.SL1
                ThepCoKRai1.L1 = If(d.chonLoaiThep = 2, ymocthep, "")
                ThepCoKRai1.L2 = L.ToString
                ThepCoKRai1.L3 = If(d.chonLoaiThep = 2, ymocthep, "")
                ThepCoKRai1.M = ymocthep
                ThepCoKRai1.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(L + 2 * Mocthep1, Convert.ToInt32(d.DK_X_TREN))).ToString
                ThepCoKRai1.Convert()

                XXXXXXXXX1.Steels.Add(ThepCoKRai1)
            Next

            ' Thép lớp trên theo trục 2 (DK_Y_TREN)
            lisSH = New List(Of Integer)(dic_Lbar_X.Keys)
            lisSH.Sort()
            lisSH.Reverse()
            For Each L In lisSH
                Dim ThepCoKRai1 As New Tao_Thep.SteelInfor()
                ThepCoKRai1.Block = Blockname
                ThepCoKRai1.SH = prefix & dic_SH_THEP_X(L).ToString
                ThepCoKRai1.DK = Convert.ToInt32(d.DK_Y_TREN).ToString()
                ThepCoKRai1.SL1 = dic_Lbar_X(L).ToString
                ThepCoKRai1.SLA = ThepCoKRai1.SL1
                ThepCoKRai1.L1 = If(d.chonLoaiThep = 2, ymocthep, "")
                ThepCoKRai1.L2 = L.ToString
                ThepCoKRai1.L3 = If(d.chonLoaiThep = 2, ymocthep, "")
                ThepCoKRai1.M = ymocthep
                ThepCoKRai1.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(L + 2 * Mocthep1, Convert.ToInt32(d.DK_Y_TREN))).ToString
                ThepCoKRai1.Convert()

                XXXXXXXXX1.Steels.Add(ThepCoKRai1)
            Next
        End If

        ' ==================== THÉP KỆ ====================
        If d.cTHEP_KE Then
            ' Support-bar count is a rectangular grid over the extended axis span minus cover,
            ' with spacing a_KE each way. Spans of 6400 with cover 50 and spacing 600 give
            ' floor(6300/600) + 1 = 11 per direction, and 11 × 11 bars in total.
            Dim sl_ke As Integer = CInt(Math.Floor((extX(nX) - extX(0) - 2.0 * NorlazoVe) / d.a_KE) + 1) *
                                    CInt(Math.Floor((extY(nY) - extY(0) - 2.0 * NorlazoVe) / d.a_KE) + 1)
            Dim ThepKe As New Tao_Thep.SteelInfor()
            ThepKe.Block = "TH.38"
            ' Each earlier row used one consecutive mark from 1, so Steels.Count + 1 is the next
            ' free mark after them.
            ThepKe.SH = prefix & (XXXXXXXXX1.Steels.Count + 1).ToString
            ThepKe.DK = Convert.ToInt32(d.DK_KE).ToString()
            ThepKe.SL1 = sl_ke.ToString
            ThepKe.SLA = sl_ke.ToString
            ThepKe.L1 = d.L1_KE.ToString
            ThepKe.L2 = d.L2_KE.ToString
            ThepKe.L3 = d.L3_KE.ToString
            ' Length is the sum of the three legs, adjusted by Hieu_Chinh_Chieu_Dai for the
            ' diameter.
            ThepKe.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(d.L1_KE + d.L2_KE + d.L3_KE, Convert.ToInt32(d.DK_KE))).ToString
            ThepKe.Convert()

            XXXXXXXXX1.Steels.Add(ThepKe)
        End If

        ' VẼ BẢNG THỐNG KÊ THÉP
        Dim ListCK As New List(Of Tao_Thep.CauKienInfor) From {XXXXXXXXX1}
        ' Draws the single-member schedule at the anchor computed above, after the drawing
        ' transaction has closed.
        Call CauKienInforExts.DrawTable(ListCK, New Point3d(CDbl(P_max) - 150.0, CDbl(R_max) + 230.0, 0))
    End Sub

    ''' <summary>
    ''' Fills one slot per axis: inner slots hold axis centre coordinates, and the first and last
    ''' are pushed outward by extra. Axes 0, 3000, 6000 with extra 200 give -200, 3000, 6200. Both
    ''' arrays must already be sized to the axis counts. These end values are centre-based, unlike
    ''' the face-based owX0/owXN.
    ''' </summary>
    Private Sub BuildExtCoords(grid As TankGridSystem, extra As Double,
                                extX() As Double, extY() As Double)
        Dim nX = grid.AxesX.Count - 1
        Dim nY = grid.AxesY.Count - 1
        For i = 0 To nX
            extX(i) = If(i = 0, grid.AxesX(0).Coordinate - extra,
                  If(i = nX, grid.AxesX(nX).Coordinate + extra,
                     grid.AxesX(i).Coordinate))
        Next
        For j = 0 To nY
            extY(j) = If(j = 0, grid.AxesY(0).Coordinate - extra,
                  If(j = nY, grid.AxesY(nY).Coordinate + extra,
                     grid.AxesY(j).Coordinate))
        Next
    End Sub

    ''' <summary>
    ''' Builds "BASE" or "LID" followed by the Ids of the cell's left, right, lower and upper axes,
    ''' separated by underscores. A panel counts as void only when its Id is exactly this string.
    ''' </summary>
    Private Function MakePanelId(grid As TankGridSystem, ix As Integer, iy As Integer,
                                  slabType As SlabBeType) As String
        Dim pfx = If(slabType = SlabBeType.Base, "BASE", "LID")
        Return $"{pfx}_{grid.AxesX(ix).Id}_{grid.AxesX(ix + 1).Id}_{grid.AxesY(iy).Id}_{grid.AxesY(iy + 1).Id}"
    End Function

    ''' <summary>
    ''' A cell is void when its built Id is in the set of inactive panel Ids collected for this slab
    ''' type.
    ''' </summary>
    Private Function IsCellVoid(grid As TankGridSystem, voidIds As HashSet(Of String),
                                 ix As Integer, iy As Integer, slabType As SlabBeType) As Boolean
        Return voidIds.Contains(MakePanelId(grid, ix, iy, slabType))
    End Function

    ''' <summary>
    ''' Starts from one interval and removes, one opening at a time, the opening's run band from
    ''' every piece, but only for openings whose cross band contains crossPos (both edges
    ''' inclusive). For isXDirection the run is along X and the cross band along Y. A bar 0..6000
    ''' crossing an opening at X 2000, Width 1000 becomes 0..2000 and 3000..6000. A fully covered
    ''' piece disappears, and an opening only touching a piece's end leaves it whole.
    ''' </summary>
    Private Function ClipAgainstOpenings(startPos As Double, endPos As Double,
                                          crossPos As Double,
                                          openings As List(Of SlabOpeningData),
                                          isXDirection As Boolean) As List(Of Tuple(Of Double, Double))
        Dim train = New List(Of Tuple(Of Double, Double))
        train.Add(Tuple.Create(startPos, endPos))

        For Each opening In openings
            Dim crossStart = If(isXDirection, opening.Y, opening.X)
            Dim crossEnd = crossStart + If(isXDirection, opening.Height, opening.Width)

            ' Ensure crossPos actually hits the opening's strip breadth
            If crossPos < crossStart OrElse crossPos > crossEnd Then Continue For

            Dim runStart = If(isXDirection, opening.X, opening.Y)
            Dim runEnd = runStart + If(isXDirection, opening.Width, opening.Height)

            ' The opening's run band
            Dim newTrain = New List(Of Tuple(Of Double, Double))
            For Each s In train
                Dim sLow = s.Item1, sHigh = s.Item2
                ' Hoàn toàn nằm ngoài lỗ
                If runEnd <= sLow OrElse runStart >= sHigh Then
                    newTrain.Add(s)
                Else
                    ' Cắt xuyên qua 1 phần
                    If runStart > sLow Then newTrain.Add(Tuple.Create(sLow, runStart))
                    If runEnd < sHigh Then newTrain.Add(Tuple.Create(runEnd, sHigh))
                End If
            Next
            ' The next opening is tested against the pieces left by the previous ones, so
            ' overlapping openings combine correctly.
            train = newTrain
        Next

        Return train
    End Function

    ''' <summary>
    ''' Cuts low..high at every opening cross-edge lying strictly inside it and returns consecutive
    ''' pairs. Openings count wherever they sit along the run, so a lid opening splits the full
    ''' strip. With low 0, high 3000 and an opening at Y 1000, Height 500, the result is 0..1000,
    ''' 1000..1500, 1500..3000. With no openings it is the single pair low..high.
    ''' </summary>
    Private Function SplitByOpenings(low As Double, high As Double,
                                      openings As List(Of SlabOpeningData),
                                      isXDirection As Boolean) As List(Of Tuple(Of Double, Double))
        Dim splitPoints As New List(Of Double)
        splitPoints.Add(low) : splitPoints.Add(high)

        For Each opening In openings
            Dim crossStart = If(isXDirection, opening.Y, opening.X)
            Dim crossEnd = crossStart + If(isXDirection, opening.Height, opening.Width)

            ' Edges equal to low or high are left out, so no zero-length piece is created at the
            ' strip ends.
            If crossStart > low AndAlso crossStart < high Then
                splitPoints.Add(crossStart)
            End If

            If crossEnd > low AndAlso crossEnd < high Then
                splitPoints.Add(crossEnd)
            End If
        Next

        ' Distinct removes edges shared by several openings before sorting, so each returned pair
        ' has positive length.
        splitPoints = splitPoints.Distinct().ToList()
        splitPoints.Sort()

        Dim segments As New List(Of Tuple(Of Double, Double))
        For i = 0 To splitPoints.Count - 2
            Dim sc = splitPoints(i), ec = splitPoints(i + 1)
            segments.Add(Tuple.Create(sc, ec))
        Next
        Return segments
    End Function

    ''' <summary>Các X-axis có ô active tại row iy → List(start_ix, end_ix).</summary>
    Private Function GetActiveXSpans(grid As TankGridSystem, voidIds As HashSet(Of String),
                                      iy As Integer, nX As Integer,
                                      slabType As SlabBeType) As List(Of Tuple(Of Integer, Integer))
        ' Groups consecutive solid cells of row iy into (first, last) index pairs. With nX 4 and
        ' cell 2 void, the result is (0,1) and (3,3). A row with every cell void returns an empty
        ' list and gets no bars.
        Dim spans As New List(Of Tuple(Of Integer, Integer))
        Dim start_idx As Integer = -1

        For ix = 0 To nX - 1
            If Not IsCellVoid(grid, voidIds, ix, iy, slabType) Then
                If start_idx < 0 Then start_idx = ix
                ' A run that reaches the last cell is closed here, because no void cell follows to
                ' close it.
                If ix = nX - 1 Then
                    spans.Add(Tuple.Create(start_idx, ix))
                End If
            Else
                If start_idx >= 0 Then
                    ' A void cell ends the open run at the previous cell.
                    spans.Add(Tuple.Create(start_idx, ix - 1))
                    start_idx = -1
                End If
            End If
        Next

        Return spans
    End Function

    ''' <summary>Các Y-axis có ô active tại col ix → List(start_iy, end_iy).</summary>
    Private Function GetActiveYSpans(grid As TankGridSystem, voidIds As HashSet(Of String),
                                      ix As Integer, nY As Integer,
                                      slabType As SlabBeType) As List(Of Tuple(Of Integer, Integer))
        ' Column version of GetActiveXSpans, walking iy for a fixed ix.
        Dim spans As New List(Of Tuple(Of Integer, Integer))
        Dim start_idx As Integer = -1

        For iy = 0 To nY - 1
            If Not IsCellVoid(grid, voidIds, ix, iy, slabType) Then
                If start_idx < 0 Then start_idx = iy
                If iy = nY - 1 Then
                    spans.Add(Tuple.Create(start_idx, iy))
                End If
            Else
                If start_idx >= 0 Then
                    spans.Add(Tuple.Create(start_idx, iy - 1))
                    start_idx = -1
                End If
            End If
        Next

        Return spans
    End Function

    ''' <summary>Tọa độ X thực tế của mặt bê tông tại ranh giới trục axis_idx ở row iy_ref.</summary>
    Private Function GetXFaceAt(grid As TankGridSystem, voidIds As HashSet(Of String),
                                axis_idx As Integer, iy_ref As Integer,
                                owX0 As Double, owXN As Double, nX As Integer,
                                slabType As SlabBeType) As Double
        ' Outer axes always give the slab boundary, whatever the neighbouring cells are.
        If axis_idx = 0 Then Return owX0
        If axis_idx = nX Then Return owXN

        ' At an interior axis, a face between a void and a solid cell sits on the void side of the
        ' section, so the wall section stays part of the solid region. With coordinate 3000 and
        ' SectionB 300, a void on the left gives 2850 and a void on the right gives 3150.
        ' Otherwise the centre is used.
        Dim leftVoid = IsCellVoid(grid, voidIds, axis_idx - 1, iy_ref, slabType)
        Dim rightVoid = IsCellVoid(grid, voidIds, axis_idx, iy_ref, slabType)

        If leftVoid AndAlso Not rightVoid Then Return grid.AxesX(axis_idx).Coordinate - grid.AxesX(axis_idx).SectionB / 2.0
        If Not leftVoid AndAlso rightVoid Then Return grid.AxesX(axis_idx).Coordinate + grid.AxesX(axis_idx).SectionB / 2.0
        Return grid.AxesX(axis_idx).Coordinate
    End Function

    ''' <summary>Tọa độ Y thực tế của mặt bê tông.</summary>
    Private Function GetYFaceAt(grid As TankGridSystem, voidIds As HashSet(Of String),
                                    iy_axis As Integer, ix_ref As Integer,
                                    owY0 As Double, owYN As Double, nY As Integer,
                                    slabType As SlabBeType) As Double
        ' Y version: a void cell below gives the lower face and a void cell above gives the upper
        ' face; otherwise the axis centre is returned.
        If iy_axis = 0 Then Return owY0
        If iy_axis = nY Then Return owYN

        Dim bottomVoid = IsCellVoid(grid, voidIds, ix_ref, iy_axis - 1, slabType)
        Dim topVoid = IsCellVoid(grid, voidIds, ix_ref, iy_axis, slabType)

        If topVoid AndAlso Not bottomVoid Then Return grid.AxesY(iy_axis).Coordinate + grid.AxesY(iy_axis).SectionB / 2.0
        If Not topVoid AndAlso bottomVoid Then Return grid.AxesY(iy_axis).Coordinate - grid.AxesY(iy_axis).SectionB / 2.0
        Return grid.AxesY(iy_axis).Coordinate
    End Function
    Private Sub DrawBoundaryPolygons(grid As TankGridSystem, voidIds As HashSet(Of String),
                                       nX As Integer, nY As Integer,
                                       owX0 As Double, owXN As Double,
                                       owY0 As Double, owYN As Double,
                                       X0 As Double, Y0 As Double,
                                       slabType As SlabBeType, labt As String)
        ' Counts cell edges of solid cells. An edge shared by two solid cells is counted twice and
        ' is interior, so only edges counted once lie on the outline. "H:ix:iy" is the edge on Y
        ' axis iy across column ix, and "V:ix:iy" is the edge on X axis ix across row iy.
        Dim edgeCount As New Dictionary(Of String, Integer)
        For ix As Integer = 0 To nX - 1
            For iy As Integer = 0 To nY - 1
                If IsCellVoid(grid, voidIds, ix, iy, slabType) Then Continue For

                Dim u1 = $"H:{ix}:{iy}"
                If edgeCount.ContainsKey(u1) Then edgeCount(u1) += 1 Else edgeCount(u1) = 1
                Dim u2 = $"H:{ix}:{iy + 1}"
                If edgeCount.ContainsKey(u2) Then edgeCount(u2) += 1 Else edgeCount(u2) = 1
                Dim u3 = $"V:{ix}:{iy}"
                If edgeCount.ContainsKey(u3) Then edgeCount(u3) += 1 Else edgeCount(u3) = 1
                Dim u4 = $"V:{ix + 1}:{iy}"
                If edgeCount.ContainsKey(u4) Then edgeCount(u4) += 1 Else edgeCount(u4) = 1
            Next
        Next

        Dim boundSrc As New List(Of Point2d)
        Dim boundDst As New List(Of Point2d)

        For Each kvp In edgeCount
            ' Interior edges are skipped; only outline edges become segments.
            If kvp.Value <> 1 Then Continue For

            Dim parts = kvp.Key.Split(":"c)
            Dim a As Integer = Integer.Parse(parts(1)), b As Integer = Integer.Parse(parts(2))

            If parts(0) = "H" Then
                ' Horizontal edge height: the slab boundary at the outer axes. At interior axes it
                ' is the upper section face when the cell above is void, otherwise the lower face,
                ' keeping the section on the solid side. ySpan is the solid cell's row, used to
                ' place the edge ends.
                Dim yLine As Double = If(b = 0, owY0, If(b = nY, owYN, If(IsCellVoid(grid, voidIds, a, b, slabType), grid.AxesY(b).Coordinate + grid.AxesY(b).SectionB / 2.0, grid.AxesY(b).Coordinate - grid.AxesY(b).SectionB / 2.0)))
                Dim ySpan As Integer = If(b = 0, 0, If(b = nY, nY - 1, If(IsCellVoid(grid, voidIds, a, b, slabType), b, b - 1)))
                ' Ends come from GetXFaceAt for the solid row, so they meet the vertical outline
                ' edges at the same rounded points.
                Dim p1 = New Point2d(GetXFaceAt(grid, voidIds, a, ySpan, owX0, owXN, nX, slabType), yLine)
                Dim p2 = New Point2d(GetXFaceAt(grid, voidIds, a + 1, ySpan, owX0, owXN, nX, slabType), yLine)
                boundSrc.Add(p1)
                boundDst.Add(p2)
            Else
                ' Vertical edge position: the left section face when the left cell is void,
                ' otherwise the right face. xSpan is the solid cell's column.
                Dim xLine As Double = If(a = 0, owX0, If(a = nX, owXN, If(IsCellVoid(grid, voidIds, a - 1, b, slabType), grid.AxesX(a).Coordinate - grid.AxesX(a).SectionB / 2.0, grid.AxesX(a).Coordinate + grid.AxesX(a).SectionB / 2.0)))
                Dim xSpan As Integer = If(a = 0, 0, If(a = nX, nX - 1, If(IsCellVoid(grid, voidIds, a - 1, b, slabType), a - 1, a)))
                Dim p1 = New Point2d(xLine, GetYFaceAt(grid, voidIds, b, xSpan, owY0, owYN, nY, slabType))
                Dim p2 = New Point2d(xLine, GetYFaceAt(grid, voidIds, b + 1, xSpan, owY0, owYN, nY, slabType))
                boundSrc.Add(p1)
                boundDst.Add(p2)
            End If
        Next

        ' When every cell is void there is no outline to draw.
        If boundSrc.Count = 0 Then Exit Sub

        Dim srcToDst As New Dictionary(Of String, List(Of Point2d))
        Dim ptByKey As New Dictionary(Of String, Point2d)

        ' Undirected adjacency keyed by rounded point. Each end lists the other end of every
        ' segment touching it, and ptByKey keeps one exact point per key for starting walks.
        For k = 0 To boundSrc.Count - 1
            Dim kSrc = PKey(boundSrc(k)), kDst = PKey(boundDst(k))
            If Not srcToDst.ContainsKey(kSrc) Then srcToDst(kSrc) = New List(Of Point2d)
            If Not srcToDst.ContainsKey(kDst) Then srcToDst(kDst) = New List(Of Point2d)
            srcToDst(kSrc).Add(boundDst(k))
            srcToDst(kDst).Add(boundSrc(k))
            If Not ptByKey.ContainsKey(kSrc) Then ptByKey(kSrc) = boundSrc(k)
            If Not ptByKey.ContainsKey(kDst) Then ptByKey(kDst) = boundDst(k)
        Next

        Dim used As New HashSet(Of String)
        ' Cap on the walk length so a broken chain cannot loop forever.
        Dim maxIter = boundSrc.Count * 2 + 4
        ' Every point not yet used in a drawn loop may start a new loop, so separate solid islands
        ' each get their own polyline.
        For Each kvp In ptByKey
            Dim vLoop = kvp.Key
            If used.Contains(vLoop) Then Continue For

            Dim pts As New ArrayList
            Dim cur = kvp.Value, prev = "", endK = vLoop
            Dim vc As New HashSet(Of String)

            ' Walks from neighbour to neighbour, never stepping straight back to the previous
            ' vertex, and stops on returning to the start or when no next point exists.
            For iter = 0 To maxIter
                Dim ck = PKey(cur)
                pts.Add(New Point2d(cur.X + X0, cur.Y + Y0))
                vc.Add(ck)

                Dim nl As List(Of Point2d) = Nothing
                If Not srcToDst.TryGetValue(ck, nl) Then Exit For

                Dim np As New Point2d(0, 0) : Dim ff = False
                For Each cp In nl
                    ' Only the immediately previous vertex is excluded, so at a point with more
                    ' than two neighbours the first other neighbour listed is taken.
                    If PKey(cp) <> prev Then np = cp : ff = True : Exit For
                Next

                If Not ff Then Exit For
                If PKey(np) = endK Then Exit For

                prev = ck : cur = np
            Next

            ' A walk with at least three points is closed by repeating its first point and drawn;
            ' only then are its points marked used. Shorter walks leave their points free for
            ' later starts.
            If pts.Count > 2 Then
                pts.Add(pts(0))
                For Each k In vc : used.Add(k) : Next
                Add_PLine2c(pts, labt, -1)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rounds to whole units so points reached by different formulas share a key: (2849.6, 0.2)
    ''' gives "2850|0".
    ''' </summary>
    Private Function PKey(p As Point2d) As String
        Return (CLng(Math.Round(p.X))).ToString() & "|" & (CLng(Math.Round(p.Y))).ToString()
    End Function

    ''' <summary>
    ''' Computes a total bar count and the longest bar per direction from solid runs alone, without
    ''' openings. Each run adds floor(strip / spacing) + 1 bars. The longest length is the run's
    ''' face-to-face length minus cover at both ends. All four outputs are reset to 0 first.
    ''' </summary>
    Private Sub CalcSteelCounts(d As SlabSteelData, grid As TankGridSystem,
                                 voidIds As HashSet(Of String), nX As Integer, nY As Integer,
                                 extX() As Double, extY() As Double, NorlazoVe As Double,
                                 slabType As SlabBeType,
                                 ByRef SL_X As Integer, ByRef L_barX As Integer,
                                 ByRef SL_Y As Integer, ByRef L_barY As Integer)
        SL_X = 0 : L_barX = 0
        SL_Y = 0 : L_barY = 0

        Dim extraW As Double = If(slabType = SlabBeType.Base, grid.BaseExtraWidth, grid.LidExtraWidth)
        Dim owX0 As Double = grid.AxesX(0).Coordinate - grid.AxesX(0).SectionB / 2.0 - extraW
        Dim owXN As Double = grid.AxesX(nX).Coordinate + grid.AxesX(nX).SectionB / 2.0 + extraW
        Dim owY0 As Double = grid.AxesY(0).Coordinate - grid.AxesY(0).SectionB / 2.0 - extraW
        Dim owYN As Double = grid.AxesY(nY).Coordinate + grid.AxesY(nY).SectionB / 2.0 + extraW

        For iy = 0 To nY - 1
            ' Strip width uses the face-based boundary for the outer strips and axis centres
            ' inside, matching the strips VeThepSlab walks.
            Dim colSpan As Double = (If(iy = nY - 1, owYN, extY(iy + 1))) - (If(iy = 0, owY0, extY(iy)))

            For Each sp In GetActiveXSpans(grid, voidIds, iy, nX, slabType)
                SL_X += CInt(Math.Floor(colSpan / d.a_X)) + 1

                Dim end_x = If(sp.Item2 = nX - 1, owXN, grid.AxesX(sp.Item2 + 1).Coordinate + grid.AxesX(sp.Item2 + 1).SectionB / 2.0)
                Dim start_x = If(sp.Item1 = 0, owX0, grid.AxesX(sp.Item1).Coordinate - grid.AxesX(sp.Item1).SectionB / 2.0)
                Dim Lbar As Integer = CInt(Math.Round(end_x - start_x - 2.0 * NorlazoVe))
                ' Only the maximum length is kept, not a length per run.
                If Lbar > L_barX Then L_barX = Lbar
            Next
        Next

        For ix = 0 To nX - 1
            Dim rowSpan As Double = (If(ix = nX - 1, owXN, extX(ix + 1))) - (If(ix = 0, owX0, extX(ix)))

            For Each sp In GetActiveYSpans(grid, voidIds, ix, nY, slabType)
                SL_Y += CInt(Math.Floor(rowSpan / d.a_Y)) + 1

                Dim end_y = If(sp.Item2 = nY - 1, owYN, grid.AxesY(sp.Item2 + 1).Coordinate + grid.AxesY(sp.Item2 + 1).SectionB / 2.0)
                Dim start_y = If(sp.Item1 = 0, owY0, grid.AxesY(sp.Item1).Coordinate - grid.AxesY(sp.Item1).SectionB / 2.0)
                Dim Lbar As Integer = CInt(Math.Round(end_y - start_y - 2.0 * NorlazoVe))
                If Lbar > L_barY Then L_barY = Lbar
            Next
        Next
    End Sub
    ''' <summary>
    ''' Same computation using the top-layer spacings a_X_TREN and a_Y_TREN.
    ''' </summary>
    Private Sub CalcSteelCountsLop2(d As SlabSteelData, grid As TankGridSystem,
                                 voidIds As HashSet(Of String), nX As Integer, nY As Integer,
                                 extX() As Double, extY() As Double, NorlazoVe As Double,
                                 slabType As SlabBeType,
                                 ByRef SL_X As Integer, ByRef L_barX As Integer,
                                 ByRef SL_Y As Integer, ByRef L_barY As Integer)
        SL_X = 0 : L_barX = 0
        SL_Y = 0 : L_barY = 0

        Dim extraW As Double = If(slabType = SlabBeType.Base, grid.BaseExtraWidth, grid.LidExtraWidth)
        Dim owX0 As Double = grid.AxesX(0).Coordinate - grid.AxesX(0).SectionB / 2.0 - extraW
        Dim owXN As Double = grid.AxesX(nX).Coordinate + grid.AxesX(nX).SectionB / 2.0 + extraW
        Dim owY0 As Double = grid.AxesY(0).Coordinate - grid.AxesY(0).SectionB / 2.0 - extraW
        Dim owYN As Double = grid.AxesY(nY).Coordinate + grid.AxesY(nY).SectionB / 2.0 + extraW

        For iy = 0 To nY - 1
            Dim colSpan As Double = (If(iy = nY - 1, owYN, extY(iy + 1))) - (If(iy = 0, owY0, extY(iy)))

            For Each sp In GetActiveXSpans(grid, voidIds, iy, nX, slabType)
                SL_X += CInt(Math.Floor(colSpan / d.a_X_TREN)) + 1

                Dim end_x = If(sp.Item2 = nX - 1, owXN, grid.AxesX(sp.Item2 + 1).Coordinate + grid.AxesX(sp.Item2 + 1).SectionB / 2.0)
                Dim start_x = If(sp.Item1 = 0, owX0, grid.AxesX(sp.Item1).Coordinate - grid.AxesX(sp.Item1).SectionB / 2.0)
                Dim Lbar As Integer = CInt(Math.Round(end_x - start_x - 2.0 * NorlazoVe))
                If Lbar > L_barX Then L_barX = Lbar
            Next
        Next

        For ix = 0 To nX - 1
            Dim rowSpan As Double = (If(ix = nX - 1, owXN, extX(ix + 1))) - (If(ix = 0, owX0, extX(ix)))

            For Each sp In GetActiveYSpans(grid, voidIds, ix, nY, slabType)
                SL_Y += CInt(Math.Floor(rowSpan / d.a_Y_TREN)) + 1

                Dim end_y = If(sp.Item2 = nY - 1, owYN, grid.AxesY(sp.Item2 + 1).Coordinate + grid.AxesY(sp.Item2 + 1).SectionB / 2.0)
                Dim start_y = If(sp.Item1 = 0, owY0, grid.AxesY(sp.Item1).Coordinate - grid.AxesY(sp.Item1).SectionB / 2.0)
                Dim Lbar As Integer = CInt(Math.Round(end_y - start_y - 2.0 * NorlazoVe))
                If Lbar > L_barY Then L_barY = Lbar
            Next
        Next
    End Sub
    ' =========================================================
    ' TÍNH KHỐI LƯỢNG THÉP BẢN SLAB (Đáy/Nắp bể)
    ' Trả về khối lượng thép (kg).
    ' =========================================================
    Public Function TinhKhoiLuongThepSlab(d As SlabSteelData, grid As TankGridSystem, slabType As SlabBeType) As Double
        ' Without at least two axes each way there are no cells, so the weight is 0. No prompt or
        ' drawing happens here, and the counts repeat VeThepSlab's counting pass so both agree for
        ' the same input.
        If grid.AxesX.Count < 2 OrElse grid.AxesY.Count < 2 Then Return 0.0

        Dim extraW As Double = If(slabType = SlabBeType.Base, grid.BaseExtraWidth, grid.LidExtraWidth)
        Dim nX As Integer = grid.AxesX.Count - 1
        Dim nY As Integer = grid.AxesY.Count - 1
        Dim extX(nX) As Double, extY(nY) As Double
        BuildExtCoords(grid, extraW, extX, extY)
        Dim NorlazoVe As Double = grid.NorlazoVeThep

        ' Same void and opening collection as the drawing command; the two must stay in step for
        ' the weights to match the schedule.
        Dim voidIds As New HashSet(Of String)()
        If grid.SlabBePanels IsNot Nothing Then
            For Each pnl In grid.SlabBePanels.Panels
                If pnl.SlabType = slabType AndAlso Not pnl.IsActive Then
                    voidIds.Add(pnl.Id)
                End If
            Next
        End If

        Dim blocks As New List(Of SlabOpeningData)
        If slabType = SlabBeType.Lid Then blocks.AddRange(grid.LidOpenings)

        Dim owX0 As Double = grid.AxesX(0).Coordinate - grid.AxesX(0).SectionB / 2.0 - extraW
        Dim owXN As Double = grid.AxesX(nX).Coordinate + grid.AxesX(nX).SectionB / 2.0 + extraW
        Dim owY0 As Double = grid.AxesY(0).Coordinate - grid.AxesY(0).SectionB / 2.0 - extraW
        Dim owYN As Double = grid.AxesY(nY).Coordinate + grid.AxesY(nY).SectionB / 2.0 + extraW

        ' DEM KẾT QUẢ
        Dim dic_CTHEP_Y As New Dictionary(Of Integer, Integer)
        Dim dic_CTHEP_X As New Dictionary(Of Integer, Integer)
        Dim dic_Lbar_Y As New Dictionary(Of Integer, Integer)
        Dim dic_Lbar_X As New Dictionary(Of Integer, Integer)

        ' Dọc trục 2
        For iy As Integer = 0 To nY - 1
            Dim ySec_s As Double = If(iy = 0, owY0, extY(iy))
            Dim ySec_e As Double = If(iy = nY - 1, owYN, extY(iy + 1))
            For Each Sec As Tuple(Of Double, Double) In SplitByOpenings(ySec_s, ySec_e, blocks, True)
                Dim ycLo As Double = Sec.Item1
                Dim Ldoan_cl As Double = Sec.Item2 - Sec.Item1
                If Ldoan_cl <= 0.0 Then Continue For
                Dim y_cat_1 As Double = ycLo + 0.25 * Ldoan_cl

                For Each sp_txy As Tuple(Of Integer, Integer) In GetActiveXSpans(grid, voidIds, iy, nX, slabType)
                    Dim xLo As Double = If(sp_txy.Item1 = 0, owX0, grid.AxesX(sp_txy.Item1).Coordinate - grid.AxesX(sp_txy.Item1).SectionB / 2.0)
                    Dim xHi As Double = If(sp_txy.Item2 = nX - 1, owXN, grid.AxesX(sp_txy.Item2 + 1).Coordinate + grid.AxesX(sp_txy.Item2 + 1).SectionB / 2.0)

                    For Each ClipAb As Tuple(Of Double, Double) In ClipAgainstOpenings(xLo, xHi, y_cat_1, blocks, True)
                        Dim Lbar_mm As Integer = CInt(Math.Round(ClipAb.Item2 - ClipAb.Item1 - 2.0 * NorlazoVe))
                        Dim SL As Integer = CInt(Math.Round(Math.Floor((Ldoan_cl / d.a_X)) + 1))
                        If dic_CTHEP_Y.ContainsKey(Lbar_mm) Then
                            dic_CTHEP_Y(Lbar_mm) += SL
                        Else
                            dic_CTHEP_Y.Add(Lbar_mm, SL)
                        End If
                    Next
                Next
            Next
        Next

        ' Dọc trục 1
        For ix As Integer = 0 To nX - 1
            Dim xSec_s As Double = If(ix = 0, owX0, extX(ix))
            Dim xSec_e As Double = If(ix = nX - 1, owXN, extX(ix + 1))
            For Each Sec As Tuple(Of Double, Double) In SplitByOpenings(xSec_s, xSec_e, blocks, False)
                Dim Lo As Double = Sec.Item1
                Dim Ldoan_cl As Double = Sec.Item2 - Sec.Item1
                If Ldoan_cl <= 0.0 Then Continue For
                Dim x_cat_1 As Double = Lo + 0.25 * Ldoan_cl

                For Each sp_txy As Tuple(Of Integer, Integer) In GetActiveYSpans(grid, voidIds, ix, nY, slabType)
                    Dim yLo As Double = If(sp_txy.Item1 = 0, owY0, grid.AxesY(sp_txy.Item1).Coordinate - grid.AxesY(sp_txy.Item1).SectionB / 2.0)
                    Dim yHi As Double = If(sp_txy.Item2 = nY - 1, owYN, grid.AxesY(sp_txy.Item2 + 1).Coordinate + grid.AxesY(sp_txy.Item2 + 1).SectionB / 2.0)

                    For Each ClipAb As Tuple(Of Double, Double) In ClipAgainstOpenings(yLo, yHi, x_cat_1, blocks, False)
                        Dim Lbar_mm As Integer = CInt(Math.Round(ClipAb.Item2 - ClipAb.Item1 - 2.0 * NorlazoVe))
                        Dim SL As Integer = CInt(Math.Round(Math.Floor((Ldoan_cl / d.a_Y)) + 1))
                        If dic_CTHEP_X.ContainsKey(Lbar_mm) Then dic_CTHEP_X(Lbar_mm) += SL Else dic_CTHEP_X.Add(Lbar_mm, SL)
                    Next
                Next
            Next
        Next

        'Dọc trục 2 trên
        If d.cLOP_TREN Then
            For iy As Integer = 0 To nY - 1
                Dim ySec_s As Double = If(iy = 0, owY0, extY(iy))
                Dim ySec_e As Double = If(iy = nY - 1, owYN, extY(iy + 1))
                For Each Sec As Tuple(Of Double, Double) In SplitByOpenings(ySec_s, ySec_e, blocks, True)
                    Dim ycLo As Double = Sec.Item1
                    Dim Ldoan_cl As Double = Sec.Item2 - Sec.Item1
                    If Ldoan_cl <= 0.0 Then Continue For
                    Dim y_cat_1 As Double = ycLo + 0.75 * Ldoan_cl

                    For Each sp_txy As Tuple(Of Integer, Integer) In GetActiveXSpans(grid, voidIds, iy, nX, slabType)
                        Dim xLo As Double = If(sp_txy.Item1 = 0, owX0, grid.AxesX(sp_txy.Item1).Coordinate - grid.AxesX(sp_txy.Item1).SectionB / 2.0)
                        Dim xHi As Double = If(sp_txy.Item2 = nX - 1, owXN, grid.AxesX(sp_txy.Item2 + 1).Coordinate + grid.AxesX(sp_txy.Item2 + 1).SectionB / 2.0)

                        For Each ClipAb As Tuple(Of Double, Double) In ClipAgainstOpenings(xLo, xHi, y_cat_1, blocks, True)
                            Dim Lbar_mm As Integer = CInt(Math.Round(ClipAb.Item2 - ClipAb.Item1 - 2.0 * NorlazoVe))
                            Dim SL As Integer = CInt(Math.Round(Math.Floor((Ldoan_cl / d.a_X_TREN)) + 1))
                            If dic_Lbar_Y.ContainsKey(Lbar_mm) Then
                                dic_Lbar_Y(Lbar_mm) += SL
                            Else
                                dic_Lbar_Y.Add(Lbar_mm, SL)
                            End If
                        Next
                    Next
                Next
            Next

            'Dọc trục 1
            For ix As Integer = 0 To nX - 1
                Dim xSec_s As Double = If(ix = 0, owX0, extX(ix))
                Dim xSec_e As Double = If(ix = nX - 1, owXN, extX(ix + 1))
                For Each Sec As Tuple(Of Double, Double) In SplitByOpenings(xSec_s, xSec_e, blocks, False)
                    Dim Lo As Double = Sec.Item1
                    Dim Ldoan_cl As Double = Sec.Item2 - Sec.Item1
                    If Ldoan_cl <= 0.0 Then Continue For
                    Dim x_cat_1 As Double = Lo + 0.75 * Ldoan_cl

                    For Each sp_txy As Tuple(Of Integer, Integer) In GetActiveYSpans(grid, voidIds, ix, nY, slabType)
                        Dim yLo As Double = If(sp_txy.Item1 = 0, owY0, grid.AxesY(sp_txy.Item1).Coordinate - grid.AxesY(sp_txy.Item1).SectionB / 2.0)
                        Dim yHi As Double = If(sp_txy.Item2 = nY - 1, owYN, grid.AxesY(sp_txy.Item2 + 1).Coordinate + grid.AxesY(sp_txy.Item2 + 1).SectionB / 2.0)

                        For Each ClipAb As Tuple(Of Double, Double) In ClipAgainstOpenings(yLo, yHi, x_cat_1, blocks, False)
                            Dim Lbar_mm As Integer = CInt(Math.Round(ClipAb.Item2 - ClipAb.Item1 - 2.0 * NorlazoVe))
                            Dim SL As Integer = CInt(Math.Round(Math.Floor((Ldoan_cl / d.a_Y_TREN)) + 1))
                            If dic_Lbar_X.ContainsKey(Lbar_mm) Then
                                dic_Lbar_X(Lbar_mm) += SL
                            Else
                                dic_Lbar_X.Add(Lbar_mm, SL)
                            End If
                        Next
                    Next
                Next
            Next
        End If

        ' KHỐI LƯỢNG LỚP DƯỚI
        Dim MocthepNum As Integer = If(d.chonLoaiThep = 0, 0, Convert.ToInt32(grid.Mocthep))
        Dim tl As Double = 0.0

        For Each kvp In dic_CTHEP_Y
            ' Each length group adds adjusted length in mm / 1000 × count × diameter² × the fixed
            ' factor. For 6100 mm, 13 bars and diameter 12: 6.1 × 13 × 144 × 0.006165376 ≈ 70.4.
            Dim di_mm As Double = mdl_ve.Hieu_Chinh_Chieu_Dai(kvp.Key + 2 * MocthepNum, Convert.ToInt32(d.DK_X))
            tl += di_mm * kvp.Value / 1000.0 * Math.Pow(CDbl(d.DK_X), 2) * 0.006165376
        Next
        For Each kvp In dic_CTHEP_X
            Dim di_mm As Double = mdl_ve.Hieu_Chinh_Chieu_Dai(kvp.Key + 2 * MocthepNum, Convert.ToInt32(d.DK_Y))
            tl += di_mm * kvp.Value / 1000.0 * Math.Pow(CDbl(d.DK_Y), 2) * 0.006165376
        Next

        ' CÁC LỚP TRÊN
        If d.cLOP_TREN Then
            For Each kvp In dic_Lbar_Y
                Dim di_mm As Double = mdl_ve.Hieu_Chinh_Chieu_Dai(kvp.Key + 2 * MocthepNum, Convert.ToInt32(d.DK_X_TREN))
                tl += di_mm * kvp.Value / 1000.0 * Math.Pow(CDbl(d.DK_X_TREN), 2) * 0.006165376
            Next
            For Each kvp In dic_Lbar_X
                Dim di_mm As Double = mdl_ve.Hieu_Chinh_Chieu_Dai(kvp.Key + 2 * MocthepNum, Convert.ToInt32(d.DK_Y_TREN))
                tl += di_mm * kvp.Value / 1000.0 * Math.Pow(CDbl(d.DK_Y_TREN), 2) * 0.006165376
            Next
        End If

        If d.cTHEP_KE Then
            ' Same support-bar grid count as in the schedule, weighted with the summed leg
            ' lengths.
            Dim sl_ke As Integer = CInt(Math.Floor((extX(nX) - extX(0) - 2.0 * NorlazoVe) / d.a_KE) + 1) * CInt(Math.Floor((extY(nY) - extY(0) - 2.0 * NorlazoVe) / d.a_KE) + 1)
            Dim di_mm As Double = mdl_ve.Hieu_Chinh_Chieu_Dai(d.L1_KE + d.L2_KE + d.L3_KE, Convert.ToInt32(d.DK_KE))
            tl += di_mm * sl_ke / 1000.0 * Math.Pow(CDbl(d.DK_KE), 2) * 0.006165376
        End If

        Return tl
    End Function
    Private Sub AddTickLineColor(tr As Transaction, x1 As Double, y1 As Double, x2 As Double, y2 As Double, x0 As Double, y0 As Double, colorIdx As Integer)
        ' Addline1 returns the new line's id. The line is then opened for write through the
        ' caller's transaction to set its colour, so this must run while VeThepSlab's transaction
        ' is open.
        Dim objId As ObjectId = Addline1(x1, y1, x2, y2, LA_BT, x0, y0, Nothing)
        Dim ent As Entity = CType(tr.GetObject(objId, OpenMode.ForWrite), Entity)
        ent.ColorIndex = colorIdx
    End Sub

    ''' <summary>
    ''' Appends an open polyline to model space through the given transaction. Vertices are added in
    ''' list order with no bulge or width. Callers close shapes by repeating the first point.
    ''' </summary>
    Private Sub AddPLineColor(tr As Transaction, db As Database, pArray As ArrayList, layerName As String, colorIdx As Integer)
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
        Dim acPoly As New Polyline()
        acPoly.SetDatabaseDefaults()
        For i As Integer = 0 To pArray.Count - 1
            acPoly.AddVertexAt(i, CType(pArray.Item(i), Point2d), 0, 0, 0)
        Next
        acPoly.Layer = layerName
        acPoly.ColorIndex = colorIdx
        btr.AppendEntity(acPoly)
        tr.AddNewlyCreatedDBObject(acPoly, True)
    End Sub


    ''' <summary>
    ''' Slab type selects the base or lid overhang, the mark prefix and title. It is compared with
    ''' each panel's SlabType when collecting void cells, and only Lid pulls in openings.
    ''' </summary>
    Public Enum SlabBeType
        Base = 0
        Lid = 1
    End Enum

End Module
