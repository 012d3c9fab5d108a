' Saves, opens, clears and starts concrete column design projects held in shared global arrays and
' counters. A project is a main file of story records plus four companion record files in a folder
' named after the main file, all written and read as fixed-length random-access records. Save
' writes the stories, story groups, columns, per column and group properties, then the X and Y
' stirrups, and open reads them back in the same order. Open derives the story, group and column
' counts from the records found, and the later arrays are sized from those counts.
' SYS_FILE_PROJECT and the main form title track the current file.
Imports System.IO

Module molFile
    ''' <summary>
    ''' Resets every project array and counter to an empty state and forgets the current file path,
    ''' then refreshes the column list.
    ''' </summary>
    Public Sub Project_Clear()
        frmMain.Text = "Concrete Column Design"
        SYS_FILE_PROJECT = ""
        Data_Story_Num = 0
        Data_Story_Group_Num = 0
        Data_Column_Num = 0
        ' Each array keeps element 0, because save and open take their record length from Len of
        ' element 0 and store data from index 1.
        ReDim Data_Story_List(0)
        ReDim Data_Story_Group_List(0)
        ReDim Data_Column_List(0)
        ReDim Data_Column_Properties_List(0, 0)
        ReDim Data_Column_Stirrup_X_List(0, 0, 100)
        ReDim Data_Column_Stirrup_Y_List(0, 0, 100)

        ReList_Column_List()
    End Sub

    Public Sub Project_New()
        Project_Clear()


        ' The flag stays raised only while the dialog controls are preset, and is lowered again
        ' before the dialog opens.
        SYS_Load_File_Status = True
        With frmProject_New
            .radStory_Uniform.Checked = True
            ' Defaults for a new project are 3 uniform stories of height 3900.
            .txtStory_num.Text = 3
            .txtStory_Height.Text = 3900

            .Story_Data_Uniform()

        End With
        SYS_Load_File_Status = False
        ' Shown modally, so the caller resumes only after the dialog closes.
        frmProject_New.ShowDialog()
    End Sub

    Public Sub Project_Save()
        ' A project that has never been saved has no path, so it goes through the file picker
        ' first.
        If SYS_FILE_PROJECT = "" Then
            Project_Save_As()
        Else
            Project_Save_Ex(SYS_FILE_PROJECT)
        End If
    End Sub

    Public Sub Project_Save_As()
        Dim fileSave As New SaveFileDialog
        With fileSave
            .RestoreDirectory = True
            .Filter = "Concrete Column Design File (*.ccd)|*.ccd"
            ' On cancel, SYS_FILE_PROJECT keeps its previous value and nothing is written.
            If fileSave.ShowDialog = DialogResult.Cancel Then Exit Sub

            SYS_FILE_PROJECT = .FileName

            Project_Save_Ex(SYS_FILE_PROJECT)
        End With
    End Sub

    ''' <summary>
    ''' Builds the companion folder path from the project file path without its extension, e.g.
    ''' "C:\Jobs\Tower.ccd" gives "C:\Jobs\Tower".
    ''' </summary>
    Public Function Return_Project_Data_Folder_Name(File_Name As [String]) As [String]
        Dim strDirectory As [String]

        strDirectory = Path.GetDirectoryName(File_Name)


        ' A root directory such as "C:\" already ends in a backslash, so one is added only when it
        ' is missing.
        If Right(strDirectory, 1) <> "\" Then
            strDirectory = strDirectory & "\"
        End If
        Return strDirectory & Path.GetFileNameWithoutExtension(File_Name)
    End Function

    Public Sub Project_Save_Ex(tFile_Name As [String])

        Dim strDirectory = Return_Project_Data_Folder_Name(tFile_Name)


        ' Removing the whole folder recursively ensures that no companion file from an earlier
        ' save survives.
        If Directory.Exists(strDirectory) = True Then
            Directory.Delete(strDirectory, True)
        End If

        Directory.CreateDirectory(strDirectory)
        Dim _foldPath = strDirectory & "\"

        Dim iFind = 0

        ' These four names are fixed; open looks for the same names in the same folder.
        Dim tFile1 = _foldPath & "tha.ccd"
        Dim tFile2 = _foldPath & "hai.ccd"
        Dim tFile3 = _foldPath & "vie.ccd"
        Dim tFile4 = _foldPath & "nhi.ccd"

        Dim fileBinary As Integer


        ' --- Tup File Story
        fileBinary = FreeFile()

        ' Random mode does not truncate an existing file, and open counts records up to EOF, so a
        ' longer old file would leave extra records that are read back as data.
        If File.Exists(tFile_Name) Then
            File.Delete(tFile_Name)
        End If
        ' Every record is sized by element 0, so all elements of a list must have the same record
        ' length.
        FileOpen(fileBinary, tFile_Name, OpenMode.Random, OpenAccess.Write, , Len(Data_Story_List(0)))

        ' Record i holds list element i; with zero stories, the loop writes nothing and the file
        ' stays empty.
        For i As Integer = 1 To 1 * Data_Story_Num
            FilePut(fileBinary, Data_Story_List(i), i)
        Next i
        FileClose(fileBinary)

        ' --- Tup File Story Group
        fileBinary = FreeFile()

        If File.Exists(tFile1) Then
            File.Delete(tFile1)
        End If
        FileOpen(fileBinary, tFile1, OpenMode.Random, OpenAccess.Write, , Len(Data_Story_Group_List(0)))

        For i As Integer = 1 To 1 * Data_Story_Group_Num
            FilePut(fileBinary, Data_Story_Group_List(i), i)
        Next i
        FileClose(fileBinary)

        ' --- Tup File Column
        fileBinary = FreeFile()

        If File.Exists(tFile2) Then
            File.Delete(tFile2)
        End If
        FileOpen(fileBinary, tFile2, OpenMode.Random, OpenAccess.Write, , Len(Data_Column_List(0)))

        For i As Integer = 1 To 1 * Data_Column_Num
            FilePut(fileBinary, Data_Column_List(i), i)
        Next i
        FileClose(fileBinary)

        ' --- Tup File Column Properties
        fileBinary = FreeFile()

        If File.Exists(tFile3) Then
            File.Delete(tFile3)
        End If

        iFind = 0

        FileOpen(fileBinary, tFile3, OpenMode.Random, OpenAccess.Write, , Len(Data_Column_Properties_List(0, 0)))

        For iCol As Integer = 1 To 1 * Data_Column_Num
            For iStoryGr As Integer = 1 To 1 * Data_Story_Group_Num
                ' Records run column by column, e.g. with 3 groups, column 2 group 1 lands at
                ' record (2-1)*3+1 = 4.
                iFind = iFind + 1
                FilePut(fileBinary, Data_Column_Properties_List(iCol, iStoryGr), iFind)
            Next
        Next
        FileClose()

        ' --------------------------------------------------------------------------
        ' --------------------------------------------------------------------------
        ' --- Tup File Stirrup
        fileBinary = FreeFile()

        If File.Exists(tFile4) Then
            File.Delete(tFile4)
        End If

        iFind = 0

        FileOpen(fileBinary, tFile4, OpenMode.Random, OpenAccess.Write, , Len(Data_Column_Stirrup_X_List(0, 0, 0)))

        For iCol As Integer = 1 To 1 * Data_Column_Num
            For iStoryGr As Integer = 1 To 1 * Data_Story_Group_Num
                For iStir As Integer = 1 To 1 * Stirrup_Max_Num
                    iFind = iFind + 1
                    FilePut(fileBinary, Data_Column_Stirrup_X_List(iCol, iStoryGr, iStir), iFind)
                Next
            Next
        Next

        ' The Y stirrups continue numbering after the X block, e.g. with 2 columns, 3 groups and 5
        ' stirrups, X uses records 1 to 30 and Y uses 31 to 60.
        For iCol As Integer = 1 To 1 * Data_Column_Num
            For iStoryGr As Integer = 1 To 1 * Data_Story_Group_Num
                For iStir As Integer = 1 To 1 * Stirrup_Max_Num
                    iFind = iFind + 1
                    FilePut(fileBinary, Data_Column_Stirrup_Y_List(iCol, iStoryGr, iStir), iFind)
                Next
            Next
        Next

        FileClose(fileBinary)

        ' -------------------------------------------------------------------------

        frmMain.Text = "Concrete Column Design [FILE := " & Path.GetFileNameWithoutExtension(SYS_FILE_PROJECT) & "]"

    End Sub

    ''' <summary>
    ''' Lets the user pick a project file, clears the current project, loads the file and then
    ''' rebuilds the column list and the drawing.
    ''' </summary>
    Public Sub Project_Open()

        Dim fileOpen As New OpenFileDialog
        Dim tOpen_Done As Boolean
        With fileOpen

            .RestoreDirectory = True
            .Filter = "Concrete Column Design File (*.ccd)|*.ccd"
            If fileOpen.ShowDialog = DialogResult.Cancel Then Exit Sub

            ' Clearing happens only after a file is chosen, so a cancelled dialog leaves the open
            ' project untouched.
            Project_Clear()

            SYS_FILE_PROJECT = .FileName

            Call Project_Open_Ex(SYS_FILE_PROJECT, tOpen_Done)

            ' On failure, it returns after the message without refreshing the list or the drawing,
            ' and whatever data was read stays in the arrays.
            If tOpen_Done = False Then
                MsgBox("Đọc file không thành công!", vbInformation, "Thông báo!")
                Exit Sub
            End If


            ReList_Column_List()
            Draw_General_Model()

        End With

    End Sub

    ''' <summary>
    ''' Each section sits in its own Try, so a failing section sets Open_Done to False while the
    ''' remaining sections are still attempted.
    ''' </summary>
    Public Sub Project_Open_Ex(tFile_Name As [String], ByRef Open_Done As Boolean)

        Dim strDirectory = Return_Project_Data_Folder_Name(tFile_Name)

        If Directory.Exists(strDirectory) = False Then
            Directory.CreateDirectory(strDirectory)
        End If

        Dim _foldPath = strDirectory & "\"

        Dim tFile1 = _foldPath & "tha.ccd"
        Dim tFile2 = _foldPath & "hai.ccd"
        Dim tFile3 = _foldPath & "vie.ccd"
        Dim tFile4 = _foldPath & "nhi.ccd"

        Dim fileBinary As Integer

        ' Starts as success; any catch below clears it.
        Open_Done = True

        ' --- Doc File Story
        fileBinary = FreeFile()

        Try

            Data_Story_Num = 0
            FileOpen(fileBinary, tFile_Name, OpenMode.Random, OpenAccess.Read, , Len(Data_Story_List(0)))

            ' The count is not stored in the file; it is rebuilt by reading records until EOF,
            ' growing the array by one each time.
            While Not EOF(fileBinary)
                Data_Story_Num = Data_Story_Num + 1
                ReDim Preserve Data_Story_List(Data_Story_Num)
                ' Record number -1 reads the next record after the current position.
                FileGet(fileBinary, Data_Story_List(Data_Story_Num) _
                    , -1)
            End While
            FileClose(fileBinary)

        Catch ex As Exception
            FileClose(fileBinary)
            Open_Done = False
        End Try
        ' --- Doc File Story Group
        Try
            fileBinary = FreeFile()

            Data_Story_Group_Num = 0
            FileOpen(fileBinary, tFile1, OpenMode.Random, OpenAccess.Read, , Len(Data_Story_Group_List(0)))

            While Not EOF(fileBinary)
                Data_Story_Group_Num = Data_Story_Group_Num + 1
                ReDim Preserve Data_Story_Group_List(Data_Story_Group_Num)
                FileGet(fileBinary, Data_Story_Group_List(Data_Story_Group_Num), -1)
            End While
            FileClose(fileBinary)

        Catch ex As Exception
            FileClose(fileBinary)
            Open_Done = False
        End Try

        ' --- Doc File Column
        Try
            fileBinary = FreeFile()

            Data_Column_Num = 0
            FileOpen(fileBinary, tFile2, OpenMode.Random, OpenAccess.Read, , Len(Data_Column_List(0)))

            While Not EOF(fileBinary)
                Data_Column_Num = Data_Column_Num + 1
                ReDim Preserve Data_Column_List(Data_Column_Num)
                FileGet(fileBinary, Data_Column_List(Data_Column_Num), -1)
            End While
            FileClose(fileBinary)

        Catch ex As Exception
            FileClose(fileBinary)
            Open_Done = False
        End Try

        ' -- Doc File Column Properties
        Try
            fileBinary = FreeFile()

            ' The array is sized from counts read in the earlier sections, so those sections must
            ' run first.
            ReDim Data_Column_Properties_List(Data_Column_Num, Data_Story_Num)
            FileOpen(fileBinary, tFile3, OpenMode.Random, OpenAccess.Read, , Len(Data_Column_Properties_List(0, 0)))

            For iCol As Integer = 1 To 1 * Data_Column_Num
                For iStoryGr As Integer = 1 To 1 * Data_Story_Group_Num
                    FileGet(fileBinary, Data_Column_Properties_List(iCol, iStoryGr), -1)
                Next
            Next

            FileClose()
        Catch ex As Exception
            FileClose(fileBinary)
            Open_Done = False
        End Try

        ' -- Doc File Stirrup
        Try
            fileBinary = FreeFile()

            ReDim Data_Column_Stirrup_X_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
            ReDim Data_Column_Stirrup_Y_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)

            FileOpen(fileBinary, tFile4, OpenMode.Random, OpenAccess.Read, , Len(Data_Column_Stirrup_X_List(0, 0, 0)))

            ' The loop order, X block then Y block with column, group, stirrup nesting, must match
            ' the order used when saving, or the records land in the wrong elements.
            For iCol As Integer = 1 To 1 * Data_Column_Num
                For iStoryGr As Integer = 1 To 1 * Data_Story_Group_Num
                    For iStir As Integer = 1 To 1 * Stirrup_Max_Num
                        FileGet(fileBinary, Data_Column_Stirrup_X_List(iCol, iStoryGr, iStir), -1)
                    Next
                Next
            Next

            For iCol As Integer = 1 To 1 * Data_Column_Num
                For iStoryGr As Integer = 1 To 1 * Data_Story_Group_Num
                    For iStir As Integer = 1 To 1 * Stirrup_Max_Num
                        FileGet(fileBinary, Data_Column_Stirrup_Y_List(iCol, iStoryGr, iStir), -1)
                    Next
                Next
            Next

            FileClose(fileBinary)

        Catch ex As Exception
            FileClose(fileBinary)
            Open_Done = False
        End Try

        ' The title shows the file name without its extension; it is set whether or not every
        ' section loaded.
        frmMain.Text = "Concrete Column Design [FILE := " & Path.GetFileNameWithoutExtension(SYS_FILE_PROJECT) & "]"


    End Sub

End Module
