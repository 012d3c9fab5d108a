Namespace Global.Reinforced_Concrete_Beam.Tests

    ''' <summary>
    ''' cbd.exe's jobs through its main window: new project, plans, full and section beams (add,
    ''' edit, copy, delete), copy from another plan, bar capacity setup, save and open.
    ''' </summary>
    <Collection("Design")>
    Public Class BeamDesignTests
        Implements IDisposable

        ' The main window is My.Forms' default instance: each test ends by disposing it with the dialogs it owns.
        Public Sub Dispose() Implements IDisposable.Dispose
            My.Forms.frmMain = Nothing
        End Sub

        ' A new project file in a temp folder, through New (Button3) and its save dialog. The main window
        ' is not shown: its Load would open the test runner's command line as a project file.
        Private Shared Function NewProject() As frmMain
            Dim Main = My.Forms.frmMain
            Main.Form_Default()
            VbTests.Ui.ChooseFile(Path.Combine(VbTests.Ui.TempFolder(), "job.cbd"))
            VbTests.Ui.Click(Main.Button3)
            Return Main
        End Function

        ' A beam of Spans spans with a bottom and a top main bar over all of them, named Name.
        Private Shared Sub FillFullBeam(f As frmBeam_Full, Spans As String, Name As String)
            f.txtSPAN_Quantity.Text = Spans
            f.tabMain.SelectedIndex = 3
            f.cboMBB_Fi.SelectedItem = 20
            f.butMBB_Add.PerformClick()
            f.tabMain.SelectedIndex = 5
            f.cboMTB_Fi.SelectedItem = 18
            f.butMTB_Add.PerformClick()
            f.tabMain.SelectedIndex = 9
            f.txtGEI_Name.Text = Name
        End Sub

        Private Shared Sub AddFullBeam(Main As frmMain, Spans As String, Name As String)
            VbTests.Ui.OnShown(Of frmBeam_Full)(Sub(f)
                                                    FillFullBeam(f, Spans, Name)
                                                    f.butOK.PerformClick()
                                                End Sub)
            VbTests.Ui.Click(Main.butAdd_Full_Beam)
        End Sub

        <Fact>
        Sub New_project_has_one_plan_and_is_saved()
            Dim Main = NewProject()
            Assert.Equal(1, Plan_Num)
            Assert.Equal("Tang", Main.cboPlan.SelectedItem)
            Assert.True(File.Exists(SYS_File_Name))
        End Sub

        <Fact>
        Sub Full_beam_is_saved_with_its_spans_and_bars_and_reopens()
            Dim Main = NewProject()
            AddFullBeam(Main, "2", "D1")
            Assert.Equal(1, Plan_List(1).D_Beam_Num)
            Assert.Equal("Dầm D1", Main.lstBeam.Items(0))
            Assert.True(Plan_Beam_List(1, 1).F_Full_Beam)
            Span_Num = 0 : Bar_Main_Bottom_Num = 0
            Dim Done As Boolean
            Beam_Full_Open_Ex(1, 1, Done)
            Assert.True(Done)
            Assert.Equal(2, Span_Num)
            Assert.Equal(1, Bar_Main_Bottom_Num)
            Assert.Equal(20, Bar_Main_Bottom_List(1).B_Fi)
            Assert.Equal(2, Bar_Main_Bottom_List(1).E_ENode)
            Assert.Equal(3900D, Span_List(2).A_Lenght)
        End Sub

        <Fact>
        Sub Editing_a_full_beam_keeps_its_place_and_copy_adds_one()
            Dim Main = NewProject()
            AddFullBeam(Main, "1", "D1")
            Main.lstBeam.SelectedIndex = 0
            VbTests.Ui.OnShown(Of frmBeam_Full)(Sub(f)
                                                    f.tabMain.SelectedIndex = 9
                                                    f.txtGEI_Name.Text = "D2"
                                                    f.butOK.PerformClick()
                                                End Sub)
            VbTests.Ui.Click(Main.butMod)
            Assert.Equal(1, Plan_List(1).D_Beam_Num)
            Assert.Equal("D2", Plan_Beam_List(1, 1).A_Label.Trim)
            VbTests.Ui.OnShown(Of frmBeam_Full)(Sub(f)
                                                    f.tabMain.SelectedIndex = 9
                                                    f.txtGEI_Name.Text = "D3"
                                                    f.butOK.PerformClick()
                                                End Sub)
            VbTests.Ui.Click(Main.butAdd_Copy)
            Assert.Equal(2, Plan_List(1).D_Beam_Num)
            Assert.NotEqual(Plan_Beam_List(1, 1).B_CODE, Plan_Beam_List(1, 2).B_CODE)
        End Sub

        <Fact>
        Sub Full_beam_save_refuses_missing_bars_and_a_used_name()
            Dim Main = NewProject()
            AddFullBeam(Main, "1", "D1")
            Dim Said As New List(Of String)
            Dim Tab As Integer
            VbTests.Ui.OnShown(Of frmBeam_Full)(Sub(f)
                                                    f.txtSPAN_Quantity.Text = "2"
                                                    VbTests.Ui.Answer("OK", Said)
                                                    f.butOK.PerformClick()
                                                    Tab = f.tabMain.SelectedIndex
                                                    FillFullBeam(f, "3", "D1")
                                                    VbTests.Ui.Answer("OK", Said)
                                                    f.butOK.PerformClick()
                                                    f.butCancel.PerformClick()
                                                End Sub)
            VbTests.Ui.Click(Main.butAdd_Full_Beam)
            Assert.Equal(3, Tab)
            Assert.Equal({"Bạn cần khai báo đầy đủ thép chính lớp dưới (Main Bottom Bar) trước!", "Tên dầm đã tồn tại!"}, Said.ToArray())
            Assert.Equal(1, Plan_List(1).D_Beam_Num)
        End Sub

        <Fact>
        Sub Section_beam_is_saved_and_reopens_in_its_editor()
            Dim Main = NewProject()
            VbTests.Ui.OnShown(Of frmBeam_Section)(Sub(f)
                                                       f.txtName.Text = "S1"
                                                       f.txtB.Text = "250"
                                                       f.cboSectionNum.SelectedIndex = 1
                                                       f.cboMainTopFi.SelectedItem = 16
                                                       f.cboMainTopQuantity.SelectedItem = 2
                                                       f.cboMainBottomFi.SelectedItem = 18
                                                       f.cboMainBottomQuantity.SelectedItem = 3
                                                       f.chkABK.Checked = True
                                                       f.cboABK_Fi.SelectedItem = 14
                                                       f.cboABK_Quantity.SelectedItem = 1
                                                       f.cboSTI_Type.SelectedIndex = 4
                                                       f.butOK.PerformClick()
                                                   End Sub)
            VbTests.Ui.Click(Main.butAdd_Section_Beam)
            Assert.Equal(1, Plan_List(1).D_Beam_Num)
            Assert.False(Plan_Beam_List(1, 1).F_Full_Beam)
            Beam_Section_Total_Info = Nothing
            Main.lstBeam.SelectedIndex = 0
            Dim B As String = "", Fi As Object = Nothing, Checked As Boolean
            VbTests.Ui.OnShown(Of frmBeam_Section)(Sub(f)
                                                       B = f.txtB.Text
                                                       Fi = f.cboABK_Fi.SelectedItem
                                                       Checked = f.chkABK.Checked
                                                       f.butCancel.PerformClick()
                                                   End Sub)
            VbTests.Ui.Click(Main.butMod)
            Assert.Equal("250", B)
            Assert.Equal(14, Fi)
            Assert.True(Checked)
            Assert.Equal(2, Beam_Section_Total_Info.A_SectionNum)
            Assert.Equal(SYS_ID_STIRRUP_TYPE_05_DAI_DON, Beam_Section_Total_Info.M_Stirrup.F_Type_ID)
        End Sub

        <Fact>
        Sub Plans_are_edited_in_the_grid_saved_and_opened()
            Dim Main = NewProject()
            AddFullBeam(Main, "1", "D1")
            Dim Code = Plan_List(1).B_CODE
            VbTests.Ui.OnShown(Of frmMain_Plan)(Sub(f)
                                                    f.butAdd.PerformClick()
                                                    f.Data1.Item(2, 1).Value = "3.6"
                                                    f.Data1.Item(1, 0).Value = "Tret"
                                                    f.butOK.PerformClick()
                                                End Sub)
            VbTests.Ui.Click(Main.Button1)
            Assert.Equal(2, Main.cboPlan.Items.Count)
            Dim File = SYS_File_Name
            Plan_List(1).A_Label = ""
            VbTests.Ui.ChooseFile(File)
            VbTests.Ui.Click(Main.Button4)
            Assert.Equal(File, SYS_File_Name)
            Assert.Equal(2, Plan_Num)
            Assert.Equal("Tret", Plan_List(1).A_Label.Trim)
            Assert.Equal(Code, Plan_List(1).B_CODE)
            Assert.Equal(1, Plan_List(1).D_Beam_Num)
            Assert.Equal(3.6D, Plan_List(2).C_Level)
            Assert.Equal(0, Plan_List(2).D_Beam_Num)
        End Sub

        <Fact>
        Sub Beam_is_copied_from_another_plan_and_deleted()
            Dim Main = NewProject()
            AddFullBeam(Main, "1", "D1")
            VbTests.Ui.OnShown(Of frmMain_Plan)(Sub(f)
                                                    f.butAdd.PerformClick()
                                                    f.butOK.PerformClick()
                                                End Sub)
            VbTests.Ui.Click(Main.Button1)
            Main.cboPlan.SelectedIndex = 1
            VbTests.Ui.OnShown(Of frmCopyBeamFromPlan)(Sub(f)
                                                           f.lstBeam.SelectedIndex = 0
                                                           f.butOK.PerformClick()
                                                       End Sub)
            VbTests.Ui.Click(Main.butCopy_from_Plan)
            Assert.Equal(1, Plan_List(2).D_Beam_Num)
            Dim Done As Boolean
            Beam_Full_Open_Ex(2, 1, Done)
            Assert.True(Done)
            Main.lstBeam.SelectedIndex = 0
            VbTests.Ui.Answer("OK")
            VbTests.Ui.Click(Main.butDel)
            Assert.Equal(0, Plan_List(2).D_Beam_Num)
            Assert.Equal(1, Plan_List(1).D_Beam_Num)
        End Sub

        <Fact>
        Sub Bar_capacity_setup_is_stored_and_loaded_back()
            Dim Main = NewProject()
            Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "Data"))
            VbTests.Ui.OnShown(Of frmBarCapacity)(Sub(f)
                                                      f.butDefault.PerformClick()
                                                      f.TextBox1.Text = "160"
                                                      f.ComboBox1.SelectedIndex = 2
                                                      f.butOK.PerformClick()
                                                  End Sub)
            VbTests.Ui.Click(Main.Button2)
            Config_Bar_Capacity_List(1).A_B = 0
            Load_Config_Bar_Capacity()
            Assert.Equal(160, Config_Bar_Capacity_List(1).A_B)
            Assert.Equal(Return_CONFIG_Bar_Capacity_ID_by_Name(Return_CONFIG_Bar_Capacity_Name_by_ID(3)), Config_Bar_Capacity_List(1).B_Bar_Capacity_Case)
            Assert.Equal(220, Config_Bar_Capacity_List(2).A_B)
            ' The stored setup goes, as on a new install (the beam drawings take the program's defaults then).
            File.Delete(Path.Combine(Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "Data", "cbd1.arx"))
        End Sub
        ' A width that is no number is refused with a message; the rows typed before it keep their old values.
        <Fact>
        Sub Bar_capacity_setup_refuses_a_width_that_is_no_number()
            Dim Main = NewProject()
            Default_Bar_Capa()
            Dim Said As New List(Of String)
            VbTests.Ui.Answer("OK", Said)
            VbTests.Ui.OnShown(Of frmBarCapacity)(Sub(f)
                                                      f.TextBox1.Text = "160"
                                                      f.TextBox2.Text = "2x0"
                                                      f.butOK.PerformClick()
                                                      f.butCancel.PerformClick()
                                                  End Sub)
            VbTests.Ui.Click(Main.Button2)
            Assert.Equal(1, Said.Count)
            Assert.Equal(150, Config_Bar_Capacity_List(1).A_B)
        End Sub
        <Fact>
        Sub Copy_from_plan_needs_another_plan_and_a_chosen_beam()
            Dim Main = NewProject()
            Dim Said As New List(Of String)
            VbTests.Ui.Answer("OK", Said)
            VbTests.Ui.Click(Main.butCopy_from_Plan)
            VbTests.Ui.OnShown(Of frmMain_Plan)(Sub(f)
                                                    f.butAdd.PerformClick()
                                                    f.butOK.PerformClick()
                                                End Sub)
            VbTests.Ui.Click(Main.Button1)
            VbTests.Ui.OnShown(Of frmCopyBeamFromPlan)(Sub(f)
                                                           VbTests.Ui.Answer("OK", Said)
                                                           f.butOK.PerformClick()
                                                           f.butCancel.PerformClick()
                                                       End Sub)
            VbTests.Ui.Click(Main.butCopy_from_Plan)
            Assert.Equal({"Chức năng chỉ thực hiện được khi có các tầng khác!", "Chưa chọn dầm để copy!"}, Said.ToArray())
            Assert.Equal(0, Plan_List(1).D_Beam_Num)
        End Sub

        ' Open (Button4) of a project whose beam list is gone fails; a Save after it asks for a file
        ' instead of writing that project's plans over the one that was open.
        <Fact>
        Sub Failed_open_does_not_save_over_the_open_project()
            Dim Main = NewProject()
            Dim Other = SYS_File_Name
            Directory.Delete(Return_Project_Data_Folder_Name(Other), True)
            VbTests.Ui.ChooseFile(Path.Combine(VbTests.Ui.TempFolder(), "job.cbd"))
            VbTests.Ui.Click(Main.Button3)
            AddFullBeam(Main, "1", "D1")
            Dim Job = SYS_File_Name
            VbTests.Ui.ChooseFile(Other)
            VbTests.Ui.Answer("OK")
            VbTests.Ui.Click(Main.Button4)
            VbTests.Ui.OnForm(Function(f) f.GetType().Name = "DialogForm", Sub(f) VbTests.Ui.Find(Of Windows.Forms.Button)(f, "Cancel").PerformClick())
            VbTests.Ui.Click(Main.Button5)
            Plan_Num = 0
            Dim Done As Boolean
            Project_Open_Ex(Job, Done)
            Assert.True(Done)
            Assert.Equal(1, Plan_List(1).D_Beam_Num)
        End Sub
    End Class
End Namespace
