' Opens a saved column design project. A dialog picks the main .ccd file and the registry
' remembers it. The global story, story group, column, property and stirrup arrays are then
' reloaded from that file and from four companion files in a data folder derived from its name.
' Project_Open clears the current project only after the user confirms a file, and it refreshes
' the column list and drawing only if every read succeeded. Project_Open_Ex reads each file in its
' own Try block, so one failure sets the result to False without skipping the remaining files.
Namespace Ve_Cot
Module molOpen
    Sub Project_Open()
        Dim tFrm_Open As New OpenFileDialog
        With tFrm_Open
            .RestoreDirectory = True 'THU MUC CU
            .Filter = "Concrete Column Design File (*.ccd)|*.ccd"
            ' The last opened project path is read from the registry with a D: root as the
            ' default; the dialog is pointed at it only when that file still exists.
            Dim tTmp = Regs.Get("ObveRia\NT\TKC", "SYS_FILE_PROJECT", "D:\\", Nothing)
            If tTmp IsNot Nothing AndAlso tTmp <> "" AndAlso IO.File.Exists(tTmp) Then
                .InitialDirectory = IO.Path.GetDirectoryName(tTmp)
                .FileName = IO.Path.GetFileName(tTmp)
            End If
            ' Cancel leaves the loaded project untouched, because clearing happens after this
            ' check.
            If tFrm_Open.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
            Project_Clear()
            SYS_FILE_PROJECT = .FileName
            ' The path is saved before loading, so a file that fails to read is still offered next
            ' time.
            Regs.Set("ObveRia\NT\TKC", "SYS_FILE_PROJECT", SYS_FILE_PROJECT, Nothing)
            Dim tIsOK As Boolean = Project_Open_Ex(SYS_FILE_PROJECT)
            ' On failure the partly loaded data stays in the arrays, and the list and drawing are
            ' not refreshed.
            If tIsOK = False Then
                MsgBox("Đọc file không thành công!", MsgBoxStyle.Information, "Thông báo!")
                Exit Sub
            End If

            Relist_Column_List()
            Draw_General_Model()
            tFrm_Open = Nothing
        End With
    End Sub

    ''' <summary>
    ''' Returns False if any of the five reads throws, and arrays read before the failure keep their
    ''' contents. Each random-access file uses the byte length of element 0 of its target array as
    ''' the record length, so the record structures and record order must match the writer exactly.
    ''' </summary>
    Public Function Project_Open_Ex(tFile_Name As String) As Boolean
        Dim tIsOK As Boolean = True
        Dim tData_Folder As String = Return_Project_Data_Folder_Name(tFile_Name)

        If IO.Directory.Exists(tData_Folder) = False Then
            IO.Directory.CreateDirectory(tData_Folder)
        End If

        Dim tTha_Data_File As String = tData_Folder & "\" & "tha.ccd"
        Dim tHai_Data_File As String = tData_Folder & "\" & "hai.ccd"
        Dim tVie_Data_File As String = tData_Folder & "\" & "vie.ccd"
        Dim tNhi_Data_File As String = tData_Folder & "\" & "nhi.ccd"

        Dim tFileID As Integer
        Try
            tFileID = FreeFile()
            Data_Story_Num = 0
            ' Story records are read until end of file, growing the 1-based list one at a time;
            ' FileGet with record -1 reads the next record in sequence.
            FileOpen(tFileID, tFile_Name, OpenMode.Random, OpenAccess.Read, , Len(Data_Story_List(0)))
            Do While EOF(tFileID) = False
                Data_Story_Num = Data_Story_Num + 1
                ReDim Preserve Data_Story_List(Data_Story_Num)
                FileGet(tFileID, Data_Story_List(Data_Story_Num), -1)
            Loop
            FileClose(tFileID)
        Catch tES As Exception
            FileClose(tFileID)
            tIsOK = False
        End Try

        Try
            tFileID = FreeFile()
            Data_Story_Group_Num = 0
            ' Story groups follow the same pattern from tha.ccd, and their count drives the inner
            ' loops of the property and stirrup reads below.
            FileOpen(tFileID, tTha_Data_File, OpenMode.Random, OpenAccess.Read, , Len(Data_Story_Group_List(0)))
            Do While EOF(tFileID) = False
                Data_Story_Group_Num = Data_Story_Group_Num + 1
                ReDim Preserve Data_Story_Group_List(Data_Story_Group_Num)
                FileGet(tFileID, Data_Story_Group_List(Data_Story_Group_Num), -1)
            Loop
            FileClose(tFileID)
        Catch tES As Exception
            FileClose(tFileID)
            tIsOK = False
        End Try

        Try '------------DOC DO LIEU COT
            tFileID = FreeFile()
            Data_Column_Num = 0
            FileOpen(tFileID, tHai_Data_File, OpenMode.Random, OpenAccess.Read, , Len(Data_Column_List(0)))
            Do While EOF(tFileID) = False
                Data_Column_Num = Data_Column_Num + 1
                ReDim Preserve Data_Column_List(Data_Column_Num)
                FileGet(tFileID, Data_Column_List(Data_Column_Num), -1)
            Loop
            FileClose(tFileID)
        Catch tES As Exception
            FileClose(tFileID)
            tIsOK = False
        End Try

        Try '------------DOC DO LIEU THONG SO COT
            tFileID = FreeFile()
            ' The array is sized by story count but filled for story group indices 1 to
            ' Data_Story_Group_Num, with one record per column per group and columns outermost.
            ReDim Data_Column_Properties_List(Data_Column_Num, Data_Story_Num)
            FileOpen(tFileID, tVie_Data_File, OpenMode.Random, OpenAccess.Read, , Len(Data_Column_Properties_List(0, 0)))
            For tColumn_ID = 1 To Data_Column_Num
                For tStoryGroupID = 1 To Data_Story_Group_Num
                    FileGet(tFileID, Data_Column_Properties_List(tColumn_ID, tStoryGroupID), -1)
                Next
            Next
            ' With no argument, FileClose closes every file opened through FileOpen, not only this
            ' one.
            FileClose()
        Catch tES As Exception
            FileClose(tFileID)
            tIsOK = False
        End Try

        Try '------------DOC DO LIEU NHIP DAI COT
            tFileID = FreeFile()
            ReDim Data_Column_Stirrup_X_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            ReDim Data_Column_Stirrup_Y_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            FileOpen(tFileID, tNhi_Data_File, OpenMode.Random, OpenAccess.Read, , Len(Data_Column_Stirrup_X_List(0, 0, 0)))

            ' The stirrup file holds all X records for every column, group and stirrup slot,
            ' followed by all Y records in the same order.
            For tColumn_ID = 1 To Data_Column_Num
                For tStoryGroupID = 1 To Data_Story_Group_Num
                    For tStirrupID = 1 To Stirrup_Max_Num
                        FileGet(tFileID, Data_Column_Stirrup_X_List(tColumn_ID, tStoryGroupID, tStirrupID), -1)
                    Next
                Next
            Next

            For tColumn_ID = 1 To Data_Column_Num
                For tStoryGroupID = 1 To Data_Story_Group_Num
                    For tStirrupID = 1 To Stirrup_Max_Num
                        FileGet(tFileID, Data_Column_Stirrup_Y_List(tColumn_ID, tStoryGroupID, tStirrupID), -1)
                    Next
                Next
            Next

            FileClose(tFileID)
        Catch tES As Exception
            FileClose(tFileID)
            tIsOK = False
        End Try

        ' The title uses the global SYS_FILE_PROJECT rather than tFile_Name, so it shows the last
        ' chosen project even when a different path is passed in.
        FRMS.frmMain.Text = "Concrete Column Design [FILE := " & IO.Path.GetFileNameWithoutExtension(SYS_FILE_PROJECT) & "]"
        Return tIsOK
    End Function

End Module
End Namespace
