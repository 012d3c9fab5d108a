Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports Xl = Microsoft.Office.Interop.Excel

' The plan and slab-rebar tools of the vallavan plug-in, run on the AutoCAD stand-in's
' drawing as the runner runs them: prompts are answered from Host's answer list. Each test looks only
' at the entities it draws.
<Collection("vallavan")>
Public Class MbdTests

    Private Shared Function Db() As Database
        Return Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    End Function

    ' A bar block at x with its lengths L1 and L3 set: the setup template's slab bar "THEP-LOAI 1", or KHAC, a dynamic
    ' block of the user's own drawing with the same properties. Returns its text position "Position1 X".
    Private Shared Function Bar(name As String, x As Double, l1 As Double, l3 As Double) As DynamicBlockReferenceProperty
        vallavan.mdl_setup_sxcad.Khoi_Tao_sxcad()
        If Not CType(Db().BlockTableId.GetObject(OpenMode.ForRead), BlockTable).Has(name) Then
            For Each l In {"block KHAC", "line 0,0 100,0", "dynprop L1 0", "dynprop L3 0", "dynprop ""Position1 X"" 0", "endblock"}
                Host.AddDrawingLine(Db(), l)
            Next
        End If
        Host.AddDrawingLine(Db(), "insert """ & name & """ " & x & ",0")
        Dim props = Host.SpaceEntities(Db()).OfType(Of BlockReference)().Last().DynamicBlockReferencePropertyCollection.Cast(Of DynamicBlockReferenceProperty)()
        props.Single(Function(p) p.PropertyName = "L1").Value = l1
        props.Single(Function(p) p.PropertyName = "L3").Value = l3
        Return props.Single(Function(p) p.PropertyName = "Position1 X")
    End Function

    ' DOT_VALLAVAN: the text of each slab bar goes to the picked point along the bar, held 100 short
    ' of either end (L1 to the right, L3 to the left); blocks that are no bar are left alone.
    <Fact>
    Public Sub DOT_moves_bar_text_to_the_pick_and_keeps_it_inside_the_bar()
        Dim inside = Bar("THEP-LOAI 1", 0, 1000, 500)
        Dim past = Bar("THEP-LOAI 1", 5000, 1000, 500)
        Dim other = Bar("KHAC", 0, 1000, 500)
        Host.AddAnswers({"all", "300,40"})
        Call New vallavan.Mat_Bang_Dam.cmdDongTextThepSan().DongTextThepSan()
        Assert.Equal(300.0, CDbl(inside.Value), 6)
        Assert.Equal(-400.0, CDbl(past.Value), 6)
        Assert.Equal(0.0, CDbl(other.Value), 6)
    End Sub

    ' The ETABS plan commands read the exported tables with ReadFrom: one DataTable per sheet, named as
    ' the sheet. The extension test ignores case, so an upper-case ".XLSX" reads the same.
    <Fact>
    Public Sub ReadFrom_reads_each_sheet_of_an_etabs_export_as_a_table()
        Dim dir = Path.Combine(Path.GetTempPath(), "mbd-etabs")
        Directory.CreateDirectory(dir)
        Dim xlApp = New Xl.Application()
        Dim wb = xlApp.Workbooks.Add()
        Dim ws = CType(wb.Worksheets(1), Xl.Worksheet)
        ws.Name = "Beam Object Connectivity"
        CType(ws.Cells(1, 1), Xl.Range).Value2 = "Unique Name"
        CType(ws.Cells(2, 1), Xl.Range).Value2 = "B12"
        wb.SaveAs(Path.Combine(dir, "MODEL.XLSX"))
        Dim f = Path.Combine(dir, "model.xlsx")
        wb.SaveAs(f)
        Dim ds = vallavan.Mat_Bang_Dam.ReadXlsxFiles.ReadFrom(f)
        Assert.Equal("B12", CStr(ds.Tables("Beam Object Connectivity").Rows(1)(0)))
        Assert.Equal("B12", CStr(vallavan.Mat_Bang_Dam.ReadXlsxFiles.ReadFrom(Path.Combine(dir, "MODEL.XLSX")).Tables("Beam Object Connectivity").Rows(1)(0)))
        ' The workbook and its Excel go, so that no later export finds them running.
        wb.Close(False)
        xlApp.Quit()
    End Sub

    ' The wall export (ExportKLTuong_Old) lists each wall of an axis with the openings that lie on it. A door that starts
    ' at the joint of two walls is deducted from the wall that holds its middle only.
    Private Shared Function Segment(type As vallavan.Mat_Bang_Dam.ItemSegmentType, x1 As Double, x2 As Double, h As Double) As vallavan.Mat_Bang_Dam.ItemSegment
        Dim p1 As New Point3d(x1, 0, 0), p2 As New Point3d(x2, 0, 0)
        Return New vallavan.Mat_Bang_Dam.ItemSegment With {.P01 = p1, .P02 = p2, .T = 0.2, .H = h, .ItemSegmentType = type,
            .Rectangle = New vallavan.Mat_Bang_Dam.Rectangle With {.Curve = vallavan.Mat_Bang_Dam.Curves.FromExtents(p1, New Point3d(x2, 1000 * h, 0)),
                .Dai = (x2 - x1) * 0.001, .Rong = h, .HasValue = True}}
    End Function

    <Fact>
    Public Sub Wall_export_deducts_a_door_at_a_wall_joint_once()
        Dim axis As New vallavan.Mat_Bang_Dam.ItemSegment With {.Name = "A", .P01 = Point3d.Origin, .P02 = New Point3d(6000, 0, 0)}
        axis.Items.Add(Segment(vallavan.Mat_Bang_Dam.ItemSegmentType.Wall, 0, 3000, 3.3))
        axis.Items.Add(Segment(vallavan.Mat_Bang_Dam.ItemSegmentType.Wall, 3000, 6000, 3.3))
        axis.Items.Add(Segment(vallavan.Mat_Bang_Dam.ItemSegmentType.Door, 3000, 3900, 2.2))
        vallavan.Mat_Bang_Dam.ExportKLTuong_Old.ExportOld(New List(Of vallavan.Mat_Bang_Dam.ItemSegment) From {axis})
        Dim ws = CType(Xl.Application.Running.ActiveWorkbook.Worksheets(1), Xl.Worksheet)
        Dim labels = Enumerable.Range(1, 40).Select(Function(r) CStr(CType(ws.Cells(r, 5), Xl.Range).Value2)).ToList()
        Assert.Equal(2, labels.Where(Function(l) l = "Cửa").Count())
        ' A wall of the axis is no opening: it is not deducted (negative count) from its own volume or plaster.
        Assert.DoesNotContain(Enumerable.Range(1, 40), Function(r) labels(r - 1) = "Tường" AndAlso Val(CType(ws.Cells(r, 6), Xl.Range).Value2) < 0)
        Xl.Application.Running.Quit()
    End Sub

    ' MCR_apply ends by closing each free end of the beams with a line across the beam (NoiDauDamConsole), and a
    ' second run refits those lines: a console 400 long (200 wide) keeps one line at each end, at x 0 and 400.
    <Fact>
    Public Sub Console_end_lines_stay_one_at_each_end_on_a_second_run()
        Dim docs = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager
        docs.MdiActiveDocument = Autodesk.AutoCAD.ApplicationServices.DocumentCollectionExtension.Add(docs, "")
        Dim rd As New RotatedDimension(0, Point3d.Origin, New Point3d(400, 0, 0), New Point3d(0, 500, 0), "", ObjectId.Null)
        Using tr = Db().TransactionManager.StartTransaction()
            CType(tr.GetObject(Db().CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(rd)
            tr.AddNewlyCreatedDBObject(rd, True)
            Call New vallavan.Mat_Bang_Dam.BeamInfor With {.Name = "D1", .B = 200, .H = 300, .Dx = "100", .Position = Point3d.Origin}.SaveTo(rd)
            tr.Commit()
        End Using
        vallavan.Mat_Bang_Dam.NoiDauDamConsole.FillTheConsole({rd.ObjectId}.ToList())
        vallavan.Mat_Bang_Dam.NoiDauDamConsole.FillTheConsole({rd.ObjectId}.ToList())
        Dim ends = Host.SpaceEntities(Db()).OfType(Of Line)().Where(Function(l) l.GetXDataForApplication("MIVELIA.MBD.BEA.FIL") IsNot Nothing)
        Assert.Equal({0.0, 400.0}, ends.Select(Function(l) Math.Round(l.StartPoint.X, 6)).OrderBy(Function(x) x).ToArray())
    End Sub

    ' The overlap check of the floor take-off (CheckOverrides, from ReadNamedFloors) takes a curve lying on another as
    ' a duplicate: an arc from 30 to 150 degrees lies on its copy and on a longer arc.
    <Fact>
    Public Sub IsLieOn_finds_an_arc_lying_on_another()
        Dim arc = Function(a1 As Double, a2 As Double) New Arc(Point3d.Origin, 1000, a1 * Math.PI / 180, a2 * Math.PI / 180)
        Assert.True(vallavan.Mat_Bang_Dam.CheckOverrides.IsLieOn(arc(30, 150), arc(30, 150), 3))
        Assert.True(vallavan.Mat_Bang_Dam.CheckOverrides.IsLieOn(arc(30, 150), arc(0, 180), 3))
    End Sub

    ' The section mark of the beam sections (CreateSection): the caller gets back what it drew, the two circles, the
    ' name and the four ticks.
    <Fact>
    Public Sub CreateSection_returns_the_circles_name_and_ticks_it_draws()
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim ents = vallavan.Mat_Bang_Dam.CmdTaoMatCatDams.CreateSection(doc, New Point3d(1000, 500, 0), "A")
        Assert.Equal({"Circle", "Circle", "DBText", "Line", "Line", "Line", "Line"}, ents.Select(Function(e) e.GetType().Name).ToArray())
    End Sub

    ' A region bounded by one circle, which AutoCAD explodes into that circle (the stand-in's region gives two arcs).
    Private Class CircleRegion
        Inherits Region
        Public Overrides Sub Explode(result As DBObjectCollection)
            result.Add(New Circle(Point3d.Origin, Vector3d.ZAxis, 500))
        End Sub
    End Class

    ' Curves.ToPolyline (the outline of a region, as ToPolylineSingle takes it): a circular region gives its circle.
    <Fact>
    Public Sub ToPolyline_of_a_circular_region_gives_its_circle()
        Dim rc = vallavan.Mat_Bang_Dam.Curves.ToPolyline(New CircleRegion())
        Assert.Equal(500.0, CType(Assert.Single(rc.Cast(Of DBObject)()), Circle).Radius)
    End Sub

    ' A one-face region around a circle at x, which AutoCAD explodes into that circle.
    Private Class FaceRegion
        Inherits Region
        Private ReadOnly x As Double
        Sub New(Optional x As Double = 0)
            Me.x = x
            BooleanOperation(BooleanOperationType.BoolUnite, CType(Region.CreateFromCurves(New DBObjectCollection From {Face()})(0), Region))
        End Sub
        Private Function Face() As Circle
            Return New Circle(New Point3d(x, 0, 0), Vector3d.ZAxis, 500)
        End Function
        Public Overrides Sub Explode(result As DBObjectCollection)
            result.Add(Face())
        End Sub
    End Class

    ' A region of two separate faces, which AutoCAD explodes into one subregion per face.
    Private Class TwoFaceRegion
        Inherits FaceRegion
        Public Overrides Sub Explode(result As DBObjectCollection)
            result.Add(New FaceRegion(0)) : result.Add(New FaceRegion(2000))
        End Sub
    End Class

    ' Curves.GetPolylines (as TryCombine takes a region): each face of a two-face region gives its loop once.
    <Fact>
    Public Sub GetPolylines_of_a_two_face_region_gives_each_loop_once()
        Assert.Equal(2, vallavan.Mat_Bang_Dam.Curves.GetPolylines(New TwoFaceRegion()).Count)
    End Sub

    ' Curves.TryCombine of an exploded two-face region (as the wall plan takes a region's loops), and ToPolyline: both loops.
    <Fact>
    Public Sub TryCombine_and_ToPolyline_of_a_two_face_region_give_both_loops()
        Assert.Equal(2, vallavan.Mat_Bang_Dam.Curves.TryCombine(vallavan.Mat_Bang_Dam.Curves.Explode(New TwoFaceRegion()), False, 0.01).Count)
        Assert.Equal(2, vallavan.Mat_Bang_Dam.Curves.ToPolyline(New TwoFaceRegion()).Count)
    End Sub

    ' Coords.Set on a text moves it to the given point and leaves the caller's points as they are.
    <Fact>
    Public Sub Set_moves_a_text_to_the_point()
        Dim docs = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager
        docs.MdiActiveDocument = Autodesk.AutoCAD.ApplicationServices.DocumentCollectionExtension.Add(docs, "")
        Dim txt As New DBText With {.Position = New Point3d(10, 10, 0), .Height = 2.5, .TextString = "A"}
        Dim pts As New Point3dCollection From {New Point3d(300, 200, 0)}
        vallavan.Mat_Bang_Dam.Coords.Set(txt, pts)
        Assert.True(txt.Position.IsEqualTo(New Point3d(300, 200, 0)), txt.Position.ToString())
        Assert.Equal(1, pts.Count)
    End Sub

    ' A slab bar (InsertSteel, of the slab plan) in a drawing without the bar blocks yet: the set-up template's blocks
    ' are brought in and a 10 bar is placed as "THEP-LOAI 1" at the middle of its line.
    <Fact>
    Public Sub InsertSteel_brings_in_the_bar_block_and_places_the_bar()
        Dim docs = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager
        docs.MdiActiveDocument = Autodesk.AutoCAD.ApplicationServices.DocumentCollectionExtension.Add(docs, "")
        Dim id = vallavan.Mat_Bang_Dam.InsertSteelBlocks2.InsertSteel(New Line(Point3d.Origin, New Point3d(4000, 0, 0)), "", "10a200", "400|400",
                                                                     New Line(New Point3d(2000, -1000, 0), New Point3d(2000, 1000, 0)))
        Assert.False(id.IsNull)
        Dim bar = CType(id.GetObject(OpenMode.ForRead), BlockReference)
        Assert.Equal("THEP-LOAI 1", bar.Name)
        Assert.True(bar.Position.DistanceTo(New Point3d(2000, 0, 0)) < 0.001, bar.Position.ToString())
    End Sub

    ' The beam lengths of a floor (CalculateLength, as the storey quantities TKL_VALLAVAN take them)
    ' stretch the outer ends of a beam to the floor outline: a one-span beam whose line stops 200 short
    ' of the outline at both ends reaches it at both.
    <Fact>
    Public Sub CalculateLength_takes_a_one_span_beam_to_the_outline_at_both_ends()
        Dim edges = vallavan.Mat_Bang_Dam.Curves.Explode(SlabBarTests.Rect(0, 0, 6000, 3000)).Cast(Of Curve)().ToList()
        Dim span As Curve = New Line(New Point3d(200, 1500, 0), New Point3d(5800, 1500, 0))
        vallavan.Mat_Bang_Dam.DocMatBangDam.ExtendTo(span, edges, 500, Intersect.ExtendThis, True, True)
        Assert.Equal({0.0, 6000.0}, {span.StartPoint.X, span.EndPoint.X})
    End Sub
End Class
