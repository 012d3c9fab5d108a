Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Shop_Thep_Dam

' The shop drawings (Shop_Thep_Dam, Shop_Thep_BatKy, clsThepCoKhoangRai) on the AutoCAD stand-in's drawing.
' The commands keep their windows (WPF, which Mono cannot load) in shared fields, so the tests call what they call.
<Collection("vallavan")>
Public Class ShopThepDamTests
    Inherits DrawingTests

    Private Shared Function Pline(ParamArray pts As Point2d()) As Polyline
        Dim pl As New Polyline()
        For i = 0 To pts.Length - 1
            pl.AddVertexAt(i, pts(i), 0, 0, 0)
        Next
        Return pl
    End Function

    ' ThongKeThepBatKy_VALLAVAN: a label "mark-count φ diameter L=length" gives each value in the mode that names them.
    <Fact>
    Public Sub BatKy_label_gives_mark_count_diameter_and_length()
        Dim r = vallavan.Shop_Thep_BatKy.AnalyzerBatKy.ParseSteelText("3-2%%c20 L=5000", "SH-SLφDK-L")
        Assert.Equal("3", r.SH)
        Assert.True(r.HasSH)
        Assert.Equal(2, r.SL)
        Assert.Equal(20, r.DK)
        Assert.Equal(5000.0, r.L)
        Assert.True(r.HasL)
    End Sub

    ' In the automatic mode the length is the last of three or more numbers when it is above 100; a label without
    ' a diameter symbol keeps one bar and no diameter.
    <Fact>
    Public Sub BatKy_automatic_mode_takes_the_last_number_as_length()
        Dim r = vallavan.Shop_Thep_BatKy.AnalyzerBatKy.ParseSteelText("6%%c18 a200 6000", "Tự động")
        Assert.Equal(6, r.SL)
        Assert.Equal(18, r.DK)
        Assert.Equal(6000.0, r.L)
        Assert.False(r.HasSH)
        Dim none = vallavan.Shop_Thep_BatKy.AnalyzerBatKy.ParseSteelText("A-A", "Tự động")
        Assert.Equal(1, none.SL)
        Assert.Equal(0, none.DK)
        Assert.False(none.HasL)
    End Sub

    ' CutSteelAuto_vallaVan: beam lines within twice the distance of each other (chains included) make one beam.
    <Fact>
    Public Sub GroupByDist_puts_near_lines_in_one_beam()
        Dim a As New Line(New Point3d(0, 0, 0), New Point3d(1000, 0, 0))
        Dim b As New Line(New Point3d(1900, 0, 0), New Point3d(2500, 0, 0))
        Dim c As New Line(New Point3d(3400, 300, 0), New Point3d(4000, 300, 0))
        Dim far As New Line(New Point3d(9000, 0, 0), New Point3d(9500, 0, 0))
        Dim groups = GroupObjects.GroupByDist(New List(Of Line) From {a, far, c, b}, 500)
        Assert.Equal(2, groups.Count)
        Assert.Equal({a, b, c}, groups(0))
        Assert.Equal({far}, groups(1))
    End Sub

    ' The top bars of a beam are those wholly above it, each turned to start at the beam's lower-left end; bars of
    ' the same length and end X make one group, highest first.
    <Fact>
    Public Sub Top_bars_are_split_off_and_like_bars_grouped()
        Dim dam As New DamBT With {.Goi = New Goi With {.Extents = New Extents3d(New Point3d(0, 0, 0), New Point3d(6000, 500, 0))}}
        Dim top1 = Pline(New Point2d(6000, 600), New Point2d(0, 600))
        Dim top2 = Pline(New Point2d(0, 650), New Point2d(6000, 650))
        Dim shortTop = Pline(New Point2d(0, 700), New Point2d(3000, 700))
        Dim bottom = Pline(New Point2d(0, -50), New Point2d(6000, -50))
        Dim tops = CatThanhthep.TachthepTren(New List(Of Polyline) From {top1, bottom, top2, shortTop}, dam)
        Assert.Equal({top1, top2, shortTop}, tops)
        Assert.Equal(New Point3d(0, 600, 0), top1.StartPoint)
        Dim groups = CatThanhthep.GomthepGiongnhau(tops)
        Assert.Equal(2, groups.Count)
        Assert.Equal({top2, top1}, groups(0))
        Assert.Equal({shortTop}, groups(1))
    End Sub

    ' A curve whose end point stops short of another is near it within the distance given (20 unless passed).
    <Fact>
    Public Sub Curve_ending_short_of_another_is_near_within_the_given_distance()
        Dim cv As New Line(New Point3d(0, 0, 0), New Point3d(1000, 0, 0))
        Dim pl As New Line(New Point3d(500, 300, 0), New Point3d(500, 15, 0))
        Assert.True(AnalyzerSteels.IntersectOrNearThan(cv, pl))
        Assert.False(AnalyzerSteels.IntersectOrNearThan(cv, pl, 12))
    End Sub

    ' Two cuts clash within the lap plus half the safety distance; with no lap the safety distance is the least.
    <Fact>
    Public Sub Cuts_clash_within_the_lap_and_half_the_safety_distance()
        Dim lap = CutSteelJig.OverLapSteel
        Try
            CutSteelJig.OverLapSteel = 30
            Assert.Equal(350.0, CatThanhthep.NguongTrungMach(300, 100))
            Assert.True(CBool(CatThanhthep.Any(New HashSet(Of Double) From {1000}, 1349, 300, 100)))
            Assert.False(CBool(CatThanhthep.Any(New HashSet(Of Double) From {1000}, 1351, 300, 100)))
            CutSteelJig.OverLapSteel = 0
            Assert.Equal(200.0, CatThanhthep.NguongTrungMach(50, 200))
        Finally
            CutSteelJig.OverLapSteel = lap
        End Try
    End Sub

    ' ONKR_SXCAD / OFFKR_SXCAD: the RANGE property of every bar block (name with "thep-loai", here the setup template's
    ' slab bar) is switched; other blocks (KHAC, a dynamic block of the user's drawing) keep theirs.
    <Fact>
    Public Sub OnOff_KhoangRai_switches_the_range_of_bar_blocks_only()
        vallavan.mdl_setup_sxcad.Khoi_Tao_sxcad()
        Def("KHAC", "line 0,0 100,0", "dynprop RANGE OFF")
        Draw("insert ""THEP-LOAI 1"" 0,0", "insert KHAC 500,0")
        Call New vallavan.clsThepCoKhoangRai().OnKhoangRai()
        Dim range = Function(name As String) Ents(Of BlockReference)().Single(Function(b) b.Name = name).DynamicBlockReferencePropertyCollection.
            Cast(Of DynamicBlockReferenceProperty)().Single(Function(p) p.PropertyName = "RANGE").Value
        Assert.Equal("ON", range("THEP-LOAI 1"))
        Assert.Equal("OFF", range("KHAC"))
        Call New vallavan.clsThepCoKhoangRai().OffKhoangRai()
        Assert.Equal("OFF", range("THEP-LOAI 1"))
    End Sub

    ' DatLaiSoHieuThep_vallaVan: bar marks sort by their padded parts, so "2.10" comes after "2.9".
    <Fact>
    Public Sub Bar_marks_sort_by_their_numbered_parts()
        Dim key = Function(sh As String) DatLaiSoHIeuThepMdl.GetInteger(sh) & DatLaiSoHIeuThepMdl.GetInteger(sh, 1) & DatLaiSoHIeuThepMdl.GetInteger(sh, 2)
        Assert.Equal("002010000", key("2.10"))
        Assert.Equal({"2.9", "2.10", "10.1"}, {"10.1", "2.10", "2.9"}.OrderBy(key))
    End Sub

    ' STVeThep_VALLAVAN: the picked mark text names the bar; of a two-bar label the pair nearer the pick is taken.
    <Fact>
    Public Sub Picked_mark_and_label_give_the_bar_nearer_the_pick()
        Draw("text 0,0 100 5", "text 0,500 100 2%%c16,3%%c20")
        AcStandIn.Host.AddAnswers({"pick 1", "pick 2 2000,600"})
        Dim item = cmdAddSteelManual.GetSteelItem(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor)
        Assert.Equal({"5", "3", "20"}, {item.SH, CStr(item.SL), CStr(item.DK)})
        AcStandIn.Host.AddAnswers({"pick 1", "pick 2 0,600"})
        item = cmdAddSteelManual.GetSteelItem(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor)
        Assert.Equal({"5", "2", "16"}, {item.SH, CStr(item.SL), CStr(item.DK)})
    End Sub

    ' STVeThep_VALLAVAN: a label inside a block placed elsewhere is read the same, in the block's own coordinates.
    <Fact>
    Public Sub Picked_label_in_a_placed_block_gives_the_bar_nearer_the_pick()
        Def("NHAN", "text 0,0 100 2%%c16,3%%c20")
        Draw("text 0,0 100 5", "insert NHAN 10000,500")
        AcStandIn.Host.AddAnswers({"pick 1", "pick 2/1 10000,600"})
        Dim item = cmdAddSteelManual.GetSteelItem(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor)
        Assert.Equal({"5", "2", "16"}, {item.SH, CStr(item.SL), CStr(item.DK)})
    End Sub

    ' The force zones drawn for a beam (DrawMienluc): zones on both sides of a support whose width fills the gap between
    ' them become one, and the last zone reaches the beam's end even when it is merged.
    <Fact>
    Public Sub Zones_merged_across_the_last_support_reach_the_beam_end()
        Dim zones As New List(Of Mienchiuluc) From {New Mienchiuluc With {.Start = 0, .End = 1000},
            New Mienchiuluc With {.Start = 1300, .End = 5000}, New Mienchiuluc With {.Start = 5400, .End = 8000}}
        Dim supports As New List(Of Goi) From {New Goi With {.Extents = New Extents3d(New Point3d(5000, 0, 0), New Point3d(5400, 500, 0))}}
        Dim merged = MienChiuLucExts.CombineEx0(zones, supports, New Extents3d(New Point3d(-200, 0, 0), New Point3d(8200, 500, 0)))
        Assert.Equal({"-200-1000", "1300-8200"}, merged.Select(Function(m) $"{m.Start}-{m.End}"))
    End Sub

    ' XTK_SXCAD / DatLaiSoHieuThep_vallaVan: the schedule puts one row block per bar of a member under its header, each
    ' row as high as its shape's label (90 for TH.2), with the bar's values in the row and the member's in the header
    ' (the setup template's blocks, which the schedule loads first).
    <Fact>
    Public Sub Schedule_lists_a_members_bars_under_its_header()
        Dim ck As New vallavan.Tao_Thep.CauKienInfor With {.TenCK = "D1", .SoluongCK = "3", .Steels = New List(Of vallavan.Tao_Thep.SteelInfor) From {
            New vallavan.Tao_Thep.SteelInfor With {.Block = "TH.2", .SH = "1", .DK = "16", .DAI = "3000", .SL1 = "2", .SLA = "6"},
            New vallavan.Tao_Thep.SteelInfor With {.Block = "TH.2", .SH = "2", .DK = "20", .DAI = "5000", .SL1 = "1", .SLA = "3"}}}
        vallavan.Tao_Thep.CauKienInforExts.DrawTable(New List(Of vallavan.Tao_Thep.CauKienInfor) From {ck}, New Point3d(0, 0, 0))
        Dim att = Function(b As BlockReference, tag As String) vallavan.Tao_Thep.BlockReferenceExtensions.Attribute(b, tag)
        Dim rows = Ents(Of BlockReference)().Where(Function(b) b.Name = "TH.2").ToList()
        Assert.Equal({New Point3d(150, -320, 0), New Point3d(150, -410, 0)}, rows.Select(Function(b) b.Position))
        Assert.Equal({"1", "16", "6"}, {att(rows(0), "SH"), att(rows(0), "DK"), att(rows(0), "SLA")})
        Assert.Equal("2", att(rows(1), "SH"))
        Dim head = Ents(Of BlockReference)().Single(Function(b) b.Name = "B.BangDauCK")
        Assert.Equal({"D1", "SL: 3"}, {att(head, "TenCK"), att(head, "SoluongCK")})
    End Sub

    ' CutSteelLienTuc_VALLAVAN: a bar longer than the stock length is cut into stock pieces that lap by the factor times
    ' its diameter (30 x 20 = 600): 30000 gives 0-11700, 11100-22800 and 22200-30000, every other piece drawn 50 higher.
    <Fact>
    Public Sub Continuous_bar_is_cut_into_lapping_stock_pieces()
        Dim stock = CutSteelJig.MaxSteel
        Try
            CutSteelJig.MaxSteel = 11700
            Dim bar = Pline(New Point2d(0, 0), New Point2d(30000, 0))
            Dim pieces = CutSteelLienTucMdl.CatThanhThepLienTuc(New List(Of Polyline) From {bar}, New List(Of SteelItem) From {New SteelItem With {.DK = 20, .SL = 2}})(0)
            Assert.Equal({"0,11700,50", "11100,22800,0", "22200,30000,50"},
                         pieces.Select(Function(p) $"{Math.Round(p.StartPoint.X)},{Math.Round(p.EndPoint.X)},{Math.Round(p.StartPoint.Y)}"))
        Finally
            CutSteelJig.MaxSteel = stock
        End Try
    End Sub

    ' Bars of one shape (diameter, length, block, legs) share a mark; a new shape takes the next one.
    <Fact>
    Public Sub Continuous_bars_of_one_shape_share_a_mark()
        CutSteelLienTucMdl.ResetSHLienTuc()
        Dim st As New vallavan.Mat_Bang_Dam.SteelInfor With {.DK = "20", .Block = "TH.1"}
        Dim name = "5"
        Assert.Equal("5", CutSteelLienTucMdl.LaySHLienTuc(st, Pline(New Point2d(0, 0), New Point2d(6000, 0)), name))
        Assert.Equal("5", CutSteelLienTucMdl.LaySHLienTuc(st, Pline(New Point2d(0, 500), New Point2d(6000, 500)), name))
        Assert.Equal("6", CutSteelLienTucMdl.LaySHLienTuc(st, Pline(New Point2d(0, 0), New Point2d(7000, 0)), name))
        Assert.Equal("7", name)
    End Sub

    ' AnalyzerLayer_VALLAVAN reads a block's attributes as texts through ShopThepExts.BurstDBS: each
    ' text keeps its attribute's layer, which the layer filters look for.
    <Fact>
    Public Sub BurstDBS_keeps_the_attribute_layer_on_its_text()
        Draw("block SH_TAG", "attdef MARK 0,0 100 ""A1"" layer=SH_TEXT", "endblock", "insert SH_TAG 1000,0 MARK=T2")
        Dim br = Ents(Of BlockReference)().Single()

        Dim txt = vallavan.ShopThepExts.BurstDBS(br).OfType(Of DBText)().Single(Function(x) x.TextString = "T2")

        Assert.Equal("SH_TEXT", txt.Layer)
    End Sub
End Class
