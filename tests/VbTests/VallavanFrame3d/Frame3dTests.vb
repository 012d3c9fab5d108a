Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan
Imports vallavan.HinhKhoi3d

' The solids and the ETABS link of the vallavan plug-in, run on the AutoCAD stand-in's
' drawing as the runner runs them: prompts are answered from Host's answer list.
<Collection("vallavan")>
Public Class Frame3dTests
    Inherits DrawingTests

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

    ' Blocks of different shapes are never the same block, even with equal L1, L2 and H.
    <Fact>
    Public Sub Khoi3d_box_and_five_sided_block_of_equal_sizes_differ()
        Dim box As New Khoi3d With {.LoaiKhoi = Khoi3dType.HinhHopChuNhat, .L1 = 1000, .L2 = 500, .H = 300}
        Dim five As New Khoi3d With {.LoaiKhoi = Khoi3dType.Hinh5Canh, .L1 = 1000, .L2 = 500, .H = 300}
        Assert.False(box.Eq(five))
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

    ' Khoi3dGet: the views are found by the shape data they carry and read as drawn now: the section
    ' (500 wide, 300 high, 1000 deep as stored) gives 0.15 m3.
    <Fact>
    Public Sub Khoi3dGet_finds_the_tagged_views_and_reads_them()
        DrawBox()
        Add(New Line(Point3d.Origin, New Point3d(100, 0, 0)))
        Host.AddAnswers({"all"})
        Dim said = Output(Sub() Host.RunCommand(AddressOf TestKhoi3dcmd.Cmd_Chen_khoi3d_md_LayThongTin))
        Assert.Equal(3, said.Split({"Volumn="}, StringSplitOptions.None).Length - 1)
        Assert.Contains("Volumn=0.15", said)
    End Sub

    ' DOCKHOI_SXCAD: equal footings count as one shape, redrawn once as a section of its own shape
    ' (the six-sided footing's 300 x 400) with their counts summed (and its note shown in a message
    ' box); an outline of another application is not read.
    <Fact>
    Public Sub DOCKHOI_merges_equal_footings_and_sums_their_count()
        Draw("layer LA.TC", "pline 0,2000 300,2000 300,2400 0,2400 closed xdata=MIVELIA.VHH.COL|1000:C1")
        For Each p In {"500,500", "3000,500"}
            Host.AddAnswers({p})
            Call New vallavan.cmd_Khoi3D().ve_khoi3d_test()
        Next
        Dim before = Ents(Of Entity)().Count
        Host.AddAnswers({"all", "0,-5000"})
        Ui.Answer("OK")
        Call New vallavan.cmd_Khoi3D().doc_khoi3d_test()
        Dim drawn = Ents(Of Entity)().Skip(before).ToList()
        Assert.All(drawn, Sub(e) Assert.True(e.GeometricExtents.MaxPoint.Y < 0))
        Dim pl = Assert.Single(drawn.OfType(Of Polyline)())
        Dim k = Khoi3d.ReadFrom(pl, Nothing, False)
        Assert.Equal(Khoi3dType.Hinh6Canh, k.LoaiKhoi)
        Assert.Equal(2.0, k.SL1)
        Assert.Equal(300.0 * 400, pl.Area, 6)
    End Sub

    ' MCDel3d (the 3D palette's pile-cap delete): the caps' solids and 3D lines go; the cap outline
    ' and the column solid, which carry other applications' data, stay.
    <Fact>
    Public Sub Pile_cap_3d_delete_takes_only_the_caps_solids_and_lines()
        Draw("pline 0,0 2400,0 2400,1200 0,1200 closed xdata=MONGCOC_VALLAVAN.TH|1000:M1",
             "box 0,0,-900 2400,1200,0 xdata=MIVELIA.MBD.MongCocInfor.3DSOLID|1000:x",
             "line 0,0 2400,0 xdata=MIVELIA.MBD.MongCocInfor.3DLINE|1000:x",
             "box 0,0,0 300,300,3000 xdata=MIVELIA.MBD.ColumnInfor.3DSOLID|1000:x")
        Ve3DMongCocExts.Del3d_Mong_coc_Solid()
        Assert.Equal({"Polyline MONGCOC_VALLAVAN.TH", "Solid3d MIVELIA.MBD.ColumnInfor.3DSOLID"},
                     Ents(Of Entity)().Select(Function(e) e.GetType().Name & " " & CStr(e.XData.AsArray()(0).Value)))
    End Sub

    ' BIM4D_SXCAD (whose export opens WPF's save dialog first, which Mono lacks) takes a wall solid's
    ' volume and area from its QTO data through ReadQtoXdata and QtoCalculator, as the wall 3D writes it
    ' (length, height, thickness in metres): a wall 6000 long, 3300 high, 220 thick has 6 x 3.3 x 0.22 =
    ' 4.356 m3 of masonry and 2 x 6 x 3.3 = 39.6 m2 of plaster.
    <Fact>
    Public Sub Bim4D_takes_a_wall_solids_masonry_and_plaster_from_its_QTO_data()
        Dim wall As New Solid3d()
        SaveQtoXdata3D.WriteQto_Wall(wall, 6000 * 0.001, 3300 * 0.001, 220 * 0.001, 0)
        Add(wall)
        Dim q = QtoXdataConsts.ReadQtoXdata(Ents(Of Solid3d)().Single())
        Assert.Equal("wall", q.TypeKey)
        Dim r = QtoCalculator.Calculate(q)
        Assert.Equal({4.356, 39.6}, {Math.Round(r.Xay, 6), Math.Round(r.Trat, 6)})
    End Sub

    ' MHE_VALLAVAN: the plan's axes go to ETABS as grid lines A, B... and 1, 2... measured from the
    ' first, the stories by their heights, and each column once per story, from the story's base to
    ' its level, measured from the batch's origin.
    <Fact>
    Public Sub Etabs_export_sends_grids_stories_and_a_column_per_story()
        vallavan.ETABS.EtabsConnectionService.Dispose()
        Dim running As New ETABSv1.ETABSObject()
        running.ApplicationStart()
        Dim la = vallavan.mdl_setup_sxcad.LA_TRUC()
        Draw("layer " & la, "line 1000,0 1000,9000 layer=" & la, "line 7000,0 7000,9000 layer=" & la,
             "line 0,1000 9000,1000 layer=" & la, "line 0,5500 9000,5500 layer=" & la)
        Dim col As New ColumnInfor With {.Name = "C1", .B = 300, .H = 400,
            .Curve = Mat_Bang_Dam.Curves.FromExtents(New Point3d(4850, 1800, 0), New Point3d(5150, 2200, 0))}
        Dim buffer As New vallavan.ETABS.EtabsBuffer With {
            .Grids = vallavan.ETABS.EtabsCadReader.TongHopLuoiTruc(),
            .Stories = New List(Of TangItem) From {New TangItem With {.STT = "1", .HTang = "3600", .CaoDo = "3600"},
                                                   New TangItem With {.STT = "2", .HTang = "3300", .CaoDo = "6900"}}}
        buffer.ColumnBatches.Add(New vallavan.ETABS.EtabsBatch(Of ColumnInfor) With {
            .Origin = New Point3d(1000, 1000, 0), .Items = New List(Of ColumnInfor) From {col}})
        Dim report = vallavan.ETABS.EtabsExportService.ExportAll(buffer)
        Assert.Contains("Cột: 1 × 2", report)
        Dim grid = running.SapModel.DatabaseTables.Tables("Grid Definitions - Grid Lines").Records
        Assert.Equal({"A 0", "B 6000", "1 0", "2 4500"}, grid.Select(Function(r) r(2) & " " & r(3)))
        Assert.Equal({"Tầng 1", "Tầng 2"}, running.SapModel.Story.Stories.Select(Function(st) st.Name))
        Dim frames = running.SapModel.FrameObj.Frames
        Assert.Equal(2, frames.Count)
        Assert.All(frames, Sub(f) Assert.Equal({4000.0, 1000.0, 4000.0, 1000.0}, {f.Xi, f.Yi, f.Xj, f.Yj}))
        Assert.Equal({0.0, 3600.0, 3600.0, 6900.0}, {frames(0).Zi, frames(0).Zj, frames(1).Zi, frames(1).Zj})
        Assert.True(running.SapModel.PropFrame.Sections.ContainsKey(frames(0).Section))
    End Sub

    ' MHE_VALLAVAN's load combinations: THB is the envelope of TH1..TH13, and THBCVN of CVN1..CVN4,
    ' each taking the combinations themselves.
    <Fact>
    Public Sub Etabs_export_envelopes_the_combinations()
        vallavan.ETABS.EtabsConnectionService.Dispose()
        Dim running As New ETABSv1.ETABSObject()
        running.ApplicationStart()
        vallavan.ETABS.EtabsExportService.ExportLoadCombinations(New vallavan.ETABS.LoadCombinationConfig())
        Dim combos = running.SapModel.RespCombo.Combos
        Assert.Equal({1, 1}, {combos("THB").ComboType, combos("THBCVN").ComboType})
        Assert.Equal(Enumerable.Range(1, 13).Select(Function(i) "TH" & i), combos("THB").Cases.Select(Function(c) c.Item2))
        Assert.Equal({"CVN1", "CVN2", "CVN3", "CVN4"}, combos("THBCVN").Cases.Select(Function(c) c.Item2))
    End Sub

    ' KHUNG3D_SXCAD, column plan of a story (after the drawing's setup, as the window does): the grid's
    ' X axes run up the drawing and its Y axes across, so the column on X2 (6000) / Y2 (4500) lands
    ' 4500 right and 6000 up from the origin, H wide and B high, tagged as a plan column.
    <Fact>
    Public Sub Frame_column_plan_puts_each_column_on_its_axes()
        Dim grid As New KHUNG_BTCT_3D.GridSystem()
        grid.AxesX.AddRange({New KHUNG_BTCT_3D.GridAxis With {.Id = "X1", .Name = "1"}, New KHUNG_BTCT_3D.GridAxis With {.Id = "X2", .Name = "2", .Spacing = 6000}})
        grid.AxesY.AddRange({New KHUNG_BTCT_3D.GridAxis With {.Id = "Y1", .Name = "A"}, New KHUNG_BTCT_3D.GridAxis With {.Id = "Y2", .Name = "B", .Spacing = 4500}})
        grid.AxesZ.Add(New KHUNG_BTCT_3D.GridAxis With {.Id = "Z1", .Name = "T1", .StoryHeight = 3600})
        grid.RecalcCoordinates(grid.AxesX)
        grid.RecalcCoordinates(grid.AxesY)
        Dim members As New KHUNG_BTCT_3D.MemberCollection()
        members.Members.Add(New KHUNG_BTCT_3D.Member With {.Id = "C_Z1_X2_Y2", .Name = "C1", .Type = KHUNG_BTCT_3D.MemberType.Column,
            .B = 300, .H = 400, .OffsetB1 = 150, .OffsetB1y = 200, .StoryId = "Z1", .AxisIdStart = "X2", .AxisIdEnd = "Y2"})
        mdl_setup_sxcad.Khoi_Tao_sxcad()
        KHUNG_BTCT_3D.ExportHelper.ExportColumnsOnly(grid, members, grid.AxesZ(0), New Point3d(10000, 20000, 0), 100, Db(), drawDim:=False)
        Dim col = Ents(Of Polyline)().Single(Function(pl) pl.GetXDataForApplication(ColumnInfor.XName) IsNot Nothing)
        Assert.Equal(New Point3d(14300, 25850, 0), col.GeometricExtents.MinPoint)
        Assert.Equal(New Point3d(14700, 26150, 0), col.GeometricExtents.MaxPoint)
        Assert.Equal("C1", CStr(col.GetXDataForApplication(ColumnInfor.XName).AsArray()(1).Value))
        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString.EndsWith("CỘT TẦNG T1"))
    End Sub

    ' The same plan of story T1 with a single column (300 x 400) named Name on the first axes X1 / Y1
    ' (both at 0), the base point at the world origin; WithGridLine adds one grid line (GL_0, to 6000).
    ' Returns the column's outline.
    Private Shared Function FirstAxesColumnPlan(Name As String, Optional WithGridLine As Boolean = False) As Polyline
        Dim grid As New KHUNG_BTCT_3D.GridSystem()
        grid.AxesX.Add(New KHUNG_BTCT_3D.GridAxis With {.Id = "X1", .Name = "1"})
        grid.AxesY.Add(New KHUNG_BTCT_3D.GridAxis With {.Id = "Y1", .Name = "A"})
        grid.AxesZ.Add(New KHUNG_BTCT_3D.GridAxis With {.Id = "Z1", .Name = "T1", .StoryHeight = 3600})
        If WithGridLine Then grid.GridLines.Add(New KHUNG_BTCT_3D.GridLine With {.Id = "GL_0", .X2 = 6000})
        Dim members As New KHUNG_BTCT_3D.MemberCollection()
        members.Members.Add(New KHUNG_BTCT_3D.Member With {.Id = "C_Z1_X1_Y1", .Name = Name, .Type = KHUNG_BTCT_3D.MemberType.Column,
            .B = 300, .H = 400, .OffsetB1 = 150, .OffsetB1y = 200, .StoryId = "Z1", .AxisIdStart = "X1", .AxisIdEnd = "Y1"})
        mdl_setup_sxcad.Khoi_Tao_sxcad()
        KHUNG_BTCT_3D.ExportHelper.ExportColumnsOnly(grid, members, grid.AxesZ(0), Point3d.Origin, 100, Db(), drawDim:=False)
        Return Ents(Of Polyline)().Single(Function(pl) pl.GetXDataForApplication(ColumnInfor.XName) IsNot Nothing)
    End Function

    ' With the base point at the world origin, the column on the first axes X1 / Y1 (both at 0)
    ' stands at the origin and is drawn like any other.
    <Fact>
    Public Sub Frame_column_plan_draws_the_column_on_the_first_axes_at_the_world_origin()
        Dim col = FirstAxesColumnPlan("C1")
        Assert.Equal(New Point3d(-200, -150, 0), col.GeometricExtents.MinPoint)
        Assert.Equal(New Point3d(200, 150, 0), col.GeometricExtents.MaxPoint)
    End Sub

    ' A column without a name on a plan drawn from grid lines is numbered by its story (C1-1 on T1):
    ' the number its label shows is the name the column outline carries for the plan tools.
    <Fact>
    Public Sub Frame_column_plan_stores_the_generated_name_it_shows()
        Dim col = FirstAxesColumnPlan("", WithGridLine:=True)
        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString = "C1-1")
        Assert.Equal("C1-1", CStr(col.GetXDataForApplication(ColumnInfor.XName).AsArray()(1).Value))
    End Sub

    ' The frame's pile caps go to the pile-cap program as its project file: what File_Open_Ex reads
    ' back is the cap, its piles and its column, field by field.
    <Fact>
    Public Sub Pile_cap_lines_open_in_the_pile_cap_program()
        Dim fd As New KHUNG_BTCT_3D.PilecapDesignData With {.Lx = 2400, .Ly = 1200, .H = 900, .HCoCot = 1300, .TCaoDoTN = -450D, .Sht4 = 12}
        fd.Piles.AddRange({New KHUNG_BTCT_3D.PilePosition(-600, 0), New KHUNG_BTCT_3D.PilePosition(600, 0)})
        fd.Columns.Add(New KHUNG_BTCT_3D.ColumnData With {.Cx = 400, .Cy = 500, .F1 = 25})
        Dim file = Path.GetTempFileName()
        IO.File.WriteAllLines(file, KHUNG_BTCT_3D.ExportFoundationsModule.SerializeToLines(fd, "M1"))
        Call New myCommand2().Data_Format()
        Dim ok As Boolean
        molFile2.File_Open_Ex(file, ok)
        IO.File.Delete(file)
        Assert.True(ok)
        Dim cap = molSYS_VAR2.Data_Pilecap_Table.Rows.Cast(Of DataRow)().Single()
        Assert.Equal({"M1", "2400", "1200", "900", "1300", "-450"}, {"label", "lx", "ly", "h", "h_cocot", "tCaoDoTN"}.Select(Function(c) CStr(cap(c))))
        Assert.Equal({"-600", "600"}, molSYS_VAR2.Data_Pile_Table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("x"))))
        Assert.Equal("12", CStr(molSYS_VAR2.Data_Rebar_Table.Rows(0)("sht4")))
        Assert.Equal({"400", "500", "25"}, {"cx", "cy", "f1"}.Select(Function(c) CStr(molSYS_VAR2.Data_Column_Table.Rows(0)(c))))
    End Sub

    ' The frame's foundation plan: each cap's outline is read by the plan tools as a pile cap of its
    ' sizes, carrying its project lines.
    <Fact>
    Public Sub Pile_cap_plan_outline_reads_back_as_a_pile_cap()
        Dim fd As New KHUNG_BTCT_3D.PilecapDesignData With {.Lx = 2400, .Ly = 1200, .H = 900}
        fd.Piles.Add(New KHUNG_BTCT_3D.PilePosition(-600, 0))
        Using tr = Db().TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(Db().CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            KHUNG_BTCT_3D.ExportFoundationsModule.DrawOnePilecapWithXData("M1", fd, New Point3d(5000, 5000, 0), 100, ObjectId.Null, tr, ms)
            tr.Commit()
        End Using
        Dim outline = Ents(Of Polyline)().Single(Function(pl) pl.GetXDataForApplication(Mat_Bang_Dam.MongCocInfor.XName1) IsNot Nothing)
        Dim cap = Mat_Bang_Dam.MongCocInfor.ReadFrom(outline)
        Assert.Equal({2400D, 1200D}, {cap.Lx, cap.Ly})
        Assert.Equal(900.0, cap.Hdm)
        Assert.Equal("TABLE*pilecap", cap.Datas(0))
        Assert.Equal(New Point3d(3800, 4400, 0), outline.GeometricExtents.MinPoint)
        Assert.Equal(New Point3d(4400, 5000, 0), Ents(Of Circle)().Single().Center)
    End Sub

    ' Revit 2D export: the chosen stories become levels and the plan's axes grid lines, each once
    ' however often the export runs; "Làm lại" empties the model.
    <Fact>
    Public Sub Revit_2D_gathers_levels_and_axes_once()
        Dim la = vallavan.mdl_setup_sxcad.LA_TRUC()
        Draw("layer " & la, "line 0,0 0,6000 layer=" & la, "text 0,-800 250 ""A""")
        vallavan.Tao3D.DirectRevitManager.ResetData()
        Dim stories As New List(Of Object) From {New TangItem With {.STT = "1", .CaoDo = "0"}, New TangItem With {.STT = "2", .CaoDo = "3600"}}
        vallavan.Tao3D.DirectRevitManager.Export2D_ToJSON(-1, stories)
        vallavan.Tao3D.DirectRevitManager.Export2D_ToJSON(-1, stories)
        Dim data = vallavan.Tao3D.DirectRevitManager.Data
        Assert.Equal({"Tầng 1:0", "Tầng 2:3600"}, data("Levels").Select(Function(l) CStr(l("Name")) & ":" & CStr(l("Z"))))
        Dim g = Assert.Single(data("Grids"))
        Assert.Equal({"A", "0", "6000"}, {CStr(g("Name")), CStr(g("X2")), CStr(g("Y2"))})
        vallavan.Tao3D.DirectRevitManager.ResetData()
        Assert.Empty(vallavan.Tao3D.DirectRevitManager.Data("Levels"))
    End Sub

    ' Revit export of 3D solids: each solid's box, volume and side formwork, on the highest story
    ' at or below its base.
    <Fact>
    Public Sub Revit_export_reads_solids_with_their_story()
        TangZManager.SaveTangZ({New TangItem With {.STT = "1", .HTang = "3600", .CaoDo = "0"}, New TangItem With {.STT = "2", .HTang = "3300", .CaoDo = "3600"}})
        Draw("box 0,0,3600 1000,500,3900")
        Dim m = vallavan.Tao3D.RevitExportManager.ReadMeshes(Ents(Of Solid3d)().Select(Function(e) e.ObjectId)).Single()
        Assert.Equal({"Tầng 2", "3600"}, {m.LevelName, CStr(m.LevelElevation)})
        Assert.Equal({500.0, 250.0, 3750.0, 1000.0, 500.0, 300.0}, {m.CenterX, m.CenterY, m.CenterZ, m.WidthX, m.WidthY, m.HeightZ})
        Assert.Equal(150000000.0, m.Volume, 3)
        Assert.Equal(900000.0, m.FormworkArea, 3)
    End Sub

    ' The frame's quantities: a column stands up to the underside of the deepest beam framing into
    ' its top (3600 - 600 here), giving its concrete and its formwork rows.
    <Fact>
    Public Sub Frame_column_quantity_stops_under_the_deepest_beam()
        Dim grid As New KHUNG_BTCT_3D.GridSystem()
        grid.AxesZ.Add(New KHUNG_BTCT_3D.GridAxis With {.Id = "Z1", .Name = "T1", .StoryHeight = 3600})
        Dim members As New KHUNG_BTCT_3D.MemberCollection()
        members.Members.AddRange({
            New KHUNG_BTCT_3D.Member With {.Type = KHUNG_BTCT_3D.MemberType.Column, .B = 300, .H = 400, .StoryId = "Z1", .AxisIdStart = "X2", .AxisIdEnd = "Y2"},
            New KHUNG_BTCT_3D.Member With {.Type = KHUNG_BTCT_3D.MemberType.Beam, .B = 220, .H = 500, .StoryId = "Mái", .AxisIdStart = "X1", .AxisIdEnd = "X2", .AxisIdPerp = "Y2"},
            New KHUNG_BTCT_3D.Member With {.Type = KHUNG_BTCT_3D.MemberType.Beam, .B = 220, .H = 600, .StoryId = "Mái", .AxisIdStart = "Y1", .AxisIdEnd = "Y2", .AxisIdPerp = "X2"},
            New KHUNG_BTCT_3D.Member With {.Type = KHUNG_BTCT_3D.MemberType.Beam, .B = 220, .H = 900, .StoryId = "Mái", .AxisIdStart = "X1", .AxisIdEnd = "X3", .AxisIdPerp = "Y1"}})
        Dim dm = DuToan.TaiFileDinhMuc.TaiFile(Nothing)
        Dim kl As List(Of DuToan.DinhMuc) = CType(DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(dm), List(Of DuToan.DinhMuc))
        Dim rows As New List(Of List(Of String))
        KHUNG_BTCT_3D.KL_Cot_3D.TinhKLCot(grid, members, rows, 1, kl.Select(Function(x) x.MaHieu).ToList(), kl.Select(Function(x) x.TenCongViec).ToList(),
                                          kl.Select(Function(x) x.DonVi).ToList(), kl.Select(Function(x) x.DonGia).ToList(), kl)
        Dim cells = rows.SelectMany(Function(r) r).ToList()
        Assert.Contains("T1 - 300x400: 1×2×(0.3+0.4)×3 = 4.20", cells)
        Assert.Contains("T1 - 300x400: 1×0.3×0.4×3 = 0.36", cells)
    End Sub

    ' MHE_VALLAVAN's wall loads: a wall weighs on each parallel beam within 800 of it, over the part
    ' of the beam it stands on: brick (less its openings) plus plaster over the clear height.
    <Fact>
    Public Sub Etabs_wall_load_goes_on_the_beam_under_it_less_its_openings()
        Dim wall As New WallInfor With {.Name = "T1", .B = 220, .P01 = New Point3d(0, 0, 0), .P02 = New Point3d(3000, 0, 0)}
        Dim door As New Mat_Bang_Dam.ItemSegment With {.P01 = New Point3d(1000, 100, 0), .P02 = New Point3d(2000, 100, 0), .H = 2100}
        Dim beams As New List(Of Mat_Bang_Dam.BeamInfor) From {
            New Mat_Bang_Dam.BeamInfor With {.Name = "D1", .P01 = New Point3d(-1000, 50, 0), .P02 = New Point3d(6000, 50, 0)},
            New Mat_Bang_Dam.BeamInfor With {.Name = "D2", .P01 = New Point3d(1500, -3000, 0), .P02 = New Point3d(1500, 3000, 0)},
            New Mat_Bang_Dam.BeamInfor With {.Name = "D3", .P01 = New Point3d(0, 1000, 0), .P02 = New Point3d(3000, 1000, 0)}}
        Dim r = vallavan.ETABS.WallLoadCalculator.Calculate(New List(Of WallInfor) From {wall}, New List(Of Mat_Bang_Dam.ItemSegment) From {door}, beams, 3300, 400).Single()
        Assert.Equal("D1", r.BeamName)
        Assert.Equal(2900.0, r.HeightNet)
        Assert.Equal(1000.0 * 2100 / (3000 * 2900), r.DoorWindowRatio, 6)
        Assert.Equal(Math.Round(18 * 0.22 * 2.9 * (1 - r.DoorWindowRatio) + 0.6 * 2.9, 2), r.LoadPerMeter)
        Assert.Equal({Math.Round(1 / 7.0, 4), Math.Round(4 / 7.0, 4)}, {r.StartDist, r.EndDist})
    End Sub
End Class
