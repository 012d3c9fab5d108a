Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' The beams of the vallavan plug-in: the commands that work on what the user drew (break lines,
' beam dimensions for cbd, the beam's Excel take-off, rebar details) and the beam palettes' drawing
' jobs (the WPF palettes do not load under Mono: their buttons' methods are called).
<Collection("vallavan")>
Public Class BeamJobsTests
    Inherits DrawingTests

    Private Shared Function Texts() As List(Of String)
        Return Ents(Of DBText)().Select(Function(t) t.TextString).ToList()
    End Function

    ' The drawing set up as the commands do: the setup template brings the schedule's blocks (TIEUDE.BTKD, TH.n).
    Private Shared Sub Setup()
        Khoi_Tao_sxcad()
    End Sub

    ' Break_Line_X_1: a break line between the two picked X, at the first point's Y, with its zigzag
    ' in the middle and as far past each end (25 at scale 25).
    <Fact>
    Public Sub Break_line_X_runs_between_the_picked_points()
        Host.AddAnswers({"0,0", "1000,300"})
        Call New myCommand().Break_Line_X()
        Dim pl = Assert.Single(Ents(Of Polyline)())
        Assert.Equal(LA_KHAC(), pl.Layer)
        Dim a = pl.GetPoint2dAt(0), b = pl.GetPoint2dAt(pl.NumberOfVertices - 1)
        Assert.True(a.X < 0)
        Assert.Equal(1000 - a.X, b.X, 6)
        Assert.Equal({0.0, 0.0}, {a.Y, b.Y})
        Assert.Equal(500, (pl.GetPoint2dAt(2).X + pl.GetPoint2dAt(3).X) / 2, 3)
    End Sub

    ' Break_Line_Y2_1 draws two vertical break lines 50 apart; a cancelled second point draws none.
    <Fact>
    Public Sub Break_line_Y2_draws_two_lines_and_stops_on_cancel()
        Host.AddAnswers({"0,0", "esc"})
        Call New myCommand().Break_Line_Y2()
        Assert.Empty(Ents(Of Polyline)())
        Host.AddAnswers({"0,0", "0,1000"})
        Call New myCommand().Break_Line_Y2()
        Dim xs = Ents(Of Polyline)().Select(Function(p) p.GetPoint2dAt(0).X).OrderBy(Function(x) x).ToList()
        Assert.Equal({0.0, 50.0}, xs)
    End Sub

    ' getbeamdim_1: the picked axes and column edges become cbd's span and support records beside
    ' the plug-in (cbd3.arx: span length, b, h; cbd4.arx: support width).
    <Fact>
    Public Sub Beam_dimensions_are_written_for_cbd()
        Dim folder = Path.GetDirectoryName(GetType(myCommand).Assembly.Location)
        File.Delete(Path.Combine(folder, "cbd3.arx"))
        Ui.OnShown(Of frmGetBeamDIM)(Sub(f)
                                         f.txtSPAN_B.Text = "220"
                                         f.txtSPAN_H.Text = "400"
                                         Host.AddAnswers({"6000,0", "0,0", "13500,0", "enter"})
                                         f.butAXIS_New.PerformClick()
                                         Host.AddAnswers({"-200,0", "200,0", "5800,0", "6200,0", "13300,0", "13700,0", "enter"})
                                         f.butSUP_New.PerformClick()
                                         f.butSave_Exit.PerformClick()
                                     End Sub)
        Call New myCommand().Get_Beam_Dimention()
        Dim spans = Records(Of STR_BEAM_DIM_SPAN_INFO)("cbd3.arx", 2)
        Assert.Equal({6000D, 7500D}, spans.Select(Function(s) CDec(s.A_L)))
        Assert.All(spans, Sub(s) Assert.Equal(400D, CDec(s.C_H)))
        Assert.Equal(400D, CDec(Records(Of STR_BEAM_DIM_SUP_INFO)("cbd4.arx", 2)(1).A_B))
    End Sub

    ' The first Count records of File, which the beam dimension dialog writes beside the plug-in.
    Private Shared Function Records(Of T As Structure)(file As String, count As Integer) As List(Of T)
        Dim r As New List(Of T), n = FreeFile()
        FileOpen(n, Path.Combine(Path.GetDirectoryName(GetType(myCommand).Assembly.Location), file), Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(New T))
        For i = 1 To count
            Dim s As ValueType = New T
            FileGet(n, s, i)
            r.Add(CType(s, T))
        Next
        FileClose(n)
        Return r
    End Function

    ' LKD1_SXCAD as the runner drives it: the dialog hides for each pick (its modal run ends at the first, and it shows
    ' itself again, modeless), and "Lưu đóng", clicked after the column edges, writes the spans 5000 and 6000 of
    ' 200 x 450 and three supports 300 wide, 150 each side of their axes.
    <Fact>
    Public Sub LKD1_writes_what_was_picked_with_its_dialog_hidden()
        File.Delete(Path.Combine(Path.GetDirectoryName(GetType(myCommand).Assembly.Location), "cbd3.arx"))
        Host.StartDialogDriver()
        Host.AddAnswers({"type txtSPAN_B 200", "type txtSPAN_H 450", "click butAXIS_New", "0,0", "5000,0", "11000,0", "enter",
                         "click butSUP_New", "-150,0", "150,0", "4850,0", "5150,0", "10850,0", "11150,0", "enter", "click butSave_Exit"})
        Call New frmGetBeamDIM().Xuat_du_lieu()
        Host.PumpDialogs()  ' the user goes on in the dialog left open, as the runner has it after the command
        Assert.Equal({"5000 200 450", "6000 200 450"}, Records(Of STR_BEAM_DIM_SPAN_INFO)("cbd3.arx", 2).Select(Function(s) s.A_L & " " & s.B_B & " " & s.C_H))
        Assert.All(Records(Of STR_BEAM_DIM_SUP_INFO)("cbd4.arx", 3), Sub(s) Assert.Equal({300, 150}, {s.A_B, s.B_Dx}))
    End Sub

    ' With a single axis (two picks half a unit apart), column edges to its right are its support.
    <Fact>
    Public Sub LKD1_gives_a_single_axis_the_support_to_its_right()
        File.Delete(Path.Combine(Path.GetDirectoryName(GetType(myCommand).Assembly.Location), "cbd4.arx"))
        Host.StartDialogDriver()
        Host.AddAnswers({"click butAXIS_New", "6000,0", "6000.2,0", "enter", "click butSUP_New", "6100,0", "6500,0", "enter", "click butSave_Exit"})
        Call New frmGetBeamDIM().Xuat_du_lieu()
        Host.PumpDialogs()
        Dim s = Records(Of STR_BEAM_DIM_SUP_INFO)("cbd4.arx", 1)(0)
        Assert.Equal({400, -100}, {s.A_B, s.B_Dx})
    End Sub

    ' Fewer than two axis points are refused with a message, and the axis list stays as it was.
    <Fact>
    Public Sub Beam_dimensions_need_two_axes()
        Dim said As New List(Of String)
        Dim rows = -1
        Ui.OnShown(Of frmGetBeamDIM)(Sub(f)
                                         Ui.Answer("OK", said)
                                         Host.AddAnswers({"0,0", "enter"})
                                         f.butAXIS_New.PerformClick()
                                         rows = f.dataGEO_Axis.RowCount
                                         f.butExit.PerformClick()
                                     End Sub)
        Call New myCommand().Get_Beam_Dimention()
        Assert.Equal("Số lượng điểm chọn tối thiểu là 2!", Assert.Single(said))
        Assert.Equal(0, rows)
    End Sub

    ' CLL: a line of 11700 or more becomes an 11700 bar and a second bar over the rest, lapped 600
    ' and 100 above; a shorter line is only dimensioned. Each dimension line runs 100 below the
    ' start of its line.
    <Fact>
    Public Sub Long_lines_are_cut_into_stock_bars()
        Setup()
        Draw("line 0,0 15000,0", "line 2000,500 5000,500")
        Host.AddAnswers({"all"})
        Call New main_detail().ExtendLines1()
        Dim bars = Ents(Of Line)().Where(Function(l) l.Layer = LA_BT()).OrderBy(Function(l) l.StartPoint.Y).ToList()
        Assert.Equal(2, bars.Count)
        Assert.Equal(11700, bars(0).Length, 3)
        Assert.Equal(New Point3d(11100, 100, 0), bars(1).StartPoint)
        Assert.Equal(New Point3d(15000, 100, 0), bars(1).EndPoint)
        Dim dims = Ents(Of RotatedDimension)().OrderByDescending(Function(d) d.Measurement).ToList()
        Assert.Equal({11700.0, 3000.0}, dims.Select(Function(d) Math.Round(d.Measurement)))
        Assert.Equal({New Point3d(0, -100, 0), New Point3d(2000, 400, 0)}, dims.Select(Function(d) d.DimLinePoint))
    End Sub

    ' DATA_DETAIL writes a bar's data on a marker line with its label; THONGKE_DETAIL_THEP reads the
    ' markers back into a bar schedule: two markers of one bar (mark 1, 2 Ø20 of 2400) make one row,
    ' of the straight-bar shape TH.2 and two members, below its title at the picked point.
    <Fact>
    Public Sub Rebar_detail_is_labelled_and_scheduled()
        Setup()
        Dim f As New main_detail
        f.txtL1.Text = "2400"
        Host.AddAnswers({"100,100", "100,300"})
        f.DATA_DETAIL()
        f.DATA_DETAIL()
        Assert.Equal(2, Ents(Of Line)().Where(Function(l) l.GetXDataForApplication("detail1") IsNot Nothing).Count())
        Assert.Equal(2, Ents(Of DBText)().Where(Function(t) t.TextString = "(1) 2d20 L=2400").Count())
        Host.AddAnswers({"all", "0,-2000"})
        f.THONGKE_DETAIL_THEP()
        Dim row = Assert.Single(Ents(Of BlockReference)(), Function(b) b.Name.StartsWith("TH."))
        Assert.Equal(("TH.2", New Point3d(0, -2090, 0)), (row.Name, row.Position))
        ' The row's figures, which the shape block's attributes show.
        With Thong_Ke_List_dt(1)
            Assert.Equal({1D, 2400D, 2D, 20D, 2D}, {Thong_Ke_Num_dt, .Dai_Thep1, .SL_Thep, .DK_Thep, .SoLuong_DT})
        End With
    End Sub

    ' A schedule whose insertion point is cancelled is not drawn.
    <Fact>
    Public Sub Rebar_schedule_is_not_drawn_when_its_point_is_cancelled()
        Setup()
        Dim f As New main_detail
        f.txtL1.Text = "2400"
        Host.AddAnswers({"100,100", "all", "esc"})
        f.DATA_DETAIL()
        f.THONGKE_DETAIL_THEP()
        Assert.DoesNotContain(Ents(Of BlockReference)(), Function(b) b.Name.StartsWith("TH.") OrElse b.Name = "TIEUDE.BTKD")
    End Sub

    ' VD1 colours the selection green.
    <Fact>
    Public Sub Selection_is_coloured_green()
        Draw("line 0,0 100,0")
        Host.AddAnswers({"all"})
        Call New main_detail().DocHelp123()
        Assert.Equal(3S, Assert.Single(Ents(Of Line)()).ColorIndex)
    End Sub

    ' GetPolyVertices lists the vertices of the picked polyline.
    <Fact>
    Public Sub Polyline_vertices_are_listed()
        Draw("pline 0,0 1000,0 1000,500")
        Host.AddAnswers({"pick 1"})
        Dim said = Output(Sub() VeDamNhieuToaDo.GetPolyVertices())
        Assert.Contains("X=1000, Y=500", said)
    End Sub

    ' DamCongWPF's "Vẽ": the curved beam's bars follow the picked arc, three a face across the 220
    ' width at cover 25 (radius 5025, 5110, 5195), and 40 stirrups stand 200 apart along it.
    <Fact>
    Public Sub Curved_beam_is_drawn_along_the_curve()
        DrawCurvedBeam("arc 0,0 5000 0 90", 3)
        Dim radii = Ents(Of Arc)().Where(Function(a) a.Layer = LA_TC()).Select(Function(a) a.Radius).Distinct().OrderBy(Function(r) r)
        Assert.Equal({5025.0, 5110.0, 5195.0}, radii)
        Assert.Equal(40, Ents(Of Line)().Where(Function(l) l.Layer = LA_TD()).Count())
        Assert.Contains("%%c6a200", Texts())
    End Sub

    ' DamCongWPF's "Vẽ" on a beam of one bar a face: the sections (1500 past the dimension 300 right of
    ' the 4000 line, so from X 5800) set each face's bar at mid-width, as the plan does.
    <Fact>
    Public Sub Curved_beam_of_one_bar_a_face_has_it_at_mid_width_in_the_sections()
        DrawCurvedBeam("line 0,0 4000,0", 1)
        Dim bars = Ents(Of BlockReference)().Where(Function(b) b.Name = "BLOCK.TC").Select(Function(b) b.Position.X).Distinct()
        Assert.Equal({5910.0}, bars)
    End Sub

    ' The 220 x 350 curved beam of Ø18 bars, the given count a face, on the drawn curve.
    Private Shared Sub DrawCurvedBeam(curve As String, bars As Integer)
        Setup()
        Draw(curve)
        Host.AddAnswers({"all"})
        VeDamCong.ChonVeDamCong(New DamCong With {.TenCK = "DC1", .SoLuongCK = 1, .H = 350, .B = 220, .Hs = 100, .Bc = 250,
            .NorlazoVeThep = 25, .SL1 = bars, .DK1 = 18, .SL2 = bars, .DK2 = 18, .DKdai = 6, .adai = 200, .Lneo = 40, .Lnoi = 30, .CVeChieuDuong = True})
    End Sub

    ' DamMatCatWPF's "Vẽ + thống kê": the section of the 220 x 300 beam at the picked point, its three
    ' bars a face 40 in from the faces (cover 25, stirrup Ø6, half a Ø18).
    <Fact>
    Public Sub Beam_section_palette_draws_the_section()
        Setup()
        Host.AddAnswers({"0,0"})
        VeDamMatCat.bwo(New DamMatCat With {.TenCK = "D1", .SoLuongCK = 1, .L = 3500, .H = 300, .B = 220, .B1 = 250, .Hs = 250, .H1 = 250, .H2 = 250,
            .NorlazoVeThep = 25, .SL1 = 3, .DK1 = 18, .SL2 = 3, .DK2 = 18, .SL3 = 3, .DK3 = 18, .SL4 = 3, .DK4 = 18, .DKdai = 6, .adai = 200,
            .SL5 = 3, .DK5 = 18, .DKdaiphinh = 6, .adaiphinh = 200, .Lneo = 40, .Lnoi = 30, .cdmai = 7800, .DamCoSan = True})
        Dim bars = Ents(Of BlockReference)().Where(Function(b) b.Name = "BLOCK.TC").Select(Function(b) b.Position).ToList()
        Assert.Equal({40.0, 110.0, 180.0}, bars.Select(Function(p) p.X).Distinct().OrderBy(Function(x) x))
        Assert.Equal({40.0, 260.0}, bars.Select(Function(p) p.Y).Distinct().OrderBy(Function(y) y))
        Assert.Contains("%%uDẦM D1 (SL: 1 L=3500)", Texts())
    End Sub

    ' DamThuHoiWPF's "Vẽ + thống kê": the raked beam of two spans, its levels from the ridge (7.80)
    ' down by the 2000 rise, its stirrups 300 - 2 x 25 long.
    <Fact>
    Public Sub Raked_beam_palette_draws_the_beam()
        Setup()
        Host.AddAnswers({"0,0"})
        VeDamThuHoi.bwq(New DamThuHoi With {.TenCK = "DTH", .SoLuongCK = 1, .Hth = 2000, .L1 = 3500, .L2 = 2500, .Hd = 300, .Bd = 220, .Bc = 250,
            .NorlazoVeThep = 25, .SL1 = 3, .DK1 = 18, .SL2 = 3, .DK2 = 18, .DK3 = 6, .a3 = 200, .Lneo = 40, .Lnoi = 30, .cdmai = 7800})
        Assert.Contains("+ 7.80", Texts())
        Assert.Contains("+ 5.80", Texts())
        Dim stirrups = Ents(Of Polyline)().Where(Function(p) p.Layer = LA_TD() AndAlso p.NumberOfVertices = 2).ToList()
        Assert.NotEmpty(stirrups)
        Assert.All(stirrups, Sub(p) Assert.Equal(250, p.Length, 6))
    End Sub

    ' DamNhieuToaDoWPF's "Vẽ + thống kê": a two-span beam from picked support points, dimensioned
    ' span by span, its stirrups 350 - 2 x 25 long.
    <Fact>
    Public Sub Multi_span_palette_draws_the_beam()
        Setup()
        Host.AddAnswers({"0,0", "5000,1000", "11000,0", "0,-5000"})
        VeDamNhieuToaDo.bwp(New DamNhieuToaDo With {.TenCK = "D2", .SoLuongCK = 1, .H = 350, .B = 220, .Hs = 100, .Bc = 250,
            .NorlazoVeThep = 25, .SL1 = 3, .DK1 = 18, .SL2 = 3, .DK2 = 18, .DKdai = 6, .adai = 200, .Lneo = 40, .Lnoi = 30, .Dam2Nhip = True})
        Dim spans = Ents(Of RotatedDimension)().Select(Function(d) Math.Round(d.Measurement)).ToList()
        Assert.True({5000.0, 6000.0, 11000.0}.All(Function(m) spans.Contains(m)))
        Dim stirrups = Ents(Of Polyline)().Where(Function(p) p.Layer = LA_TD() AndAlso p.NumberOfVertices = 2).ToList()
        Assert.NotEmpty(stirrups)
        Assert.All(stirrups, Sub(p) Assert.Equal(300, p.Length, 6))
    End Sub

    ' Support points that all stand at one level (within 500) are refused with a message.
    <Fact>
    Public Sub Multi_span_beam_needs_supports_at_two_levels()
        Setup()
        Dim said As New List(Of String)
        Ui.Answer("OK", said)
        Host.AddAnswers({"0,0", "5000,0", "11000,0"})
        VeDamNhieuToaDo.bwp(New DamNhieuToaDo With {.TenCK = "D2", .SoLuongCK = 1, .H = 350, .B = 220, .Dam2Nhip = True})
        Assert.Equal("Dầm có cao độ Y không phù hợp!", Assert.Single(said))
        Assert.Empty(Ents(Of Polyline)())
    End Sub

    ' DamNhieuToaDoWPF's "Vẽ + thống kê" on a three-span beam: the four zones at the two inner supports
    ' are placed at 100, and their labels say so (the three span zones keep adai 200).
    <Fact>
    Public Sub Three_span_beam_labels_the_support_zones_at_100()
        Setup()
        Host.AddAnswers({"0,0", "5000,1000", "10000,0", "15000,1000", "0,-5000"})
        VeDamNhieuToaDo.bwp(New DamNhieuToaDo With {.TenCK = "D3", .SoLuongCK = 1, .H = 350, .B = 220, .Hs = 100, .Bc = 250,
            .NorlazoVeThep = 25, .SL1 = 3, .DK1 = 18, .SL2 = 3, .DK2 = 18, .DKdai = 6, .adai = 200, .Lneo = 40, .Lnoi = 30, .Dam3Nhip = True})
        Assert.Equal(4, Texts().Where(Function(t) t = "%%c6a100").Count())
    End Sub

    ' DamThuHoiWPF's "Vẽ + thống kê": the bars in the two sections carry the marks their leaders show
    ' (1-1: top 1, bottom 4; 2-2: top 3, bottom 5), so the schedule counts them under those bars.
    <Fact>
    Public Sub Raked_beam_sections_mark_their_bars_as_the_leaders_do()
        Setup()
        Host.AddAnswers({"0,0"})
        VeDamThuHoi.bwq(New DamThuHoi With {.TenCK = "DTH", .SoLuongCK = 1, .Hth = 2000, .L1 = 3500, .L2 = 2500, .Hd = 300, .Bd = 220, .Bc = 250,
            .NorlazoVeThep = 25, .SL1 = 3, .DK1 = 18, .SL2 = 3, .DK2 = 18, .DK3 = 6, .a3 = 200, .Lneo = 40, .Lnoi = 30, .cdmai = 7800})
        Dim marks = Ents(Of BlockReference)().Where(Function(b) b.Name = "BLOCK.TC").
            Select(Function(b) vallavan.Mat_Bang_Dam.SteelInfor.ReadFrom(b).SH).Distinct().OrderBy(Function(m) m)
        Assert.Equal({"1", "3", "4", "5"}, marks)
    End Sub

    ' main_detail's schedule row of a round stirrup (type 6: D 80, M 50, Ø10) is 3.14 x 80 + 2 x 50 =
    ' 351 long, shorter than one lap of 40 x 10: it gets no lap, and keeps its length.
    <Fact>
    Public Sub Round_stirrup_shorter_than_a_lap_keeps_its_length()
        Setup()
        Dim lap = molThongKe2.SYS_TK_Chieu_dai_noi_chong2
        molThongKe2.SYS_TK_Chieu_dai_noi_chong2 = 40
        Try
            Add_TK_Type15_Ex_Thep_dai_tron(0, 0, 1, 80, 50, 10, 2, 1)
        Finally
            molThongKe2.SYS_TK_Chieu_dai_noi_chong2 = lap
        End Try
        Assert.Equal("351", Atts(Assert.Single(Ents(Of BlockReference)(), Function(b) b.Name = "TH.16"))("DAI"))
    End Sub
End Class
