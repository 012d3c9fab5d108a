' Creates, clears and saves a column-design project held in shared story, story-group and column
' arrays. Project_New asks the user to confirm, resets state through Project_Clear, fills the
' new-project dialog and, on OK, stores its inputs and draws the model. Saving starts at
' Project_Save, which passes to Project_Save_As when no path is set, and both end in
' Project_Save_Ex. That routine writes the story records into the chosen file and the other tables
' as fixed-length random-access files in a folder named after it.
Namespace Ve_Cot
Module molFile

    ''' <summary>
    ''' Module-level shortcuts to the forms owned by FRMS.frmMain, so the routines below can reach
    ''' them without qualifying each access.
    ''' </summary>
    Public frmMain As frmMain = FRMS.frmMain
    Public frmColumn_Add As frmColumn_Add = FRMS.frmMain.frmColumn_Add
    Public frmColumn_Detail As frmColumn_Detail = FRMS.frmMain.frmColumn_Detail
    Public frmProject_New As frmProject_New = FRMS.frmMain.frmProject_New
    Public frmStory_Group As frmStory_Group = FRMS.frmMain.frmStory_Group
    Public frmStory_Mod As frmStory_Mod = FRMS.frmMain.frmStory_Mod

    ''' <summary>
    ''' Puts the project back to an empty state: it clears the path and counts and resizes every
    ''' table to its slot 0 only. The stirrup tables keep a third dimension of 100.
    ''' </summary>
    Sub Project_Clear()
        frmMain.Text = "Concrete Column Design"
        SYS_FILE_PROJECT = ""
        Data_Story_Num = 0
        Data_Story_Group_Num = 0
        Data_Column_Num = 0
        ReDim Data_Story_List(0)
        ReDim Data_Story_Group_List(0)
        ReDim Data_Column_List(0)
        ReDim Data_Column_Properties_List(0, 0)
        ReDim Data_Column_Stirrup_X_List(0, 0, 100)
        ReDim Data_Column_Stirrup_Y_List(0, 0, 100)
        Call Relist_Column_List()
    End Sub

    ''' <summary>
    ''' The confirmation is shown only when stories already exist, so a blank session starts a new
    ''' project without a prompt.
    ''' </summary>
    Sub Project_New()
        If (Data_Story_Num > 0) AndAlso (Not Data_Story_List Is Nothing) AndAlso (Data_Story_List.Length > 0) Then
            If MsgBox("Bạn muốn tạo dự án mới hay không?", vbOKCancel + vbQuestion, "Tạo dự án mới | vallaVan") = vbCancel Then Exit Sub
        End If
        Call Project_Clear()
        ' The flag is True only while the dialog's fields are filled in code, and it is reset
        ' before the user sees the dialog.
        SYS_Load_File_Status = True
        With frmProject_New
            .radStory_Uniform.Checked = True
            ' The story count, story height and beam height are read back under the same key and
            ' control names that the OK branch below writes.
            .txtStory_num.Text = Regs.Get("ObveRia\NT\TKC", .txtStory_num.Name, 5, Nothing)
            .txtStory_Height.Text = Regs.Get("ObveRia\NT\TKC", .txtStory_Height.Name, 3900, Nothing)
            .txtBeam_Height.Text = Regs.Get("ObveRia\NT\TKC", .txtBeam_Height.Name, 400, Nothing)
            .Story_Data_Uniform()
        End With
        SYS_Load_File_Status = False
        If frmProject_New.ShowDialog = Windows.Forms.DialogResult.OK Then
            Regs.Set("ObveRia\NT\TKC", frmProject_New.txtStory_num.Name, frmProject_New.txtStory_num.Text, Nothing)
            Regs.Set("ObveRia\NT\TKC", frmProject_New.txtStory_Height.Name, frmProject_New.txtStory_Height.Text, Nothing)
            Regs.Set("ObveRia\NT\TKC", frmProject_New.txtBeam_Height.Name, frmProject_New.txtBeam_Height.Text, Nothing)
            Call Draw_General_Model()
        Else
            ' On Cancel the project is cleared a second time, so nothing set up while the dialog
            ' was open remains.
            Call Project_Clear()
        End If
    End Sub

    ''' <summary>
    ''' An empty path means the project was never saved, so the user is asked for a file first.
    ''' </summary>
    Sub Project_Save()
        If SYS_FILE_PROJECT = "" Then Call Project_Save_As() : Exit Sub
        Call Project_Save_Ex(SYS_FILE_PROJECT)
    End Sub

    ''' <summary>
    ''' Does nothing when there are no stories. The last saved path is stored in the registry, and
    ''' it seeds the dialog only if that file still exists.
    ''' </summary>
    Sub Project_Save_As()
        If Data_Story_Num > 0 Then
            Dim tSaveFileDialog As New SaveFileDialog
            With tSaveFileDialog
                .RestoreDirectory = True
                .Filter = "Concrete Column Design File (*.ccd)|*.ccd"
                Dim Ft As String = Regs.Get("ObveRia\NT\TKC", "SYS_FILE_PROJECT", "D:\\", Nothing)
                If Not Ft Is Nothing Then
                    If Ft <> "" Then
                        If IO.File.Exists(Ft) Then
                            .InitialDirectory = IO.Path.GetDirectoryName(Ft)
                            .FileName = IO.Path.GetFileName(Ft)
                        End If
                    End If
                End If
                If tSaveFileDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
                SYS_FILE_PROJECT = .FileName
                Regs.Set("ObveRia\NT\TKC", "SYS_FILE_PROJECT", SYS_FILE_PROJECT, Nothing)
                Call Project_Save_Ex(SYS_FILE_PROJECT)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Returns the project file's path without its extension, which is then used as a folder name.
    ''' For example, "C:\p\job.ccd" gives "C:\p\job", and "C:\job.ccd" gives "C:\job" because the
    ''' root already ends in a backslash.
    ''' </summary>
    Function Return_Project_Data_Folder_Name(ByVal File_Name As String) As String
        Return_Project_Data_Folder_Name = ""
        Dim tstr As String = IO.Path.GetDirectoryName(File_Name)
        If Right(tstr, 1) <> "\" Then tstr = tstr & "\"
        Return_Project_Data_Folder_Name = tstr & IO.Path.GetFileNameWithoutExtension(File_Name)
    End Function

    Sub Project_Save_Ex(ByVal tFile_Name As String)
        If Data_Story_Num <= 0 Then Exit Sub
        Dim tFolder_Name As String = Return_Project_Data_Folder_Name(tFile_Name)
        ' The whole folder is deleted and created again, so table files from an earlier save with
        ' more items cannot leave stale records.
        If IO.Directory.Exists(tFolder_Name) Then IO.Directory.Delete(tFolder_Name, True)
        IO.Directory.CreateDirectory(tFolder_Name)
        Dim tstr As String = tFolder_Name & "\"
        Dim tFile_Name_Part_1 As String = tstr & "tha.ccd"
        Dim tFile_Name_Part_2 As String = tstr & "hai.ccd"
        Dim tFile_Name_Part_3 As String = tstr & "info.txt"
        Dim Tlst As New List(Of String)
        Dim tFileNum As Integer = FreeFile()
        If IO.File.Exists(tFile_Name) Then IO.File.Delete(tFile_Name)
        ' The record length is taken from slot 0, which every table keeps. Records are numbered
        ' from 1 to match the 1-based arrays.
        Call FileOpen(tFileNum, tFile_Name, OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(Data_Story_List(0)))
        Call Tlst.Add(tFile_Name)
        For i As Integer = 1 To Data_Story_Num
            Call FilePut(tFileNum, Data_Story_List(i), i)
            Call Tlst.Add(Exports.ToStringPublic(Data_Story_List(i)))
        Next
        Call FileClose(tFileNum)
        tFileNum = FreeFile()
        If IO.File.Exists(tFile_Name_Part_1) Then IO.File.Delete(tFile_Name_Part_1)
        Call FileOpen(tFileNum, tFile_Name_Part_1, OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(Data_Story_Group_List(0)))
        Call Tlst.Add(tFile_Name_Part_1)
        For i As Integer = 1 To Data_Story_Group_Num
            Call FilePut(tFileNum, Data_Story_Group_List(i), i)
            Call Tlst.Add(Exports.ToStringPublic(Data_Story_Group_List(i)))
        Next
        Call FileClose(tFileNum)
        tFileNum = FreeFile()
        If IO.File.Exists(tFile_Name_Part_2) Then IO.File.Delete(tFile_Name_Part_2)
        Call FileOpen(tFileNum, tFile_Name_Part_2, OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(Data_Column_List(0)))
        Call Tlst.Add(tFile_Name_Part_2)
        For i As Integer = 1 To Data_Column_Num
            Call FilePut(tFileNum, Data_Column_List(i), i)
            Call Tlst.Add(Exports.ToStringPublic(Data_Column_List(i)))
        Next
        Call FileClose(tFileNum)
        tFileNum = FreeFile()
        Dim tFile_Name_Part_4 As String = tstr & "vie.ccd"
        If IO.File.Exists(tFile_Name_Part_4) Then IO.File.Delete(tFile_Name_Part_4)
        Dim iCount As Integer = 0
        ' The 2-D properties table is flattened row by row, so the record number for (i, j) is
        ' (i-1)*Data_Story_Group_Num + j. For 3 columns and 2 groups, column 2 in group 1 is
        ' record 3.
        Call FileOpen(tFileNum, tFile_Name_Part_4, OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(Data_Column_Properties_List(0, 0)))
        Call Tlst.Add(tFile_Name_Part_4)
        For i As Integer = 1 To Data_Column_Num
            For j As Integer = 1 To Data_Story_Group_Num
                iCount += 1
                Call FilePut(tFileNum, Data_Column_Properties_List(i, j), iCount)
                Call Tlst.Add(Exports.ToStringPublic(Data_Column_Properties_List(i, j)))
            Next
        Next
        Call FileClose()
        tFileNum = FreeFile()
        Dim tFile_Name_Part_5 As String = tstr & "nhi.ccd"
        If IO.File.Exists(tFile_Name_Part_5) Then IO.File.Delete(tFile_Name_Part_5)
        iCount = 0
        ' The X and Y stirrup tables share one file, and iCount keeps counting from one table into
        ' the next. For 2 columns, 2 groups and Stirrup_Max_Num = 10, the X records take 1–40 and
        ' the Y records start at 41.
        Call FileOpen(tFileNum, tFile_Name_Part_5, OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(Data_Column_Stirrup_X_List(0, 0, 0)))
        Call Tlst.Add(tFile_Name_Part_5)
        For i As Integer = 1 To Data_Column_Num
            For j As Integer = 1 To Data_Story_Group_Num
                For n As Integer = 1 To Stirrup_Max_Num
                    iCount += 1
                    Call FilePut(tFileNum, Data_Column_Stirrup_X_List(i, j, n), iCount)
                    Call Tlst.Add(Exports.ToStringPublic(Data_Column_Stirrup_X_List(i, j, n)))
                Next
            Next
        Next
        For i As Integer = 1 To Data_Column_Num
            For j As Integer = 1 To Data_Story_Group_Num
                For n As Integer = 1 To Stirrup_Max_Num
                    iCount += 1
                    Call FilePut(tFileNum, Data_Column_Stirrup_Y_List(i, j, n), iCount)
                    Call Tlst.Add(Exports.ToStringPublic(Data_Column_Stirrup_Y_List(i, j, n)))
                Next
            Next
        Next
        Call FileClose(tFileNum)
        ' The window title shows the project name, the same way Project_Clear resets it to the
        ' plain title.
        frmMain.Text = "Concrete Column Design [FILE := " & IO.Path.GetFileNameWithoutExtension(SYS_FILE_PROJECT) & "]"
    End Sub

End Module
End Namespace
