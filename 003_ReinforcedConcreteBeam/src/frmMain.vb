' Main project window for a reinforced concrete beam design program. It loads configuration at
' start-up, opens a project file passed on the command line, and lets the user pick a plan (floor)
' and then add, edit, copy, delete or reorder the beams in it. Project data lives in shared
' module-level state: Plan_List, Plan_Beam_List, Plan_Num and the SYS_Current_* indexes. Each
' handler reads or writes these arrays, then calls Relist_Beam_List so lstBeam matches them again.
' Plan and beam IDs are 1-based, so each list index is shifted by one when it is read or written.
Imports System.IO
Imports Microsoft.Win32
Public Class frmMain
    ''' <summary>
    ''' File extension that Ghiregedit registers, stored without its dot. Ghiregedit adds the dot to
    ''' this field in place, so after the first call it holds ".cbd".
    ''' </summary>
    Public DuoiFile As String = "cbd"
    ''' <summary>
    ''' Gets the folder of the running assembly from its full path and always returns it with a
    ''' trailing backslash, so callers can append a file name directly, as Ghiregedit does with
    ''' "cbd.exe".
    ''' </summary>
    Public Function Return_App_Path() As String
        Dim A_Out As String
        A_Out = System.Reflection.Assembly.GetExecutingAssembly().Location
        A_Out = Path.GetDirectoryName(A_Out)
        ' GetDirectoryName returns a root such as "C:\" with the backslash but other folders
        ' without it, so it is only added when missing.
        If Strings.Right(A_Out, 1) <> "\" Then A_Out = A_Out + "\"
        Return A_Out
    End Function
    ''' <summary>
    ''' Associates the extension with this program under HKEY_CLASSES_ROOT. Three keys are written:
    ''' the extension key whose default value names a file type, that type's open command, and its
    ''' DefaultIcon. Any exception, such as a write being refused without enough rights, is
    ''' swallowed, and no result is returned.
    ''' </summary>
    Public Sub Ghiregedit()
        Try
            Dim MyStartPath As String
            Dim FileDescription As String
            Dim subkey As RegistryKey
            MyStartPath = Return_App_Path() + "cbd.exe"
            ' Example: "cbd" becomes ".cbd", and Substring(1, Length - 1) then yields "cbd" as the
            ' file type name. A value that already starts with a dot is left unchanged.
            If DuoiFile.StartsWith(".") = False Then DuoiFile = "." & DuoiFile
            FileDescription = DuoiFile.Substring(1, DuoiFile.Length - 1)
            subkey = My.Computer.Registry.ClassesRoot.CreateSubKey(DuoiFile)
            ' The empty value name sets the key's default value, which links ".cbd" to the "cbd"
            ' type key written next.
            subkey.SetValue("", FileDescription, RegistryValueKind.String)
            subkey.Close()

            subkey = My.Computer.Registry.ClassesRoot.CreateSubKey(FileDescription & "\shell\open\command")
            ' Builds the command as "<folder>cbd.exe" "%l" with both parts quoted. The quotes keep
            ' paths with spaces intact, and they are why frmMain_Load strips quote characters from
            ' Command().
            subkey.SetValue("", """" & MyStartPath & """" & " " & """%l""" & " ", RegistryValueKind.String)
            subkey.Close()

            subkey = My.Computer.Registry.ClassesRoot.CreateSubKey(FileDescription & "\DefaultIcon")
            ' ",0" selects the first icon resource in the executable.
            subkey.SetValue("", MyStartPath & ",0", RegistryValueKind.String)
            subkey.Close()
        Catch Ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads bar capacity, Lo and parameter settings before anything else. frmMain_Load calls this
    ''' before opening a project, so the settings are ready when it runs.
    ''' </summary>
    Public Sub Form_Default()
        Call Load_Config_Bar_Capacity()
        Call Load_Config_Lo()
        Call Load_Config_Parameter()
        Me.Text = "Concrete Beam Design"
    End Sub

    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize

    End Sub
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Form_Default()
        ' The .cbd file type that Ghiregedit registers passes the project file, in quotes.
        If Command() <> "" Then
            Dim Open_Done As Boolean
            ' Command() holds the raw argument string. Trimming spaces and then quote characters
            ' turns "\"D:\p.cbd\" " into D:\p.cbd. Project_Open_Ex reports success through its
            ' ByRef Open_Done flag.
            Project_Open_Ex(Command().Trim().Trim(""""c), Open_Done)
            ' If reading fails, the user sees "Failed to read file!", and both the plan list and
            ' SYS_File_Name are left as they were.
            If Open_Done = False Then
                MsgBox("Đọc file không thành công!", MsgBoxStyle.Critical, "Thông báo!")
                Exit Sub
            End If
            Relist_Plan_List()
            ' The file name is recorded only after the plans are listed successfully. Later saves
            ' and beam folder paths are built from it.
            SYS_File_Name = Command().Trim().Trim(""""c)
        End If
    End Sub

    Private Sub cboPlan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPlan.SelectedIndexChanged
        ' The combo index is 0-based and plan IDs are 1-based. Changing the plan immediately
        ' reloads that plan's beams.
        SYS_Current_Plan_ID = cboPlan.SelectedIndex + 1
        Call Relist_Beam_List(SYS_Current_Plan_ID)
    End Sub

    Private Sub butAdd_Full_Beam_Click(sender As Object, e As EventArgs) Handles butAdd_Full_Beam.Click
        ' A beam can only be added once a plan exists. With no plans the user is told to save
        ' first, and Project_New runs. If SYS_File_Name is still empty afterwards, no project was
        ' created and the add is abandoned.
        If Plan_Num = 0 Then
            MsgBox("Cần lưu file trước!", vbInformation, "Thông báo!")
            Call Project_New()
            If SYS_File_Name = "" Then
                Return
            End If
        End If
        ' Puts the beam editor in "new beam" mode before the dialog is set up.
        SYS_Beam_Editor_Status = SYS_ID_BEAM_EDITOR_STATUS_01_NEW

        frmBeam_Full.tabMain.SelectedIndex = 0
        ' Writing 3 and then 1 makes sure the text really changes, so a TextChanged event is
        ' raised even when the box already held 1.
        frmBeam_Full.txtSPAN_Quantity.Text = 3
        frmBeam_Full.txtSPAN_Quantity.Text = 1
        General_Info.C_Quantity = 1
        ' A new beam starts at quantity 1, at the level of the current plan, with axis labelling
        ' turned off.
        General_Info.D_EL = Plan_List(SYS_Current_Plan_ID).C_Level
        General_Info.E_Axis_Label.B_Enable = False
        SYS_Tab_Section = SYS_ID_TAB_SECTION_01_GEOMETRY

        SYS_Current_Span = 1
        ' Span 1 is loaded and drawn before ShowDialog, so the editor opens showing the first
        ' span's geometry.
        Return_Span_Info(SYS_Current_Span)
        Call Draw_Model()

        frmBeam_Full.ShowDialog()
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        ' After the modal editor closes, the list is rebuilt and the last entry is selected, which
        ' is where a newly added beam shows up.
        If lstBeam.Items.Count > 0 Then lstBeam.SelectedIndex = lstBeam.Items.Count - 1
    End Sub

    Private Sub lstBeam_DoubleClick(sender As Object, e As EventArgs) Handles lstBeam.DoubleClick
        ' Stores the clicked beam's ID first, then reuses the Modify handler. butMod_Click reads
        ' the same selection again.
        SYS_Current_Beam_ID = lstBeam.SelectedIndex + 1
        Call butMod_Click(sender, e)
    End Sub

    Private Sub lstBeam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstBeam.SelectedIndexChanged
        ' With nothing selected, SelectedIndex is -1, so this gives 0. Handlers that act on a beam
        ' treat any ID below 1 as no selection.
        SYS_Current_Beam_ID = lstBeam.SelectedIndex + 1
    End Sub

    Private Sub butAdd_Section_Beam_Click(sender As Object, e As EventArgs) Handles butAdd_Section_Beam.Click
        If Plan_Num = 0 Then
            MsgBox("Cần lưu file trước!", vbInformation, "Thông báo!")
            Call Project_New()
            If SYS_File_Name = "" Then
                Return
            End If
        End If

        SYS_Beam_Editor_Status = SYS_ID_BEAM_EDITOR_STATUS_01_NEW
        General_Info.C_Quantity = 1
        General_Info.D_EL = Plan_List(SYS_Current_Plan_ID).C_Level
        General_Info.E_Axis_Label.B_Enable = False

        With frmBeam_Section
            ' SYS_Load_File_Status is set to True while the section dialog's fields are filled
            ' from code, and reset to False before it is shown.
            SYS_Load_File_Status = True
            .txtQuantity.Text = 1
            .txtEL.Text = General_Info.D_EL
            .txtAxisLabel.Text = ""
            ' Preselects the configured stirrup diameter in the dialog's combo.
            Call Form_Select_Combo_by_Item(.cboSTI_Fi, SYS_Config_Parameter.A_Stirrup_Fi)
            SYS_Load_File_Status = False
        End With

        Call frmBeam_Section.ShowDialog()
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        If lstBeam.Items.Count > 0 Then lstBeam.SelectedIndex = lstBeam.Items.Count - 1
    End Sub

    Private Sub butAdd_Copy_Click(sender As Object, e As EventArgs) Handles butAdd_Copy.Click
        SYS_Current_Beam_ID = lstBeam.SelectedIndex + 1
        ' Returns when no beam is selected (index -1 gives ID 0).
        If SYS_Current_Beam_ID < 1 Then Return
        If Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID).F_Full_Beam = True Then
            ' The editor matches the beam's kind, full beam or section-only. The True passed here,
            ' versus False in butMod_Click, marks the call as a copy. The last list entry is
            ' selected afterwards.
            Call Beam_Full_Modify(SYS_Current_Plan_ID, SYS_Current_Beam_ID, True)
        Else
            Call Beam_Section_Modify(SYS_Current_Plan_ID, SYS_Current_Beam_ID, True)
        End If
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        If lstBeam.Items.Count > 0 Then lstBeam.SelectedIndex = lstBeam.Items.Count - 1
    End Sub

    Private Sub mnuFILE_New_Click(sender As Object, e As EventArgs)
        Call Project_New()
    End Sub

    Private Sub mnuFILE_Open_Click(sender As Object, e As EventArgs)
        Call Project_Open()
    End Sub

    Private Sub mnuFILE_Save_Click(sender As Object, e As EventArgs)
        ' The form is disabled while saving so it ignores clicks until Project_Save returns.
        Me.Enabled = False
        Call Project_Save()
        Me.Enabled = True
    End Sub

    Private Sub mnuFILE_SaveAs_Click(sender As Object, e As EventArgs)
        Me.Enabled = False
        Call Project_Save_As()
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' End stops the process at once, without raising the form's closing events and without asking
    ''' to save.
    ''' </summary>
    Private Sub mnuExit_Click(sender As Object, e As EventArgs)
        End
    End Sub

    Private Sub butDel_Click(sender As Object, e As EventArgs) Handles butDel.Click
        SYS_Current_Beam_ID = lstBeam.SelectedIndex + 1
        ' SelectedIndex -1 gives ID 0, so the delete is skipped when nothing is selected. Cancel
        ' in the confirmation box also leaves everything unchanged.
        If SYS_Current_Beam_ID < 1 Then Return
        If MsgBox("Xóa dầm: '" & Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID).A_Label.Trim & "' ?", vbOKCancel + vbQuestion, "Xac minh") = vbCancel Then Return
        ' Each beam has its own folder, derived from the project file name, the plan ID and the
        ' beam ID.
        Dim A_Folder As String = Return_Project_Beam_Folder_Name(SYS_File_Name, SYS_Current_Plan_ID, SYS_Current_Beam_ID)
        Try
            ' Directory.Delete without the recursive flag only removes an empty folder. Any
            ' exception is ignored, so the in-memory removal goes ahead either way.
            Directory.Delete(A_Folder)
        Catch ex As Exception
        End Try

        ' Closes the gap by shifting the later beams down one slot. Example with 4 beams, deleting
        ' beam 2: slot 3 is copied to 2 and slot 4 to 3. The count then drops to 3, and slot 4 is
        ' left holding a copy that falls outside the count.
        For A_Thu_Tu = SYS_Current_Beam_ID To Plan_List(SYS_Current_Plan_ID).D_Beam_Num - 1
            Plan_Beam_List(SYS_Current_Plan_ID, A_Thu_Tu) = Plan_Beam_List(SYS_Current_Plan_ID, A_Thu_Tu + 1)
        Next
        Plan_List(SYS_Current_Plan_ID).D_Beam_Num -= 1
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        ' A delete is saved to disk at once, with no separate save step.
        Call Project_Save()
    End Sub

    Private Sub butMod_Click(sender As Object, e As EventArgs) Handles butMod.Click
        ' Same editor routing as the copy handler, but with False. Afterwards the same beam is
        ' reselected by its ID.
        SYS_Current_Beam_ID = lstBeam.SelectedIndex + 1
        If SYS_Current_Beam_ID < 1 Then Return

        If Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID).F_Full_Beam = True Then
            Call Beam_Full_Modify(SYS_Current_Plan_ID, SYS_Current_Beam_ID, False)
        Else
            Call Beam_Section_Modify(SYS_Current_Plan_ID, SYS_Current_Beam_ID, False)
        End If
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        Try
            ' Setting SelectedIndex past the end of the list throws ArgumentOutOfRangeException.
            ' That can happen if the list got shorter, so the exception is caught and the
            ' selection is simply left as it is.
            lstBeam.SelectedIndex = SYS_Current_Beam_ID - 1
        Catch ex As Exception
        End Try

    End Sub

    Private Sub butMoveUp_Click(sender As Object, e As EventArgs) Handles butMoveUp.Click
        ' Needs both a current plan and a current beam. Beam 1 cannot move up.
        If SYS_Current_Plan_ID <= 0 Or SYS_Current_Beam_ID <= 0 Then Return
        If SYS_Current_Beam_ID = 1 Then Return
        ' Passes this beam and the one above it to Trao_Doi_Gia_Tri. The current ID then moves up
        ' by one, and the list is reselected at the new position so the highlight follows the
        ' beam.
        Call Trao_Doi_Gia_Tri(Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID), Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID - 1))
        SYS_Current_Beam_ID -= 1
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        lstBeam.SelectedIndex = SYS_Current_Beam_ID - 1
    End Sub

    Private Sub butMoveDown_Click(sender As Object, e As EventArgs) Handles butMoveDown.Click
        If SYS_Current_Plan_ID <= 0 Or SYS_Current_Beam_ID <= 0 Then Return
        ' The last beam, whose ID equals the plan's beam count, cannot move down.
        If SYS_Current_Beam_ID = Plan_List(SYS_Current_Plan_ID).D_Beam_Num Then Return
        Call Trao_Doi_Gia_Tri(Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID), Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID + 1))
        SYS_Current_Beam_ID += 1
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        lstBeam.SelectedIndex = SYS_Current_Beam_ID - 1
    End Sub

    Private Sub butCopy_from_Plan_Click(sender As Object, e As EventArgs) Handles butCopy_from_Plan.Click
        'Xác định xem có nhiều hơn 1 tầng chưa. Nếu chưa thì nhắc nhở và thoát
        If Plan_Num = 0 Or Plan_Num = 1 Then
            MsgBox("Chức năng chỉ thực hiện được khi có các tầng khác!", vbInformation, "Thông báo!")
            Return
        End If
        ' Status 1 tells frmCopyBeamFromPlan to copy from this project's own plans. Status 2 is
        ' used for import from another file.
        SYS_Beam_Copy_Status = 1 'Copy từ mặt bằng chung
        With frmCopyBeamFromPlan
            .lstPlan.Items.Clear()
            ' Lists every plan except the current one. Because at least two plans exist, the list
            ' has at least one entry and index 0 can be selected.
            For A_Thu_Tu_Tang = 1 To Plan_Num
                If A_Thu_Tu_Tang <> SYS_Current_Plan_ID Then
                    .lstPlan.Items.Add(Plan_List(A_Thu_Tu_Tang).A_Label.Trim)
                End If
            Next
            .lstPlan.SelectedIndex = 0
            .ShowDialog()
        End With
    End Sub

    Private Sub butCopy_from_File_Click(sender As Object, e As EventArgs) Handles butCopy_from_File.Click
        'Chọn file cần copy (*.cbd)
        With New OpenFileDialog
            .Title = "Select file to import:"
            .Filter = "CBD file (*.cbd)|*.cbd"
            ' Any result other than Cancel is taken as a chosen file. Its path is kept in
            ' SYS_File_Import.
            If .ShowDialog() <> DialogResult.Cancel Then
                SYS_File_Import = .FileName
            Else
                Return
            End If
        End With
        ' Plan records come from the selected file itself. Beam records come from cbd.cbd inside
        ' that project's data folder.
        Dim A_File_Import As String = Return_Project_Data_Folder_Name(SYS_File_Import) & "\cbd.cbd"
        Import_Plan_Num = 0
        Dim A_File As String, FF As Integer
        A_File = SYS_File_Import : FF = FreeFile()
        Try
            ' Random mode reads fixed-length records. The record length comes from Len of element
            ' 0, so element 0 must already exist before the loop grows the array.
            FileOpen(FF, A_File, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Import_Plan_List(0)))
            Do While Not EOF(FF)
                Import_Plan_Num += 1
                ' The array grows by one slot per record and keeps earlier entries. Plans fill
                ' indexes 1..Import_Plan_Num, matching the 1-based plan IDs.
                ReDim Preserve Import_Plan_List(Import_Plan_Num)
                ' Record number -1 means "the next record", so the records are read in order until
                ' EOF.
                FileGet(FF, Import_Plan_List(Import_Plan_Num), -1)
            Loop
            FileClose(FF)
        Catch ex As Exception
            FileClose(FF)
            MsgBox("Có lỗi trong quá trình mở file!", vbCritical, "Thông báo!")
            Return
        End Try
        ' Each imported plan gets room for beam indexes 0..200. This resets any earlier import.
        ReDim Import_Plan_Beam_List(Import_Plan_Num, 200)
        A_File = A_File_Import : FF = FreeFile()
        Try
            ' The beam file is one sequence of records, with plans laid out one after another.
            ' Each plan takes as many consecutive records as its D_Beam_Num. Example: with counts
            ' 2 and 3, records 1–2 go to plan 1 and records 3–5 to plan 2.
            FileOpen(FF, A_File, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Import_Plan_Beam_List(0, 0)))
            For Chi_so_Tang = 1 To Import_Plan_Num
                Dim A_Beam_Num As Integer = Import_Plan_List(Chi_so_Tang).D_Beam_Num
                For Chi_so_Beam = 1 To A_Beam_Num
                    FileGet(FF, Import_Plan_Beam_List(Chi_so_Tang, Chi_so_Beam), -1)
                Next
            Next
            FileClose(FF)
        Catch ex As Exception
            FileClose(FF)
            MsgBox("Có lỗi trong quá trình mở file!", vbCritical, "Thông báo!")
            Return
        End Try
        ' Only after both files are read without error does the dialog open in "copy from another
        ' file" mode, listing every imported plan.
        SYS_Beam_Copy_Status = 2 'Copy từ File khác
        With frmCopyBeamFromPlan
            .lstPlan.Items.Clear()
            For A_Thu_Tu_Tang = 1 To Import_Plan_Num
                .lstPlan.Items.Add(Import_Plan_List(A_Thu_Tu_Tang).A_Label.Trim)
            Next
            .lstPlan.SelectedIndex = 0
            .ShowDialog()
        End With

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' SYS_Load_File_Status is set to True while the seven bar capacity rows are filled, and
        ' reset to False before the dialog opens. The section dialog setup uses the same pattern.
        SYS_Load_File_Status = True
        With frmBarCapacity
            .ComboBox1.Items.Clear()
            .ComboBox2.Items.Clear()
            .ComboBox3.Items.Clear()
            .ComboBox4.Items.Clear()
            .ComboBox5.Items.Clear()
            .ComboBox6.Items.Clear()
            .ComboBox7.Items.Clear()
            ' Each of the seven combos is filled with the same nine names, for capacity case IDs 1
            ' to 9.
            For A_Thu_Tu = 1 To 9
                .ComboBox1.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
                .ComboBox2.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
                .ComboBox3.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
                .ComboBox4.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
                .ComboBox5.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
                .ComboBox6.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
                .ComboBox7.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
            Next

            ' Row n shows Config_Bar_Capacity_List(n).A_B in its text box and selects the name for
            ' that entry's capacity case in its combo. Rows 1 to 7 are mapped one to one.
            .TextBox1.Text = Config_Bar_Capacity_List(1).A_B
            Call Form_Select_Combo_by_Item(.ComboBox1, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(1).B_Bar_Capacity_Case))

            .TextBox2.Text = Config_Bar_Capacity_List(2).A_B
            Call Form_Select_Combo_by_Item(.ComboBox2, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(2).B_Bar_Capacity_Case))

            .TextBox3.Text = Config_Bar_Capacity_List(3).A_B
            Call Form_Select_Combo_by_Item(.ComboBox3, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(3).B_Bar_Capacity_Case))

            .TextBox4.Text = Config_Bar_Capacity_List(4).A_B
            Call Form_Select_Combo_by_Item(.ComboBox4, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(4).B_Bar_Capacity_Case))

            .TextBox5.Text = Config_Bar_Capacity_List(5).A_B
            Call Form_Select_Combo_by_Item(.ComboBox5, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(5).B_Bar_Capacity_Case))

            .TextBox6.Text = Config_Bar_Capacity_List(6).A_B
            Call Form_Select_Combo_by_Item(.ComboBox6, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(6).B_Bar_Capacity_Case))

            .TextBox7.Text = Config_Bar_Capacity_List(7).A_B
            Call Form_Select_Combo_by_Item(.ComboBox7, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(7).B_Bar_Capacity_Case))

            SYS_Load_File_Status = False
            .ShowDialog()

        End With
    End Sub

    ''' <summary>
    ''' Relist_Plan_Data runs before the modal plan window opens, so that window shows the current
    ''' plans.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Call Relist_Plan_Data()
        frmMain_Plan.ShowDialog()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Call Project_New()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Call Project_Open()
    End Sub

    ''' <summary>
    ''' Same as the Save menu handler: the form is disabled during Project_Save and enabled again
    ''' afterwards.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Me.Enabled = False
        Call Project_Save()
        Me.Enabled = True
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Me.Enabled = False
        Call Project_Save_As()
        Me.Enabled = True
    End Sub

    Private Sub btnXemLich_Click(sender As Object, e As EventArgs) Handles btnXemLich.Click
        Call Relist_Plan_Data()
        frmMain_Plan.ShowDialog()
    End Sub

    ''' <summary>
    ''' Follows the same steps as Button2_Click, filling the bar capacity dialog from
    ''' Config_Bar_Capacity_List.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        SYS_Load_File_Status = True
        With frmBarCapacity
            .ComboBox1.Items.Clear()
            .ComboBox2.Items.Clear()
            .ComboBox3.Items.Clear()
            .ComboBox4.Items.Clear()
            .ComboBox5.Items.Clear()
            .ComboBox6.Items.Clear()
            .ComboBox7.Items.Clear()
            For A_Thu_Tu = 1 To 9
                .ComboBox1.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
                .ComboBox2.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
                .ComboBox3.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
                .ComboBox4.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
                .ComboBox5.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
                .ComboBox6.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
                .ComboBox7.Items.Add(Return_CONFIG_Bar_Capacity_Name_by_ID(A_Thu_Tu))
            Next

            .TextBox1.Text = Config_Bar_Capacity_List(1).A_B
            Call Form_Select_Combo_by_Item(.ComboBox1, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(1).B_Bar_Capacity_Case))

            .TextBox2.Text = Config_Bar_Capacity_List(2).A_B
            Call Form_Select_Combo_by_Item(.ComboBox2, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(2).B_Bar_Capacity_Case))

            .TextBox3.Text = Config_Bar_Capacity_List(3).A_B
            Call Form_Select_Combo_by_Item(.ComboBox3, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(3).B_Bar_Capacity_Case))

            .TextBox4.Text = Config_Bar_Capacity_List(4).A_B
            Call Form_Select_Combo_by_Item(.ComboBox4, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(4).B_Bar_Capacity_Case))

            .TextBox5.Text = Config_Bar_Capacity_List(5).A_B
            Call Form_Select_Combo_by_Item(.ComboBox5, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(5).B_Bar_Capacity_Case))

            .TextBox6.Text = Config_Bar_Capacity_List(6).A_B
            Call Form_Select_Combo_by_Item(.ComboBox6, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(6).B_Bar_Capacity_Case))

            .TextBox7.Text = Config_Bar_Capacity_List(7).A_B
            Call Form_Select_Combo_by_Item(.ComboBox7, Return_CONFIG_Bar_Capacity_Name_by_ID(Config_Bar_Capacity_List(7).B_Bar_Capacity_Case))

            SYS_Load_File_Status = False
            .ShowDialog()
        End With
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Call Project_New()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Project_Open()
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Me.Enabled = False
        Call Project_Save()
        Me.Enabled = True
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Me.Enabled = False
        Call Project_Save_As()
        Me.Enabled = True
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' Follows the same steps as butAdd_Full_Beam_Click, with a different prompt text when no
        ' plan exists yet.
        If Plan_Num = 0 Then
            MsgBox("Yêu cầu lưu file trước khi thực hiện thêm dầm.", vbInformation, "Thông báo!")
            Call Project_New()
            If SYS_File_Name = "" Then
                Return
            End If
        End If
        SYS_Beam_Editor_Status = SYS_ID_BEAM_EDITOR_STATUS_01_NEW

        frmBeam_Full.tabMain.SelectedIndex = 0
        frmBeam_Full.txtSPAN_Quantity.Text = 3
        frmBeam_Full.txtSPAN_Quantity.Text = 1
        General_Info.C_Quantity = 1
        General_Info.D_EL = Plan_List(SYS_Current_Plan_ID).C_Level
        General_Info.E_Axis_Label.B_Enable = False
        SYS_Tab_Section = SYS_ID_TAB_SECTION_01_GEOMETRY

        SYS_Current_Span = 1
        Return_Span_Info(SYS_Current_Span)
        Call Draw_Model()

        Call frmBeam_Full.ShowDialog()
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        If lstBeam.Items.Count > 0 Then lstBeam.SelectedIndex = lstBeam.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Follows the same steps as butAdd_Section_Beam_Click, for a section-only beam.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        If Plan_Num = 0 Then
            MsgBox("Cần lưu file trước!", vbInformation, "Thông báo!")
            Call Project_New()
            If SYS_File_Name = "" Then
                Return
            End If
        End If
        SYS_Beam_Editor_Status = SYS_ID_BEAM_EDITOR_STATUS_01_NEW
        General_Info.C_Quantity = 1
        General_Info.D_EL = Plan_List(SYS_Current_Plan_ID).C_Level
        General_Info.E_Axis_Label.B_Enable = False

        With frmBeam_Section
            SYS_Load_File_Status = True
            .txtQuantity.Text = 1
            .txtEL.Text = General_Info.D_EL
            .txtAxisLabel.Text = ""
            Call Form_Select_Combo_by_Item(.cboSTI_Fi, SYS_Config_Parameter.A_Stirrup_Fi)
            SYS_Load_File_Status = False
        End With

        Call frmBeam_Section.ShowDialog()
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        If lstBeam.Items.Count > 0 Then lstBeam.SelectedIndex = lstBeam.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Follows the same steps as butMod_Click: it opens the matching editor in non-copy mode and
    ''' reselects the beam.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        SYS_Current_Beam_ID = lstBeam.SelectedIndex + 1
        If SYS_Current_Beam_ID < 1 Then Return

        If Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID).F_Full_Beam = True Then
            Call Beam_Full_Modify(SYS_Current_Plan_ID, SYS_Current_Beam_ID, False)
        Else
            Call Beam_Section_Modify(SYS_Current_Plan_ID, SYS_Current_Beam_ID, False)
        End If
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        Try
            lstBeam.SelectedIndex = SYS_Current_Beam_ID - 1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as butDel_Click: it confirms, removes the folder, shifts the later
    ''' beams down, lowers the count and saves.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        SYS_Current_Beam_ID = lstBeam.SelectedIndex + 1
        If SYS_Current_Beam_ID < 1 Then Return
        If MsgBox("Bạn có chắc muốn xóa Dầm: " & Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID).A_Label.Trim & " ?", vbOKCancel + vbQuestion, "Xac minh") = vbCancel Then Return
        Dim A_Folder As String = Return_Project_Beam_Folder_Name(SYS_File_Name, SYS_Current_Plan_ID, SYS_Current_Beam_ID)
        Try
            Directory.Delete(A_Folder)
        Catch ex As Exception
        End Try

        For A_Thu_Tu = SYS_Current_Beam_ID To Plan_List(SYS_Current_Plan_ID).D_Beam_Num - 1
            Plan_Beam_List(SYS_Current_Plan_ID, A_Thu_Tu) = Plan_Beam_List(SYS_Current_Plan_ID, A_Thu_Tu + 1)
        Next
        Plan_List(SYS_Current_Plan_ID).D_Beam_Num -= 1
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        Call Project_Save()
    End Sub


    ''' <summary>
    ''' Drag state for moving the window by a panel. It holds the cursor position and form location
    ''' captured at mouse-down, plus whether a drag is in progress.
    ''' </summary>
    Private drag As Boolean = False
    Private dragCursor As Point
    Private dragForm As Point
    ''' <summary>
    ''' A single field shared by all four hover pictures. This works because the pointer enters and
    ''' leaves one box at a time, and each MouseLeave restores the size saved by the MouseEnter just
    ''' before it.
    ''' </summary>
    Private initialSize As System.Drawing.Size

    ''' <summary>
    ''' Releasing the button ends the drag, so later mouse moves leave the window where it is.
    ''' </summary>
    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs)
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs)
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height
        If drag Then
            ' New position = form location at mouse-down + how far the cursor has moved since.
            ' Example: cursor (100,100) then (130,90), with the form at (200,50), gives (230,40).
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newPosition As Point = Point.Add(dragForm, New Size(dif))

            ' Keeps the window inside the virtual screen, whose size spans all monitors, measuring
            ' both edges from 0. Example: width 1920, form width 800, target X 1300 gives 1120.
            If newPosition.X < 0 Then
                newPosition.X = 0
            End If

            If newPosition.Y < 0 Then
                newPosition.Y = 0
            End If

            If newPosition.X + Me.Width > screenWidth Then
                newPosition.X = screenWidth - Me.Width
            End If

            If newPosition.Y + Me.Height > screenHeight Then
                newPosition.Y = screenHeight - Me.Height
            End If

            Me.Location = newPosition
        End If
    End Sub

    ''' <summary>
    ''' Captures the starting cursor and form positions. Every later move is measured against these
    ''' two points rather than step by step.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)

        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location

    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub


    Private Sub btnDong_Click(sender As Object, e As EventArgs)
        ' OK saves and then closes. Cancel closes without saving. The form is disabled while the
        ' save runs.
        If MsgBox("Chọn 'OK' để lưu file " & vbLf & "Chọn 'Cancel' nếu không muốn lưu.", vbOKCancel + vbQuestion, "Thông báo!") = vbOK Then
            Me.Enabled = False
            Call Project_Save()
            Me.Enabled = True
            Me.Close()
            Return
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same as butAdd_Copy_Click: it copies the selected beam with the editor matching its kind,
    ''' then selects the last list entry.
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        SYS_Current_Beam_ID = lstBeam.SelectedIndex + 1
        If SYS_Current_Beam_ID < 1 Then Return
        If Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID).F_Full_Beam = True Then
            Call Beam_Full_Modify(SYS_Current_Plan_ID, SYS_Current_Beam_ID, True)
        Else
            Call Beam_Section_Modify(SYS_Current_Plan_ID, SYS_Current_Beam_ID, True)
        End If
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        If lstBeam.Items.Count > 0 Then lstBeam.SelectedIndex = lstBeam.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Same copy flow as Button17_Click and butAdd_Copy_Click.
    ''' </summary>
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        SYS_Current_Beam_ID = lstBeam.SelectedIndex + 1
        If SYS_Current_Beam_ID < 1 Then Return
        If Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID).F_Full_Beam = True Then
            Call Beam_Full_Modify(SYS_Current_Plan_ID, SYS_Current_Beam_ID, True)
        Else
            Call Beam_Section_Modify(SYS_Current_Plan_ID, SYS_Current_Beam_ID, True)
        End If
        Call Relist_Beam_List(SYS_Current_Plan_ID)
        If lstBeam.Items.Count > 0 Then lstBeam.SelectedIndex = lstBeam.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Same as butCopy_from_Plan_Click: it is refused unless at least two plans exist, then opens
    ''' the copy dialog listing the other plans.
    ''' </summary>
    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
        'Xác định xem có nhiều hơn 1 tầng chưa. Nếu chưa thì nhắc nhở và thoát
        If Plan_Num = 0 Or Plan_Num = 1 Then
            MsgBox("Chức năng chỉ thực hiện được khi có các tầng khác!", vbInformation, "Thông báo!")
            Return
        End If
        SYS_Beam_Copy_Status = 1 'Copy từ mặt bằng chung
        With frmCopyBeamFromPlan
            .lstPlan.Items.Clear()
            For A_Thu_Tu_Tang = 1 To Plan_Num
                If A_Thu_Tu_Tang <> SYS_Current_Plan_ID Then
                    .lstPlan.Items.Add(Plan_List(A_Thu_Tu_Tang).A_Label.Trim)
                End If
            Next
            .lstPlan.SelectedIndex = 0
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' This handler and the four picture click handlers each pass a fixed web address to
    ''' Process.Start, which opens it with the system's default handler.
    ''' </summary>
    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://youtu.be/BeamRebarGd")
    End Sub

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        System.Diagnostics.Process.Start("http://www.beamdesign.example/")
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start("https://www.facebook.com/beamdesigntool")
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start("https://zalo.me/0900000000")
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start("https://www.youtube.com/@BeamDesignTool/featured")
    End Sub

    ''' <summary>
    ''' Example of the 10% growth: 45×45 gives 4.5, which CInt rounds to even, 4, so the box becomes
    ''' 49×49. A 40×40 box grows to 44×44.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        ' Lưu kích thước ban đầu của PictureBox
        initialSize = pic_vallaVan.Size

        ' Tăng kích thước lên 10% (tương đương với 1.1 lần kích thước ban đầu)
        pic_vallaVan.Size += New System.Drawing.Size(CInt(pic_vallaVan.Width * 0.1), CInt(pic_vallaVan.Height * 0.1))
    End Sub

    ''' <summary>
    ''' Restores the size saved by the matching MouseEnter, which undoes the enlargement exactly
    ''' whatever the rounding was.
    ''' </summary>
    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        ' Đặt lại kích thước ban đầu của PictureBox
        pic_vallaVan.Size = initialSize
    End Sub


    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        ' Lưu kích thước ban đầu của PictureBox
        initialSize = pic_zalo.Size

        ' Tăng kích thước lên 10% (tương đương với 1.1 lần kích thước ban đầu)
        pic_zalo.Size += New System.Drawing.Size(CInt(pic_zalo.Width * 0.1), CInt(pic_zalo.Height * 0.1))
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        ' Đặt lại kích thước ban đầu của PictureBox
        pic_zalo.Size = initialSize
    End Sub


    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        ' Lưu kích thước ban đầu của PictureBox
        initialSize = pic_youtube.Size

        ' Tăng kích thước lên 10% (tương đương với 1.1 lần kích thước ban đầu)
        pic_youtube.Size += New System.Drawing.Size(CInt(pic_youtube.Width * 0.1), CInt(pic_youtube.Height * 0.1))
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        ' Đặt lại kích thước ban đầu của PictureBox
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        ' Lưu kích thước ban đầu của PictureBox
        initialSize = Pic_facebook.Size

        ' Tăng kích thước lên 10% (tương đương với 1.1 lần kích thước ban đầu)
        Pic_facebook.Size += New System.Drawing.Size(CInt(Pic_facebook.Width * 0.1), CInt(Pic_facebook.Height * 0.1))
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        ' Đặt lại kích thước ban đầu của PictureBox
        Pic_facebook.Size = initialSize
    End Sub

End Class
