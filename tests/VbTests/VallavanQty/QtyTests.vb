Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan
Imports vallavan.DuToan
Imports Xl = Microsoft.Office.Interop.Excel

' Quantities and estimates of the vallavan plug-in, run on the AutoCAD stand-in's drawing
' as the runner runs them: prompts are answered from Host's answer list.
<Collection("vallavan")>
Public Class QtyTests
    Inherits DrawingTests


    Private Shared Function Texts() As List(Of String)
        Return Host.SpaceEntities(Db()).OfType(Of DBText)().Select(Function(t) t.TextString).ToList()
    End Function

    ' TKAF_VALLAVAN: one row per layer, sorted by name, whose field sums the areas of that layer's shapes.
    <Fact>
    Public Sub TKAF_draws_one_area_field_row_per_layer_in_name_order()
        Draw("layer TUONG 3", "layer SAN 1", "pline 0,0 4000,0 4000,3000 0,3000 closed layer=TUONG",
             "circle 10000,0 1000 layer=SAN", "pline 0,5000 2000,5000 2000,6000 0,6000 closed layer=SAN", "line 0,0 5,5 layer=SAN")
        Host.AddAnswers({"all", "0,-5000"})
        Call New Cmd_TKAF().Execute()

        Dim rows = Texts().Where(Function(t) t.StartsWith("S=")).ToList()
        Assert.Equal(2, rows.Count)
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(rows(0), "\.Area>%").Count)
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(rows(1), "\.Area>%").Count)
        Assert.StartsWith("S=%<\AcExpr (0+%<\AcObjProp Object(%<\_ObjId ", rows(0))
        Assert.EndsWith(")*0.00000100 \f ""%lu2%pr3"">% m2", rows(0))
        Dim names = Texts()
        Assert.True(names.IndexOf("SAN") < names.IndexOf("TUONG"))
        Assert.Equal({"REGEN" & vbCr}, Host.TakeQueued())
    End Sub

    ' TKLF_VALLAVAN: each curve adds the length its type has (arc length, circumference, length).
    <Fact>
    Public Sub TKLF_sums_each_curve_by_the_length_of_its_type()
        Draw("layer THEP 2", "line 0,0 1000,0 layer=THEP", "circle 5000,0 500 layer=THEP", "arc 0,5000 500 0 90 layer=THEP")
        Host.AddAnswers({"all", "0,-5000"})
        Call New Cmd_TKLF().Execute()

        Dim row = Texts().Single(Function(t) t.Contains("AcExpr"))
        Assert.Contains(").Length>%", row)
        Assert.Contains(").Circumference>%", row)
        Assert.Contains(").ArcLength>%", row)
    End Sub

    ' A cancelled selection draws nothing.
    <Fact>
    Public Sub TKAF_cancelled_selection_draws_nothing()
        Draw("circle 0,0 100")
        Host.AddAnswers({"esc"})
        Call New Cmd_TKAF().Execute()
        Assert.Empty(Texts())
    End Sub

    ' TESTQTO: the solid's QTO XData is read back and the concrete and formwork are computed from it.
    <Fact>
    Public Sub TESTQTO_computes_the_quantities_of_a_column_solid_from_its_xdata()
        Dim solid As New Solid3d()
        Using tr = Db().TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(Db().CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ms.AppendEntity(solid)
            tr.AddNewlyCreatedDBObject(solid, True)
            QtoXdataConsts.WriteQtoXdata(solid, QtoXdataConsts.TYPE_COLUMN, "300|400|3000|0|120000")
            tr.Commit()
        End Using
        Host.AddAnswers({"pick 1"})
        Dim said = Output(Sub() Call New CmdDebugQto().TestQto())

        Assert.Contains("[TESTQTO] Type: column, RawData: 300|400|3000|0|120000", said)
        Dim r = QtoCalculator.Calculate(New QtoXdataConsts.QtoData With {.TypeKey = "column", .RawData = "300|400|3000|0|120000"})
        Assert.Equal(0.36, r.BeTong, 6)
        Assert.Equal(4.2, r.VanKhuon, 6)
        Assert.Contains("[TESTQTO] Calc -> BT: " & r.BeTong & ", VK: " & r.VanKhuon, said)
    End Sub

    ' A round column (4th value not 0) takes the circle's section; too few values or an unknown type give Nothing.
    <Fact>
    Public Sub Qto_round_column_short_data_and_unknown_type()
        Dim round = QtoCalculator.Calculate(New QtoXdataConsts.QtoData With {.TypeKey = "column", .RawData = "400|400|3000|1|0"})
        Assert.Equal(Math.PI * 0.2 * 0.2 * 3, round.BeTong, 6)
        Assert.Equal(Math.PI * 0.4 * 3, round.VanKhuon, 6)
        Assert.Null(QtoCalculator.Calculate(New QtoXdataConsts.QtoData With {.TypeKey = "beam", .RawData = "200|400|5000"}))
        Assert.Null(QtoCalculator.Calculate(New QtoXdataConsts.QtoData With {.TypeKey = "roof", .RawData = "1|2|3|4|5"}))
    End Sub

    ' The estimate: norms, prices and quantities from the shipped files; the unit price is the norm's
    ' materials, labour and machines at the price list, raised by the indirect cost, profit and VAT.
    <Fact>
    Public Sub Estimate_prices_the_quantities_from_the_norm_and_price_files()
        Dim dms = TaiFileDinhMuc.TaiFile()
        Dim dgt = TaiFileDinhMuc.TaiFileGiaThang()
        Dim dkl = TaiFileDinhMuc.TaiFileKhoiLuong()

        TinhDonGia.Calculate(dkl, dms, dgt, 5, 6, 10)

        Dim bt = dkl.Single(Function(x) x.MaHieu = "DM.008")
        Dim direct = 1.025 * 1350000 + 0.5 * 300000 + 0.02 * 2500000
        Assert.Equal(direct * 1.05 * 1.06 * 1.1, bt.DonGia, 3)
        Assert.Equal(bt.DonGia * 6.4, bt.ThanhTien, 3)
        Assert.Equal(6.4 * 1.025, bt.VLNCM.Single(Function(x) x.MaHieu = "V.BT250").KhoiLuong, 6)
        Dim labour = dgt.Single(Function(x) x.MaHieu = "NC")
        Assert.Equal(12.5 * 0.5 + 1.2 * 0.5 + 6.4 * 0.5, labour.KhoiLuong, 6)
        Assert.Equal(labour.KhoiLuong * 300000, labour.ThanhTien, 3)
    End Sub

    ' A resource of the norms that the price list lacks is added to the list at no price.
    <Fact>
    Public Sub Estimate_adds_unpriced_resources_to_the_price_list()
        Dim dms = TaiFileDinhMuc.TaiFile()
        Dim dgt = TaiFileDinhMuc.TaiFileGiaThang().Where(Function(x) x.MaHieu <> "M.MAY").ToList()
        Dim dkl = TaiFileDinhMuc.TaiFileKhoiLuong()
        TinhDonGia.Calculate(dkl, dms, dgt, 0, 0, 0)

        Dim machine = dgt.Single(Function(x) x.MaHieu = "M.MAY")
        Assert.Equal(0, machine.GiaThang)
        Assert.Equal(12.5 * 0.02 + 6.4 * 0.02, machine.KhoiLuong, 6)
        Assert.Equal(12.5 * 0.5 * 300000, dkl(0).ThanhTien, 3)
    End Sub

    ' Norms that share a code are told apart by their names, read without Vietnamese marks.
    <Fact>
    Public Sub Estimate_tells_norms_of_one_code_apart_by_name()
        Dim nc As New DinhMuc With {.MaHieu = "NC", .DM = 1, .HeSo = 1}
        Dim dms As New List(Of DinhMuc) From {
            New DinhMuc With {.MaHieu = "AF.1", .TenCongViec = "Bê tông móng", .VLNCM = New List(Of DinhMuc) From {nc}},
            New DinhMuc With {.MaHieu = "AF.1", .TenCongViec = "Bê tông cột", .VLNCM = New List(Of DinhMuc) From {New DinhMuc With {.MaHieu = "NC", .DM = 2, .HeSo = 1}}}}
        Dim dgt As New List(Of DinhMuc) From {New DinhMuc With {.MaHieu = "NC", .GiaThang = 100}}
        Dim dkl As New List(Of DinhMuc) From {New DinhMuc With {.MaHieu = "af.1", .TenCongViec = "BE TONG COT", .KhoiLuong = 3}}
        TinhDonGia.Calculate(dkl, dms, dgt, 0, 0, 0)
        Assert.Equal(200, dkl(0).DonGia, 6)
        Assert.Equal(600, dkl(0).ThanhTien, 6)
    End Sub

    ' A price list that holds one code twice prices the norm from the code's first entry, and grows no
    ' further entry for it.
    <Fact>
    Public Sub Estimate_prices_a_code_listed_twice_from_its_first_entry()
        Dim dms As New List(Of DinhMuc) From {
            New DinhMuc With {.MaHieu = "AF.1", .TenCongViec = "Bê tông móng", .VLNCM = New List(Of DinhMuc) From {New DinhMuc With {.MaHieu = "NC", .DM = 2, .HeSo = 1}}}}
        Dim dgt As New List(Of DinhMuc) From {New DinhMuc With {.MaHieu = "NC", .GiaThang = 100}, New DinhMuc With {.MaHieu = "NC", .GiaThang = 300}}
        Dim dkl As New List(Of DinhMuc) From {New DinhMuc With {.MaHieu = "AF.1", .TenCongViec = "Bê tông móng", .KhoiLuong = 3}}
        TinhDonGia.Calculate(dkl, dms, dgt, 0, 0, 0)
        Assert.Equal(200, dkl(0).DonGia, 6)
        Assert.Equal(2, dgt.Count)
    End Sub

    ' Quantities given in order are paired with the norms by position, on copies of the norms.
    <Fact>
    Public Sub Quantities_pair_with_copies_of_the_norms_by_position()
        Dim dms = TaiFileDinhMuc.TaiFile()
        Dim dkl = TaiFileDinhMuc.TaiFileKhoiLuong(dms, New List(Of Double) From {2, 3})
        Assert.Equal({"DM.001", "DM.002"}, dkl.Select(Function(x) x.MaHieu))
        Assert.Equal({2.0, 3.0}, dkl.Select(Function(x) x.KhoiLuong))
        Assert.Equal(0, dms(0).KhoiLuong)
    End Sub

    ' The quantity grid goes to a new Excel workbook, cell by cell, with its first row as a bold header.
    <Fact>
    Public Sub Quantity_grid_is_exported_to_a_new_workbook()
        Using grid As New Windows.Forms.DataGridView()
            grid.AllowUserToAddRows = False
            For i = 1 To 12
                grid.Columns.Add("c" & i, "c" & i)
            Next
            grid.Rows.Add("STT", "Mã hiệu", "Nội dung", "Đơn vị", "Khối lượng")
            grid.Rows.Add("1", "DM.008", "Bê tông móng", "m3", "6.4")
            mdl_dung_chung_du_toan.Xuat_tl_excel_New251224(grid)
        End Using

        Dim ws = CType(Xl.Application.Running.ActiveWorkbook.Worksheets(1), Xl.Worksheet)
        Assert.Equal("DM.008", ws.Cells(2, 2).Value)
        Assert.Equal("6.4", ws.Cells(2, 5).Value)
        Assert.Equal(True, ws.Cells(1, 3).Font.Bold)
        Assert.True(Xl.Application.Running.Visible)
    End Sub

    ' The beam take-off of the beam shop (frmKLDamShop): in a three-span beam whose first span is the
    ' taller at its joint with the second, that joint's length goes to the first span's sides.
    <Fact>
    Public Sub Beam_takeoff_gives_the_first_joint_to_the_taller_first_span()
        Dim dam As New Shop_Thep_Dam.DamBT()
        For Each h In {500.0, 400.0, 400.0}
            dam.Nhips.Add(New Shop_Thep_Dam.NhipInfor With {.TenDam = "D1", .SL = 1, .L = 5000, .B = 200, .H = h, .HS = 100, .G1 = 300, .G2 = 300})
        Next
        Using f As New frmKLDamShop()
            f.Lay_khoi_luong_MB(New List(Of Shop_Thep_Dam.DamBT) From {dam}, Nothing)
            ' (5600*2*400 + 5000*200) + (5000*2*300 + 5000*200) + (5600*2*300 + 5000*200) mm²
            Assert.Equal(13.84, f.DKL(64).KhoiLuong, 6)
        End Using
    End Sub

    ' The schedule's splice correction (molThongKe2) on a Ø12 bar 300 long, shorter than its lap of
    ' 40 x 12 = 480: no splice is added and none taken off, so it keeps its 300.
    <Fact>
    Public Sub Splice_correction_keeps_a_bar_shorter_than_its_lap()
        Dim lap = molThongKe2.SYS_TK_Chieu_dai_noi_chong2
        molThongKe2.SYS_TK_Chieu_dai_noi_chong2 = 40
        Try
            Assert.Equal(300D, CDec(molThongKe2.Hieu_Chinh_Chieu_Dai(300D, 12D)))
        Finally
            molThongKe2.SYS_TK_Chieu_dai_noi_chong2 = lap
        End Try
    End Sub
End Class
