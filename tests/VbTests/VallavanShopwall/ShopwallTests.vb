Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan.Shop_Tuong
Imports Xl = Microsoft.Office.Interop.Excel

' Wall shop drawings (Shop_Tuong): walls, openings, dimensions, checks and quantity tables on the AutoCAD
' stand-in's drawing. The commands check the licence first (BanQuyenShop, always refused here);
' The tests begin behind it and call what the commands call after the check.
<Collection("vallavan")>
Public Class ShopwallTests
    Inherits DrawingTests

    Public Sub New()
        Dim s = WallSettings.Current
        s.WallWidth = 200 : s.Justification = "Tim" : s.UseDirectHeight = True : s.DirectHeight = 3200 : s.Dim2Lop = False
    End Sub

    ' TVE_SXCAD after the check: the centerline through the picked points becomes a wall.
    Private Shared Function VeTuong(ParamArray pts As Point2d()) As ObjectId
        Dim tim As New Polyline()
        For i = 0 To pts.Length - 1
            tim.AddVertexAt(i, pts(i), 0, 0, 0)
        Next
        Dim s = WallSettings.Current
        Return WallEngine.CreateWall(Db(), WallEngine.OffsetToCenter(tim, s.WallWidth, s.Justification), s.TaoWallData(), False)
    End Function

    ' A 6 m wall with a 900 x 2200 door (TMOLO_SXCAD after the dialog).
    Private Shared Function TuongCoCua() As ObjectId
        Dim id = VeTuong(New Point2d(0, 0), New Point2d(6000, 0))
        Assert.Equal("ok", WallEngine.InsertOpening(Db(), id, New Point3d(1000, 0, 0), New Point3d(1900, 0, 0), "D1", 0, 2200, "D", ""))
        Return id
    End Function

    ' TVE_SXCAD / TTHONGKE_SXCAD: the wall's two faces stand 100 either side of the centerline, and
    ' the count gives 6 x 3.2 x 0.2 = 3.84 m3.
    <Fact>
    Public Sub Wall_gets_faces_either_side_and_is_counted()
        VeTuong(New Point2d(0, 0), New Point2d(6000, 0))
        Dim ys = Ents(Of Polyline)().Where(Function(p) p.Layer = "SXC_TUONG").Select(Function(p) p.GetPoint3dAt(0).Y).OrderBy(Function(y) y).ToList()
        Assert.Equal({-100.0, 100.0}, ys)
        Dim bao = WallEngine.ScanWalls(Db())
        Assert.Contains("Tong so buc tuong: 1", bao)
        Assert.Contains("V xay 3.84 m3", bao)
    End Sub

    ' TMOLO_SXCAD: the faces break at the door and the door's volume comes off the wall.
    <Fact>
    Public Sub Opening_breaks_faces_and_comes_off_the_volume()
        TuongCoCua()
        Dim mat = Ents(Of Polyline)().Where(Function(p) p.Layer = "SXC_TUONG").Select(Function(p) p.Length).OrderBy(Function(l) l).ToList()
        Assert.Equal({1000.0, 1000.0, 4100.0, 4100.0}, mat)
        Dim bao = WallEngine.ScanWalls(Db())
        Assert.Contains("V xay 3.444 m3", bao)
        Assert.Contains("D1: 1 cai | DT lo 1.98 m2", bao)
    End Sub

    ' TBANGKL_SXCAD: one wall row and one door row, the door taking 0.9 x 2.2 x 0.2 = 0.40 m3 off.
    <Fact>
    Public Sub Quantity_table_lists_wall_and_door()
        TuongCoCua()
        Dim ts As New List(Of KLTuongDong), cs As New List(Of KLCuaDong)
        Assert.Equal(2, BangKhoiLuong.ThuThap(Db(), Nothing, ts, cs, False))
        BangKhoiLuong.TaoBangCad(Db(), New Point3d(0, -5000, 0), ts, cs)
        Dim tb = Assert.Single(Ents(Of Table)())
        Dim hang = Enumerable.Range(0, tb.NumRows).Select(Function(r) Enumerable.Range(0, tb.NumColumns).Select(Function(c) tb.Cells(r, c).TextString).ToList()).ToList()
        Dim tuong = hang.Single(Function(h) h(1) = "T1")
        Assert.Equal({"1", "6", "3.2", "0.2"}, tuong.Skip(3).Take(4))
        Dim cua = hang.Single(Function(h) h(1) = "D1")
        Assert.Equal("0.40", cua(11))
    End Sub

    ' TKLEXCEL_SXCAD: the same table goes to a workbook in the drawing's folder (or Documents).
    <Fact>
    Public Sub Quantity_table_goes_to_excel()
        TuongCoCua()
        Dim ts As New List(Of KLTuongDong), cs As New List(Of KLCuaDong)
        BangKhoiLuong.ThuThap(Db(), Nothing, ts, cs, False)
        Dim x = GetType(Xl.Application)   ' the interop assembly is loaded, as in the host
        Dim loi = ""
        Dim tep = BangKhoiLuong.XuatExcel(Db(), ts, cs, loi)
        Assert.Equal("", loi)
        Assert.True(File.Exists(tep))
        Dim ws = CType(Xl.Application.Running.ActiveWorkbook.Worksheets(1), Xl.Worksheet)
        Assert.Equal("BẢNG TỔNG HỢP KHỐI LƯỢNG", CStr(ws.Cells(2, 1).Value))
        ' TSOIEXCEL_SXCAD: the wall's name finds its row in the open workbook, which turns yellow.
        Dim xlChay = LinkExcel.ExcelDangChay()
        Assert.False(LinkExcel.ChonDongTheoKyHieu(xlChay, "T9"))
        Assert.True(LinkExcel.ChonDongTheoKyHieu(xlChay, "T1"))
        Dim r = Enumerable.Range(1, 30).First(Function(i) CStr(ws.Cells(i, 2).Text) = "T1")
        Assert.Equal(&HFFFF, CInt(CType(ws.Cells(r, 1), Xl.Range).Interior.Color))
        LinkExcel.BoToVang()
        Xl.Application.Running.Quit()
        File.Delete(tep)
    End Sub

    ' TDIMTUONG_SXCAD: the chain runs end - door - door - end on the picked side, plus an overall
    ' row with Dim2Lop.
    <Fact>
    Public Sub Wall_dimension_chains_the_door_edges()
        Dim id = TuongCoCua()
        Dim info As DimTuong.ThongTinDim = Nothing, loi = ""
        Assert.True(DimTuong.ChuanBiDim(Db(), id, New Point3d(3000, 0, 0), info, loi))
        WallSettings.Current.Dim2Lop = True
        Assert.Equal(4, DimTuong.VeDimTheoDiem(Db(), info, New Point3d(3000, 800, 0)))
        Dim dims = Ents(Of AlignedDimension)()
        Assert.Equal({900.0, 1000.0, 4100.0, 6000.0}, dims.Select(Function(d) d.XLine1Point.DistanceTo(d.XLine2Point)).OrderBy(Function(v) v))
        Assert.All(dims.Take(3), Sub(d) Assert.Equal(800.0, d.DimLinePoint.Y, 6))
        Assert.True(dims(3).DimLinePoint.Y > 800)
    End Sub

    ' A curved wall segment is not dimensioned.
    <Fact>
    Public Sub Curved_wall_segment_is_refused()
        Dim tim As New Polyline()
        tim.AddVertexAt(0, New Point2d(0, 0), 1, 0, 0) : tim.AddVertexAt(1, New Point2d(2000, 0), 0, 0, 0)
        Dim id = WallEngine.CreateWall(Db(), tim, WallSettings.Current.TaoWallData(), False)
        Dim info As DimTuong.ThongTinDim = Nothing, loi = ""
        Assert.False(DimTuong.ChuanBiDim(Db(), id, New Point3d(1000, -1000, 0), info, loi))
        Assert.Equal("đoạn tường cong.", loi)
    End Sub

    ' TKIEMTRA_SXCAD: a copied door tag left behind on the wall is reported.
    <Fact>
    Public Sub Check_reports_a_copied_door_tag()
        TuongCoCua()
        Assert.Contains("KẾT QUẢ: PASS", Output(Sub() KiemTraCommands.TKIEMTRA_SXCAD()))
        Dim tag = Ents(Of BlockReference)().Single(Function(b) b.Layer = "SXC_GHICHUCUA")
        Using tr = Db().TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(Db().CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim ban = CType(tag.Clone(), Entity)
            ms.AppendEntity(ban) : tr.AddNewlyCreatedDBObject(ban, True)
            tr.Commit()
        End Using
        Dim bao = Output(Sub() KiemTraCommands.TKIEMTRA_SXCAD())
        Assert.Contains("[FAIL] B.", bao)
    End Sub
    ' TXOA_SXCAD after the check: the wall goes with its faces and the name tag TGHICHU_SXCAD gave
    ' it, so TKIEMTRA_SXCAD finds no wall and nothing derived from one.
    <Fact>
    Public Sub Deleted_wall_leaves_no_tag_behind()
        Dim id = VeTuong(New Point2d(0, 0), New Point2d(6000, 0))
        WallEngine.GhiChuTatCa(Db(), New ObjectIdCollection({id}), 0)
        Assert.Single(Ents(Of BlockReference)(), Function(b) b.Layer = WallSettings.Current.TagLayer)
        WallEngine.DeleteWall(Db(), id)
        Assert.Contains("Tường: 0 | entity dẫn xuất: 0", Output(Sub() KiemTraCommands.TKIEMTRA_SXCAD()))
    End Sub

    ' TS3D_SXCAD after the check: the 6 m wall stands 200 thick and 3200 high from the floor's
    ' bottom level; TS3DXOA_SXCAD knows the solid as one it made.
    <Fact>
    Public Sub Wall_3d_stands_on_the_floor_level()
        Dim id = VeTuong(New Point2d(0, 0), New Point2d(6000, 0))
        Dim z0 = WallSettings.Current.FloorBottomElev
        Using tr = Db().TransactionManager.StartTransaction()
            Dim ids = Shop3DEngine.Tao3D(Db(), tr, New List(Of ObjectId) From {id})
            Assert.True(Shop3DEngine.LaKhoi3D(tr, Assert.Single(ids)))
            tr.Commit()
        End Using
        Dim ext = Assert.Single(Ents(Of Solid3d)()).GeometricExtents
        Assert.Equal(New Point3d(0, -100, z0), ext.MinPoint)
        Assert.Equal(New Point3d(6000, 100, z0 + 3200), ext.MaxPoint)
    End Sub

    ' CKVE_VALLAVAN / CKTHONGKE_VALLAVAN: two slabs of one name count together as area x thickness,
    ' a skirting by its length.
    <Fact>
    Public Sub Member_count_sums_slabs_by_name()
        Using tr = Db().TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(Db().CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            For Each x0 In {0.0, 10000.0}
                Dim pl As New Polyline()
                pl.AddVertexAt(0, New Point2d(x0, 0), 0, 0, 0) : pl.AddVertexAt(1, New Point2d(x0 + 4000, 0), 0, 0, 0)
                pl.AddVertexAt(2, New Point2d(x0 + 4000, 3000), 0, 0, 0) : pl.AddVertexAt(3, New Point2d(x0, 3000), 0, 0, 0)
                pl.Closed = True
                ms.AppendEntity(pl) : tr.AddNewlyCreatedDBObject(pl, True)
                CauKienEngine.GanData(Db(), tr, pl, New CauKienData With {.Ten = "S1", .Loai = "SA", .Day = 120})
            Next
            Dim len As New Polyline()
            len.AddVertexAt(0, New Point2d(0, -500), 0, 0, 0) : len.AddVertexAt(1, New Point2d(2500, -500), 0, 0, 0)
            ms.AppendEntity(len) : tr.AddNewlyCreatedDBObject(len, True)
            CauKienEngine.GanData(Db(), tr, len, New CauKienData With {.Ten = "L1", .Loai = "LG"})
            tr.Commit()
        End Using
        Dim dong = CauKienEngine.ThongKe(Db(), Nothing)
        Dim san = dong.Single(Function(d) d.Ten = "S1")
        Assert.Equal(2, san.SoLuong)
        Assert.Equal(2.88, san.Mm3 / 1000000000.0, 6)
        Assert.Equal(2500.0, dong.Single(Function(d) d.Ten = "L1").DaiMm, 6)
    End Sub

    ' TMATCAT_VALLAVAN after the check: a cut across the 6 m wall, looked at along +X, draws only
    ' the cut piece (200 x 3200) at the placing point, with its level boxes and title.
    <Fact>
    Public Sub Section_draws_only_the_cut_piece_of_the_wall()
        VeTuong(New Point2d(0, 0), New Point2d(6000, 0))
        Dim boxes As New List(Of Double())
        Dim n As Integer
        Using tr = Db().TransactionManager.StartTransaction()
            n = MatCatEngine.VeMatCat(Db(), tr, New Point3d(3000, -1000, 0), New Point3d(3000, 1000, 0), New Point3d(10000, 0, 0), "A", boxes, Vector3d.XAxis)
            tr.Commit()
        End Using
        Assert.Equal(1, n)
        Dim cut = Ents(Of Polyline)().Single(Function(p) p.Layer = "SXC_TUONG" AndAlso p.StartPoint.X > 9000)
        Dim ext = cut.GeometricExtents
        Assert.Equal(New Point3d(10900, 0, 0), ext.MinPoint)
        Assert.Equal(New Point3d(11100, 3200, 0), ext.MaxPoint)
        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString.Contains("MẶT CẮT A-A"))
        Assert.Contains(boxes, Function(b) b(1) = 3200)
    End Sub
    ' A 400 x 400 column block C1, 3000 high and plastered outside (CKVE_VALLAVAN's column).
    Private Shared Function Cot(x As Double) As ObjectId
        Using tr = Db().TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(Db().BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim btr As New BlockTableRecord() : btr.Name = "COT_" & CInt(x)
            bt.Add(btr) : tr.AddNewlyCreatedDBObject(btr, True)
            Dim kt = SlabBarTests.Rect(-200, -200, 200, 200)
            btr.AppendEntity(kt) : tr.AddNewlyCreatedDBObject(kt, True)
            Dim ms = CType(tr.GetObject(Db().CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim br As New BlockReference(New Point3d(x, 0, 0), btr.ObjectId)
            ms.AppendEntity(br) : tr.AddNewlyCreatedDBObject(br, True)
            CauKienEngine.GanData(Db(), tr, br, New CauKienData With {.Ten = "C1", .Loai = "CO", .Cao = 3000, .TratMode = "Ngoai"})
            tr.Commit()
            Return br.ObjectId
        End Using
    End Function

    ' TMOLO_SXCAD on a closed wall (a 6 x 4 m room): the faces break at the door as on an open wall.
    <Fact>
    Public Sub Closed_wall_faces_break_at_the_door()
        Dim id = WallEngine.CreateWall(Db(), SlabBarTests.Rect(0, 0, 6000, 4000), WallSettings.Current.TaoWallData(), False)
        Assert.Equal("ok", WallEngine.InsertOpening(Db(), id, New Point3d(1000, 0, 0), New Point3d(1900, 0, 0), "D1", 0, 2200, "D", ""))
        Dim mat = Ents(Of Polyline)().Where(Function(p) p.Layer = "SXC_TUONG").Select(Function(p) p.Length).OrderBy(Function(l) l).ToList()
        Assert.Equal({18300.0, 19900.0}, mat)
    End Sub

    ' TXUATBAO_SXCAD on a straight wall and a closed wall (a room), which gives no outline to join:
    ' the straight wall is joined, the closed one stays.
    <Fact>
    Public Sub Join_keeps_a_wall_it_cannot_join()
        Dim thang = VeTuong(New Point2d(0, 10000), New Point2d(6000, 10000))
        Dim id = WallEngine.CreateWall(Db(), SlabBarTests.Rect(0, 0, 6000, 4000), WallSettings.Current.TaoWallData(), False)
        WallEngine.JoinWalls(Db(), New ObjectIdCollection({thang, id}))
        Assert.Equal({id}, Ents(Of Polyline)().Where(Function(p) p.Layer <> "SXC_TUONG").Select(Function(p) p.ObjectId))
    End Sub

    ' TKLEXCEL_SXCAD with a plastered column and no wall: the total row still sums the column's
    ' outside plaster, 4 x 0.4 x 3 = 4.8 m2.
    <Fact>
    Public Sub Excel_total_row_sums_column_plaster_without_walls()
        Cot(0)
        Dim ts As New List(Of KLTuongDong), cs As New List(Of KLCuaDong)
        BangKhoiLuong.ThuThap(Db(), Nothing, ts, cs, False)
        Dim x = GetType(Xl.Application)
        Dim loi = ""
        Dim tep = BangKhoiLuong.XuatExcel(Db(), ts, cs, loi)
        Assert.Equal("", loi)
        Dim ws = CType(Xl.Application.Running.ActiveWorkbook.Worksheets(1), Xl.Worksheet)
        Dim r = Enumerable.Range(1, 30).First(Function(i) CStr(ws.Cells(i, 1).Text) = "CỘNG TỔNG")
        Assert.Equal(4.8, CDbl(ws.Cells(r, 18).Value), 6)
        Xl.Application.Running.Quit()
        File.Delete(tep)
    End Sub

    ' A column copied with its name tag: the copy takes the tag over, and labelling it again keeps
    ' that one tag instead of adding a second.
    <Fact>
    Public Sub Copied_column_keeps_one_tag()
        Dim a = Cot(0), b = Cot(20000)
        Using tr = Db().TransactionManager.StartTransaction()
            CauKienEngine.DatGhiChuCot(Db(), tr, a, CauKienEngine.DocData(tr, a))
            tr.Commit()
        End Using
        Dim tagA = Ents(Of BlockReference)().Single(Function(t) t.ObjectId <> a AndAlso t.ObjectId <> b)
        Using tr = Db().TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(Db().CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim ban = CType(tagA.Clone(), Entity)
            ban.TransformBy(Matrix3d.Displacement(New Vector3d(20000, 0, 0)))
            ms.AppendEntity(ban) : tr.AddNewlyCreatedDBObject(ban, True)
            tr.Commit()
        End Using
        For lan = 1 To 2
            Using tr = Db().TransactionManager.StartTransaction()
                CauKienEngine.DatGhiChuCot(Db(), tr, b, CauKienEngine.DocData(tr, b))
                tr.Commit()
            End Using
        Next
        Assert.Single(Ents(Of BlockReference)(), Function(t) t.ObjectId <> b AndAlso t.Position.X > 10000)
    End Sub
End Class
