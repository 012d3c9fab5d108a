Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' 014's lintel set: VLTOV1 draws a lintel between two picks with its sizes in "^"
' XData, TKLANHTO1 reads them back into its schedule, sections and plan labels.
<Collection("vallavan")>
Public Class LintelLTTests
    Inherits DrawingTests

    ' The styles and layers of the user's drawing, set up (the bar-dot block BLOCK.TC comes with the setup template); no
    ' saved settings (the defaults: lintel, wall 220, bearing 150).
    Public Sub New()
        Draw("layer LA.KHAC", "layer LA.TEXT", "layer LA.BT", "layer LA.TC", "layer LA.DIM", "style S.STEXT", "style S.BTEXT",
             "dimstyle S.DIM25 textstyle=S.STEXT dimtxt=2.5")
        Khoi_Tao_sxcad()
        File.Delete(Path.Combine(Return_App_Path_LT(), "Data", "Tem_lt.dwg"))
    End Sub

    Private Shared Function Rows(block As String) As List(Of Dictionary(Of String, String))
        Return Ents(Of BlockReference)().Where(Function(b) b.Name = block).Select(Function(b) Atts(b)).ToList()
    End Function

    ' Two 1200 openings and one of 2000: each polyline runs 150 into both walls; the schedule
    ' counts the two alike as LT-1 (2 x 2 bars d12, 1500 - 2 x 15 long) and names the plan.
    <Fact>
    Public Sub VLTOV1_lintels_come_back_in_the_TKLANHTO1_schedule()
        Host.AddAnswers({"1000,1000", "2200,1000", "1000,5000", "2200,5000", "5000,1000", "5000,3000", "0,0", "9000,9000", "20000,0"})
        Dim c As New myCommandLT
        For i = 1 To 3
            c.KCS_LAT_VE_LANHTO_Ex()
        Next
        Dim lintel = Ents(Of Polyline)().First()
        Assert.Equal({New Point3d(850, 1000, 0), New Point3d(2350, 1000, 0)}, {lintel.StartPoint, lintel.EndPoint})
        Assert.Equal("1^1200^1500^220^600^60", lintel.GetXDataForApplication(SYS_XData_App_LT).AsArray()(1).Value)

        c.KCS_LAT_THONG_KE_LANHTO_Ex()
        Dim straight = Rows("TH.2")
        Assert.Equal({"1470", "2", "4"}, {straight(0)("DAI"), straight(0)("SL1"), straight(0)("SLA")})
        Assert.Equal("2270", straight(1)("DAI"))
        Dim labels = Ents(Of DBText)().Select(Function(t) t.TextString).ToList()
        Assert.Equal(3, labels.Where(Function(t) t = "LT-1").Count()) ' the schedule's name and two plan labels
        Assert.Contains("LT-2", labels)
        Assert.Contains("(SL: 2)", labels)
    End Sub

    ' VELANHTO1 shows the LAT palette with the saved settings; a wall width typed in it is the one
    ' VLTOV1 then draws the lintel with.
    <Fact>
    Public Sub A_width_typed_in_the_palette_reaches_the_lintel()
        Dim c As New myCommandLT
        c.KCS_LAT_VE_LANHTO()
        Try
            Assert.Equal("220", myPalette_LT.txtB.Text)
            myPalette_LT.txtB.Text = "330"
            Host.AddAnswers({"1000,1000", "2200,1000"})
            c.KCS_LAT_VE_LANHTO_Ex()
        Finally
            myCommandLT.ps = Nothing
        End Try
        Assert.Equal("1^1200^1500^330^600^60", Ents(Of Polyline)().Single().GetXDataForApplication(SYS_XData_App_LT).AsArray()(1).Value)
    End Sub

    ' Opening 3000: a beam 300 high, bars d14 top and bottom, closed links; opening 900 on a 110
    ' wall: a flat lintel, one hooked d8 bar and cross bars B - 2 x 15; the canopy lintel sorts
    ' after the lintels, though shorter, and adds its flange bars (4, 5). (Moving the canopy back
    ' also swaps the two lintels out of length order, as the sort's comment says.)
    <Fact>
    Public Sub Schedule_rows_follow_the_opening_and_type()
        Draw("pline 0,0 1200,0 layer=LA.KHAC xdata=LEQUOCBAO|1000:1^900^1200^110^600^60",
             "pline 0,500 3300,500 layer=LA.KHAC xdata=LEQUOCBAO|1000:1^3000^3300^220^600^60",
             "pline 0,900 1100,900 layer=LA.KHAC xdata=LEQUOCBAO|1000:2^800^1100^220^600^60")
        Dim ss = Application.DocumentManager.MdiActiveDocument.Editor.SelectAll().Value
        ReDim Data_Element_List(ss.Count)
        ReDim Data_Element_All_List(ss.Count)
        Return_ELement_List_LT(ss)
        Return_Thong_Ke_List_LT()
        Dim r = TK_List_LT.Skip(1).Take(TK_Num_LT).Select(Function(t) (t.B_Name_LT.Trim, t.C_Type_LT, t.D_Fi_LT, t.E_SL_LT, t.G_L2_LT)).ToList()
        Assert.Equal({("LT-1", 0, 0, 1, 0), ("1", 1, 14, 2, 3270), ("2", 8, 14, 2, 3270), ("3", 13, 6, 23, 270),
                      ("LT-2", 0, 0, 1, 0), ("1", 3, 8, 1, 1170), ("3", 3, 6, 9, 80),
                      ("LOV-3", 0, 0, 1, 0), ("1", 1, 12, 2, 1070), ("2", 8, 12, 2, 1070), ("3", 13, 6, 8, 120),
                      ("4", 8, 8, 8, 790), ("5", 3, 6, 3, 1070)}, r)
    End Sub

    ' TKLANHTO1 on a 3000 opening: the closed d6 links (shape 13, block TH.14) take the d6 hook, 50, not the
    ' d14 main bars' 100: 2 x 190 + 2 x 270 + 2 x 50 long.
    <Fact>
    Public Sub Closed_links_take_their_own_hook()
        Draw("pline 0,500 3300,500 layer=LA.KHAC xdata=LEQUOCBAO|1000:1^3000^3300^220^600^60")
        Host.AddAnswers({"-100,0", "4000,1000", "20000,0"})
        Call New myCommandLT().KCS_LAT_THONG_KE_LANHTO_Ex()
        Dim links = Rows("TH.14").Single()
        Assert.Equal({"50", "1020", "5.2"}, {links("M"), links("DAI"), links("TL")})
    End Sub

    ' TKLANHTO1 on a window with nothing in it (AutoCAD gives no selection set) says so.
    <Fact>
    Public Sub Schedule_of_an_empty_window_says_nothing_is_selected()
        Host.AddAnswers({"5000,5000", "6000,6000"})
        Assert.Contains("[alert] Không có đối tượng nào được chọn!", Output(Sub() Call New myCommandLT().KCS_LAT_THONG_KE_LANHTO_Ex()))
    End Sub
End Class
