''' <summary>
''' Persists a beam-design project and the program's settings using Visual Basic random-access files
''' of fixed-length records, reading and writing shared global lists and form controls directly.
''' Settings live in files under a Data folder in the executing assembly's folder. A project is a
''' chosen .cbd file of plan records plus a data folder holding one file of every plan's beams and,
''' per beam, either a set of detailed files (full beam) or one section record. Each reader sizes
''' records with Len of the structure it reads, and each writer deletes its target first, so a load
''' and save pair must keep the same record types and order. Beam saves update Plan_List and
''' Plan_Beam_List, write the beam's files, then call Project_Save so the lists on disk match, while
''' the *_Open_Ex routines report success through a ByRef flag instead of raising.
''' </summary>
Module molFile


    ''' <summary>
    ''' Loads seven bar-capacity records from cbd1.arx into Config_Bar_Capacity_List(1..7). A
    ''' missing file gives the defaults from Default_Bar_Capa. A file that fails to read is deleted
    ''' before the defaults are applied, so the next start does not meet the same file and the next
    ''' save writes a fresh one.
    ''' </summary>
    Sub Load_Config_Bar_Capacity()
        Dim Current_Folder_Path As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Current_Folder_Path = System.IO.Path.GetDirectoryName(Current_Folder_Path)
        ' GetDirectoryName returns a folder without a trailing separator for ordinary paths, so
        ' one is added; a root such as "C:\" already ends with one and is left alone.
        If Right(Current_Folder_Path, 1) <> "\" Then
            Current_Folder_Path = Current_Folder_Path + "\"
        End If


        Dim File_Name As String
        File_Name = Current_Folder_Path + "Data\" + "cbd1.arx"

        Dim I_FN As Integer
        ' FreeFile gives the next unused file number, taken just before FileOpen so no other open
        ' file shares it.
        I_FN = FreeFile()
        If System.IO.File.Exists(File_Name) = True Then
            Try
                ' The record length comes from element 1, so every element must be the same
                ' fixed-length structure; element 0 is neither read nor written.
                FileOpen(I_FN, File_Name, OpenMode.Random, OpenAccess.Read, , Len(Config_Bar_Capacity_List(1)))
                For i = 1 To 7
                    ' FileGet without a record number reads the next record in turn, so records 1
                    ' to 7 land in slots 1 to 7.
                    FileGet(I_FN, Config_Bar_Capacity_List(i))
                Next
            Catch ex As Exception
                ' The handle is closed before the delete so the file is no longer held open when
                ' it is removed.
                FileClose(I_FN)
                'Delete file
                System.IO.File.Delete(File_Name)
                'default Bar capacity
                Default_Bar_Capa()
            End Try
            FileClose(I_FN)

        Else
            'default Bar capacity
            Default_Bar_Capa()
        End If
    End Sub


    ''' <summary>
    ''' Writes the seven entries of Config_Bar_Capacity_List to cbd1.arx as the counterpart of
    ''' Load_Config_Bar_Capacity; record size and count must match the loader.
    ''' </summary>
    Sub Save_Config_Bar_Capatity()
        Dim Current_Folder_Path As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Current_Folder_Path = System.IO.Path.GetDirectoryName(Current_Folder_Path)
        If Right(Current_Folder_Path, 1) <> "\" Then
            Current_Folder_Path = Current_Folder_Path + "\"
        End If
        Dim File_Name As String
        File_Name = Current_Folder_Path + "Data\" + "cbd1.arx"

        Dim I_FN As Integer
        I_FN = FreeFile()

        Try
            ' The old file is deleted first because random-access writes do not truncate. Any
            ' exception here is shown to the user in a message box.
            System.IO.File.Delete(File_Name)
            FileOpen(I_FN, File_Name, OpenMode.Random, OpenAccess.Write, , Len(Config_Bar_Capacity_List(1)))
            For i = 1 To 7
                ' The explicit record number i keeps entry i in record i, the order in which the
                ' loader reads them back.
                FilePut(I_FN, Config_Bar_Capacity_List(i), i)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Thông báo!")
        End Try
        FileClose(I_FN)

    End Sub
    ''' <summary>
    ''' Reads one SYS_Config record from cbd5.arx and copies the seven A_Config_Lo values into the
    ''' SYS_Bar_* globals used elsewhere. A missing file and a failed read both fall through to the
    ''' fixed defaults at the end; the failed file is deleted first.
    ''' </summary>
    Sub Load_Config_Lo()
        Dim Current_Folder_Path As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Current_Folder_Path = System.IO.Path.GetDirectoryName(Current_Folder_Path)
        If Right(Current_Folder_Path, 1) <> "\" Then
            Current_Folder_Path = Current_Folder_Path + "\"
        End If

        Dim File_Name As String
        File_Name = Current_Folder_Path + "Data\" + "cbd5.arx"

        Dim I_FN As Integer
        I_FN = FreeFile()
        If System.IO.File.Exists(File_Name) = True Then
            Try
                FileOpen(I_FN, File_Name, OpenMode.Random, OpenAccess.Read, , Len(SYS_Config))
                FileGet(I_FN, SYS_Config)
                FileClose(I_FN)
                ' The globals are refreshed from the record just read, so after a successful load
                ' SYS_Config and the SYS_Bar_* values agree.
                With SYS_Config
                    SYS_Bar_Lov_Top = .A_Config_Lo.A_Lov_Top
                    SYS_Bar_Lov_Bottom = .A_Config_Lo.B_Lov_Bottom
                    SYS_Bar_Loc_Top = .A_Config_Lo.C_Loc_Top
                    SYS_Bar_Loc_Bottom = .A_Config_Lo.D_Loc_Bottom
                    SYS_Bar_Lod_Top = .A_Config_Lo.E_Lod_Top
                    SYS_Bar_Lod_Bottom = .A_Config_Lo.F_Lod_Bottom
                    SYS_Bar_Lo_Add = .A_Config_Lo.G_Lo_Add
                End With
                ' Exit Sub skips the default block, which otherwise runs both for a missing file
                ' and after the Catch.
                Exit Sub
            Catch ex As Exception
                FileClose(I_FN)
                System.IO.File.Delete(File_Name)
            End Try
        End If
        'Defaul
        SYS_Bar_Lov_Top = 30
        SYS_Bar_Lov_Bottom = 30
        SYS_Bar_Loc_Top = 30
        SYS_Bar_Loc_Bottom = 20
        SYS_Bar_Lod_Top = 30
        SYS_Bar_Lod_Bottom = 20
        SYS_Bar_Lo_Add = 10

    End Sub

    ''' <summary>
    ''' Same pattern as Load_Config_Lo for one SYS_Config_Parameter record in cbd2.arx: a good read
    ''' returns at once, while a missing or unreadable file (the latter deleted) leaves the defaults
    ''' set below.
    ''' </summary>
    Sub Load_Config_Parameter()
        Dim Current_Folder_Path As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Current_Folder_Path = System.IO.Path.GetDirectoryName(Current_Folder_Path)
        If Right(Current_Folder_Path, 1) <> "\" Then
            Current_Folder_Path = Current_Folder_Path + "\"
        End If

        Dim File_Name As String
        File_Name = Current_Folder_Path + "Data\" + "cbd2.arx"

        Dim I_FN As Integer
        I_FN = FreeFile()
        If System.IO.File.Exists(File_Name) = True Then
            Try
                FileOpen(I_FN, File_Name, OpenMode.Random, OpenAccess.Read, , Len(SYS_Config_Parameter))
                FileGet(I_FN, SYS_Config_Parameter)
                FileClose(I_FN)
                Exit Sub
            Catch ex As Exception
                FileClose(I_FN)
                System.IO.File.Delete(File_Name)
            End Try
        End If
        'Defaul
        With SYS_Config_Parameter
            ' Defaults are written field by field into SYS_Config_Parameter, so any field not
            ' listed here keeps the value it already had.
            .A_Stirrup_Fi = 10
            .B_Stirrup_Type_ID_4THANH = 1
            .C_Stirrup_Type_ID_5THANH = 4
            .D_Stirrup_Phan_bo_deu_A = 100
            .E_Stirrup_Phan_bo_14_A1 = 100
            .F_Stirrup_Phan_bo_14_A2 = 200
            .G_Bar_Add_Bottom_SType_EType = 2
        End With
    End Sub
    ''' <summary>
    ''' Writes SYS_Config_Parameter as the single record of cbd2.arx, matching the one-record read
    ''' in Load_Config_Parameter.
    ''' </summary>
    Sub Save_Config_Parameter()
        Dim Current_Folder_Path As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Current_Folder_Path = System.IO.Path.GetDirectoryName(Current_Folder_Path)
        If Right(Current_Folder_Path, 1) <> "\" Then
            Current_Folder_Path = Current_Folder_Path + "\"
        End If
        Dim File_Name As String
        File_Name = Current_Folder_Path + "Data\" + "cbd2.arx"

        Dim I_FN As Integer
        I_FN = FreeFile()

        Try
            ' The file is deleted before writing because random-access output does not truncate.
            ' Errors are shown to the user, and the handle is closed in both paths.
            System.IO.File.Delete(File_Name)
            FileOpen(I_FN, File_Name, OpenMode.Random, OpenAccess.Write, , Len(SYS_Config_Parameter))
            FilePut(I_FN, SYS_Config_Parameter, 1)
            FileClose(I_FN)

        Catch ex As Exception
            FileClose(I_FN)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Thông báo!")
        End Try
        

    End Sub
    ''' <summary>
    ''' Builds a six-letter code of uppercase A to Z. For each letter it reseeds, draws Rnd, formats
    ''' it with Str and takes the last two characters as a number, keeping it only when it is an
    ''' ASCII code from 65 to 90 and drawing again otherwise.
    ''' </summary>
    Function Return_Folder_Random_Code() As String
        Dim Result_String As String = ""
        For j = 1 To 6
            Dim Obtained As Boolean
            Obtained = False
            While Obtained = False
                ' Randomize with no argument reseeds from the system timer on every attempt.
                Randomize()
                ' Example: Rnd returns 0.7055475, Str gives " .7055475", Right 2 is "75", which
                ' converts to 75, and Chr(75) appends "K"; a draw ending in "12" gives 12 and is
                ' rejected.
                Dim i As Integer = Right(Str(Rnd()), 2)
                If i >= 65 And i <= 90 Then
                    Result_String = Result_String + Chr(i)
                    Obtained = True
                Else
                    Obtained = False
                End If
            End While
        Next

        Return Result_String
    End Function

    ''' <summary>
    ''' Draws random codes until one matches no B_CODE among Plan_List(1..Plan_Num), so plan codes
    ''' stay unique within the project; with Plan_Num 0 the first draw is accepted.
    ''' </summary>
    Function Return_Project_New_Code() As String
        Dim Result_String As String = ""
        Dim New_OK As Boolean = False
        While New_OK = False
            New_OK = True
            Result_String = Return_Folder_Random_Code()

            ' New_OK is reset to True before each scan and set False on any match, so one
            ' duplicate is enough to force another draw.
            For i = 1 To Plan_Num
                If Plan_List(i).B_CODE = Result_String Then
                    New_OK = False
                End If
            Next
        End While

        Return Result_String

    End Function

    ''' <summary>
    ''' Starts a new project: clears the form lists, plan count, file name and current plan and beam
    ''' IDs, then asks for a .cbd path. Cancelling leaves an empty, unnamed project; otherwise one
    ''' plan with no beams is created, listed and saved at once, which also creates its data folder.
    ''' </summary>
    Sub Project_New()
        frmMain.cboPlan.Items.Clear()
        frmMain.lstBeam.Items.Clear()
        frmMain.Text = "Concrete Beam Design"
        Plan_Num = 0
        SYS_File_Name = ""
        SYS_Current_Plan_ID = 0
        SYS_Current_Beam_ID = 0
        Dim dlg As New SaveFileDialog()

        'You could also have defined filters using the property editor
        'on your FileDialog
        dlg.Filter = "CBD file (*.cbd)|*.cbd"
        dlg.RestoreDirectory = True

        If dlg.ShowDialog <> Windows.Forms.DialogResult.Cancel Then

            SYS_File_Name = dlg.FileName
            Plan_Num = 1
            With Plan_List(1)
                .A_Label = "Tang"
                .B_CODE = Return_Project_New_Code()
                .C_Level = 0
                .D_Beam_Num = 0
            End With
            Relist_Plan_List()
            Project_Save_Ex(SYS_File_Name)

        End If

    End Sub

    ''' <summary>
    ''' Saves to the current file when a name is set; with an empty SYS_File_Name, such as after a
    ''' cancelled new project or a failed open, it falls back to the Save As dialog.
    ''' </summary>
    Sub Project_Save()
        If SYS_File_Name <> "" Then
            Project_Save_Ex(SYS_File_Name)
        Else
            Project_Save_As()
        End If
    End Sub

    ''' <summary>
    ''' Saves the project under a name chosen by the user, then copies each beam's files from the
    ''' folders of the previous name to the matching folders of the new one. The previous name is
    ''' kept in Ori_SYS_File_Name because SYS_File_Name is replaced before copying. Cancelling
    ''' changes nothing.
    ''' </summary>
    Sub Project_Save_As()
        Dim Ori_SYS_File_Name As String
        Ori_SYS_File_Name = SYS_File_Name
        Dim dlg As New SaveFileDialog()

        'You could also have defined filters using the property editor
        'on your FileDialog
        dlg.Filter = "CBD file (*.cbd)|*.cbd"
        dlg.RestoreDirectory = True

        If dlg.ShowDialog <> Windows.Forms.DialogResult.Cancel Then

            SYS_File_Name = dlg.FileName
            ' The lists are written and the new data folder created before any beam files are
            ' copied.
            Project_Save_Ex(SYS_File_Name)

            'COPY FILE List-----------------------------------------------------------------------------------------------------
            For i = 1 To Plan_Num
                Dim Ori_Plan_Full_Folder_Path As String
                ' This path is built from the new SYS_File_Name, so the plan folder is created
                ' under the new project.
                Ori_Plan_Full_Folder_Path = Return_Project_Plan_Folder_Name(SYS_File_Name, i)
                If System.IO.Directory.Exists(Ori_Plan_Full_Folder_Path) = False Then
                    System.IO.Directory.CreateDirectory(Ori_Plan_Full_Folder_Path)
                End If
                For j = 1 To Plan_List(i).D_Beam_Num
                    Dim Ori_Beam_Folder_Path As String
                    ' The source uses the old file name and the target the new one with the same
                    ' plan and beam indices, so beam j of plan i is copied onto beam j of plan i.
                    Ori_Beam_Folder_Path = Return_Project_Beam_Folder_Name(Ori_SYS_File_Name, i, j)

                    Dim Beam_Full_Folder_Path As String
                    Beam_Full_Folder_Path = Return_Project_Beam_Folder_Name(SYS_File_Name, i, j)

                    If System.IO.Directory.Exists(Beam_Full_Folder_Path) = False Then
                        System.IO.Directory.CreateDirectory(Beam_Full_Folder_Path)
                    End If
                    ' The old beam folder must exist, since Directory.GetFiles raises for a
                    ' missing directory. Each file is copied with overwrite True, so saving over
                    ' an existing project replaces files of the same name.
                    For Each newPath As String In IO.Directory.GetFiles(Ori_Beam_Folder_Path)

                        Dim New_Copy_Path = Beam_Full_Folder_Path + "\" + IO.Path.GetFileName(newPath)
                        IO.File.Copy(newPath, New_Copy_Path, True)

                    Next

                Next

            Next


        End If
        'COPY FILE List-----------------------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Writes the project as two random-access files: the chosen file holds Plan_List(1..Plan_Num),
    ''' and cbd.cbd in the project's data folder holds every plan's beams back to back.
    ''' Project_Open_Ex reads them in the same order, so the layout here and there must change
    ''' together.
    ''' </summary>
    Sub Project_Save_Ex(ByVal File_Name As String)
        Dim Full_Folder_Path As String
        'Create Folder
        Full_Folder_Path = Return_Project_Data_Folder_Name(File_Name)
        If System.IO.Directory.Exists(Full_Folder_Path) = False Then
            System.IO.Directory.CreateDirectory(Full_Folder_Path)
        End If

        Dim Full_File_Path As String
        Full_File_Path = Full_Folder_Path + "\cbd.cbd"


        Dim I_File_Name, Full_Path_File_Name As String
        Dim I_FN, I_R As Integer
        I_R = 0
        Full_Path_File_Name = File_Name
        I_FN = FreeFile()
        ' Deleting first matters because Project_Open_Ex reads plans until EOF; records left over
        ' from a longer earlier save would come back as extra plans.
        If System.IO.File.Exists(Full_Path_File_Name) = True Then
            System.IO.File.Delete(Full_Path_File_Name)

        End If
        ' Record length comes from Plan_List(0), an element never written, so every element must
        ' share that fixed size.
        FileOpen(I_FN, Full_Path_File_Name, OpenMode.Random, OpenAccess.Write, , Len(Plan_List(0)))
        For i = 1 To Plan_Num
            FilePut(I_FN, Plan_List(i), i)
        Next
        FileClose(I_FN)

        'beam list
        Full_Path_File_Name = Full_File_Path
        I_FN = FreeFile()
        I_R = 0
        If System.IO.File.Exists(Full_Path_File_Name) = True Then

            System.IO.File.Delete(Full_Path_File_Name)

        End If
        FileOpen(I_FN, Full_Path_File_Name, OpenMode.Random, OpenAccess.Write, , Len(Plan_Beam_List(0, 0)))
        ' Beams are numbered consecutively across plans through I_R. Example: plan 1 with 2 beams
        ' and plan 2 with 1 beam give records 1 and 2 for plan 1 and record 3 for plan 2; the
        ' reader splits them again by each plan's D_Beam_Num.
        For i = 1 To Plan_Num
            For j = 1 To Plan_List(i).D_Beam_Num
                I_R = I_R + 1
                FilePut(I_FN, Plan_Beam_List(i, j), I_R)
            Next
        Next
        FileClose(I_FN)
    End Sub
    ''' <summary>
    ''' Asks for a .cbd file and loads it through Project_Open_Ex. On success the plan list is
    ''' rebuilt on the form and SYS_File_Name is set to the file; on failure an error message box is
    ''' shown.
    ''' </summary>
    Sub Project_Open()
        Dim dlg As New OpenFileDialog()


        'You could also have defined filters using the property editor
        'on your FileDialog
        dlg.Filter = "CBD file (*.cbd)|*.cbd"
        dlg.RestoreDirectory = True
        ' Open_Done starts False by default and is set only by Project_Open_Ex.
        Dim Open_Done As Boolean
        If dlg.ShowDialog <> Windows.Forms.DialogResult.Cancel Then


            Dim File_Name As String
            File_Name = dlg.FileName
            ' Lists are cleared only after a file has been chosen. If reading then fails, the
            ' plan count and SYS_File_Name are cleared, leaving an empty project with no file name.
            frmMain.cboPlan.Items.Clear()
            frmMain.lstBeam.Items.Clear()
            Plan_Num = 0
            SYS_Current_Plan_ID = 0
            SYS_Current_Beam_ID = 0
            ' Plan_Num must be 0 here because Project_Open_Ex appends plans by incrementing it.
            Project_Open_Ex(File_Name, Open_Done)
            If Open_Done = False Then
                Plan_Num = 0
                SYS_File_Name = ""
                MsgBox("Đọc file không thành công!", MsgBoxStyle.Critical, "Thông báo!")
                Exit Sub

            End If

            Relist_Plan_List()
            ' The file name is stored only after a successful read, so later saves and beam folder
            ' lookups use the opened project.
            SYS_File_Name = dlg.FileName

        End If

    End Sub

    ''' <summary>
    ''' Reads the plan file chosen by the user, then the cbd.cbd beam file in its data folder, into
    ''' Plan_List and Plan_Beam_List. Open_Done is set True only when both reads finish; any
    ''' exception closes the handle, sets it False and returns, leaving whatever was already read in
    ''' the lists.
    ''' </summary>
    Sub Project_Open_Ex(ByVal File_Name As String, ByRef Open_Done As Boolean)
        Dim strFullPath As String
        Dim strPathOnly As String
        Dim strArrangeFolder As String

        strFullPath = File_Name
        strPathOnly = strFullPath
        strArrangeFolder = Return_Project_Data_Folder_Name(strPathOnly)

        'Open Plan List
        Dim Plan_File_NAme As String
        Plan_File_NAme = strArrangeFolder + "\cbd.cbd"

        Dim I_File_Name, Full_Path_File_Name As String
        Dim I_FN, I_R As Integer

        Full_Path_File_Name = File_Name
        I_FN = FreeFile()
        Try
            FileOpen(I_FN, Full_Path_File_Name, OpenMode.Random, OpenAccess.Read, , Len(Plan_List(0)))
            ' Plans are counted by reading until EOF, so the plan file carries no explicit count
            ' of its own.
            Do While Not EOF(I_FN)
                Plan_Num = Plan_Num + 1
                FileGet(I_FN, Plan_List(Plan_Num))

            Loop
            FileClose(I_FN)
        Catch ex As Exception
            FileClose(I_FN)
            Open_Done = False
            Exit Sub
        End Try

        'Open Beam List


        Full_Path_File_Name = Plan_File_NAme
        I_FN = FreeFile()
        I_R = 0
        Try
            FileOpen(I_FN, Full_Path_File_Name, OpenMode.Random, OpenAccess.Read, , Len(Plan_Beam_List(0, 0)))
            ' The beam file has no count either: records are taken in sequence, and each plan's
            ' D_Beam_Num, just read from the plan file, decides how many belong to it, matching
            ' the order Project_Save_Ex wrote them.
            For i = 1 To Plan_Num
                For j = 1 To Plan_List(i).D_Beam_Num
                    FileGet(I_FN, Plan_Beam_List(i, j))
                Next

            Next

            FileClose(I_FN)
        Catch ex As Exception
            FileClose(I_FN)
            Open_Done = False
            Exit Sub
        End Try
        Open_Done = True
    End Sub

    ''' <summary>
    ''' Same draw-until-unique loop as Return_Project_New_Code, but checking B_CODE only among the
    ''' beams of plan Plan_ID, so beam codes are unique within that plan.
    ''' </summary>
    Function Return_Beam_New_Code(ByVal Plan_ID As Integer) As String
        Dim Result_String As String = ""
        Dim New_OK As Boolean = False
        While New_OK = False
            New_OK = True
            Result_String = Return_Folder_Random_Code()

            For i = 1 To Plan_List(Plan_ID).D_Beam_Num
                If Plan_Beam_List(Plan_ID, i).B_CODE = Result_String Then
                    New_OK = False
                End If
            Next
        End While

        Return Result_String

    End Function

    ''' <summary>
    ''' Validates and saves the full beam being edited. After Get_Rebar_List it rejects any span
    ''' whose A_SNode has no top or no bottom bars, then, by editor status, checks the beam name is
    ''' unique in the current plan, stores General_Info in Plan_Beam_List, writes the beam's files
    ''' and saves the project. Save_Done is False on any rejection.
    ''' </summary>
    Sub Beam_Full_Save(ByRef Save_Done As Boolean)
        'Check nhap so
        Get_Rebar_List()
        For i = 1 To Span_Num
            ' A span fails when either A_SNode.A_Top.A_n or A_SNode.B_Bottom.A_n is 0; the first
            ' such span stops the save before any list or file is changed.
            If Rebar_List(i).A_SNode.A_Top.A_n = 0 Or Rebar_List(i).A_SNode.B_Bottom.A_n = 0 Then
                MsgBox("Chưa khai báo đầy đủ về cốt thép!", MsgBoxStyle.Critical, "Thông báo!")
                Save_Done = False
                Exit Sub
            End If
        Next


        'Check Final
        Select Case SYS_Beam_Editor_Status
            ' The new-beam check compares against the name text box, trimmed on both sides, so "B1
            ' " and "B1" count as the same name.
            Case SYS_ID_BEAM_EDITOR_STATUS_01_NEW
                'Check Name
                For i = 1 To Plan_List(SYS_Current_Plan_ID).D_Beam_Num
                    If Plan_Beam_List(SYS_Current_Plan_ID, i).A_Label.Trim = frmBeam_Full.txtGEI_Name.Text.Trim Then
                        MsgBox("Tên dầm đã tồn tại!", MsgBoxStyle.Critical, "Thông báo!")
                        frmBeam_Full.tabMain.SelectedIndex = 9
                        frmBeam_Full.txtGEI_Name.SelectAll()
                        frmBeam_Full.txtGEI_Name.Focus()
                        Save_Done = False
                        Exit Sub
                    End If
                Next
                'Save
                Dim New_Beam_ID As Integer
                ' The count is raised before the code is drawn, so Return_Beam_New_Code also scans
                ' the new slot, which already holds General_Info and its B_CODE.
                New_Beam_ID = Plan_List(SYS_Current_Plan_ID).D_Beam_Num + 1
                Plan_List(SYS_Current_Plan_ID).D_Beam_Num = New_Beam_ID
                Plan_Beam_List(SYS_Current_Plan_ID, New_Beam_ID) = General_Info
                ' B_CODE and F_Full_Beam are set after the assignment from General_Info, so the
                ' values set here override those fields.
                Plan_Beam_List(SYS_Current_Plan_ID, New_Beam_ID).B_CODE = Return_Beam_New_Code(SYS_Current_Plan_ID)
                Plan_Beam_List(SYS_Current_Plan_ID, New_Beam_ID).F_Full_Beam = True
                Beam_Full_Save_Ex(SYS_Current_Plan_ID, New_Beam_ID)
            Case SYS_ID_BEAM_EDITOR_STATUS_02_MOD
                'Check Name
                For i = 1 To Plan_List(SYS_Current_Plan_ID).D_Beam_Num
                    ' In modify mode the name comes from General_Info rather than the text box,
                    ' and the beam's own index SYS_Current_Beam_ID is skipped, so keeping the same
                    ' name is allowed.
                    If Plan_Beam_List(SYS_Current_Plan_ID, i).A_Label.Trim = General_Info.A_Label.Trim And i <> SYS_Current_Beam_ID Then
                        MsgBox("Tên dầm đã tồn tại!", MsgBoxStyle.Critical, "Thông báo!")
                        frmBeam_Full.tabMain.SelectedIndex = 9
                        frmBeam_Full.txtGEI_Name.SelectAll()
                        frmBeam_Full.txtGEI_Name.Focus()
                        Save_Done = False
                        Exit Sub
                    End If
                Next
                'Save
                Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID) = General_Info
                Beam_Full_Save_Ex(SYS_Current_Plan_ID, SYS_Current_Beam_ID)
        End Select


        ' Project_Save writes the updated Plan_List and Plan_Beam_List; with no file name yet it
        ' opens the Save As dialog.
        Project_Save()
        Save_Done = True
    End Sub

    ''' <summary>
    ''' Writes each list of the current full beam into its own file in the beam's folder: spans,
    ''' supports, rebar, main and additional bars for bottom and top, stirrups and subpoints. The
    ''' folder is deleted and recreated first, so files from an earlier save, including a section
    ''' beam's cbd.cbd, do not survive.
    ''' </summary>
    Sub Beam_Full_Save_Ex(ByVal Plan_ID As Integer, ByVal Beam_ID As Integer)

        Get_Rebar_List()
        Dim Full_Folder_Path As String
        Full_Folder_Path = Return_Project_Beam_Folder_Name(SYS_File_Name, Plan_ID, Beam_ID)

        If System.IO.Directory.Exists(Full_Folder_Path) = True Then
            System.IO.Directory.Delete(Full_Folder_Path, True)
        End If
        System.IO.Directory.CreateDirectory(Full_Folder_Path)

        Dim Base_Path As String
        Base_Path = Full_Folder_Path + "\"

        Dim Span_File_Path As String
        Span_File_Path = Base_Path + "thy.cbd"

        Dim Support_File_Path As String
        Support_File_Path = Base_Path + "tam.cbd"

        Dim Rebar_File_Path As String
        Rebar_File_Path = Base_Path + "tha.cbd"

        Dim Bar_Main_Bottom_File_Path As String
        Bar_Main_Bottom_File_Path = Base_Path + "vie.cbd"

        Dim Bar_Add_Bottom_File_Path As String
        Bar_Add_Bottom_File_Path = Base_Path + "thu.cbd"

        Dim Bar_Main_Top_File_Path As String
        Bar_Main_Top_File_Path = Base_Path + "lan.cbd"

        Dim Bar_Add_Top_File_Path As String
        Bar_Add_Top_File_Path = Base_Path + "nhi.cbd"

        Dim Stirrup_File_Path As String
        Stirrup_File_Path = Base_Path + "hai.cbd"

        Dim SubPoint_File_Path As String
        SubPoint_File_Path = Base_Path + "min.cbd"

        'SAVE SPAN
        Dim I_FN As Integer
        I_FN = FreeFile()
        I_FN = FreeFile()
        If System.IO.File.Exists(Span_File_Path) = True Then
            System.IO.File.Delete(Span_File_Path)
        End If
        ' Each record length is taken from element 1 of its list, and the writes use explicit
        ' record numbers so record n holds element n.
        Dim My_Span As Span_Info = Span_List(1)
        FileOpen(I_FN, Span_File_Path, OpenMode.Random, OpenAccess.Write, , Len(My_Span))
        For i = 1 To Span_Num
            FilePut(I_FN, Span_List(i), i)
        Next
        FileClose(I_FN)

        'SAVE Support
        I_FN = FreeFile()
        If System.IO.File.Exists(Support_File_Path) = True Then
            System.IO.File.Delete(Support_File_Path)
        End If
        Dim My_Support As Support_Info = Support_List(1)
        FileOpen(I_FN, Support_File_Path, OpenMode.Random, OpenAccess.Write, , Len(My_Support))
        ' Supports run from index 0 to Span_Num, one more than spans, and are stored one record
        ' higher. Example: 3 spans give supports 0 to 3 in records 1 to 4, and Beam_Full_Open_Ex
        ' reads Span_Num + 1 records back into 0 to Span_Num.
        For i = 0 To Span_Num
            FilePut(I_FN, Support_List(i), i + 1)
        Next
        FileClose(I_FN)

        'SAVE Rebar
        I_FN = FreeFile()
        If System.IO.File.Exists(Rebar_File_Path) = True Then
            System.IO.File.Delete(Rebar_File_Path)
        End If
        Dim My_Rebar As Beam_Rebar_Info = Rebar_List(1)
        FileOpen(I_FN, Rebar_File_Path, OpenMode.Random, OpenAccess.Write, , Len(My_Rebar))
        For i = 1 To Span_Num
            FilePut(I_FN, Rebar_List(i), i)
        Next
        FileClose(I_FN)


        'SAVE Bar_Main_Bottom_List
        I_FN = FreeFile()
        If System.IO.File.Exists(Bar_Main_Bottom_File_Path) = True Then
            System.IO.File.Delete(Bar_Main_Bottom_File_Path)
        End If
        Dim My_Bar_Main As Bar_Main_Info = Bar_Main_Bottom_List(1)
        FileOpen(I_FN, Bar_Main_Bottom_File_Path, OpenMode.Random, OpenAccess.Write, , Len(My_Bar_Main))
        ' The bar lists are written with their own counts rather than Span_Num, and the reader
        ' recovers each count by reading to EOF.
        For i = 1 To Bar_Main_Bottom_Num
            FilePut(I_FN, Bar_Main_Bottom_List(i), i)
        Next
        FileClose(I_FN)


        'SAVE Bar_Add_Bottom_List
        I_FN = FreeFile()
        If System.IO.File.Exists(Bar_Add_Bottom_File_Path) = True Then
            System.IO.File.Delete(Bar_Add_Bottom_File_Path)
        End If
        Dim My_Bar_Add As Bar_Add_Info = Bar_Add_Bottom_List(1)
        FileOpen(I_FN, Bar_Add_Bottom_File_Path, OpenMode.Random, OpenAccess.Write, , Len(My_Bar_Add))
        For i = 1 To Bar_Add_Bottom_Num
            FilePut(I_FN, Bar_Add_Bottom_List(i), i)
        Next
        FileClose(I_FN)


        'SAVE Bar_Main_Top_List
        I_FN = FreeFile()
        If System.IO.File.Exists(Bar_Main_Top_File_Path) = True Then
            System.IO.File.Delete(Bar_Main_Top_File_Path)
        End If
        Dim My_Bar_Main_Top As Bar_Main_Info = Bar_Main_Top_List(1)
        FileOpen(I_FN, Bar_Main_Top_File_Path, OpenMode.Random, OpenAccess.Write, , Len(My_Bar_Main_Top))
        For i = 1 To Bar_Main_Top_Num
            FilePut(I_FN, Bar_Main_Top_List(i), i)
        Next
        FileClose(I_FN)


        'SAVE Bar_Add_Top_List
        I_FN = FreeFile()
        If System.IO.File.Exists(Bar_Add_Top_File_Path) = True Then
            System.IO.File.Delete(Bar_Add_Top_File_Path)
        End If
        Dim My_Bar_Add_Top As Bar_Add_Info = Bar_Add_Top_List(1)
        FileOpen(I_FN, Bar_Add_Top_File_Path, OpenMode.Random, OpenAccess.Write, , Len(My_Bar_Add_Top))
        For i = 1 To Bar_Add_Top_Num
            FilePut(I_FN, Bar_Add_Top_List(i), i)
        Next
        FileClose(I_FN)

        'SAVE Stirrup_List
        I_FN = FreeFile()
        If System.IO.File.Exists(Stirrup_File_Path) = True Then
            System.IO.File.Delete(Stirrup_File_Path)
        End If
        Dim My_Stirrup_Info As Stirrup_Info = Stirrup_List(1)
        FileOpen(I_FN, Stirrup_File_Path, OpenMode.Random, OpenAccess.Write, , Len(My_Stirrup_Info))
        ' Stirrups are one per span, so the reader uses Span_Num for this file instead of EOF.
        For i = 1 To Span_Num
            FilePut(I_FN, Stirrup_List(i), i)
        Next
        FileClose(I_FN)

        'SAVE SubPoint
        I_FN = FreeFile()
        Dim I_R As Integer
        I_R = 0
        If System.IO.File.Exists(SubPoint_File_Path) = True Then
            System.IO.File.Delete(SubPoint_File_Path)
        End If
        Dim My_SubPoint_Info As SubPoint_Info = SubPoint_List(1, 1)
        FileOpen(I_FN, SubPoint_File_Path, OpenMode.Random, OpenAccess.Write, , Len(My_SubPoint_Info))
        ' Subpoints are flattened span by span through I_R, span i contributing
        ' Span_List(i).D_SubPoint_Num records. Example: 2 and 3 subpoints give records 1 to 2 for
        ' span 1 and 3 to 5 for span 2.
        For i = 1 To Span_Num
            For j = 1 To Span_List(i).D_SubPoint_Num
                I_R = I_R + 1
                FilePut(I_FN, SubPoint_List(i, j), I_R)
            Next
        Next
        FileClose(I_FN)

    End Sub

    ''' <summary>
    ''' Loads a full beam's files back into the global lists in the order Beam_Full_Save_Ex wrote
    ''' them. The span file is read first because its record count fixes Span_Num, which the
    ''' support, rebar, stirrup and subpoint reads depend on. Any failure closes the handle, sets
    ''' Open_Done False and returns; lists read before the failing step have already been replaced.
    ''' </summary>
    Sub Beam_Full_Open_Ex(ByVal Plan_ID As Integer, ByVal Beam_ID As Integer, ByRef Open_Done As Boolean)


        Dim Full_Folder_Path As String
        Full_Folder_Path = Return_Project_Beam_Folder_Name(SYS_File_Name, Plan_ID, Beam_ID)

        If System.IO.Directory.Exists(Full_Folder_Path) = False Then
            System.IO.Directory.CreateDirectory(Full_Folder_Path)
        End If


        Dim Base_Path As String
        Base_Path = Full_Folder_Path + "\"

        Dim Span_File_Path As String
        Span_File_Path = Base_Path + "thy.cbd"


        Dim Support_File_Path As String
        Support_File_Path = Base_Path + "tam.cbd"

        Dim Rebar_File_Path As String
        Rebar_File_Path = Base_Path + "tha.cbd"

        Dim Bar_Main_Bottom_File_Path As String
        Bar_Main_Bottom_File_Path = Base_Path + "vie.cbd"

        Dim Bar_Add_Bottom_File_Path As String
        Bar_Add_Bottom_File_Path = Base_Path + "thu.cbd"

        Dim Bar_Main_Top_File_Path As String
        Bar_Main_Top_File_Path = Base_Path + "lan.cbd"

        Dim Bar_Add_Top_File_Path As String
        Bar_Add_Top_File_Path = Base_Path + "nhi.cbd"

        Dim Stirrup_File_Path As String
        Stirrup_File_Path = Base_Path + "hai.cbd"

        Dim SubPoint_File_Path As String
        SubPoint_File_Path = Base_Path + "min.cbd"


        'Span
        Dim I_FN As Integer
        I_FN = FreeFile()
        ' Span_Num is reset before the EOF loop, which increments it once per record read.
        Span_Num = 0
        Dim My_Span As Span_Info

        Try
            FileOpen(I_FN, Span_File_Path, OpenMode.Random, OpenAccess.Read, , Len(My_Span))
            Do While Not EOF(I_FN)
                Span_Num = Span_Num + 1
                FileGet(I_FN, Span_List(Span_Num))
            Loop
            FileClose(I_FN)
        Catch ex As Exception
            FileClose(I_FN)
            Open_Done = False
            Exit Sub
        End Try

        'Support

        Dim My_Support As Support_Info

        Try
            I_FN = FreeFile()
            FileOpen(I_FN, Support_File_Path, OpenMode.Random, OpenAccess.Read, , Len(My_Support))

            ' Span_Num + 1 support records are read into indices 0 to Span_Num, mirroring the
            ' one-higher record numbers used when saving.
            For i = 0 To Span_Num
                FileGet(I_FN, Support_List(i))
            Next

            FileClose(I_FN)
        Catch ex As Exception
            FileClose(I_FN)
            Open_Done = False
            Exit Sub
        End Try


        'Rebar

        I_FN = FreeFile()
        Dim My_Rebar As Beam_Rebar_Info
        Try
            FileOpen(I_FN, Rebar_File_Path, OpenMode.Random, OpenAccess.Read, , Len(My_Rebar))

            For i = 1 To Span_Num
                FileGet(I_FN, Rebar_List(i))
            Next

            FileClose(I_FN)
        Catch ex As Exception
            FileClose(I_FN)
            Open_Done = False
            Exit Sub
        End Try

        'MainBottom
        I_FN = FreeFile()
        Dim My_Bar_Main As Bar_Main_Info
        Bar_Main_Bottom_Num = 0
        Try
            FileOpen(I_FN, Bar_Main_Bottom_File_Path, OpenMode.Random, OpenAccess.Read, , Len(My_Bar_Main))
            ' Each bar list's count is reset before its loop and rebuilt from the number of
            ' records before EOF.
            Do While Not EOF(I_FN)
                Bar_Main_Bottom_Num = Bar_Main_Bottom_Num + 1
                FileGet(I_FN, Bar_Main_Bottom_List(Bar_Main_Bottom_Num))
            Loop

            FileClose(I_FN)
        Catch ex As Exception
            FileClose(I_FN)
            Open_Done = False
            Exit Sub
        End Try


        'AddBottom
        I_FN = FreeFile()
        Dim My_Bar_Add As Bar_Add_Info
        Bar_Add_Bottom_Num = 0
        Try
            FileOpen(I_FN, Bar_Add_Bottom_File_Path, OpenMode.Random, OpenAccess.Read, , Len(My_Bar_Add))
            Do While Not EOF(I_FN)
                Bar_Add_Bottom_Num = Bar_Add_Bottom_Num + 1
                FileGet(I_FN, Bar_Add_Bottom_List(Bar_Add_Bottom_Num))
            Loop

            FileClose(I_FN)
        Catch ex As Exception
            FileClose(I_FN)
            Open_Done = False
            Exit Sub
        End Try

        'MainTop
        I_FN = FreeFile()
        Bar_Main_Top_Num = 0
        Try
            ' The top lists reuse the Len of My_Bar_Main and My_Bar_Add because they share the
            ' Bar_Main_Info and Bar_Add_Info types with the bottom lists.
            FileOpen(I_FN, Bar_Main_Top_File_Path, OpenMode.Random, OpenAccess.Read, , Len(My_Bar_Main))
            Do While Not EOF(I_FN)
                Bar_Main_Top_Num = Bar_Main_Top_Num + 1
                FileGet(I_FN, Bar_Main_Top_List(Bar_Main_Top_Num))
            Loop

            FileClose(I_FN)
        Catch ex As Exception
            FileClose(I_FN)
            Open_Done = False
            Exit Sub
        End Try

        'AddTop
        I_FN = FreeFile()
        Bar_Add_Top_Num = 0
        Try
            FileOpen(I_FN, Bar_Add_Top_File_Path, OpenMode.Random, OpenAccess.Read, , Len(My_Bar_Add))
            Do While Not EOF(I_FN)
                Bar_Add_Top_Num = Bar_Add_Top_Num + 1
                FileGet(I_FN, Bar_Add_Top_List(Bar_Add_Top_Num))
            Loop

            FileClose(I_FN)
        Catch ex As Exception
            FileClose(I_FN)
            Open_Done = False
            Exit Sub
        End Try

        'stirrup
        I_FN = FreeFile()
        Dim My_Stirrup_Info As Stirrup_Info
        Try
            FileOpen(I_FN, Stirrup_File_Path, OpenMode.Random, OpenAccess.Read, , Len(My_Stirrup_Info))
            For i = 1 To Span_Num
                FileGet(I_FN, Stirrup_List(i))
            Next
            FileClose(I_FN)
        Catch ex As Exception
            FileClose(I_FN)
            Open_Done = False
            Exit Sub
        End Try

        'SubPoint
        I_FN = FreeFile()
        I_FN = FreeFile()
        Dim My_SubPoint_Info As SubPoint_Info
        Try
            FileOpen(I_FN, SubPoint_File_Path, OpenMode.Random, OpenAccess.Read, , Len(My_SubPoint_Info))
            ' Each span's D_SubPoint_Num, read from the span file, decides how many sequential
            ' records belong to it, so this file must be read after the spans.
            For i = 1 To Span_Num
                For j = 1 To Span_List(i).D_SubPoint_Num
                    FileGet(I_FN, SubPoint_List(i, j))
                Next
            Next
            FileClose(I_FN)
        Catch ex As Exception
            FileClose(I_FN)
            Open_Done = False
            Exit Sub
        End Try
        Open_Done = True
    End Sub

    ''' <summary>
    ''' Copies the section beam editor's fields into General_Info and Beam_Section_Total_Info,
    ''' checks the beam name is unique in the current plan, stores General_Info in Plan_Beam_List,
    ''' writes the single section record and saves the project. Save_Done is False only when the
    ''' name is already taken.
    ''' </summary>
    Sub Beam_Section_Save(ByRef Save_Done As Boolean)
        'Main Info
        With frmBeam_Section
            General_Info.A_Label = .txtName.Text
            General_Info.C_Quantity = .txtQuantity.Text
            General_Info.D_EL = .txtEL.Text
            ' An empty axis label only clears B_Enable; A_Axis_Label keeps its earlier value.
            If .txtAxisLabel.Text <> "" Then
                General_Info.E_Axis_Label.A_Axis_Label = .txtAxisLabel.Text
                General_Info.E_Axis_Label.B_Enable = True
            Else
                General_Info.E_Axis_Label.B_Enable = False
            End If

            ' F_Full_Beam is set False here, while Beam_Full_Save sets it True, so the flag
            ' records which save path wrote the beam.
            General_Info.F_Full_Beam = False

            'Beam Section
            Beam_Section_Total_Info.A_SectionNum = .cboSectionNum.SelectedIndex + 1
            Beam_Section_Total_Info.B_L = .txtL.Text
            Beam_Section_Total_Info.C_Section.A_B = .txtB.Text
            Beam_Section_Total_Info.C_Section.B_H = .txtH.Text
            Beam_Section_Total_Info.C_Section.C_Dx = .txtDx.Text
            ' Val reads the leading number and returns 0 for empty or non-numeric text, so txtHF1
            ' of "" or "0" disables the left slab while "120" enables it; B_Hf and C_Cf are stored
            ' either way.
            If Val(.txtHF1.Text) = 0 Then
                Beam_Section_Total_Info.D_Slab.A_Left.A_Enable = False
            Else
                Beam_Section_Total_Info.D_Slab.A_Left.A_Enable = True
            End If

            Beam_Section_Total_Info.D_Slab.A_Left.B_Hf = .txtHF1.Text
            Beam_Section_Total_Info.D_Slab.A_Left.C_Cf = .txtCF1.Text
            If Val(.txtHF2.Text) = 0 Then
                Beam_Section_Total_Info.D_Slab.B_Right.A_Enable = False
            Else
                Beam_Section_Total_Info.D_Slab.B_Right.A_Enable = True
            End If
            Beam_Section_Total_Info.D_Slab.B_Right.B_Hf = .txtHF2.Text
            Beam_Section_Total_Info.D_Slab.B_Right.C_Cf = .txtCF2.Text

            'Rebar
            Beam_Section_Total_Info.E_Bar_Main_Top.B_Fi = .cboMainTopFi.SelectedItem
            Beam_Section_Total_Info.E_Bar_Main_Top.C_Quantity = .cboMainTopQuantity.SelectedItem
            Beam_Section_Total_Info.F_Bar_Main_Bottom.B_Fi = .cboMainBottomFi.SelectedItem
            Beam_Section_Total_Info.F_Bar_Main_Bottom.C_Quantity = .cboMainBottomQuantity.SelectedItem
            ' An unchecked additional-bar option sets only C_Quantity to 0; B_Fi keeps its
            ' previous value.
            If .chkATM.Checked = True Then
                Beam_Section_Total_Info.G_Bar_Add_Top_M.B_Fi = .cboATM_Fi.SelectedItem
                Beam_Section_Total_Info.G_Bar_Add_Top_M.C_Quantity = .cboATM_Quantity.SelectedItem
            Else
                Beam_Section_Total_Info.G_Bar_Add_Top_M.C_Quantity = 0
            End If

            If .chkATK.Checked = True Then
                Beam_Section_Total_Info.H_Bar_Add_Top_K.B_Fi = .cboATK_Fi.SelectedItem
                Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity = .cboATK_Quantity.SelectedItem
            Else
                Beam_Section_Total_Info.H_Bar_Add_Top_K.C_Quantity = 0
            End If

            If .chkABK.Checked = True Then
                Beam_Section_Total_Info.I_Bar_Add_Bottom_K.B_Fi = .cboABK_Fi.SelectedItem
                Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity = .cboABK_Quantity.SelectedItem
            Else
                Beam_Section_Total_Info.I_Bar_Add_Bottom_K.C_Quantity = 0
            End If


            'stirrup
            Beam_Section_Total_Info.M_Stirrup.B_Fi = .cboSTI_Fi.SelectedItem
            Beam_Section_Total_Info.M_Stirrup.D_A1 = .txtSTI_A1.Text
            Beam_Section_Total_Info.M_Stirrup.E_A2 = .txtSTI_A2.Text
            ' The stirrup type is stored as an ID looked up from the selected name, and
            ' Q_BarCapacity_ID below is looked up from txtB's text.
            Beam_Section_Total_Info.M_Stirrup.F_Type_ID = Return_STI_TYPE_ID_by_Name(.cboSTI_Type.SelectedItem)


            'Bar Capacity ID
            Beam_Section_Total_Info.Q_BarCapacity_ID = Return_BarCapacity_ID_by_B(.txtB.Text)

        End With


        'Check Final
        Select Case SYS_Beam_Editor_Status
            Case SYS_ID_BEAM_EDITOR_STATUS_01_NEW
                'Check Name
                For i = 1 To Plan_List(SYS_Current_Plan_ID).D_Beam_Num
                    ' Unlike Beam_Full_Save, both branches here compare against the text box,
                    ' trimmed on both sides.
                    If Plan_Beam_List(SYS_Current_Plan_ID, i).A_Label.Trim = frmBeam_Section.txtName.Text.Trim Then
                        MsgBox("Tên dầm đã tồn tại!", MsgBoxStyle.Critical, "Thông báo!")
                        frmBeam_Section.txtName.SelectAll()
                        frmBeam_Section.txtName.Focus()
                        Save_Done = False
                        Exit Sub
                    End If
                Next
                'Save
                Dim New_Beam_ID As Integer
                New_Beam_ID = Plan_List(SYS_Current_Plan_ID).D_Beam_Num + 1
                Plan_List(SYS_Current_Plan_ID).D_Beam_Num = New_Beam_ID
                Plan_Beam_List(SYS_Current_Plan_ID, New_Beam_ID) = General_Info
                ' As in Beam_Full_Save, the count is raised before the code is drawn, so the new
                ' slot takes part in the uniqueness scan; F_Full_Beam is not set here because
                ' General_Info already carries False.
                Plan_Beam_List(SYS_Current_Plan_ID, New_Beam_ID).B_CODE = Return_Beam_New_Code(SYS_Current_Plan_ID)
                Beam_Section_Save_Ex(SYS_Current_Plan_ID, New_Beam_ID)
            Case SYS_ID_BEAM_EDITOR_STATUS_02_MOD
                'Check Name
                For i = 1 To Plan_List(SYS_Current_Plan_ID).D_Beam_Num
                    If Plan_Beam_List(SYS_Current_Plan_ID, i).A_Label.Trim = frmBeam_Section.txtName.Text.Trim And i <> SYS_Current_Beam_ID Then
                        MsgBox("Tên dầm đã tồn tại!", MsgBoxStyle.Critical, "Thông báo!")
                        frmBeam_Section.txtName.SelectAll()
                        frmBeam_Section.txtName.Focus()
                        Save_Done = False
                        Exit Sub
                    End If
                Next
                'Save
                Plan_Beam_List(SYS_Current_Plan_ID, SYS_Current_Beam_ID) = General_Info
                Beam_Section_Save_Ex(SYS_Current_Plan_ID, SYS_Current_Beam_ID)
        End Select


        ' Saving the project after the section file keeps the beam list on disk in step with the
        ' new or changed entry.
        Project_Save()
        Save_Done = True

    End Sub

    ''' <summary>
    ''' Writes Beam_Section_Total_Info as the single record of cbd.cbd in the beam's folder. Unlike
    ''' Beam_Full_Save_Ex the folder is not cleared, so files it already holds are kept.
    ''' </summary>
    Sub Beam_Section_Save_Ex(ByVal Plan_ID As Integer, ByVal Beam_ID As Integer)

        Dim Full_Folder_Path As String
        Full_Folder_Path = Return_Project_Beam_Folder_Name(SYS_File_Name, Plan_ID, Beam_ID)
        If System.IO.Directory.Exists(Full_Folder_Path) = False Then
            System.IO.Directory.CreateDirectory(Full_Folder_Path)
        End If


        Dim Full_File_Path As String
        Full_File_Path = Full_Folder_Path + "\" + "cbd.cbd"

        'SAVE Shape
        Dim I_FN As Integer
        I_FN = FreeFile()
        If System.IO.File.Exists(Full_File_Path) = True Then
            System.IO.File.Delete(Full_File_Path)
        End If

        FileOpen(I_FN, Full_File_Path, OpenMode.Random, OpenAccess.Write, , Len(Beam_Section_Total_Info))
        FilePut(I_FN, Beam_Section_Total_Info, 1)
        FileClose(I_FN)

    End Sub
    ''' <summary>
    ''' Reads the single section record back into Beam_Section_Total_Info and sets Open_Done True on
    ''' success; a read failure closes the handle, sets it False and returns.
    ''' </summary>
    Sub Beam_Section_Open_Ex(ByVal Plan_ID As Integer, ByVal Beam_ID As Integer, ByRef Open_Done As Boolean)


        Dim Full_Folder_Path As String
        Full_Folder_Path = Return_Project_Beam_Folder_Name(SYS_File_Name, Plan_ID, Beam_ID)
        If System.IO.Directory.Exists(Full_Folder_Path) = False Then
            System.IO.Directory.CreateDirectory(Full_Folder_Path)
        End If


        Dim Full_File_Path As String
        Full_File_Path = Full_Folder_Path + "\" + "cbd.cbd"


        Dim I_FN As Integer
        I_FN = FreeFile()
        Try
            FileOpen(I_FN, Full_File_Path, OpenMode.Random, OpenAccess.Read, , Len(Beam_Section_Total_Info))
            FileGet(I_FN, Beam_Section_Total_Info)
            FileClose(I_FN)
        Catch ex As Exception
            FileClose(I_FN)
            Open_Done = False
            Exit Sub
        End Try


        Open_Done = True

    End Sub


End Module
