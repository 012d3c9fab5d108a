' Lets the user pick a .ccd project file, clears the current project, saves the chosen path to the
' registry and loads it. Project_Open_Ex reads the main file as fixed-length random-access records
' into the story list. It then reads four more files from the project's data folder into story
' groups, columns, column properties and X/Y stirrup arrays, each sized from counts read earlier.
' Each read step catches its own exception so later steps still run, and any failed step makes the
' function return False. After a successful load the column list is rebuilt and the model redrawn.
Option Strict Off
Option Explicit On

Namespace Ve_Cot
Module molOpen

    Public Sub Project_Open()
        Dim oDlg As OpenFileDialog
        oDlg = New OpenFileDialog
        With oDlg
            .RestoreDirectory = True
            .Filter = "Concrete Column Design File (*.ccd)|*.ccd"

            ' The dialog starts at the last opened path from the registry only when that file
            ' still exists, so a stale entry just leaves the dialog's default.
            Dim S As String = Regs.Get("ObveRia\NT\TKC", "SYS_FILE_PROJECT", "D:\\", Nothing)
            If S IsNot Nothing AndAlso S <> "" Then
                If IO.File.Exists(S) Then
                    .InitialDirectory = IO.Path.GetDirectoryName(S)
                    .FileName = IO.Path.GetFileName(S)
                End If
            End If
        End With

        ' Cancelling leaves the current project untouched, because Project_Clear runs only after a
        ' file is chosen.
        If oDlg.ShowDialog = vbCancel Then Exit Sub

        Project_Clear()

        SYS_FILE_PROJECT = oDlg.FileName
        ' The path is stored before loading, so even a file that fails to read becomes the next
        ' default.
        Regs.Set("ObveRia\NT\TKC", "SYS_FILE_PROJECT", SYS_FILE_PROJECT, Nothing)

        Dim bRes As Boolean
        bRes = Project_Open_Ex(SYS_FILE_PROJECT)
        ' On failure the column list and drawing are not refreshed.
        If bRes = False Then
            MsgBox("Đọc file không thành công!", vbOKOnly + vbInformation, "Thông báo!")
            Exit Sub
        End If

        'Update Tieu la Column
        Relist_Column_List()

        've lai
        Draw_General_Model()
    End Sub
    Public Function Project_Open_Ex(ByVal tFile_Name As String) As Boolean

        Dim bRes As Boolean = True

        '===================================
        Dim __File_Path As String
        __File_Path = Return_Project_Data_Folder_Name(tFile_Name)
        If (My.Computer.FileSystem.DirectoryExists(__File_Path) = False) Then
            My.Computer.FileSystem.CreateDirectory(__File_Path)
        End If

        '===================================
        Dim __File_Prefix As String = __File_Path & "\"
        Dim tFileTHA As String = __File_Prefix & "tha.ccd"
        Dim tFileHAI As String = __File_Prefix & "hai.ccd"
        Dim tFileVIE As String = __File_Prefix & "vie.ccd"
        Dim tFileNHI As String = __File_Prefix & "nhi.ccd"

        '--------------------------
        Dim i As Integer
        i = FreeFile()

        Try
            Data_Story_Num = 0
            ' Record length comes from element 0, which is never filled; records land at indexes 1
            ' to Data_Story_Num, growing the array by one per record, and an empty file leaves the
            ' count at 0.
            FileOpen(i, tFile_Name, OpenMode.Random, OpenAccess.Read, , Len(Data_Story_List(0)))
            Do While (EOF(i) = False)

                Data_Story_Num = Data_Story_Num + 1
                ReDim Preserve Data_Story_List(Data_Story_Num)
                FileGet(i, Data_Story_List(Data_Story_Num))

            Loop
            FileClose(i)
        Catch E As Exception
            FileClose(i)

            bRes = False
        End Try

        '--------------------------
        Try
            i = FreeFile()

            Data_Story_Group_Num = 0
            ' Same pattern as the story file: the group count is rebuilt from zero, one record per
            ' loop.
            FileOpen(i, tFileTHA, OpenMode.Random, OpenAccess.Read, , Len(Data_Story_Group_List(0)))
            Do While (EOF(i) = False)

                Data_Story_Group_Num = Data_Story_Group_Num + 1
                ReDim Preserve Data_Story_Group_List(Data_Story_Group_Num)
                FileGet(i, Data_Story_Group_List(Data_Story_Group_Num))

            Loop
            FileClose(i)
        Catch E As Exception
            FileClose(i)

            bRes = False
        End Try

        '--------------------------
        Try
            i = FreeFile()

            Data_Column_Num = 0
            FileOpen(i, tFileHAI, OpenMode.Random, OpenAccess.Read, , Len(Data_Column_List(0)))
            Do While (EOF(i) = False)

                Data_Column_Num = Data_Column_Num + 1
                ReDim Preserve Data_Column_List(Data_Column_Num)
                FileGet(i, Data_Column_List(Data_Column_Num))

            Loop
            FileClose(i)
        Catch E As Exception
            FileClose(i)

            bRes = False
        End Try

        '--------------------------
        Try
            i = FreeFile()

            ' Records are read column by column, one per story group, so the file must hold
            ' Data_Column_Num × Data_Story_Group_Num records; with 3 columns and 2 groups, 6
            ' records fill (1,1), (1,2), (2,1) through (3,2).
            ReDim Data_Column_Properties_List(Data_Column_Num, Data_Story_Num)
            FileOpen(i, tFileVIE, OpenMode.Random, OpenAccess.Read, , Len(Data_Column_Properties_List(0, 0)))
            For j As Integer = 1 To Data_Column_Num
                For k As Integer = 1 To Data_Story_Group_Num
                    FileGet(i, Data_Column_Properties_List(j, k))
                Next
            Next
            FileClose()


        Catch E As Exception
            FileClose(i)

            bRes = False
        End Try


        '--------------------------
        Try
            i = FreeFile()

            ReDim Data_Column_Stirrup_X_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            ReDim Data_Column_Stirrup_Y_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            ' All X stirrup records come first, then all Y, each block being columns × story
            ' groups × Stirrup_Max_Num records with the stirrup index varying fastest.
            FileOpen(i, tFileNHI, OpenMode.Random, OpenAccess.Read, , Len(Data_Column_Stirrup_X_List(0, 0, 0)))
            For j As Integer = 1 To Data_Column_Num
                For k As Integer = 1 To Data_Story_Group_Num
                    For u As Integer = 1 To Stirrup_Max_Num
                        FileGet(i, Data_Column_Stirrup_X_List(j, k, u))
                    Next
                Next
            Next
            For j As Integer = 1 To Data_Column_Num
                For k As Integer = 1 To Data_Story_Group_Num
                    For u As Integer = 1 To Stirrup_Max_Num
                        FileGet(i, Data_Column_Stirrup_Y_List(j, k, u))
                    Next
                Next
            Next
            FileClose(i)


        Catch E As Exception
            FileClose(i)

            bRes = False
        End Try

        ' The title shows the file name whether or not loading succeeded.
        FRMS.frmMain.Text = "Concrete Column Design [FILE := " & System.IO.Path.GetFileNameWithoutExtension(SYS_FILE_PROJECT) & "]"

        Project_Open_Ex = bRes
    End Function

End Module
End Namespace
