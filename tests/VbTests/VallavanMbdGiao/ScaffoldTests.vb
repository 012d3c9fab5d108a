Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan.Mat_Bang_Dam

' Scaffolding of the vallavan plug-in (Ringlock and wedge shoring), run on the AutoCAD
' stand-in's drawing. The drawing commands read the WPF palettes in the same methods, so under Mono
' their jobs are followed through the helpers they call: the zone XData (ZoneData), the automatic
' frame stack of the sections, the bar layout and the BOM table with its lights.
<Collection("vallavan")>
Public Class ScaffoldTests
    Inherits DrawingTests

    Private Shared Function Cell(t As Table, r As Integer, c As Integer) As String
        Return t.Cells(r, c).TextString
    End Function

    ' QTO_RINGLOCK_CAD draws the scan that QTO_RINGLOCK_VALLAVAN left (title, header, one row a
    ' material); BOM_BATDEN, clicked on a data row, links that material to its blocks with rays on
    ' _SXCAD_BOM_LIGHT_, and BOM_TATDEN erases them.
    <Fact>
    Public Sub QTO_table_rows_light_their_blocks_until_BOM_TATDEN()
        ' The posts and ledger an earlier grid command laid from the Ringlock library.
        ScaffoldHelper.EnsureBlockFromDwg(ScaffoldHelper.RinglockDwgPath, "ChongRingMB")
        ScaffoldHelper.EnsureBlockFromDwg(ScaffoldHelper.RinglockDwgPath, "RingGN1200MB")
        Draw("insert ChongRingMB 0,0", "insert ChongRingMB 1200,0", "insert RingGN1200MB 0,0")
        Dim brs = Ents(Of BlockReference)()
        Mod_Draw_Ringlock.BOMWindowData.TableBOMMap.Clear()
        Mod_Draw_Ringlock.BOMWindowData.CurrentParams = New List(Of vallavan.BOMItem) From {
            New vallavan.BOMItem With {.STT = 1, .TenVatTu = "Giáo Chống Ringlock 2.5m", .DonVi = "Cây", .SoLuong = 2,
                              .ListIds = New List(Of ObjectId) From {brs(0).ObjectId, brs(1).ObjectId}},
            New vallavan.BOMItem With {.STT = 2, .TenVatTu = "Giằng Ngang Ringlock 1.2m", .DonVi = "Thanh", .SoLuong = 4,
                              .ListIds = New List(Of ObjectId) From {brs(2).ObjectId}}}
        Host.AddAnswers({"10000,0"})
        Mod_Draw_Ringlock.QTO_Ringlock_CAD()

        Dim tbl = Ents(Of Table)().Single()
        Assert.Equal(4, tbl.NumRows)
        Assert.Equal("STT", Cell(tbl, 1, 0))
        Assert.Equal("Giáo Chống Ringlock 2.5m", Cell(tbl, 2, 1))
        Assert.Equal("4", Cell(tbl, 3, 3))
        Assert.Equal(2, Mod_Draw_Ringlock.BOMWindowData.TableBOMMap(tbl.ObjectId).Count)

        ' A click in the first data row (row 2) lights only the posts.
        Dim rowH = tbl.Rows(0).Height
        Host.AddAnswers({"10400," & (-2.5 * rowH).ToString(Globalization.CultureInfo.InvariantCulture)})
        Mod_Draw_Ringlock.BOM_BATDEN()
        Dim rays = Ents(Of Line)().Where(Function(l) l.Layer = "_SXCAD_BOM_LIGHT_").ToList()
        Assert.Equal(2, rays.Count)
        Assert.Equal({0.0, 1200.0}, rays.Select(Function(l) l.EndPoint.X).OrderBy(Function(x) x).ToArray())

        Mod_Draw_Ringlock.BOM_TATDEN()
        Assert.Empty(Ents(Of Line)().Where(Function(l) l.Layer = "_SXCAD_BOM_LIGHT_"))
    End Sub

    ' The zone XData that VWS/VGD/VRD write on the slab outline, beam line and every bar is read back
    ' by the sections and QTO: BuildXDataString lays the fields in their order (type, floor height,
    ' slab, form, purlins, spacing, main purlin count (the purlin combo's index + 1, which the sections
    ' read), jack, auto stack, N1..N5, ledgers, braces, extras), and a second Attach replaces the first
    ' under the same application.
    <Fact>
    Public Sub Zone_XData_is_written_on_the_entity_and_read_back_as_the_zone()
        Dim z As New ZoneData With {.CurrentScaffoldType = vallavan.ScaffoldType.Wedge, .CaoTang = 4500, .IsAutoStack = False}
        z.N1 = 1 : z.N3 = 2 : z.SoGiangNgang = 5
        Dim s = z.BuildXDataString(500, 350, 1, {"300", "1500"})
        Assert.Equal("0;4500;500;18;100;50;350;2;250;0;1;1;2;0;0;5;0;300;1500", s)

        Dim id = Add(New Line(Point3d.Origin, New Point3d(1000, 0, 0)))
        Using tr = Db().TransactionManager.StartTransaction()
            Dim ln = CType(tr.GetObject(id, OpenMode.ForRead), Entity)
            ZoneData.AttachParamXData(ln, tr, Db(), ZoneData.DamNemXDataRegAppName, "old")
            ZoneData.AttachParamXData(ln, tr, Db(), ZoneData.DamNemXDataRegAppName, s)
            tr.Commit()
        End Using
        Dim e = Ents(Of Line)().Single()
        Assert.Null(ZoneData.ReadParamXData(e, ZoneData.DamRinglockXDataRegAppName))
        Dim back = ZoneData.ParseXDataDNA(ZoneData.ReadParamXData(e, ZoneData.DamNemXDataRegAppName))
        Assert.Equal(vallavan.ScaffoldType.Wedge, back.CurrentScaffoldType)
        Assert.Equal({4500.0, 500.0, 1.0, 2.0, 5.0}, {back.CaoTang, back.HSanDam, back.N1, back.N3, back.SoGiangNgang})
        Assert.False(back.IsAutoStack)
    End Sub

    ' Lines made grid axes are named each on its own line: the verticals A, B from the left, the
    ' horizontals 1, 2, 3 from the top.
    <Fact>
    Public Sub Grid_conversion_names_each_axis_on_its_own_line()
        Draw("line 0,0 0,9000", "line 6000,0 6000,9000", "line -500,0 7000,0", "line -500,4500 7000,4500", "line -500,9000 7000,9000")
        DrawOffsets.ConvertLuoiTruc(Ents(Of Line)().Select(Function(l) l.ObjectId).ToList())
        Assert.Equal({"A", "B", "3", "2", "1"}, Ents(Of Line)().Select(Function(l) CStr(l.GetXDataForApplication("vallaVan.MBKC.Grid").AsArray()(1).Value)))
    End Sub

    ' Fewer than the 17 fields is no zone: QTO then falls back to the palette or the defaults.
    <Fact>
    Public Sub A_short_or_missing_zone_string_parses_to_nothing()
        Assert.Null(ZoneData.ParseXDataDNA(Nothing))
        Assert.Null(ZoneData.ParseXDataDNA("1;3300;150;18;100;50;350;0;250"))
    End Sub

    ' The sections stack frames under the purlins: the height left (floor - slab - form - purlins)
    ' takes the fewest frames that leave the jacks under 700; the 3.0m frame is wedge only and the
    ' 0.5m one Ringlock only; no height left gives no frame.
    <Fact>
    Public Sub Auto_stack_takes_the_fewest_frames_that_leave_the_jacks_under_700()
        ' 3300 - 150 - 18 - 50 - 100 = 2982: one 2500 frame, 482 for the jacks.
        Assert.Equal({2500.0}, ZoneData.ComputeAutoStackRinglock(3300, 150, 18, 50, 100).ToArray())
        ' 4182: two frames each (2500 + 1500 Ringlock, 3000 + 1000 wedge).
        Assert.Equal({2500.0, 1500.0}, ZoneData.ComputeAutoStackRinglock(4500, 150, 18, 50, 100).ToArray())
        Assert.Equal({3000.0, 1000.0}, ZoneData.ComputeAutoStackWedge(4500, 150, 18, 50, 100).ToArray())
        ' 1082 left: one 1000 frame.
        Assert.Equal({1000.0}, ZoneData.ComputeAutoStackWedge(1400, 150, 18, 50, 100).ToArray())
        ' 782 left: no wedge frame fits; Ringlock's 500 leaves 282.
        Assert.Empty(ZoneData.ComputeAutoStackWedge(1100, 150, 18, 50, 100))
        Assert.Equal({500.0}, ZoneData.ComputeAutoStackRinglock(1100, 150, 18, 50, 100).ToArray())
        Assert.Empty(ZoneData.ComputeAutoStackRinglock(300, 150, 18, 50, 100))
    End Sub

    ' VWS/VGD lay each wedge bar as the MBGiaoNemGN<step> block from the wedge library (Data\giaonem.dwg),
    ' carrying the zone XData; a step the library has no block for gets a plain line on VKW_GIAO_THANH.
    <Fact>
    Public Sub Wedge_bar_is_the_step_block_with_zone_XData_or_a_line_without_template()
        ScaffoldHelper.InsertWedgeBarBlock(1300, New Point3d(0, 0, 0), New Point3d(1300, 0, 0), 0, ZoneData.SanNemXDataRegAppName, "zone")
        Dim ln = Ents(Of Line)().Single()
        Assert.Equal("VKW_GIAO_THANH", ln.Layer)
        Assert.Equal(1300.0, ln.Length, 6)

        ScaffoldHelper.InsertWedgeBarBlock(900, New Point3d(0, 100, 0), New Point3d(0, 1000, 0), Math.PI / 2, ZoneData.SanNemXDataRegAppName, "zone")
        Dim br = Ents(Of BlockReference)().Single()
        Assert.Equal(New Point3d(0, 550, 0), br.Position)
        Assert.Equal("zone", ZoneData.ReadParamXData(br, ZoneData.SanNemXDataRegAppName))
    End Sub

    ' The wedge grid "1600-1200" takes the mix nearest the length (4000 = 1600 + 1200 + 1200);
    ' other entries are cut greedily from the largest size, a size still taken when 50 short.
    <Fact>
    Public Sub Wedge_grid_steps_cover_the_length()
        Assert.Equal({1600.0, 1200.0, 1200.0}, ScaffoldHelper.GetGridStepsWedge("1600-1200", 4000).ToArray())
        Assert.Equal({1500.0, 1500.0, 1000.0}, ScaffoldHelper.GetGridStepsWedge("1000x1500", 3950).ToArray())
    End Sub

    ' THXG/THXG1 lay purlins along each axis of props with ScaffoldHelper.DrawPurlinRun: a run that
    ' crosses a slab hole is cut at it, and no purlin piece enters the hole (here 5000..6500).
    <Fact>
    Public Sub Purlin_run_is_cut_at_a_slab_hole()
        Dim defs = New List(Of ScaffoldHelper.PurlinDef) From {New ScaffoldHelper.PurlinDef(4000, 6), New ScaffoldHelper.PurlinDef(3000, 4),
                                                                New ScaffoldHelper.PurlinDef(2000, 3), New ScaffoldHelper.PurlinDef(1000, 2)}
        For Each d In defs
            ScaffoldHelper.EnsurePurlinBlock("XGC-50x100X" & d.Length, d.Length, 50.0, d.Color)
        Next
        Dim hole As New Polyline()
        For Each p In {New Point2d(5000, -500), New Point2d(6500, -500), New Point2d(6500, 500), New Point2d(5000, 500)}
            hole.AddVertexAt(hole.NumberOfVertices, p, 0, 0, 0)
        Next
        hole.Closed = True
        Dim posts = Enumerable.Range(0, 9).Select(Function(i) i * 1200.0).ToList()
        ScaffoldHelper.DrawPurlinRun(0, 9600, posts, True, 0, "XGC-50x100", defs, New List(Of Polyline) From {hole})

        Dim pieces = Ents(Of BlockReference)().Select(Function(b) Tuple.Create(b.Position.X, b.Position.X + CDbl(b.Name.Substring(11)))).OrderBy(Function(t) t.Item1).ToList()
        Assert.NotEmpty(pieces)
        Assert.All(pieces, Sub(t) Assert.True(t.Item2 <= 5000 OrElse t.Item1 >= 6500, t.ToString()))
        Assert.Equal(0.0, pieces.First().Item1)
        Assert.Equal(5000.0, pieces.Where(Function(t) t.Item2 <= 5000).Max(Function(t) t.Item2))
        Assert.Equal(6500.0, pieces.Where(Function(t) t.Item1 >= 6500).Min(Function(t) t.Item1))
    End Sub

    ' VRS1_SXCAD lays the Ringlock slab grid: steps from the grid text over the slab less both edge
    ' distances (6000 - 800 -> 1200,1200,1200,900,600; 3600 - 800 -> 1200,900,600), centred on the
    ' slab; a ChongRingMB post at each node, a ledger between neighbouring nodes (the RingGN block of
    ' its length, from the Ringlock library Data\ringlock.dwg); all carry the zone XData.
    <Fact>
    Public Sub VRS1_lays_the_ringlock_grid_centred_in_the_slab()
        Draw("pline 0,0 6000,0 6000,3600 0,3600 closed")
        Mod_Draw_Ringlock.DrawRinglockSlabGrid({Ents(Of Polyline)().Single().ObjectId}, "1200x900x600", 400, "zone")

        Assert.Equal("zone", ZoneData.ReadParamXData(Ents(Of Polyline)().Single(), ZoneData.SanRinglockXDataRegAppName))
        Dim posts = Ents(Of BlockReference)().Where(Function(b) b.Name = "ChongRingMB").ToList()
        Assert.Equal(24, posts.Count)
        Assert.Equal({450.0, 1650, 2850, 4050, 4950, 5550}, posts.Select(Function(b) b.Position.X).Distinct().OrderBy(Function(x) x).ToArray())
        Assert.Equal({450.0, 1650, 2550, 3150}, posts.Select(Function(b) b.Position.Y).Distinct().OrderBy(Function(x) x).ToArray())
        Dim gn1200 = Ents(Of BlockReference)().Where(Function(b) b.Name = "RingGN1200MB").ToList()
        Assert.Equal(4 * 3 + 6, gn1200.Count)
        Assert.All(posts.Concat(gn1200), Sub(b) Assert.Equal("zone", ZoneData.ReadParamXData(b, ZoneData.SanRinglockXDataRegAppName)))
        Assert.Equal({10, 10}, {"900", "600"}.Select(Function(n) Ents(Of BlockReference)().Where(Function(b) b.Name = "RingGN" & n & "MB" AndAlso b.Layer = "VK_GIAO_" & n).Count()).ToArray())
        Assert.Empty(Ents(Of Line)())
    End Sub
End Class
