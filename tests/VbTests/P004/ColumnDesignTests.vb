Namespace Global.Concrete_Column_Design.Tests

    ''' <summary>
    ''' ccd.exe's jobs through its main window: new project, add a column, edit a column's bars,
    ''' story groups, delete, save and open.
    ''' </summary>
    <Collection("Design")>
    Public Class ColumnDesignTests
        Implements IDisposable

        ' The main window is My.Forms' default instance: each test ends by disposing it with the dialogs it owns.
        Public Sub Dispose() Implements IDisposable.Dispose
            My.Forms.frmMain = Nothing
        End Sub

        ' A new project of Stories stories of Height mm, typed into frmProject_New.
        Friend Shared Function NewProject(Stories As String, Height As String) As frmMain
            Dim Main = My.Forms.frmMain
            VbTests.Ui.OnShown(Of Ve_Cot.frmProject_New)(Sub(f)
                                                     f.txtStory_num.Text = Stories
                                                     f.txtStory_Height.Text = Height
                                                     f.bNewProject.PerformClick()
                                                 End Sub)
            VbTests.Ui.Click(Main.Button5)
            Return Main
        End Function

        ' Adds column Name of Cx x Cy over all story groups through frmColumn_Add.
        Friend Shared Sub AddColumn(Main As frmMain, Name As String, Cx As String, Cy As String)
            VbTests.Ui.OnShown(Of frmColumn_Add)(Sub(f)
                                             f.txtColumn_Name.Text = Name
                                             f.txtColumn_Quantity.Text = "2"
                                             f.cboStory_End.SelectedIndex = f.cboStory_End.Items.Count - 1
                                             f.Data1.CurrentCell = f.Data1.Item(0, 0)
                                             f.txtCx.Text = Cx
                                             f.txtCy.Text = Cy
                                             f.butCx_Apply.PerformClick()
                                             f.Button5.PerformClick()
                                         End Sub)
            VbTests.Ui.Click(Main.btnXemLich)
        End Sub

        <Fact>
        Sub New_project_builds_uniform_stories_from_typed_input()
            NewProject("4", "3600")
            Assert.Equal(4, Data_Story_Num)
            Assert.Equal(4, Data_Story_Group_Num)
            Assert.Equal(7.2D, Data_Story_List(2).C_Level)
            Assert.Equal(3, Data_Story_Group_List(3).B_Story_End)
        End Sub

        <Fact>
        Sub Add_column_designs_bars_and_ties_per_face()
            Dim Main = NewProject("3", "3900")
            AddColumn(Main, "C1", "400", "300")
            Assert.Equal(1, Data_Column_Num)
            Assert.Equal("C1", Data_Column_List(1).A_Label.Trim)
            Assert.Equal(2, Data_Column_List(1).D_Quantity)
            Dim P = Data_Column_Properties_List(1, 3)
            Assert.True(P.A_Exist)
            Assert.Equal(400D, P.B_Section.A_Cx)
            ' Int(400 / 90) = 4 bars is even and not above 5, so it stays; Int(300 / 90) = 3.
            Assert.Equal(4, P.C_Bar.E_nCx)
            Assert.Equal(3, P.C_Bar.F_nCy)
            Assert.Equal(18, P.C_Bar.B_Fi_Main)
            Assert.Equal(1, Main.lstColumn.Items.Count)
        End Sub

        <Fact>
        Sub Column_detail_changes_bar_count_and_keeps_it_on_ok()
            Dim Main = NewProject("2", "3900")
            AddColumn(Main, "C1", "500", "500")
            SYS_Current_Column_ID = 1
            SYS_Current_GStory_ID = 1
            VbTests.Ui.OnShown(Of Ve_Cot.frmColumn_Detail)(Sub(f)
                                                       f.cboNCx.SelectedItem = 3
                                                       f.Button5.PerformClick()
                                                   End Sub)
            GetType(Windows.Forms.Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                .Invoke(Main.picModel, {New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 0, 0, 0)})
            ' "Apply to upper stories" starts checked: the group above, of the same section, follows.
            Assert.Equal(3, Data_Column_Properties_List(1, 1).C_Bar.E_nCx)
            Assert.Equal(3, Data_Column_Properties_List(1, 2).C_Bar.E_nCx)
            Assert.Equal(5, Data_Column_Properties_List(1, 1).C_Bar.F_nCy)
        End Sub

        <Fact>
        Sub Story_groups_follow_the_checked_start_stories()
            Dim Main = NewProject("5", "3000")
            VbTests.Ui.OnShown(Of frmStory_Group)(Sub(f)
                                              For i = 0 To 4
                                                  f.lstStory.SetItemChecked(i, i = 0 Or i = 3)
                                              Next
                                              f.Button5.PerformClick()
                                          End Sub)
            VbTests.Ui.Click(Main.btnSetting)
            Assert.Equal(2, Data_Story_Group_Num)
            Assert.Equal(3, Data_Story_Group_List(1).B_Story_End)
            Assert.Equal(4, Data_Story_Group_List(2).A_Story_Start)
            Assert.Equal(5, Data_Story_Group_List(2).B_Story_End)
        End Sub

        <Fact>
        Sub Story_groups_stay_when_done_is_clicked_with_no_story_checked()
            Dim Main = NewProject("3", "3900")
            Dim Err As Exception = Nothing
            VbTests.Ui.OnShown(Of frmStory_Group)(Sub(f)
                                              For i = 0 To f.lstStory.Items.Count - 1
                                                  f.lstStory.SetItemChecked(i, False)
                                              Next
                                              Try
                                                  f.Button5.PerformClick()
                                              Catch ex As Exception
                                                  Err = ex
                                              End Try
                                              f.Button1.PerformClick()
                                          End Sub)
            VbTests.Ui.Click(Main.btnSetting)
            Assert.Null(Err)
            Assert.Equal(3, Data_Story_Group_Num)
            Assert.Equal(3, Data_Story_Group_List(3).B_Story_End)
        End Sub

        <Fact>
        Sub Save_and_open_give_back_the_project()
            Dim Main = NewProject("3", "3300")
            AddColumn(Main, "C1", "300", "300")
            AddColumn(Main, "C2", "600", "400")
            Dim File = Path.Combine(VbTests.Ui.TempFolder(), "job.ccd")
            VbTests.Ui.ChooseFile(File)
            VbTests.Ui.Click(Main.Button4)
            ' The data folder beside the file ("\" paths: a folder under MONO_IOMAP=all, else one name).
            Assert.True(IO.File.Exists(Path.Combine(Path.GetDirectoryName(File), "job", "vie.ccd")) OrElse IO.File.Exists(Path.GetDirectoryName(File) & "\job\vie.ccd"))
            Project_Clear()
            Assert.Equal(0, Data_Column_Num)
            VbTests.Ui.ChooseFile(File)
            VbTests.Ui.Click(Main.Button3)
            Assert.Equal(3, Data_Story_Num)
            Assert.Equal(2, Data_Column_Num)
            Assert.Equal("C2", Data_Column_List(2).A_Label.Trim)
            Assert.Equal(600D, Data_Column_Properties_List(2, 1).B_Section.A_Cx)
            Assert.Equal(Data_Column_Properties_List(2, 1).D_Stirrup.G_Sub_Nx, Data_Column_Properties_List(2, 3).D_Stirrup.G_Sub_Nx)
            Assert.Contains("job", Main.Text)
        End Sub

        <Fact>
        Sub Delete_removes_the_selected_column_after_confirming()
            Dim Main = NewProject("2", "3900")
            AddColumn(Main, "C1", "300", "300")
            AddColumn(Main, "C2", "400", "400")
            Main.lstColumn.SelectedIndex = 0
            VbTests.Ui.Answer("Cancel")
            VbTests.Ui.Click(Main.Button8)
            Assert.Equal(2, Data_Column_Num)
            VbTests.Ui.Answer("OK")
            VbTests.Ui.Click(Main.Button8)
            Assert.Equal(1, Data_Column_Num)
            Assert.Equal("C2", Data_Column_List(1).A_Label.Trim)
            Assert.Equal(400D, Data_Column_Properties_List(1, 1).B_Section.A_Cx)
        End Sub

        <Fact>
        Sub Add_column_refuses_an_empty_or_used_name_and_a_zero_quantity()
            Dim Main = NewProject("2", "3900")
            AddColumn(Main, "C1", "300", "300")
            Dim Said As New List(Of String)
            For Each Bad In {"", "c1", "Q"}
                VbTests.Ui.OnShown(Of frmColumn_Add)(Sub(f)
                                                 f.txtColumn_Name.Text = Bad
                                                 f.txtColumn_Quantity.Text = "0"
                                                 VbTests.Ui.Answer("OK", Said)
                                                 f.Button5.PerformClick()
                                                 f.Button1.PerformClick()
                                             End Sub)
                VbTests.Ui.Click(Main.btnXemLich)
            Next
            Assert.Equal(1, Data_Column_Num)
            Assert.Equal({"Tên cột không được để trống !", "Tên cột đã được sử dụng !", "Số lượng Cột cần > 0 !"}, Said.ToArray())
        End Sub


        <Fact>
        Sub A_story_count_of_zero_is_refused_and_reset_to_three()
            Dim Said As New List(Of String)
            Dim Main = My.Forms.frmMain
            VbTests.Ui.OnShown(Of Ve_Cot.frmProject_New)(Sub(f)
                                                     VbTests.Ui.Answer("OK", Said)
                                                     f.txtStory_num.Text = ""
                                                     f.bNewProject.PerformClick()
                                                 End Sub)
            VbTests.Ui.Click(Main.Button5)
            Assert.Equal({"Số tầng phải > 0"}, Said.ToArray())
            Assert.Equal(3, Data_Story_Num)
        End Sub
        <Fact>
        Sub Story_detail_editor_sets_heights_and_chains_levels()
            Dim Main = My.Forms.frmMain
            VbTests.Ui.OnShown(Of Ve_Cot.frmProject_New)(Sub(f)
                                                             f.txtStory_num.Text = "3"
                                                             f.txtStory_Height.Text = "3000"
                                                             VbTests.Ui.OnShown(Of Ve_Cot.frmStory_Mod)(Sub(m)
                                                                                                            m.Data1.Rows(1).Selected = True
                                                                                                            m.txtHeight.Text = "4500"
                                                                                                            m.Button1.PerformClick()
                                                                                                            m.bApplyStoryDetail.PerformClick()
                                                                                                        End Sub)
                                                             f.bEditDetailStory.PerformClick()
                                                         End Sub)
            VbTests.Ui.Click(Main.Button5)
            Assert.Equal(3, Data_Story_Num)
            Assert.Equal(4500D, Data_Story_List(2).B_Height)
            Assert.Equal(7.5D, Data_Story_List(2).C_Level)
            Assert.Equal(10.5D, Data_Story_List(3).C_Level)
        End Sub
        <Fact>
        Sub A_story_added_in_the_editor_sits_its_height_above_the_top_story()
            Dim Main = My.Forms.frmMain
            VbTests.Ui.OnShown(Of Ve_Cot.frmProject_New)(Sub(f)
                                                             f.txtStory_num.Text = "3"
                                                             f.txtStory_Height.Text = "3000"
                                                             VbTests.Ui.OnShown(Of Ve_Cot.frmStory_Mod)(Sub(m)
                                                                                                            m.Data1.Rows(1).Selected = True
                                                                                                            m.txtStory_Name.Text = "4"
                                                                                                            m.butAdd.PerformClick()
                                                                                                            m.bApplyStoryDetail.PerformClick()
                                                                                                        End Sub)
                                                             f.bEditDetailStory.PerformClick()
                                                         End Sub)
            VbTests.Ui.Click(Main.Button5)
            Assert.Equal(4, Data_Story_Num)
            Assert.Equal(12D, Data_Story_List(4).C_Level)
        End Sub
        <Fact>
        Sub A_story_name_typed_with_a_trailing_space_is_refused_as_taken()
            Dim Said As New List(Of String)
            Dim Main = My.Forms.frmMain
            VbTests.Ui.OnShown(Of Ve_Cot.frmProject_New)(Sub(f)
                                                             f.txtStory_num.Text = "3"
                                                             f.txtStory_Height.Text = "3000"
                                                             VbTests.Ui.OnShown(Of Ve_Cot.frmStory_Mod)(Sub(m)
                                                                                                            m.txtStory_Name.Text = Data_Story_List(2).A_Label.Trim() & " "
                                                                                                            VbTests.Ui.Answer("OK", Said)
                                                                                                            m.butAdd.PerformClick()
                                                                                                            m.bApplyStoryDetail.PerformClick()
                                                                                                        End Sub)
                                                             f.bEditDetailStory.PerformClick()
                                                         End Sub)
            VbTests.Ui.Click(Main.Button5)
            Assert.Equal(3, Data_Story_Num)
            Assert.Equal({"Tên Mặt bằng đã tồn tại!"}, Said.ToArray())
        End Sub
    End Class
End Namespace
