Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' Area beams of the vallavan plug-in: the beam drawing program (VDAM_VALLAVAN draws the beams of a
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
End Class
