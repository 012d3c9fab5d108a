Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan

' The footings of the vallavan plug-in: VCE_VALLAVAN (Main_coc) draws a precast pile, body and tip,
' on the AutoCAD stand-in's drawing, at the point picked from Host's answers.
<Collection("vallavan")>
Public Class FootingsTests
    Inherits DrawingTests

    ' VCE_VALLAVAN shows Main_coc; its draw button runs VE_COC once the licence check passes, which is
    ' called here on the shown form with a 6 m body of 300 x 300 and a 5 m tip.
    <Fact>
    Public Sub Precast_pile_is_drawn_at_the_picked_point()
        Dim before = Host.SpaceEntities(Db()).Count()
        Ui.OnShown(Of Main_coc)(
            Sub(f)
                For Each t In {f.txt_sl_coc_than, f.txt_sl_coc_mui, f.txt_SL_FA_than, f.txt_SL_FA_mui, f.txt_so_luoi_thep}
                    t.Text = "4"
                Next
                f.txt_Lc_than.Text = "6000" : f.txt_Lc_mui.Text = "5000"
                f.txt_Hc_than.Text = "300" : f.txt_Hc_mui.Text = "300"
                f.txt_FA_than.Text = "16" : f.txt_FA_mui.Text = "16" : f.txt_FA_dai_than.Text = "6" : f.txt_FA_dai_mui.Text = "6"
                f.txt_L1.Text = "500" : f.txt_A1.Text = "50" : f.txt_L2.Text = "1000" : f.txt_A2.Text = "100" : f.txt_L3.Text = "2000" : f.txt_A3.Text = "200"
                f.txt_cao_ma.Text = "200" : f.txt_rong_ma.Text = "100" : f.txt_day_ma.Text = "10"
                f.txt_dkm.Text = "20" : f.txt_dai_thep_mui.Text = "100" : f.txt_dai_mui_coc.Text = "300" : f.txt_dkmc.Text = "30"
                f.cCococThan.Checked = True
                Host.AddAnswers({"1000,2000"})
                f.VE_COC()
                f.Close()
            End Sub)
        Call New Main_coc().Ve_coc_ep()
        Dim drawn = Host.SpaceEntities(Db()).Skip(before).ToList()
        Dim body = drawn.OfType(Of Line)().Where(Function(l) l.Layer = LA_BT()).
            Select(Function(l) String.Format("{0},{1}-{2},{3}", l.StartPoint.X, l.StartPoint.Y, l.EndPoint.X, l.EndPoint.Y)).ToList()
        ' The 6 m body starts at the picked point: its 300 deep section runs 50 below and above the
        ' 200 high end plates (100 wide), from x = 1100 to 6900.
        Assert.Contains("1000,2000-1100,2000", body)
        Assert.Contains("1100,1950-6900,1950", body)
        Assert.Contains("6900,2250-1100,2250", body)
        Assert.Contains("7000,2000-7000,2200", body)
        ' The 5 m tip, drawn 1500 below the picked point, has the full 300 deep section too: 50 below and
        ' above its 200 high end plate, whatever the steel cover (25 by default).
        Assert.Contains("1000,450-5900,450", body)
        Assert.Contains("5900,750-1000,750", body)
    End Sub

    ' Draws a pile of 4 bodies 6 m long with a tip of the given length and end-stirrup spacing, as the
    ' window's draw button does, and returns its steel table's rows by mark.
    Private Function PileTable(tip As String, a1 As String) As Dictionary(Of String, Dictionary(Of String, String))
        Dim before = Host.SpaceEntities(Db()).Count()
        Ui.OnShown(Of Main_coc)(
            Sub(f)
                For Each t In {f.txt_sl_coc_than, f.txt_sl_coc_mui, f.txt_SL_FA_than, f.txt_SL_FA_mui, f.txt_so_luoi_thep}
                    t.Text = "4"
                Next
                f.txt_Lc_than.Text = "6000" : f.txt_Lc_mui.Text = tip
                f.txt_Hc_than.Text = "300" : f.txt_Hc_mui.Text = "300"
                f.txt_FA_than.Text = "16" : f.txt_FA_mui.Text = "16" : f.txt_FA_dai_than.Text = "6" : f.txt_FA_dai_mui.Text = "6"
                f.txt_L1.Text = "500" : f.txt_A1.Text = a1 : f.txt_L2.Text = "1000" : f.txt_A2.Text = "100" : f.txt_L3.Text = "2000" : f.txt_A3.Text = "200"
                f.txt_cao_ma.Text = "200" : f.txt_rong_ma.Text = "100" : f.txt_day_ma.Text = "10"
                f.txt_dkm.Text = "20" : f.txt_dai_thep_mui.Text = "100" : f.txt_dai_mui_coc.Text = "300" : f.txt_dkmc.Text = "30"
                f.cCococThan.Checked = True
                Host.AddAnswers({"1000,2000"})
                f.VE_COC()
                f.Close()
            End Sub)
        Call New Main_coc().Ve_coc_ep()
        Return Host.SpaceEntities(Db()).Skip(before).OfType(Of BlockReference)().Select(Function(b) Atts(b)).
            Where(Function(a) a.ContainsKey("SH")).ToDictionary(Function(a) a("SH"))
    End Function

    ' The same pile's steel table. The tip's six stirrup groups over its 5 m draw 17, 8, 4, 4, 8 and
    ' 15 + 1 spaces, 58 lines with the one at the point; row 2 bills them less the line and the 4 mesh
    ' sheets at its one plate end (53), as row 9 bills the body's 58 less those at both ends (48).
    ' Row 12 bills 4 joint plates for each of the 4 bodies.
    <Fact>
    Public Sub Precast_pile_table_bills_the_tip_stirrups_drawn_in_the_tip()
        Dim rows = PileTable("5000", "50")
        Assert.Equal("53", rows("2")("SL1"))
        Assert.Equal("48", rows("9")("SL1"))
        Assert.Equal("16", rows("12")("SLA"))
    End Sub

    ' A 1 m tip with end stirrups at 150: its last group, a sixth of the tip less the 100 wide plate (67),
    ' is under half a spacing and still takes one stirrup space. Row 2 bills the tip's 1 + 2 + 1 + 1 + 2 + 1
    ' spaces and the line at the point, less the 4 mesh sheets at its plate end.
    <Fact>
    Public Sub Precast_pile_with_a_short_tip_is_drawn_with_its_table()
        Dim rows = PileTable("1000", "150")
        Assert.Equal("5", rows("2")("SL1"))
    End Sub

    ' A single footing's take-off (TKL_Mong_Don) on a 1500 x 1200 base with a 200 x 800 neck: base
    ' 0.54, neck 0.08 and the sloped part, whose middle term pairs X with X:
    ' 0.6/6*(1.8 + (1.5+0.3)*(1.2+0.9) + 0.9*0.3).
    <Fact>
    Public Sub Single_footing_concrete_pairs_the_neck_sides_with_the_base_sides()
        Dim md As New mdl_class_CauKien.Mong_Don_New("M1", 1, 100, 1500, 1200, 300, 600, 500, 200, 800, 0, 0, 0, 0, 0, 0)
        md.KL_MD_NEW()
        Assert.Equal(1.205D, Math.Round(md.BT_md, 4))
    End Sub
End Class
