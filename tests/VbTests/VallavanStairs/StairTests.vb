Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' The stairs: VCT_VALLAVAN's "Xuất bản vẽ" draws the stair (Ve_Thang_Bo, behind the licence
' check) at the picked point; its plan outline carries the THANG_BO data the quantities read back.
<Collection("vallavan")>
Public Class StairTests
    Inherits DrawingTests

    Public Sub New()
        Khoi_Tao_sxcad()
    End Sub

    Private Shared Function Outline() As Polyline
        Return Ents(Of Polyline)().Single(Function(p) p.GetXDataForApplication("THANG_BO") IsNot Nothing)
    End Function

    ' The stepped concrete outlines of the section, flight by flight (they start at their foot).
    Private Shared Function Flights() As List(Of Polyline)
        Return Ents(Of Polyline)().Where(Function(p) p.Layer = "LA.BT" AndAlso p.Closed AndAlso p.NumberOfVertices > 4).OrderBy(Function(p) p.StartPoint.X).ToList()
    End Function

    Private Shared Sub Ve(setup As Action(Of main_thang))
        Host.AddAnswers({"1000,0"})
        Using f As New main_thang
            setup(f)
            f.Ve_Thang_Bo()
        End Using
    End Sub

    ' The dialog's defaults (type 2: flights of 1500, 1200 and 900 rise, steps of 150; L2* follows L2): three
    ' flights of 10, 8 and 6 steps, and an outline whose data gives back the form's sizes.
    <Fact>
    Public Sub Stair_outline_reads_back_the_form_sizes_and_steel()
        Ve(Sub(f) f.Ten_Thang.Text = "TB1")
        Dim t = New ThangInfo(Outline())
        Assert.Equal({2700.0, 2700.0, 1200.0, 1200.0, 1500.0, 1500.0, 1500.0, 900.0, 1200.0, 120.0}, {t.L2, t.L22, t.L3, t.B1, t.B2, t.B3, t.H1, t.H2, t.H3, t.Hb})
        Assert.InRange(t.thep, 50.0, 1000.0)
        Dim q = t.ToThang_bo()
        ' sqrt(2.7² + 1.5²)*1.2 + sqrt(2.7² + 0.9²)*1.5 + (1.2+1.5+1.5)*1.2, times 0.12 of slab.
        Assert.Equal(Math.Round((Math.Sqrt(2.7 ^ 2 + 1.5 ^ 2) * 1.2 + Math.Sqrt(2.7 ^ 2 + 0.9 ^ 2) * 1.5 + 4.2 * 1.2) * 0.12, 6), Math.Round(CDbl(q.BT1), 6))
        Dim fl = Flights()
        Assert.Equal({23, 19, 15}, fl.Select(Function(p) p.NumberOfVertices).ToArray())
        Assert.Equal(New Point3d(1000 + 1500, 0, 0), fl(0).StartPoint)
        ' The last flight ends on the upper floor: 1500 + 1200 + 900 up.
        Assert.Equal(3600.0, fl(2).GetPoint2dAt(12).Y)
        ' Bars carry their schedule data (mark 1: the bottom bars of the three flights).
        Dim b1 = Ents(Of Polyline)().Select(Function(p) Tao_Thep.SteelInfor.ReadFrom(p)).Where(Function(s) s IsNot Nothing AndAlso s.SH = "1").ToList()
        Assert.Equal(3, b1.Count)
        Assert.Equal("TB1", b1(0).CauKien)
    End Sub

    ' VCT_VALLAVAN1's form draws the same stair from its own boxes: both flights run L1 (L1*) and
    ' rise H1 over B1; its default is the three-flight stair (type 2).
    <Fact>
    Public Sub Older_stair_form_draws_from_its_own_sizes()
        Host.AddAnswers({"0,0"})
        Using f As New Main_thang_bo
            f.Ve_ThangBo()
        End Using
        Dim t = New ThangInfo(Outline())
        Assert.Equal({1600.0, 1600.0, 1500.0, 1200.0, 1200.0, 1800.0, 1800.0, 120.0}, {t.L2, t.L22, t.L3, t.B1, t.B3, t.H1, t.H2, t.Hb})
        Assert.Equal(3, Flights().Count)
    End Sub

    ' Type 1 has no middle flight; the stored type follows the radio button.
    <Fact>
    Public Sub Type_one_draws_two_flights()
        Ve(Sub(f) f.thang_loai1.Checked = True)
        Assert.Equal(2, Flights().Count)
        Assert.Equal(1.0, CDbl(Outline().GetXDataForApplication("THANG_BO").AsArray()(13).Value))
    End Sub

    ' Zigzag: the slab folds under the steps (so_bac_doan_L2 steps, 4n + 3 vertices), and with
    ' cb_dai each tread gets a stirrup instead of a bottom bar.
    <Fact>
    Public Sub Zigzag_folds_the_slab_and_ties_the_treads()
        Ve(Sub(f)
               f.Ziczac1.Checked = True
               f.so_bac_doan_L2.Text = "8"
               f.cb_dai.Checked = True
           End Sub)
        Dim fl = Flights()
        Assert.Equal({35, 35}, fl.Select(Function(p) p.NumberOfVertices).ToArray())
        ' 2 x 8 treads and the outer landing beam (checked by default).
        Assert.Equal(17, Ents(Of Polyline)().Where(Function(p) p.Layer = "LA.TD").Count())
    End Sub

    ' Two stairs: the landing beam's stirrups (mark 9) count per stair in SL1 and for both in SLA, as every bar.
    <Fact>
    Public Sub Landing_beam_stirrups_count_per_stair_and_in_all()
        Ve(Sub(f) f.txt_so_luong.Text = "2")
        Dim s = Ents(Of Polyline)().Select(Function(p) Tao_Thep.SteelInfor.ReadFrom(p)).First(Function(i) i IsNot Nothing AndAlso i.SH = "9")
        Assert.Equal(2 * CDbl(s.SL1), CDbl(s.SLA))
    End Sub
End Class
