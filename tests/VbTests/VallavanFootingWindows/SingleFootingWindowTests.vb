Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan

' 014's footing windows: the single footing (Main_mong_don: VMD_SXCAD1, XMD_SXCAD1, TLMD_SXCAD, CML) and
' the strip footing (frm_MongBang: DRAWMONGBANG11), filled and clicked as a user does, on a drawing that
' holds what the product's template and setup give it (layers, S.STEXT, S.DIM25, the setup's styles).
<Collection("vallavan")>
Public Class SingleFootingWindowTests
    Inherits DrawingTests

    Public Sub New()
        Khoi_Tao_sxcad()
        Draw("layer LA.BT", "layer LA.KHAC", "layer LA.TEXT", "layer LA.DIM", "layer LA.TC", "layer LA.TD", "layer LA.MC",
             "layer LA.TRUC", "layer LA.DUT", "layer LA.TEXT.MC", "style S.STEXT", "dimstyle S.DIM25 textstyle=S.STEXT")
    End Sub

    ' "Vẽ MB 1 móng" of the VMD_SXCAD1 window: a centred 2000 x 1800 footing (lean concrete 100, heights 300,
    ' 250 and 1200), 400 x 300 column, at 0,0.
    Private Shared Sub DrawFooting(Optional xmong As String = "2000")
        Ui.OnShown(Of Main_mong_don)(
            Sub(f)
                For Each kv In {({"txt_Xmong", xmong}), ({"txt_Ymong", "1800"}), ({"txt_Xcot1", "400"}), ({"txt_Ycot1", "300"}),
                                ({"txt_Btl", "100"}), ({"txt_Hdm1", "300"}), ({"txt_Hcm", "250"}), ({"txt_Hcom", "1200"})}
                    Ui.Ctl(f, kv(0)).Text = kv(1)
                Next
                CType(Ui.Ctl(f, "rdo_Dung_Tam"), Windows.Forms.RadioButton).Checked = True
                Host.AddAnswers({"0,0"})
                Ui.Click(Ui.Ctl(f, "btn_vemong"))
            End Sub)
        Call New Main_mong_don().Ve_Mong_Don()
    End Sub

    Private Shared Function Texts() As List(Of String)
        Return Ents(Of DBText)().Select(Function(t) t.TextString).ToList()
    End Function

    ' TLMD_SXCAD: one take-off table a footing type, from the data line the window drew: excavation
    ' widened by the lean concrete, formwork of base and neck, concrete of base, slope (a frustum) and neck.
    <Fact>
    Public Sub TLMD_tabulates_the_footing_drawn_by_the_window()
        DrawFooting()
        Host.AddAnswers({"all", "5000,0"})
        Main_mong_don.xuat_tien_luong_mong_don()

        Dim t = Texts()
        Assert.Contains("BẢNG TIÊN LƯỢNG DỰ TOÁN MÓNG MĐ1", t)
        Assert.Contains("1*2.2*2*0.1 = 0.44", t)
        Assert.Equal("3.96", t(t.IndexOf("2. Ván khuôn móng (m2)") + 1))
        Assert.Contains("1*(0.25/6)*(2*1.8+(2+0.5)*(1.8+0.4)+0.5*0.4) = 0.388", t)
        Assert.Equal("1.612", t(t.IndexOf("4. Bê tông móng đá 1x2 mác ...# (m3)") + 1))
        ' The steel is the window's, which its outline carries (bars less the cover at both ends).
        Dim steel = Ents(Of Polyline)().Single(Function(p) p.GetXDataForApplication("MONGDON_VALLAVAN_MB") IsNot Nothing).GetXDataForApplication("MONGDON_VALLAVAN_MB").AsArray().Last().Value
        Assert.Equal(CDbl(steel), CDbl(t(t.IndexOf("3. Sản xuất và lắp dựng cốt thép móng (kg)") + 2)), 6)
    End Sub

    ' XMD_SXCAD1 (the footing statement) writes the MONG_DON line, which XTL1_VALLAVAN's single-footing
    ' Excel take-off reads: excavation, concrete and the steel mass the line carries.
    <Fact>
    Public Sub XMD_writes_the_MONG_DON_line_that_XTL1_exports()
        DrawFooting()
        Host.AddAnswers({"all", "0,-10000"})
        Call New Main_mong_don().Xuat_Mong_Don()
        Dim line = Ents(Of Line)().Single(Function(l) l.GetXDataForApplication("MONG_DON") IsNot Nothing)
        Dim data = CStr(line.GetXDataForApplication("MONG_DON").AsArray()(1).Value).Split("^"c)
        Assert.Equal({"100", "2000", "1800", "300", "250", "1200", "400", "300"}, data.Take(8))
        ' The level marks of both sections and the 2000 wide plan's bar marks, from the shipped template.
        Dim marks = Ents(Of BlockReference)().Select(Function(b) b.Name).ToList()
        Assert.Equal(6, marks.Where(Function(n) n = "CAODO").Count())
        Assert.Contains("X2000", marks)

        Dim file = Path.Combine(Path.GetTempPath(), "md_" & Guid.NewGuid().ToString("N") & ".xls")
        Host.StartDialogDriver()
        Host.AddAnswers({"all", "file " & file})
        Using f As New Xuat_Tien_luong_main()
            f.rdo_mong_don.Checked = True
            f.Xuat_excel.Checked = True
            Ui.Click(f.btn_thuc_hien)
        End Using
        Using wb As New ClosedXML.Excel.XLWorkbook(IO.File.OpenRead(file))
            Dim ws = wb.Worksheet(1)
            Assert.Equal(0.44, ws.Cell("D5").GetDouble(), 6)
            Assert.Equal(1.612, ws.Cell("D14").GetDouble(), 6)
            Assert.Equal(CDbl(data(8)), ws.Cell("D22").GetDouble(), 6)
        End Using
        IO.File.Delete(file)
    End Sub

    ' Draws a square footing of each size (and column height, where one is given) at its point with the window's
    ' button, then details them all with XMD_SXCAD1 at 0,-10000.
    Private Shared Sub DrawEachThenDetail(button As String, footings As String()())
        For Each kv In footings
            Ui.OnShown(Of Main_mong_don)(
                Sub(f)
                    Ui.Ctl(f, "txt_Xmong").Text = kv(0)
                    Ui.Ctl(f, "txt_Ymong").Text = kv(0)
                    If kv.Length > 2 Then Ui.Ctl(f, "txt_Hcom").Text = kv(2)
                    CType(Ui.Ctl(f, "rdo_Dung_Tam"), Windows.Forms.RadioButton).Checked = True
                    Host.AddAnswers({kv(1)})
                    Ui.Click(Ui.Ctl(f, button))
                End Sub)
            Call New Main_mong_don().Ve_Mong_Don()
        Next
        Host.AddAnswers({"all", "0,-10000"})
        Call New Main_mong_don().Xuat_Mong_Don()
    End Sub

    ' The footing's data line keeps its sizes as reals: a 2000.5 wide footing keeps its half millimetre, which a
    ' 16-bit integer (1070) cannot hold.
    <Fact>
    Public Sub The_data_line_keeps_a_size_with_a_fraction()
        DrawFooting("2000.5")
        Dim line = Ents(Of Line)().Single(Function(l) l.GetXDataForApplication("mongdon01") IsNot Nothing)
        Assert.Equal(New TypedValue(1040, 2000.5), line.GetXDataForApplication("mongdon01").AsArray()(1))
    End Sub

    ' "Vẽ nhiều móng" on first use (no drawing values kept) fills the defaults as "Vẽ MB 1 móng" does: in XMD_SXCAD1's
    ' statement of a 950 and a 2500 footing the bars lose the 30 cover at both ends, the starter bars have their 300 leg
    ' and the titles the default height.
    <Fact>
    Public Sub XMD_details_the_footings_of_Ve_nhieu_mong_with_the_first_use_defaults()
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\sxcad_altarix.com", True)?.DeleteSubKeyTree("mong_don", False)
        DrawEachThenDetail("btn_ve_nhieu_mong", {({"950", "0,0"}), ({"2500", "5000,0"})})

        Dim att = Function(block As String, tag As String) Ents(Of BlockReference)().Where(Function(b) b.Name = block).Select(Function(b) Atts(b)(tag))
        Assert.Equal({"890", "890", "2440", "2440"}, att("TH.2", "L2"))
        Assert.Equal({"300", "300"}, att("TH.6", "L1"))
        Assert.All(Ents(Of DBText)().Where(Function(t) t.TextString.StartsWith("%%uMẶT")), Sub(t) Assert.Equal(105, t.Height))
    End Sub

    ' XMD_SXCAD1 stacks the footing types downwards, each in a row as tall as its own plan and sections: a small
    ' type after a tall one stands below the tall one's plan title, not over it.
    <Fact>
    Public Sub XMD_stacks_a_small_type_below_a_tall_one()
        DrawEachThenDetail("btn_vemong", {({"1500", "0,0", "1200"}), ({"3000", "10000,0", "1500"}), ({"1200", "20000,0", "800"})})

        Dim y = Function(title As String) Ents(Of DBText)().Where(Function(t) t.TextString.StartsWith(title)).Select(Function(t) t.Position.Y).ToList()
        Dim plans = y("%%uMẶT BẰNG MÓNG MĐ"), sections = y("%%uMẶT CẮT A-A")
        Assert.Equal(3, plans.Count)
        Assert.True(sections(1) < plans(0) AndAlso sections(2) < plans(1), String.Join(" ", plans.Concat(sections)))
    End Sub

    ' "Vẽ nhiều móng" with the footing's Y size left empty is refused with a message while the window is
    ' still up, and nothing is drawn.
    <Fact>
    Public Sub Ve_nhieu_mong_refuses_an_empty_size()
        Dim said As New List(Of String)
        Ui.OnShown(Of Main_mong_don)(
            Sub(f)
                Ui.Ctl(f, "txt_Xmong").Text = "2000"
                Ui.Ctl(f, "txt_Ymong").Text = ""
                Ui.Answer("OK", said)
                Ui.Click(Ui.Ctl(f, "btn_ve_nhieu_mong"))
                f.Close()
            End Sub)
        Call New Main_mong_don().Ve_Mong_Don()

        Assert.Equal({"Giá trị kích thước không hợp lệ hoặc bị bỏ trống"}, said)
        Assert.Empty(Ents(Of Entity)())
    End Sub

    ' The placement radios, with the axis (the picked point) in the 400 x 300 column's middle: centred
    ' the 2400 x 2000 footing stands on it by its middle; "lệch X", "lệch Y" and both put the column
    ' against the footing's left, bottom or both edges.
    <Fact>
    Public Sub Offset_radios_put_the_column_against_the_edge()
        For Each kv In {({"rdo_Dung_Tam", "-1200,-1000-1200,1000"}), ({"rdo_Lech_X", "-200,-1000-2200,1000"}),
                        ({"rdo_Lech_Y", "-1200,-150-1200,1850"}), ({"rdo_Lech_X_Y", "-200,-150-2200,1850"})}
            Dim before = Host.SpaceEntities(Db()).Count()
            Ui.OnShown(Of Main_mong_don)(
                Sub(f)
                    For Each t In {({"txt_Xmong", "2400"}), ({"txt_Ymong", "2000"}), ({"txt_Xcot1", "400"}), ({"txt_Ycot1", "300"})}
                        Ui.Ctl(f, t(0)).Text = t(1)
                    Next
                    CType(Ui.Ctl(f, kv(0)), Windows.Forms.RadioButton).Checked = True
                    Host.AddAnswers({"0,0"})
                    Ui.Click(Ui.Ctl(f, "btn_vemong"))
                End Sub)
            Call New Main_mong_don().Ve_Mong_Don()
            Dim drawn = Host.SpaceEntities(Db()).Skip(before).OfType(Of Polyline)().ToList()
            Assert.Equal("-200,-150-200,150", FootingWindowsTests.Box(drawn.Single(Function(p) p.Layer = "LA.BT")))
            Assert.Equal(kv(1), FootingWindowsTests.Box(drawn.Single(Function(p) p.GetXDataForApplication("MONGDON_VALLAVAN_MB") IsNot Nothing)))
        Next
    End Sub

    ' CML: the LA.* layers take the colours kept under the window's key; "Mặc định" keeps the defaults.
    <Fact>
    Public Sub CML_colours_the_layers_as_kept()
        Ui.OnShown(Of Main_mong_don)(
            Sub(f)
                Ui.Click(Ui.Ctl(f, "btn_mac_dinh_md"))
                f.Close()
            End Sub)
        Call New Main_mong_don().Ve_Mong_Don()
        Call New Main_mong_don().SetLayerColor_MD()

        Dim lt = CType(Db().LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
        Dim rgb = Function(n As String) CType(lt(n).GetObject(OpenMode.ForRead), LayerTableRecord).Color.ColorValue
        Assert.Equal(Drawing.Color.FromArgb(255, 0, 255).ToArgb(), rgb("LA.MC").ToArgb())
        Assert.Equal(Drawing.Color.FromArgb(255, 127, 0).ToArgb(), rgb("LA.TD").ToArgb())
        Assert.Equal(Drawing.Color.FromArgb(0, 255, 191).ToArgb(), rgb("LA.TEXT.MC").ToArgb())
    End Sub

    ' DRAWMONGBANG11: the strip footing's section (base 1600, web 400 on the axis 800 from the right
    ' edge), its length from the axes (A at 0, B at 6000) and its bar schedule.
    <Fact>
    Public Sub DRAWMONGBANG11_draws_the_section_over_the_axes()
        Ui.OnShown(Of frm_MongBang)(
            Sub(f)
                f.mc_thuong.Checked = True
                f.Thong_thuong.Checked = True
                For Each kv In {({"txtTenCauKien", "MB1"}), ({"txtB", "1600"}), ({"txtBD", "400"}), ({"txt_phu_mc_mb", "800"}), ({"txtH1", "300"}),
                                ({"txtH2", "200"}), ({"txtHD", "900"}), ({"txt_TrucMB", "A"}), ({"txt_RongCotMB", "300"}), ({"txt_KhoangCach", "0"})}
                    Ui.Ctl(f, kv(0)).Text = kv(1)
                Next
                Ui.Click(f.btn_ThemTrucMB)
                f.txt_KhoangCach.Text = "6000"
                Ui.Click(f.btn_ThemTrucMB)
                Host.AddAnswers({"0,0"})
                Ui.Click(f.btnVe)
            End Sub)
        Call New frm_MongBang().Ve_Mong_Bang()

        Dim bt = Ents(Of Line)().Where(Function(l) l.Layer = "LA.BT").Select(Function(l) l.StartPoint.ToString() & " " & l.EndPoint.ToString()).ToList()
        Assert.Contains("(1600,0,0) (0,0,0)", bt)
        Assert.Contains("(600,500,0) (600,900,0)", bt)
        Assert.Contains("%%uMÓNG MB1 (SL: 1)L= 6 m", Texts())
        Dim bar1 = Ents(Of BlockReference)().Select(Function(b) Atts(b)).First(Function(a) a.ContainsKey("SH") AndAlso a("SH") = "1")
        Assert.Equal("1550", bar1("L2"))
    End Sub

    ' DRAWMONGBANG11 on axes A, B and C at 0, 1000 and 7000: the long span B-C after the short one gets its
    ' three middle stirrups in the long section, at its middle 200 apart (the test is on the span they go in).
    <Fact>
    Public Sub DRAWMONGBANG11_puts_the_middle_stirrups_in_a_long_span_after_a_short_one()
        Ui.OnShown(Of frm_MongBang)(
            Sub(f)
                f.mc_thuong.Checked = True
                f.Thong_thuong.Checked = True
                For Each kv In {({"txtTenCauKien", "MB2"}), ({"txtB", "1600"}), ({"txtBD", "400"}), ({"txt_phu_mc_mb", "800"}), ({"txtH1", "300"}),
                                ({"txtH2", "200"}), ({"txtHD", "900"}), ({"txt_TrucMB", "A"}), ({"txt_RongCotMB", "300"})}
                    Ui.Ctl(f, kv(0)).Text = kv(1)
                Next
                For Each span In {"0", "1000", "6000"}
                    f.txt_KhoangCach.Text = span
                    Ui.Click(f.btn_ThemTrucMB)
                Next
                Host.AddAnswers({"0,0"})
                Ui.Click(f.btnVe)
            End Sub)
        Call New frm_MongBang().Ve_Mong_Bang()

        ' The long section stands left of the picked point; its axes are the dash-dot verticals there.
        Dim axes = Ents(Of Line)().Where(Function(l) l.Layer = "LA.DUT" AndAlso l.StartPoint.X = l.EndPoint.X AndAlso l.StartPoint.X < 0).
            Select(Function(l) l.StartPoint.X).Distinct().OrderBy(Function(x) x).ToList()
        Assert.Equal(3, axes.Count)
        Dim middle = (axes(1) + axes(2)) / 2
        Dim stirrups = Ents(Of Line)().Where(Function(l) l.Layer = "LA.TD" AndAlso l.StartPoint.X = l.EndPoint.X AndAlso l.StartPoint.Y = 55 AndAlso
                                                 Math.Abs(l.StartPoint.X - middle) <= 200).Select(Function(l) l.StartPoint.X - middle).OrderBy(Function(x) x)
        Assert.Equal({-200.0, 0.0, 200.0}, stirrups)
    End Sub

    ' The strip footing's title takes its name through ToUnicode(name, True), as Ve_Mong_Bang calls it: a sign
    ' that the font table lacks, such as the tilde of MB~1, stays as typed.
    <Fact>
    Public Sub DRAWMONGBANG11_keeps_a_sign_of_the_name_that_the_font_table_lacks()
        Using f As New frm_MongBang()
            Assert.Equal("MB~1", f.ToUnicode("MB~1", True, False))
        End Using
    End Sub

    ' The strip footing window's preview, with both overhangs 0: adding the first axis (at 0) draws an empty
    ' sketch rather than failing on a zero length.
    <Fact>
    Public Sub Strip_footing_window_adds_a_first_axis_with_no_overhangs()
        Using f As New frm_MongBang()
            f.txt_Trai.Text = "0"
            f.txt_Phai.Text = "0"
            f.txt_TrucMB.Text = "A"
            f.txt_KhoangCach.Text = "0"
            Ui.Click(f.btn_ThemTrucMB)
            Assert.Equal(1, f.Liv_MB.Items.Count)
        End Using
    End Sub
End Class
