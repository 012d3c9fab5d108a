Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' The structural grid plan (MBKC_VALLAVAN, frm_MBKC) of the vallavan plug-in (area slabs): axes entered as spans in the
' form's X and Y tables, then drawn at the picked point as "Xuất bản vẽ" draws them.
<Collection("vallavan")>
Public Class GridPlanTests
    Inherits DrawingTests

    ' What set-up leaves in a drawing for the plan: its layers and the grid's dimension style.
    Private Shared Sub SetUpDrawing()
        Draw("style STEXT", "dimstyle " & SYS_DIMSTYLE_SXC & text_hight_luoi_truc_mb() & " textstyle=STEXT")
        For Each la In {"LA.TRUC", "LA.DIM", "LA.TEXT", "LA.BT"}
            Draw("layer " & la & " 7")
        Next
    End Sub

    ' Spans 6000 + 4000 along X and 5000 along Y, drawn from (100, 200).
    Private Shared Function Plan() As frm_MBKC
        Dim frm As New frm_MBKC
        frm.THEM_TRUC_X()
        For Each span In {"6000", "4000"}
            frm.txt_kcX.Text = span : frm.THEM_TRUC_X()
        Next
        frm.THEM_TRUC_Y()
        frm.txt_kcY.Text = "5000" : frm.THEM_TRUC_Y()
        mdl_ve.pt = New Point3d(100, 200, 0)
        Return frm
    End Function

    <Fact>
    Public Sub MBKC_draws_the_axes_and_their_span_dimensions()
        SetUpDrawing()
        Using frm = Plan()
            Assert.Equal("10000", frm.Liv_X.Items(2).SubItems(2).Text)
            frm.Drawwing_Axis()
        End Using

        ' Three X axes and two Y axes, each 700 past the outer ones.
        Dim axes = Ents(Of Line)().Where(Function(l) l.Layer = "LA.TRUC").ToList()
        Assert.Contains(axes, Function(l) l.StartPoint = New Point3d(6100, -500, 0) AndAlso l.EndPoint = New Point3d(6100, 5900, 0))
        Assert.Contains(axes, Function(l) l.StartPoint = New Point3d(-600, 5200, 0) AndAlso l.EndPoint = New Point3d(10800, 5200, 0))
        Dim spans = Ents(Of Dimension)().Select(Function(d) Math.Round(d.Measurement)).ToList()
        For Each m In {6000.0, 4000.0, 10000.0, 5000.0}
            Assert.Contains(m, spans)
        Next
        ' The axis bubbles come from the drawing template.
        Assert.Contains(Ents(Of BlockReference)(), Function(b) b.Name = "TY2")
    End Sub

    ' A span that is not a number adds no axis.
    <Fact>
    Public Sub A_span_that_is_not_a_number_adds_no_axis()
        Using frm = Plan()
            frm.txt_kcX.Text = "6 m" : frm.THEM_TRUC_X()
            Assert.Equal(3, frm.Liv_X.Items.Count)
        End Using
    End Sub

    ' "Chèn cột": the 400 x 600 column, referenced 200 / 300 from its lower left corner, dragged as a preview and placed at
    ' each picked point with its solid fill (the steps after ReadColumn, which reads the WPF palette's column height).
    <Fact>
    Public Sub MBKC_places_the_column_at_each_picked_point()
        SetUpDrawing()
        Draw("layer LA.KHAC 7")
        Dim cl As New ColumnInfor With {.B = 400, .H = 600, .Left = 200, .Bottom = 300, .Name = "C"}
        Dim preview = ColumnInforExtensions.GenerateColumns1(cl)
        Assert.Equal(1, preview.OfType(Of Polyline)().Count())
        Assert.Equal({"B400.00", "H600.00"}, preview.OfType(Of DBText)().Select(Function(t) t.TextString).ToArray())

        ColumnInforExtensions.GenerateColumns(cl, {New Point3d(1000, 1000, 0), New Point3d(5000, 1000, 0)})

        Dim cols = Ents(Of Polyline)().Where(Function(p) p.Layer = "LA.BT").ToList()
        Assert.Equal(2, cols.Count)
        Assert.Contains(cols, Function(p) p.GeometricExtents.MinPoint = New Point3d(800, 700, 0) AndAlso p.GeometricExtents.MaxPoint = New Point3d(1200, 1300, 0))
        Assert.Equal(2, Ents(Of Hatch)().Where(Function(h) h.Layer = "LA.KHAC").Count())
    End Sub

    ' Clicking the first row of the X axes (the origin, which holds no sizes) leaves the edit boxes as they
    ' are, where reading its sizes failed.
    <Fact>
    Public Sub Clicking_the_origin_axis_row_leaves_the_edit_boxes()
        Using frm As New frm_MBKC
            frm.Show()
            frm.Liv_X.Items.Clear()
            frm.THEM_TRUC_X()
            frm.txt_kcX.Text = "6000" : frm.THEM_TRUC_X()
            frm.Liv_X.Items(0).Focused = True
            frm.Liv_X.Items(0).Selected = True
            Assert.Equal("6000", frm.txt_kcX.Text)
        End Using
    End Sub

End Class
