Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' The structural grid plan (MBKC_VALLAVAN, frm_MBKC) of the vallavan plug-in: axes entered as spans in the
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

    ' "Sửa" on an X axis with a spacing that is not a number keeps the axis, where the handler failed with
    ' the text stored.
    <Fact>
    Public Sub Editing_an_axis_with_a_spacing_that_is_not_a_number_keeps_it()
        Using frm = Plan()
            frm.Show()
            frm.Liv_X.Items(1).Focused = True
            frm.txt_kcX.Text = "6 m"
            VbTests.Ui.Click(frm.btnSuaX)
            Assert.Equal({"6000", "10000"}, {frm.Liv_X.Items(1).SubItems(1).Text, frm.Liv_X.Items(2).SubItems(2).Text})
        End Using
    End Sub

    ' The elevations over levels 0, 3000 and 6600 give the overall height (each side of both views) and the
    ' overall X width once, where every level but the top repeated them.
    <Fact>
    Public Sub The_elevations_dimension_the_overall_height_and_width_once()
        SetUpDrawing()
        Using frm = Plan()
            frm.THEM_CAO_H()
            For Each h In {"3000", "3600"}
                frm.txt_Cao_Cot.Text = h : frm.THEM_CAO_H()
            Next
            frm.Drawwing_Axis1()
        End Using
        Dim dims = Ents(Of Dimension)().Select(Function(d) Math.Round(d.Measurement)).ToList()
        Assert.Equal({4, 1}, {dims.Where(Function(m) m = 6600).Count(), dims.Where(Function(m) m = 10000).Count()})
    End Sub

    ' The beam elevations of two X spans leave one take-off line for the building, where each span added one
    ' more and the take-off counted the building twice.
    <Fact>
    Public Sub The_beam_elevations_leave_one_take_off_line()
        SetUpDrawing()
        Draw("layer LA.KHAC 7", "layer LA.TD 7", "layer LA.MC 7")
        Using frm = Plan()
            frm.THEM_CAO_H()
            frm.txt_Cao_Cot.Text = "3000" : frm.THEM_CAO_H()
            frm.vedam_vecot()
        End Using
        Assert.Single(Ents(Of Polyline)().Where(Function(p) p.GetXDataForApplication(mdl_mbkc.APP_XDATA_KLMBKC) IsNot Nothing))
    End Sub

    ' The take-off of 8 columns 0.3 x 0.4, 7.2 high through 2 slabs 0.12 thick: the column formwork takes the
    ' slab bands off each of the 4 column lines, 4*(7.2*1.4-2*0.12*1.4) = 38.98.
    <Fact>
    Public Sub The_take_off_takes_the_slab_bands_off_each_column_line()
        Draw("layer LA.KHAC 7")
        Using frm As New frm_MBKC
            frm.Add_PL_Xdata_KL_MBKC(0, 0, 1, 0, 0, 0, 2, 10, 5, 0.12, 4, 10, 0.2, 0.38, 6, 5, 0.25, 0.38, 8, 7.2, 0.3, 0.4)
            Host.AddAnswers({"all"})
            frm.Lay_Khoi_luong_MBKC()
            Assert.Equal("38.98", CStr(frm.Data123.Rows(1).Cells(3).Value))
        End Using
    End Sub

    ' Saving after the X axes 6000, 0 and 10000 are picked writes their spans 6000 and 4000 beside the plug-in
    ' (Axisx1.arx), where every record was written blank.
    <Fact>
    Public Sub Saving_the_picked_axes_writes_their_spans()
        Using frm As New frm_MBKC
            Host.AddAnswers({"6000,0", "0,0", "10000,0", "enter"})
            VbTests.Ui.Click(frm.btn_Get_data_x)
            frm.Save_Beam_DIM()
        End Using
        Dim n = FreeFile(), spans As New List(Of Decimal)
        FileOpen(n, IO.Path.Combine(IO.Path.GetDirectoryName(GetType(frm_MBKC).Assembly.Location), "Axisx1.arx"), Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, , Len(New STR_BEAM_DIM_SPAN_INFO))
        For i = 1 To 2
            Dim s As ValueType = New STR_BEAM_DIM_SPAN_INFO
            FileGet(n, s, i)
            spans.Add(CType(s, STR_BEAM_DIM_SPAN_INFO).A_L)
        Next
        FileClose(n)
        Assert.Equal({6000D, 4000D}, spans)
    End Sub

End Class
