Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan.HinhKhoi3d

' The solids and the ETABS link of the vallavan plug-in (area frame3d), run on the AutoCAD stand-in's
' drawing as the runner runs them: prompts are answered from Host's answer list.
<Collection("vallavan")>
Public Class Frame3dTests

    Private Shared Function Db() As Database
        Return Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    End Function

    Private Shared Function DrawBox() As List(Of Polyline)
        Dim before = Host.SpaceEntities(Db()).Count()
        Host.AddAnswers({"HinhHopChuNhat", "1000", "500", "300", "100,100"})
        TestKhoi3dcmd.Cmd_Chen_khoi3d_mb()
        Return Host.SpaceEntities(Db()).Skip(before).OfType(Of Polyline)().ToList()
    End Function

    ' Khoi3d: the sizes of the chosen shape are asked one by one; its section, elevation and plan go
    ' to the picked point, each carrying the shape, which ReadFrom gives back as it was typed.
    <Fact>
    Public Sub Khoi3d_draws_three_views_that_read_back_as_the_typed_shape()
        Dim views = DrawBox()
        Assert.Equal(3, views.Count)
        Assert.Equal(New Point3d(100, 100, 0), views(0).GetPoint3dAt(0))
        Assert.Equal(500.0, views(0).GetPoint3dAt(0).DistanceTo(views(0).GetPoint3dAt(1)), 6)
        For Each v In views
            Dim k = Khoi3d.ReadFrom(v, Nothing, False)
            Assert.Equal(Khoi3dType.HinhHopChuNhat, k.LoaiKhoi)
            Assert.Equal({1000.0, 500.0, 300.0}, {k.L1, k.L2, k.H})
        Next
    End Sub

    ' ReadFrom with Update measures the view again: a stretched elevation gives the new length and
    ' height, the plan's width stays as stored, and the volume and formwork follow.
    <Fact>
    Public Sub ReadFrom_measures_a_stretched_view_again()
        Dim mc = DrawBox()(1)
        mc.SetPointAt(1, New Point2d(mc.GetPoint2dAt(0).X + 1200, mc.GetPoint2dAt(0).Y))
        mc.SetPointAt(2, New Point2d(mc.GetPoint2dAt(0).X + 1200, mc.GetPoint2dAt(0).Y + 400))
        mc.SetPointAt(3, New Point2d(mc.GetPoint2dAt(0).X, mc.GetPoint2dAt(0).Y + 400))
        Dim k = Khoi3d.ReadFrom(mc, Nothing, True, False)
        Assert.Equal({1200.0, 500.0, 400.0}, {k.L1, k.L2, k.H})
        Assert.Equal(1200.0 * 500 * 400, k.Volumn, 3)
        Assert.Equal(2 * (1200.0 + 500) * 400, k.VanKhuon, 3)
    End Sub

    ' VEKHOI_SXCAD: a six-sided footing outline goes to the picked point on LA.TC, carrying its shape
    ' (200 x 300, 400 high, corner cuts 10..40) for ReadFrom.
    <Fact>
    Public Sub VEKHOI_draws_a_tagged_six_sided_footing_at_the_pick()
        Dim before = Host.SpaceEntities(Db()).Count()
        Host.AddAnswers({"500,500"})
        Call New vallavan.cmd_Khoi3D().ve_khoi3d_test()
        Dim pl = Host.SpaceEntities(Db()).Skip(before).OfType(Of Polyline)().Single()
        Assert.Equal("LA.TC", pl.Layer)
        Assert.Equal(New Point3d(500, 500, 0), pl.GetPoint3dAt(0))
        Dim k = Khoi3d.ReadFrom(pl, Nothing, False)
        Assert.Equal(Khoi3dType.Hinh6Canh, k.LoaiKhoi)
        Assert.Equal({200.0, 300.0, 400.0, 10.0, 40.0}, {k.L1, k.L2, k.H, k.V1, k.V4})
    End Sub

    ' The ETABS link attaches to the ETABS that runs rather than starting another, and works in N, mm.
    <Fact>
    Public Sub Etabs_connection_attaches_to_the_running_program_in_newton_mm()
        vallavan.ETABS.EtabsConnectionService.Dispose()
        Dim running As New ETABSv1.ETABSObject()
        running.ApplicationStart()
        Assert.Same(running, vallavan.ETABS.EtabsConnectionService.GetConnection(False))
        Dim model = vallavan.ETABS.EtabsConnectionService.GetSapModel()
        Assert.Same(running.SapModel, model)
        Assert.Equal(ETABSv1.eUnits.N_mm_C, model.PresentUnits)
    End Sub
End Class
