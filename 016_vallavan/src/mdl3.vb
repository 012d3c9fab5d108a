' Stores and restores page-size settings and loads a column-design project into shared
' module-level arrays. The page-size routines read and write one random-access file under the
' application folder. That file is located through Return_App_Pathc in mdl4. If it is missing,
' empty or unreadable, four built-in sizes are used instead. Opening a project picks a file
' through a dialog. It then derives a data folder named after that file and fills the story,
' story-group, column, column-property and stirrup arrays in a fixed order. The counts read early
' on size the arrays read later.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Windows.Forms

Module mdl3

    Public Sub Config_Load_Page_Size()
        ' The path from Return_App_Pathc always ends with a backslash, so the relative
        ' "Data\ccd1.arx" can be appended directly.
        Dim SCD_PATHc As String = Return_App_Pathc() 'Đường dẫn chính
        Dim Config_File As String = SCD_PATHc & "Data\ccd1.arx"
        If System.IO.File.Exists(Config_File) Then
            Dim ifileo As Integer = FreeFile()
            Try
                ' Records fill the array from index 1 and slot 0 stays unused, so the count
                ' doubles as the last valid index.
                SYS_Config_Page_Num = 0
                ' The record length is taken from the element at index 0, so the array must
                ' already hold slot 0 before this call.
                FileOpen(ifileo, Config_File, OpenMode.Random, OpenAccess.Read, , Len(SYS_Config_Page_Size(0)))
                Do While Not EOF(ifileo)
                    SYS_Config_Page_Num += 1
                    ' The array grows by one slot per record while keeping earlier entries, so a
                    ' file of N records ends with an upper bound of N.
                    ReDim Preserve SYS_Config_Page_Size(SYS_Config_Page_Num)
                    FileGet(ifileo, SYS_Config_Page_Size(SYS_Config_Page_Num))
                Loop
                FileClose(ifileo)
                ' Only a file that yielded at least one record keeps the loaded sizes; an empty
                ' file falls through to the defaults below.
                If SYS_Config_Page_Num <> 0 Then Exit Sub
            Catch ex As Exception
                FileClose(ifileo)
                ' An unreadable file is deleted, so the next load goes straight to the defaults
                ' instead of failing again.
                System.IO.File.Delete(Config_File)
            End Try
        End If
        ' The defaults are four sizes in slots 1 to 4, each built from a label and two numbers.
        SYS_Config_Page_Num = 4
        ReDim SYS_Config_Page_Size(SYS_Config_Page_Num)
        SYS_Config_Page_Size(1) = New PAGE_SIZE_INFO("A1", 18340, 14030)
        SYS_Config_Page_Size(2) = New PAGE_SIZE_INFO("A2", 12970, 9920)
        SYS_Config_Page_Size(3) = New PAGE_SIZE_INFO("A3", 10500, 7425)
        SYS_Config_Page_Size(4) = New PAGE_SIZE_INFO("A4", 7425, 5250)
    End Sub

    Public Sub Config_Save_Page_Size()
        Dim SCD_PATHc As String = Return_App_Pathc() 'Đường dẫn chính
        Dim Config_File As String = SCD_PATHc & "Data\ccd1.arx"
        ' Deleting first means the rewritten file holds exactly SYS_Config_Page_Num records, with
        ' no leftovers from a longer earlier list.
        If System.IO.File.Exists(Config_File) Then 'nếu có tức là đã tồn tại
            'nếu tồn tại rồi thì xóa nó đi
            System.IO.File.Delete(Config_File)
        End If
        Dim ifileo As Integer = FreeFile()
        FileOpen(ifileo, Config_File, OpenMode.Random, OpenAccess.Write, , Len(New PAGE_SIZE_INFO))
        For i = 1 To SYS_Config_Page_Num
            ' Record number i matches array index i, which gives the same 1-based layout that
            ' Config_Load_Page_Size reads back.
            FilePut(ifileo, SYS_Config_Page_Size(i), i)
        Next
        FileClose(ifileo)
    End Sub

    Public Sub Project_Openc(ByRef Open_Done As Boolean)
        Dim oOpeno As New OpenFileDialog With {
            .RestoreDirectory = True,
            .Filter = "Concrete Column Design File (*.ccd)|*.ccd"
        }
        ' On cancel, Open_Done is left with whatever value the caller passed in.
        If oOpeno.ShowDialog() = DialogResult.Cancel Then Exit Sub
        ' The chosen path is stored globally before loading, so it stays set even when the load
        ' fails.
        SYS_FILE_PROJECT = oOpeno.FileName

        Project_Openc_Ex(SYS_FILE_PROJECT, Open_Done)
        If Open_Done = False Then
            MsgBox("Đọc file không thành công!", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If
        oOpeno = Nothing
    End Sub

    Public Function Return_Project_Data_Folder_Namec(ByVal File_Name As String) As String
        Dim Folder_Name As String = ""
        Dim Folder_Pathc As String = System.IO.Path.GetDirectoryName(File_Name)
        If Not Microsoft.VisualBasic.Right(Folder_Pathc, 1) = "\" Then Folder_Pathc = Folder_Pathc & "\"
        ' For example, "D:\jobs\c1.ccd" gives "D:\jobs\c1": the companion data files live in a
        ' folder named after the project file, beside it.
        Folder_Name = Folder_Pathc & System.IO.Path.GetFileNameWithoutExtension(File_Name)
        Return Folder_Name
    End Function

    Public Sub Project_Openc_Ex(ByVal tFile_Name As String, ByRef Open_Done As Boolean)
        Dim Folder_Name As String = Return_Project_Data_Folder_Namec(tFile_Name)
        ' The folder is created when absent, so a missing folder does not stop the load; the reads
        ' below then run against that folder.
        If Not System.IO.Directory.Exists(Folder_Name) Then System.IO.Directory.CreateDirectory(Folder_Name)


        'Bắt đầu đọc Project
        Dim Data_Path As String = Folder_Name & "\"

        Dim SCD_Project_Version As Integer = 0
        Dim DATA_STORY_FILE As String = Data_Path & "nhi.ccd"
        Dim DATA_STORY_GROUP_FILE As String = Data_Path & "tha.ccd"
        Dim DATA_COLUMN_FILE As String = Data_Path & "hai.ccd"
        Dim DATA_COLUMN_PROPERTIES_FILE As String = Data_Path & "vie.ccd"
        Dim ifileo As Integer

        Try
            ifileo = FreeFile()
            Data_Story_Num = 0
            ' Each block follows the same pattern: reset the count, read fixed-length records
            ' until end of file, and grow the array with ReDim Preserve.
            FileOpen(ifileo, tFile_Name, OpenMode.Random, OpenAccess.Read, , Len(Data_Story_List(0)))
            Do While Not EOF(ifileo)
                Data_Story_Num += 1
                ReDim Preserve Data_Story_List(Data_Story_Num)
                FileGet(ifileo, Data_Story_List(Data_Story_Num))
            Loop
            FileClose(ifileo)
        Catch ex As Exception
            FileClose(ifileo)
            ' A failure exits at once with Open_Done False. Globals filled by earlier blocks keep
            ' their new values and are not rolled back.
            Open_Done = False
            Exit Sub
        End Try

        Try
            ifileo = FreeFile()
            Data_Story_Group_Num = 0
            FileOpen(ifileo, DATA_STORY_GROUP_FILE, OpenMode.Random, OpenAccess.Read, , Len(Data_Story_Group_List(0)))
            Do While Not EOF(ifileo)
                Data_Story_Group_Num += 1
                ReDim Preserve Data_Story_Group_List(Data_Story_Group_Num)
                FileGet(ifileo, Data_Story_Group_List(Data_Story_Group_Num))
            Loop
            FileClose(ifileo)
        Catch ex As Exception
            FileClose(ifileo)
            Open_Done = False
            Exit Sub
        End Try

        Try
            ifileo = FreeFile()
            Data_Column_Num = 0
            FileOpen(ifileo, DATA_COLUMN_FILE, OpenMode.Random, OpenAccess.Read, , Len(Data_Column_List(0)))
            Do While Not EOF(ifileo)
                Data_Column_Num += 1
                ReDim Preserve Data_Column_List(Data_Column_Num)
                FileGet(ifileo, Data_Column_List(Data_Column_Num))
            Loop
            FileClose(ifileo)
        Catch ex As Exception
            FileClose(ifileo)
            Open_Done = False
            Exit Sub
        End Try

        Try
            ifileo = FreeFile()
            ' The grid is sized by column count and story count from the earlier blocks, so those
            ' blocks must run first.
            ReDim Data_Column_Properties_List(Data_Column_Num, Data_Story_Num)
            FileOpen(ifileo, DATA_COLUMN_PROPERTIES_FILE, OpenMode.Random, OpenAccess.Read, , Len(Data_Column_Properties_List(0, 0)))
            For Column_ID = 1 To Data_Column_Num
                For GStory_ID = 1 To Data_Story_Group_Num
                    ' Records are read in sequence: every group of column 1, then every group of
                    ' column 2, and so on.
                    FileGet(ifileo, Data_Column_Properties_List(Column_ID, GStory_ID))
                Next
            Next
            FileClose()
        Catch ex As Exception
            FileClose(ifileo)
            Open_Done = False
            Exit Sub
        End Try

        Try
            ifileo = FreeFile()
            ' Both stirrup arrays are sized with the same bounds, so a cell in the X array lines
            ' up with the matching cell in the Y array.
            ReDim Data_Column_Stirrup_X_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            ReDim Data_Column_Stirrup_Y_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            FileOpen(ifileo, DATA_STORY_FILE, OpenMode.Random, OpenAccess.Read, , Len(Data_Column_Stirrup_X_List(0, 0, 0)))
            For Column_ID = 1 To Data_Column_Num
                For GStory_ID = 1 To Data_Story_Group_Num
                    For IStirrup = 1 To Stirrup_Max_Num
                        FileGet(ifileo, Data_Column_Stirrup_X_List(Column_ID, GStory_ID, IStirrup))
                    Next
                Next
            Next
            ' All X stirrup records come first in the file, then all Y records, each in column,
            ' group, stirrup order.
            For Column_ID = 1 To Data_Column_Num
                For GStory_ID = 1 To Data_Story_Group_Num
                    For IStirrup = 1 To Stirrup_Max_Num
                        FileGet(ifileo, Data_Column_Stirrup_Y_List(Column_ID, GStory_ID, IStirrup))
                    Next
                Next
            Next
            FileClose(ifileo)
        Catch ex As Exception
            FileClose(ifileo)
            Open_Done = False
            Exit Sub
        End Try
        ' Open_Done becomes True only after all five reads complete.
        Open_Done = True
    End Sub


End Module
