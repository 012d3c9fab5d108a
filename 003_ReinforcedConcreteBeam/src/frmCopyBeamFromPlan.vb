' Lets the user pick beams from one plan, either of the current project or of an imported project,
' and copies them into the current plan. SYS_Beam_Copy_Status chooses the source: 1 uses Plan_List
' and Plan_Beam_List, found by plan name, and 2 uses Import_Plan_List and Import_Plan_Beam_List,
' found by list position. Choosing a plan fills the beam list. Confirming copies each selected
' beam's files into a folder under a fresh code, appends the beam record to the current plan,
' saves the project and refreshes the main form's beam list.
Imports System.IO

Public Class frmCopyBeamFromPlan
    '================================================chon 1 mat bang
    Private Sub lstPlan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPlan.SelectedIndexChanged
        ' Status 1 finds the plan by its name. Status 2 turns the zero-based list position into
        ' the one-based array index, so the third entry (index 2) reads import plan 3.
        Select Case SYS_Beam_Copy_Status
            Case 1
                Dim k As Integer = Return_Plan_ID_from_Name(lstPlan.SelectedItem)

                lstBeam.Items.Clear()

                ' Beams are stored from index 1 to D_Beam_Num and added in that order, so row j-1
                ' of lstBeam is beam j. The copy handlers depend on that mapping.
                For j As Integer = 1 To Plan_List(k).D_Beam_Num
                    lstBeam.Items.Add(Plan_Beam_List(k, j).A_Label.Trim)
                Next

            Case 2
                Dim k As Integer = lstPlan.SelectedIndex + 1

                lstBeam.Items.Clear()

                For j As Integer = 1 To Import_Plan_List(k).D_Beam_Num
                    lstBeam.Items.Add(Import_Plan_Beam_List(k, j).A_Label.Trim)
                Next
        End Select


    End Sub
    '================================================huy bo
    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        ' Closes the form without copying anything.
        Close()
    End Sub
    '================================================chap nhan
    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        ' Stops here when no beam is selected, so no folder is made and nothing is saved.
        If lstBeam.SelectedItems.Count = 0 Then
            MsgBox("Chưa chọn dầm để copy!", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If

        ' The name lookup runs in both modes, but for status 2 its result is replaced by the list
        ' position.
        Dim a As Integer = Return_Plan_ID_from_Name(lstPlan.SelectedItem)

        If SYS_Beam_Copy_Status = 2 Then a = lstPlan.SelectedIndex + 1

        For i As Integer = 1 To lstBeam.SelectedItems.Count
            ' Turns the zero-based selected row into a one-based beam index. For example,
            ' selecting rows 0 and 4 copies beams 1 and 5.
            Dim k As Integer = lstBeam.SelectedIndices(i - 1) + 1

            '===COPY FOLDER KET QUA: NAME, REBAR, FORCES, CONCRETE, STIRRUP
            Dim OutSourcePlanFolder As String = Return_Project_Plan_Folder_Name(SYS_File_Name, SYS_Current_Plan_ID)
            ' A code is requested on each pass and used both as the target folder name and as the
            ' new record's B_CODE, which links the record to its copied files.
            Dim OutSourceBeamCode As String = Return_Beam_New_Code(SYS_Current_Plan_ID)
            Dim InSourceBeamFolder As String = Return_Project_Beam_Folder_Name(SYS_File_Name, a, k)
            If SYS_Beam_Copy_Status = 2 Then InSourceBeamFolder = Return_Project_Beam_Folder_Name_by_Import(SYS_File_Import, a, k)
            Dim TargetFolder As String = OutSourcePlanFolder & "\" & OutSourceBeamCode
            ' CreateDirectory also creates any missing parent folders and does nothing if the
            ' folder already exists.
            Directory.CreateDirectory(TargetFolder)

            Dim files() As String = Directory.GetFiles(InSourceBeamFolder)
            For j As Integer = 1 To files.Length
                Dim fItem As String = files(j - 1)
                Dim tglItem As String = TargetFolder & "\" & IO.Path.GetFileName(fItem)
                ' Copies only the files at the top level of the source folder. File.Copy without
                ' the overwrite flag throws if a file with that name is already in the target
                ' folder.
                System.IO.File.Copy(fItem, tglItem)
            Next

            Select Case SYS_Beam_Copy_Status
                Case 1
                    ' The name is checked before the record is appended, so the copy is not
                    ' matched against itself.
                    Dim NameExists As Boolean = Return_Beam_ID_from_Name(SYS_Current_Plan_ID, Plan_Beam_List(a, k).A_Label) > 0
                    ' Raises the count first, and the new count becomes the slot index: a plan
                    ' with 4 beams stores the copy at index 5.
                    Plan_List(SYS_Current_Plan_ID).D_Beam_Num += 1
                    Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num) = Plan_Beam_List(a, k)

                    ' These edits come after the whole record is assigned, because that assignment
                    ' would replace the code and elevation.
                    Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).B_CODE = OutSourceBeamCode
                    ' When checked, the copy takes the elevation of the current plan's level
                    ' instead of keeping its source value.
                    If chkUpdateEL.Checked = True Then Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).D_EL = Plan_List(SYS_Current_Plan_ID).C_Level

                    ' A duplicate label gets the source plan's label as a suffix, so "B1" copied
                    ' from plan "L2" becomes "B1 (L2)".
                    If NameExists Then
                        Dim str As String = " (" & Plan_List(a).A_Label.Trim & ")"
                        Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).A_Label = Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).A_Label.Trim & str
                    End If

                Case 2
                    Dim NameExists As Boolean = Return_Beam_ID_from_Name(SYS_Current_Plan_ID, Import_Plan_Beam_List(a, k).A_Label) > 0
                    Plan_List(SYS_Current_Plan_ID).D_Beam_Num += 1
                    Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num) = Import_Plan_Beam_List(a, k)

                    If chkUpdateEL.Checked = True Then Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).D_EL = Plan_List(SYS_Current_Plan_ID).C_Level
                    Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).B_CODE = OutSourceBeamCode

                    If NameExists Then
                        ' For imports, the suffix is the import file name without its extension.
                        Dim str As String = " (" & IO.Path.GetFileNameWithoutExtension(SYS_File_Import) & ")"
                        Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).A_Label = Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).A_Label.Trim & str
                    End If
            End Select


        Next

        ' Saves once, after all selected beams are appended. The main list is then rebuilt, and
        ' its last item is selected.
        Project_Save()
        Relist_Beam_List(SYS_Current_Plan_ID)
        frmMain.lstBeam.SelectedIndex = frmMain.lstBeam.Items.Count - 1

        Close()
    End Sub

    ''' <summary>
    ''' Repeats butOK_Click step for step, so any change to one handler needs the same change in the
    ''' other.
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        If lstBeam.SelectedItems.Count = 0 Then
            MsgBox("Chưa chọn dầm để copy!", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If

        Dim a As Integer = Return_Plan_ID_from_Name(lstPlan.SelectedItem)

        If SYS_Beam_Copy_Status = 2 Then a = lstPlan.SelectedIndex + 1

        For i As Integer = 1 To lstBeam.SelectedItems.Count
            Dim k As Integer = lstBeam.SelectedIndices(i - 1) + 1

            '===COPY FOLDER KET QUA: NAME, REBAR, FORCES, CONCRETE, STIRRUP
            Dim OutSourcePlanFolder As String = Return_Project_Plan_Folder_Name(SYS_File_Name, SYS_Current_Plan_ID)
            Dim OutSourceBeamCode As String = Return_Beam_New_Code(SYS_Current_Plan_ID)
            Dim InSourceBeamFolder As String = Return_Project_Beam_Folder_Name(SYS_File_Name, a, k)
            If SYS_Beam_Copy_Status = 2 Then InSourceBeamFolder = Return_Project_Beam_Folder_Name_by_Import(SYS_File_Import, a, k)
            Dim TargetFolder As String = OutSourcePlanFolder & "\" & OutSourceBeamCode
            Directory.CreateDirectory(TargetFolder)

            Dim files() As String = Directory.GetFiles(InSourceBeamFolder)
            For j As Integer = 1 To files.Length
                Dim fItem As String = files(j - 1)
                Dim tglItem As String = TargetFolder & "\" & IO.Path.GetFileName(fItem)
                System.IO.File.Copy(fItem, tglItem)
            Next

            Select Case SYS_Beam_Copy_Status
                Case 1
                    Dim NameExists As Boolean = Return_Beam_ID_from_Name(SYS_Current_Plan_ID, Plan_Beam_List(a, k).A_Label) > 0
                    Plan_List(SYS_Current_Plan_ID).D_Beam_Num += 1
                    Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num) = Plan_Beam_List(a, k)

                    Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).B_CODE = OutSourceBeamCode
                    If chkUpdateEL.Checked = True Then Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).D_EL = Plan_List(SYS_Current_Plan_ID).C_Level

                    If NameExists Then
                        Dim str As String = " (" & Plan_List(a).A_Label.Trim & ")"
                        Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).A_Label = Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).A_Label.Trim & str
                    End If

                Case 2
                    Dim NameExists As Boolean = Return_Beam_ID_from_Name(SYS_Current_Plan_ID, Import_Plan_Beam_List(a, k).A_Label) > 0
                    Plan_List(SYS_Current_Plan_ID).D_Beam_Num += 1
                    Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num) = Import_Plan_Beam_List(a, k)

                    If chkUpdateEL.Checked = True Then Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).D_EL = Plan_List(SYS_Current_Plan_ID).C_Level
                    Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).B_CODE = OutSourceBeamCode

                    If NameExists Then
                        Dim str As String = " (" & IO.Path.GetFileNameWithoutExtension(SYS_File_Import) & ")"
                        Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).A_Label = Plan_Beam_List(SYS_Current_Plan_ID, Plan_List(SYS_Current_Plan_ID).D_Beam_Num).A_Label.Trim & str
                    End If
            End Select


        Next

        Project_Save()
        Relist_Beam_List(SYS_Current_Plan_ID)
        frmMain.lstBeam.SelectedIndex = frmMain.lstBeam.Items.Count - 1

        Close()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        ' Closes the form without copying, the same as butCancel.
        Close()
    End Sub
End Class
