''' <summary>
''' Persists the program's settings and reads project and beam data, all through VB random-access
''' files whose record size is the Len of the structure being read or written. Settings move in both
''' directions between one SYS_Config record in Data\cbd5.arx, in the executable's folder, and the
''' shared SYS_ variables, with built-in defaults when that file is missing or unreadable. Opening a
''' project first fills Plan_Num and Plan_List from the chosen .cbd file, then Plan_Beam_List from
''' cbd.cbd in the project's data folder, and stores the path in SYS_File_Name only on success. The
''' two beam loaders find a beam's folder from SYS_File_Name, so they need a successful project open
''' first, and they report their result through Open_Done.
''' </summary>
Module molFile
    ''' <summary>
    ''' Reads the settings record into SYS_Config and copies each field into its SYS_ variable. If
    ''' the file is absent, or reading or copying throws, the variables get fixed defaults instead.
    ''' A file that fails to read is deleted so that the next Save_Config_Info writes a fresh one.
    ''' The defaults are not written to disk here.
    ''' </summary>
    Sub Load_Config_Info()
        Dim Program_Path As String
        Dim File_Name As String
        Dim File_Num As Integer

        'Kiểm tra file dữ liệu
        Program_Path = System.Reflection.Assembly.GetExecutingAssembly.Location()
        Program_Path = System.IO.Path.GetDirectoryName(Program_Path)
        ' GetDirectoryName returns the folder without a trailing separator except at a drive root,
        ' so the backslash is added only when missing. For example, a folder ending in "\bin"
        ' becomes "...\bin\" and the settings file resolves to "...\bin\Data\cbd5.arx".
        If Right(Program_Path, 1) <> "\" Then Program_Path = Program_Path + "\"
        File_Name = Program_Path + "Data\cbd5.arx"
        File_Num = FreeFile()
        If System.IO.File.Exists(File_Name) = True Then
            'Load dữ liệu
            Try
                ' The record length is Len(SYS_Config), so the file must have been written with
                ' the same structure layout. If the layout changes, the read either fails (and the
                ' file is deleted below) or puts bytes into the wrong fields.
                FileOpen(File_Num, File_Name, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(SYS_Config))
                ' Record number -1 reads at the current position, which right after opening is the
                ' first record, the one Save_Config_Info writes.
                FileGet(File_Num, SYS_Config, -1)
                FileClose(File_Num)
                'Chép dữ liệu
                With SYS_Config
                    SYS_Bar_Lov_Top = .A_Config_Lo.A_Lov_Top
                    SYS_Bar_Lov_Bottom = .A_Config_Lo.B_Lov_Bottom
                    SYS_Bar_Loc_Top = .A_Config_Lo.C_Loc_Top
                    SYS_Bar_Loc_Bottom = .A_Config_Lo.D_Loc_Bottom
                    SYS_Bar_Lod_Top = .A_Config_Lo.E_Lod_Top
                    SYS_Bar_Lod_Bottom = .A_Config_Lo.F_Lod_Bottom
                    SYS_Bar_Lo_Add = .A_Config_Lo.G_Lo_Add
                    SYS_CACH_TINH_NEO = .A_Config_Lo.H_Cach_tinh_neo

                    SYS_CONKE_Fi = .B_Config_Typical.A_CONKE_Fi
                    SYS_CONKE_A1 = .B_Config_Typical.B_CONKE_A
                    SYS_Bar_Typical_Top_Fi = .B_Config_Typical.C_Typical_Top_Fi
                    SYS_Bar_Typical_Top_Len = .B_Config_Typical.D_Typical_Top_Len
                    SYS_Bar_Typical_Mid_Fi = .B_Config_Typical.E_Typical_Mid_Fi
                    SYS_Bar_Typical_Mid_A = .B_Config_Typical.F_Typical_Mid_A
                    SYS_Bar_Typical_Mid_Len = .B_Config_Typical.G_Typical_Mid_Len
                    SYS_Bar_Typical_Mid_Stirrup_Fi = .B_Config_Typical.H_Typical_Mid_Stirrup_Fi
                    SYS_Bar_Typical_Mid_Stirrup_A = .B_Config_Typical.I_Typical_Mid_Stirrup_A
                    SYS_STIRRUP_SUB_Fi = .B_Config_Typical.K_Stirrup_Sub_Fi
                    SYS_STIRRUP_SUB_A = .B_Config_Typical.L_Stirrup_Sub_A
                    SYS_Bar_Div_Bottom = .B_Config_Typical.M_Typical_Bar_Div_Bottom
                    SYS_Bar_Div_Top_1 = .B_Config_Typical.N_Typical_Bar_Div_Top_1
                    SYS_Bar_Div_Top_2 = .B_Config_Typical.O_Typical_Bar_Div_Top_2
                    SYS_Bar_Div_Top_3 = .B_Config_Typical.P_Typical_Bar_Div_Top_3
                    SYS_Hoop_Lenght_Min = .B_Config_Typical.Q_Hoop_Min_Len
                    ' The file stores the negated flag. R_No_ConKe True gives SYS_CONKE_ENABLE
                    ' False, which matches the Not applied in Save_Config_Info.
                    SYS_CONKE_ENABLE = .B_Config_Typical.R_No_ConKe = False

                    SYS_TK_Chieu_dai_noi_chong = .C_Config_Thong_ke.A_Chieu_dai_noi_chong
                    SYS_TK_Tru_BT_San = .C_Config_Thong_ke.B_The_tich_tru_San

                    SYS_Draw_Scale = .D_Config_MISC.A_Ty_le_mat_cat_doc
                    SYS_MISC_ASymbol = .D_Config_MISC.B_A_Symbol
                    SYS_Bar_Ao = .D_Config_MISC.C_Lop_be_tong_norlazo_ve

                    SYS_Bar_Typical_Mid_H = .B_Config_Typical.E_Typical_Mid_H
                End With
                ' This Exit Sub is what keeps the loaded values. Falling through would overwrite
                ' every one of them with the defaults below.
                Exit Sub
            Catch ex As Exception
                ' On a read or copy error the handle is closed and the file removed, then control
                ' drops into the defaults. If the delete itself throws, that exception is not
                ' caught here and leaves this sub.
                FileClose(File_Num)
                System.IO.File.Delete(File_Name)
            End Try
        End If

        '======================================================================================================
        'Thiết lập giá trị mặc định
        '======================================================================================================
        SYS_Bar_Lov_Top = 30
        ' These defaults are used whenever the file is missing or unreadable. Each one pairs with
        ' a field in the copy block above and in Save_Config_Info, so a new setting has to be
        ' added in all three places.
        SYS_Bar_Lov_Bottom = 30
        SYS_Bar_Loc_Top = 30
        SYS_Bar_Loc_Bottom = 20
        SYS_Bar_Lod_Top = 30
        SYS_Bar_Lod_Bottom = 20
        SYS_Bar_Lo_Add = 10
        SYS_CACH_TINH_NEO = 2

        SYS_CONKE_Fi = 25
        SYS_CONKE_A1 = 2000
        SYS_Bar_Typical_Top_Fi = 14
        SYS_Bar_Typical_Top_Len = 400
        SYS_Bar_Typical_Mid_Fi = 14
        SYS_Bar_Typical_Mid_A = 400
        SYS_Bar_Typical_Mid_Len = 100
        SYS_Bar_Typical_Mid_Stirrup_Fi = 8
        SYS_Bar_Typical_Mid_Stirrup_A = 600
        SYS_STIRRUP_SUB_Fi = 8
        SYS_STIRRUP_SUB_A = 600
        SYS_Bar_Div_Bottom = 8
        SYS_Bar_Div_Top_1 = 3
        SYS_Bar_Div_Top_2 = 4
        SYS_Bar_Div_Top_3 = 5
        SYS_Hoop_Lenght_Min = 150
        ' A default of True corresponds to R_No_ConKe False in a saved record.
        SYS_CONKE_ENABLE = True

        SYS_TK_Chieu_dai_noi_chong = 30
        SYS_TK_Tru_BT_San = True

        SYS_Draw_Scale = 25
        SYS_MISC_ASymbol = "a"
        SYS_Bar_Ao = 25

        SYS_Bar_Typical_Mid_H = 600
    End Sub

    ''' <summary>
    ''' Writes the current SYS_ settings as a single SYS_Config record that replaces the whole file.
    ''' The copy below is the inverse of the one in Load_Config_Info, field for field, so a value
    ''' saved here loads back unchanged.
    ''' </summary>
    Sub Save_Config_Info()
        Dim Program_Path As String
        Dim File_Name As String
        Dim File_Num As Integer

        '======================================================================================================
        'Chép dữ liệu
        '======================================================================================================
        With SYS_Config
            .A_Config_Lo.A_Lov_Top = SYS_Bar_Lov_Top
            .A_Config_Lo.B_Lov_Bottom = SYS_Bar_Lov_Bottom
            .A_Config_Lo.C_Loc_Top = SYS_Bar_Loc_Top
            .A_Config_Lo.D_Loc_Bottom = SYS_Bar_Loc_Bottom
            .A_Config_Lo.E_Lod_Top = SYS_Bar_Lod_Top
            .A_Config_Lo.F_Lod_Bottom = SYS_Bar_Lod_Bottom
            .A_Config_Lo.G_Lo_Add = SYS_Bar_Lo_Add
            .A_Config_Lo.H_Cach_tinh_neo = SYS_CACH_TINH_NEO

            .B_Config_Typical.A_CONKE_Fi = SYS_CONKE_Fi
            .B_Config_Typical.B_CONKE_A = SYS_CONKE_A1
            .B_Config_Typical.C_Typical_Top_Fi = SYS_Bar_Typical_Top_Fi
            .B_Config_Typical.D_Typical_Top_Len = SYS_Bar_Typical_Top_Len
            .B_Config_Typical.E_Typical_Mid_Fi = SYS_Bar_Typical_Mid_Fi
            .B_Config_Typical.F_Typical_Mid_A = SYS_Bar_Typical_Mid_A
            .B_Config_Typical.G_Typical_Mid_Len = SYS_Bar_Typical_Mid_Len
            .B_Config_Typical.H_Typical_Mid_Stirrup_Fi = SYS_Bar_Typical_Mid_Stirrup_Fi
            .B_Config_Typical.I_Typical_Mid_Stirrup_A = SYS_Bar_Typical_Mid_Stirrup_A
            .B_Config_Typical.K_Stirrup_Sub_Fi = SYS_STIRRUP_SUB_Fi
            .B_Config_Typical.L_Stirrup_Sub_A = SYS_STIRRUP_SUB_A
            .B_Config_Typical.M_Typical_Bar_Div_Bottom = SYS_Bar_Div_Bottom
            .B_Config_Typical.N_Typical_Bar_Div_Top_1 = SYS_Bar_Div_Top_1
            .B_Config_Typical.O_Typical_Bar_Div_Top_2 = SYS_Bar_Div_Top_2
            .B_Config_Typical.P_Typical_Bar_Div_Top_3 = SYS_Bar_Div_Top_3
            .B_Config_Typical.Q_Hoop_Min_Len = SYS_Hoop_Lenght_Min
            ' Inverted on write so that the "= False" test in Load_Config_Info restores the same
            ' value.
            .B_Config_Typical.R_No_ConKe = Not SYS_CONKE_ENABLE

            .C_Config_Thong_ke.A_Chieu_dai_noi_chong = SYS_TK_Chieu_dai_noi_chong
            .C_Config_Thong_ke.B_The_tich_tru_San = SYS_TK_Tru_BT_San

            .D_Config_MISC.A_Ty_le_mat_cat_doc = SYS_Draw_Scale
            .D_Config_MISC.B_A_Symbol = SYS_MISC_ASymbol
            .D_Config_MISC.C_Lop_be_tong_norlazo_ve = SYS_Bar_Ao

            .B_Config_Typical.E_Typical_Mid_H = SYS_Bar_Typical_Mid_H
        End With

        '======================================================================================================
        'Xem file dữ liệu có tồn tai không?
        '======================================================================================================
        Program_Path = System.Reflection.Assembly.GetExecutingAssembly.Location()
        Program_Path = System.IO.Path.GetDirectoryName(Program_Path)
        If Right(Program_Path, 1) <> "\" Then Program_Path = Program_Path + "\"

        '======================================================================================================
        'Đòi file cũ đi
        '======================================================================================================
        File_Name = Program_Path + "Data\cbd5.arx"
        File_Num = FreeFile()
        ' The old file is deleted before writing because putting record 1 into an existing random
        ' file would not shorten it. After the delete, the file holds exactly one record. If the
        ' delete throws, a message box is shown and nothing is written, so the old file stays as
        ' it was.
        If System.IO.File.Exists(File_Name) = True Then
            Try
                System.IO.File.Delete(File_Name)
            Catch ex As Exception
                MsgBox("Không tìm thấy file 'Data\cbd5.arx'", vbOKOnly + vbCritical, "Thông báo")
                Exit Sub
            End Try
        End If
        '======================================================================================================
        'Ghi dữ liệu
        '======================================================================================================
        FileOpen(File_Num, File_Name, OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(SYS_Config))
        FilePut(File_Num, SYS_Config, 1)
        FileClose(File_Num)
    End Sub

    ''' <summary>
    ''' Asks the user for a .cbd file and loads it through Project_Open_Ex. Cancelling returns
    ''' without setting Open_Done, so the caller sees whatever value it passed in.
    ''' </summary>
    Sub Project_Open(ByRef Open_Done As Boolean)
        '======================================================================================================
        '>>>Lay ten file
        '======================================================================================================
        Dim OpenFileDialog1 As New OpenFileDialog()
        Dim File_Name As String

        ' Only files with the .cbd extension are offered. RestoreDirectory puts the process's
        ' current directory back after the dialog closes.
        OpenFileDialog1.Filter = "File CBD (*.cbd)|*.cbd"
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog = DialogResult.Cancel Then Exit Sub

        '======================================================================================================
        '>>>Doc du lieu
        '======================================================================================================
        File_Name = OpenFileDialog1.FileName
        ' Project_Open_Ex adds to Plan_Num rather than resetting it, so Plan_Num must be zero
        ' before the call. Otherwise the new plans would be counted and stored after the previous
        ' project's.
        Plan_Num = 0
        Project_Open_Ex(File_Name, Open_Done)

        '======================================================================================================
        '>>>Kham benh
        '======================================================================================================
        If Open_Done = False Then
            MsgBox("Đọc file không thành công!", vbOKOnly + vbCritical, "Thông báo")
        Else
            ' SYS_File_Name changes only after a fully successful load. Beam_Full_Open_Ex and
            ' Beam_Section_Open_Ex derive beam folders from it, so after a failed open they still
            ' point at the previously opened project.
            SYS_File_Name = OpenFileDialog1.FileName
        End If
    End Sub

    ''' <summary>
    ''' Loads a project in two passes: the plan records from File_Name, then the beam records of all
    ''' plans from cbd.cbd in the folder returned by Return_Project_Data_Folder_Name. Open_Done is
    ''' set False at the first failure and True only after both passes. After a failure, Plan_Num
    ''' and the lists may hold a mix of new and old records.
    ''' </summary>
    Sub Project_Open_Ex(File_Name As String, ByRef Open_Done As Boolean)
        Dim Project_Folder As String, File_Num As Integer

        ' The folder is taken from the project path before File_Name is reused for the beam file.
        Project_Folder = Return_Project_Data_Folder_Name(File_Name)

        '======================================================================================================
        'Lay thong tin Plan_List
        '======================================================================================================
        File_Num = FreeFile()
        Try
            ' Plan_List(0) only sizes the record. Plans are stored from index 1 up.
            FileOpen(File_Num, File_Name, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Plan_List(0)))
            ' Plan_Num ends up as the number of records in the project file, one per plan.
            Do While Not EOF(File_Num)
                Plan_Num = Plan_Num + 1
                ' Plan_Num is increased before the read, so the first record lands in
                ' Plan_List(1). For example, a file of 3 records, with Plan_Num starting at 0,
                ' leaves Plan_Num = 3 and fills Plan_List(1) to Plan_List(3).
                FileGet(File_Num, Plan_List(Plan_Num), -1)
            Loop
            FileClose(File_Num)
        Catch ex As Exception
            FileClose(File_Num)
            Open_Done = False
            Exit Sub
        End Try

        '======================================================================================================
        'Lay thong tin Plan_Beam_List
        '======================================================================================================
        File_Name = Project_Folder + "\cbd.cbd"
        File_Num = FreeFile()
        Try
            ' Plan_Beam_List(0, 0) only sizes the record. Beams are stored at (plan, 1 to
            ' D_Beam_Num).
            FileOpen(File_Num, File_Name, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Plan_Beam_List(0, 0)))
            ' cbd.cbd holds no counts of its own: beam records are read in plan order, D_Beam_Num
            ' records per plan. It must be written in the same order with the same counts, or
            ' beams shift to the wrong plan.
            For I = 1 To Plan_Num
                ' For example, if plan 1 has D_Beam_Num = 3 and plan 2 has D_Beam_Num = 2, records
                ' 1–3 fill Plan_Beam_List(1, 1..3) and records 4–5 fill Plan_Beam_List(2, 1..2). A
                ' plan with 0 beams reads nothing.
                For J = 1 To Plan_List(I).D_Beam_Num
                    FileGet(File_Num, Plan_Beam_List(I, J), -1)
                Next
            Next
            FileClose(File_Num)
        Catch ex As Exception
            FileClose(File_Num)
            Open_Done = False
            Exit Sub
        End Try

        Open_Done = True
    End Sub

    ''' <summary>
    ''' Loads all data for one beam from nine files in its folder into the shared span, support,
    ''' rebar, bar, stirrup and subpoint lists. The span file is read first because Span_Num and
    ''' each span's D_SubPoint_Num decide how many records the support, rebar, stirrup and subpoint
    ''' files must supply. The four bar files are counted by their own length. Each block returns
    ''' with Open_Done False on failure, leaving the earlier lists replaced and the later ones still
    ''' holding the previous beam's data.
    ''' </summary>
    Sub Beam_Full_Open_Ex(Plan_ID As Integer, Beam_ID As Integer, ByRef Open_Done As Boolean)
        Dim Beam_Folder As String
        Dim File_Name_Span As String
        Dim File_Name_Support As String
        Dim File_Name_Rebar As String
        Dim File_Name_Bar_M_Bot As String
        Dim File_Name_Bar_S_Bot As String
        Dim File_Name_Bar_M_Top As String
        Dim File_Name_Bar_S_Top As String
        Dim File_Name_Stirrup As String
        Dim File_Name_SupPoint As String
        Dim File_Num As Integer
        '======================================================================================================
        Dim Beam_Span_Info As Span_Info
        Dim Beam_Support_Info As Support_Info
        Dim Beam_Rebar_Info As Beam_Rebar_Info
        Dim Bar_Main_Info As Bar_Main_Info
        Dim Bar_Add_Info As Bar_Add_Info
        Dim Beam_Stirrup_Info As Stirrup_Info
        Dim Beam_SubPoint_Info As SubPoint_Info

        '======================================================================================================
        'Xem thư mục chứa dữ liệ có tồn tai không?
        '======================================================================================================
        Beam_Folder = Return_Project_Beam_Folder_Name(SYS_File_Name, Plan_ID, Beam_ID)
        ' The folder is created when missing, so it exists after this call whether or not the load
        ' succeeds.
        If Not System.IO.Directory.Exists(Beam_Folder) Then
            System.IO.Directory.CreateDirectory(Beam_Folder)
        End If
        '======================================================================================================
        'Xac dinh ten file cac thanh phan du lieu
        '======================================================================================================
        Beam_Folder &= "\"
        File_Name_Span = Beam_Folder & "thy.cbd"
        File_Name_Support = Beam_Folder & "tam.cbd"
        File_Name_Rebar = Beam_Folder & "tha.cbd"
        File_Name_Bar_M_Bot = Beam_Folder & "vie.cbd"
        File_Name_Bar_S_Bot = Beam_Folder & "thu.cbd"
        File_Name_Bar_M_Top = Beam_Folder & "lan.cbd"
        File_Name_Bar_S_Top = Beam_Folder & "nhi.cbd"
        File_Name_Stirrup = Beam_Folder & "hai.cbd"
        File_Name_SupPoint = Beam_Folder & "min.cbd"
        File_Num = FreeFile()

        '======================================================================================================
        'Lay thong tin Span
        '======================================================================================================
        Try
            File_Num = FreeFile()
            ' Unlike Plan_Num, Span_Num is reset here, so it counts only this beam's spans.
            Span_Num = 0
            ' This assignment exists only so that Len can give the record size. Each block below
            ' sizes its file the same way.
            Beam_Span_Info = Span_List(1)
            FileOpen(File_Num, File_Name_Span, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Beam_Span_Info))
            Do While Not EOF(File_Num)
                Span_Num = Span_Num + 1
                FileGet(File_Num, Span_List(Span_Num), -1)
            Loop
            FileClose(File_Num)
        Catch ex As Exception
            FileClose(File_Num)
            Open_Done = False
            Exit Sub
        End Try
        '======================================================================================================
        'Lay thong tin Support
        '======================================================================================================
        Try
            File_Num = FreeFile()
            Beam_Support_Info = Support_List(1)
            FileOpen(File_Num, File_Name_Support, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Beam_Support_Info))
            ' Supports start at index 0, so the file must hold Span_Num + 1 records. For example,
            ' 3 spans read Support_List(0) through Support_List(3).
            For I = 0 To Span_Num
                FileGet(File_Num, Support_List(I), -1)
            Next
            FileClose(File_Num)
        Catch ex As Exception
            FileClose(File_Num)
            Open_Done = False
            Exit Sub
        End Try
        '======================================================================================================
        'Lay thong tin Rebar
        '======================================================================================================
        Try
            File_Num = FreeFile()
            Beam_Rebar_Info = Rebar_List(1)
            FileOpen(File_Num, File_Name_Rebar, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Beam_Rebar_Info))
            ' The rebar file, like the stirrup file below, holds exactly one record per span, read
            ' into indices 1 to Span_Num.
            For I = 1 To Span_Num
                FileGet(File_Num, Rebar_List(I), -1)
            Next
            FileClose(File_Num)
        Catch ex As Exception
            FileClose(File_Num)
            Open_Done = False
            Exit Sub
        End Try
        '======================================================================================================
        'Lay thong tin Bar_Main_Bottom_List
        '======================================================================================================
        Try
            File_Num = FreeFile()
            ' Each bar count is reset and then set by the number of records in its own file,
            ' independent of Span_Num.
            Bar_Main_Bottom_Num = 0
            Bar_Main_Info = Bar_Main_Bottom_List(1)
            FileOpen(File_Num, File_Name_Bar_M_Bot, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Bar_Main_Info))
            Do While Not EOF(File_Num)
                Bar_Main_Bottom_Num = Bar_Main_Bottom_Num + 1
                FileGet(File_Num, Bar_Main_Bottom_List(Bar_Main_Bottom_Num), -1)
            Loop
            FileClose(File_Num)
        Catch ex As Exception
            FileClose(File_Num)
            Open_Done = False
            Exit Sub
        End Try
        '======================================================================================================
        'Lay thong tin Bar_Add_Bottom_List
        '======================================================================================================
        Try
            File_Num = FreeFile()
            Bar_Add_Bottom_Num = 0
            Bar_Add_Info = Bar_Add_Bottom_List(1)
            FileOpen(File_Num, File_Name_Bar_S_Bot, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Bar_Add_Info))
            Do While Not EOF(File_Num)
                Bar_Add_Bottom_Num = Bar_Add_Bottom_Num + 1
                FileGet(File_Num, Bar_Add_Bottom_List(Bar_Add_Bottom_Num), -1)
            Loop
            FileClose(File_Num)
        Catch ex As Exception
            FileClose(File_Num)
            Open_Done = False
            Exit Sub
        End Try
        '======================================================================================================
        'Lay thong tin Bar_Main_Top_List
        '======================================================================================================
        Try
            File_Num = FreeFile()
            Bar_Main_Top_Num = 0
            Bar_Main_Info = Bar_Main_Top_List(1)
            FileOpen(File_Num, File_Name_Bar_M_Top, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Bar_Main_Info))
            Do While Not EOF(File_Num)
                Bar_Main_Top_Num = Bar_Main_Top_Num + 1
                FileGet(File_Num, Bar_Main_Top_List(Bar_Main_Top_Num), -1)
            Loop
            FileClose(File_Num)
        Catch ex As Exception
            FileClose(File_Num)
            Open_Done = False
            Exit Sub
        End Try
        '======================================================================================================
        'Lay thong tin Bar_Add_Top_List
        '======================================================================================================
        Try
            File_Num = FreeFile()
            Bar_Add_Top_Num = 0
            Bar_Add_Info = Bar_Add_Top_List(1)
            FileOpen(File_Num, File_Name_Bar_S_Top, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Bar_Add_Info))
            Do While Not EOF(File_Num)
                Bar_Add_Top_Num = Bar_Add_Top_Num + 1
                FileGet(File_Num, Bar_Add_Top_List(Bar_Add_Top_Num), -1)
            Loop
            FileClose(File_Num)
        Catch ex As Exception
            FileClose(File_Num)
            Open_Done = False
            Exit Sub
        End Try
        '======================================================================================================
        'Lay thong tin Beam_Stirrup_Info
        '======================================================================================================
        Try
            File_Num = FreeFile()
            Beam_Stirrup_Info = Stirrup_List(1)
            FileOpen(File_Num, File_Name_Stirrup, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Beam_Stirrup_Info))
            For I = 1 To Span_Num
                FileGet(File_Num, Stirrup_List(I), -1)
            Next
            FileClose(File_Num)
        Catch ex As Exception
            FileClose(File_Num)
            Open_Done = False
            Exit Sub
        End Try
        '======================================================================================================
        'Lay thong tin SubPoint_List
        '======================================================================================================
        Try
            File_Num = FreeFile()
            Beam_SubPoint_Info = SubPoint_List(1, 1)
            FileOpen(File_Num, File_Name_SupPoint, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Beam_SubPoint_Info))
            ' Subpoint records are read span by span, D_SubPoint_Num of them per span. For
            ' example, spans with 2, 0 and 1 subpoints read 3 records: two into SubPoint_List(1,
            ' 1..2) and one into SubPoint_List(3, 1).
            For I = 1 To Span_Num
                For J = 1 To Span_List(I).D_SubPoint_Num
                    FileGet(File_Num, SubPoint_List(I, J), -1)
                Next
            Next
            FileClose(File_Num)
        Catch ex As Exception
            FileClose(File_Num)
            Open_Done = False
            Exit Sub
        End Try

        Open_Done = True
    End Sub

    ''' <summary>
    ''' Reads one Beam_Section_Total_Info record from the cbd.cbd in this beam's folder, which is a
    ''' different file from the project-level cbd.cbd read by Project_Open_Ex. Open_Done is set
    ''' False on any failure and True after the read.
    ''' </summary>
    Sub Beam_Section_Open_Ex(Plan_ID As Integer, Beam_ID As Integer, ByRef Open_Done As Boolean)
        Dim Beam_Folder As String
        Dim File_Name As String
        Dim File_Num As Integer
        '======================================================================================================
        'Xem thư mục chứa dữ liệ có tồn tai không?
        '======================================================================================================
        Beam_Folder = Return_Project_Beam_Folder_Name(SYS_File_Name, Plan_ID, Beam_ID)
        ' As in Beam_Full_Open_Ex, a missing beam folder is created before anything is read.
        If Not System.IO.Directory.Exists(Beam_Folder) Then System.IO.Directory.CreateDirectory(Beam_Folder)
        '======================================================================================================
        'Xac dinh ten file cac thanh phan du lieu
        '======================================================================================================
        Beam_Folder &= "\"
        File_Name = Beam_Folder & "cbd.cbd"
        '======================================================================================================
        'Lay thong tin Span
        '======================================================================================================
        File_Num = FreeFile()
        Try
            ' The record size comes from the structure itself, and only the first record is read.
            FileOpen(File_Num, File_Name, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Beam_Section_Total_Info))
            FileGet(File_Num, Beam_Section_Total_Info, -1)
            FileClose(File_Num)
        Catch ex As Exception
            FileClose(File_Num)
            Open_Done = False
            Exit Sub
        End Try

        Open_Done = True
    End Sub
End Module
