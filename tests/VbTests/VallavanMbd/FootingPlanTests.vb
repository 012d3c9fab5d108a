Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan.Mat_Bang_Dam

' The strip-footing and tie-beam plans (Mat_Bang_Dam MBApply, FCExtendMBs, GiangMong): each footing is a
' rotated dimension carrying its sizes, from which the plan draws the footing's outlines and joins them.
<Collection("vallavan")>
Public Class FootingPlanTests
    Inherits DrawingTests

    Private Shared Function Footing(db As Database, p1 As Point3d, p2 As Point3d) As ObjectId
        Dim mb As New MongBang With {.Name = "MB1", .B = 400, .H = 500, .Dx = 200, .W = 1000, .DWx = 500}
        Return Strip(db, p1, p2, AddressOf mb.SaveTo)
    End Function

    Private Shared Function Strip(db As Database, p1 As Point3d, p2 As Point3d, save As Action(Of Entity)) As ObjectId
        Using tr = db.TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim rd As New RotatedDimension(p1.GetVectorTo(p2).AngleOnPlane(New Plane()), p1, p2, p1.MidPointTo(p2, 0.5), "MB1?", ObjectId.Null)
            Dim id = ms.AppendEntity(rd)
            tr.AddNewlyCreatedDBObject(rd, True)
            save(rd)
            tr.Commit()
            Return id
        End Using
    End Function

    Private Shared Function Outlines(db As Database, app As String) As String()
        Return Segments(Host.SpaceEntities(db).OfType(Of Line)().Where(Function(l) l.GetXDataForApplication(app) IsNot Nothing))
    End Function

    Private Shared Function Segments(lines As IEnumerable(Of Line)) As String()
        Return lines.Select(Function(l) String.Format("{0:0},{1:0} {2:0},{3:0}", l.StartPoint.X, l.StartPoint.Y, l.EndPoint.X, l.EndPoint.Y)).OrderBy(Function(x) x, StringComparer.Ordinal).ToArray()
    End Function

    ' MB_apply (the strip plan's Vẽ mặt bằng and Cập nhật): an L of two footings 400 wide gets two
    ' outlines each, 200 either side of its axis, and the outer outlines are extended to meet at the
    ' corner (FCIDSMB), the inner ones trimmed where they cross.
    <Fact>
    Public Sub MB_apply_draws_the_outlines_of_each_footing_and_joins_them_at_the_corner()
        Draw("layer " & vallavan.mdl_setup_sxcad.LA_BT())
        Dim a = Footing(Db(), New Point3d(0, 0, 0), New Point3d(6000, 0, 0))
        Dim b = Footing(Db(), New Point3d(6000, 0, 0), New Point3d(6000, 5000, 0))
        MBApply.MB_apply(New ObjectIdCollection({a, b}), False)
        Assert.Equal({"0,-200 6200,-200", "0,200 5800,200", "5800,200 5800,5000", "6200,-200 6200,5000"}, Outlines(Db(), MongBang.XMIA))
    End Sub

    ' GM_apply (the tie-beam plan, VGM_VALLAVAN): a tie beam 300 wide with Dx 100 gets its outlines 200
    ' to the left of its axis (seen from its first point) and 100 to the right; at an L the outlines are
    ' joined at the corner (FCIDSGM).
    <Fact>
    Public Sub GM_apply_draws_the_tie_beam_outlines_off_the_axis_by_Dx_and_joins_them()
        Draw("layer " & vallavan.mdl_setup_sxcad.LA_BT())
        Dim gm As New GiangMong With {.Name = "GM1", .B = 300, .H = 500, .Dx = 100, .W = 300, .DWx = 100, .LoaiMong = "Không xây"}
        Dim a = Strip(Db(), New Point3d(0, 0, 0), New Point3d(6000, 0, 0), AddressOf gm.SaveTo)
        Dim b = Strip(Db(), New Point3d(6000, 0, 0), New Point3d(6000, 4000, 0), AddressOf gm.SaveTo)
        GMApply.GM_apply(New ObjectIdCollection({a, b}), False)
        Assert.Equal({"0,-100 6100,-100", "0,200 5800,200", "5800,200 5800,4000", "6100,-100 6100,4000"}, Outlines(Db(), GiangMong.XMIA))
    End Sub

    ' Run again (Cập nhật), a tie beam shorter than 500 keeps one end line at each of its two open
    ' ends: each end line of the first run is moved to its own end.
    <Fact>
    Public Sub GM_apply_run_again_keeps_an_end_line_at_each_end_of_a_short_tie_beam()
        Draw("layer " & vallavan.mdl_setup_sxcad.LA_BT())
        Dim gm As New GiangMong With {.Name = "GM1", .B = 300, .H = 500, .Dx = 100, .W = 300, .DWx = 100, .LoaiMong = "Không xây"}
        Dim a = Strip(Db(), New Point3d(0, 0, 0), New Point3d(400, 0, 0), AddressOf gm.SaveTo)
        GMApply.GM_apply(New ObjectIdCollection({a}), False)
        GMApply.GM_apply(New ObjectIdCollection({a}), False)
        Assert.Equal({"0,200 0,-100", "400,200 400,-100"}, Outlines(Db(), GiangMong.XFIL))
    End Sub

    ' UT_CrossingTrimMB1 (MB_apply1's trim): a strip line broken at a crossing keeps its longest piece
    ' that meets none of the footing's lines (axis and both edges, 200 either side); the longer piece
    ' here crosses the right edge (y -200), so the shorter one is kept.
    <Fact>
    Public Sub MB1_crossing_trim_drops_the_piece_crossing_the_right_edge()
        Draw("layer " & vallavan.mdl_setup_sxcad.LA_BT())
        Dim a = Footing(Db(), New Point3d(0, 0, 0), New Point3d(6000, 0, 0))
        Dim v = Add(New Line(New Point3d(3000, -700, 0), New Point3d(3000, -50, 0)) With {.Layer = vallavan.mdl_setup_sxcad.LA_BT()})
        Dim h = Add(New Line(New Point3d(2000, -500, 0), New Point3d(4000, -500, 0)) With {.Layer = vallavan.mdl_setup_sxcad.LA_BT()})
        UTCrossingMB1.UT_CrossingTrimMB1(New List(Of ObjectId) From {a, v, h})
        Assert.Equal({"3000,-700 3000,-500"}, Segments(Ents(Of Line)().Where(Function(l) l.StartPoint.X = 3000 AndAlso l.EndPoint.X = 3000)))
    End Sub

    ' MDMake3d: an isolated footing (2000 x 1800; base 500 thick, slope 300, pedestal 400 x 400 rising
    ' 1000 to the outline's level) becomes one solid, from 1800 down up to the pedestal's top.
    <Fact>
    Public Sub MDMake3d_makes_one_solid_from_the_base_to_the_pedestal_top()
        Draw("pline -1000,-900 1000,-900 1000,900 -1000,900 closed xdata=MONGDON_VALLAVAN_MB|1040:0|1040:2000|1040:1800|1040:300|1040:500|1040:1000|1040:400|1040:400",
             "pline -200,-200 200,-200 200,200 -200,200 closed layer=" & vallavan.mdl_setup_sxcad.LA_BT())
        Host.AddAnswers({"all"})
        Make3dMongThang.PRCMake3d_don_thang()
        Dim box = Assert.Single(Ents(Of Solid3d)()).GeometricExtents
        Assert.Equal({-1000.0, -900.0, -1800.0, 1000.0, 900.0, 0.0},
                     {box.MinPoint.X, box.MinPoint.Y, box.MinPoint.Z, box.MaxPoint.X, box.MaxPoint.Y, box.MaxPoint.Z}.Select(Function(v) Math.Round(v, 6)))
    End Sub

    ' FCIDSGM run on tie-beam outlines alone (no strip dimension among them, find_outside off): two outlines that stop
    ' 10 short of their corner are extended to meet there.
    <Fact>
    Public Sub FCIDSGM_joins_outlines_at_a_corner_when_no_strip_is_given()
        Draw("line 0,0 990,0 xdata=MIVELIA.MBD.GM.MIA|1005:1", "line 1000,10 1000,1000 xdata=MIVELIA.MBD.GM.MIA|1005:2")
        FCExtendGMs1.FCIDSGM(New ObjectIdCollection(Ents(Of Line)().Select(Function(l) l.ObjectId).ToArray()), False)
        Assert.Equal({"0,0 1000,0", "1000,0 1000,1000"}, Outlines(Db(), GiangMong.XMIA))
    End Sub
End Class
