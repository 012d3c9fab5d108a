Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan

' The beams of the vallavan plug-in: the beam section window (VCD_SXCAD1, Main_Dam_Mat_Cat) draws a
' beam's section and its bar schedule on the AutoCAD stand-in's drawing, the prompts answered from
' Host's answer list.
<Collection("vallavan")>
Public Class BeamSectionTests
    Inherits DrawingTests

    Private Shared Function Att(br As BlockReference, tag As String) As String
        Return br.AttributeCollection.Cast(Of ObjectId)().Select(Function(i) CType(i.GetObject(OpenMode.ForRead), AttributeReference)).
            Single(Function(a) a.Tag = tag).TextString
    End Function

    ' VCD_SXCAD1, once the licence check passes (its draw button runs Ve_dam_mat_cat then): the
    ' window's beam D2-1 (5 beams 220 x 400, 3900 long, cover 25) gets its section and its schedule,
    ' whose row 6 is the side bars' tie: 220 - 2 x 25 with two 50 hooks, one every 400 of the length.
    <Fact>
    Public Sub VCD_draws_the_section_and_the_tie_row_of_its_schedule()
        Ui.OnShown(Of Main_Dam_Mat_Cat)(
            Sub(f)
                Host.AddAnswers({"0,0"})
                f.Ve_dam_mat_cat()
                f.Close()
            End Sub)
        Call New Main_Dam_Mat_Cat().VeThang()

        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString = "%%uDẦM D2-1 (SL: 5 L=3900)")
        Dim tie = Ents(Of BlockReference)().Single(Function(b) b.Name.StartsWith("TH.") AndAlso Att(b, "SH") = "6")
        Assert.Equal("TH.3", tie.Name)
        Assert.Equal({"170", "50", "6", "270", "10", "50"}, {"L2", "M", "DK", "DAI", "SL1", "SLA"}.Select(Function(t) Att(tie, t)))
    End Sub

    ' The window's schedule button (Button7) reads the beams' marker lines back: the drawn beam (5 of
    ' them) comes out as one group, its tie row as in the section's own schedule.
    <Fact>
    Public Sub VCD_schedule_reads_the_drawn_beam_back()
        Dim before = 0
        Ui.OnShown(Of Main_Dam_Mat_Cat)(
            Sub(f)
                Host.AddAnswers({"0,0"})
                f.Ve_dam_mat_cat()
                before = Host.SpaceEntities(Db()).Count()
                Host.AddAnswers({"all", "0,-20000"})
                Ui.Click(f.Button7)
            End Sub)
        Call New Main_Dam_Mat_Cat().VeThang()

        Dim tie = Host.SpaceEntities(Db()).Skip(before).OfType(Of BlockReference)().Single(Function(b) b.Name.StartsWith("TH.") AndAlso Att(b, "SH") = "6")
        Assert.Equal({"170", "50", "6", "270", "10", "50"}, {"L2", "M", "DK", "DAI", "SL1", "SLA"}.Select(Function(t) Att(tie, t)))
    End Sub

    ' The schedule (Button7, on the window's drawing set-up) of a beam whose stirrup spacings were
    ' left at 0: its stirrup count cannot be worked out, and the user gets the error instead of a
    ' schedule with no stirrups.
    <Fact>
    Public Sub VCD_schedule_stops_on_a_beam_with_zero_stirrup_spacing()
        Khoi_Tao_sxcad()
        Add_Line_With_XData_MCD(0, 0, 10, 0, 3900, 400, 0, 0, 0, 220, 0, 25, 3, 2, 0, 0, 6, 18, 16, 0, 0, 0, 0, 0, 0, 0, 0, "D1", 5, 0, 0)
        Host.AddAnswers({"all", "0,-20000"})
        Assert.Contains("Lỗi: ", Output(Sub() Main_Dam_Mat_Cat.XuatThongKe_MC_Dam()))
    End Sub

    ' A section's pair of C ties (stirrup type 4): the right one is drawn mirrored (Left_Site False)
    ' and, like the left one, turns its bottom tail back up into its hook.
    <Fact>
    Public Sub Mirrored_C_tie_turns_its_bottom_tail_up_like_the_left_one()
        Draw("layer " & LA_TD())
        molDraw_ORG.Add_Stirrup_Sub_C(0, 0, 400, True)
        molDraw_ORG.Add_Stirrup_Sub_C(200, 0, 400, False)
        Dim tail = CDbl(-400 + SYS_Bar_Ao2)
        Assert.Equal({tail, tail}, Ents(Of Polyline)().Select(Function(p) p.GetPoint2dAt(5).Y))
    End Sub
End Class
