Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan

' Area beams of the vallavan plug-in: the beam drawing program (VDAM_VALLAVAN draws the beams of a
' project written by cbd.exe), run on the AutoCAD stand-in's drawing as the runner does.
<Collection("vallavan")>
Partial Public Class BeamsTests
    Inherits DrawingTests

    ' A cbd.exe project with one two-span beam D1 (bottom and top main bars over both spans), made
    ' through cbd's own window as its tests do.
    Private Shared Function CbdProject() As String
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
                f.butOK.PerformClick()
            End Sub)
        Ui.Click(Main.butAdd_Full_Beam)
        Return file
    End Function

    ' VDAM_VALLAVAN: opens the project, and frmMain1 hands on the picked beam as its buttons do once
    ' the licence check passes; the beam is drawn at (0,0), its schedule's blocks (TIEUDE.BTKD, TH.n)
    ' from the setup template that VDAM_VALLAVAN loads first. Returns what was drawn.
    Private Shared Function DrawBeam() As List(Of Entity)
        Dim file = CbdProject()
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

    ' SDAM_VALLAVAN shows the beam settings filled from the stored config; OK stores what was typed,
    ' so the next drawing (Load_Config_Info) takes the new scale.
    <Fact>
    Public Sub Beam_settings_are_stored_for_the_next_drawing()
        Dim shown As String = ""
        Ui.OnShown(Of frmConfig_san)(Sub(f)
                                         shown = f.txtMISC_Draw_Scale.Text
                                         f.txtMISC_Draw_Scale.Text = If(shown = "75", "50", "75")
                                         f.butOK.PerformClick()
                                     End Sub)
        Call New myCommand().rcb_config()
        SYS_Draw_Scale = 0
        Load_Config_Info()
        Assert.Equal(If(shown = "75", 50, 75), CInt(SYS_Draw_Scale))
        SYS_Draw_Scale = CInt(shown)
        Save_Config_Info()
    End Sub
End Class
