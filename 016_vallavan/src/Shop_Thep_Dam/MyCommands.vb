' Defines the AutoCAD commands that open the beam and shop-drawing palettes and that draw, convert
' and cut reinforcement bars. The shared fields hold palette and WPF panel instances that the
' panel-opening commands create lazily. Later commands read layer names and settings from those
' panels, so several of them return without acting when `_ShopThepWPF` has not been created yet.
' Several drawing commands first call `Kiem_Tra_Ban_Quyen99` and show `Active_main` instead of
' running when it returns False. `CutPolyline_auto` splits over-length bars into top and bottom
' groups, cuts them at laps or couplers and writes every piece, note and dimension in one
' transaction. `CutPolyline` does the same one interactive cut at a time, looping over the
' remaining piece.
Imports vallavan.PR_Tool
Imports vallavan.sxBasic
Imports vallavan.WPF_Class
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices
Imports Cad = Autodesk.AutoCAD.ApplicationServices.Application
Imports Db = Autodesk.AutoCAD.DatabaseServices
Imports Edt = Autodesk.AutoCAD.EditorInput
Imports Geo = Autodesk.AutoCAD.Geometry
Imports Rtm = Autodesk.AutoCAD.Runtime
Imports StrComp = Microsoft.VisualBasic.CompareMethod
Imports StrConv = Microsoft.VisualBasic.VbStrConv
Imports vallavan.Shop_Thep_BatKy
Imports vallavan.Shop_Thep_Giang
Imports vallavan.Tao_Thep
Imports vallavan.Mat_Bang_Dam
Namespace Shop_Thep_Dam
''' <summary>
''' Holds only shared members, so each panel created here lives for the AutoCAD session and is
''' shared by every command in this class.
''' </summary>
Public Class MyCommands
    ''' <summary>
    ''' The palette set shown by the three beam commands; the index passed to Activate selects which
    ''' of its tabs is brought forward.
    ''' </summary>
    Public Shared _DamThuHoiPaletteSet As DamThuHoiPaletteSet
    ''' <summary>
    ''' Each beam panel is created before the palette set is made visible and only once; repeated
    ''' commands reuse the same instance because nothing here resets these fields to Nothing.
    ''' </summary>
    Public Shared _DamThuHoiWPF As DamThuHoiWPF
    Public Shared _DamMatCatWPF As DamMatCatWPF
    Public Shared _DamNhieuToaDoWPF As DamNhieuToaDoWPF
    Public Shared _DamCongWPF As DamCongWPF
    Public Shared _CotMatCatWPF As CotMatCatWPF
    Public Shared _ShopThepPaletteSet As ShopThepPaletteSet
    Public Shared _ThepDaiWPF As ThepDaiWPF
    ''' <summary>
    ''' Read for its layer text boxes by the analyser, bearing and automatic cutting commands, so
    ''' `ShopThep_VALLAVAN` must have run before them.
    ''' </summary>
    Public Shared _ShopThepWPF As ShopThepWPF
    Public Shared _KLDamWPF As KLDamWPF
    ''' <summary>
    ''' Read through null-conditional access in `CutPolyline_auto`, so a missing settings panel is
    ''' treated as the hatch option being unchecked.
    ''' </summary>
    Public Shared _ShopThepSettingsWPF As ShopThepSettingsWPF
    Public Shared _ShopThepSanWPF As ShopThepSanWPF

    Public Shared _ShopGiangWPF As ShopGiangWPF
    ''' <summary>
    ''' Passed to `AnalyzerBatKy.Execute` by `BOCTHEP_cmd`; it is created together with
    ''' `_ShopThepWPF`, which is what that command checks before running.
    ''' </summary>
    Public Shared _TkThepBatKyWPF As TkThepBatKyWPF

    <Rtm.CommandMethod("DTH_VALLAVAN")>
    Public Shared Sub DamThuHoi_VALLAVAN_cmd()
        ' Every panel is created before the palette set is shown, and each constructor runs at
        ' most once per session.
        If _DamThuHoiPaletteSet Is Nothing Then _DamThuHoiPaletteSet = New DamThuHoiPaletteSet
        If _DamThuHoiWPF Is Nothing Then _DamThuHoiWPF = New DamThuHoiWPF
        If _DamMatCatWPF Is Nothing Then _DamMatCatWPF = New DamMatCatWPF
        If _DamNhieuToaDoWPF Is Nothing Then _DamNhieuToaDoWPF = New DamNhieuToaDoWPF
        If _DamCongWPF Is Nothing Then _DamCongWPF = New DamCongWPF
        ' `_CotMatCatWPF` is created only by this command, not by the other two beam commands.
        If _CotMatCatWPF Is Nothing Then _CotMatCatWPF = New CotMatCatWPF

        ' The set is shown first and then its tab 0 is activated.
        _DamThuHoiPaletteSet.Visible = True
        ' nhấp tab đầu để user thấy ngay
        _DamThuHoiPaletteSet.Activate(0)

    End Sub
    <Rtm.CommandMethod("VCD_VALLAVAN")>
    Public Shared Sub VCD_VALLAVAN()
        ' Same lazy creation as `DTH_VALLAVAN`, without the column panel, before the palette is
        ' shown.
        If _DamThuHoiPaletteSet Is Nothing Then _DamThuHoiPaletteSet = New DamThuHoiPaletteSet
        If _DamThuHoiWPF Is Nothing Then _DamThuHoiWPF = New DamThuHoiWPF
        If _DamMatCatWPF Is Nothing Then _DamMatCatWPF = New DamMatCatWPF
        If _DamNhieuToaDoWPF Is Nothing Then _DamNhieuToaDoWPF = New DamNhieuToaDoWPF
        If _DamCongWPF Is Nothing Then _DamCongWPF = New DamCongWPF

        _DamThuHoiPaletteSet.Visible = True
        ' Opens the palette on tab index 1 instead of the first tab.
        _DamThuHoiPaletteSet.Activate(1)

    End Sub
    <Rtm.CommandMethod("VDC_VALLAVAN")>
    Public Shared Sub DamCong_VALLAVAN_cmd()
        ' Same lazy creation as the other beam commands; only the tab index differs.
        If _DamThuHoiPaletteSet Is Nothing Then _DamThuHoiPaletteSet = New DamThuHoiPaletteSet
        If _DamThuHoiWPF Is Nothing Then _DamThuHoiWPF = New DamThuHoiWPF
        If _DamMatCatWPF Is Nothing Then _DamMatCatWPF = New DamMatCatWPF
        If _DamNhieuToaDoWPF Is Nothing Then _DamNhieuToaDoWPF = New DamNhieuToaDoWPF
        If _DamCongWPF Is Nothing Then _DamCongWPF = New DamCongWPF

        _DamThuHoiPaletteSet.Visible = True
        ' Opens tab index 3; no command in this class activates tab 2.
        _DamThuHoiPaletteSet.Activate(3)

    End Sub
    <Rtm.CommandMethod("ShopThep_VALLAVAN")>
    Public Shared Sub ShopThep_VALLAVAN_cmd()
        ' All shop panels are created before the palette set, which is created last on the line
        ' below the panel block.
        If _KLDamWPF Is Nothing Then _KLDamWPF = New KLDamWPF
        If _ShopThepSanWPF Is Nothing Then _ShopThepSanWPF = New ShopThepSanWPF
        If _ThepDaiWPF Is Nothing Then _ThepDaiWPF = New ThepDaiWPF
        If _ShopThepSettingsWPF Is Nothing Then _ShopThepSettingsWPF = New ShopThepSettingsWPF
        If _ShopThepWPF Is Nothing Then _ShopThepWPF = New ShopThepWPF


        If _ShopGiangWPF Is Nothing Then _ShopGiangWPF = New ShopGiangWPF
        If _TkThepBatKyWPF Is Nothing Then _TkThepBatKyWPF = New TkThepBatKyWPF


        ' The palette set is built only after every shop panel exists, and is reused on later
        ' calls.
        If _ShopThepPaletteSet Is Nothing Then _ShopThepPaletteSet = New ShopThepPaletteSet()

        ' Repeated runs only make the existing set visible again.
        _ShopThepPaletteSet.Visible = True
    End Sub

    <Rtm.CommandMethod("AnalyzerLayer_VALLAVAN", Rtm.CommandFlags.UsePickSet Or Rtm.CommandFlags.Redraw)>
    Public Shared Sub AnalyzerLayer_VALLAVAN_cmd()
        'kiểm tra key
        Dim a As New Active_main
        ' When `Kiem_Tra_Ban_Quyen99` returns False, `Active_main` is shown as a modal dialog and
        ' the command ends without analysing anything.
        If a.Kiem_Tra_Ban_Quyen99() = False Then
            Acad.ShowModalDialog(a)
            Exit Sub
        End If

        ' This needs the panel created by ShopThep_VALLAVAN. Without it the command silently does
        ' nothing.
        If _ShopThepWPF Is Nothing Then Return
        ' Called only after the panel check, the same order used by `BOCTHEP_cmd` and
        ' `cmd_DrawBearing_VALLAVAN`.
        InitContents()


        ' The layer analysis receives the shop panel so it can use the layer names typed there.
        AnalyzerLayers.AnalyzerLayer(_ShopThepWPF)


    End Sub
    ''' <summary>
    ''' Draws a bar by hand: panel values are read into infor, the picked bar item supplies
    ''' diameter, mark and count, and then the user traces the polyline points.
    ''' </summary>
    <Rtm.CommandMethod("STVeThep_VALLAVAN", Rtm.CommandFlags.UsePickSet Or Rtm.CommandFlags.Redraw)> Public Shared Sub STVeThep_VALLAVAN_cmd()
        Dim infor = New Mat_Bang_Dam.SteelInfor()

        ' `ReadWpfFrom` is called here and again after the picked item's values are copied into
        ' infor.
        cmdAddSteelManual.ReadWpfFrom(infor)
        Dim item = cmdAddSteelManual.GetSteelItem(ED())
        ' When `GetSteelItem` returns Nothing the command ends before any drawing prompt.
        If sxBasic.VbLanguageExts.IsNN(item) Then
            infor.DK = item.DK.ToString()
            infor.SH = item.SH
            infor.SL1 = item.SL
            cmdAddSteelManual.ReadWpfFrom(infor)
        Else : Exit Sub
        End If
        Dim pls = Mat_Bang_Tuong.JigPolyline.GetPolylinePTS(ED(), False, False)
        ' A cancelled jig or fewer than two points ends the command, since a polyline needs at
        ' least two vertices.
        If pls Is Nothing OrElse pls.Count < 2 Then Return
        cmdAddSteelManual.DrawPline(infor, pls)
    End Sub
    ''' <summary>
    ''' Turns one picked Line or polyline into a bar carrying the chosen item's data through
    ''' `ConvertPline`.
    ''' </summary>
    <Rtm.CommandMethod("STCDThep_VALLAVAN", Rtm.CommandFlags.UsePickSet Or Rtm.CommandFlags.Redraw)> Public Shared Sub STCDThep_VALLAVAN_cmd()
        Dim infor = New Mat_Bang_Dam.SteelInfor()
        cmdAddSteelManual.ReadWpfFrom(infor)
        Dim ids = New List(Of Db.ObjectId)
        Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        ' The bar item is chosen before the entity prompt, so the prompt text can show its mark
        ' and diameter.
        Dim item = cmdAddSteelManual.GetSteelItem(ED())
        If sxBasic.VbLanguageExts.IsNN(item) Then
            infor.DK = item.DK.ToString()
            infor.SH = item.SH
            infor.SL1 = item.SL
            cmdAddSteelManual.ReadWpfFrom(infor)
        Else : Exit Sub
        End If
        If ids.Count = 0 Then
            Dim xacDinhToaDo = True
            If xacDinhToaDo Then
                ' With SH "A1" and DK "20" the prompt reads "(A1d20)".
                Dim pe = New Edt.PromptEntityOptions(vbCrLf & "Chọn đối tượng áp dụng (" & infor.SH & "d" & infor.DK & ")")
                pe.SetRejectMessage("Chỉ chọn Line/Pline")
                ' The True flag requests exact class matches, so only these three entity types
                ' pass the prompt's filter.
                pe.AddAllowedClass(GetType(Db.Line), True)
                pe.AddAllowedClass(GetType(Db.Polyline), True)
                pe.AddAllowedClass(GetType(Db.Polyline2d), True)

                Dim pr2 = ED().GetEntity(pe)
                ' Escape or any non-OK status ends the command without converting anything.
                If pr2.Status <> Edt.PromptStatus.OK Then Exit Sub
                ' The single picked id is wrapped in a list so `ConvertPline` receives the same
                ' shape as a multi-entity selection.
                ids = pr2.ObjectId.ConvertToList()
            Else
                ids = Mat_Bang_Dam.EDs.Select(ED(), 0, "*line,arc")
            End If

        End If
        ' Nothing is converted when no entity was obtained.
        If ids.Count = 0 Then Exit Sub
        cmdAddSteelManual.ConvertPline(infor, ids)

    End Sub
    ''' <summary>
    ''' Same prompt flow as `STCDThep_VALLAVAN`, but the chosen curve is handed to
    ''' `ConvertPline_TaoThep` instead.
    ''' </summary>
    <Rtm.CommandMethod("ChuyenPline_Thep_VALLAVAN", Rtm.CommandFlags.UsePickSet Or Rtm.CommandFlags.Redraw)> Public Shared Sub ChuyenPline_Thep_VALLAVAN_cmd()
        Dim infor = New Mat_Bang_Dam.SteelInfor()
        cmdAddSteelManual.ReadWpfFrom(infor)
        Dim ids = New List(Of Db.ObjectId)
        Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        ' The bar item is picked first; cancelling it ends the command before the entity prompt.
        Dim item = cmdAddSteelManual.GetSteelItem(ED())
        If sxBasic.VbLanguageExts.IsNN(item) Then
            infor.DK = item.DK.ToString()
            infor.SH = item.SH
            infor.SL1 = item.SL
            cmdAddSteelManual.ReadWpfFrom(infor)
        Else : Exit Sub
        End If
        If ids.Count = 0 Then
            Dim xacDinhToaDo = True
            If xacDinhToaDo Then
                ' The prompt shows the chosen mark and diameter, as in `STCDThep_VALLAVAN`.
                Dim pe = New Edt.PromptEntityOptions(vbCrLf & "Chọn đối tượng áp dụng (" & infor.SH & "d" & infor.DK & ")")
                pe.SetRejectMessage("Chỉ chọn Line/Pline")
                pe.AddAllowedClass(GetType(Db.Line), True)
                pe.AddAllowedClass(GetType(Db.Polyline), True)
                pe.AddAllowedClass(GetType(Db.Polyline2d), True)

                Dim pr2 = ED().GetEntity(pe)
                If pr2.Status <> Edt.PromptStatus.OK Then Exit Sub
                ids = pr2.ObjectId.ConvertToList()
            Else
                ids = Mat_Bang_Dam.EDs.Select(ED(), 0, "*line,arc")
            End If

        End If
        If ids.Count = 0 Then Exit Sub
        ' Receives the chosen bar data and the list holding the picked entity's id.
        cmdAddSteelManual.ConvertPline_TaoThep(infor, ids)

    End Sub
    <Rtm.CommandMethod("BOCTHEP_VALLAVAN", Rtm.CommandFlags.UsePickSet Or Rtm.CommandFlags.Redraw)>
    Public Shared Sub BOCTHEP_cmd()
        ' Prints the command banner to the command line before the key check.
        WriteLine("Chương trình Bóc tách cốt thép từ bản vẽ Bất kỳ - vallaVan", "")
        'kiểm tra key
        Dim a As New Active_main
        If a.Kiem_Tra_Ban_Quyen99() = False Then
            Acad.ShowModalDialog(a)
            Exit Sub
        End If
        ' Guards on `_ShopThepWPF` even though `_TkThepBatKyWPF` is the panel passed on;
        ' `ShopThep_VALLAVAN` creates both together.
        If _ShopThepWPF Is Nothing Then Return
        InitContents()
        ' `InitContents` runs first, as in the other analyser commands.
        AnalyzerBatKy.Execute(_TkThepBatKyWPF)
    End Sub
    <Rtm.CommandMethod("DrawBearing_VALLAVAN", Rtm.CommandFlags.UsePickSet Or Rtm.CommandFlags.Redraw)>
    Public Shared Sub cmd_DrawBearing_VALLAVAN()
        'kiểm tra key
        Dim a As New Active_main
        If a.Kiem_Tra_Ban_Quyen99() = False Then
            Acad.ShowModalDialog(a)
            Exit Sub
        End If
        ' Without the shop panel the bearing drawing has no layer settings to read, so the command
        ' returns silently.
        If _ShopThepWPF Is Nothing Then Return
        InitContents()

        ' The bearing routine receives the shop panel for its layer settings.
        DrawBearing(_ShopThepWPF)

    End Sub
    ''' <summary>
    ''' Lệnh gọi chạy thực tế
    ''' </summary>
    <Rtm.CommandMethod("CutSteelAuto_vallaVan")>
    Public Shared Sub cmdCutPolyline_auto()
        'kiểm tra key
        Dim a As New Active_main
        If a.Kiem_Tra_Ban_Quyen99() = False Then
            Acad.ShowModalDialog(a)
            Exit Sub
        End If
        ' Passing False means no support rectangles are requested, so the beam is built from the
        ' bar groups alone.
        CutPolyline_auto(False)
    End Sub

    ''' <summary>
    ''' Lệnh gọi chạy thực tế
    ''' </summary>
    ''' <param name="xacdinhgoi"></param>
    Public Shared Sub CutPolyline_auto(xacdinhgoi As Boolean)
        ' Setup comes before anything else: the dimension style for the current note text height
        ' is created, and styleName is built from the same height so `Search` can find that style
        ' when lap dimensions are drawn.
        Khoi_Tao_sxcad()
        Dim cao_chu_ghi_chu_thep_val = SteelItemExts.cao_chu_ghi_chu_thep()
        Khoi_Tao_Dim_Style_Htext(CInt(cao_chu_ghi_chu_thep_val))
        Dim styleName = SYS_DIMSTYLE_SXC & cao_chu_ghi_chu_thep_val


        If CutSteelJig.MaxSteel < 1 Then CutSteelJig.MaxSteel = 11.7
        ' Values up to 12 are taken as metres and turned into millimetres, so 11.7 becomes 11700.
        ' Values above 12 are kept as they are. A value below 1 first falls back to 11.7, so
        ' it also ends as 11700.
        If CutSteelJig.MaxSteel <= 12 Then CutSteelJig.MaxSteel = CutSteelJig.MaxSteel * 1000

        ' Uses the active document's database and editor for everything below.
        Dim doc = Acad.DocumentManager.MdiActiveDocument
        Dim acDb = doc.Database
        Dim acEd = doc.Editor

        ' True when the panel's layer-profile text contains "Auto". In that case, bar layers come
        ' from the first entry of each profile in `Defs.LayerProfiles`; otherwise they come from
        ' the comma list in the `LayerBT` box.
        Dim dontRunByLayerSelection = Mat_Bang_Dam.StringExtensions.Any(_ShopThepWPF.LayerProfile.Text, "Auto")

        '0. Đảm bảo Layer Định - Change to Black Color
        Dim ignoreLayerProfile = Not dontRunByLayerSelection
        InitContents()
        ' Runs outside the transaction below, so the layer is added even when the command later
        ' ends early.
        AddLayer(acDb, LA_DEF(), False, 8, "CONTINUOUS", False)

        Dim la_dams = If(Not ignoreLayerProfile, Defs.LayerProfiles.Values.Select(Function(x) x(0)).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList,
                         _ShopThepWPF.LayerBT.Text.ConvertToList)
        ' The second entry of each profile names a label layer, with empty entries skipped; these
        ' layers decide which curves count as bar labels.
        Dim la_sans = Defs.LayerProfiles.Values.Select(Function(x) x(1)).Where(Function(x) Not String.IsNullOrEmpty(x)).ToList
        '1. Chọn
        Dim ress = acEd.GetSelection(New Edt.SelectionFilter(
             New Db.TypedValue() {
             New Db.TypedValue(0, "LINE,LWPOLYLINE,ARC"),
             New Db.TypedValue(8, String.Join(",", {LA_TRUC(), _ShopThepWPF.LayerBT.Text, _ShopThepWPF.LayerSteel.Text, _ShopThepWPF.LayerText.Text, _ShopThepWPF.LayerGhiChu.Text}) & "," &
                String.Join(",", Defs.LayerBT()) & "," &
                String.Join(",", Defs.LayerST()) & "," &
                String.Join(",", Defs.LayerTxts()) & "," &
                String.Join(",", Defs.LayerBT()) & "," &
                String.Join(",", Defs.LayerGC()) & "," &
                String.Join(",", Defs.LayerSH()))}))
        ' The filter keeps only LINE, LWPOLYLINE and ARC entities on the axis, panel and profile
        ' layers, all joined into one comma list. Cancelling ends the command before any
        ' transaction opens.
        If ress.Status <> Edt.PromptStatus.OK Then Exit Sub

        ' Existing notes are collected up front so XoaGhiChu can find and remove the ones tied to
        ' erased labels. DXF −3/1001 keeps only entities that carry "MIVELIA.TTH.NOTE" xdata.
        Dim ress2 = Mat_Bang_Dam.EDs.SelectAll(Curs.Editor, {0, "Circle,TEXT,DIM*", 8, LA_DIM() & "," & LA_TEXT() & "," & LA_KHAC(), -3, 1001, "MIVELIA.TTH.NOTE"})
        ' All drawing happens in this one transaction; an Exit Sub inside the block disposes it
        ' uncommitted, so nothing from this run is written.
        Using tr = Curs.Start(Nothing)
            Dim btr As Db.BlockTableRecord = tr.GetObject(acDb.CurrentSpaceId, Db.OpenMode.ForWrite)
            Dim ents = New List(Of Db.Entity)
            Dim plineTrucs = New List(Of Db.Polyline)
            '2. Tạo Thep
            For Each id In ress.Value.GetObjectIds()
                ' The open-on-locked-layer flag allows entities on locked layers to be opened for
                ' write, and later erased.
                Dim ent = DirectCast(tr.GetObject(id, Db.OpenMode.ForWrite, False, True), Db.Entity)
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then Continue For
                Dim pl = TryCast(ent, Db.Polyline)
                ' Polylines on the axis layer with an area above 1 are collected as support
                ' outlines; everything else is kept as a candidate bar or label.
                If sxBasic.VbLanguageExts.IsNN(pl) AndAlso Mat_Bang_Dam.Maths.Eq(pl.Layer, LA_TRUC()) AndAlso pl.Area > 1 Then
                    plineTrucs.Add(pl)
                Else
                    ents.Add(ent)
                End If
            Next
            ' Support outlines are sorted left to right by centre X, so the gap calculation later
            ' can compare neighbours pairwise.
            plineTrucs = plineTrucs.OrderBy(Function(x) x.MiddleCenter.X).ToList
            Dim allCurves = ents.ToList(Of Db.Curve)(Nothing)
            ' Bar curves are those whose layer matches one of the bar layers chosen above.
            Dim steels = allCurves.Where(Function(cv) la_dams.Any(Function(x) Mat_Bang_Dam.Maths.Eq(x, cv.Layer))).ToList
            ' A label is a curve on a slab-profile layer that carries "MIVELIA.VHH.TTH" xdata.
            Dim leaders = allCurves.Where(Function(cv) la_sans.Any(Function(x) Mat_Bang_Dam.Maths.Eq(x, cv.Layer) AndAlso sxBasic.VbLanguageExts.IsNN(cv.GetXDataForApplication("MIVELIA.VHH.TTH")))).ToList
            '3. Lọc - xác định dầm bê tông 
            Dim dambeTong = leaders.FirstOrDefault

            ' With no label at all there is nothing to cut. Otherwise the first label supplies the
            ' properties copied onto every new piece and the point used to pick the nearest beam.
            If dambeTong Is Nothing Then Exit Sub

            ' segments collects labels already shorter than the stock length minus 10, passed to
            ' the cutting routines as existing pieces. With MaxSteel 11700 the limit is 11690.
            Dim segments = New List(Of SteelSegment)
            Dim plst = New List(Of PointProfile)
            For Each endLeader In leaders
                Dim sts = Mat_Bang_Dam.SteelInfor.ReadFrom(endLeader)
                ' Labels without a diameter are skipped for both the profile list and the segment
                ' list.
                If String.IsNullOrEmpty(sts.DK) Then Continue For
                ' The tolerance is half the diameter. DK "20" gives 10, so a label matches a bar
                ' whose distance from the label's midpoint is under 10; an unreadable DK gives 0,
                ' which matches nothing because the test is strict.
                plst.Add(New PointProfile With {.Position = Mat_Bang_Dam.Curves.MidPoint(endLeader),
                         .SteelInfor = sts,
                         .Tolerance = 0.5 * Mat_Bang_Dam.Maths.ToDouble(sts.DK, 0)
                         })
                If Mat_Bang_Dam.Curves.Length(endLeader) < CutSteelJig.MaxSteel - 10 Then
                    segments.Add(New SteelSegment With {.SteelItem = sts.ToSteelItem(), .Curve = endLeader, .ObjectId = endLeader.ObjectId})
                End If
            Next
            '4. Tách thanh thép
            Dim maxLoad = CutSteelJig.MaxGoi * 0.5

            ' The governing beam is taken either from the grouped bar curves or from the user's
            ' zone selection.
            Dim dambtchinh As DamBT = Nothing

            ' Bar curves closer than half of `MaxGoi` fall into the same group; only the first
            ' group is used to build the beam.
            Dim dam_groups = GroupObjects.GroupByDist(
                steels, maxLoad
                )
            ' When there are no bar curves, the beam comes from `GetMienChiuLucs` instead, and the
            ' zone whose centre is nearest the first label's centre is chosen.
            If dam_groups.Count > 0 Then
                Dim gois As List(Of Goi) = Nothing
                ' Supports are picked by hand only when xacdinhgoi is True. CutSteelAuto_vallaVan
                ' passes False, so gois stays Nothing there.
                If xacdinhgoi Then
                    ' Each rectangle the user draws becomes a support whose length is the
                    ' rectangle's width.
                    gois = New List(Of Goi)
                    Dim gr = Mat_Bang_Tuong.InsertColumns.GetRectangle(acEd, vbLf &
                        "Specify first corner", vbLf & "Second corner")
                    ' Picking continues until a rectangle 1 unit wide or less is returned.
                    While gr.Width > 1
                        gois.Add(New Goi With {.Extents = gr, .Length = gr.Width})
                        gr = Mat_Bang_Tuong.InsertColumns.GetRectangle(acEd, vbLf &
                            "Specify first corner", vbLf & "Second corner")
                    End While
                End If
                ' Built from the first bar group, the half-`MaxGoi` distance and the supports
                ' (Nothing when none were picked).
                dambtchinh = DamBT.Create(dam_groups(0), maxLoad, gois)
            Else
                Dim damBTs = MienChiuLucExts.GetMienChiuLucs(acEd, Nothing)
                ' With no zones selected there is no beam to cut against, and the transaction is
                ' disposed uncommitted.
                If damBTs.Count = 0 Then Exit Sub
                dambtchinh = If(sxBasic.VbLanguageExts.IsNN(damBTs) AndAlso damBTs.Count > 0,
                    damBTs.OrderBy(Function(x) Mat_Bang_Dam.Coords.Dist2d(Mat_Bang_Dam.GeometryExtensions.MiddleCenter(dambeTong), Mat_Bang_Dam.GeometryExtensions.MiddleCenter(x.Extents))).FirstOrDefault,
                    Nothing)
            End If
            ' Both branches above can leave the beam Nothing, which leads to the "no beam found"
            ' message.
            If sxBasic.VbLanguageExts.IsNN(dambtchinh) Then
                ' Labels are exploded to polylines and joined with a tolerance of 3, so chained
                ' label segments become one continuous run.
                Dim plines = leaders.ExplodeToPolylines
                ' join all
                Dim plineNens = plines.JoinAll(3)
                ' plineNhos holds only runs longer than `MaxSteel` + 0.1, and only these are cut.
                ' With `MaxSteel` 11700, a 12000 run is cut while an 11000 run is left whole.
                Dim plineNhos = plineNens.Where(Function(x) x.Length > CutSteelJig.MaxSteel + 0.1).ToList
                ' Runs that already fit a stock length only get their dimension from
                ' `DimThanhThep`.
                For Each pln In plineNens.Except(plineNhos)
                    CatThepSanMdl.DimThanhThep(pln, dambtchinh, tr, btr)
                Next
                'cắt thép trên
                If plineNhos.Count > 0 Then
                    ' `TachthepTren` takes the top bars out of the long runs, relative to the
                    ' beam.
                    Dim platCattrens = CatThanhthep.TachthepTren(plineNhos, dambtchinh).ToList
                    'chuan hoa ve cho chu ghi chu doc ve phia len
                    For Each plcat In platCattrens
                        ' After this every top piece runs left to right, with StartPoint.X no
                        ' greater than EndPoint.X.
                        If (plcat.StartPoint.X > plcat.EndPoint.X) Then plcat.ReverseCurve()
                    Next
                    ' Bars judged identical are grouped and cut as one set, sharing one zone list
                    ' and one pass of `CatthanhthepTren`.
                    Dim giongNhaus = CatThanhthep.GomthepGiongnhau(platCattrens)
                    For Each giongToans In giongNhaus
                        ' Original labels whose midpoint lies within 1 unit of any bar in the
                        ' group are erased with their notes, so the cut pieces replace them.
                        ' Erased labels are skipped, so a label matched by several groups is
                        ' erased once.
                        For Each en In leaders
                            If en.IsErased Then Continue For
                            If giongToans.Any(Function(x) AnalyzerSteels.MinDist(Mat_Bang_Dam.Curves.MidPoint(en), x, False) < 1) Then
                                en.Erase(True)
                                XoaGhiChu(en.ObjectId, tr, btr, ress2)
                            End If
                        Next
                        Dim steelItems = New List(Of SteelItem)
                        For Each splTren In giongToans
                            ' Each bar takes the first profile within tolerance. When none
                            ' matches, a placeholder with mark "???", diameter "1" and count "1"
                            ' keeps steelItems aligned index by index with giongToans.
                            Dim steel = plst.FirstOrDefault(Function(x) AnalyzerSteels.MinDist(x.Position, splTren, False) < x.Tolerance)
                            If steel Is Nothing Then
                                steel = New PointProfile With {
                                    .SteelInfor = New Mat_Bang_Dam.SteelInfor With {
                                        .SL1 = "1",
                                        .SH = "???",
                                        .DK = "1"
                                    }
                                }
                            End If
                            steelItems.Add(steel.SteelInfor.ToSteelItem())
                        Next
                        ' The beam's own top zones are the default; they are replaced only when
                        ' support outlines lie above the beam's centre.
                        Dim mienTrens = dambtchinh.CacMienlucTren
                        Dim plineTrens = plineTrucs.Where(Function(x) Mat_Bang_Dam.GeometryExtensions.MiddleCenter(x).Y > Mat_Bang_Dam.GeometryExtensions.MiddleCenter(dambtchinh.Extents).Y).ToList
                        ' `If` with a nullable returns False when the settings panel, its checkbox
                        ' or the IsChecked value is missing.
                        Dim hatchVungCatThep = If(_ShopThepSettingsWPF?.HatchVungCatThep?.IsChecked, False)
                        If plineTrens.Count > 0 Then
                            ' With hatching on, each support outline's X span becomes a
                            ' negative-moment zone.
                            If hatchVungCatThep Then
                                mienTrens = plineTrens.Select(Function(x) New Mienchiuluc With
                                                     {.Start = x.Bounds.Value.MinPoint.X,
                                                       .End = x.Bounds.Value.MaxPoint.X,
                                                       .IsMienAm = True
                                                       }).ToList().OrderBy(Function(x) x.Start).ToList()
                            Else
                                ' With hatching off, zones are the gaps: beam start to first
                                ' support, last support to beam end, and between neighbours, each
                                ' added only when wider than 10. A beam at 0–10000 with supports
                                ' at 2000–3000 and 6000–7000 gives 0–2000, 7000–10000 and
                                ' 3000–6000.
                                Dim sanGoi = GetExtents(plineTrens)
                                mienTrens = New List(Of Mienchiuluc)
                                If dambtchinh.Extents.MinPoint.X < sanGoi.MinPoint.X - 10 Then
                                    mienTrens.Add(New Mienchiuluc With
                                                    {
                                                    .Start = dambtchinh.Extents.MinPoint.X,
                                                    .End = sanGoi.MinPoint.X
                                                    })
                                End If
                                If dambtchinh.Extents.MaxPoint.X > sanGoi.MaxPoint.X + 10 Then
                                    mienTrens.Add(New Mienchiuluc With
                                                    {
                                                    .Start = sanGoi.MaxPoint.X,
                                                    .End = dambtchinh.Extents.MaxPoint.X
                                                    })
                                End If
                                If plineTrens.Count > 1 Then
                                    For i = 0 To plineTrens.Count - 2
                                        If plineTrens(i + 1).Bounds.Value.MinPoint.X >
                                            plineTrens(i).Bounds.Value.MaxPoint.X + 10 Then
                                            mienTrens.Add(New Mienchiuluc With {.Start = plineTrens(i).Bounds.Value.MaxPoint.X,
                                                      .End = plineTrens(i + 1).Bounds.Value.MinPoint.X})
                                        End If
                                    Next
                                End If
                                ' Gaps are added out of order (ends first, then middles), so they
                                ' are marked negative and re-sorted by Start; the example becomes
                                ' 0–2000, 3000–6000, 7000–10000.
                                mienTrens.ForEach(Sub(x) x.IsMienAm = True)
                                mienTrens = mienTrens.OrderBy(Function(x) x.Start).ToList()
                            End If
                        End If
                        'tách thanh thép
                        Dim catMotGois = CatThanhthep.CatthanhthepTren(giongToans, mienTrens,
                                                          steelItems, CInt(CutSteelJig.OverLapSteel),
                                                          segments)
                        ' The index of ps within catMotGois is used to index giongToans. This
                        ' requires `CatthanhthepTren` to return one piece list per input bar, in
                        ' the same order.
                        For Each ps In catMotGois
                            Dim sd = 0
                            Dim rs = plst.FirstOrDefault(Function(x) AnalyzerSteels.MinDist(x.Position, giongToans(catMotGois.IndexOf(ps)), False) < x.Tolerance)
                            Dim ft = If(rs Is Nothing OrElse rs.SteelInfor Is Nothing, "", rs.SteelInfor.SH)
                            ' The mark is advanced once before the first piece and again after
                            ' each piece, so pieces of one bar get consecutive marks.
                            Dim rsSH = ft.IncrementAlphaNumericString()
                            For Each puli In ps
                                ' Each piece copies its properties from the first label, then
                                ' moves to layer "LA.TC" before being added to the drawing.
                                puli.SetPropertiesFrom(dambeTong) ' Lấy theo Dầm bê tông
                                SetLayer(puli, "LA.TC")
                                puli.ToDatabase(tr, btr)

                                ' The mark is written back to the shared profile object, so a
                                ' later group matching the same profile continues numbering from
                                ' where this one stopped.
                                If sxBasic.VbLanguageExts.IsNN(rs) Then
                                    rs.SteelInfor.SH = rsSH
                                    AnalyzerLayers.FindMatchSteel(rs.SteelInfor, puli)
                                    rs.SteelInfor.SaveTo(puli)
                                    TaoGhiChu_Shop_Dam(rs.SteelInfor, puli, tr, btr, Nothing, True)

                                    rs.SteelInfor.DAI = Math.Round(puli.Length)
                                End If
                                ' A joint marker is drawn after every piece except the last, at
                                ' that piece's larger-X end.
                                If ps.IndexOf(puli) < ps.Count - 1 Then
                                    Dim preCenter = If(puli.StartPoint.X > puli.EndPoint.X, puli.StartPoint, puli.EndPoint)
                                    If CutSteelJig.OverLapSteel <= 0.001 Then
                                        CutSteelLienTucMdl.VeMoiNoiCoupler(preCenter, If(steelItems.Any, steelItems.FirstOrDefault.DK, 20), tr, btr)
                                    Else
                                        Dim rt = New Db.RotatedDimension(
                                        0R,
                                        Mat_Bang_Dam.Point3dExtensions.Move(preCenter, -(If(steelItems.Any, steelItems.FirstOrDefault.DK, 50)) * CutSteelJig.OverLapSteel, 0, 0),
                                        preCenter,
                                        Mat_Bang_Dam.Point3dExtensions.Move(preCenter, 0, 100, 0),
                                        "",
                                        Search(acDb, styleName, TBType.DimStyle))
                                        ' The text height is at least 1 and is divided by Dimscale
                                        ' when that is set, so the printed height matches. Height
                                        ' 2.5 with Dimscale 100 gives Dimtxt 0.025.
                                        Dim cao_chu_ghi_chu_thep = Math.Max(1, SteelItemExts.cao_chu_ghi_chu_thep())
                                        If cao_chu_ghi_chu_thep > 0.001 Then
                                            'chinh lai cho chu dim con ro net
                                            rt.Dimtxt = cao_chu_ghi_chu_thep
                                            If rt.Dimscale > 0.001 Then
                                                cao_chu_ghi_chu_thep = cao_chu_ghi_chu_thep / rt.Dimscale
                                                rt.Dimtxt = cao_chu_ghi_chu_thep
                                            End If
                                        End If
                                        SetLayer(rt, "LA.DIM")
                                        rt.ToDatabase(tr, btr)
                                    End If
                                End If
                                ' sd counts the pieces of this bar.
                                If sxBasic.VbLanguageExts.IsNN(dambtchinh) AndAlso (sd = 0 OrElse sd >= ps.Count - 1) Then
                                    CatThepSanMdl.DimThanhThep(puli, dambtchinh, tr, btr)
                                End If
                                sd += 1
                                ' Advances the mark for the next piece of the same bar.
                                rsSH = rsSH.IncrementAlphaNumericString
                            Next
                        Next
                    Next
                    ' cắt thép dưới
                    Dim platCattrens1 = CatThanhthep.TachthepDuoi(plineNhos, dambtchinh).ToList
                    'chuan hoa ve cho chu ghi chu doc ve phia len
                    For Each plcat In platCattrens1
                        ' Bottom pieces are normalised to run left to right, like the top pieces.
                        If (plcat.StartPoint.X > plcat.EndPoint.X) Then plcat.ReverseCurve()
                    Next
                    ' The bottom pass mirrors the top pass, using `TachthepDuoi`,
                    ' `CatthanhthepDuoi` and the support outlines below the beam's centre.
                    Dim giongNhaus1 = CatThanhthep.GomthepGiongnhau(platCattrens1)
                    For Each giongToans1 In giongNhaus1
                        For Each en In leaders
                            If en.IsErased Then Continue For
                            ' Bottom-bar labels are erased with their notes by the same 1-unit
                            ' midpoint rule as the top pass.
                            If giongToans1.Any(Function(x) AnalyzerSteels.MinDist(Mat_Bang_Dam.Curves.MidPoint(en), x, False) < 1) Then
                                en.Erase(True)
                                XoaGhiChu(en.ObjectId, tr, btr, ress2)
                            End If
                        Next
                        Dim steelItems = New List(Of SteelItem)
                        For Each splTren In giongToans1
                            ' Unmatched bottom bars get the same placeholder profile, so
                            ' steelItems stays aligned with giongToans1.
                            Dim steel = plst.FirstOrDefault(Function(x) AnalyzerSteels.MinDist(x.Position, splTren, False) < x.Tolerance)
                            If steel Is Nothing Then
                                steel = New PointProfile With {
                                    .SteelInfor = New Mat_Bang_Dam.SteelInfor With {
                                        .SL1 = "1",
                                        .SH = "???",
                                        .DK = "1"
                                    }
                                }
                            End If
                            steelItems.Add(steel.SteelInfor.ToSteelItem())
                        Next
                        Dim mienDuois = dambtchinh.CacMienlucDuoi
                        ' Only support outlines whose centre lies below the beam's centre shape
                        ' the bottom zones.
                        Dim plineNhoSds = plineTrucs.Where(Function(x) Mat_Bang_Dam.GeometryExtensions.MiddleCenter(x).Y < Mat_Bang_Dam.GeometryExtensions.MiddleCenter(dambtchinh.Extents).Y).ToList
                        Dim hatchVungCatThep = If(_ShopThepSettingsWPF?.HatchVungCatThep?.IsChecked, False)
                        If plineNhoSds.Count > 0 Then
                            If hatchVungCatThep Then
                                mienDuois = plineNhoSds.Select(Function(x) New Mienchiuluc With
                                                     {.Start = x.Bounds.Value.MinPoint.X,
                                                       .End = x.Bounds.Value.MaxPoint.X,
                                                       .IsMienAm = True
                                                       }).ToList().OrderBy(Function(x) x.Start).ToList()
                            Else
                                ' Gaps are built exactly as for the top bars, with the same
                                ' 10-unit threshold.
                                Dim sanGoi = GetExtents(plineNhoSds)
                                mienDuois = New List(Of Mienchiuluc)
                                If dambtchinh.Extents.MinPoint.X < sanGoi.MinPoint.X - 10 Then
                                    mienDuois.Add(New Mienchiuluc With
                                                    {
                                                    .Start = dambtchinh.Extents.MinPoint.X,
                                                    .End = sanGoi.MinPoint.X
                                                    })
                                End If
                                If dambtchinh.Extents.MaxPoint.X > sanGoi.MaxPoint.X + 10 Then
                                    mienDuois.Add(New Mienchiuluc With
                                                    {
                                                    .Start = sanGoi.MaxPoint.X,
                                                    .End = dambtchinh.Extents.MaxPoint.X
                                                    })
                                End If
                                If plineNhoSds.Count > 1 Then
                                    For i = 0 To plineNhoSds.Count - 2
                                        If plineNhoSds(i + 1).Bounds.Value.MinPoint.X >
                                            plineNhoSds(i).Bounds.Value.MaxPoint.X + 10 Then
                                            mienDuois.Add(New Mienchiuluc With {.Start = plineNhoSds(i).Bounds.Value.MaxPoint.X,
                                                      .End = plineNhoSds(i + 1).Bounds.Value.MinPoint.X})
                                        End If
                                    Next
                                End If
                                ' Bottom gap zones are also marked negative and ordered by Start.
                                mienDuois.ForEach(Sub(x) x.IsMienAm = True)
                                mienDuois = mienDuois.OrderBy(Function(x) x.Start).ToList()
                            End If
                        End If
                        'tách thanh thép
                        Dim catMotGois1 = CatThanhthep.CatthanhthepDuoi(giongToans1, mienDuois, steelItems, CInt(CutSteelJig.OverLapSteel), segments)
                        ' As in the top pass, each piece list's index selects the matching bar in
                        ' giongToans1.
                        For Each ps In catMotGois1
                            Dim sd = 0
                            Dim rs = plst.FirstOrDefault(Function(x) AnalyzerSteels.MinDist(x.Position, giongToans1(catMotGois1.IndexOf(ps)), False) < x.Tolerance)
                            Dim ft = If(rs Is Nothing OrElse rs.SteelInfor Is Nothing, "", rs.SteelInfor.SH)
                            Dim rsSH = ft.IncrementAlphaNumericString()
                            ' Pieces are visited left to right by midpoint; the last-piece test
                            ' below still uses each piece's position in ps.
                            For Each puli In ps.OrderBy(Function(x) Mat_Bang_Dam.Curves.MidPoint(x).X)
                                puli.SetPropertiesFrom(dambeTong) ' Lấy theo Dầm bê tông
                                SetLayer(puli, "LA.TC")
                                puli.ToDatabase(tr, btr)

                                If sxBasic.VbLanguageExts.IsNN(rs) Then
                                    rs.SteelInfor.SH = rsSH
                                    AnalyzerLayers.FindMatchSteel(rs.SteelInfor, puli)
                                    rs.SteelInfor.SaveTo(puli)
                                    TaoGhiChu_Shop_Dam(rs.SteelInfor, puli, tr, btr, Nothing, True)
                                    rs.SteelInfor.DAI = Math.Round(puli.Length)
                                End If
                                If ps.IndexOf(puli) < ps.Count - 1 Then
                                    Dim preCenter = If(puli.StartPoint.X > puli.EndPoint.X, puli.StartPoint, puli.EndPoint)
                                    If CutSteelJig.OverLapSteel <= 0.001 Then
                                        CutSteelLienTucMdl.VeMoiNoiCoupler(preCenter, If(steelItems.Any, steelItems.FirstOrDefault.DK, 20), tr, btr)
                                    Else
                                        ' Bottom lap dimensions keep the style's text height,
                                        ' without the Dimtxt adjustment used for top bars.
                                        Dim rt = New Db.RotatedDimension(
                                        0R,
                                        Mat_Bang_Dam.Point3dExtensions.Move(preCenter, -(If(steelItems.Any, steelItems.FirstOrDefault.DK, 50)) * CutSteelJig.OverLapSteel, 0, 0),
                                        preCenter,
                                        Mat_Bang_Dam.Point3dExtensions.Move(preCenter, 0, 100, 0),
                                        "",
                                        Search(acDb, styleName, TBType.DimStyle))
                                        SetLayer(rt, "LA.DIM")
                                        rt.ToDatabase(tr, btr)
                                    End If
                                End If
                                ' Dimensions only the first and last piece of each bottom bar.
                                If sxBasic.VbLanguageExts.IsNN(dambtchinh) AndAlso (sd = 0 OrElse sd >= ps.Count - 1) Then
                                    CatThepSanMdl.DimThanhThep(puli, dambtchinh, tr, btr)
                                End If
                                sd += 1
                                rsSH = rsSH.IncrementAlphaNumericString
                            Next
                        Next
                    Next
                Else
                    ' Reached when every joined run fits within `MaxSteel` + 0.1, so nothing
                    ' needed cutting.
                    MsgBox("vallaVan: Không tìm thấy thép cần cắt (Các thanh thép có chiều dài > " & CutSteelJig.MaxSteel & ").", MsgBoxStyle.Information, Defs.Caption)
                End If
            Else
                ' Reached when no beam could be built, either from bar groups or from selected
                ' zones.
                MsgBox("vallaVan: Không tìm thấy dầm. Vui lòng kiểm tra cài đặt Layer phù hợp với bản vẽ!", MsgBoxStyle.Information, Defs.Caption)
            End If
            ' The single commit writes every piece, note, dimension and erasure from this run
            ' together.
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the union of the bounds of every entity that has bounds; entities without bounds, or
    ''' whose bounds throw, are skipped, and an empty input returns the freshly constructed
    ''' Extents3d unchanged.
    ''' </summary>
    Public Shared Function GetExtents(dbs As IEnumerable(Of Db.Entity)) As Db.Extents3d
        Dim ext = New Db.Extents3d()
        Dim hasExt = False
        For Each dbObj As Db.DBObject In dbs
            Try
                Dim idr = TryCast(dbObj, Db.Entity)
                If idr IsNot Nothing AndAlso idr.Bounds.HasValue Then
                    If hasExt Then
                        ext.AddExtents(idr.Bounds.Value)
                    Else
                        ' The first valid bounds seed the result rather than being added to the
                        ' freshly constructed value.
                        ext = idr.Bounds.Value
                        hasExt = True
                    End If
                End If
            Catch

            End Try
        Next
        Return ext
    End Function

    ''' <summary>
    ''' Lệnh gọi chạy thực tế
    ''' </summary>
    <Rtm.CommandMethod("CutSteelManual_vallaVan")>
    Public Shared Sub CutPolyline()

        ' Interactive cutting. The user picks one curve, each pass cuts it with `CutSteelJig`, and
        ' the left and right pieces are written. The loop then continues on the right piece until
        ' the remainder is too short or the user cancels. Any AutoCAD runtime exception ends the
        ' command silently.
        Dim doc = Acad.DocumentManager.MdiActiveDocument
        Dim acDb = doc.Database
        Dim acEd = doc.Editor

        Try
            '0. Đảm bảo Layer Định - Change to Black Color
            AddLayer(acDb, LA_DEF(), False, 8, "CONTINUOUS", False)
            ' Beam zones are collected once, before the loop, and reused for every cut.
            Dim DamBTs = MienChiuLucExts.GetMienChiuLucs(acEd, Nothing)
            Dim isCalBocTach = True
            Dim isFirst = True
            Dim pt0 = Geo.Point3d.Origin
            Dim idLine = Db.ObjectId.Null
            Dim ten = ""
            While isCalBocTach
                ' kiểm tra xem hiện trường, chọn 1 đối tượng
                'Đầu tiên nếu chưa có PolyLine xác định  mới chọn
                If idLine = Db.ObjectId.Null Then
                    '1. Chọn
                    Dim pero As New Edt.PromptEntityOptions(vbLf & "Chọn một polyline để cắt:")
                    pero.SetRejectMessage(vbLf & "Chỉ có thể chọn polyline.")
                    ' Passing False accepts any Curve subclass, not only polylines.
                    pero.AddAllowedClass(GetType(Db.Curve), False)
                    Dim perr = acEd.GetEntity(pero)
                    If Not perr.Status = Edt.PromptStatus.OK Then Exit Sub
                    ' The picked point is converted from UCS to world coordinates. It is set only
                    ' on the first pass, so later passes orient pieces against the original pick.
                    Dim pickedPt = perr.PickedPoint.TransformBy(acEd.CurrentUserCoordinateSystem)
                    pt0 = pickedPt
                    idLine = perr.ObjectId
                End If

                Using tr = doc.TransactionManager.StartTransaction()
                    Dim btrSpace = TryCast(tr.GetObject(acDb.CurrentSpaceId, Db.OpenMode.ForWrite), Db.BlockTableRecord)
                    ' The curve is opened even on a locked layer, because it may be hidden and
                    ' erased below.
                    Dim line = TryCast(tr.GetObject(idLine, Db.OpenMode.ForWrite, False, True), Db.Curve)
                    '2. Cập nhật kết quả

                    Dim infor = Mat_Bang_Dam.SteelInfor.ReadFrom(line)
                    ' When the curve carries no bar data, the user picks an item to supply
                    ' diameter, mark and count.
                    If infor Is Nothing OrElse String.IsNullOrEmpty(infor.DK) Then
                        Dim item = cmdAddSteelManual.GetSteelItem(acEd)
                        If sxBasic.VbLanguageExts.IsNN(item) Then
                            infor.DK = item.DK.ToString()
                            infor.SH = item.SH
                            infor.SL1 = item.SL
                        End If
                    End If
                    If String.IsNullOrEmpty(ten) Then
                        ten = infor.SH
                    End If

                    ' Explode
                    Dim ents = New Db.DBObjectCollection()
                    ' đối tượng không được explode
                    If line.GetType().Name.Equals("Line") Then
                        ents.Add(line)
                    Else
                        line.Explode(ents)
                    End If
                    ' Join lại
                    Dim pl = Mat_Bang_Dam.Curves.TryCombine(ents.OfType(Of Db.Curve)().
                        Where(Function(x) Mat_Bang_Dam.Curves.Length(x) > 1).ToCollection(), False, 0.01).
                        OfType(Of Db.Polyline)().OrderBy(Function(x) -x.Length).FirstOrDefault
                    ' Fragments of length 1 or less are dropped and the longest combined polyline
                    ' is used. If none results, the loop ends without committing.
                    If pl Is Nothing Then
                        isCalBocTach = False
                        tr.TransactionManager.QueueForGraphicsFlush()
                        tr.Dispose()
                        Exit While
                    End If

                    pl.Visible = False
                    ' The polyline is reversed when needed so it starts at the end nearest the
                    ' picked point.
                    If pt0.DistanceTo(pl.EndPoint) < pt0.DistanceTo(pl.StartPoint) Then pl.ReverseCurve()
                    ' Both the original and the combined polyline are hidden while the jig shows
                    ' its preview.
                    line.Visible = False
                    pl.Visible = False
                    tr.TransactionManager.QueueForGraphicsFlush()
                    Dim DoanThi = infor.DK
                    ' The diameter text is converted with `CDbl` and given to the jig together
                    ' with the beam zones.
                    Dim cutJig = New CutSteelJig(pl, CDbl(DoanThi), DamBTs, infor)
                    Dim prSt = acEd.Drag(cutJig)
                    ' On cancel, disposing the transaction without a commit rolls back the
                    ' visibility changes, and the loop stops.
                    If Not prSt.Status = Edt.PromptStatus.OK Then
                        pl.Visible = True
                        tr.TransactionManager.QueueForGraphicsFlush()
                        isCalBocTach = False
                        tr.Dispose()
                    Else

                        line.Visible = True
                        pl.Visible = True


                        ' The original curve is erased only when it belongs to a database, and its
                        ' notes are removed by id.
                        If sxBasic.VbLanguageExts.IsNN(line.Database) Then line.Erase()
                        XoaGhiChu(idLine, tr, btrSpace, Nothing)
                        ' get pl1, pl2
                        ' chú giải cho theo pl có trung điểm X nhỏ nhất
                        Dim pl1 = If(Mat_Bang_Dam.Curves.MidPoint(cutJig.Pline1).X < Mat_Bang_Dam.Curves.MidPoint(cutJig.Pline2).X, cutJig.Pline1, cutJig.Pline2)
                        Dim pl2 = If(pl1 = cutJig.Pline1, cutJig.Pline2, cutJig.Pline1)
                        ' In the continuation test below, DK 20 with `OverLapSteel` 40 means
                        ' cutting continues only when the right piece is longer than 801.
                        pl1.Visible = True
                        pl2.Visible = True
                        '3. Draw nếu dư >Khổ thép thì mới gọi tiếp hàm đệ quy
                        ' Nếu dư >Khổ thép thì mới gọi tiếp hàm đệ quy
                        isCalBocTach = pl2.Length > CutSteelJig.OverLapSteel * CDbl(infor.DK) + 1

                        ' Ghi chú

                        Dim tentemp = infor.SH
                        ' On the first cut, a mark ending in a digit is advanced before use. Later
                        ' cuts start from the mark already advanced for the previous right piece.
                        Dim tenshow = tentemp
                        If isFirst Then
                            If Not String.IsNullOrEmpty(tentemp) Then
                                tenshow = If(Char.IsNumber(tentemp.Last), tentemp.IncrementAlphaNumericString, tentemp)
                            End If
                            isFirst = False
                        End If
                        infor.SH = tenshow
                        ' The left piece gets the current mark, is saved with the bar data, added
                        ' to the drawing and annotated.
                        AnalyzerLayers.FindMatchSteel(infor, pl1)
                        infor.SaveTo(pl1)
                        pl1.ColorIndex = 256
                        ' màu ByLayer
                        btrSpace.AppendEntity(pl1)
                        tr.AddNewlyCreatedDBObject(pl1, True)
                        TaoGhiChu_Shop_Dam(infor, pl1, tr, btrSpace, Nothing, True)
                        ' The right piece gets the next mark.
                        infor.SH = tenshow.IncrementAlphaNumericString
                        AnalyzerLayers.FindMatchSteel(infor, pl2)
                        infor.SaveTo(pl2)
                        pl2.ColorIndex = 256
                        ' idLine now points at the right piece, so the next pass cuts it without
                        ' prompting for a new entity.
                        idLine = btrSpace.AppendEntity(pl2)
                        tr.AddNewlyCreatedDBObject(pl2, True)
                        TaoGhiChu_Shop_Dam(infor, pl2, tr, btrSpace, Nothing, True)
                        ' The jig's preview is cleared before commit, so only the written pieces
                        ' stay on screen.
                        cutJig.ClearTransientGraphics()
                        tr.TransactionManager.QueueForGraphicsFlush()
                        tr.Commit()
                    End If
                End Using ' ket thuc ham doan
            End While
        Catch ex As Rtm.Exception
        End Try
    End Sub
    'Tao tu dong
    <Rtm.CommandMethod("BeThep_vallaVan", Rtm.CommandFlags.UsePickSet Or Rtm.CommandFlags.Redraw)>
    Public Shared Sub be_thep_Thxx_Thanh_Th100()
        'kiểm tra key
        Dim a As New Active_main
        If a.Kiem_Tra_Ban_Quyen99() = False Then
            Acad.ShowModalDialog(a)
            Exit Sub
        End If
        ' `BeThepMdl.CutPolyline_auto` runs only after the same key check used by the other
        ' cutting commands.
        BeThepMdl.CutPolyline_auto()
    End Sub

    <Rtm.CommandMethod("CutFSteelAuto_vallaVan", Rtm.CommandFlags.UsePickSet Or Rtm.CommandFlags.Redraw)>
    Public Shared Sub CutFSteelAuto_vallaVan()
        'kiểm tra key
        Dim a As New Active_main
        If a.Kiem_Tra_Ban_Quyen99() = False Then
            Acad.ShowModalDialog(a)
            Exit Sub
        End If
        ' Passes False to the slab cutting routine, as `CutSteelAuto_vallaVan` does for beams.
        CatThepSanMdl.CutPolyline_auto(False)
    End Sub
    <Rtm.CommandMethod("DatLaiSoHieuThep_vallaVan", Rtm.CommandFlags.UsePickSet Or Rtm.CommandFlags.Redraw)>
    Public Shared Sub DatLaiSoHieuThep_vallaVan()
        ' Initialises, prints a banner and runs `A1B2C3`, then builds the bar schedule with
        ' `Xuat_Thong_ke_thep_da_gan` and draws it as a table.
        Khoi_Tao_sxcad()
        WriteLine("vallaVan | Thống kê thép", "")
        ' kiểm tra key
        A1B2C3()
        Dim cks = DatLaiSoHIeuThepMdl.Xuat_Thong_ke_thep_da_gan()
        cks.DrawTable()
    End Sub

End Class
End Namespace
