Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' Slab reinforcement of the vallavan plug-in: the slab bars that mdlVeSan draws and reads back by their XData
' ("CODE!Fi@spacing#count$length" on LA.TC), and the slab steel schedule of TKS1_SXCAD (myCommandsan).
<Collection("vallavan")>
Public Class SlabSteelTests
    Inherits DrawingTests

    ' Layers and text style of a set-up drawing.
    Private Shared Sub SetUpDrawing()
        Draw("style STEXT")
        For Each la In {"LA.TC", "LA.TEXT", "LA.BT", "LA.KHAC", "LA.TEXT.MC"}
            Draw("layer " & la & " 7")
        Next
    End Sub

    ' TKS1_SXCAD, which the slab palette's schedule button queues: the bars in the picked window are counted by shape and
    ' size into the schedule placed at the third point; two 10@200 bars of 3000 share one row, and the bar-support length
    ' (type 101) makes the "CT" row of Ø6.
    <Fact>
    Public Sub TKS1_schedules_the_slab_bars_in_the_window()
        SetUpDrawing()
        Draw("pline 0,0 3000,0 layer=LA.TC xdata=ZENVONIX|1000:B1!10@200#16$3000|1070:2",
             "pline 0,500 3000,500 layer=LA.TC xdata=ZENVONIX|1000:B2!10@200#16$3000|1070:2",
             "pline 0,1000 4000,1000 layer=LA.TC xdata=ZENVONIX|1000:B3!12@150#20$4000|1070:2",
             "text 1200,0 125 GIA layer=LA.KHAC xdata=ZENVONIX|1000:30000|1070:101",
             "pline 0,9000 3000,9000 layer=LA.TC xdata=ZENVONIX|1000:B9!16@100#5$3000|1070:2")
        Host.AddAnswers({"-100,-100", "5000,2000", "0,-3000"})
        SlabPanelTests.RunButton("Button4")

        Dim rows = Ents(Of BlockReference)().Where(Function(b) b.Name = "TH.2").
            Select(Function(b) Atts(b)).ToList()
        Assert.Equal(3, rows.Count)
        Assert.Contains(rows, Function(r) r("DK") = "10" AndAlso r("SLA") = "32" AndAlso r("TL") = "59.19")
        Assert.Contains(rows, Function(r) r("DK") = "12" AndAlso r("SLA") = "20")
        Assert.Contains(rows, Function(r) r("SH") = "CT" AndAlso r("DK") = "6" AndAlso r("DAI") = "30000")
        Assert.Contains(Ents(Of BlockReference)(), Function(b) b.Name = "TIEUDE.BTKD" AndAlso b.Position = New Point3d(0, -3000, 0))
    End Sub

    ' TKS1_SXCAD: under the element's rows the schedule writes the steel weight of each diameter (two 10@200 bars of
    ' 16 x 3000: 59.2 kg), in the strip below the last row.
    <Fact>
    Public Sub TKS1_writes_the_weight_of_each_diameter_under_the_rows()
        SetUpDrawing()
        Draw("pline 0,0 3000,0 layer=LA.TC xdata=ZENVONIX|1000:B1!10@200#16$3000|1070:2",
             "pline 0,500 3000,500 layer=LA.TC xdata=ZENVONIX|1000:B2!10@200#16$3000|1070:2")
        Host.AddAnswers({"-100,-100", "5000,2000", "0,-3000"})
        SlabPanelTests.RunButton("Button4")

        Dim weight = Ents(Of DBText)().Single(Function(t) t.TextString = "%%c10: 59.2")
        Assert.Equal(New Point3d(650, -3514, 0), weight.Position)
    End Sub

    ' TKS1_SXCAD on a window with no bars says so and asks for no schedule point.
    <Fact>
    Public Sub TKS1_of_an_empty_window_says_nothing_is_selected()
        Host.AddAnswers({"5000,5000", "6000,6000", "0,-3000"})
        Assert.Contains("[alert] Không có đối tượng nào được chọn!", Output(Sub() Call New myCommandsan().VTS_Danh_So_Thep_San()))
        Assert.Equal(1, Host.AnswersLeft)
    End Sub

    ' TKS1_SXCAD on a drawing its set-up cannot prepare (no Data\Template.dwg beside the plug-in): the set-up's message,
    ' then nothing is asked or drawn.
    <Fact>
    Public Sub TKS1_stops_when_the_drawing_cannot_be_set_up()
        Dim file = Path.Combine(Path.GetDirectoryName(GetType(myCommandsan).Assembly.Location), "Data", "Template.dwg")
        IO.File.Move(file, file & ".off")
        Try
            SetUpDrawing()
            Draw("pline 0,0 3000,0 layer=LA.TC xdata=ZENVONIX|1000:B1!10@200#16$3000|1070:2")
            Dim said As New List(Of String)
            VbTests.Ui.Answer("OK", said)
            Host.AddAnswers({"-100,-100", "5000,2000", "0,-3000"})
            Call New myCommandsan().VTS_Danh_So_Thep_San()
            Assert.StartsWith("Không tìm thấy file 'Template.dwg'!", Assert.Single(said))
            Assert.Equal(3, Host.AnswersLeft)
            Assert.Single(Host.SpaceEntities(Db()))
        Finally
            IO.File.Move(file & ".off", file)
        End Try
    End Sub

    ' Draws MCS_SXCAD's section of two 4000 spans, picked as axes and beam edges in the section window, at 0,-5000;
    ' change, if given, alters the window's spans and supports before it draws.
    Private Sub DrawTwoSpanSection(Optional change As Action = Nothing)
        SetUpDrawing()
        Draw("layer LA.TRUC 7", "layer LA.DIM 7", "layer LA.TD 7")
        Khoi_Tao_sxcad()
        Config_Load_Layer_list()
        CONFIG_Load()
        Project_Section_New()
        Using frm As New frmDrawSection
            frm.radDIR_X.Checked = True
            For Each picks As String() In {New String() {"0,0", "4000,0", "8000,0", "enter"}, New String() {"-110,0", "110,0", "3890,0", "4110,0", "7890,0", "8110,0", "enter"}}
                VbTests.Ui.OnShown(Of frmDrawSection_OPER)(Sub(f) f.btnOK.PerformClick())
                Host.AddAnswers(picks)
                VbTests.Ui.Click(If(picks.Length = 4, frm.Button8, frm.Button10))
            Next
            If change IsNot Nothing Then change()
            Host.AddAnswers({"0,-5000"})
            VbTests.Ui.Click(frm.Button4)
        End Using
    End Sub

    ' MCS_SXCAD: two 4000 spans taken as picked axes and beam edges in the section window, drawn at the picked point with
    ' their span dimensions and the bars it lays out by itself.
    <Fact>
    Public Sub MCS_draws_the_slab_section_of_the_picked_spans()
        DrawTwoSpanSection()

        Dim spans = Ents(Of Dimension)().Select(Function(d) Math.Round(d.Measurement)).ToList()
        Assert.Equal(2, spans.Where(Function(m) m = 4000).Count())
        Assert.Contains(8000.0, spans)
        ' The beam widths at the three axes, and bars laid out on the bar layer.
        Assert.Equal(3, spans.Where(Function(m) m = 220).Count())
        Assert.Contains(Ents(Of BlockReference)(), Function(b) b.Layer = "LA.TC")
    End Sub

    ' MCS_SXCAD with span 2's top 50 below span 1's and the top steel made continuous over the support between them (as
    ' the window's button sets it): one steel line crosses the support from span 1's top bar level (cover 22) to span 2's.
    <Fact>
    Public Sub MCS_joins_continuous_top_steel_across_a_step_in_the_slab_top()
        DrawTwoSpanSection(Sub()
                               Data_Section_Span_List(2).A_GEO.B_Dy = -50
                               Data_Section_Support_List(1).E_Thep_Tren_Lien_Tuc = True
                           End Sub)

        Assert.Contains(Ents(Of Line)(), Function(l) l.StartPoint.Y = -5022 AndAlso l.EndPoint.Y = -5072 AndAlso l.EndPoint.X - l.StartPoint.X = 220)
    End Sub

    ' The slab bar window's draw button on a bar diameter of 0: the message is shown and the window stays open for the
    ' fix, where it was hidden before the check.
    <Fact>
    Public Sub Slab_bar_window_stays_open_on_a_zero_bar_diameter()
        SetUpDrawing()
        CONFIG_Load()
        Dim said As New List(Of String)
        Using frm As New Main_san
            frm.Show()
            frm.txtTyLeBanVe.Text = "100"
            frm.txtBar_Fi.Text = "0"
            VbTests.Ui.Answer("OK", said)
            VbTests.Ui.Click(frm.Button10)
            Assert.True(frm.Visible)
        End Using
        Assert.Equal({"Giá trị nhập không hợp lệ!"}, said.ToArray())
    End Sub

    ' STS_SXCAD: the picked bar's diameter, spacing and count open in the bar editor; OK rewrites the bar with the new spacing
    ' and labels it.
    <Fact>
    Public Sub STS_rewrites_the_picked_bar_with_the_edited_spacing()
        SetUpDrawing()
        Draw("pline 0,0 3000,0 layer=LA.TC xdata=ZENVONIX|1000:B1!10@200#16$3000|1070:2")
        Dim shown As String = Nothing
        VbTests.Ui.OnShown(Of frmBarModify)(Sub(f)
                                               shown = f.cboBar_Fi.Text & "/" & f.txtBar_A.Text & "/" & f.txtQuantity.Text
                                               f.txtBar_A.Text = "150"
                                               f.btnOK.PerformClick()
                                           End Sub)
        Host.AddAnswers({"all"})
        Call New myCommandsan().VTS_Hieu_Chinh_Thep_San()

        Assert.Equal("10/200/16", shown)
        Dim bar = Ents(Of Polyline)().Single()
        Assert.EndsWith("!10@150#16$3000", CStr(bar.XData.AsArray()(1).Value))
        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString = "%%C10a150")
    End Sub

    ' STS_SXCAD on a straight bar of type 4 (run on past both ends): its new label sits at the bar's middle, as a
    ' type 2's does.
    <Fact>
    Public Sub STS_labels_a_type_4_bar_at_its_middle()
        SetUpDrawing()
        Draw("pline 0,0 3000,0 layer=LA.TC xdata=ZENVONIX|1000:B1!10@200#16$3000|1070:4")
        VbTests.Ui.OnShown(Of frmBarModify)(Sub(f) f.btnOK.PerformClick())
        Host.AddAnswers({"all"})
        Call New myCommandsan().VTS_Hieu_Chinh_Thep_San()
        Assert.Equal(1500, Ents(Of DBText)().Single(Function(t) t.TextString = "%%C10a200").AlignmentPoint.X, 6)
    End Sub

    ' CDS_SXCAD: the settings window saves the slab settings (Data\csd1.arx beside the plug-in), which CONFIG_Load gives the
    ' slab commands; a text height of 0 is refused with a message and saves nothing, and so is a bar spacing that
    ' rounds to 0. The file and settings are put back.
    <Fact>
    Public Sub CDS_saves_the_slab_settings_and_refuses_a_zero_text_height()
        Dim file = Path.Combine(Path.GetDirectoryName(GetType(myCommandsan).Assembly.Location), "Data", "csd1.arx")
        Dim before = If(IO.File.Exists(file), IO.File.ReadAllBytes(file), Nothing)
        Try
            Using frm As New frmConfig
                frm.txtTextHeight.Text = "3" : frm.txtASymbol.Text = "a" : frm.txtChieuDaiNoi.Text = "40"
                frm.txtAo.Text = "20" : frm.txtKhoang_Cach_Thep_Cau_Tao.Text = "250"
                VbTests.Ui.Click(frm.butOK)
            End Using
            SYS_Config_SAN = Nothing
            CONFIG_Load()
            Assert.Equal(3.0, SYS_Config_SAN.A_TextHeight)
            Assert.Equal(250, SYS_Config_SAN.E_Khoang_cach_thep_cau_tao)
            Assert.Equal(20, SYS_Config_SAN.D_Lop_norlazo_ve)

            Dim said As New List(Of String)
            Using frm As New frmConfig
                frm.txtTextHeight.Text = "0" : frm.txtKhoang_Cach_Thep_Cau_Tao.Text = "100"
                VbTests.Ui.Answer("OK", said)
                VbTests.Ui.Click(frm.butOK)
            End Using
            Assert.Single(said)
            CONFIG_Load()
            Assert.Equal(250, SYS_Config_SAN.E_Khoang_cach_thep_cau_tao)

            ' A bar spacing of 0.4 rounds to 0 when stored, so it is refused like 0.
            said.Clear()
            Using frm As New frmConfig
                frm.txtTextHeight.Text = "3" : frm.txtASymbol.Text = "a" : frm.txtChieuDaiNoi.Text = "40"
                frm.txtAo.Text = "20" : frm.txtKhoang_Cach_Thep_Cau_Tao.Text = "0.4"
                VbTests.Ui.Answer("OK", said)
                VbTests.Ui.Click(frm.butOK)
            End Using
            Assert.Single(said)
            CONFIG_Load()
            Assert.Equal(250, SYS_Config_SAN.E_Khoang_cach_thep_cau_tao)
        Finally
            If before Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllBytes(file, before)
            CONFIG_Load()
        End Try
    End Sub

    ' vethepsan_sxcad, bar type 1 (bottom bar with hooks), after set-up: the bar across P1-P2 spread over P3-P4 is marked at its
    ' middle with the work log's diameter and spacing and the palette's mark. (The command method itself holds the
    ' palette's WPF hub, which does not load under Mono; this is the drawing it calls.)
    <Fact>
    Public Sub Vethepsan_marks_the_bottom_bar_at_its_middle()
        Khoi_Tao_sxcad()
        SYS_Work_Log.B_FI = 10 : SYS_Work_Log.C_A = 200 : SYS_Work_Log.G_PHUONG = 1 : SYS_Work_Log.A_Draw_Scale_SAN = 50
        SYS_Draw_Scale_SAN_SAN = 50 : SYS_A_Symbol = "a"
        Dim id = DRAW_Thep_Duoi_Moc(New Point3d(0, 0, 0), New Point3d(4000, 0, 0), New Point3d(2000, -1000, 0), New Point3d(2000, 1000, 0), "S1")

        Dim bar = Ents(Of BlockReference)().Single(Function(b) b.ObjectId = id)
        Assert.Equal("THEP-LOAI 1", bar.Name)
        Assert.True(bar.Position.DistanceTo(New Point3d(2000, 0, 0)) < 0.001)
        Dim v = Atts(bar)
        Assert.Equal("%%C10a200", v("DKT"))
        Assert.Equal("S1", v("KHT"))
    End Sub

    ' vethepsan_sxcad with direction X (the palette's default) and P2 picked 200 off P1's level: the bar is laid along X,
    ' marked at (2000, 0), not along the slanted pick.
    <Fact>
    Public Sub Vethepsan_lays_a_slanted_pick_along_direction_X()
        Khoi_Tao_sxcad()
        SYS_Work_Log.B_FI = 10 : SYS_Work_Log.C_A = 200 : SYS_Work_Log.G_PHUONG = 1 : SYS_Work_Log.A_Draw_Scale_SAN = 50
        SYS_Draw_Scale_SAN_SAN = 50 : SYS_A_Symbol = "a"
        Dim id = DRAW_Thep_Duoi_Moc(New Point3d(0, 0, 0), New Point3d(4000, 200, 0), New Point3d(2000, -1000, 0), New Point3d(2000, 1000, 0), "S1")

        Dim bar = Ents(Of BlockReference)().Single(Function(b) b.ObjectId = id)
        Assert.True(bar.Position.DistanceTo(New Point3d(2000, 0, 0)) < 0.001, bar.Position.ToString())
    End Sub

End Class
