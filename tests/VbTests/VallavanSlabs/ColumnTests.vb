Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan
Imports Ccd = Concrete_Column_Design.molSYS_VAR
Imports VC = vallavan.Ve_Cot.molSYS_VAR

' Columns of the vallavan plug-in: VCOT1_SXCAD opens a column project (mdl3) and draws the
' column elevation sheets (mdl1) on the AutoCAD stand-in's drawing; prompts are answered from Host's list.
<Collection("vallavan")>
Public Class ColumnTests
    Inherits DrawingTests

    ' One column C1 of 300 x 400 over two stories (one story group each), as a project file holds it.
    Private Shared Sub OneColumnProject()
        Data_Story_Num = 2 : Data_Story_Group_Num = 2 : Data_Column_Num = 1
        ReDim Data_Story_List(2), Data_Story_Group_List(2), Data_Column_List(1)
        For i = 1 To 2
            Data_Story_List(i).A_Label = "T" & i : Data_Story_List(i).B_Height = 3600 : Data_Story_List(i).C_Level = 3.6D * i
            Data_Story_Group_List(i).A_Story_Start = i : Data_Story_Group_List(i).B_Story_End = i
        Next
        Data_Column_List(1).A_Label = "C1" : Data_Column_List(1).B_Story_Start = 1 : Data_Column_List(1).C_Story_End = 2 : Data_Column_List(1).D_Quantity = 2
        ReDim Data_Column_Properties_List(1, 2)
        ReDim Data_Column_Stirrup_X_List(1, 2, Stirrup_Max_Num), Data_Column_Stirrup_Y_List(1, 2, Stirrup_Max_Num)
        For g = 1 To 2
            With Data_Column_Properties_List(1, g)
                .A_Exist = True
                .B_Section.A_Cx = 300 : .B_Section.B_Cy = 400
                .C_Bar.B_Fi_Main = 18 : .C_Bar.E_nCx = 2 : .C_Bar.F_nCy = 3
            End With
        Next
    End Sub

    ' VCOT1_SXCAD after its dialog: style 1 (ordinary elevation) draws the sheet at the picked point: 2 x 2 + 2 x 3 - 4 = 6
    ' bars of Ø18, and the steel of story T1 for the two columns, 12 bars of 3600 + a lap of 40 x 18 at 1.998 kg/m.
    <Fact>
    Public Sub VCOT1_draws_the_column_sheet_at_the_picked_point()
        OneColumnProject()
        Khoi_Tao_sxcad()
        Config_Load_Page_Size()
        SYS_Page_Size_ID = 1 : SYS_Vi_Tri_Noi_Thep = 1 : SYS_Chieu_Dai_Noi_Thep = 40
        Host.AddAnswers({"0,0"})
        Draw_Column_Type1_Ex()

        Assert.False(SYS_GET_OUTc)
        ' 400 is the largest Cy: 1400 + 400 = 1800 rounds up to the 2500 frame.
        Assert.Equal(2500, SYS_Frame_Cy)
        Dim texts = Host.SpaceEntities(Db()).OfType(Of DBText)().Select(Function(t) t.TextString).ToList()
        Assert.Contains("6%%c18", texts)
        Assert.Contains("%%c18: 103.6", texts)
    End Sub

    ' Style 2 (townhouse elevation) draws the elevation at scale SYS_Ti_Le_Mat_Dung and its own frame width.
    <Fact>
    Public Sub VCOT1_style_2_draws_the_scaled_elevation()
        OneColumnProject()
        Khoi_Tao_sxcad()
        SYS_Ti_Le_Mat_Dung = 50 : SYS_Vi_Tri_Noi_Thep = 2 : SYS_Chieu_Dai_Noi_Thep = 30
        SYS_DIMSTYLE_SUBcc = "SDIM25." & SYS_Ti_Le_Mat_Dung
        Create_Dim_Style_Subc(SYS_Ti_Le_Mat_Dung)
        Host.AddAnswers({"0,0"})
        Draw_Column_Type2_Ex()

        Assert.False(SYS_GET_OUTc)
        ' 2400 + the largest Cx 300.
        Assert.Equal(2700D, CDec(SYS_Frame_Cx))
        ' The frame's right edge: one column cell plus the 1000 band for story names and levels.
        Dim xs = Host.SpaceEntities(Db()).OfType(Of Line)().Select(Function(l) Math.Max(l.StartPoint.X, l.EndPoint.X))
        Assert.Contains(3700.0, xs)
    End Sub

    ' TKCNEW (VCOT_VALLAVAN, CCD_VALLAVAN): a two-story project and one column entered in the Ve_Cot program's windows, then
    ' (behind the licence check of "Vẽ") the ordinary elevation that rcc_draw_Columns draws after its page dialog: the
    ' window's 300 x 300 column with 3 bars a face (8 Ø18) on two stories of 3900.
    <Fact>
    Public Sub TKCNEW_draws_the_column_entered_in_its_windows()
        Khoi_Tao_sxcad()
        Ve_Cot.molSYS_VAR.Data_Story_Num = 0
        VbTests.Ui.OnShown(Of Ve_Cot.frmProject_New)(Sub(f)
                                                         f.txtStory_num.Text = "2"
                                                         f.bNewProject.PerformClick()
                                                     End Sub)
        Ve_Cot.molFile.Project_New()
        Assert.Equal(2, Ve_Cot.molSYS_VAR.Data_Story_Num)
        VbTests.Ui.OnShown(Of Ve_Cot.frmColumn_Add)(Sub(f)
                                                        f.txtColumn_Name.Text = "C7"
                                                        f.bOK.PerformClick()
                                                    End Sub)
        Using main As New Ve_Cot.frmMain
            main.bAddColumn_Click(Nothing, EventArgs.Empty)
        End Using
        Assert.Equal(1, Ve_Cot.molSYS_VAR.Data_Column_Num)

        Ve_Cot.mdlPaperSizes.Config_Load_Page_Size()
        Ve_Cot.mdl6.SYS_DIMSTYLE_SUBcc = Ve_Cot.mdl6.SYS_DIM_STYLE & "." & Ve_Cot.mdl6.SYS_Ti_Le_Mat_Dung
        Ve_Cot.mdl2.Create_Dim_Style_Subc(Ve_Cot.mdl6.SYS_Ti_Le_Mat_Dung)
        Host.AddAnswers({"0,0"})
        Ve_Cot.Draw_Column_Type1_ThongThuongs.Draw_Column_Type1_Ex()

        Assert.Equal({300.0, 300.0, 300.0, 300.0}, Ents(Of Dimension)().Select(Function(d) d.Measurement))
        Dim texts = Host.SpaceEntities(Db()).OfType(Of DBText)().Select(Function(t) t.TextString).ToList()
        Assert.Contains("8%%c18", texts)
        Assert.Contains("+7.800", texts)
    End Sub

    ' TKCNEW's "Thêm cột cho tầng" appends the plan's columns: with three stories in one story group, the column already
    ' there keeps its section on the upper stories.
    <Fact>
    Public Sub Plan_columns_appended_keep_the_upper_stories_of_the_columns_before()
        VC.Data_Story_Num = 3 : VC.Data_Story_Group_Num = 1 : VC.Data_Column_Num = 1
        ReDim VC.Data_Column_List(1), VC.Data_Column_Properties_List(1, 3)
        ReDim VC.Data_Column_Stirrup_X_List(1, 3, 100), VC.Data_Column_Stirrup_Y_List(1, 3, 100)
        VC.Data_Column_List(1).A_Label = "C1"
        VC.Data_Column_Properties_List(1, 3).B_Section.A_Cx = 500
        Ve_Cot.modReadColumnInfors.Project_Read_ColumnInfor(New List(Of ColumnInfor) From {New ColumnInfor With {.Name = "C2", .B = 300, .H = 300}}, 3, 1)
        Assert.Equal(2, VC.Data_Column_Num)
        Assert.Equal(500D, VC.Data_Column_Properties_List(1, 3).B_Section.A_Cx)
    End Sub

    ' TKCNEW's steel schedule: a column over story T1 and a story group T2 to T4, all 3600 high but T3 of 3000, gets a row
    ' of its own for T3, whose stirrups and bars are not those of the story below.
    <Fact>
    Public Sub The_column_schedule_gives_a_story_of_another_height_its_own_row()
        VC.Data_Story_Num = 4 : VC.Data_Story_Group_Num = 2 : VC.Data_Column_Num = 1
        ReDim VC.Data_Story_List(4), VC.Data_Story_Group_List(2), VC.Data_Column_List(1), VC.Data_Column_Properties_List(1, 4)
        ReDim VC.Data_Column_Stirrup_X_List(1, 4, 100), VC.Data_Column_Stirrup_Y_List(1, 4, 100)
        For i = 1 To 4
            VC.Data_Story_List(i).A_Label = "T" & i : VC.Data_Story_List(i).B_Height = If(i = 3, 3000, 3600)
        Next
        VC.Data_Story_Group_List(1).A_Story_Start = 1 : VC.Data_Story_Group_List(1).B_Story_End = 1
        VC.Data_Story_Group_List(2).A_Story_Start = 2 : VC.Data_Story_Group_List(2).B_Story_End = 4
        VC.Data_Column_List(1).A_Label = "C1" : VC.Data_Column_List(1).D_Quantity = 1 : VC.Data_Column_List(1).F_Rectangle = True
        For g = 1 To 2
            With VC.Data_Column_Properties_List(1, g)
                .A_Exist = True : .B_Section.A_Cx = 300 : .B_Section.B_Cy = 300
                .C_Bar.B_Fi_Main = 18 : .C_Bar.E_nCx = 2 : .C_Bar.F_nCy = 2 : .D_Stirrup.A_Fi_Main = 8
            End With
        Next
        Ve_Cot.mdlThongKe.Column_Thong_Ke_Collected1()
        Dim Rows = Ve_Cot.Thong_ke_thep_cot.TK_Listc.Take(Ve_Cot.Thong_ke_thep_cot.TK_Numc + 1).Where(Function(t) t.A_Symbol = 1)
        Assert.Equal({"C1 (TẦNG T1)", "C1 (TẦNG T2)", "C1 (TẦNG T3)", "C1 (TẦNG T4)"}, Rows.Select(Function(t) t.B_Name.Trim))
    End Sub

    ' VCOT1_SXCAD's steel schedule (mdl1): a column over story T1 and a story group T2 to T4, all 3600 high but T3 of 3000,
    ' gets a row of its own for T3, not the bars and stirrups of T2.
    <Fact>
    Public Sub VCOT1_schedule_gives_a_story_of_another_height_its_own_row()
        Data_Story_Num = 4 : Data_Story_Group_Num = 2 : Data_Column_Num = 1
        ReDim Data_Story_List(4), Data_Story_Group_List(2), Data_Column_List(1), Data_Column_Properties_List(1, 3)
        ReDim Data_Column_Stirrup_X_List(1, 3, Stirrup_Max_Num), Data_Column_Stirrup_Y_List(1, 3, Stirrup_Max_Num)
        For i = 1 To 4
            Data_Story_List(i).A_Label = "T" & i : Data_Story_List(i).B_Height = If(i = 3, 3000, 3600)
        Next
        Data_Story_Group_List(1).A_Story_Start = 1 : Data_Story_Group_List(1).B_Story_End = 1
        Data_Story_Group_List(2).A_Story_Start = 2 : Data_Story_Group_List(2).B_Story_End = 4
        Data_Column_List(1).A_Label = "C1" : Data_Column_List(1).D_Quantity = 1
        For g = 1 To 2
            With Data_Column_Properties_List(1, g)
                .A_Exist = True : .B_Section.A_Cx = 300 : .B_Section.B_Cy = 300
                .C_Bar.B_Fi_Main = 18 : .C_Bar.E_nCx = 2 : .C_Bar.F_nCy = 2
            End With
        Next
        mdl1.Column_Thong_Ke_Collected()
        Dim Rows = Thong_ke_thep_cot.TK_Listc.Take(Thong_ke_thep_cot.TK_Numc + 1).Where(Function(t) t.A_Symbol = 1)
        Assert.Equal({"C1 (TẦNG T1)", "C1 (TẦNG T2)", "C1 (TẦNG T3)", "C1 (TẦNG T4)"}, Rows.Select(Function(t) t.B_Name.Trim))
    End Sub

    ' A column C1 of 300 x 300 with 2 x 2 bars of Ø18 on story group 1 only, of stories T1 and T2, while group 2 is
    ' story T3; all stories 3600 high, as TKCNEW's windows leave such a project.
    Private Shared Sub ColumnOnTheLowerGroup()
        VC.Data_Story_Num = 3 : VC.Data_Story_Group_Num = 2 : VC.Data_Column_Num = 1
        ReDim VC.Data_Story_List(3), VC.Data_Story_Group_List(2), VC.Data_Column_List(1), VC.Data_Column_Properties_List(1, 3)
        ReDim VC.Data_Column_Stirrup_X_List(1, 3, 100), VC.Data_Column_Stirrup_Y_List(1, 3, 100)
        For i = 1 To 3
            VC.Data_Story_List(i).A_Label = "T" & i : VC.Data_Story_List(i).B_Height = 3600
        Next
        VC.Data_Story_Group_List(1).A_Story_Start = 1 : VC.Data_Story_Group_List(1).B_Story_End = 2
        VC.Data_Story_Group_List(2).A_Story_Start = 3 : VC.Data_Story_Group_List(2).B_Story_End = 3
        VC.Data_Column_List(1).A_Label = "C1" : VC.Data_Column_List(1).D_Quantity = 1 : VC.Data_Column_List(1).F_Rectangle = True
        With VC.Data_Column_Properties_List(1, 1)
            .A_Exist = True : .B_Section.A_Cx = 300 : .B_Section.B_Cy = 300
            .C_Bar.B_Fi_Main = 18 : .C_Bar.E_nCx = 2 : .C_Bar.F_nCy = 2 : .D_Stirrup.A_Fi_Main = 8
        End With
    End Sub

    ' TKCNEW's steel schedule, bars spliced at the floor: those of T1 run 3600 plus a lap on the Ø18 bars of T2, of the
    ' same story group, not on those of group 2 (which lacks the column).
    <Fact>
    Public Sub The_column_schedule_laps_onto_the_bars_of_the_story_above_in_its_group()
        ColumnOnTheLowerGroup()
        Dim Splice = Ve_Cot.mdl6.SYS_Vi_Tri_Noi_Thep
        Ve_Cot.mdl6.SYS_Vi_Tri_Noi_Thep = Ve_Cot.ViTriNoiThep.ChanCot
        Ve_Cot.mdlThongKe.Column_Thong_Ke_Collected1()
        Ve_Cot.mdl6.SYS_Vi_Tri_Noi_Thep = Splice
        Dim Bars = Ve_Cot.Thong_ke_thep_cot.TK_Listc.Take(Ve_Cot.Thong_ke_thep_cot.TK_Numc + 1).First(Function(t) t.A_Symbol = 2)
        Assert.Equal(3600 + Ve_Cot.mdl6.SYS_Chieu_Dai_Noi_Thep * 18, CDec(Bars.G_L2))
    End Sub

    ' TKCNEW's steel schedule draws a crosstie (an X tie of type 2, shape 3), marked 3 to follow the stirrup row "2",
    ' with the template's shape-3 row TH.4.
    <Fact>
    Public Sub The_column_schedule_draws_a_crosstie_with_the_shape_3_row()
        Khoi_Tao_sxcad()
        ColumnOnTheLowerGroup()
        VC.Data_Column_Properties_List(1, 1).D_Stirrup.G_Sub_Nx = 1 : VC.Data_Column_Properties_List(1, 1).D_Stirrup.E_Sub_Fi = 8
        VC.Data_Column_Stirrup_X_List(1, 1, 1).B_Type = 2 : VC.Data_Column_Stirrup_X_List(1, 1, 1).A_Label = 3
        Ve_Cot.mdlThongKe.Column_Thong_Ke_Collected1()
        Ve_Cot.Thong_ke_thep_cot.Draw_Bang_Thong_Ke_Thep_Cot(0, 0)
        Dim Rows = Ents(Of BlockReference)().Select(Function(b) b.Name).ToList()
        Assert.Contains("TH.4", Rows)
        Assert.DoesNotContain("TH.3", Rows)
    End Sub

    ' TKCNEW's section marks: on a square section whose only ties are middle ties along X, these take mark 4, the first
    ' free one, not the outer stirrup's 3.
    <Fact>
    Public Sub A_square_section_with_only_X_middle_ties_marks_them_4()
        ReDim VC.Data_Column_Properties_List(1, 1), VC.Data_Column_Stirrup_X_List(1, 1, 100), VC.Data_Column_Stirrup_Y_List(1, 1, 100)
        With VC.Data_Column_Properties_List(1, 1)
            .B_Section.A_Cx = 400 : .B_Section.B_Cy = 400 : .D_Stirrup.G_Sub_Nx = 2
        End With
        VC.Data_Column_Stirrup_X_List(1, 1, 1).B_Type = 1 : VC.Data_Column_Stirrup_X_List(1, 1, 2).B_Type = 1
        Ve_Cot.Draw_Column_Type1_ThongThuongs.Draw_Column_Type1_Section_Stirrup_Named(1, 1)
        Assert.Equal({4, 4}, {VC.Data_Column_Stirrup_X_List(1, 1, 1).A_Label, VC.Data_Column_Stirrup_X_List(1, 1, 2).A_Label})
    End Sub

    ' TKCNEW's elevation sheets take their frames from template blocks exploded into the drawing: FRAME_BLOCK_1, the
    ' title frame, leaves its 2400 x 320 outline and no block.
    <Fact>
    Public Sub A_sheet_frame_is_exploded_into_the_drawing()
        Khoi_Tao_sxcad()
        Ve_Cot.mdl2.Add_Frame_Block_1(0, 0)
        Assert.Contains(Ents(Of Polyline)(), Function(p) Math.Round(p.Length) = 5440)
        Assert.Empty(Ents(Of BlockReference)())
    End Sub

    ' TKCNEW's column editor (Edit from the list, the column tile last clicked being another): a name that another column
    ' has is refused, and that column keeps its data.
    <Fact>
    Public Sub Editing_a_column_refuses_the_name_of_another()
        ColumnOnTheLowerGroup()
        Dim Props = VC.Data_Column_Properties_List(1, 1)
        VC.Data_Column_Num = 2
        ReDim VC.Data_Column_List(2), VC.Data_Column_Properties_List(2, 3)
        ReDim VC.Data_Column_Stirrup_X_List(2, 3, 100), VC.Data_Column_Stirrup_Y_List(2, 3, 100)
        For c = 1 To 2
            VC.Data_Column_List(c).A_Label = "C" & c : VC.Data_Column_List(c).D_Quantity = 3 * c - 1 : VC.Data_Column_List(c).F_Rectangle = True
            VC.Data_Column_List(c).B_Story_Start = 1 : VC.Data_Column_List(c).C_Story_End = 1
            VC.Data_Column_Properties_List(c, 1) = Props
        Next
        Ve_Cot.molSYS_VAR.SYS_Current_Column_ID = 2
        Dim Said As New List(Of String)
        VbTests.Ui.OnShown(Of Ve_Cot.frmColumn_Add)(Sub(f)
                                                        f.txtColumn_Name.Text = "C2"
                                                        VbTests.Ui.Answer("OK", Said)
                                                        f.bOK.PerformClick()
                                                        f.Close()
                                                    End Sub)
        Using main As New Ve_Cot.frmMain
            main.EditColumn(1)
        End Using
        Assert.Equal({"Tên cột đã được sử dụng !"}, Said)
        Assert.Equal(("C1", "C2", 5), (VC.Data_Column_List(1).A_Label.Trim, VC.Data_Column_List(2).A_Label.Trim, VC.Data_Column_List(2).D_Quantity))
    End Sub

    ' VCOT1_SXCAD opens the project that ccd.exe saves: its story, group, column, section and stirrup records.
    <Fact>
    Public Sub VCOT1_reads_the_project_ccd_exe_saves()
        Dim File = IO.Path.Combine(VbTests.Ui.TempFolder(), "ccd.ccd")
        Ccd.Data_Story_Num = 2 : Ccd.Data_Story_Group_Num = 1 : Ccd.Data_Column_Num = 1
        ReDim Ccd.Data_Story_List(2), Ccd.Data_Story_Group_List(1), Ccd.Data_Column_List(1)
        ReDim Ccd.Data_Column_Properties_List(1, 1)
        ReDim Ccd.Data_Column_Stirrup_X_List(1, 1, 100), Ccd.Data_Column_Stirrup_Y_List(1, 1, 100)
        For i = 1 To 2
            Ccd.Data_Story_List(i).A_Label = "T" & i : Ccd.Data_Story_List(i).C_Level = 3.6D * i
        Next
        Ccd.Data_Story_Group_List(1).A_Story_Start = 1 : Ccd.Data_Story_Group_List(1).B_Story_End = 2
        Ccd.Data_Column_List(1).A_Label = "C1" : Ccd.Data_Column_List(1).D_Quantity = 2
        Ccd.Data_Column_Properties_List(1, 1).B_Section.B_Cy = 400
        Ccd.Data_Column_Stirrup_Y_List(1, 1, 1).C_Bar_ID_1 = 7
        Concrete_Column_Design.molFile.Project_Save_Ex(File)

        Dim Done As Boolean
        mdl3.Project_Openc_Ex(File, Done)
        Assert.True(Done)
        Assert.Equal(2, Data_Story_Num)
        Assert.Equal(7.2D, Data_Story_List(2).C_Level)
        Assert.Equal(1, Data_Story_Group_Num)
        Assert.Equal("C1", Data_Column_List(1).A_Label.Trim)
        Assert.Equal(400D, Data_Column_Properties_List(1, 1).B_Section.B_Cy)
        Assert.Equal(7, Data_Column_Stirrup_Y_List(1, 1, 1).C_Bar_ID_1)
    End Sub

    ' CCD_VALLAVAN's Open reads the project that ccd.exe saves from its windows, both writing one layout of records: the
    ' command's window lists the column, with its section, a rectangular one as ccd.exe designs.
    <Fact>
    Public Sub CCD_opens_the_project_ccd_exe_saves()
        Dim File = IO.Path.Combine(VbTests.Ui.TempFolder(), "ccd.ccd")
        Dim Ccd = Concrete_Column_Design.Tests.ColumnDesignTests.NewProject("3", "3300")
        Concrete_Column_Design.Tests.ColumnDesignTests.AddColumn(Ccd, "C2", "600", "400")
        VbTests.Ui.ChooseFile(File)
        VbTests.Ui.Click(Ccd.Button4)
        Concrete_Column_Design.My.MyProject.Forms.frmMain = Nothing
        Dim Listed As New List(Of String)
        VbTests.Ui.OnShown(Of Ve_Cot.frmMain)(Sub(f)
                                                 VbTests.Ui.ChooseFile(File)
                                                 VbTests.Ui.Click(f.bOpenProject)
                                                 Listed.AddRange(f.lstColumn.Items.Cast(Of String)())
                                                 f.Close()
                                             End Sub)
        Ve_Cot.MyCommands.TKC_New_VALLAVAN1()
        Assert.Equal({"Cột: C2 (HCN-Sl:2)"}, Listed)
        Assert.Equal(3, Ve_Cot.molSYS_VAR.Data_Story_Num)
        Dim C2 = Ve_Cot.molSYS_VAR.Data_Column_List(Assert.Single(Enumerable.Range(1, Ve_Cot.molSYS_VAR.Data_Column_Num)))
        Assert.Equal(("C2", 2, True), (C2.A_Label.Trim, C2.D_Quantity, C2.F_Rectangle))
        Dim S = Ve_Cot.molSYS_VAR.Data_Column_Properties_List(1, 3).B_Section
        Assert.Equal({600D, 400D}, {S.A_Cx, S.B_Cy})
    End Sub

    ' MCC_SXCAD draws the sample column's elevation, one part a story, with the story heights dimensioned.
    <Fact>
    Public Sub MCC_draws_the_column_elevation_story_by_story()
        Host.AddAnswers({"0,0"})
        Call New VeMCDocCot().VeNhieuMCDocCot_cmd()
        Dim dims = Ents(Of Dimension)().Select(Function(d) Math.Round(d.Measurement)).ToList()
        For Each h In {3900.0, 3500.0, 3300.0, 3000.0}
            Assert.Contains(h, dims)
        Next
        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString = "%%c8a100")
    End Sub

End Class
