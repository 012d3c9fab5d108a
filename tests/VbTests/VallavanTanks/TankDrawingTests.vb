Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan
Imports vallavan.BE_NUOC_3D

' The tank wall section (VVB_SXCAD), the 3D tank's wall drawing and the lintels
' (VELANHTO_VALLAVAN, THONGKELANHTO_SXCAD), drawn on the stand-in's drawing after the setup that
' their commands run first.
<Collection("vallavan")>
Public Class TankDrawingTests
    Inherits DrawingTests

    ' The drawing set up as the commands do: the setup template brings the blocks the drawings insert (water stop,
    ' title, level mark, bar shapes).
    Public Sub New()
        Khoi_Tao_sxcad()
    End Sub

    Private Shared Function LinesOn(layer As String) As List(Of Line)
        Return Ents(Of Line)().Where(Function(l) l.Layer = layer).ToList()
    End Function

    ' VVB_SXCAD, "Vẽ" on the dialog's defaults (middle wall 300 thick, base 350, height 3500,
    ' lid 200, figure scale 5): the slab edges run 2 x 700 + 300 = 1700 (x5) wide at the picked
    ' point, and the lid's top edge stands (350 + 3500 + 200) x 5 above it.
    <Fact>
    Public Sub VVB_draws_the_middle_wall_section_at_the_picked_point()
        Host.AddAnswers({"1000,0"})
        Using f As New main_Vach_Be
            f.VE_VACH_BE()
        End Using
        Dim bt = LinesOn("LA.BT")
        Assert.Contains(bt, Function(l) l.StartPoint = New Point3d(1000, 0, 0) AndAlso l.EndPoint = New Point3d(9500, 0, 0))
        Assert.Contains(bt, Function(l) l.StartPoint = New Point3d(9500, 20250, 0) AndAlso l.EndPoint = New Point3d(1000, 20250, 0))
        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString.StartsWith("VÁCH VB1"))
    End Sub

    ' VVB_SXCAD with the wall height box left empty: no section of height 0, the error is shown.
    <Fact>
    Public Sub VVB_reports_an_empty_size_box()
        Dim said As New List(Of String)
        Host.AddAnswers({"1000,0"})
        Ui.Answer("OK", said)
        Using f As New main_Vach_Be
            f.txt_CDD_V.Text = ""
            f.VE_VACH_BE()
        End Using
        Assert.Single(said)
    End Sub

    ' A marker of the wall section (KHT_1) on a drawing without the text style STEXT: the error is
    ' shown and no marker is left half drawn, line and circle without their texts.
    <Fact>
    Public Sub VVB_marker_is_not_left_half_drawn_without_its_text_style()
        NewDrawing()
        Dim said As New List(Of String)
        Ui.Answer("OK", said)
        mdl_vach_be.KHT_1(1000, 0, "0", "0", "Ø12a200", "1", 1, 0, 0)
        Assert.Single(said)
        Assert.Empty(Ents(Of Entity)())
    End Sub

    ' The 3D tank window's "Vẽ vách" (VeVachBe_3D after its licence check): a middle wall of 200
    ' gets its two faces 200 apart in the middle of 2 x 700 of slab, and its bar list.
    <Fact>
    Public Sub Tank_3D_wall_section_puts_the_faces_a_wall_apart()
        Dim d As New WallDesignData With {.Ten_V = "V1", .LOAI_VACH = "Vách giữa", .L_V = 4000, .TY_LE_HINH = 1}
        Dim ck As Tao_Thep.CauKienInfor
        Using tr = Db().TransactionManager.StartTransaction()
            ck = WallDrawModule_Be3D.DrawWall(d, Point3d.Origin, 35, 50)
            tr.Commit()
        End Using
        Assert.Equal("V1", ck.TenCK)
        Assert.NotEmpty(ck.Steels)
        Dim faces = Ents(Of Polyline)().Where(Function(p) p.Layer = "LA.BT").Select(Function(p) p.GetPoint2dAt(3).X).OrderBy(Function(x) x).ToList()
        Assert.Equal({700.0, 900.0}, faces)
        Assert.Contains(LinesOn("LA.BT"), Function(l) l.StartPoint = Point3d.Origin AndAlso l.EndPoint = New Point3d(1600, 0, 0))
    End Sub

    ' VELANHTO_VALLAVAN draws a lintel between two picked points (extended by its bearing into the
    ' walls); THONGKELANHTO_SXCAD then draws its section and schedule and labels it LT-1 on the
    ' plan, 100 left of and above its middle. Running the schedule again replaces that label.
    <Fact>
    Public Sub Lintel_schedule_labels_the_plan_once()
        With sys_LanhTo
            .NgamTuong_LT = 200 : .B1_LT = 220 : .H1_LT = 200 : .CDo_LT = 3300 : .SL1_LT = 4 : .Loai_LT = 1
            .Fi1_LT = 12 : .Fi2_LT = 6 : .A2_LT = 200 : .Fi3_LT = 6 : .A3_LT = 200 : .Fi4_LT = 6 : .A4_LT = 200
            .TyLeMatCat = 20 : .TyLeMatBang = 100
        End With
        Host.AddAnswers({"0,0", "3000,0", "all", "0,-5000", "all", "0,-9000"})
        Using f As New Frm_Linto
            f.VE_GHI_Xdata()
            Dim lintel = Ents(Of Polyline)().First()
            Assert.Equal(New Point3d(-200, 0, 0), lintel.StartPoint)
            Assert.Equal(New Point3d(3200, 0, 0), lintel.EndPoint)

            f.XuatMongThongKe1()
            Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString.Contains("LANH TÔ LT-1") AndAlso t.TextString.Contains("L=3400"))
            f.XuatMongThongKe1()
        End Using
        Dim labels = Ents(Of DBText)().Where(Function(t) t.TextString = "LT-1").ToList()
        Assert.Single(labels)
        Assert.Equal(New Point3d(1400, 100, 0), labels(0).Position)
    End Sub

    ' THONGKELANHTO_SXCAD on a lintel at level 3000 (a whole metre) marks the section "+3.000", where the mark
    ' read "+300" (the quotient with two zeros added).
    <Fact>
    Public Sub Lintel_schedule_marks_a_whole_metre_level_in_metres()
        With sys_LanhTo
            .NgamTuong_LT = 200 : .B1_LT = 220 : .H1_LT = 200 : .CDo_LT = 3000 : .SL1_LT = 4 : .Loai_LT = 1
            .Fi1_LT = 12 : .Fi2_LT = 6 : .A2_LT = 200 : .Fi3_LT = 6 : .A3_LT = 200 : .Fi4_LT = 6 : .A4_LT = 200
            .TyLeMatCat = 20 : .TyLeMatBang = 100
        End With
        Host.AddAnswers({"0,0", "3000,0", "all", "0,-5000"})
        Using f As New Frm_Linto
            f.VE_GHI_Xdata()
            f.XuatMongThongKe1()
        End Using
        Dim texts = Ents(Of DBText)().Select(Function(t) t.TextString).ToList()
        Assert.Contains("+3.000", texts)
        Assert.DoesNotContain("+300", texts)
    End Sub

    ' SXCAD_WREC with the palette's wall type (T1, 200 x 3000): the picked rectangle becomes the
    ' wall's axis, joining the middles of its short sides, and its short side the thickness,
    ' stored on the axis for the wall counts to read.
    <Fact>
    Public Sub Wall_rectangle_becomes_its_axis_with_the_wall_data()
        Host.AddAnswers({"0,0", "3000,250"})
        Dim cot = WallInfor.ReadColumn("T1", "200", "3000", "")
        cot.Prefix = "T"
        Mat_Bang_Tuong.DrawMBWOffsets.DrawWallPlineRectangle(cot)
        Dim axis = Ents(Of Polyline)().Single()
        Assert.Equal("SXC.TUONG", axis.Layer)
        Assert.Equal(125.0, axis.StartPoint.Y)
        Assert.Equal(3000.0, axis.Length)
        Dim w = WallInfor.ReadFrom(axis)
        Assert.Equal({"T1", "T"}, {w.Name, w.Prefix})
        Assert.Equal({250.0, 3000.0}, {w.B, w.H})
    End Sub

    ' The wall summary of a selection (TongHopTuong, as the wall bill runs it) while another
    ' dimension of the drawing sits on a locked layer: the wall T1 of 3000 x 200 is still summed.
    <Fact>
    Public Sub Wall_summary_passes_a_dimension_on_a_locked_layer()
        Dim rd As New RotatedDimension(0, Point3d.Origin, New Point3d(3000, 0, 0), New Point3d(0, 300, 0), "", ObjectId.Null)
        Dim cot = WallInfor.ReadColumn("T1", "200", "3000", "")
        cot.Prefix = "T"
        cot.SaveTo(rd)
        Dim id = Add(rd)
        Draw("layer KHOA", "dim 0,5000 2000,5000 0,5500 layer=KHOA")
        Using tr = Db().TransactionManager.StartTransaction()
            Dim lt = CType(tr.GetObject(Db().LayerTableId, OpenMode.ForRead), LayerTable)
            CType(tr.GetObject(lt("KHOA"), OpenMode.ForWrite), LayerTableRecord).IsLocked = True
            tr.Commit()
        End Using
        Dim walls = Mat_Bang_Tuong.TongHopTuongs.TongHopTuong({id}.ToList(), False)
        Assert.Equal("T1", walls.Single().Name)
        Assert.Equal(3.0, walls.Single().L, 6)
    End Sub

    ' The wall quantity dialog (frm_Tuong_Khoi_Luong, opened with the plan's wall summary): a wall
    ' T1 of 5 x 3 m, 0.2 thick, bills 5 x 3 x 0.2 = 3 m3 of masonry and both faces' plaster.
    <Fact>
    Public Sub Wall_quantities_bill_masonry_and_plaster()
        Dim pl As New Polyline()
        pl.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0) : pl.AddVertexAt(1, New Point2d(5000, 0), 0, 0, 0)
        pl.AddVertexAt(2, New Point2d(5000, 3000), 0, 0, 0) : pl.AddVertexAt(3, New Point2d(0, 3000), 0, 0, 0)
        pl.Closed = True
        Dim w As New Mat_Bang_Dam.ItemSegment With {.Name = "T1", .ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Wall, .T = 0.2}
        w.Rectangle = New Mat_Bang_Dam.Rectangle(pl)
        Dim wall As New Mat_Bang_Dam.ItemSegment With {.Name = "T1", .B = 200, .L = 5000}
        wall.Items.Add(w)
        Dim fl As New Mat_Bang_Dam.FloorSumary
        fl.Walls.Add(wall)
        Using f As New frm_Tuong_Khoi_Luong
            f.Lay_khoi_luong_MB(fl)
            Dim rows = f.Data123.Rows.Cast(Of System.Windows.Forms.DataGridViewRow)().Select(Function(r) Convert.ToString(r.Cells(2).Value)).ToList()
            Assert.Contains("T1: 5*3*0.2 = 3", rows)
            Assert.Contains("T1: 2.0*5*3 = 30", rows)
            Assert.Equal(3.0, f.DKL(80).KhoiLuong, 6)
            Assert.StartsWith("Tổng giá trị phần tường", f.txt_tong_gia_tri_cong_trinh.Text)
        End Using
    End Sub

    ' A wall T1 in two pieces of 5 x 3 m, 0.2 thick, with a door of 0.9 x 2.1 m: the door comes off
    ' the masonry once, 6 - 2.1 x 0.9 x 0.2 = 5.622 m3, and off the plaster once, 60 - 2 x 2.1 x 0.9
    ' = 56.22 m2.
    <Fact>
    Public Sub Wall_quantities_take_a_door_off_a_two_piece_wall_once()
        Dim wall As New Mat_Bang_Dam.ItemSegment With {.Name = "T1", .B = 200, .L = 10000}
        For Each x0 In {0, 5000}
            wall.Items.Add(New Mat_Bang_Dam.ItemSegment With {.Name = "T1", .ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Wall, .T = 0.2, .Rectangle = New Mat_Bang_Dam.Rectangle(SlabBarTests.Rect(x0, 0, x0 + 5000, 3000))})
        Next
        wall.Items.Add(New Mat_Bang_Dam.ItemSegment With {.Name = "D1", .ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Door, .T = 200, .Rectangle = New Mat_Bang_Dam.Rectangle(SlabBarTests.Rect(1000, 0, 1900, 2100))})
        Dim fl As New Mat_Bang_Dam.FloorSumary
        fl.Walls.Add(wall)
        Using f As New frm_Tuong_Khoi_Luong
            f.Lay_khoi_luong_MB(fl)
            Assert.Equal(5.622, f.DKL(80).KhoiLuong, 6)
            Assert.Equal(56.22, f.DKL(81).KhoiLuong, 6)
        End Using
    End Sub

    ' WSEC_SXCAD's elevation of the walls behind the cut: a far wall seen from 1000 to 6000 along
    ' the cut is trimmed where a nearer wall (its face from 4000 to 8000) hides it, so 1000-4000 shows.
    <Fact>
    Public Sub Section_trims_a_far_wall_where_a_nearer_wall_hides_it()
        Dim face As New Mat_Bang_Dam.ItemSegment With {.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Wall,
            .RCLeft = New Line(New Point3d(4000, 500, 0), New Point3d(8000, 500, 0)),
            .RCRight = New Line(New Point3d(4000, 700, 0), New Point3d(8000, 700, 0))}
        Dim near As New Mat_Bang_Dam.ItemSegment
        near.Items.Add(face)
        Dim p1 As New Point3d(1000, 0, 0), p2 As New Point3d(6000, 0, 0)
        Mat_Bang_Tuong.cmdWSections.EditByNearWalls(New Line(Point3d.Origin, New Point3d(10000, 0, 0)), {near}.ToList(), p1, p2)
        Assert.Equal(New Point3d(1000, 0, 0), p1)
        Assert.Equal(New Point3d(4000, 0, 0), p2)
    End Sub
End Class
