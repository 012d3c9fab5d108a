Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' The septic tank (VBP_VALLAVAN). Its draw button, after the licence check, calls
' Ve_be_phot_ok on the window's values; the quantity take-off (TKL_Be_Tu_Hoai) reads the tank back
' from the plan outline's BE_PHOT data.
<Collection("vallavan")>
Public Class BePhotTests
    Inherits DrawingTests

    ' The setup btnVe runs first.
    Public Sub New()
        Setup()
    End Sub

    Private Shared Sub Setup()
        Khoi_Tao_sxcad()
    End Sub

    ' Draws at 1000,2000 with the window's values as set by setup, and reads the tank back.
    Private Shared Function Ve(setup As Action(Of Main_be)) As mdl_class_CauKien.Be_Phot
        Host.AddAnswers({"1000,2000"})
        Using f As New Main_be
            setup(f)
            f.Ve_be_phot_ok()
        End Using
        Dim outline = Ents(Of Polyline)().Single(Function(p) p.GetXDataForApplication("BE_PHOT") IsNot Nothing)
        Assert.Equal(New Point3d(1000, 2000, 0), outline.StartPoint)
        Return New BePhotInfor(outline).ToBe_Phot()
    End Function

    Private Shared Function Marks() As String()
        Return Ents(Of BlockReference)().Where(Function(b) b.Name.StartsWith("TH.")).
            Select(Function(b) vallavan.Tao_Thep.BlockReferenceExtensions.Attribute(b, "SH")).Distinct().OrderBy(Function(s) CInt(s)).ToArray()
    End Function

    ' Section A-A: the wall pieces standing on the 300 bottom slab, 1350 high.
    Private Shared Function SectionWalls() As Integer
        Return Ents(Of Polyline)().Where(Function(p) p.Layer = LA_BT() AndAlso p.NumberOfVertices = 4 AndAlso
            p.GetPoint2dAt(0).Y = 2000 + 3000 + 100 + 2000 + 300 AndAlso p.GetPoint2dAt(1).Y = 2000 + 3000 + 100 + 2000 + 1650).Count()
    End Function

    ' The defaults: a 3600 x 3000 tank, walls 200, three chambers in a row, two layers of bottom
    ' steel, wall steel. The take-off finds its sizes in metres and the walls of both cross walls:
    ' 2*((3.6-0.2)+(3-0.2)+(3-0.4)) * 1.35 * 0.2.
    <Fact>
    Public Sub Default_tank_is_read_back_by_the_take_off()
        Dim b = Ve(Sub(f)
                   End Sub)
        Assert.Equal({3.6, 3.0, 4.0}, {b.L1, b.L2, b.LoaiBe})
        Assert.Equal(4.752, Math.Round(CDbl(b.xay), 6))
        Assert.Equal(0.15 * 3.6 * 3.0, Math.Round(CDbl(b.Be_tong_nap), 6))
        Assert.True(b.Thep_be > 0)
        Assert.Equal(4, SectionWalls())
        Assert.Equal({"1", "2", "3", "4", "5", "6", "7", "8", "9"}, Marks())
    End Sub

    ' The chamber choice sets the tank type the masonry is counted by, and the walls drawn: one
    ' chamber has only the outer walls; three of type 2 add a cross wall and a half wall.
    <Fact>
    Public Sub Chambers_set_the_tank_type_and_its_walls()
        Dim one = Ve(Sub(f) f.RDO_be_1_ngan.Checked = True)
        Assert.Equal(1.0, one.LoaiBe)
        Assert.Equal(Math.Round(2 * (3.4 + 2.8) * 1.35 * 0.2, 6), Math.Round(CDbl(one.xay), 6))
        Assert.Equal(2, SectionWalls())

        NewDrawing() : Setup()
        Dim three = Ve(Sub(f) f.RDO_be_3_ngan_2.Checked = True)
        Assert.Equal(3.0, three.LoaiBe)
        Assert.Equal(3, SectionWalls())
        ' The half wall in the plan: from the cross wall at L1/2 to the right wall, 200 thick at mid-width.
        Assert.Contains(Ents(Of Polyline)(), Function(p) p.GetPoint2dAt(0) = New Point2d(1000 + 1900, 2000 + 1400) AndAlso p.GetPoint2dAt(2) = New Point2d(1000 + 3400, 2000 + 1600))
    End Sub

    ' Bottom steel: none leaves bars 1-4 out; one layer keeps the underside's bars 1 and 2, whose
    ' weight (hooked bars of 12 at 200, kg) is what the stored steel grows by.
    <Fact>
    Public Sub Bottom_steel_option_sets_the_bars_and_their_weight()
        Dim none = Ve(Sub(f)
                          f.RDO_khong_thep.Checked = True
                          f.rdo_Khong_bo_tri_thep_tuong.Checked = True
                      End Sub)
        Assert.Equal({"5", "6"}, Marks())

        NewDrawing() : Setup()
        Dim one = Ve(Sub(f)
                         f.RDO_co_thep_1_lop.Checked = True
                         f.rdo_Khong_bo_tri_thep_tuong.Checked = True
                     End Sub)
        Assert.Equal({"1", "2", "5", "6"}, Marks())
        Dim a = CDbl(bv_thep()), kg = 0.00000616537558266997 * 144
        Dim bar1 = Math.Round((Math.Round((3000 - 2 * a) / 200, 0) + 1) * (3600 - 2 * a + 400) * kg, 2)
        Dim bar2 = Math.Round((Math.Round((3600 - 2 * a) / 200, 0) + 1) * (3000 - 2 * a + 400) * kg, 2)
        Assert.Equal(Math.Round(none.tong_kl_thep + bar1 + bar2, 2), Math.Round(one.tong_kl_thep, 2))
    End Sub

    ' The window's quantity button closes it and queues the project quantity command, TKL_VALLAVAN.
    <Fact>
    Public Sub Quantity_button_queues_the_project_quantity_command()
        Host.TakeQueued()
        Using f As New Main_be
            Ui.Click(f.bTKL_cad)
        End Using
        Assert.Equal({"TKL_VALLAVAN "}, Host.TakeQueued())
    End Sub
End Class
