Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' The beams of the vallavan plug-in: the beam drawing program (VDAM_VALLAVAN draws the beams of a
' project written by cbd.exe), run on the AutoCAD stand-in's drawing as the runner does.
<Collection("vallavan")>
Partial Public Class BeamsTests
    Inherits DrawingTests

    ' A cbd.exe project with one two-span beam D1 (bottom and top main bars over both spans), made
    ' through cbd's own window as its tests do.
    Private Shared Function CbdProject(Optional Edit As Action(Of Reinforced_Concrete_Beam.frmBeam_Full) = Nothing) As String
        Dim Main = Reinforced_Concrete_Beam.My.MyProject.Forms.frmMain
        Main.Form_Default()
        Dim file = Path.Combine(Ui.TempFolder(), "job.cbd")
        Ui.ChooseFile(file)
        Ui.Click(Main.Button3)
        Ui.OnShown(Of Reinforced_Concrete_Beam.frmBeam_Full)(
            Sub(f)
                f.txtSPAN_Quantity.Text = "2"
                f.tabMain.SelectedIndex = 3
                f.cboMBB_Fi.SelectedItem = 20
                f.butMBB_Add.PerformClick()
                f.tabMain.SelectedIndex = 5
                f.cboMTB_Fi.SelectedItem = 18
                f.butMTB_Add.PerformClick()
                f.tabMain.SelectedIndex = 9
                f.txtGEI_Name.Text = "D1"
                Edit?.Invoke(f)
                f.butOK.PerformClick()
            End Sub)
        Ui.Click(Main.butAdd_Full_Beam)
        Return file
    End Function

    ' VDAM_VALLAVAN: opens the project, and frmMain1 hands on the picked beam as its buttons do once
    ' the licence check passes; the beam is drawn at (0,0), its schedule's blocks (TIEUDE.BTKD, TH.n)
    ' from the setup template that VDAM_VALLAVAN loads first. Returns what was drawn.
    Private Shared Function DrawBeam(Optional Edit As Action(Of Reinforced_Concrete_Beam.frmBeam_Full) = Nothing) As List(Of Entity)
        Dim file = CbdProject(Edit)
        Dim before = Host.SpaceEntities(Db()).Count()
        Ui.ChooseFile(file)
        Ui.OnShown(Of frmMain1)(Sub(f)
                                    ID_Array = New ArrayList From {New ID_info(1, 1)}
                                    f.DialogResult = Windows.Forms.DialogResult.OK
                                End Sub)
        Host.AddAnswers({"0,0"})
        Call New myCommand().rcb_draw()
        Return Host.SpaceEntities(Db()).Skip(before).ToList()
    End Function

    <Fact>
    Public Sub Beam_of_a_cbd_project_is_drawn()
        Dim drawn = DrawBeam()
        Dim bars = drawn.OfType(Of Polyline)().Where(Function(p) p.Layer = LA_TC()).ToList()
        ' The bottom and the top main bar run over both spans, the bottom one below the top one.
        Assert.Equal(2, bars.Count)
        Assert.True(bars.All(Function(p) p.GetXDataForApplication("MIVELIA.MBD.TCT.MB") IsNot Nothing AndAlso p.Length > 7000))
        Assert.True(bars(0).StartPoint.Y < bars(1).StartPoint.Y)
        Assert.Contains(drawn.OfType(Of Polyline)(), Function(p) p.Layer = LA_TD())
    End Sub

    ' A free end (cantilever) at support 0 is closed by one line at x = 0 from the top of span 1
    ' down to its bottom (400 deep).
    <Fact>
    Public Sub Free_end_of_the_beam_is_closed()
        Dim drawn = DrawBeam(Sub(f)
                                 Reinforced_Concrete_Beam.SYS_Current_Support = 0 ' the support the user clicked
                                 f.tabMain.SelectedIndex = 2
                                 f.cboSUP_Type.SelectedItem = "Console tự do"
                             End Sub)
        Reinforced_Concrete_Beam.Support_List(0).A_Type = 1 : Reinforced_Concrete_Beam.SYS_Current_Support = 1 ' cbd keeps both for the next beam
        Assert.Contains(drawn.OfType(Of Line)(), Function(l) l.Layer = LA_BT() AndAlso l.StartPoint = New Point3d(0, 0, 0) AndAlso l.EndPoint = New Point3d(0, -400, 0))
    End Sub

    ' A section beam of one section with top M and K bars ticked, scheduled as VDAM_VALLAVAN does:
    ' only two sections schedule the M bars, so the K bars take a third of the 6000 beam.
    <Fact>
    Public Sub One_section_beam_schedules_its_top_K_bars_a_third_of_the_beam_long()
        Beam_Section_Total_Info = Nothing
        With Beam_Section_Total_Info
            .A_SectionNum = 1 : .B_L = 6000 : .C_Section.B_H = 400
            .G_Bar_Add_Top_M.B_Fi = 16 : .G_Bar_Add_Top_M.C_Quantity = 2
            .H_Bar_Add_Top_K.B_Fi = 14 : .H_Bar_Add_Top_K.C_Quantity = 2
        End With
        TK_Num = 0
        SB_Bar_Add_Top_Shaped_Named()
        Assert.Equal(1, TK_Num)
        Assert.Equal(2000, TK_List(1).G_L2)
    End Sub

    ' D2E_VALLAVAN on the drawn beam: the schedule's DAM_DAM line (weight^spans^width^L^h of each span)
    ' gives the take-off in a copy of Data\TL_DAM.xls: concrete 0.22 x (3.68 x 0.4 + 3.68 x 0.4) in D5,
    ' formwork (3.68 + 3.68) x 0.22 + 2 x (0.4 x 3.68 + 3.68 x 0.4) in D7.
    <Fact>
    Public Sub Take_off_of_the_drawn_beam_is_written_to_excel()
        ' The width is the one the drawing stores, not one an earlier run left.
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\sxcad_altarix.com", True)?.DeleteValue("Bdam", False)
        DrawBeam()
        Dim file = Path.Combine(Ui.TempFolder(), "dam.xls")
        ' The save dialog opens while the form loads: the host's dialog driver answers it, as in the runner.
        Host.StartDialogDriver()
        Host.AddAnswers({"all", "file " & file, "close"})
        myCommand.E_DAM()
        ' The Excel stand-in keeps an xlsx workbook under the template's .xls name.
        Using wb As New ClosedXML.Excel.XLWorkbook(IO.File.OpenRead(file))
            Dim ws = wb.Worksheet(1)
            Assert.Equal(0.648, ws.Cell("D5").GetDouble(), 6)
            Assert.Equal(7.507, ws.Cell("D7").GetDouble(), 6)
        End Using
    End Sub

    ' At drawing scale 50 (factor 2, set in SDAM_VALLAVAN) a 1200 deep span's section frame is
    ' 2 x (1800 + 1200) = 6000 high, above the 2 x 2800 minimum.
    <Fact>
    Public Sub Section_frame_of_a_deep_span_follows_the_drawing_scale()
        Ui.OnShown(Of frmConfig_san)(Sub(f)
                                         f.txtMISC_Draw_Scale.Text = "50"
                                         f.butOK.PerformClick()
                                     End Sub)
        Call New myCommand().rcb_config()
        Try
            Dim drawn = DrawBeam(Sub(f)
                                     f.tabMain.SelectedIndex = 0
                                     f.txtSPAN_H.Text = "1200"
                                 End Sub)
            Dim frames = drawn.OfType(Of Polyline)().Where(Function(p) p.Layer = LA_KHAC() AndAlso p.NumberOfVertices = 5)
            Assert.Contains(frames, Function(p) p.GetPoint2dAt(1).X - p.GetPoint2dAt(0).X = 4000 AndAlso p.GetPoint2dAt(1).Y - p.GetPoint2dAt(2).Y = 6000)
        Finally
            Reinforced_Concrete_Beam.Span_List(1).B_Section.B_H = 400 ' cbd keeps it for the next beam
            IO.File.Delete(Path.Combine(Path.GetDirectoryName(GetType(MyCAD).Assembly.Location), "Data", "cbd5.arx"))
        End Try
    End Sub
End Class
