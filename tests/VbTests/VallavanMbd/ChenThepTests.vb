Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' ChenThepWPF's buttons store the window's boxes in sys_ChenThep and send CDD/CTD/KHT_VALLAVAN
' (ChenThepCommands), which ask for the points and draw through cls_ChenThep. WPF does not run here,
' so each test stores the boxes as the button does and runs the command.
<Collection("vallavan")>
Public Class ChenThepTests
    Inherits DrawingTests

    <Fact>
    Public Sub CDD_draws_the_bars_and_the_tie_of_the_window_in_the_picked_rectangle()
        Draw("layer " & mdl_setup_sxcad.LA_TD())
        Khoi_Tao_sxcad()
        With ChenThepCommands.sys_ChenThep
            .TenCK = "C1" : .KHThep = "1" : .SLCK = 1 : .H = 3000 : .LoaiThep = 0 : .DK = 20
            .SL_A = 1 : .SLX = 3 : .SLY = 4 : .SoLe = 0 : .CoDai = 1
            .LoaiDai = 0 : .KHDai = "2" : .DK_Dai = 8 : .a_Dai = "200" : .bv = 25 : .MocThep = 0
        End With
        Host.AddAnswers({"0,0", "400,600"})
        ChenThepCommands.ChenThepDocDai()
        Dim drawn = Ents(Of Entity)()
        Dim bars = drawn.OfType(Of BlockReference)().Select(Function(b) b.Position).ToList()
        Assert.Equal(10, bars.Count)
        Assert.Contains(New Point3d(38, 38, 0), bars)
        Assert.Contains(New Point3d(362, 562, 0), bars)
        Assert.DoesNotContain(bars, Function(p) p.X > 40 AndAlso p.X < 360 AndAlso p.Y > 40 AndAlso p.Y < 560)
        Dim tie = vallavan.Mat_Bang_Dam.SteelInfor.ReadFrom(drawn.OfType(Of Polyline)().Single())
        Assert.Equal({"TH.14", "600", "400"}, {tie.Block, tie.L1, tie.L2})
    End Sub

    ' One hooked bar (TH.6) across the wall and four along it: the four stand on the first bar's X.
    <Fact>
    Public Sub CDD_draws_a_single_bar_across_at_its_edge()
        Khoi_Tao_sxcad()
        With ChenThepCommands.sys_ChenThep
            .TenCK = "V1" : .KHThep = "1" : .SLCK = 1 : .H = 3000 : .LoaiThep = 2 : .DK = 20
            .SL_A = 1 : .SLX = 1 : .SLY = 4 : .SoLe = 0 : .CoDai = 0 : .bv = 25 : .MocThep = 200
        End With
        Host.AddAnswers({"0,0", "400,600"})
        ChenThepCommands.ChenThepDocDai()
        Assert.Equal(Enumerable.Repeat(38.0, 4), Ents(Of BlockReference)().Select(Function(b) b.Position.X))
    End Sub

    ' VeTamDanWPF's "Vẽ + thống kê" (Ve_TamDan, behind the licence check): in the section of a two-layer
    ' panel, the top bars 3 and 4 take the top layer's diameter and count (Ø8 a100), not the bottom's.
    <Fact>
    Public Sub Panel_section_draws_the_top_bars_of_the_top_layer()
        Khoi_Tao_sxcad()
        Ve_TamDan.VeMatCatDan(New VeTamDan With {.TenCK = "TD1", .SoLuongCK = 1, .Btd = 800, .Ltd = 1200, .Htd = 100, .NorlazoVeThep = 25,
            .DKx = 10, .ax = 200, .DKy = 10, .ay = 200, .DKxt = 8, .axt = 100, .DKyt = 8, .ayt = 100, .cco2lopthep = True, .Tylebanve = 30}, 0, 0)
        Dim bars = Ents(Of Entity)().Select(Function(e) vallavan.Mat_Bang_Dam.SteelInfor.ReadFrom(e)).Where(Function(i) i IsNot Nothing).ToList()
        Dim top = bars.Where(Function(i) i.SH = "3" OrElse i.SH = "4").ToList()
        Assert.NotEmpty(top)
        Assert.All(top, Sub(i) Assert.Equal("8", i.DK))
    End Sub
End Class
