' Builds a 2D section of Ringlock scaffolding in model space from the standards and boundary the
' user picks, for a slab or, when is_dam is True, for a beam. Parameters start as defaults, then
' take Zone values, then palette values. The first selected polyline or line that carries this
' mode's XData overrides most of them. Positions of blocks whose names contain CHONGRINGMB are
' sorted along the wider plan axis and thinned into one row. Each is drawn as base jack, stacked
' levels, top pipe and U-head, with ledgers and diagonals per bay, followed by formwork, concrete,
' dimensions, labels and floor lines in one transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Ringlock
    ''' <summary>
    ''' is_dam drives every mode-dependent choice: which palette boxes are read, which XData app
    ''' name is searched, whether the concrete depth is the beam height, which short-side geometry
    ''' is drawn, and which title is written.
    ''' </summary>
    Private Sub DrawElevRinglock(is_dam As Boolean)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        mdl_Chung.SetupDrawingScale() ' Chuẩn hóa scale bản vẽ

        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Try
            ' Runs before any prompt, so the definitions exist whether or not the user goes on to
            ' pick anything.
            EnsureRinglockBlocks()

            ' Đảm bảo block giao Ringlock cho mọi cấp 500→2500
            ' Cần thiết vì ComputeAutoStackRinglock có thể chọn bất kỳ cấp nào
            Dim _ringlockAllLevels As Double() = {500, 1000, 1500, 2000, 2500}
            For Each _rlSz In _ringlockAllLevels
                EnsureRinglockGiaoBlock(_rlSz)
            Next

            ScaffoldHelper.EnsureLayer("LA.MC", 2)

            ' THAM SỐ MẶC ĐỊNH, được lấy từ Zone nếu có
            Dim H_cao_tang As Double = 3300
            Dim b_xa_go As Double = 150        ' Chiều dày sàn
            Dim b_van As Double = 600          ' Chiều cao dầm
            Dim b_dam As Double = 300          ' Chiều rộng dầm
            Dim kc_xa_go_phu As Double = 350   ' Khoảng cách xà gồ phụ
            Dim l_xa_go_chinh As Double = 1500 ' Chiều dài xà gồ chính
            Dim dau_kich_L1 As Double = 250    ' Đầu kích cấu tạo Ringlock
            Dim l_day_van As Double = 18       ' Chiều dày ván
            Dim h_phu As Double = 50
            Dim h_chinh As Double = 100

            Dim is_canh_ngan As Boolean = False
            ' so_xa_go matters only in the long-side view: a value of 2 draws a pair of
            ' MCXGC-50x100 blocks at each standard, and any other value draws one.
            Dim so_xa_go As Integer = 1
            Dim cat_san_theo As String = "Cạnh Dài"

            ' Zone values are taken only when both the settings window and its Zone exist;
            ' otherwise the defaults above stand.
            If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.Zone IsNot Nothing Then
                Dim s_z = MyCommands._CaiDatGiaoWPF.Zone
                H_cao_tang = s_z.CaoTang
                l_day_van = s_z.DayVan
                h_phu = s_z.CaoXGPhu
                h_chinh = s_z.CaoXGChinh
                dau_kich_L1 = s_z.DauKich_L1
            End If

            ' Đọc Palette GIÁO WPF trực tiếp
            If MyCommands._GiaoRinglockWPF IsNot Nothing Then
                ' Controls are looked up by name on the palette. A control that is missing or of
                ' another type gives Nothing from TryCast, so the current value is kept.
                Dim tbGiaoSan = TryCast(MyCommands._GiaoRinglockWPF.FindName("daysan_giao_Ringlock"), System.Windows.Controls.TextBox)
                ' A box is read only when its text parses, so a blank or non-numeric box keeps
                ' the value before it. Each TryParse on the XData fields below writes 0 when it
                ' fails.
                If tbGiaoSan IsNot Nothing Then b_xa_go = ToDouble(tbGiaoSan.Text, b_xa_go)
                ' b_van is read only in beam mode, the only mode whose drawing uses it.
                If is_dam Then
                    Dim tbDamDay = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbCaoDam"), System.Windows.Controls.TextBox)
                    If tbDamDay IsNot Nothing Then b_van = ToDouble(tbDamDay.Text, b_van)
                End If
            End If

            If MyCommands._GiaoRinglockWPF IsNot Nothing Then
                If is_dam Then
                    Dim tbDamRong = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbRongDam"), System.Windows.Controls.TextBox)
                    If tbDamRong IsNot Nothing Then b_dam = ToDouble(tbDamRong.Text, b_dam)
                    Dim tbDamAcChinh = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbDaiXGChinhDam"), System.Windows.Controls.TextBox)
                    If tbDamAcChinh IsNot Nothing Then l_xa_go_chinh = ToDouble(tbDamAcChinh.Text, l_xa_go_chinh)
                    Dim tbKcPhu = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbKCXGPhuDam"), System.Windows.Controls.TextBox)
                    If tbKcPhu IsNot Nothing Then kc_xa_go_phu = ToDouble(tbKcPhu.Text, kc_xa_go_phu)
                    Dim cbXaGoDam = TryCast(MyCommands._GiaoRinglockWPF.FindName("cbXaGoDam"), System.Windows.Controls.ComboBox)
                    If cbXaGoDam IsNot Nothing Then
                        ' The combo position maps to a count: index 0 gives 1, index 1 gives 2,
                        ' and no selection (-1) also gives 1.
                        so_xa_go = If(cbXaGoDam.SelectedIndex > -1, cbXaGoDam.SelectedIndex + 1, 1)
                    End If
                Else
                    ' Slab mode reads the slab-specific spacing box and main purlin combo. b_dam
                    ' and l_xa_go_chinh keep their defaults because only the beam short-side view
                    ' uses them.
                    Dim tbKcPhu = TryCast(MyCommands._GiaoRinglockWPF.FindName("tbKCXGPhuSan"), System.Windows.Controls.TextBox)
                    If tbKcPhu IsNot Nothing Then kc_xa_go_phu = ToDouble(tbKcPhu.Text, kc_xa_go_phu)
                    Dim cbXaGoLoaiChinhSan = TryCast(MyCommands._GiaoRinglockWPF.FindName("cbXaGoLoaiChinhSan"), System.Windows.Controls.ComboBox)
                    If cbXaGoLoaiChinhSan IsNot Nothing Then
                        so_xa_go = If(cbXaGoLoaiChinhSan.SelectedIndex > -1, cbXaGoLoaiChinhSan.SelectedIndex + 1, 1)
                    End If
                End If
                Dim cbCatSanTheo = TryCast(MyCommands._GiaoRinglockWPF.FindName("cbCatSanTheo"), System.Windows.Controls.ComboBox)
                If cbCatSanTheo IsNot Nothing Then
                    ' Only index 1 selects the short side; index 0, any higher index and no
                    ' selection all give the long side.
                    cat_san_theo = If(cbCatSanTheo.SelectedIndex = 1, "Cạnh Ngắn", "Cạnh Dài")
                End If
            End If

            ' The comparison is against the exact literal set above, so is_canh_ngan is True only
            ' when index 1 was chosen.
            is_canh_ngan = (cat_san_theo = "Cạnh Ngắn")

            ' Chọn giáo + pline (hoặc line tim dầm)
            Dim selOpts As New PromptSelectionOptions()
            selOpts.MessageForAdding = vbLf & ">> " & If(is_dam, "Vẽ MẶT CẮT DẦM", "Vẽ MẶT CẮT SÀN") & " RINGLOCK: Quét chọn Giáo + Pline bo sàn/tim dầm:"
            ' Block references are kept for the standards and RingGC markers, and the three curve
            ' types are kept as XData carriers; AutoCAD filters out every other entity in the
            ' window.
            Dim filter As New SelectionFilter({
                New TypedValue(CInt(DxfCode.Operator), "<OR"),
                New TypedValue(CInt(DxfCode.Start), "INSERT"),
                New TypedValue(CInt(DxfCode.Start), "LWPOLYLINE"),
                New TypedValue(CInt(DxfCode.Start), "POLYLINE"),
                New TypedValue(CInt(DxfCode.Start), "LINE"),
                New TypedValue(CInt(DxfCode.Operator), "OR>")
            })
            Dim selRes As PromptSelectionResult = ed.GetSelection(selOpts, filter)
            ' Cancelling either prompt returns before any transaction is opened, so nothing is
            ' added to the drawing.
            If selRes.Status <> PromptStatus.OK Then Return

            Dim ptOpts As New PromptPointOptions(vbLf & ">> Chọn điểm đặt Mặt Cắt:")
            Dim ptRes = ed.GetPoint(ptOpts)
            If ptRes.Status <> PromptStatus.OK Then Return
            ' pt_insert becomes the section origin: its X is where the first standard is drawn,
            ' and its Y is the lower floor line.
            Dim pt_insert As Point3d = ptRes.Value

            ' ============================================================
            ' Thử đọc XData thông số từ pline vừa chọn
            ' ============================================================
            Dim list_giao_ringlock As New List(Of Point3d)
            Dim list_ring_gc As New List(Of Point3d)
            Dim xdata_loaded As Boolean = False
            ' Beam and slab records live under different registered app names, so in beam mode a
            ' slab polyline's data is ignored, and the reverse.
            Dim appName As String = If(is_dam, ZoneData.DamRinglockXDataRegAppName, ZoneData.SanRinglockXDataRegAppName)

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' Lần 1: phân loại ChongRingMB / RingGC / Pline
                For i As Integer = 0 To selRes.Value.Count - 1
                    Dim ent As Entity = tr.GetObject(selRes.Value(i).ObjectId, OpenMode.ForRead)
                    Dim br As BlockReference = TryCast(ent, BlockReference)
                    If br IsNot Nothing Then
                        ' Upper-casing makes the name tests below case-insensitive.
                        Dim eName As String = br.Name.ToUpper()
                        ' A dynamic block reference usually carries an anonymous block name, so
                        ' the name of its dynamic definition is tested instead.
                        If br.IsDynamicBlock Then
                            Dim btrDyn As BlockTableRecord = tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead)
                            eName = btrDyn.Name.ToUpper()
                        End If
                        ' Matching is by substring, so any name containing these words counts, and
                        ' a name containing both would land in both lists. Only the insertion
                        ' point is kept.
                        If eName.Contains("CHONGRINGMB") Then list_giao_ringlock.Add(br.Position)
                        If eName.Contains("RINGGC") Then list_ring_gc.Add(br.Position)
                    Else
                        ' Đọc XData thông số Ringlock từ pline đầu tiên có XData
                        If Not xdata_loaded Then
                            ' Only the first non-block entity whose record splits into at least 17
                            ' fields is used. A record with fewer fields leaves xdata_loaded
                            ' False, so the next entity is tried.
                            Dim paramStr As String = ZoneData.ReadParamXData(ent, appName)
                            If paramStr IsNot Nothing Then
                                Dim parts() As String = paramStr.Split(";"c)
                                ' Field layout: 1 H_cao_tang, 2 b_van (b_xa_go for slabs), 3
                                ' l_day_van, 4 h_chinh, 5 h_phu, 6 kc_xa_go_phu, 7 so_xa_go, 8
                                ' dau_kich_L1. Beam records with at least 19 fields also carry
                                ' b_dam in 17 and l_xa_go_chinh in 18. Field 0 is not read.
                                If is_dam AndAlso parts.Length >= 17 Then
                                    Double.TryParse(parts(1), H_cao_tang)
                                    Double.TryParse(parts(2), b_van)
                                    ' Shorter beam records leave b_dam and l_xa_go_chinh at their
                                    ' palette or default values.
                                    If parts.Length >= 19 Then
                                        Double.TryParse(parts(17), b_dam)
                                        Double.TryParse(parts(18), l_xa_go_chinh)
                                    End If
                                    Double.TryParse(parts(3), l_day_van)
                                    Double.TryParse(parts(4), h_chinh)
                                    Double.TryParse(parts(5), h_phu)
                                    Double.TryParse(parts(6), kc_xa_go_phu)
                                    Integer.TryParse(parts(7), so_xa_go)
                                    If parts.Length >= 9 Then Double.TryParse(parts(8), dau_kich_L1)
                                    b_xa_go = b_van   ' Giáo dầm: chiều dày bê tông = chiều cao dầm
                                    xdata_loaded = True
                                    ed.WriteMessage(vbLf & ">> Đã đọc thông số DẦM từ XData Pline Ringlock.")
                                ElseIf Not is_dam AndAlso parts.Length >= 17 Then
                                    Double.TryParse(parts(1), H_cao_tang)
                                    Double.TryParse(parts(2), b_xa_go)
                                    Double.TryParse(parts(3), l_day_van)
                                    Double.TryParse(parts(4), h_chinh)
                                    Double.TryParse(parts(5), h_phu)
                                    Double.TryParse(parts(6), kc_xa_go_phu)
                                    Integer.TryParse(parts(7), so_xa_go)
                                    If parts.Length >= 9 Then Double.TryParse(parts(8), dau_kich_L1)
                                    xdata_loaded = True
                                    ed.WriteMessage(vbLf & ">> Đã đọc thông số SÀN từ XData Pline Ringlock.")
                                End If
                            End If
                        End If
                    End If
                Next
                ' Nothing was written; committing just closes the read transaction.
                tr.Commit()
            End Using

            ' Nếu chưa tìm thấy XData (có thể do user quét chọn toàn block hoặc pline không có XData)
            ' -> Chọn thêm pline để đọc, hoặc Enter để dùng Palette
            If Not xdata_loaded Then
                ' A second, curve-only selection is offered only when the first pass found no
                ' usable record. If that selection is empty or cancelled, the palette values
                ' stand.
                ed.WriteMessage(vbLf & ">> Chưa tìm thấy XData thông số. Vui lòng chọn bổ sung Polyline bo sàn hoặc tim dầm (Enter = bỏ qua dùng palette):")
                Dim selOpts2 As New PromptSelectionOptions()
                selOpts2.MessageForAdding = vbLf & ">> Chọn Pline bo sàn / Line tim dầm:"
                ' Picking the same curve twice adds it only once.
                selOpts2.AllowDuplicates = False
                Dim filter2 As New SelectionFilter({
                    New TypedValue(CInt(DxfCode.Operator), "<OR"),
                    New TypedValue(CInt(DxfCode.Start), "LWPOLYLINE"),
                    New TypedValue(CInt(DxfCode.Start), "POLYLINE"),
                    New TypedValue(CInt(DxfCode.Start), "LINE"),
                    New TypedValue(CInt(DxfCode.Operator), "OR>")
                })
                Dim selRes2 = ed.GetSelection(selOpts2, filter2)
                If selRes2.Status = PromptStatus.OK Then
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        For i As Integer = 0 To selRes2.Value.Count - 1
                            ' Stops at the first usable record, matching the first pass.
                            If xdata_loaded Then Exit For
                            Dim ent As Entity = tr.GetObject(selRes2.Value(i).ObjectId, OpenMode.ForRead)
                            Dim paramStr As String = ZoneData.ReadParamXData(ent, appName)
                            If paramStr IsNot Nothing Then
                                Dim parts() As String = paramStr.Split(";"c)
                                ' Same field layout and rules as the first pass, without the
                                ' confirmation message.
                                If is_dam AndAlso parts.Length >= 17 Then
                                    Double.TryParse(parts(1), H_cao_tang)
                                    Double.TryParse(parts(2), b_van)
                                    If parts.Length >= 19 Then
                                        Double.TryParse(parts(17), b_dam)
                                        Double.TryParse(parts(18), l_xa_go_chinh)
                                    End If
                                    Double.TryParse(parts(3), l_day_van)
                                    Double.TryParse(parts(4), h_chinh)
                                    Double.TryParse(parts(5), h_phu)
                                    Double.TryParse(parts(6), kc_xa_go_phu)
                                    Integer.TryParse(parts(7), so_xa_go)
                                    If parts.Length >= 9 Then Double.TryParse(parts(8), dau_kich_L1)
                                    b_xa_go = b_van   ' Giáo dầm: chiều dày bê tông = chiều cao dầm
                                    xdata_loaded = True
                                ElseIf Not is_dam AndAlso parts.Length >= 17 Then
                                    Double.TryParse(parts(1), H_cao_tang)
                                    Double.TryParse(parts(2), b_xa_go)
                                    Double.TryParse(parts(3), l_day_van)
                                    Double.TryParse(parts(4), h_chinh)
                                    Double.TryParse(parts(5), h_phu)
                                    Double.TryParse(parts(6), kc_xa_go_phu)
                                    Integer.TryParse(parts(7), so_xa_go)
                                    If parts.Length >= 9 Then Double.TryParse(parts(8), dau_kich_L1)
                                    xdata_loaded = True
                                End If
                            End If
                        Next
                        tr.Commit()
                    End Using
                End If
                If Not xdata_loaded Then ed.WriteMessage(vbLf & ">> Fallback: Đọc thông số từ Palette.")
            End If

            ' This check comes after the parameter prompts. So when XData was missing, the extra
            ' selection is still offered before the command reports and returns with nothing
            ' drawn.
            If list_giao_ringlock.Count = 0 Then
                ed.WriteMessage(vbLf & "[LOI] Khong tim thay block ChongRingMB!")
                Return
            End If

            ' Nếu phạm vi X > phạm vi Y thì gióng theo X
            Dim minX = list_giao_ringlock.Min(Function(n) n.X)
            Dim maxX = list_giao_ringlock.Max(Function(n) n.X)
            Dim minY = list_giao_ringlock.Min(Function(n) n.Y)
            Dim maxY = list_giao_ringlock.Max(Function(n) n.Y)
            ' The section runs along the wider plan extent, and a tie goes to Y. Example:
            ' standards spanning X 0..4800 and Y 0..1200 give is_theo_x True, so X offsets become
            ' section positions.
            Dim is_theo_x As Boolean = (maxX - minX > maxY - minY)

            list_giao_ringlock = list_giao_ringlock.OrderBy(Function(n) If(is_theo_x, n.X, n.Y)).ToList()

            ' Collapses standards that share a row position into one column. Each point is
            ' compared with the last kept point, not with its neighbour, and is dropped when
            ' within 10 units. Example along X: 0, 0, 1200, 1205, 2400 keeps 0, 1200, 2400. At
            ' least one point survives, because the empty case returned above.
            Dim clean_giao_ringlock As New List(Of Point3d)
            clean_giao_ringlock.Add(list_giao_ringlock(0))
            For i As Integer = 1 To list_giao_ringlock.Count - 1
                Dim pCurr = list_giao_ringlock(i)
                Dim pLast = clean_giao_ringlock.Last()
                Dim dist = If(is_theo_x, Math.Abs(pCurr.X - pLast.X), Math.Abs(pCurr.Y - pLast.Y))
                If dist > 10.0 Then
                    clean_giao_ringlock.Add(pCurr)
                End If
            Next
            list_giao_ringlock = clean_giao_ringlock

            ' GIÁO DẦM: chiều dày bê tông = chiều cao dầm
            If is_dam Then b_xa_go = b_van

            ' ============================================================
            ' XẾP GIÀN GIÁO THEO CAO TẦNG
            ' Nếu Zone có chọn cấp giáo thủ công → dùng đúng các cấp đó
            ' Nếu không có Zone hoặc Zone đặt tự động → tự động xếp
            ' ============================================================
            Dim list_giao_can_xep As New List(Of Double)

            ' Null-conditional access gives Nothing when the settings window is missing, and that
            ' selects auto stacking.
            Dim z_zone As ZoneData = MyCommands._CaiDatGiaoWPF?.Zone
            Dim dung_auto_stack As Boolean = (z_zone Is Nothing OrElse z_zone.IsAutoStack)
            If Not dung_auto_stack Then
                ' Xếp tầng trực tiếp từ Zone theo các cấp giáo user đã chọn
                For i = 1 To z_zone.N2 : list_giao_can_xep.Add(2500) : Next
                For i = 1 To z_zone.N3 : list_giao_can_xep.Add(2000) : Next
                For i = 1 To z_zone.N4 : list_giao_can_xep.Add(1500) : Next
                For i = 1 To z_zone.N5 : list_giao_can_xep.Add(1000) : Next
            Else
                ' Tự động xếp
                list_giao_can_xep = ZoneData.ComputeAutoStackRinglock(H_cao_tang, b_xa_go, l_day_van, h_phu, h_chinh)
            End If

            ' The sum of all level heights, used to size the jack extensions.
            Dim tong_can_xep As Double = 0
            For Each g In list_giao_can_xep : tong_can_xep += g : Next

            ' cao_xa_go_tot is the height from the floor to the U-head top, found by taking the
            ' concrete, form and both purlin layers off H_cao_tang. With defaults: 3300 - 150 - 18
            ' - 50 - 100 = 2982.
            Dim cao_xa_go_tot As Double = H_cao_tang - b_xa_go - l_day_van - h_phu - h_chinh
            ' What the jacks must make up. Example: a 2000 stack leaves 2982 - 2000 = 982.
            Dim cao_z_con_lai As Double = cao_xa_go_tot - tong_can_xep

            ' The top jack gets up to dau_kich_L1, and the base jack gets the rest. A remainder of
            ' 982 gives 250 on top and 732 at the base; 200 gives 200 and 0. When the stack is
            ' taller than cao_xa_go_tot, the remainder is negative and both shares clamp to 0.
            Dim kich_L1_thuc_te As Double = Math.Max(0, Math.Min(dau_kich_L1, cao_z_con_lai))
            Dim cao_dau_kich_L2 As Double = Math.Max(0, cao_z_con_lai - kich_L1_thuc_te)

            ' Sorting makes this non-negative; with a single standard it is 0.
            Dim chieu_dai As Double
            If is_theo_x Then
                chieu_dai = list_giao_ringlock.Last().X - list_giao_ringlock(0).X
            Else
                chieu_dai = list_giao_ringlock.Last().Y - list_giao_ringlock(0).Y
            End If

            ' The slab, form and purlin strips extend 300 beyond the outer standards on each side.
            Dim margin_ve As Double = 300.0
            Dim x1_kich As Double = pt_insert.X - margin_ve
            Dim x2_kich As Double = pt_insert.X + chieu_dai + margin_ve

            ' y_san_top is the U-head level, the base of the purlin, form and concrete layers.
            Dim y_san_top As Double = pt_insert.Y + cao_xa_go_tot
            Dim y_san_bot As Double = pt_insert.Y

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                ' Model space is opened for write once, and every entity below is appended within
                ' this one transaction.
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim gCount = list_giao_ringlock.Count
                For i = 0 To gCount - 1
                    Dim pt_goc = list_giao_ringlock(i)
                    ' Plan offsets from the first standard along the chosen axis become section X
                    ' values, so bay widths are kept at 1:1.
                    Dim x_gang As Double = pt_insert.X + If(is_theo_x, (pt_goc.X - list_giao_ringlock(0).X), (pt_goc.Y - list_giao_ringlock(0).Y))

                    ' 1.1 Chân kích dưới
                    Dim y_curr As Double = y_san_bot
                    ' With no base-jack remainder, the first level starts directly on the floor
                    ' and no base pipe is drawn.
                    If cao_dau_kich_L2 > 0 Then
                        ' Chân kích
                        InsertElevBlockR(db, btr, tr, x_gang, y_san_bot, "CSchankichMC", 0.0, 1.0, -1.0)

                        ' A 38-wide grey polyline stands for the base jack pipe, from the floor to
                        ' the bottom of the first level.
                        Dim pl_dat As New Polyline()
                        pl_dat.AddVertexAt(0, New Point2d(x_gang, y_san_bot), 0.0, 38.0, 38.0)
                        pl_dat.AddVertexAt(1, New Point2d(x_gang, y_san_bot + cao_dau_kich_L2), 0.0, 38.0, 38.0)
                        pl_dat.ColorIndex = 8 ' Màu xám
                        pl_dat.Layer = ScaffoldHelper.EnsureLayer("VK_MATCAT_GIAO", 3)
                        btr.AppendEntity(pl_dat)
                        tr.AddNewlyCreatedDBObject(pl_dat, True)

                        ' Tăng kích dưới
                        InsertElevBlockR(db, btr, tr, x_gang, y_san_bot + cao_dau_kich_L2 - 18, "CsTangKich", 0.0, 1.0, 1.0)
                        y_curr = y_san_bot + cao_dau_kich_L2
                    End If

                    ' 1.2 Vẽ giáo (CsGiaoRingLock + N)
                    For Each cao_g In list_giao_can_xep
                        ' Non-positive heights are skipped. The block name takes the rounded
                        ' height, e.g. 2000 gives CsGiaoRingLock2000, and y_curr climbs by the
                        ' same amount.
                        If cao_g > 0 Then
                            InsertElevBlockR(db, btr, tr, x_gang, y_curr, "CsGiaoRingLock" & Math.Round(cao_g, 0).ToString(), 0.0, 1.0, 1.0)
                            y_curr += cao_g
                        End If
                    Next

                    ' 1.3 Đoạn ống trên cùng đến kích U
                    If y_san_top > y_curr Then
                        ' When the stack ends below the U-head, a top pipe fills the gap. In the
                        ' 2982 example, y_curr reaches 732 + 2000 = 2732 above the floor, so this
                        ' pipe is 250 long, equal to the top jack share. Its CsTangKich sits 18
                        ' above the stack top, just as the lower one sits 18 below the base pipe
                        ' top.
                        Dim pl_dat As New Polyline()
                        pl_dat.AddVertexAt(0, New Point2d(x_gang, y_curr), 0.0, 38.0, 38.0)
                        pl_dat.AddVertexAt(1, New Point2d(x_gang, y_san_top), 0.0, 38.0, 38.0)
                        pl_dat.ColorIndex = 8 ' Màu xám
                        pl_dat.Layer = ScaffoldHelper.EnsureLayer("VK_MATCAT_GIAO", 3)
                        btr.AppendEntity(pl_dat)
                        tr.AddNewlyCreatedDBObject(pl_dat, True)

                        ' Tăng kích trên
                        InsertElevBlockR(db, btr, tr, x_gang, y_curr + 18, "CsTangKich", 0.0, 1.0, -1.0)
                    End If

                    ' Short-side sections use CsKichU; long-side sections use CsKichUMC.
                    InsertElevBlockR(db, btr, tr, x_gang, y_san_top, If(is_canh_ngan, "CsKichU", "CsKichUMC"), 0.0, 1.0, 1.0)

                    ' 1.4 VẼ THANH NGANG KẾT NỐI
                    If i < gCount - 1 Then
                        ' Ledgers and diagonals belong to the bay to the right of each standard,
                        ' so the last standard adds none.
                        Dim pt_next = list_giao_ringlock(i + 1)
                        ' l_node is the bay width. For example, standards at 0 and 1200 give 1200,
                        ' naming CsGN1200MC and CsGC1200MC. A width with no matching definition
                        ' falls back to plain geometry below.
                        Dim l_node = If(is_theo_x, pt_next.X - pt_goc.X, pt_next.Y - pt_goc.Y)
                        Dim x_gang_tiep = x_gang + l_node

                        ' Tên block: CsGN<nhịp>MC / CsGC<nhịp>MC
                        Dim bName_gn = "CsGN" & Math.Round(l_node, 0).ToString() & "MC"
                        Dim bName_gc = "CsGC" & Math.Round(l_node, 0).ToString() & "MC"

                        ' Kiểm tra có RingGC nằm giữa 2 cột giáo không
                        Dim coRingGC_lan_can As Boolean = False
                        ' A RingGC insertion within 200 units of the bay midpoint in plan marks
                        ' the bay as braced and enables its diagonals.
                        Dim mid_pt = New Point2d((pt_goc.X + pt_next.X) / 2.0, (pt_goc.Y + pt_next.Y) / 2.0)
                        For Each rPos In list_ring_gc
                            If New Point2d(rPos.X, rPos.Y).GetDistanceTo(mid_pt) < 200.0 Then
                                coRingGC_lan_can = True
                                Exit For
                            End If
                        Next

                        ' Same total as tong_can_xep but counting only positive levels. With
                        ' nothing stacked, no ledgers or diagonals are drawn.
                        Dim giao_total_len_vt As Double = 0
                        For Each g In list_giao_can_xep
                            If g > 0 Then giao_total_len_vt += g
                        Next

                        If giao_total_len_vt > 0 Then
                            ' Thanh ngang bắt đầu từ cao độ 250mm, bước 1500mm
                            Dim giao_vt_len_chinh = giao_total_len_vt - 250
                            Dim list_cot_vt As New List(Of Double)
                            ' Example: a 2000 stack gives giao_vt_len_chinh 1750 and ledgers at
                            ' 250 and 1750. A 3000 stack gives 250 and 1750 from this loop.
                            For c As Double = 250 To giao_vt_len_chinh Step 1500 : list_cot_vt.Add(c) : Next

                            ' Thêm thanh ngang ở đỉnh nếu chưa có và cao ≥ 250mm
                            Dim chieu_cao_con_lai = giao_vt_len_chinh
                            Dim last_toic_check As Boolean = True
                            For Each lcot In list_cot_vt
                                ' The top height is added only if no ledger already lies within 10
                                ' of it. In the 3000 case 2750 is added, giving 250, 1750, 2750;
                                ' in the 2000 case 1750 already exists.
                                If Math.Abs(lcot - chieu_cao_con_lai) < 10 Then last_toic_check = False
                            Next
                            If last_toic_check AndAlso chieu_cao_con_lai >= 250 Then
                                list_cot_vt.Add(chieu_cao_con_lai)
                            End If
                            ' --- Sắp xếp lại cho chắc chắn ---
                            list_cot_vt.Sort()

                            ' Chèn thanh giằng ngang
                            For Each cot In list_cot_vt
                                ' The CsGN block is placed at mid-bay. Without it, a closed
                                ' 48-high cyan rectangle spans from standard to standard instead.
                                Dim bTb = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                                If bTb.Has(bName_gn) Then
                                    InsertElevBlockR(db, btr, tr, (x_gang + l_node / 2.0), (y_san_bot + cao_dau_kich_L2 + cot), bName_gn, 0.0, 1.0, 1.0)
                                Else
                                    Dim stPl As New Polyline()
                                    stPl.AddVertexAt(0, New Point2d(x_gang, y_san_bot + cao_dau_kich_L2 + cot - 24), 0.0, 0.0, 0.0)
                                    stPl.AddVertexAt(1, New Point2d(x_gang_tiep, y_san_bot + cao_dau_kich_L2 + cot - 24), 0.0, 0.0, 0.0)
                                    stPl.AddVertexAt(2, New Point2d(x_gang_tiep, y_san_bot + cao_dau_kich_L2 + cot + 24), 0.0, 0.0, 0.0)
                                    stPl.AddVertexAt(3, New Point2d(x_gang, y_san_bot + cao_dau_kich_L2 + cot + 24), 0.0, 0.0, 0.0)
                                    stPl.Closed = True
                                    stPl.ColorIndex = 4
                                    stPl.Layer = ScaffoldHelper.EnsureLayer("VK_MATCAT_GIAO", 3)
                                    btr.AppendEntity(stPl)
                                    tr.AddNewlyCreatedDBObject(stPl, True)
                                End If
                            Next

                            ' Thanh giằng chéo (chỉ khi có RingGC giữa 2 cột)
                            If coRingGC_lan_can Then
                                Dim total_cot_vt = list_cot_vt.Count
                                ' The spacing of the top two ledgers, or 1500 when there are fewer
                                ' than two; it gates the extra top diagonal.
                                Dim last_distance As Double = If(total_cot_vt >= 2, list_cot_vt(total_cot_vt - 1) - list_cot_vt(total_cot_vt - 2), 1500)
                                Dim list_x_chéo As New List(Of Double)
                                ' Diagonals start at 250 and repeat every 1500, and each rises one
                                ' 1500 step, so the last regular start is at most
                                ' giao_vt_len_chinh - 1500.
                                For curr_chéo As Double = 250 To giao_vt_len_chinh - 1500 Step 1500 : list_x_chéo.Add(curr_chéo) : Next

                                Dim remaining_chéo = giao_vt_len_chinh - 1500
                                ' An extra diagonal is added, ending at the top ledger, when at
                                ' least 240 of height is left and the last ledger gap exceeds 550.
                                ' For a 3000 stack: regular start 250, remaining 1250, last gap
                                ' 1000, so 1250 is added. For a 2000 stack: the remaining 250
                                ' matches the regular start, so nothing is added.
                                If remaining_chéo >= 240 AndAlso last_distance > 550 Then
                                    Dim is_exists_chéo As Boolean = False
                                    For Each old_c In list_x_chéo
                                        If Math.Abs(old_c - remaining_chéo) < 10 Then is_exists_chéo = True
                                    Next
                                    If Not is_exists_chéo Then list_x_chéo.Add(remaining_chéo)
                                End If

                                For Each x_chéo In list_x_chéo
                                    Dim bTb2 = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                                    If bTb2.Has(bName_gc) Then
                                        ' The CsGC block sits 72 to the right of the standard.
                                        ' Without it, a line runs from this standard up 1500 to
                                        ' the next standard.
                                        InsertElevBlockR(db, btr, tr, (x_gang + 72), (y_san_bot + cao_dau_kich_L2 + x_chéo), bName_gc, 0.0, 1.0, 1.0)
                                    Else
                                        Dim ln As New Line(New Point3d(x_gang, y_san_bot + cao_dau_kich_L2 + x_chéo, 0), New Point3d(x_gang_tiep, y_san_bot + cao_dau_kich_L2 + x_chéo + 1500, 0))
                                        ln.ColorIndex = 4
                                        ln.Layer = ScaffoldHelper.EnsureLayer("VK_MATCAT_GIAO", 3)
                                        btr.AppendEntity(ln)
                                        tr.AddNewlyCreatedDBObject(ln, True)
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next

                ' 2. Vẽ xà gồ, ván khuôn và bê tông dầm/sàn

                If is_canh_ngan Then
                    ' The short-side beam view draws a single beam cross-section; the slab view
                    ' draws full-width strips.
                    If is_dam Then
                        ' MẶT CẮT DẦM CẠNH NGẮN
                        Dim x_cen As Double = pt_insert.X + chieu_dai / 2.0
                        Dim x_dam_trai As Double = x_cen - b_dam / 2.0
                        Dim x_dam_phai As Double = x_cen + b_dam / 2.0

                        ' 1. Ván khuôn Dầm BTCT (AR-CONC -> 8)
                        Dim ppBe As Autodesk.AutoCAD.DatabaseServices.ObjectId = DrawRectPl(btr, tr, x_dam_trai, y_san_top + h_chinh + h_phu + l_day_van, x_dam_phai, y_san_top + h_chinh + h_phu + l_day_van + b_van, 8, "VK_MATCAT_BETONG")
                        Dim ppVanTren As Autodesk.AutoCAD.DatabaseServices.ObjectId = DrawRectPl(btr, tr, x_dam_trai - l_day_van, y_san_top + h_chinh + h_phu, x_dam_phai + l_day_van, y_san_top + h_chinh + h_phu + l_day_van, 7, "VK_MATCAT_COPPHA")
                        Dim ppVanTrai As Autodesk.AutoCAD.DatabaseServices.ObjectId = DrawRectPl(btr, tr, x_dam_trai - l_day_van, y_san_top + h_chinh + h_phu + l_day_van, x_dam_trai, y_san_top + h_chinh + h_phu + l_day_van + b_van, 7, "VK_MATCAT_COPPHA")
                        Dim ppVanPhai As Autodesk.AutoCAD.DatabaseServices.ObjectId = DrawRectPl(btr, tr, x_dam_phai, y_san_top + h_chinh + h_phu + l_day_van, x_dam_phai + l_day_van, y_san_top + h_chinh + h_phu + l_day_van + b_van, 7, "VK_MATCAT_COPPHA")
                        ' 2. Xà gồ chính
                        DrawRectPl(btr, tr, x_cen - l_xa_go_chinh / 2.0, y_san_top, x_cen + l_xa_go_chinh / 2.0, y_san_top + h_chinh, 4, "VK_XAGO")

                        ' Áp HATCH
                        CreateHatch(btr, tr, ppBe, "AR-CONC", 10, 8)
                        ' The rectangles' ObjectIds serve as hatch boundaries, so the rectangles
                        ' are appended before hatching.
                        CreateHatch(btr, tr, ppVanTren, "ANSI31", 100, 7)
                        CreateHatch(btr, tr, ppVanTrai, "ANSI31", 100, 7)
                        CreateHatch(btr, tr, ppVanPhai, "ANSI31", 100, 7)
                        ' DIM
                        Dim currDim = x_dam_trai
                        ' Example with b_dam 300, kc_xa_go_phu 350 and the left face at L: blocks
                        ' at L+25 and L+275 and one 250 dimension, after which the loop stops
                        ' because currDim has reached L+250.
                        While currDim <= x_dam_phai
                            ' The block sits at the middle of the secondary purlin layer.
                            InsertElevBlockR(db, btr, tr, currDim + 25, y_san_top + h_chinh + h_phu / 2.0, "MCXGP-50x50", 0.0, 1.0, 1.0)
                            Dim nextDim = currDim + kc_xa_go_phu
                            ' Clamping makes the last dimension end on the final block position
                            ' rather than past the beam.
                            If nextDim > x_dam_phai - 50 Then nextDim = x_dam_phai - 50
                            ' Gaps of 1 or less, as on the final step, get no dimension.
                            If nextDim - currDim > 1.0 Then
                                ' A failure while building one dimension skips only that
                                ' dimension.
                                Try
                                    Dim yDimVanDam = y_san_top + h_chinh + h_phu + l_day_van + b_van
                                    Dim dimL2 As New AlignedDimension()
                                    dimL2.XLine1Point = New Point3d(currDim + 25, yDimVanDam, 0)
                                    dimL2.XLine2Point = New Point3d(nextDim + 25, yDimVanDam, 0)
                                    ' The dimension line sits 200 above the concrete top.
                                    dimL2.DimLinePoint = New Point3d(currDim + ((nextDim - currDim) / 2.0), yDimVanDam + 200, 0)
                                    dimL2.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                                    dimL2.ColorIndex = 1
                                    ' The current dimension style is applied only when one has
                                    ' been set; otherwise the new dimension keeps its default
                                    ' style.
                                    If mdl_Chung.CURRENT_DIMSTYLE_ID <> ObjectId.Null Then dimL2.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                                    btr.AppendEntity(dimL2)
                                    tr.AddNewlyCreatedDBObject(dimL2, True)
                                Catch
                                End Try
                            End If
                            ' Ends once the last position has been handled. When kc_xa_go_phu is 0
                            ' or negative, the next step jumps straight to the end position, so
                            ' the loop always finishes.
                            If currDim >= x_dam_phai - 50 Then Exit While
                            If currDim < x_dam_phai - 50 AndAlso (kc_xa_go_phu <= 0 OrElse currDim + kc_xa_go_phu >= x_dam_phai - 50) Then
                                currDim = x_dam_phai - 50
                            Else
                                currDim += kc_xa_go_phu
                            End If
                        End While

                    Else
                        ' MẶT CẮT SÀN CẠNH NGẮN
                        Dim ppBe2 As Autodesk.AutoCAD.DatabaseServices.ObjectId = DrawRectPl(btr, tr, x1_kich, y_san_top + h_chinh + h_phu + l_day_van, x2_kich, y_san_top + h_chinh + h_phu + l_day_van + b_xa_go, 8, "VK_MATCAT_BETONG")
                        ' In the slab short-side view, the concrete above, this form and the main
                        ' purlin strip below all run the full x1_kich to x2_kich width.
                        Dim ppVn As Autodesk.AutoCAD.DatabaseServices.ObjectId = DrawRectPl(btr, tr, x1_kich, y_san_top + h_chinh + h_phu, x2_kich, y_san_top + h_chinh + h_phu + l_day_van, 7, "VK_MATCAT_COPPHA")
                        DrawRectPl(btr, tr, x1_kich, y_san_top, x2_kich, y_san_top + h_chinh, 4, "VK_XAGO")

                        CreateHatch(btr, tr, ppBe2, "AR-CONC", 10, 8)
                        CreateHatch(btr, tr, ppVn, "ANSI31", 100, 7)
                        ' DIM
                        Dim currDim = x1_kich
                        While currDim <= x2_kich
                            InsertElevBlockR(db, btr, tr, currDim + 25, y_san_top + h_chinh + h_phu / 2.0, "MCXGP-50x50", 0.0, 1.0, 1.0)
                            Dim nextDim = currDim + kc_xa_go_phu
                            If nextDim > x2_kich - 50 Then nextDim = x2_kich - 50
                            If nextDim - currDim > 1.0 Then
                                Try
                                    Dim yDimVanSan = y_san_top + h_chinh + h_phu + l_day_van + b_xa_go
                                    Dim dimL2 As New AlignedDimension()
                                    dimL2.XLine1Point = New Point3d(currDim + 25, yDimVanSan, 0)
                                    dimL2.XLine2Point = New Point3d(nextDim + 25, yDimVanSan, 0)
                                    dimL2.DimLinePoint = New Point3d(currDim + ((nextDim - currDim) / 2.0), yDimVanSan + 200, 0)
                                    dimL2.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                                    dimL2.ColorIndex = 1
                                    If mdl_Chung.CURRENT_DIMSTYLE_ID <> ObjectId.Null Then dimL2.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                                    btr.AppendEntity(dimL2)
                                    tr.AddNewlyCreatedDBObject(dimL2, True)
                                Catch
                                End Try
                            End If
                            If currDim >= x2_kich - 50 Then Exit While
                            If currDim < x2_kich - 50 AndAlso (kc_xa_go_phu <= 0 OrElse currDim + kc_xa_go_phu >= x2_kich - 50) Then
                                currDim = x2_kich - 50
                            Else
                                currDim += kc_xa_go_phu
                            End If
                        End While
                    End If
                Else
                    ' MẶT CẮT CẠNH DÀI
                    '    XÀ GỒ NGANG
                    DrawRectPl(btr, tr, x1_kich, y_san_top + h_chinh, x2_kich, y_san_top + h_chinh + h_phu, 3, "VK_XAGO")

                    '    XÀ GỒ CHÍNH TẠI MỖI CỘT
                    For i = 0 To gCount - 1
                        ' Same projection as the standards, so each main purlin block sits over a
                        ' standard, at half the h_chinh height.
                        Dim x_lung = pt_insert.X + If(is_theo_x, (list_giao_ringlock(i).X - list_giao_ringlock(0).X), (list_giao_ringlock(i).Y - list_giao_ringlock(0).Y))
                        ' A value of 2 draws a pair 60 apart, centred on the standard; any other
                        ' count draws a single block.
                        If so_xa_go = 2 Then
                            InsertElevBlockR(db, btr, tr, x_lung - 30, y_san_top + h_chinh / 2.0, "MCXGC-50x100", 0.0, 1.0, 1.0)
                            InsertElevBlockR(db, btr, tr, x_lung + 30, y_san_top + h_chinh / 2.0, "MCXGC-50x100", 0.0, 1.0, 1.0)
                        Else
                            InsertElevBlockR(db, btr, tr, x_lung, y_san_top + h_chinh / 2.0, "MCXGC-50x100", 0.0, 1.0, 1.0)
                        End If
                    Next

                    ' Bê tông và ván khuôn
                    Dim kich_w = If(is_dam, b_van, b_xa_go)
                    ' The concrete depth is b_van for beams and b_xa_go for slabs; in beam mode
                    ' b_xa_go already equals b_van.
                    Dim lblBe As Autodesk.AutoCAD.DatabaseServices.ObjectId = DrawRectPl(btr, tr, x1_kich, y_san_top + h_chinh + h_phu + l_day_van, x2_kich, y_san_top + h_chinh + h_phu + l_day_van + kich_w, 8, "VK_MATCAT_BETONG")
                    Dim lblVn As Autodesk.AutoCAD.DatabaseServices.ObjectId = DrawRectPl(btr, tr, x1_kich, y_san_top + h_chinh + h_phu, x2_kich, y_san_top + h_chinh + h_phu + l_day_van, 7, "VK_MATCAT_COPPHA")
                    CreateHatch(btr, tr, lblBe, "AR-CONC", 10, 8)
                    CreateHatch(btr, tr, lblVn, "ANSI31", 100, 7)

                End If

                ' 3. DIM Y CUC BO
                ' -----------------------------------------------------
                Dim h_kich_w = If(is_dam, b_van, b_xa_go)
                ' Level dimensions stand 500 left of x1_kich, and the overall height dimension
                ' stands 900 left.
                Dim x_dim_y = x1_kich - 500.0
                Dim x_quanh_to = x1_kich - 900.0

                ' Levels go bottom to top: floor, base jack top, each stacked level, top jack,
                ' then the layers above the U-head. With a 732 base, a 2000 stack, a 250 top jack
                ' and defaults: 0, 732, 2732, 2982, 3082, 3132, 3150, 3300, the last matching
                ' H_cao_tang.
                Dim yLevels As New List(Of Double)
                yLevels.Add(y_san_bot)
                ' Jack levels of 1 unit or less are left out, so no near-zero dimension is made.
                If cao_dau_kich_L2 > 1 Then yLevels.Add(y_san_bot + cao_dau_kich_L2)
                Dim yTemp = y_san_bot + cao_dau_kich_L2
                For Each g In list_giao_can_xep
                    If g > 0 Then
                        yTemp += g
                        yLevels.Add(yTemp)
                    End If
                Next
                If kich_L1_thuc_te > 1 Then yLevels.Add(yTemp + kich_L1_thuc_te)
                ' The main purlin, secondary purlin and form layers stand on the jack heads, so
                ' the concrete top meets the floor above.
                yLevels.Add(y_san_top + h_chinh) ' Xà gồ chính
                yLevels.Add(y_san_top + h_chinh + h_phu) ' Xà gồ phụ
                yLevels.Add(y_san_top + h_chinh + h_phu + l_day_van) ' Ván khuôn
                yLevels.Add(y_san_top + h_chinh + h_phu + l_day_van + h_kich_w) ' Mặt bê tông

                For i = 0 To yLevels.Count - 2
                    ' Adjacent levels closer than 1 apart are skipped for the same reason.
                    If Math.Abs(yLevels(i + 1) - yLevels(i)) < 1 Then Continue For
                    Try
                        Dim dimY As New AlignedDimension()
                        dimY.XLine1Point = New Point3d(x1_kich, yLevels(i), 0)
                        dimY.XLine2Point = New Point3d(x1_kich, yLevels(i + 1), 0)
                        dimY.DimLinePoint = New Point3d(x_dim_y, (yLevels(i) + yLevels(i + 1)) / 2.0, 0)
                        dimY.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                        dimY.ColorIndex = 1
                        If mdl_Chung.CURRENT_DIMSTYLE_ID <> ObjectId.Null Then dimY.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                        btr.AppendEntity(dimY)
                        tr.AddNewlyCreatedDBObject(dimY, True)
                    Catch
                    End Try
                Next

                ' One overall dimension runs from the floor to floor plus H_cao_tang, independent
                ' of the computed levels.
                Try
                    Dim dimYFn As New AlignedDimension()
                    dimYFn.XLine1Point = New Point3d(x1_kich, y_san_bot, 0)
                    dimYFn.XLine2Point = New Point3d(x1_kich, y_san_bot + H_cao_tang, 0)
                    dimYFn.DimLinePoint = New Point3d(x_quanh_to, y_san_bot + H_cao_tang / 2.0, 0)
                    dimYFn.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                    dimYFn.ColorIndex = 1
                    If mdl_Chung.CURRENT_DIMSTYLE_ID <> ObjectId.Null Then dimYFn.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                    btr.AppendEntity(dimYFn)
                    tr.AddNewlyCreatedDBObject(dimYFn, True)
                Catch
                End Try

                ' Bay dimensions sit 300 below the floor, and the overall width sits 600 below.
                Dim y_kc_w2w = y_san_bot - 300.0
                Dim y_oa_dim = y_san_bot - 600.0
                ' One dimension per bay, measured at the floor between the projected standard
                ' positions.
                For i = 0 To list_giao_ringlock.Count - 2
                    Try
                        Dim w1 = pt_insert.X + If(is_theo_x, (list_giao_ringlock(i).X - list_giao_ringlock(0).X), (list_giao_ringlock(i).Y - list_giao_ringlock(0).Y))
                        Dim w2 = pt_insert.X + If(is_theo_x, (list_giao_ringlock(i + 1).X - list_giao_ringlock(0).X), (list_giao_ringlock(i + 1).Y - list_giao_ringlock(0).Y))
                        Dim dimW2W As New AlignedDimension()
                        dimW2W.XLine1Point = New Point3d(w1, y_san_bot, 0)
                        dimW2W.XLine2Point = New Point3d(w2, y_san_bot, 0)
                        dimW2W.DimLinePoint = New Point3d((w1 + w2) / 2.0, y_kc_w2w, 0)
                        dimW2W.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                        dimW2W.ColorIndex = 1
                        If mdl_Chung.CURRENT_DIMSTYLE_ID <> ObjectId.Null Then dimW2W.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                        btr.AppendEntity(dimW2W)
                        tr.AddNewlyCreatedDBObject(dimW2W, True)
                    Catch
                    End Try
                Next

                ' The overall width needs two standards; wb1 always equals pt_insert.X.
                If list_giao_ringlock.Count >= 2 Then
                    Try
                        Dim wb1 = pt_insert.X + If(is_theo_x, (list_giao_ringlock(0).X - list_giao_ringlock(0).X), (list_giao_ringlock(0).Y - list_giao_ringlock(0).Y))
                        Dim wb2 = pt_insert.X + If(is_theo_x, (list_giao_ringlock(list_giao_ringlock.Count - 1).X - list_giao_ringlock(0).X), (list_giao_ringlock(list_giao_ringlock.Count - 1).Y - list_giao_ringlock(0).Y))
                        Dim dimOALan As New AlignedDimension()
                        dimOALan.XLine1Point = New Point3d(wb1, y_san_bot, 0)
                        dimOALan.XLine2Point = New Point3d(wb2, y_san_bot, 0)
                        dimOALan.DimLinePoint = New Point3d((wb1 + wb2) / 2.0, y_oa_dim, 0)
                        dimOALan.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                        dimOALan.ColorIndex = 1
                        If mdl_Chung.CURRENT_DIMSTYLE_ID <> ObjectId.Null Then dimOALan.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                        btr.AppendEntity(dimOALan)
                        tr.AddNewlyCreatedDBObject(dimOALan, True)
                    Catch
                    End Try
                End If

                ' --- KÝ HIỆU CAO ĐỘ ---
                Try
                    ' Level marks are drawn only if the drawing already holds a CAODO_SXC
                    ' definition. Both marks take s_ky = CURRENT_TLBV / 25 (e.g. 100 gives 4),
                    ' with a Z scale of 1.
                    If bt.Has("CAODO_SXC") Then
                        Dim s_ky = mdl_Chung.CURRENT_TLBV / 25.0
                        Dim brC1 = New BlockReference(New Point3d(x2_kich + 300, y_san_bot, 0), bt("CAODO_SXC"))
                        brC1.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                        brC1.ScaleFactors = New Scale3d(s_ky, s_ky, 1.0)
                        btr.AppendEntity(brC1)
                        tr.AddNewlyCreatedDBObject(brC1, True)

                        Dim brC2 = New BlockReference(New Point3d(x2_kich + 300, y_san_bot + H_cao_tang, 0), bt("CAODO_SXC"))
                        brC2.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                        brC2.ScaleFactors = New Scale3d(s_ky, s_ky, 1.0)
                        btr.AppendEntity(brC2)
                        tr.AddNewlyCreatedDBObject(brC2, True)
                    End If
                Catch
                End Try

                ' --- TÊN MẶT CẮT ---
                Try
                    Dim pTextHeight As Double = mdl_Chung.GetTextHeight()
                    Dim x_text As Double = (x1_kich + x2_kich) / 2.0
                    Dim y_text As Double = y_san_bot - 900.0
                    ' %%U is the AutoCAD underline code, so the title is underlined. Its wording
                    ' depends on is_dam and is_canh_ngan.
                    Dim sName As String = If(is_dam, If(is_canh_ngan, "%%UMẶT CẮT CẠNH NGẮN DẦM", "%%UMẶT CẮT CẠNH DÀI DẦM"), If(is_canh_ngan, "%%UMẶT CẮT CẠNH NGẮN SÀN", "%%UMẶT CẮT CẠNH DÀI SÀN"))

                    Dim ent = New DBText()
                    ent.TextString = sName
                    ent.Height = pTextHeight
                    ent.Position = New Point3d(x_text, y_text, 0)
                    ' With centred alignment, AutoCAD positions the text by AlignmentPoint, so it
                    ' is set to the same point as Position.
                    ent.HorizontalMode = TextHorizontalMode.TextCenter
                    ent.VerticalMode = TextVerticalMode.TextBase
                    ent.AlignmentPoint = New Point3d(x_text, y_text, 0)
                    ent.Layer = ScaffoldHelper.EnsureLayer("LA.TEXT", 256)
                    ' Colour 256 means ByLayer.
                    ent.ColorIndex = 256 ' ByLayer

                    ' Dung TextStyleId cua AutoCAD - tranh so tra ve
                    Dim ltsid3 = mdl_Chung.GetTextStyleId()
                    ' A text style is applied only when a valid id comes back; otherwise the text
                    ' keeps its default style.
                    If ltsid3 <> ObjectId.Null Then
                        ent.TextStyleId = ltsid3
                    End If

                    btr.AppendEntity(ent)
                    tr.AddNewlyCreatedDBObject(ent, True)
                Catch
                End Try

                ' --- ĐƯỜNG CAO ĐỘ SÀN DƯỚI / SÀN TRÊN ---
                Dim layerCentral As String = ScaffoldHelper.EnsureLayer("LA.MC", 2)
                ' Floor lines at y_san_bot and y_san_bot + H_cao_tang run from 500 left of x1_kich
                ' to 300 right of x2_kich, where the level marks sit.
                Dim lnDoc1 As New Line(New Point3d(x1_kich - 500, y_san_bot, 0), New Point3d(x2_kich + 300, y_san_bot, 0))
                lnDoc1.Layer = layerCentral
                lnDoc1.ColorIndex = 2
                btr.AppendEntity(lnDoc1)
                tr.AddNewlyCreatedDBObject(lnDoc1, True)

                Dim lnDoc2 As New Line(New Point3d(x1_kich - 500, y_san_bot + H_cao_tang, 0), New Point3d(x2_kich + 300, y_san_bot + H_cao_tang, 0))
                lnDoc2.Layer = layerCentral
                lnDoc2.ColorIndex = 2
                btr.AppendEntity(lnDoc2)
                tr.AddNewlyCreatedDBObject(lnDoc2, True)

                ' This is the single commit point. An exception before it leaves the transaction
                ' uncommitted, so disposing it discards everything drawn in this run.
                tr.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ed.WriteMessage($"{vbLf}[ERROR MCRING]: {ex.Message}")
        End Try
    End Sub
End Module
End Namespace
