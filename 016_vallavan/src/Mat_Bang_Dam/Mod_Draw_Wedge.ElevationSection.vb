' Draws a scaffold elevation section, in beam mode or slab mode, from blocks the user selects on a
' plan. Parameters start as defaults and are then overridden in turn by palette zone data, palette
' text fields and ';'-separated XData read from a selected polyline or line. Selected support
' blocks are projected onto whichever plan axis they spread over most, then sorted and
' de-duplicated. Each block's offset from the first one becomes an X position measured from a
' picked origin. A list of stacked frame heights splits the free height into a base gap, frames
' and a top extension. One transaction then inserts frames, jacks, ledgers, joists, formwork,
' concrete, dimensions, level markers, a title and hatches into the current space.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Partial Public Module Mod_Draw_Wedge

    ''' <summary>
    ''' is_dam picks beam mode (True) or slab mode (False). It selects the XData application name,
    ''' which palette fields are read, how the concrete depth is set and the title text. Later
    ''' sources win: defaults, then zone data, then palette text, then XData. A cancelled selection
    ''' or point prompt returns with no message. A selection holding no support block returns after
    ''' printing an error, and anything thrown is caught at the end and printed.
    ''' </summary>
    Private Sub DrawElevationPanel(ByVal is_dam As Boolean)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        mdl_Chung.SetupDrawingScale()
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' Section entities are created only inside the drawing transaction further down. If an
        ' exception escapes before its Commit, disposing the Using block aborts that transaction,
        ' so none of those entities stay in the drawing, and the catch prints the message.
        Try
            ' ====== Tham so mac dinh ======
            Dim height_pn As Double = 3300
            ' Defaults are in drawing units and apply when no palette or XData value replaces
            ' them. w_giao and h_giao size the beam in the short beam cut, and h_da_giao is the
            ' concrete thickness drawn above the formwork. kc_xg is the step between joists,
            ' len_kich caps the extension drawn above the top frame, len_xgchinh is the drawn
            ' bearer length under a beam, and qty_xgchinh = 2 doubles the bearer blocks in the
            ' long cut.
            Dim w_giao As Double = 300
            Dim h_giao As Double = 600
            Dim h_da_giao As Double = 150
            Dim kc_xg As Double = 350
            Dim len_kich As Double = 250
            ' This value is always overwritten from catsan_by after the palette is read, so the
            ' initial False never reaches the drawing code.
            Dim cat_sanh_ngan As Boolean = False
            Dim len_xgchinh As Double = 1500
            Dim qty_xgchinh As Integer = 1

            ' dayvan, cao_xg_phu and cao_xg_chinh are subtracted from height_pn to get the free
            ' height below the bearers. The bearer, joist and panel layers themselves are drawn at
            ' fixed offsets of 100, 50 and 18 units.
            Dim dayvan As Double = 18
            Dim cao_xg_phu As Double = 50, cao_xg_chinh As Double = 100
            ' catsan_by is only ever compared with the short-side text. This default equals the
            ' text chosen for any combo index other than 1, so without the palette combo
            ' cat_sanh_ngan ends up False.
            Dim catsan_by As String = "Cáº¡nh DÃ" & ChrW(&HA0) & "i"

            ' Doc ZoneData tu Palette neu co
            If MyCommands._CaiDatGiaoWPF IsNot Nothing AndAlso MyCommands._CaiDatGiaoWPF.Zone IsNot Nothing Then
                ' Zone data supplies only height_pn, dayvan, the two bearer heights and len_kich.
                ' Width, depth, spacing and bearer values come from the palette fields or the
                ' XData below.
                Dim zd = MyCommands._CaiDatGiaoWPF.Zone
                height_pn = zd.CaoTang
                dayvan = zd.DayVan
                cao_xg_phu = zd.CaoXGPhu
                cao_xg_chinh = zd.CaoXGChinh
                len_kich = zd.DauKich_L1
            End If

            ' Doc tu Giao Palette UI (uu tien)
            If MyCommands._GiaoNemWPF IsNot Nothing Then
                ' A field is read only when its text is a number, so an empty or bad field keeps
                ' the default. It parses in the current culture. Double.TryParse on the XData
                ' fields further below writes 0 when the text is not a number.
                If MyCommands._GiaoNemWPF.daysan_giao_nem IsNot Nothing Then h_da_giao = ToDouble(MyCommands._GiaoNemWPF.daysan_giao_nem.Text, h_da_giao)
                ' Beam depth is read from the palette only in beam mode. In slab mode h_giao keeps
                ' its default, and the slab drawing does not use it.
                If is_dam AndAlso MyCommands._GiaoNemWPF.tbCaoDam IsNot Nothing Then h_giao = ToDouble(MyCommands._GiaoNemWPF.tbCaoDam.Text, h_giao)
            End If
            ' In beam mode the stack height is computed from h_da_giao, so it takes the beam depth.
            If is_dam Then h_da_giao = h_giao
            ' In beam mode the palette supplies joist spacing, beam width, bearer length and
            ' bearer count. In slab mode it supplies only spacing and count, so w_giao and
            ' len_xgchinh keep their defaults.
            If MyCommands._GiaoNemWPF IsNot Nothing Then
                If is_dam Then
                    kc_xg = ToDouble(MyCommands._GiaoNemWPF.tbKCXGPhuDam.Text, kc_xg)
                    w_giao = ToDouble(MyCommands._GiaoNemWPF.tbRongDam.Text, w_giao)
                    len_xgchinh = ToDouble(MyCommands._GiaoNemWPF.tbDaiXGChinhDam.Text, len_xgchinh)
                    ' SelectedIndex + 1 turns the combo position into a count: index 0 gives 1,
                    ' index 1 gives 2, and no selection (-1) gives 1. Only the value 2 changes the
                    ' drawing, and only in the long cut.
                    qty_xgchinh = If(MyCommands._GiaoNemWPF.cbXaGoDam.SelectedIndex > -1, MyCommands._GiaoNemWPF.cbXaGoDam.SelectedIndex + 1, 1)
                Else
                    kc_xg = ToDouble(MyCommands._GiaoNemWPF.tbKCXGPhuSan.Text, kc_xg)
                    qty_xgchinh = If(MyCommands._GiaoNemWPF.cbXaGoLoaiChinhSan.SelectedIndex > -1, MyCommands._GiaoNemWPF.cbXaGoLoaiChinhSan.SelectedIndex + 1, 1)
                End If
                If MyCommands._GiaoNemWPF.cbCatSanTheo IsNot Nothing Then
                    ' Index 1 selects the short-side text. Every other index, including -1 for no
                    ' selection, selects the other text.
                    Dim idx_catsan_by = MyCommands._GiaoNemWPF.cbCatSanTheo.SelectedIndex
                    catsan_by = If(idx_catsan_by = 1, "Cáº¡nh Ngáº¯n", "Cáº¡nh DÃ" & ChrW(&HA0) & "i")
                End If
            End If
            ' This comparison is the single switch between the short cut (beam or slab detail with
            ' a row of joists) and the long cut (a continuous joist strip with bearers over each
            ' giao node).
            cat_sanh_ngan = (catsan_by = "Cáº¡nh Ngáº¯n")

            ' ==============================================================
            ' BUOC 1: CHON BLOCK CHAN GIAO TREN MAT BANG
            ' ==============================================================
            ed.WriteMessage(If(is_dam, vbLf & ">> VE MAT CAT DAM: Quet chon Cot Giao tren Mat bang...", vbLf & ">> VE MAT CAT SAN: Quet chon Cot Giao tren Mat bang..."))
            ' One window selection serves two purposes. Block references become section nodes, and
            ' polylines or lines are searched for parameter XData. The filter is a DXF OR group
            ' over the four entity types.
            Dim psloNhan As New PromptSelectionOptions() : psloNhan.MessageForAdding = vbLf & ">> Quet chon Giao + Pline bo san/tim dam tren Mat Bang:"
            Dim fltNhan As New SelectionFilter(New TypedValue() {New TypedValue(CInt(DxfCode.Operator), "<OR"), New TypedValue(CInt(DxfCode.Start), "INSERT"), New TypedValue(CInt(DxfCode.Start), "LWPOLYLINE"), New TypedValue(CInt(DxfCode.Start), "POLYLINE"), New TypedValue(CInt(DxfCode.Start), "LINE"), New TypedValue(CInt(DxfCode.Operator), "OR>")})
            Dim srNhan As PromptSelectionResult = ed.GetSelection(psloNhan, fltNhan)
            ' Any status other than OK, such as Esc or an empty selection, ends the command
            ' without drawing anything or printing a message.
            If srNhan.Status <> PromptStatus.OK Then Return

            ' ==============================================================
            ' BUOC 2: CHON DIEM DAT MAT CAT
            ' ==============================================================
            Dim ppRot As New PromptPointOptions(vbLf & ">> Chon diem dat Mat Cat (0,0): ")
            ' The picked point becomes the section origin. The first node after sorting maps to
            ' its X, and its Y is the ground line y_c_gh from which every height is measured.
            Dim prRot = ed.GetPoint(ppRot)
            If prRot.Status <> PromptStatus.OK Then Return
            Dim origin_pt As Point3d = prRot.Value

            ' Each entry pairs a support block's insertion point with its upper-case name. All
            ' later kind and duplicate checks work on these name strings.
            Dim blockList As New List(Of Tuple(Of Point3d, String))()
            ' Blocks whose name contains GIAONEMGN mark bays. A bay between two neighbouring giao
            ' nodes gets ledgers only when one of these markers lies within 200 units of the bay's
            ' plan midpoint.
            Dim giaoList As New List(Of Tuple(Of Point3d, String))()
            ' Doc XData tu Polyline Bo San
            Dim tim_thay_xdata As Boolean = False
            ' Parameter XData is looked up only under the registered application name of the
            ' current mode, so an entity tagged for the other mode gives no parameters here.
            Dim xdata_app_name As String = If(is_dam, ZoneData.DamNemXDataRegAppName, ZoneData.SanNemXDataRegAppName)
            Using trNhan As Transaction = db.TransactionManager.StartTransaction()
                For i As Integer = 0 To srNhan.Value.Count - 1
                    ' Every selected entity is opened for read only; this pass never writes to the
                    ' drawing.
                    Dim ent As Entity = CType(trNhan.GetObject(srNhan.Value(i).ObjectId, OpenMode.ForRead), Entity)
                    Dim br = TryCast(ent, BlockReference)
                    If br IsNot Nothing Then
                        ' A dynamic block reference can carry an anonymous block name. The name of
                        ' its dynamic definition is used instead so that the substring tests below
                        ' still match its variants.
                        Dim name_fix As String = br.Name.ToUpper()
                        If br.IsDynamicBlock Then
                            Dim btr As BlockTableRecord = CType(trNhan.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                            name_fix = btr.Name.ToUpper()
                        End If
                        ' Matching is by substring on the upper-case name, so any block whose name
                        ' contains one of these fragments becomes a node. A name that also
                        ' contains GIAONEMGN is added to both lists.
                        If name_fix.Contains("CHONGNEM") OrElse name_fix.Contains("CHONGDAM") OrElse name_fix.Contains("SN_CHONG_DA") OrElse name_fix.Contains("CHONGCONSOL") OrElse name_fix.Contains("CONSOLNEM") Then
                            blockList.Add(New Tuple(Of Point3d, String)(br.Position, name_fix))
                        End If
                        If name_fix.Contains("GIAONEMGN") Then
                            giaoList.Add(New Tuple(Of Point3d, String)(br.Position, name_fix))
                        End If
                        ' Block references are never read for XData; only the polylines and lines
                        ' in the selection are.
                        Continue For
                    End If
                    ' Doc XData tu Pline Bo San (uu tien cao)
                    If Not tim_thay_xdata Then
                        ' Once one entity has given usable XData, no further entities are read.
                        ' With several tagged polylines, only the first in selection order counts.
                        Dim xdStr = ZoneData.ReadParamXData(ent, xdata_app_name)
                        If xdStr IsNot Nothing Then
                            Dim pts = xdStr.Split(";"c)
                            ' Fields are positional after splitting on ';'. Field 1 is height_pn,
                            ' 2 is h_giao (beam) or h_da_giao (slab), 3 dayvan, 4 cao_xg_chinh, 5
                            ' cao_xg_phu, 6 kc_xg, 7 qty_xgchinh and 8 len_kich. In beam mode, 17
                            ' is w_giao and 18 is len_xgchinh. Field 0 and fields 9 to 16 are not
                            ' read. A string with fewer than 17 fields is skipped, and the search
                            ' goes on to the next entity.
                            If is_dam AndAlso pts.Length >= 17 Then
                                Double.TryParse(pts(1), height_pn) : Double.TryParse(pts(2), h_giao)
                                ' In a single-line If, every colon-joined statement belongs to the
                                ' Then part, so width and bearer length are both read only when
                                ' field 18 exists.
                                If pts.Length >= 19 Then Double.TryParse(pts(17), w_giao) : Double.TryParse(pts(18), len_xgchinh)
                                Double.TryParse(pts(3), dayvan) : Double.TryParse(pts(4), cao_xg_chinh) : Double.TryParse(pts(5), cao_xg_phu)
                                Double.TryParse(pts(6), kc_xg) : Integer.TryParse(pts(7), qty_xgchinh)
                                If pts.Length >= 9 Then Double.TryParse(pts(8), len_kich)
                                ' Beam depth also serves as the concrete thickness in the
                                ' free-height budget, the same as on the palette path.
                                h_da_giao = h_giao
                                tim_thay_xdata = True
                                ed.WriteMessage(vbLf & ">> Đã đọc thông số DẦM từ XData Pline.")
                            ElseIf Not is_dam AndAlso pts.Length >= 17 Then
                                ' Pline bo san khong co Rong dam, w_giao giu tu Palette
                                Double.TryParse(pts(1), height_pn) : Double.TryParse(pts(2), h_da_giao)
                                ' The slab path reads the same fields 1 to 8 as the beam path, but
                                ' field 2 goes straight into h_da_giao, and h_giao keeps its
                                ' earlier value.
                                Double.TryParse(pts(3), dayvan) : Double.TryParse(pts(4), cao_xg_chinh) : Double.TryParse(pts(5), cao_xg_phu)
                                Double.TryParse(pts(6), kc_xg) : Integer.TryParse(pts(7), qty_xgchinh)
                                If pts.Length >= 9 Then Double.TryParse(pts(8), len_kich)
                                tim_thay_xdata = True
                                ed.WriteMessage(vbLf & ">> Đã đọc thông số SÀN từ XData Pline.")
                            End If
                        End If
                    End If
                Next
                ' The transaction only read objects, so committing it ends it without changes.
                trNhan.Commit()
            End Using

            ' NEU KHONG TIM THAY XDATA TU PLINE BO SAN, HOI NGUOI DUNG CHON POLYLINE
            If Not tim_thay_xdata Then
                ' This is a second chance to find XData. Only polylines and lines can be picked,
                ' so blockList is unchanged, and Enter or Esc leaves the palette values in force.
                ed.WriteMessage(vbLf & ">> Chưa tìm thấy XData thông số. Vui lòng chọn bổ sung Polyline bo sàn hoặc tim dầm (Enter = bỏ qua dùng palette):")
                Dim pso As New PromptSelectionOptions()
                pso.MessageForAdding = vbLf & ">> Chọn Pline bo sàn / Line tim dầm:"
                pso.AllowDuplicates = False
                Dim pf As New SelectionFilter(New TypedValue() {New TypedValue(CInt(DxfCode.Operator), "<OR"), New TypedValue(CInt(DxfCode.Start), "LWPOLYLINE"), New TypedValue(CInt(DxfCode.Start), "POLYLINE"), New TypedValue(CInt(DxfCode.Start), "LINE"), New TypedValue(CInt(DxfCode.Operator), "OR>")})
                Dim pr = ed.GetSelection(pso, pf)
                If pr.Status = PromptStatus.OK Then
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        For i As Integer = 0 To pr.Value.Count - 1
                            ' The loop stops at the first entity whose XData parsed, using the
                            ' same field layout as the first pass. Unlike the first pass, no
                            ' confirmation message is printed.
                            If tim_thay_xdata Then Exit For
                            Dim ent As Entity = CType(tr.GetObject(pr.Value(i).ObjectId, OpenMode.ForRead), Entity)
                            Dim xdStr = ZoneData.ReadParamXData(ent, xdata_app_name)
                            If xdStr IsNot Nothing Then
                                Dim pts = xdStr.Split(";"c)
                                If is_dam AndAlso pts.Length >= 17 Then
                                    Double.TryParse(pts(1), height_pn) : Double.TryParse(pts(2), h_giao)
                                    If pts.Length >= 19 Then Double.TryParse(pts(17), w_giao) : Double.TryParse(pts(18), len_xgchinh)
                                    Double.TryParse(pts(3), dayvan) : Double.TryParse(pts(4), cao_xg_chinh) : Double.TryParse(pts(5), cao_xg_phu)
                                    Double.TryParse(pts(6), kc_xg) : Integer.TryParse(pts(7), qty_xgchinh)
                                    If pts.Length >= 9 Then Double.TryParse(pts(8), len_kich)
                                    h_da_giao = h_giao
                                    tim_thay_xdata = True
                                ElseIf Not is_dam AndAlso pts.Length >= 17 Then
                                    Double.TryParse(pts(1), height_pn) : Double.TryParse(pts(2), h_da_giao)
                                    Double.TryParse(pts(3), dayvan) : Double.TryParse(pts(4), cao_xg_chinh) : Double.TryParse(pts(5), cao_xg_phu)
                                    Double.TryParse(pts(6), kc_xg) : Integer.TryParse(pts(7), qty_xgchinh)
                                    If pts.Length >= 9 Then Double.TryParse(pts(8), len_kich)
                                    tim_thay_xdata = True
                                End If
                            End If
                        Next
                        tr.Commit()
                    End Using
                End If

                ' Fallback: doc tu Palette neu khong tim thay XData
                If Not tim_thay_xdata Then ed.WriteMessage(vbLf & ">> Fallback: Đọc thông số từ Palette")
            End If

            ' Only support blocks count. A selection holding only bay markers or polylines cannot
            ' produce a section.
            If blockList.Count = 0 Then
                ed.WriteMessage(vbLf & "[LOI] Khong tim thay block Chan Giao nao trong vung chon. Co the block khong dung ten (CHONGNEM, CHONGDAM...).")
                Return
            End If

            ' PHAN BIET CHIEU NGANG/DAI DUA VAO KHOANG TRAI CUA CAC BLOCK
            Dim minX = blockList.Min(Function(n) n.Item1.X)
            ' The spread of insertion points along each plan axis decides the section direction,
            ' and a tie goes to Y. For blocks at (0,0), (1200,40) and (2400,0), the X spread of
            ' 2400 beats 40, so offsets are measured along X.
            Dim maxX = blockList.Max(Function(n) n.Item1.X)
            Dim minY = blockList.Min(Function(n) n.Item1.Y)
            Dim maxY = blockList.Max(Function(n) n.Item1.Y)

            ' Neu khoang trai theo truc X lon hon Y => cat theo phuong X
            Dim is_XuongGachNgang As Boolean = (maxX - minX) > (maxY - minY)

            ' Sap xep block theo thu tu tu trai sang phai
            blockList = blockList.OrderBy(Function(n)
                                              ' Ascending order along the chosen axis makes
                                              ' blockList(0) the reference node. Every X position
                                              ' in the section is origin.X plus a node's axis
                                              ' offset from that node.
                                              Return If(is_XuongGachNgang, n.Item1.X, n.Item1.Y)
                                          End Function).ToList()

            ' Loc bo block trung nhau (cung vi tri, cung loai)
            Dim filtered_blockList As New List(Of Tuple(Of Point3d, String))()
            ' is_Giao is true when the name contains none of CHONGDA, SN_CHONG_DA, CHONGCONSOL or
            ' CONSOLNEM. A name containing CHONGDAM also contains CHONGDA, so it counts as a prop
            ' node. A node is dropped when an already kept node of the same kind lies within 10
            ' units on the axis; kind means both the giao flag and the CONSOL flag. Only kept
            ' nodes are compared, so blocks at 0, 8 and 16 keep 0 and 16.
            For Each nBlk In blockList
                Dim blockLen As Double = If(is_XuongGachNgang, nBlk.Item1.X, nBlk.Item1.Y)
                Dim blkName As String = nBlk.Item2
                Dim is_Giao As Boolean = Not blkName.Contains("CHONGDA") AndAlso Not blkName.Contains("SN_CHONG_DA") AndAlso Not blkName.Contains("CHONGCONSOL") AndAlso Not blkName.Contains("CONSOLNEM")
                Dim is_Chongconsol As Boolean = blkName.Contains("CONSOL")
                Dim da_bi_trung As Boolean = False
                For Each added In filtered_blockList
                    Dim addedLen As Double = If(is_XuongGachNgang, added.Item1.X, added.Item1.Y)
                    If Math.Abs(blockLen - addedLen) <= 10 Then
                        Dim addedName As String = added.Item2
                        Dim added_is_Giao As Boolean = Not addedName.Contains("CHONGDA") AndAlso Not addedName.Contains("SN_CHONG_DA") AndAlso Not addedName.Contains("CHONGCONSOL") AndAlso Not addedName.Contains("CONSOLNEM")
                        Dim added_is_Chongconsol As Boolean = addedName.Contains("CONSOL")
                        If is_Giao = added_is_Giao AndAlso is_Chongconsol = added_is_Chongconsol Then
                            da_bi_trung = True
                            Exit For
                        End If
                    End If
                Next

                If Not da_bi_trung Then filtered_blockList.Add(nBlk)
            Next
            ' From here on blockList holds only the kept nodes, still in axis order.
            blockList = filtered_blockList
            ' ==============================================================
            ' CHUAN BI THONG SO RANG THEO PALETTE
            ' ==============================================================
            Dim renthang_list As New List(Of Double)
            ' Without zone data the stack is always computed automatically. With zone data,
            ' IsAutoStack chooses between the computed list and the manual counts.
            Dim zdPal As ZoneData = MyCommands._CaiDatGiaoWPF?.Zone
            Dim bAutoStack As Boolean = zdPal Is Nothing OrElse zdPal.IsAutoStack
            ' Manual counts N1 to N5 add frames of 3000, 2500, 2000, 1500 and 1000 units in that
            ' order, and list order is the bottom-to-top stacking order. For N1 = 1 and N3 = 1 the
            ' list is [3000, 2000], a total of 5000.
            If Not bAutoStack Then
                ' Manual: dung so luong rang tu palette
                For r As Integer = 1 To zdPal.N1 : renthang_list.Add(3000) : Next
                For r As Integer = 1 To zdPal.N2 : renthang_list.Add(2500) : Next
                For r As Integer = 1 To zdPal.N3 : renthang_list.Add(2000) : Next
                For r As Integer = 1 To zdPal.N4 : renthang_list.Add(1500) : Next
                For r As Integer = 1 To zdPal.N5 : renthang_list.Add(1000) : Next
            Else
                ' AutoStack: tinh tu dong chieu cao giao
                renthang_list = ZoneData.ComputeAutoStackWedge(height_pn, h_da_giao, dayvan, cao_xg_phu, cao_xg_chinh)
            End If

            Dim giao_cao_total As Double = renthang_list.Sum()
            ' The free height below the bearers, minus the frames, is the room left over. Up to
            ' len_kich of it goes to the top extension, and the rest becomes the base gap
            ' con_trong. With height_pn 3300, h_da_giao 150, dayvan 18 and bearer heights 50 and
            ' 100, the free height is 2982. A single 2000 frame leaves 982, so the extension is
            ' 250 and con_trong is 732. Frames taller than the free height make both parts 0.
            Dim cao_giao_phan_tren = height_pn - h_da_giao - dayvan - cao_xg_phu - cao_xg_chinh
            Dim xg_phu_co_the_chiem = cao_giao_phan_tren - giao_cao_total
            Dim xg_phu_thuc_te = Math.Max(0, Math.Min(len_kich, xg_phu_co_the_chiem))
            Dim con_trong = Math.Max(0, xg_phu_co_the_chiem - xg_phu_thuc_te)

            ' This is the span from the first to the last kept node, prop nodes included. With a
            ' single node it is 0, and the section consists only of the two overhangs.
            Dim length_cot_giao As Double = (If(is_XuongGachNgang, blockList.Last().Item1.X - blockList.First().Item1.X, blockList.Last().Item1.Y - blockList.First().Item1.Y))
            ' The concrete, formwork and joist strips extend c_len past the outer nodes on each
            ' side. y_d_gh, which is the origin plus the free height, is where the head blocks sit
            ' and the bearer layer starts.
            Dim c_len = 300.0
            Dim x_c_tr As Double = origin_pt.X - c_len
            Dim x_c_ph As Double = origin_pt.X + length_cot_giao + c_len
            Dim y_d_gh As Double = origin_pt.Y + cao_giao_phan_tren
            Dim y_c_gh As Double = origin_pt.Y

            ' Cao do dat giang ngang theo tung rang
            Dim y_gn_list As New List(Of Double)
            ' Ledger heights start at the top of the base gap and advance frame by frame, with
            ' fixed offsets inside each frame: 250, 1250 and 2250 in 3000 and 2500 frames; 250 and
            ' 1250 in 2000 and 1500 frames. A 1000 frame gets 250 and 750, except as the last list
            ' entry, which gets only 250. Any other height gets 250. For [2000, 1000] with
            ' con_trong 732, the ledgers sit at 982, 1982 and 2982 above ground.
            Dim y_step As Double = y_c_gh + con_trong
            Dim idx_step As Integer = 0
            For Each stepH As Double In renthang_list
                If stepH > 0 Then
                    If stepH = 3000 OrElse stepH = 2500 Then
                        y_gn_list.AddRange(New Double() {y_step + 250, y_step + 1250, y_step + 2250})
                    ElseIf stepH = 2000 OrElse stepH = 1500 Then
                        y_gn_list.AddRange(New Double() {y_step + 250, y_step + 1250})
                    ElseIf stepH = 1000 Then
                        If idx_step = renthang_list.Count - 1 Then
                            y_gn_list.Add(y_step + 250)
                        Else
                            y_gn_list.AddRange(New Double() {y_step + 250, y_step + 750})
                        End If
                    Else
                        y_gn_list.Add(y_step + 250)
                    End If
                    y_step += stepH
                End If
                ' Non-positive entries add no ledgers but still advance the index. A 1000 frame
                ' followed by a zero entry is therefore not treated as the last one.
                idx_step += 1
            Next
            ' Sorting keeps the ledger heights ascending; they are inserted in this order for
            ' every bay.
            y_gn_list.Sort()

            ' This list collects the closed outlines to hatch, in creation order. Whichever
            ' outline is added first gets the concrete pattern, so each branch adds its concrete
            ' outline before any formwork outline.
            Dim giao_ht_vachs As New List(Of ObjectId)
            ' Nap block rang thang
            Dim myStepsLst As Double() = {3000, 2500, 2000, 1500, 1000}
            ' Frame blocks are ensured for the five standard heights and for every positive height
            ' in the stack, because frames are inserted by the name MCGiaoNem followed by the
            ' rounded height.
            For Each stepH As Double In myStepsLst
                Call ScaffoldHelper.EnsureMCGiaoBlock(stepH)
            Next
            For Each stepH As Double In renthang_list
                If stepH > 0 Then Call ScaffoldHelper.EnsureMCGiaoBlock(stepH)
            Next

            ' Nap cac block can dung neu chua ton tai
            Call ScaffoldHelper.EnsureBlockFromDwg(ScaffoldHelper.WedgeDwgPath, "MCChongda")
            ' Prop, jack and bearer blocks are loaded from the wedge drawing before the drawing
            ' transaction starts, so they can be found by name while it is open.
            Call ScaffoldHelper.EnsureBlockFromDwg(ScaffoldHelper.WedgeDwgPath, "MCChongconsol")
            For Each bn In {"CsKichU", "CsKichUMC", "CsTangKich", "CSchankichMC", "MCXGP-50x50", "MCXGC-50x100"}
                Call ScaffoldHelper.EnsureBlockFromDwg(ScaffoldHelper.WedgeDwgPath, bn)
            Next
            ' Ledger blocks come only in these widths. A bay where neither its width minus 50 nor
            ' its own width matches a block in the drawing gets the rectangle fallback instead.
            For Each gw In {1600, 1500, 1200, 1000, 900, 800, 600, 500, 1550, 1450, 1150, 950, 850, 750, 550, 450}
                Call ScaffoldHelper.EnsureBlockFromDwg(ScaffoldHelper.WedgeDwgPath, "MCGiaoNemGN" & gw.ToString())
            Next
            ' ==============================================================
            ' BUOC 3: VE MAT CAT
            ' ==============================================================
            Using trThang As Transaction = db.TransactionManager.StartTransaction()
                ' Every entity of the section goes into whichever space is current when the
                ' command runs.
                Dim spCutOutail = CType(trThang.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                ' VE CAC COT CHAN GIAO / CHONG
                For i As Integer = 0 To blockList.Count - 1
                    Dim nodePt As Point3d = blockList(i).Item1
                    Dim nodeName As String = blockList(i).Item2
                    ' Nodes keep their plan spacing. With nodes at plan X 5000, 6200 and 7400 and
                    ' origin X 0, they land at 0, 1200 and 2400.
                    Dim ins_x As Double = origin_pt.X + (If(is_XuongGachNgang, nodePt.X - blockList(0).Item1.X, nodePt.Y - blockList(0).Item1.Y))
                    Dim is_giao As Boolean = Not nodeName.Contains("CHONGDA") AndAlso Not nodeName.Contains("SN_CHONG_DA") AndAlso Not nodeName.Contains("CHONGCONSOL") AndAlso Not nodeName.Contains("CONSOLNEM")
                    Dim y_ht As Double = y_c_gh

                    ' When there is a base gap, a giao node gets a base jack at ground: the jack
                    ' block is mirrored in Y, a 38-wide polyline spans the gap, and a CsTangKich
                    ' block caps it. The first frame then starts at y_c_gh + con_trong.
                    If is_giao Then
                        If con_trong > 0 Then
                            ' Chan kich + ong noi + tang kich
                            Call InsertElevBlock(db, spCutOutail, trThang, ins_x, y_c_gh, "CSchankichMC", 0.0, 1.0, -1.0)

                            Dim polMC As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                            polMC.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(ins_x, y_c_gh), 0.0, 38.0, 38.0)
                            polMC.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(ins_x, y_c_gh + con_trong), 0.0, 38.0, 38.0)
                            spCutOutail.AppendEntity(polMC)
                            trThang.AddNewlyCreatedDBObject(polMC, True)
                            Call InsertElevBlock(db, spCutOutail, trThang, ins_x, y_c_gh + con_trong, "CsTangKich", 0.0, 1.0, 1.0)
                            y_ht = y_c_gh + con_trong
                        Else
                            y_ht = y_c_gh
                        End If

                        ' Frames are stacked by adding each positive height to a running offset,
                        ' so y_ht ends at the top of the last frame. With con_trong 732 and
                        ' [2000], the frame sits at 732 and y_ht becomes 2732.
                        Dim cur_yGiao As Double = 0
                        For Each giaoStep In renthang_list
                            If giaoStep > 0 Then
                                Call InsertElevBlock(db, spCutOutail, trThang, ins_x, y_ht + cur_yGiao, "MCGiaoNem" & Math.Round(giaoStep, 0).ToString(), 0.0, 1.0, 1.0)
                                cur_yGiao += giaoStep
                            End If
                        Next
                        y_ht += cur_yGiao

                    Else
                        ' CHONG DAM
                        Dim totalHeigtHStep As Double = renthang_list.Sum()
                        ' Prop nodes draw no frames, but they compute the same stack top as a giao
                        ' node, so their blocks line up with the frames beside them.
                        y_ht = y_c_gh + (If(con_trong > 0, con_trong, 0)) + totalHeigtHStep
                    End If

                    ' Prop blocks sit 1250 below the stack top. On the first node in axis order
                    ' they are mirrored in X. The console block is also moved 1095 to the left on
                    ' that node, and 1095 to the right on every other node.
                    If nodeName.Contains("CHONGDA") OrElse nodeName.Contains("SN_CHONG_DA") Then
                        Call InsertElevBlock(db, spCutOutail, trThang, ins_x, y_ht - 1250.0, "MCChongda", 0.0, If(i = 0, -1.0, 1.0), 1.0)
                    End If
                    If nodeName.Contains("CHONGCONSOL") OrElse nodeName.Contains("CONSOLNEM") Then
                        Call InsertElevBlock(db, spCutOutail, trThang, If(i = 0, ins_x - 1095.0, ins_x + 1095.0), y_ht - 1250.0, "MCChongconsol", 0.0, If(i = 0, -1.0, 1.0), 1.0)
                    End If
                    ' DAU KICH TREN DINH GIAO
                    If is_giao Then
                        ' The gap between the stack top and y_d_gh equals the top extension (250
                        ' in the example) whenever the frames fit. It is drawn as a 38-wide line,
                        ' with a mirrored CsTangKich 18 above the stack top. When the frames reach
                        ' or pass y_d_gh, no line is drawn, but the head block is still placed at
                        ' y_d_gh.
                        If y_d_gh > y_ht Then
                            Dim line_Cao = New Autodesk.AutoCAD.DatabaseServices.Polyline()
                            line_Cao.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(ins_x, y_ht), 0.0, 38.0, 38.0) ' Width 38
                            line_Cao.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(ins_x, y_d_gh), 0.0, 38.0, 38.0) ' Width 38
                            spCutOutail.AppendEntity(line_Cao)
                            trThang.AddNewlyCreatedDBObject(line_Cao, True)
                            Call InsertElevBlock(db, spCutOutail, trThang, ins_x, y_ht + 18, "CsTangKich", 0.0, 1.0, -1.0)
                        End If
                        ' The head block is CsKichU in the short cut and CsKichUMC in the long
                        ' cut.
                        Call InsertElevBlock(db, spCutOutail, trThang, ins_x, y_d_gh, If(cat_sanh_ngan, "CsKichU", "CsKichUMC"), 0.0, 1.0, 1.0)
                    End If
                Next
                ' GIANG NGANG GIUA CAC COT GIAO
                Dim giao_nodes = blockList.Where(Function(n)
                                                     ' This is the same kind test as above. Where keeps
                                                     ' axis order, so neighbouring entries are
                                                     ' neighbouring giao nodes, with any prop nodes
                                                     ' between them skipped.
                                                     Dim nm As String = n.Item2
                                                     Return Not nm.Contains("CHONGDA") AndAlso Not nm.Contains("SN_CHONG_DA") AndAlso Not nm.Contains("CHONGCONSOL") AndAlso Not nm.Contains("CONSOLNEM")
                                                 End Function).ToList()
                For i As Integer = 0 To giao_nodes.Count - 2
                    Dim gd_pt0 = giao_nodes(i).Item1
                    Dim gd_pt1 = giao_nodes(i + 1).Item1
                    Dim xg_offsets = origin_pt.X + (If(is_XuongGachNgang, gd_pt0.X - blockList(0).Item1.X, gd_pt0.Y - blockList(0).Item1.Y))
                    Dim xg_offsete = origin_pt.X + (If(is_XuongGachNgang, gd_pt1.X - blockList(0).Item1.X, gd_pt1.Y - blockList(0).Item1.Y))
                    ' The bay midpoint is taken in plan coordinates because the markers in
                    ' giaoList are plan positions. For nodes at (0,0) and (1200,0) the midpoint is
                    ' (600,0), and a marker at (600,150) matches. Only whether some marker matched
                    ' is used below.
                    Dim tam_offset = (gd_pt0.X + gd_pt1.X) / 2
                    Dim tam_offsey = (gd_pt0.Y + gd_pt1.Y) / 2
                    Dim tam_D_giao As String = Nothing
                    For Each n_tam In giaoList
                        Dim dist = Math.Sqrt((tam_offset - n_tam.Item1.X) ^ 2 + (tam_offsey - n_tam.Item1.Y) ^ 2)
                        If dist < 200 Then tam_D_giao = n_tam.Item2
                    Next
                    If tam_D_giao IsNot Nothing Then
                        Dim dist_giao As Double = Math.Abs(xg_offsete - xg_offsets)
                        ' For the ledger block name, the bay width minus 50 is tried first, then
                        ' the bay width itself. A 1200 bay picks MCGiaoNemGN1150. Has checks the
                        ' drawing's block table, so a block of that name that was already in the
                        ' drawing also counts.
                        Dim stepGiao_D As String = "MCGiaoNemGN" & Math.Round(dist_giao - 50, 0).ToString()
                        Dim stepGiao_S As String = "MCGiaoNemGN" & Math.Round(dist_giao, 0).ToString()
                        Dim stepGiao_U As String = Nothing
                        Dim bt = CType(trThang.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        If bt.Has(stepGiao_D) Then
                            stepGiao_U = stepGiao_D
                        ElseIf bt.Has(stepGiao_S) Then
                            stepGiao_U = stepGiao_S
                        End If
                        If stepGiao_U IsNot Nothing Then
                            For Each y_gn In y_gn_list
                                ' Every ledger is inserted at the bay's centre in section X, once
                                ' per ledger height.
                                Call InsertElevBlock(db, spCutOutail, trThang, (xg_offsets + xg_offsete) / 2, y_gn, stepGiao_U, 0.0, 1.0, 1.0)
                            Next
                        Else
                            ' Without a matching block, each ledger becomes a closed rectangle 48
                            ' units tall between the two node centres. One warning naming both
                            ' tried blocks is printed per bay.
                            For Each y_gn In y_gn_list
                                Dim plFallback = New Autodesk.AutoCAD.DatabaseServices.Polyline()
                                plFallback.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(xg_offsets, y_gn - 24), 0.0, 0.0, 0.0)
                                plFallback.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(xg_offsete, y_gn - 24), 0.0, 0.0, 0.0)
                                plFallback.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(xg_offsete, y_gn + 24), 0.0, 0.0, 0.0)
                                plFallback.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(xg_offsets, y_gn + 24), 0.0, 0.0, 0.0)
                                plFallback.Closed = True
                                plFallback.ColorIndex = 4 ' Mau xanh
                                spCutOutail.AppendEntity(plFallback)
                                trThang.AddNewlyCreatedDBObject(plFallback, True)
                            Next
                            ed.WriteMessage($"{vbLf}[CẢNH BÁO] Thiếu Block {stepGiao_D} và {stepGiao_S} - đã vẽ fallback.")
                        End If
                    End If
                Next
                ' Three layouts follow: the short cut in beam mode, the short cut in slab mode,
                ' and the long cut in either mode.
                If cat_sanh_ngan Then
                    If is_dam Then
                        ' --- MATCAT_DAM ---
                        Dim d_Mid = origin_pt.X + length_cot_giao / 2
                        ' The beam is centred on the section midpoint. For a 2400 span and w_giao
                        ' 300, its faces are at origin.X + 1050 and + 1350.
                        Dim d_Days = d_Mid - w_giao / 2
                        Dim d_De = d_Mid + w_giao / 2
                        ' 1. VE BE TONG DAM (w_giao x h_giao)
                        Dim dinh_giao As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                        ' 168 above y_d_gh is the top of the fixed layers: bearer from 0 to 100,
                        ' joists from 100 to 150, panel from 150 to 168. This concrete outline is
                        ' added first, so it takes the AR-CONC hatch.
                        dinh_giao.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(d_Days, y_d_gh + 168), 0.0, 0.0, 0.0)
                        dinh_giao.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(d_De, y_d_gh + 168), 0.0, 0.0, 0.0)
                        dinh_giao.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(d_De, y_d_gh + 168 + h_giao), 0.0, 0.0, 0.0)
                        dinh_giao.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(d_Days, y_d_gh + 168 + h_giao), 0.0, 0.0, 0.0)
                        dinh_giao.Closed = True
                        dinh_giao.ColorIndex = 8
                        dinh_giao.Layer = ScaffoldHelper.EnsureLayer("VK_MATCAT_BETONG", 8)
                        spCutOutail.AppendEntity(dinh_giao)
                        trThang.AddNewlyCreatedDBObject(dinh_giao, True)
                        giao_ht_vachs.Add(dinh_giao.ObjectId)

                        ' 2. VE COP PHA DAY DAM
                        Dim cop_giao As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                        ' The soffit panel is 18 thick and runs 18 past each beam face, under the
                        ' side panels drawn next.
                        cop_giao.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(d_Days - 18, y_d_gh + 150), 0.0, 0.0, 0.0)
                        cop_giao.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(d_De + 18, y_d_gh + 150), 0.0, 0.0, 0.0)
                        cop_giao.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(d_De + 18, y_d_gh + 168), 0.0, 0.0, 0.0)
                        cop_giao.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(d_Days - 18, y_d_gh + 168), 0.0, 0.0, 0.0)
                        cop_giao.Closed = True
                        cop_giao.ColorIndex = 7
                        cop_giao.Layer = ScaffoldHelper.EnsureLayer("VK_MATCAT_COPPHA", 7)
                        spCutOutail.AppendEntity(cop_giao)
                        trThang.AddNewlyCreatedDBObject(cop_giao, True)
                        giao_ht_vachs.Add(cop_giao.ObjectId)
                        ' --- COP PHA THANH DAM: 1 ben TRAI, 1 ben PHAI ---
                        ' Trai
                        Dim cop_trai As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                        ' The side panels are 18 wide outside each face and span the full beam
                        ' depth, starting on top of the soffit panel.
                        cop_trai.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(d_Days - 18, y_d_gh + 168), 0.0, 0.0, 0.0)
                        cop_trai.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(d_Days, y_d_gh + 168), 0.0, 0.0, 0.0)
                        cop_trai.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(d_Days, y_d_gh + 168 + h_giao), 0.0, 0.0, 0.0)
                        cop_trai.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(d_Days - 18, y_d_gh + 168 + h_giao), 0.0, 0.0, 0.0)
                        cop_trai.Closed = True
                        cop_trai.ColorIndex = 7
                        cop_trai.Layer = ScaffoldHelper.EnsureLayer("VK_MATCAT_COPPHA", 7)
                        spCutOutail.AppendEntity(cop_trai)
                        trThang.AddNewlyCreatedDBObject(cop_trai, True)
                        giao_ht_vachs.Add(cop_trai.ObjectId)
                        ' Phai
                        Dim cop_phai As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                        cop_phai.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(d_De, y_d_gh + 168), 0.0, 0.0, 0.0)
                        cop_phai.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(d_De + 18, y_d_gh + 168), 0.0, 0.0, 0.0)
                        cop_phai.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(d_De + 18, y_d_gh + 168 + h_giao), 0.0, 0.0, 0.0)
                        cop_phai.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(d_De, y_d_gh + 168 + h_giao), 0.0, 0.0, 0.0)
                        cop_phai.Closed = True
                        cop_phai.ColorIndex = 7
                        cop_phai.Layer = ScaffoldHelper.EnsureLayer("VK_MATCAT_COPPHA", 7)
                        spCutOutail.AppendEntity(cop_phai)
                        trThang.AddNewlyCreatedDBObject(cop_phai, True)
                        giao_ht_vachs.Add(cop_phai.ObjectId)

                        ' 3. XA GO CHINH DUOI DAY DAM
                        Dim giaoDamBack_s As Double = d_Days
                        ' The bearer is a strip of length len_xgchinh centred on the beam and 100
                        ' tall from y_d_gh. It is not added to the hatch list.
                        Dim giaoDamNext As Double = d_De
                        Dim pl_xago = New Autodesk.AutoCAD.DatabaseServices.Polyline()
                        pl_xago.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(d_Mid - len_xgchinh / 2, y_d_gh), 0.0, 0.0, 0.0)
                        pl_xago.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(d_Mid + len_xgchinh / 2, y_d_gh), 0.0, 0.0, 0.0)
                        pl_xago.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(d_Mid + len_xgchinh / 2, y_d_gh + 100), 0.0, 0.0, 0.0)
                        pl_xago.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(d_Mid - len_xgchinh / 2, y_d_gh + 100), 0.0, 0.0, 0.0)
                        pl_xago.Closed = True
                        pl_xago.ColorIndex = 4
                        pl_xago.Layer = ScaffoldHelper.EnsureLayer("VK_XAGO", 4)
                        spCutOutail.AppendEntity(pl_xago)
                        trThang.AddNewlyCreatedDBObject(pl_xago, True)
                        ' 4. XA GO PHU
                        Dim xago_dar As Double = giaoDamNext - giaoDamBack_s - 50
                        ' Joists are drawn only when the beam width exceeds 50, the width of one
                        ' joist.
                        If xago_dar > 0 Then
                            Dim giao_dar As Double = giaoDamBack_s
                            ' Joists start at the left face and step by kc_xg. The last one is
                            ' pulled in to end - 50 so that it ends flush with the right face. For
                            ' example, width 300 and spacing 350 put joists at 0 and 250, and the
                            ' loop then exits. When kc_xg is not positive, the next joist is the last.
                            While giao_dar <= giaoDamNext
                                ' The block table is re-read on each pass. The joist block is
                                ' centred 25 right of giao_dar at mid-height of the joist layer.
                                ' If it is missing, a green 50 by 50 rectangle is drawn in the
                                ' same place.
                                Dim trGiao = CType(trThang.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                                If trGiao.Has("MCXGP-50x50") Then
                                    Call InsertElevBlock(db, spCutOutail, trThang, giao_dar + 25, y_d_gh + 125, "MCXGP-50x50", 0.0, 1.0, 1.0)
                                Else
                                    Dim pt_giao = New Autodesk.AutoCAD.DatabaseServices.Polyline()
                                    pt_giao.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(giao_dar, y_d_gh + 100), 0.0, 0.0, 0.0)
                                    pt_giao.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(giao_dar + 50, y_d_gh + 100), 0.0, 0.0, 0.0)
                                    pt_giao.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(giao_dar + 50, y_d_gh + 150), 0.0, 0.0, 0.0)
                                    pt_giao.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(giao_dar, y_d_gh + 150), 0.0, 0.0, 0.0)
                                    pt_giao.Closed = True
                                    pt_giao.ColorIndex = 3
                                    pt_giao.Layer = ScaffoldHelper.EnsureLayer("VK_XAGO", 3)
                                    spCutOutail.AppendEntity(pt_giao)
                                    trThang.AddNewlyCreatedDBObject(pt_giao, True)
                                End If

                                ' Diem xa go tiep theo
                                Dim giao_moi As Double = giao_dar + kc_xg
                                ' Neu khong con du cho -> dat tai diem cuoi
                                If giao_moi > giaoDamNext - 50 Then
                                    giao_moi = giaoDamNext - 50
                                End If

                                ' KICH THUOC KHOANG CACH XA GO PHU
                                If (giao_moi - giao_dar) > 1 Then
                                    ' A dimension spans this joist and the next position computed
                                    ' by the same clamp, 200 above the concrete top, so
                                    ' consecutive dimensions chain. A gap of 1 or less, as on the
                                    ' last joist, gets none. An error while creating one dimension
                                    ' is swallowed, so the rest of the section still draws.
                                    Try
                                        Dim y_offset_H As Double = y_d_gh + 168 + h_giao
                                        Dim pt1 As New Point3d(giao_dar + 25, y_offset_H, 0)
                                        Dim pt2 As New Point3d(giao_moi + 25, y_offset_H, 0)
                                        Dim pt_m As New Point3d(giao_dar + (giao_moi - giao_dar) / 2, y_offset_H + 200, 0)

                                        Dim dic_xg As New Autodesk.AutoCAD.DatabaseServices.AlignedDimension()
                                        dic_xg.XLine1Point = pt1 : dic_xg.XLine2Point = pt2 : dic_xg.DimLinePoint = pt_m
                                        dic_xg.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1) : dic_xg.ColorIndex = 1

                                        If mdl_Chung.CURRENT_DIMSTYLE_ID <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then dic_xg.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                                        spCutOutail.AppendEntity(dic_xg) : trThang.AddNewlyCreatedDBObject(dic_xg, True)
                                    Catch : End Try
                                End If

                                ' Past the last joist position, giao_dar jumps 100 beyond the end,
                                ' which ends the While.
                                If giao_dar >= giaoDamNext - 50 Then
                                    giao_dar = giaoDamNext + 100
                                ElseIf kc_xg <= 0 OrElse giao_dar + kc_xg >= giaoDamNext - 50 Then
                                    giao_dar = giaoDamNext - 50
                                Else
                                    ' Chay binh thuong theo buoc
                                    giao_dar += kc_xg
                                End If
                            End While
                        End If

                    Else
                        ' --- MATCAT_SAN ---
                        ' 1. VE BE TONG SAN
                        Dim chi_chuong As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                        ' Slab concrete covers the whole section width, from x_c_tr to x_c_ph,
                        ' with thickness h_da_giao. It is the first outline added, so it takes the
                        ' concrete hatch.
                        chi_chuong.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x_c_tr, y_d_gh + 168), 0.0, 0.0, 0.0)
                        chi_chuong.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x_c_ph, y_d_gh + 168), 0.0, 0.0, 0.0)
                        chi_chuong.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(x_c_ph, y_d_gh + 168 + h_da_giao), 0.0, 0.0, 0.0)
                        chi_chuong.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(x_c_tr, y_d_gh + 168 + h_da_giao), 0.0, 0.0, 0.0)
                        chi_chuong.Closed = True
                        chi_chuong.ColorIndex = 8
                        chi_chuong.Layer = ScaffoldHelper.EnsureLayer("VK_MATCAT_BETONG", 8)
                        spCutOutail.AppendEntity(chi_chuong)
                        trThang.AddNewlyCreatedDBObject(chi_chuong, True)
                        giao_ht_vachs.Add(chi_chuong.ObjectId)

                        ' 2. VE COP PHA SAN
                        Dim cop_pha As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                        ' The formwork panel is 18 thick and runs under the slab across the full
                        ' width.
                        cop_pha.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x_c_tr, y_d_gh + 150), 0.0, 0.0, 0.0)
                        cop_pha.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x_c_ph, y_d_gh + 150), 0.0, 0.0, 0.0)
                        cop_pha.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(x_c_ph, y_d_gh + 168), 0.0, 0.0, 0.0)
                        cop_pha.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(x_c_tr, y_d_gh + 168), 0.0, 0.0, 0.0)
                        cop_pha.Closed = True
                        cop_pha.ColorIndex = 7
                        cop_pha.Layer = ScaffoldHelper.EnsureLayer("VK_MATCAT_COPPHA", 7)
                        spCutOutail.AppendEntity(cop_pha)
                        trThang.AddNewlyCreatedDBObject(cop_pha, True)
                        giao_ht_vachs.Add(cop_pha.ObjectId)

                        ' 3. VE LOP XA GO CHINH
                        Dim lop_xg As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                        ' The bearer layer is drawn as one strip, 100 tall, across the section.
                        lop_xg.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x_c_tr, y_d_gh), 0.0, 0.0, 0.0)
                        lop_xg.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x_c_ph, y_d_gh), 0.0, 0.0, 0.0)
                        lop_xg.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(x_c_ph, y_d_gh + 100), 0.0, 0.0, 0.0)
                        lop_xg.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(x_c_tr, y_d_gh + 100), 0.0, 0.0, 0.0)
                        lop_xg.Closed = True
                        lop_xg.ColorIndex = 4
                        lop_xg.Layer = ScaffoldHelper.EnsureLayer("VK_XAGO", 4)
                        spCutOutail.AppendEntity(lop_xg)
                        trThang.AddNewlyCreatedDBObject(lop_xg, True)

                        ' 4. XA GO PHU
                        Dim giaoBack_s As Double = x_c_tr
                        Dim giaoNext As Double = x_c_ph
                        ' Joists step across the full section width with the same clamp and exit
                        ' rules as under the beam. For a 2400 span (3000 wide with overhangs) and
                        ' kc_xg 350, relative positions are 0, 350 and so on up to 2450, then 2800
                        ' and 2950. The dimensions read 350 eight times, then 150.
                        Dim xago_length As Double = giaoNext - giaoBack_s - 50
                        If xago_length > 0 Then
                            Dim giao_curr As Double = giaoBack_s
                            While giao_curr <= giaoNext
                                Dim trGiao = CType(trThang.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                                If trGiao.Has("MCXGP-50x50") Then
                                    Call InsertElevBlock(db, spCutOutail, trThang, giao_curr + 25, y_d_gh + 125, "MCXGP-50x50", 0.0, 1.0, 1.0)
                                Else
                                    Dim pt_giao = New Autodesk.AutoCAD.DatabaseServices.Polyline()
                                    pt_giao.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(giao_curr, y_d_gh + 100), 0.0, 0.0, 0.0)
                                    pt_giao.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(giao_curr + 50, y_d_gh + 100), 0.0, 0.0, 0.0)
                                    pt_giao.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(giao_curr + 50, y_d_gh + 150), 0.0, 0.0, 0.0)
                                    pt_giao.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(giao_curr, y_d_gh + 150), 0.0, 0.0, 0.0)
                                    pt_giao.Closed = True
                                    pt_giao.ColorIndex = 3
                                    pt_giao.Layer = ScaffoldHelper.EnsureLayer("VK_XAGO", 3)
                                    spCutOutail.AppendEntity(pt_giao)
                                    trThang.AddNewlyCreatedDBObject(pt_giao, True)
                                End If

                                ' This next position only feeds the dimension; the step at the end
                                ' of the loop works out the same position again.
                                Dim giao_moi_s As Double = giao_curr + kc_xg
                                If giao_moi_s > giaoNext - 50 Then giao_moi_s = giaoNext - 50
                                If (giao_moi_s - giao_curr) > 1 Then

                                    Try
                                        Dim y_offset_H As Double = y_d_gh + 168 + h_da_giao
                                        Dim pt1 As New Point3d(giao_curr + 25, y_offset_H, 0)
                                        Dim pt2 As New Point3d(giao_moi_s + 25, y_offset_H, 0)
                                        Dim pt_m As New Point3d(giao_curr + (giao_moi_s - giao_curr) / 2, y_offset_H + 200, 0)

                                        Dim dic_xg As New Autodesk.AutoCAD.DatabaseServices.AlignedDimension()
                                        dic_xg.XLine1Point = pt1 : dic_xg.XLine2Point = pt2 : dic_xg.DimLinePoint = pt_m
                                        dic_xg.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1) : dic_xg.ColorIndex = 1

                                        If mdl_Chung.CURRENT_DIMSTYLE_ID <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then dic_xg.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                                        spCutOutail.AppendEntity(dic_xg) : trThang.AddNewlyCreatedDBObject(dic_xg, True)
                                    Catch : End Try
                                End If

                                ' When kc_xg is 0 or negative, the next joist goes straight to end
                                ' - 50, and the loop exits after drawing it.
                                If giao_curr >= giaoNext - 50 Then
                                    giao_curr = giaoNext + 100
                                ElseIf kc_xg <= 0 OrElse giao_curr + kc_xg >= giaoNext - 50 Then
                                    giao_curr = giaoNext - 50
                                Else
                                    giao_curr += kc_xg
                                End If
                            End While
                        End If

                        ' KICH THUOC CAO DO TUNG LOP
                        Dim d_days As Double = x_c_tr - 500
                        Dim d_mid As Double = x_c_tr - 900
                        ' Levels from bottom to top are: ground, top of the base gap, top of each
                        ' frame, top of the extension, then the bearer, joist, panel and concrete
                        ' tops. With the [2000] example they are 0, 732, 2732, 2982, 3082, 3132,
                        ' 3150 and 3300. With the default layer heights, the top level equals
                        ' height_pn.
                        Dim lis_xo As New List(Of Double)
                        lis_xo.Add(y_c_gh)
                        If con_trong > 1 Then lis_xo.Add(y_c_gh + con_trong)
                        Dim y_lac As Double = y_c_gh + con_trong
                        For Each t_step In renthang_list
                            If t_step > 0 Then
                                y_lac += t_step
                                lis_xo.Add(y_lac)
                            End If
                        Next
                        ' The base gap and the extension each add a level only when larger than 1,
                        ' so a zero part does not produce a duplicate level.
                        If xg_phu_thuc_te > 1 Then lis_xo.Add(y_lac + xg_phu_thuc_te)
                        lis_xo.Add(y_d_gh + 100) ' Vach Xa Go
                        lis_xo.Add(y_d_gh + 150) ' Vach Cop Pha tren Xa Go
                        lis_xo.Add(y_d_gh + 168) ' Vach Day San
                        lis_xo.Add(y_d_gh + 168 + h_da_giao) ' Mat tren San
                        For i As Integer = 0 To lis_xo.Count - 2
                            ' Adjacent levels less than 1 apart get no dimension, and a failure on
                            ' one dimension does not stop the others.
                            If Math.Abs(lis_xo(i + 1) - lis_xo(i)) < 1.0 Then Continue For
                            Try
                                Dim di_l As New Autodesk.AutoCAD.DatabaseServices.AlignedDimension()
                                di_l.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(x_c_tr, lis_xo(i), 0.0)
                                di_l.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(x_c_tr, lis_xo(i + 1), 0.0)
                                di_l.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(d_days, (lis_xo(i) + lis_xo(i + 1)) / 2, 0.0)
                                di_l.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1) : di_l.ColorIndex = 1

                                If mdl_Chung.CURRENT_DIMSTYLE_ID <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then di_l.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                                spCutOutail.AppendEntity(di_l) : trThang.AddNewlyCreatedDBObject(di_l, True)
                            Catch : End Try
                        Next
                        ' KICH THUOC TONG CHIEU CAO TANG
                        Try
                            ' The overall height dimension runs from ground to y_c_gh + height_pn,
                            ' independently of the stacked layers. When the layer heights differ
                            ' from the defaults, its value and the top of the chain can differ.
                            Dim di_t As New Autodesk.AutoCAD.DatabaseServices.AlignedDimension()
                            di_t.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(x_c_tr, y_c_gh, 0.0) : di_t.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(x_c_tr, y_c_gh + height_pn, 0.0)
                            di_t.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(d_mid, y_c_gh + height_pn / 2, 0.0)
                            di_t.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1) : di_t.ColorIndex = 1

                            If mdl_Chung.CURRENT_DIMSTYLE_ID <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then di_t.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                            spCutOutail.AppendEntity(di_t) : trThang.AddNewlyCreatedDBObject(di_t, True)
                        Catch : End Try
                        ' KICH THUOC KHOANG CACH COT GIAO
                        Dim y_gr As Double = y_c_gh - 300
                        ' Bay dimensions between neighbouring giao nodes go 300 below ground. The
                        ' overall span goes 600 below when there are at least two giao nodes. Prop
                        ' nodes are not dimensioned.
                        Dim y_ln As Double = y_c_gh - 600
                        For i As Integer = 0 To giao_nodes.Count - 2
                            Try
                                Dim x1 = origin_pt.X + (If(is_XuongGachNgang, giao_nodes(i).Item1.X - blockList(0).Item1.X, giao_nodes(i).Item1.Y - blockList(0).Item1.Y))
                                Dim x2 = origin_pt.X + (If(is_XuongGachNgang, giao_nodes(i + 1).Item1.X - blockList(0).Item1.X, giao_nodes(i + 1).Item1.Y - blockList(0).Item1.Y))
                                Dim di_g As New Autodesk.AutoCAD.DatabaseServices.AlignedDimension()
                                di_g.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(x1, y_c_gh, 0.0) : di_g.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(x2, y_c_gh, 0.0)
                                di_g.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d((x1 + x2) / 2, y_gr, 0.0)
                                di_g.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1) : di_g.ColorIndex = 1

                                If mdl_Chung.CURRENT_DIMSTYLE_ID <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then di_g.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                                spCutOutail.AppendEntity(di_g) : trThang.AddNewlyCreatedDBObject(di_g, True)
                            Catch : End Try
                        Next
                        ' KICH THUOC TONG
                        If giao_nodes.Count >= 2 Then
                            Try
                                Dim X_di_b = origin_pt.X + (If(is_XuongGachNgang, giao_nodes(0).Item1.X - blockList(0).Item1.X, giao_nodes(0).Item1.Y - blockList(0).Item1.Y))
                                Dim X_di_e = origin_pt.X + (If(is_XuongGachNgang, giao_nodes(giao_nodes.Count - 1).Item1.X - blockList(0).Item1.X, giao_nodes(giao_nodes.Count - 1).Item1.Y - blockList(0).Item1.Y))
                                Dim di_t As New Autodesk.AutoCAD.DatabaseServices.AlignedDimension()
                                di_t.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(X_di_b, y_c_gh, 0.0) : di_t.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(X_di_e, y_c_gh, 0.0)
                                di_t.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d((X_di_b + X_di_e) / 2, y_ln, 0.0)
                                di_t.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1) : di_t.ColorIndex = 1

                                If mdl_Chung.CURRENT_DIMSTYLE_ID <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then di_t.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                                spCutOutail.AppendEntity(di_t) : trThang.AddNewlyCreatedDBObject(di_t, True)
                            Catch : End Try
                        End If
                        ' CAO DO
                        Dim x_mtdo As Double = x_c_ph + 300
                        Try
                            Dim tbl = CType(trThang.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                            ' Level markers are drawn only if a CAODO_SXC block is already defined
                            ' in the drawing, because it is not loaded above. One marker goes at
                            ' ground and one at height_pn.
                            If tbl.Has("CAODO_SXC") Then
                                ' The marker scale is CURRENT_TLBV / 25, so a value of 100 gives
                                ' 4. Z scale stays 1.
                                Dim sc_ref As Double = mdl_Chung.CURRENT_TLBV / 25.0
                                ' Cao do chan
                                Dim ref_1 = New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Point3d(x_mtdo, y_c_gh, 0), tbl("CAODO_SXC"))
                                ref_1.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                                ref_1.ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(sc_ref, sc_ref, 1.0)
                                spCutOutail.AppendEntity(ref_1) : trThang.AddNewlyCreatedDBObject(ref_1, True)
                                ' Cao do tang tren
                                Dim ref_2 = New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Point3d(x_mtdo, y_c_gh + height_pn, 0), tbl("CAODO_SXC"))
                                ref_2.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                                ref_2.ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(sc_ref, sc_ref, 1.0)
                                spCutOutail.AppendEntity(ref_2) : trThang.AddNewlyCreatedDBObject(ref_2, True)
                            End If
                        Catch : End Try
                        ' TEN MAT CAT
                        Try
                            ' The title text is centred 900 below ground on the section midpoint.
                            ' %%U is the AutoCAD control code for underlining, and colour 256
                            ' means ByLayer.
                            Dim t_h = mdl_Chung.GetTextHeight()
                            Dim x_c_t = (x_c_tr + x_c_ph) / 2
                            Dim y_c_t = y_c_gh - 900
                            Dim txt_cat As New Autodesk.AutoCAD.DatabaseServices.DBText()
                            txt_cat.TextString = "%%UMẶT CẮT CẠNH NGẮN SÀN"
                            txt_cat.Height = t_h : txt_cat.Position = New Autodesk.AutoCAD.Geometry.Point3d(x_c_t, y_c_t, 0.0)
                            txt_cat.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                            txt_cat.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextBase
                            txt_cat.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(x_c_t, y_c_t, 0.0)
                            txt_cat.Layer = ScaffoldHelper.EnsureLayer("LA.TEXT", 256)
                            txt_cat.ColorIndex = 256
                            Dim style_id_cat = mdl_Chung.GetTextStyleId()
                            If style_id_cat <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then txt_cat.TextStyleId = style_id_cat
                            spCutOutail.AppendEntity(txt_cat) : trThang.AddNewlyCreatedDBObject(txt_cat, True)
                        Catch
                        End Try
                    End If
                Else
                    ' CAT CANH DAI: xa go phu chay ngang
                    Dim plG_D As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                    ' In the long cut, joists run along the section, so they are drawn as one
                    ' strip 50 tall, from 100 to 150 above y_d_gh, across the full width.
                    plG_D.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x_c_tr, y_d_gh + 100), 0.0, 0.0, 0.0)
                    plG_D.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x_c_ph, y_d_gh + 100), 0.0, 0.0, 0.0)
                    plG_D.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(x_c_ph, y_d_gh + 150), 0.0, 0.0, 0.0)
                    plG_D.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(x_c_tr, y_d_gh + 150), 0.0, 0.0, 0.0)
                    plG_D.Closed = True
                    plG_D.ColorIndex = 3
                    plG_D.Layer = ScaffoldHelper.EnsureLayer("VK_XAGO", 3)
                    spCutOutail.AppendEntity(plG_D) : trThang.AddNewlyCreatedDBObject(plG_D, True)

                    ' Xa go chinh tai dau kich
                    For i As Integer = 0 To blockList.Count - 1
                        ' Main bearers are drawn as block sections over each giao node, centred 50
                        ' above y_d_gh. With qty_xgchinh 2, two are placed 30 to either side. If
                        ' MCXGC-50x100 is missing, nothing is drawn for them.
                        Dim n_name = blockList(i).Item2
                        Dim is_giao As Boolean = Not n_name.Contains("CHONGDA") AndAlso Not n_name.Contains("SN_CHONG_DA") AndAlso Not n_name.Contains("CHONGCONSOL") AndAlso Not n_name.Contains("CONSOLNEM")
                        Dim x_g As Double = origin_pt.X + (If(is_XuongGachNgang, blockList(i).Item1.X - blockList(0).Item1.X, blockList(i).Item1.Y - blockList(0).Item1.Y))
                        If is_giao Then
                            Dim trG = CType(trThang.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                            If trG.Has("MCXGC-50x100") Then
                                If qty_xgchinh = 2 Then
                                    Call InsertElevBlock(db, spCutOutail, trThang, x_g - 30, y_d_gh + 50, "MCXGC-50x100", 0.0, 1.0, 1.0)
                                    Call InsertElevBlock(db, spCutOutail, trThang, x_g + 30, y_d_gh + 50, "MCXGC-50x100", 0.0, 1.0, 1.0)
                                Else
                                    Call InsertElevBlock(db, spCutOutail, trThang, x_g, y_d_gh + 50, "MCXGC-50x100", 0.0, 1.0, 1.0)
                                End If
                            End If
                        End If
                    Next

                    ' Concrete depth follows the mode. In beam mode h_da_giao was already set
                    ' equal to h_giao, so both give the same value.
                    Dim h_s = If(is_dam, h_giao, h_da_giao)

                    ' VE BE TONG
                    Dim polG_D As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                    ' The concrete and formwork outlines here get no layer, so they land on the
                    ' current layer. Concrete is added first so that it takes the concrete hatch.
                    polG_D.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x_c_tr, y_d_gh + 168), 0.0, 0.0, 0.0)
                    polG_D.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x_c_ph, y_d_gh + 168), 0.0, 0.0, 0.0)
                    polG_D.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(x_c_ph, y_d_gh + 168 + h_s), 0.0, 0.0, 0.0)
                    polG_D.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(x_c_tr, y_d_gh + 168 + h_s), 0.0, 0.0, 0.0)
                    polG_D.Closed = True
                    polG_D.ColorIndex = 8
                    spCutOutail.AppendEntity(polG_D) : trThang.AddNewlyCreatedDBObject(polG_D, True)
                    giao_ht_vachs.Add(polG_D.ObjectId)

                    ' VE COP PHA
                    Dim polCD_D As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                    polCD_D.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x_c_tr, y_d_gh + 150), 0.0, 0.0, 0.0)
                    polCD_D.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x_c_ph, y_d_gh + 150), 0.0, 0.0, 0.0)
                    polCD_D.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(x_c_ph, y_d_gh + 168), 0.0, 0.0, 0.0)
                    polCD_D.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(x_c_tr, y_d_gh + 168), 0.0, 0.0, 0.0)
                    polCD_D.Closed = True
                    polCD_D.ColorIndex = 7
                    spCutOutail.AppendEntity(polCD_D) : trThang.AddNewlyCreatedDBObject(polCD_D, True)
                    giao_ht_vachs.Add(polCD_D.ObjectId)
                End If

                ' ==============================================================
                ' KICH THUOC CHUNG
                ' ==============================================================
                If Not cat_sanh_ngan OrElse is_dam Then
                    ' This block is skipped only for the short slab cut, which drew its own
                    ' dimensions, level markers and title. It therefore serves the long cut in
                    ' both modes and the short beam cut.
                    Dim h_giao_rieng = If(is_dam, h_giao, h_da_giao)

                    Dim d_ngang_lon_days = x_c_tr - 500
                    Dim d_ngang_lon_min = x_c_tr - 900

                    ' B2. KICH THUOC CAO DO TUNG LOP
                    Dim lis_xo_lon As New List(Of Double) : lis_xo_lon.Add(y_c_gh)
                    ' This is the same level chain as in the short slab cut, with the concrete top
                    ' taken from h_giao_rieng.
                    If con_trong > 1 Then lis_xo_lon.Add(y_c_gh + con_trong)
                    Dim y_ht_lap As Double = y_c_gh + con_trong
                    For Each t_step In renthang_list
                        If t_step > 0 Then
                            y_ht_lap += t_step
                            lis_xo_lon.Add(y_ht_lap)
                        End If
                    Next
                    If xg_phu_thuc_te > 1 Then lis_xo_lon.Add(y_ht_lap + xg_phu_thuc_te)
                    lis_xo_lon.Add(y_d_gh + 100)                ' Xa go chinh
                    lis_xo_lon.Add(y_d_gh + 150)                ' Xa go phu
                    lis_xo_lon.Add(y_d_gh + 168)                ' Cop pha
                    lis_xo_lon.Add(y_d_gh + 168 + h_giao_rieng) ' Mat tren be tong

                    For i As Integer = 0 To lis_xo_lon.Count - 2
                        If Math.Abs(lis_xo_lon(i + 1) - lis_xo_lon(i)) < 1.0 Then Continue For
                        Try
                            Dim di_l As New Autodesk.AutoCAD.DatabaseServices.AlignedDimension()
                            di_l.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(x_c_tr, lis_xo_lon(i), 0.0)
                            di_l.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(x_c_tr, lis_xo_lon(i + 1), 0.0)
                            di_l.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(d_ngang_lon_days, (lis_xo_lon(i) + lis_xo_lon(i + 1)) / 2, 0.0)
                            di_l.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                            di_l.ColorIndex = 1
                            If mdl_Chung.CURRENT_DIMSTYLE_ID <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then di_l.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                            spCutOutail.AppendEntity(di_l) : trThang.AddNewlyCreatedDBObject(di_l, True)
                        Catch : End Try
                    Next

                    ' B3. KICH THUOC TONG CHIEU CAO TANG
                    Try
                        Dim di_t As New Autodesk.AutoCAD.DatabaseServices.AlignedDimension()
                        di_t.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(x_c_tr, y_c_gh, 0.0)
                        di_t.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(x_c_tr, y_c_gh + height_pn, 0.0)
                        di_t.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d(d_ngang_lon_min, y_c_gh + height_pn / 2, 0.0)
                        di_t.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                        di_t.ColorIndex = 1
                        If mdl_Chung.CURRENT_DIMSTYLE_ID <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then di_t.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                        spCutOutail.AppendEntity(di_t) : trThang.AddNewlyCreatedDBObject(di_t, True)
                    Catch : End Try

                    ' B4. KICH THUOC KHOANG CACH COT GIAO
                    Dim y_gr As Double = y_c_gh - 300
                    Dim y_ln As Double = y_c_gh - 600
                    For i As Integer = 0 To giao_nodes.Count - 2
                        Try
                            Dim x1 = origin_pt.X + (If(is_XuongGachNgang, giao_nodes(i).Item1.X - blockList(0).Item1.X, giao_nodes(i).Item1.Y - blockList(0).Item1.Y))
                            Dim x2 = origin_pt.X + (If(is_XuongGachNgang, giao_nodes(i + 1).Item1.X - blockList(0).Item1.X, giao_nodes(i + 1).Item1.Y - blockList(0).Item1.Y))
                            Dim di_g As New Autodesk.AutoCAD.DatabaseServices.AlignedDimension()
                            di_g.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(x1, y_c_gh, 0.0)
                            di_g.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(x2, y_c_gh, 0.0)
                            di_g.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d((x1 + x2) / 2, y_gr, 0.0)
                            di_g.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                            di_g.ColorIndex = 1
                            If mdl_Chung.CURRENT_DIMSTYLE_ID <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then di_g.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                            spCutOutail.AppendEntity(di_g) : trThang.AddNewlyCreatedDBObject(di_g, True)
                        Catch : End Try
                    Next

                    ' B5. KICH THUOC TONG
                    If giao_nodes.Count >= 2 Then
                        Try
                            Dim X_d_b = origin_pt.X + (If(is_XuongGachNgang, giao_nodes(0).Item1.X - blockList(0).Item1.X, giao_nodes(0).Item1.Y - blockList(0).Item1.Y))
                            Dim X_d_e = origin_pt.X + (If(is_XuongGachNgang, giao_nodes(giao_nodes.Count - 1).Item1.X - blockList(0).Item1.X, giao_nodes(giao_nodes.Count - 1).Item1.Y - blockList(0).Item1.Y))
                            Dim di_t As New Autodesk.AutoCAD.DatabaseServices.AlignedDimension()
                            di_t.XLine1Point = New Autodesk.AutoCAD.Geometry.Point3d(X_d_b, y_c_gh, 0.0)
                            di_t.XLine2Point = New Autodesk.AutoCAD.Geometry.Point3d(X_d_e, y_c_gh, 0.0)
                            di_t.DimLinePoint = New Autodesk.AutoCAD.Geometry.Point3d((X_d_b + X_d_e) / 2, y_ln, 0.0)
                            di_t.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                            di_t.ColorIndex = 1
                            If mdl_Chung.CURRENT_DIMSTYLE_ID <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then di_t.DimensionStyle = mdl_Chung.CURRENT_DIMSTYLE_ID
                            spCutOutail.AppendEntity(di_t) : trThang.AddNewlyCreatedDBObject(di_t, True)
                        Catch : End Try
                    End If

                    ' B6. Cao Do
                    Try
                        Dim tbl2 = CType(trThang.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        If tbl2.Has("CAODO_SXC") Then
                            Dim sc_ref As Double = mdl_Chung.CURRENT_TLBV / 25.0
                            Dim ref_1 = New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Point3d(x_c_ph + 300, y_c_gh, 0), tbl2("CAODO_SXC"))
                            ref_1.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                            ref_1.ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(sc_ref, sc_ref, 1.0)
                            spCutOutail.AppendEntity(ref_1)
                            trThang.AddNewlyCreatedDBObject(ref_1, True)
                            Dim ref_2 = New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Point3d(x_c_ph + 300, y_c_gh + height_pn, 0), tbl2("CAODO_SXC"))
                            ref_2.Layer = ScaffoldHelper.EnsureLayer("LA.DIM", 1)
                            ref_2.ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(sc_ref, sc_ref, 1.0)
                            spCutOutail.AppendEntity(ref_2)
                            trThang.AddNewlyCreatedDBObject(ref_2, True)
                        End If
                    Catch : End Try

                    ' B7. Ten mat cat
                    Try
                        Dim t_h = mdl_Chung.GetTextHeight()
                        Dim x_c_t = (x_c_tr + x_c_ph) / 2
                        Dim y_c_t = y_c_gh - 900
                        ' The title is chosen from the mode and the cut direction. The short slab
                        ' case never reaches this point.
                        Dim n_ban = If(is_dam, If(cat_sanh_ngan, "%%UMẶT CẮT CẠNH NGẮN DẦM", "%%UMẶT CẮT CẠNH DÀI DẦM"), If(cat_sanh_ngan, "%%UMẶT CẮT CẠNH NGẮN SÀN", "%%UMẶT CẮT CẠNH DÀI SÀN"))
                        Dim txt_cat As New Autodesk.AutoCAD.DatabaseServices.DBText()
                        txt_cat.TextString = n_ban
                        txt_cat.Height = t_h : txt_cat.Position = New Autodesk.AutoCAD.Geometry.Point3d(x_c_t, y_c_t, 0.0)
                        txt_cat.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
                        txt_cat.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextBase
                        txt_cat.AlignmentPoint = New Autodesk.AutoCAD.Geometry.Point3d(x_c_t, y_c_t, 0.0)
                        txt_cat.Layer = ScaffoldHelper.EnsureLayer("LA.TEXT", 256)
                        txt_cat.ColorIndex = 256
                        Dim style_id_cat = mdl_Chung.GetTextStyleId()
                        If style_id_cat <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then txt_cat.TextStyleId = style_id_cat
                        spCutOutail.AppendEntity(txt_cat) : trThang.AddNewlyCreatedDBObject(txt_cat, True)
                    Catch : End Try
                End If

                ' ==============================================================
                ' VE DUONG COT NEN VA COT TANG
                ' ==============================================================
                Dim line_u As New Autodesk.AutoCAD.DatabaseServices.Line(New Point3d(x_c_tr - 500, y_c_gh, 0.0), New Point3d(x_c_ph + 300, y_c_gh, 0.0))
                ' Two lines mark ground and y_c_gh + height_pn, from 500 left of the section to
                ' 300 right, on layer LA.MC in colour 2.
                Dim line_d As New Autodesk.AutoCAD.DatabaseServices.Line(New Point3d(x_c_tr - 500, y_c_gh + height_pn, 0.0), New Point3d(x_c_ph + 300, y_c_gh + height_pn, 0.0))
                Dim lay_nay As String = ScaffoldHelper.EnsureLayer("LA.MC", 2)
                line_u.ColorIndex = 2 : line_u.Layer = lay_nay
                line_d.ColorIndex = 2 : line_d.Layer = lay_nay
                spCutOutail.AppendEntity(line_u) : trThang.AddNewlyCreatedDBObject(line_u, True)
                spCutOutail.AppendEntity(line_d) : trThang.AddNewlyCreatedDBObject(line_d, True)

                ' Hatch be tong / cop pha
                For i_h As Integer = 0 To giao_ht_vachs.Count - 1
                    ' Each outline gets its own hatch, which is appended to the space and the
                    ' transaction before its pattern and loop are set. The loop refers to the
                    ' outline by ObjectId. Index 0, the concrete outline, gets AR-CONC at scale 10
                    ' in colour 8; all others get ANSI31 at scale 100 in colour 7.
                    Dim ht As New Autodesk.AutoCAD.DatabaseServices.Hatch()
                    spCutOutail.AppendEntity(ht)
                    trThang.AddNewlyCreatedDBObject(ht, True)
                    Try
                        ht.SetDatabaseDefaults()
                        ht.SetHatchPattern(Autodesk.AutoCAD.DatabaseServices.HatchPatternType.PreDefined, If((i_h = 0 OrElse (is_dam And i_h = 0)), "AR-CONC", "ANSI31"))
                        ht.PatternScale = If((i_h = 0 OrElse (is_dam And i_h = 0)), 10.0, 100.0)
                        ht.ColorIndex = If((i_h = 0 OrElse (is_dam And i_h = 0)), 8, 7)
                        Dim sci As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection()
                        sci.Add(giao_ht_vachs(i_h))
                        ht.AppendLoop(Autodesk.AutoCAD.DatabaseServices.HatchLoopTypes.Default, sci)
                        ht.EvaluateHatch(True)
                    Catch : End Try
                Next
                ' Committing makes every entity created in this transaction permanent in the
                ' current space.
                trThang.Commit()
            End Using

        Catch ex As Exception
            ' An exception from prompts, XData parsing, block loading or drawing ends up here, and
            ' only its message is printed.
            ed.WriteMessage($"{vbLf}[ERROR_DRAW_ELEV]: {ex.Message}")
        End Try

    End Sub

End Module
End Namespace
