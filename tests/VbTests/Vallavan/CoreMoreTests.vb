Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' The core's detail-copy command (SGK_VALLAVAN) and the trimming it rests on, run behind the
' licence check as the command runs them after it.
<Collection("vallavan")>
Public Class CoreMoreTests
    Inherits DrawingTests

    ' SGK_VALLAVAN: the window's contents are trimmed to it, framed, and a copy is placed at the
    ' picked point; the originals outside the window are erased.
    <Fact>
    Public Sub SGK_copies_what_lies_in_the_window_to_the_picked_point()
        Regs.Set("vallaVan\vallavan", "DT1.Scale", 1.0)
        Draw("line -50,20 150,20", "line 200,0 300,0", "text 10,10 2.5 ""A""")
        Host.AddAnswers({"0,0", "100,50", "500,0"})

        cls_ScaleBanVe.Tao_hinhve_chi_tiet_SP()

        Dim lines = Ents(Of Line)().Where(Function(x) x.StartPoint.Y = 20 OrElse x.EndPoint.Y = 20).ToList()
        Assert.Contains(lines, Function(x) Math.Abs(x.Length - 100) < 0.001 AndAlso Math.Min(x.StartPoint.X, x.EndPoint.X) > 499)
        Assert.Contains(Ents(Of DBText)(), Function(x) x.TextString = "A" AndAlso Math.Abs(x.Position.X - 510) < 0.001)
        Dim frames = Ents(Of Polyline)().Where(Function(x) x.Layer = mdl_setup_sxcad.LA_TRUC()).ToList()
        Assert.Equal(2, frames.Count)
        Assert.Contains(frames, Function(x) x.Bounds.Value.MinPoint.IsEqualTo(New Point3d(500, 0, 0)))
    End Sub

    ' SGK_VALLAVAN bursts a block crossing the window; its constant attribute text keeps its place
    ' and height in the block.
    <Fact>
    Public Sub SGK_bursts_a_crossing_block_with_its_constant_text_in_place()
        Regs.Set("vallaVan\vallavan", "DT1.Scale", 1.0)
        Draw("block TAG", "line 0,0 40,0", "attdef NO 10,5 2.5 ""K1""", "endblock", "insert TAG 80,20")
        For Each id As ObjectId In CType(CType(Db().BlockTableId.GetObject(OpenMode.ForRead), BlockTable)("TAG").GetObject(OpenMode.ForRead), BlockTableRecord)
            If TypeOf id.GetObject(OpenMode.ForWrite) Is AttributeDefinition Then CType(id.GetObject(OpenMode.ForWrite), AttributeDefinition).Constant = True
        Next
        Host.AddAnswers({"0,0", "100,50", "500,0"})

        cls_ScaleBanVe.Tao_hinhve_chi_tiet_SP()

        Assert.Contains(Ents(Of DBText)(), Function(x) x.TextString = "K1" AndAlso x.Position.IsEqualTo(New Point3d(590, 25, 0)) AndAlso x.Height = 2.5)
    End Sub

    ' SGK_VALLAVAN's Scale keyword answered with Enter keeps the current scale, so the copy comes
    ' out full size.
    <Fact>
    Public Sub SGK_Enter_at_the_scale_prompt_keeps_the_scale()
        Regs.Set("vallaVan\vallavan", "DT1.Scale", 1.0)
        Draw("line -50,20 150,20")
        Host.AddAnswers({"0,0", "100,50", "Scale", "enter", "500,0"})

        cls_ScaleBanVe.Tao_hinhve_chi_tiet_SP()

        Assert.Contains(Ents(Of Line)(), Function(x) Math.Abs(x.Length - 100) < 0.001 AndAlso Math.Min(x.StartPoint.X, x.EndPoint.X) > 499)
    End Sub

    ' SGK_VALLAVAN starts at the scale kept from the last time it was typed.
    <Fact>
    Public Sub SGK_copies_at_the_kept_scale()
        Regs.Set("vallaVan\vallavan", "DT1.Scale", 2.0)
        Draw("line -50,20 150,20")
        Host.AddAnswers({"0,0", "100,50", "500,0"})

        cls_ScaleBanVe.Tao_hinhve_chi_tiet_SP()

        Regs.Set("vallaVan\vallavan", "DT1.Scale", 1.0)
        Assert.Contains(Ents(Of Line)(), Function(x) Math.Abs(x.Length - 200) < 0.001 AndAlso Math.Min(x.StartPoint.X, x.EndPoint.X) > 499)
    End Sub

    ' A window smaller than one unit is no pick: nothing is drawn.
    <Fact>
    Public Sub SGK_ignores_a_window_thinner_than_one_unit()
        Draw("line 0,0 10,0")
        Host.AddAnswers({"0,0", "100,0.5"})

        cls_ScaleBanVe.Tao_hinhve_chi_tiet_SP()

        Assert.Single(Host.SpaceEntities(Db()))
    End Sub

    ' A line crossing the frame keeps only its piece inside; a text outside is erased; a dimension
    ' with a foot outside is left in the drawing but not returned.
    <Fact>
    Public Sub TrimOutside_keeps_inside_pieces_and_drops_the_rest()
        Dim frame = Mat_Bang_Cot.Curves.FromExtents(New Extents3d(Point3d.Origin, New Point3d(100, 50, 0)))
        Dim ln = DrawingTests.Add(New Line(New Point3d(-50, 20, 0), New Point3d(150, 20, 0)))
        Dim txt = DrawingTests.Add(New DBText With {.Position = New Point3d(200, 10, 0), .TextString = "B", .Height = 2.5})
        Dim dimn = DrawingTests.Add(New RotatedDimension(0, New Point3d(50, 10, 0), New Point3d(150, 10, 0), New Point3d(0, 5, 0), "", ObjectId.Null))
        Dim dbs As New DBObjectCollection()
        Using tr = Db().TransactionManager.StartTransaction()
            For Each id In {ln, txt, dimn}
                dbs.Add(tr.GetObject(id, OpenMode.ForWrite))
            Next

            Dim kept = TrimOutSide.TrimOutside(frame, dbs)

            Dim piece = kept.OfType(Of Line)().Single()
            Assert.Equal(100, piece.Length, 3)
            Assert.Empty(kept.OfType(Of DBText)())
            Assert.Empty(kept.OfType(Of RotatedDimension)())
            tr.Commit()
        End Using
        Using tr = Db().TransactionManager.StartTransaction()
            Assert.True(tr.GetObject(txt, OpenMode.ForRead, True).IsErased)
            Assert.False(tr.GetObject(dimn, OpenMode.ForRead, True).IsErased)
        End Using
    End Sub
End Class
