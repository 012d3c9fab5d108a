Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan

' The footings of the vallavan plug-in, the jobs run from their windows: each window is shown by its
' command and filled and clicked as a user does, the prompts answered from Host's answer list.
<Collection("vallavan")>
Public Class FootingWindowsTests
    Inherits DrawingTests

    Private Shared Sub Fill(f As Windows.Forms.Form, ParamArray pairs As String())
        For i = 0 To pairs.Length - 1 Step 2
            Ctl(f, pairs(i)).Text = pairs(i + 1)
        Next
    End Sub

    Friend Shared Function Box(e As Entity) As String
        Dim x = e.GeometricExtents
        Return String.Format("{0},{1}-{2},{3}", x.MinPoint.X, x.MinPoint.Y, x.MaxPoint.X, x.MaxPoint.Y)
    End Function

    Private Shared Sub FillFooting(f As Windows.Forms.Form, cx As String)
        Fill(f, "txtName_md", "MD7", "txt_Xmong", "2000", "txt_Ymong", "1800", "txt_Xcot", "400", "txt_Ycot", "300",
             "txt_SL_Thep_Cx", cx, "txt_SL_Thep_Cy", "2")
        CType(Ctl(f, "rdo_Dung_Tam"), Windows.Forms.RadioButton).Checked = True
    End Sub

    ' VMD_SXCAD: the isolated footing window draws the footing's plan (its outline on layer LA.BT,
    ' tagged with its data) and its column at the picked point.
    <Fact>
    Public Sub VMD_draws_the_footing_outline_at_the_picked_point()
        Ui.OnShown(Of MongDonNew)(
            Sub(f)
                FillFooting(f, "4")
                Host.AddAnswers({"10000,5000"})
                CType(Ctl(f, "btn_vemong"), Windows.Forms.Button).PerformClick()
            End Sub)
        Call New MongDonNew().Ve_Mong_Don()

        Dim outline = Ents(Of Polyline)().Single(Function(p) p.Layer = LA_BT() AndAlso p.GetXDataForApplication("MIVELIA.HK3.TTH") IsNot Nothing)
        Dim ext = outline.GeometricExtents
        Assert.Equal(New Autodesk.AutoCAD.Geometry.Point3d(9000, 4100, 0), ext.MinPoint)
        Assert.Equal(New Autodesk.AutoCAD.Geometry.Point3d(11000, 5900, 0), ext.MaxPoint)
        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString = "MD7")
    End Sub

    ' The column's bars along a side come in pairs: an odd count (5; the box itself turns 2 or 3
    ' into 4) is refused with a message and nothing is drawn.
    <Fact>
    Public Sub VMD_refuses_an_odd_column_bar_count()
        Dim said As New List(Of String)
        Dim window As MongDonNew = Nothing
        Ui.OnShown(Of MongDonNew)(
            Sub(f)
                window = f
                FillFooting(f, "5")
                Ui.Answer("OK", said)
                CType(Ctl(f, "btn_vemong"), Windows.Forms.Button).PerformClick()
                f.Close()
            End Sub)
        Call New MongDonNew().Ve_Mong_Don()
        ' Disposed here with the message box it owns: left to the finalizer, Mono lays the owner out
        ' again after its images are gone, and fails.
        window.Dispose()

        Assert.Equal({"Số lượng thép Cx phải là số chẵn !"}, said)
        Assert.Empty(Ents(Of Entity)())
    End Sub
    ' Editing the kept footing MD2 under the name of the kept MD1 is refused with a message: both keep
    ' their names.
    <Fact>
    Public Sub VMD_edit_refuses_the_name_of_another_kept_footing()
        Dim said As New List(Of String)
        Dim names As String() = Nothing
        Ui.OnShown(Of MongDonNew)(
            Sub(f)
                Dim list = CType(Ctl(f, "lib_list"), Windows.Forms.ListBox)
                For Each name In {"MD1", "MD2"}
                    FillFooting(f, "4")
                    Fill(f, "txtName_md", name)
                    CType(Ctl(f, "btn_add_file"), Windows.Forms.Button).PerformClick()
                Next
                list.SelectedIndex = 1
                Fill(f, "txtName_md", "MD1")
                Ui.Answer("OK", said)
                CType(Ctl(f, "btn_edit_file"), Windows.Forms.Button).PerformClick()
                names = list.Items.Cast(Of String)().ToArray()
                f.Close()
            End Sub)
        Call New MongDonNew().Ve_Mong_Don()

        Assert.Equal({"MD1", "MD2"}, names)
        Assert.Equal({"Tên móng đã tồn tại."}, said)
    End Sub
    ' Adding a footing with its neck height box left empty is refused with a message: nothing is kept.
    <Fact>
    Public Sub VMD_add_refuses_an_empty_size_with_a_message()
        Dim said As New List(Of String)
        Dim names As String() = Nothing
        Dim failure As Exception = Nothing
        Ui.OnShown(Of MongDonNew)(
            Sub(f)
                FillFooting(f, "4")
                Fill(f, "txt_Hcom", "")
                Ui.Answer("OK", said)
                Try
                    CType(Ctl(f, "btn_add_file"), Windows.Forms.Button).PerformClick()
                Catch ex As Exception
                    failure = ex
                End Try
                names = CType(Ctl(f, "lib_list"), Windows.Forms.ListBox).Items.Cast(Of String)().ToArray()
                f.Close()
            End Sub)
        Call New MongDonNew().Ve_Mong_Don()

        Assert.Null(failure)
        Assert.Empty(names)
        Assert.Equal({"Giá trị nhập vào không hợp lệ!"}, said)
    End Sub

    ' "Open File AI" of the footing window, on a file whose first line is blank: the blank line is passed
    ' over, and the 2000 x 1200 footing of the next line gets its section B-B (2 x 2000 right of the
    ' picked point) across its 1200 width.
    <Fact>
    Public Sub VMD_open_file_draws_section_B_B_across_the_footing_width()
        Dim file = Path.Combine(Ui.TempFolder(), "mong.txt")
        IO.File.WriteAllLines(file, {"", "MD9$1$1$2000$1200$400$400$300$300$1250$250$300$1000$600$800$400$50$600$0$50$300$100$0$0$50$0$0$0$25$0$5000$50$30$200$0$4$0$18$6$150$10$10$150$150"})
        Dim failure As Exception = Nothing
        Ui.OnShown(Of MongDonNew)(
            Sub(f)
                Ui.ChooseFile(file)
                Host.AddAnswers({"0,0", "0,-10000"})
                Try
                    CType(Ctl(f, "ToolStrip1"), Windows.Forms.ToolStrip).Items("TS_OpenAI").PerformClick()
                Catch ex As Exception
                    failure = ex
                End Try
                If f.Visible Then f.Close()
            End Sub)
        Call New MongDonNew().Ve_Mong_Don()

        Assert.Null(failure)
        Assert.Contains(Ents(Of Polyline)().Where(Function(p) p.Layer = LA_BT()), Function(p) p.GeometricExtents.MinPoint.X = 4000 AndAlso p.GeometricExtents.MaxPoint.X = 5200)
    End Sub

    ' An edge footing (offset in X and Y) stands on the picked point by its corner, its column in that
    ' corner, and its lean concrete keeps its 100 margin only on the two other sides.
    <Fact>
    Public Sub VMD_edge_footing_stands_by_its_corner_on_the_picked_point()
        Ui.OnShown(Of MongDonNew)(
            Sub(f)
                FillFooting(f, "4")
                Fill(f, "txt_btl", "100")
                CType(Ctl(f, "rdo_Lech_X_Y"), Windows.Forms.RadioButton).Checked = True
                Host.AddAnswers({"0,0"})
                CType(Ctl(f, "btn_vemong"), Windows.Forms.Button).PerformClick()
            End Sub)
        Call New MongDonNew().Ve_Mong_Don()

        Dim boxes = Ents(Of Polyline)().Select(Function(p) p.Layer & " " & Box(p)).ToList()
        Assert.Contains(LA_BT() & " 0,0-2000,1800", boxes)
        Assert.Contains(LA_BT() & " 0,0-300,300", boxes)
        Assert.Contains(LA_KHAC() & " 0,0-2100,1900", boxes)
    End Sub

    ' The bored pile window's 2 piles of 1000, from 0.9 (ground) to -30 (or the toe given), drawn at 0,0 as its draw
    ' button does once the licence check passes (Ve_coc_kn, called on the shown window).
    Private Shared Sub DrawPiles(f As main_coc_khoan_nhoi, Optional toe As String = "-30000")
        Fill(f, "txt_ten", "CKN1", "txt_sl", "2", "txt_dk_coc", "1000", "txt_ctn", "900", "txt_cdd", "-2000", "txt_cdc", toe,
             "txt_ngam_coc_dai", "700", "txt_noi_thep_coc", "1000", "txt_bv", "75", "txt_a_con_ke", "2000", "txt_dk_dai_xoan", "10",
             "txt_a_dai_xoan", "200", "txt_a_xoan_noi", "100", "txt_dk_dai_tron", "16", "txt_a_dai_tron", "2000", "txt_sl_thep_11", "20",
             "txt_sl_thep_22", "10", "txt_sl_thep_33", "10", "txt_dk_thep_11", "25", "txt_dk_thep_22", "20", "txt_dk_thep_33", "16",
             "txt_D_sieu_am", "60", "txt_day_sieu_am", "3", "txt_D_lay_loi", "114", "txt_day_lay_loi", "5")
        Host.AddAnswers({"0,0", "esc"})
        f.Ve_coc_kn()
    End Sub

    ' CKN_SXCAD: the bored pile window draws the pile's elevation, its sections and the cage's bars.
    <Fact>
    Public Sub CKN_draws_the_bored_pile_with_its_levels_and_bars()
        Ui.OnShown(Of main_coc_khoan_nhoi)(
            Sub(f)
                DrawPiles(f)
                f.Close()
            End Sub)
        Call New main_coc_khoan_nhoi().Ve_CKN()

        ' The 1000 pile in its sections, the cap bottom and toe levels in metres, the three bar groups.
        Assert.Equal(4, Ents(Of Circle)().Where(Function(c) c.Layer = LA_BT() AndAlso c.Radius = 500).Count())
        Dim texts = Ents(Of DBText)().Select(Function(t) t.TextString).ToList()
        Assert.Contains("-2", texts)
        Assert.Equal("COS CHÂN CỌC", texts(texts.IndexOf("-30") + 1))
        Assert.Contains("20%%c25", texts)
        Assert.Contains("10%%c20", texts)
        Assert.Contains("10%%c16", texts)
    End Sub

    ' A pile short enough for one cage segment (head -2, toe -10): bar 3, which runs only where a
    ' second segment is lapped on, takes no length, so the marker keeps the cage's steel of bars 1, 2,
    ' 4 and 5, 1168.04 kg, with nothing taken off for bar 3.
    <Fact>
    Public Sub CKN_short_pile_bills_no_length_for_bar_3()
        Ui.OnShown(Of main_coc_khoan_nhoi)(
            Sub(f)
                DrawPiles(f, "-10000")
                f.Close()
            End Sub)
        Call New main_coc_khoan_nhoi().Ve_CKN()

        Dim marker = Ents(Of Polyline)().Single(Function(p) p.GetXDataForApplication(APP_XDATA_KL_CKN_VALLAVAN) IsNot Nothing)
        Assert.Equal(1168.04D, CDec(marker.GetXDataForApplication(APP_XDATA_KL_CKN_VALLAVAN).AsArray()(11).Value))
    End Sub

    ' The window hides for each pick of the drawing's place; when a pick is cancelled it comes back and
    ' stays open for the user to go on, also once the command's dialog has ended.
    <Fact>
    Public Sub CKN_window_comes_back_after_a_cancelled_pick()
        Dim shown As main_coc_khoan_nhoi = Nothing
        Ui.OnShown(Of main_coc_khoan_nhoi)(
            Sub(f)
                shown = f
                DrawPiles(f)
                Host.AddAnswers({"esc"})
                f.Ve_coc_kn()
            End Sub)
        Call New main_coc_khoan_nhoi().Ve_CKN()

        Assert.False(shown.IsDisposed)
        Assert.True(shown.Visible)
        shown.Close()
    End Sub

    ' Its quantity button bills the drawn piles in the window's grid, two markers of one type (2 piles
    ' each): the boring 4 x 30.9 m, the concrete 4 x 30.9 x 3.14 x 0.5 x 0.5 m3 and the steel of both
    ' markers (a marker's cage is 2200.84 kg), each with its formula below it.
    <Fact>
    Public Sub CKN_quantity_button_bills_the_drawn_piles()
        Dim rows As New List(Of String())
        Ui.OnShown(Of main_coc_khoan_nhoi)(
            Sub(f)
                DrawPiles(f)
                DrawPiles(f)
                Host.AddAnswers({"all"})
                Ui.Click(f.Button2)
                rows = f.Data123.Rows.Cast(Of Windows.Forms.DataGridViewRow)().Select(Function(r) r.Cells.Cast(Of Windows.Forms.DataGridViewCell)().Select(Function(c) CStr(c.Value)).ToArray()).ToList()
                f.Close()
            End Sub)
        Call New main_coc_khoan_nhoi().Ve_CKN()

        Assert.Equal("123.60", rows(1)(3))
        Assert.Equal("4*30.9*3.14*0.5*0.5 = 97.03", rows(6)(1))
        Assert.Equal("97.03", rows(5)(3))
        Assert.Equal("2*2200.84/1000 = 4.40", rows(10)(1))
        Assert.Equal("4.40", rows(9)(3))
    End Sub
    ' MOD_SXCAD: the double footing window draws the footing's plan (outline and its two columns,
    ' placed by the X and Y spans) at the picked point, and its section A-A, once the licence check
    ' passes (its button runs VE_MONGDOI then).
    <Fact>
    Public Sub MOD_draws_the_double_footing_from_its_spans()
        Ui.OnShown(Of Main_mong_doi)(
            Sub(f)
                Fill(f, "txt_X1", "500", "txt_X2", "400", "txt_X3", "1000", "txt_X4", "400", "txt_X5", "500",
                     "txt_Y1", "700", "txt_Y2", "400", "txt_Y3", "700")
                Host.AddAnswers({"1000,2000"})
                f.VE_MONGDOI()
                f.Close()
            End Sub)
        Call New Main_mong_doi().Ve_mong_doi()

        Dim plan = Ents(Of Polyline)().Where(Function(p) p.Layer = LA_BT()).Select(Function(p) Box(p)).ToList()
        Assert.Contains("1000,2000-3800,3800", plan)
        Assert.Contains("1500,2700-1900,3100", plan)
        Assert.Contains("2900,2700-3300,3100", plan)
        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString = "%%UMẶT CẮT A-A")
    End Sub

    ' The double footing's section A-A shows its bottom bars (mark 2, here at 150 along the 2800 footing)
    ' as dots in one row, as many as its bar schedule counts: 2800 / 150 + 1, rounded, 20.
    <Fact>
    Public Sub MOD_section_shows_as_many_bottom_bars_as_the_schedule_counts()
        Ui.OnShown(Of Main_mong_doi)(
            Sub(f)
                Fill(f, "txt_X1", "500", "txt_X2", "400", "txt_X3", "1000", "txt_X4", "400", "txt_X5", "500",
                     "txt_Y1", "700", "txt_Y2", "400", "txt_Y3", "700", "txt_a_Y2", "150")
                Host.AddAnswers({"1000,2000"})
                f.VE_MONGDOI()
                f.Close()
            End Sub)
        Call New Main_mong_doi().Ve_mong_doi()

        Dim rows = Ents(Of Hatch)().Where(Function(h) h.Layer = LA_TC()).GroupBy(Function(h) Math.Round(h.GeometricExtents.MinPoint.Y, 3)).Select(Function(g) g.Count()).ToList()
        Assert.Equal(20, rows.Max())
    End Sub

    ' A double footing flush with its left column (X1 = 0): only on that side does the ring round the
    ' columns meet the column face; on the three other sides it stays 50 outside them.
    <Fact>
    Public Sub MOD_ring_round_the_columns_keeps_its_margin_where_the_footing_overhangs()
        Ui.OnShown(Of Main_mong_doi)(
            Sub(f)
                Fill(f, "txt_X1", "0", "txt_X2", "400", "txt_X3", "1000", "txt_X4", "400", "txt_X5", "500",
                     "txt_Y1", "700", "txt_Y2", "400", "txt_Y3", "700")
                Host.AddAnswers({"1000,2000"})
                f.VE_MONGDOI()
                f.Close()
            End Sub)
        Call New Main_mong_doi().Ve_mong_doi()

        Dim khac = Ents(Of Polyline)().Where(Function(p) p.Layer = LA_KHAC()).Select(Function(p) Box(p)).ToList()
        Assert.Contains("1000,2650-2850,3150", khac)
    End Sub

    ' Editing the kept double footing MOD2 under the name of the kept MOD1 is refused with a message:
    ' both keep their names.
    <Fact>
    Public Sub MOD_edit_refuses_the_name_of_another_kept_footing()
        Dim said As New List(Of String)
        Dim names As String() = Nothing
        Ui.OnShown(Of Main_mong_doi)(
            Sub(f)
                Dim list = CType(Ctl(f, "lib_list"), Windows.Forms.ListBox)
                Ui.Answer("Yes")
                CType(Ctl(f, "bt_delete_All_file"), Windows.Forms.Button).PerformClick()
                For Each name In {"MOD1", "MOD2"}
                    Fill(f, "txtName_md", name)
                    CType(Ctl(f, "btn_Them"), Windows.Forms.Button).PerformClick()
                Next
                list.SelectedIndex = 1
                Fill(f, "txtName_md", "MOD1")
                Ui.Answer("OK", said)
                CType(Ctl(f, "btn_edit_file"), Windows.Forms.Button).PerformClick()
                names = list.Items.Cast(Of String)().ToArray()
                f.Close()
            End Sub)
        Call New Main_mong_doi().Ve_mong_doi()

        Assert.Equal({"MOD1", "MOD2"}, names)
        Assert.Equal({"Tên móng đã tồn tại."}, said)
    End Sub

    ' VMC_SXCAD: the pile cap window (frmMainPFD, with its default cap: the temporary project file
    ' of an earlier run removed) draws the cap's plan, its column and its piles at the picked point.
    <Fact>
    Public Sub VMC_draws_the_pile_cap_plan_at_the_picked_point()
        File.Delete(Path.Combine(Path.GetDirectoryName(GetType(frmMainPFD).Assembly.Location), "Data", "pfd.arx"))
        Ui.OnShown(Of frmMainPFD)(
            Sub(f)
                Host.AddAnswers({"5000,5000"})
                CType(Ctl(f, "btn_vemong"), Windows.Forms.Button).PerformClick()
                f.Close()
            End Sub)
        Call New myCommand2().Ve_Mong_Coc()

        Dim plan = Ents(Of Polyline)().Where(Function(p) p.Layer = LA_BT()).Select(Function(p) Box(p)).ToList()
        Assert.Equal({"4400,4400-5600,5600", "4890,4890-5110,5110"}, plan.OrderBy(Function(b) b))
        Assert.Equal(4, Ents(Of BlockReference)().Count())
        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString = "ĐC-1")
    End Sub

    ' The pile cap window's section export in linear mode (HelpPFD.Draw_Main, as its export button calls
    ' it past the licence check), for a cap with top bars and a column lapped at two levels: the top
    ' bars' legs, the column starters' counts and the column tie are drawn as the bar schedule has them.
    <Fact>
    Public Sub PFD_linear_export_draws_the_bars_as_scheduled()
        File.Delete(Path.Combine(Path.GetDirectoryName(GetType(frmMainPFD).Assembly.Location), "Data", "pfd.arx"))
        Ui.OnShown(Of frmMainPFD)(
            Sub(f)
                molSYS_VAR2.Data_Rebar_Table.Rows(0)("is_have_top_bar") = True
                molSYS_VAR2.Data_Column_Table.Rows(0)("is_single") = 0
                molSYS_VAR2.TuyenTinh = True
                HelpPFD.Draw_Main(0, 0)
                f.Close()
            End Sub)
        Call New myCommand2().Ve_Mong_Coc()

        Dim bars = Ents(Of Polyline)().Select(Function(p) New With {.P = p, .S = Tao_Thep.SteelInfor.ReadFrom(p)}).Where(Function(b) b.S IsNot Nothing).ToList()
        Dim col = molSYS_VAR2.Data_Column_Table.Rows(0)
        Dim h = CDbl(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("h"))
        Dim shxt = molSYS_VAR2.Data_Rebar_Table.Rows(0)("shxt").ToString()
        Dim marked = Function(block As String, sh As Object) bars.Where(Function(b) b.S.Block = block AndAlso b.S.SH = sh.ToString()).ToList()
        ' Top bar legs: h - 100 less a cover at each end, as scheduled.
        Assert.NotEmpty(marked("TH.9", shxt))
        Assert.All(marked("TH.9", shxt), Sub(b) Assert.Equal(h - 100 - 2 * CDbl(bv_thep_mong()), CDbl(b.S.L1)))
        ' 2 x 2 bars: 4 around the column, half of them lapped low (sh1) and half high (sh2).
        For Each sh In {col("sh1"), col("sh2")}
            Assert.NotEmpty(marked("TH.6", sh))
            Assert.All(marked("TH.6", sh), Sub(b) Assert.Equal(2.0, CDbl(b.S.SL1)))
        Next
        ' The ties span the column less one cover on each side.
        Assert.NotEmpty(marked("TH.14", col("sh3")))
        Assert.All(marked("TH.14", col("sh3")), Sub(b) Assert.Equal(CDbl(col("cx")) - 2 * CDbl(bv_thep()), b.P.GeometricExtents.MaxPoint.X - b.P.GeometricExtents.MinPoint.X, 3))
    End Sub

    ' A column starter of the pile cap section (molDRAW_ORG2.Add_L_Bar_Y, as Add_Column_Rebar draws it)
    ' from level 3000 down to its foot at 1000: the bar data it carries gives the 2000 leg, and the
    ' length is the foot plus that leg.
    <Fact>
    Public Sub Column_starter_carries_its_leg_from_top_to_foot()
        Draw("layer " & LA_TC())
        molDRAW_ORG2.Add_L_Bar_Y(0, 3000, 1000, False, "MC1", 1, "5", 16, 2)
        Dim xd = Ents(Of Polyline)().Single().GetXDataForApplication(Tao_Thep.SteelInfor.XName).AsArray()
        Assert.Equal(2000.0, CDbl(xd(11).Value))
        Assert.Equal(CDbl(thep_chan_Cot_MD()) + 2000.0, CDbl(xd(9).Value))
    End Sub

    ' The pile cap window hides for a beam's three picks and comes back after them, also when its cap
    ' length holds no number.
    <Fact>
    Public Sub VMC_beam_pick_shows_the_window_again_without_a_cap_length()
        File.Delete(Path.Combine(Path.GetDirectoryName(GetType(frmMainPFD).Assembly.Location), "Data", "pfd.arx"))
        Host.StartDialogDriver()
        Host.AddAnswers({"type txtGEO_Lx x", "click butGEO_Select_Beam_Up", "0,0", "400,0", "600,0", "close"})
        Call New myCommand2().Ve_Mong_Coc()
        Host.PumpDialogs()
        Assert.Equal(0, Host.AnswersLeft)
    End Sub
    ' XMD_SXCAD (the footing window's section button queues it): the footings picked in the plan,
    ' known by their data, get their sections A-A and B-B and their plan, drawn at the picked point.
    <Fact>
    Public Sub XMD_draws_the_sections_of_the_picked_footing()
        Ui.OnShown(Of MongDonNew)(
            Sub(f)
                FillFooting(f, "4")
                Host.AddAnswers({"0,0"})
                CType(Ctl(f, "btn_vemong"), Windows.Forms.Button).PerformClick()
            End Sub)
        Call New MongDonNew().Ve_Mong_Don()
        Dim before = Host.SpaceEntities(Db()).Count()
        Host.AddAnswers({"all", "0,-20000"})
        cls_mongDonNew.doc_khoi3d_test()

        Dim drawn = Host.SpaceEntities(Db()).Skip(before).ToList()
        Dim titles = drawn.OfType(Of DBText)().Select(Function(t) t.TextString).Where(Function(t) t.StartsWith("%%u")).ToList()
        Assert.Equal({"%%uMẶT BẰNG MÓNG MD7(SL:1)", "%%uMẶT CẮT A-A", "%%uMẶT CẮT B-B"}, titles.OrderBy(Function(t) t))
        ' Section A-A cuts the footing along its 2000 side.
        Assert.Contains("0,-20000-2000,-18200", drawn.OfType(Of Polyline)().Where(Function(p) p.Layer = LA_BT()).Select(Function(p) Box(p)))
        Assert.Equal(0, Host.AnswersLeft)
    End Sub

    ' The strip footing window's footing MB2 (its axes of an earlier run cleared): axes picked at 0,
    ' 4000 and 9000, overhangs 500 and 800, the rest as the window has it (1400 wide, heights 250,
    ' 250 and 700, beam 300, necks 440 x 300 x 1000, and what More sets); its draw button keeps it
    ' and queues VEMONGBANG_VALLAVAN past the licence check, which draws it at 0,0.
    Friend Shared Sub DrawStripFooting(Optional more As Action(Of Mong_bang_new) = Nothing)
        DrawFromWindow(
            Sub(f)
                CType(Ctl(f, "btn_del_all"), Windows.Forms.Button).PerformClick()
                Host.AddAnswers({"0,0", "4000,0", "9000,0", ""})
                CType(Ctl(f, "btn_Get_dataX"), Windows.Forms.Button).PerformClick()
                Fill(f, "txtTenCauKien", "MB2", "txtSoLuong", "1", "txt_Trai", "500", "txt_Phai", "800")
                If more IsNot Nothing Then more(f)
            End Sub)
    End Sub

    ' The strip footing window's footing Name (Count of it) on axes added with "Thêm" at the given spans,
    ' drawn as DrawFromWindow draws it.
    Private Shared Sub DrawStripFootingOnAxes(name As String, count As String, spans As String())
        DrawFromWindow(
            Sub(f)
                Fill(f, "txtTenCauKien", name, "txtSoLuong", count)
                CType(Ctl(f, "btn_del_all"), Windows.Forms.Button).PerformClick()
                For Each span In spans
                    Fill(f, "txt_L_phu", span)
                    CType(Ctl(f, "btnThem"), Windows.Forms.Button).PerformClick()
                Next
            End Sub)
    End Sub

    ' The strip footing window as SetUp fills it; its draw button keeps the footing and queues
    ' VEMONGBANG_VALLAVAN past the licence check, which draws it at 0,0.
    Private Shared Sub DrawFromWindow(setUp As Action(Of Mong_bang_new))
        Dim window As Mong_bang_new = Nothing
        Ui.OnShown(Of Mong_bang_new)(
            Sub(f)
                window = f
                setUp(f)
                Ui.OnShown(Of Active_main)(Sub(a) a.Close())
                CType(Ctl(f, "btnVe"), Windows.Forms.Button).PerformClick()
                If f.Visible Then f.Close()
            End Sub)
        Call New Mong_bang_new().Ve_Mong_Bang1()
        window.Dispose()    ' with the licence window it owns (see VMD_refuses_an_odd_column_bar_count)
        Host.AddAnswers({"0,0"})
        Call New Ve_Mong_bang_CAD().Ve_Mot_MongBang()
    End Sub

    ' Runs Act and puts back the strip footing window's kept inputs and lists (its Settings files),
    ' which its next opening reads, as they were.
    Private Shared Sub KeepingStripFootingWindow(act As Action)
        Dim dir = Path.Combine(Path.GetDirectoryName(GetType(Mong_bang_new).Assembly.Location), "Settings")
        Dim kept = {".sxc", ".dat"}.Select(Function(x) Path.Combine(dir, "Mong_bang_new" & x)).ToDictionary(Function(f) f, Function(f) If(File.Exists(f), File.ReadAllBytes(f), Nothing))
        Try
            act()
        Finally
            For Each f In kept
                If f.Value Is Nothing Then File.Delete(f.Key) Else File.WriteAllBytes(f.Key, f.Value)
            Next
        End Try
    End Sub

    ' MB2 with its beam flush with the footing's ends and the top bars in saving layout (2 full
    ' length, the rest as pieces): the left end piece (3.1) reaches a third of the 4000 span past the
    ' first axis and back over the 500 overhang, less a cover at the end and one more, as the right
    ' one (3.2) does over the 800 overhang: 1333.33 + 450 - 50 and 1666.67 + 750 - 50.
    <Fact>
    Public Sub VMB_saving_layout_end_pieces_reach_over_both_overhangs()
        KeepingStripFootingWindow(Sub() DrawStripFooting(Sub(f)
                                                             f.cb_TietKiem3.Checked = True
                                                             f.cob_dam_mep.Checked = True
                                                         End Sub))
        Dim rows = Ents(Of BlockReference)().Select(Function(b) Atts(b)).Where(Function(a) a.ContainsKey("TL")).ToDictionary(Function(a) a("SH"))
        Assert.Equal("1733.33", rows("3.1")("L2"))
        Assert.Equal("2366.7", rows("3.2")("L2"))
    End Sub

    ' The necks' stirrups (mark 2.) in the neck details, set at 200 by the window, span 1650 (the
    ' 1000 neck and the 700 beam, from 100 above the bottom to 50 above the top): 10 of them, none
    ' further apart than the 200 their label states.
    <Fact>
    Public Sub VMB_neck_stirrups_are_no_further_apart_than_labelled()
        KeepingStripFootingWindow(Sub() DrawStripFootingOnAxes("MB1", "1", {"0", "3600"}))

        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString = "%%c6a200")
        Dim details = Ents(Of Polyline)().Where(Function(p) p.NumberOfVertices = 2 AndAlso p.StartPoint.Y = p.EndPoint.Y AndAlso Tao_Thep.SteelInfor.ReadFrom(p)?.SH = "2.").
            GroupBy(Function(p) p.StartPoint.X).Select(Function(g) g.Select(Function(p) p.StartPoint.Y).OrderBy(Function(y) y).ToList()).ToList()
        Assert.NotEmpty(details)
        For Each ys In details
            Assert.Equal(10, ys.Count)
            Assert.Equal(1650.0, ys.Last() - ys.First(), 6)
        Next
    End Sub

    ' The strip footing window's left overhang box left empty: the footing takes the window's 700.
    <Fact>
    Public Sub VMB_empty_overhang_takes_its_default()
        Dim window As Mong_bang_new = Nothing
        Ui.OnShown(Of Mong_bang_new)(
            Sub(f)
                window = f
                Fill(f, "txt_Trai", "")
                Ui.OnShown(Of Active_main)(Sub(a) a.Close())
                CType(Ctl(f, "btnVe"), Windows.Forms.Button).PerformClick()
                If f.Visible Then f.Close()
            End Sub)
        Call New Mong_bang_new().Ve_Mong_Bang1()
        window.Dispose()
        Assert.Equal(700.0, mdl_MongBangNew.MBNew.MepTrai)
    End Sub

    ' VMB_VALLAVAN: the strip footing window takes its axes from points picked in the drawing, and
    ' the footing's long section runs over the spans between the axes plus the two overhangs.
    <Fact>
    Public Sub VMB_draws_the_strip_footing_over_the_picked_axes()
        DrawStripFooting()

        Dim footing = Ents(Of Polyline)().First(Function(p) p.Layer = LA_BT()).GeometricExtents
        Assert.Equal({-500.0, 9800.0}, {footing.MinPoint.X, footing.MaxPoint.X})
        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString = "%%uMẶT CẮT DỌC MÓNG MB2 (SL: 1)L= 9 m")
    End Sub

    ' VMB_VALLAVAN as the runner drives it: the window hides for the X axes (its modal run ends, and it shows
    ' itself again, modeless) and again for the Y axes; its draw button then keeps the footing's name and
    ' stops at the licence check, which refuses: nothing is queued.
    <Fact>
    Public Sub VMB_goes_on_after_both_axis_picks_to_the_licence_check()
        Host.StartDialogDriver()
        Host.AddAnswers({"click btn_Get_dataX", "0,0", "5000,0", "enter", "click btn_Get_dataY", "0,0", "0,4000", "enter",
                         "type txtTenCauKien MB7", "click btnVe", "close"})
        Call New Mong_bang_new().Ve_Mong_Bang1()
        Host.PumpDialogs()  ' the user goes on in the window left open, as the runner has it after the command
        For Each f In Windows.Forms.Application.OpenForms.OfType(Of Mong_bang_new)().ToList()
            f.Dispose()
        Next
        Assert.Equal("MB7", mdl_MongBangNew.MBNew.TenCK)
        Assert.Equal(0, Host.AnswersLeft)
        Assert.Empty(Host.TakeQueued())
    End Sub

    ' Two strip footings of 2 each, MB1 then MB3, on axes at 0, 3600 and 7800 added with "Thêm" (which
    ' gives each axis a neck named after the footing): each draws and schedules its own three necks, and
    ' its take-off line holds one footing's steel, a quarter of both schedules.
    <Fact>
    Public Sub VMB_each_footing_has_its_own_necks_and_its_line_one_footing()
        For Each name In {"MB1", "MB3"}
            DrawStripFootingOnAxes(name, "2", {"0", "3600", "4200"})
        Next

        Dim rows = Ents(Of BlockReference)().Select(Function(b) Atts(b)).Where(Function(a) a.ContainsKey("TL")).ToList()
        Assert.Equal(2, rows.Where(Function(a) a("SH") = "1.CC1").Count())
        Dim steel = Ents(Of Line)().Where(Function(l) l.GetXDataForApplication("MONG_BANG_TL") IsNot Nothing).
            Select(Function(l) CDbl(CStr(l.GetXDataForApplication("MONG_BANG_TL").AsArray()(1).Value).Split("^"c).Last())).ToList()
        Assert.Equal(rows.Sum(Function(a) CDbl(a("TL"))) / 4, steel(0), 2)
        Assert.Equal(steel(0), steel(1))
    End Sub

    ' "Vẽ toàn bộ móng" (Ve_Nhieu_MongBang, past the licence check) on MB1 (2, axes at 0, 3600 and 7800, necks 300 x
    ' 300 x 800) and MB2 (1, axes 3000 apart, necks 400 x 350 x 900), kept in turn with "Thêm móng băng", MB1 picked
    ' in the list before MB2's axes are added: each footing's long section, neck details and schedule take its own necks
    ' only, MB1's as VEMONGBANG_VALLAVAN draws it alone (963.17 kg).
    <Fact>
    Public Sub VMB_draw_all_gives_each_footing_its_own_necks()
        Ui.OnShown(Of Mong_bang_new)(
            Sub(f)
                Ui.Answer("Yes")
                CType(Ctl(f, "XoaHetMB"), Windows.Forms.Button).PerformClick()
                For Each mb In {({"MB1", "2", "300", "300", "800", "0", "3600", "4200"}), ({"MB2", "1", "400", "350", "900", "0", "3000", "3000", "3000"})}
                    Fill(f, "txtTenCauKien", mb(0), "txtSoLuong", mb(1))
                    CType(Ctl(f, "btn_del_all"), Windows.Forms.Button).PerformClick()
                    Fill(f, "txt_RongXcc", mb(2), "txt_MepTraiDenTim", CStr(Val(mb(2)) / 2), "txt_RongYcc", mb(3), "txt_CaoHcc", mb(4))
                    For Each span In mb.Skip(5)
                        Fill(f, "txt_L_phu", span)
                        CType(Ctl(f, "btnThem"), Windows.Forms.Button).PerformClick()
                    Next
                    CType(Ctl(f, "ThemMB"), Windows.Forms.Button).PerformClick()
                    If mb(0) = "MB1" Then CType(Ctl(f, "lb_MB"), Windows.Forms.ListBox).SelectedIndex = 0
                Next
                f.Close()
            End Sub)
        Call New Mong_bang_new().Ve_Mong_Bang1()
        Host.AddAnswers({"0,0", "30000,0"})
        Call New Ve_Mong_bang_CAD().Ve_Nhieu_MongBang()

        Assert.Equal(7, Ents(Of DBText)().Where(Function(t) t.TextString.StartsWith("%%uCỔ CỘT ")).Count())  ' the neck details
        ' The neck bars' marks over each axis (plan and elevation) in the long sections, MB1's at 0,0 and MB2's below
        Dim marks = Ents(Of DBText)().Where(Function(t) t.TextString = "1." AndAlso t.Position.X > -1000)
        Assert.Equal({6, 8}, {marks.Count(Function(t) t.Position.Y > 0), marks.Count(Function(t) t.Position.Y < 0)})
        Dim rows = Ents(Of BlockReference)().Select(Function(b) Atts(b)).Where(Function(a) a.ContainsKey("TL")).ToList()
        Dim n1 = rows.FindLastIndex(Function(a) a("SH") = "1")  ' MB2's rows follow MB1's
        Assert.Equal(963.17, Math.Round(rows.Take(n1).Sum(Function(a) CDbl(a("TL"))), 2))
    End Sub

    ' VEMONGDON_ALL_SXCAD (queued by the footing window's full drawing button past the licence check)
    ' draws the footing the window last kept: its plan at the picked point, and beside it its
    ' sections A-A (along X, 2000) and B-B (along Y, 1800) and its detailed plan.
    <Fact>
    Public Sub VEMONGDON_ALL_draws_plan_and_both_sections_of_the_kept_footing()
        Ui.OnShown(Of MongDonNew)(
            Sub(f)
                FillFooting(f, "4")
                Host.AddAnswers({"0,0"})
                CType(Ctl(f, "btn_vemong"), Windows.Forms.Button).PerformClick()
            End Sub)
        Call New MongDonNew().Ve_Mong_Don()
        Dim before = Host.SpaceEntities(Db()).Count()
        Host.AddAnswers({"0,-20000"})
        cls_mongDonNew.VeMongDonAllNew()

        Dim boxes = Host.SpaceEntities(Db()).Skip(before).OfType(Of Polyline)().Where(Function(p) p.Layer = LA_BT()).Select(Function(p) Box(p)).ToList()
        Assert.Contains("-1000,-20900-1000,-19100", boxes)
        Assert.Contains("4000,-20000-6000,-18200", boxes)
        Assert.Contains("8000,-20000-9800,-18200", boxes)
    End Sub
End Class
