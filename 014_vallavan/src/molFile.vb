' Saves and loads the program's settings and loads saved project data, using VB random-access
' files of fixed-length records. Load_Config_Info and Save_Config_Info move the SYS_ settings
' between module-level globals and the single SYS_Config record kept in cbd5.arx beside the
' running assembly. When that file is missing or unreadable, built-in defaults are used instead.
' Project_Open asks for a .cbd file and hands it to Project_Open_Ex, which fills Plan_List first
' and then Plan_Beam_List, whose per-plan beam counts come from the plans just read.
' Beam_Full_Open_Ex and Beam_Section_Open_Ex build their folder from SYS_File_Name, which
' Project_Open sets only after a successful load. Each loader reports its result through a ByRef
' Open_Done flag instead of raising.
Option Strict Off
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Math
Module molFile

#Region "Save/Open Config"

    ''' <summary>
    ''' Reads one SYS_Config record and copies its fields into the matching SYS_ globals. The
    ''' defaults below run only when the file is absent or reading throws, so after the call each of
    ''' these globals holds either a saved value or a default.
    ''' </summary>
    Sub Load_Config_Info()
        Dim FileName As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        FileName = IO.Path.GetDirectoryName(FileName)
        ' GetDirectoryName ends with a backslash only for a root such as C:\, so this check avoids
        ' a doubled separator there; for C:\Tools the result is C:\Tools\cbd5.arx.
        If Strings.Right(FileName, 1) <> "\" Then FileName = FileName & "\"
        FileName = FileName & "cbd5.arx"

        Dim FN As Integer = FreeFile()
        If System.IO.File.Exists(FileName) Then
            'File Exist
            Try
                ' Random mode with record length Len(SYS_Config) treats the whole structure as one
                ' record; the length must match what Save_Config_Info wrote, or FileGet reads
                ' misaligned data.
                FileOpen(FN, FileName, OpenMode.Random, OpenAccess.Read, _
                        OpenShare.Default, Len(SYS_Config))

                FileGet(FN, SYS_Config)

                FileClose(FN)

                ' The field mapping here mirrors Save_Config_Info and the defaults block; a
                ' setting added to only one of the three is lost on save or left unset on load.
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

                    SYS_TK_Chieu_dai_noi_chong = .C_Config_Thong_ke.A_Chieu_dai_noi_chong
                    SYS_TK_Tru_BT_San = .C_Config_Thong_ke.B_The_tich_tru_San

                    SYS_Draw_Scale = .D_Config_MISC.A_Ty_le_mat_cat_doc
                    SYS_MISC_ASymbol = .D_Config_MISC.B_A_Symbol

                    SYS_Bar_Ao = .D_Config_MISC.C_Lop_be_tong_norlazo_ve

                End With
            Catch ex As Exception
                ' A failed read closes the handle and deletes the file, so the defaults are used
                ' now and later loads also use defaults until a save writes a fresh record.
                FileClose(FN)
                System.IO.File.Delete(FileName)
                GoTo Default_Load
            End Try

            ' Leaves after a good read; without this the defaults below would overwrite the loaded
            ' values.
            Exit Sub
        End If


' Reached by falling through when the file does not exist, or by the GoTo in the catch block.
Default_Load:
        'File not exist or read not ok Load default

        SYS_Bar_Lov_Top = 30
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
        SYS_TK_Chieu_dai_noi_chong = 30
        SYS_TK_Tru_BT_San = True
        SYS_Draw_Scale = 25
        SYS_MISC_ASymbol = "a"
        SYS_Bar_Ao = 25
    End Sub

    ''' <summary>
    ''' Copies the globals into SYS_Config, then rewrites cbd5.arx as a single record. If deleting
    ''' the existing file throws, a message is shown and nothing is written.
    ''' </summary>
    Sub Save_Config_Info()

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

            ' CInt rounds to an integer before storing, half to even, so 30.5 is stored and later
            ' read back as 30.
            .C_Config_Thong_ke.A_Chieu_dai_noi_chong = CInt(SYS_TK_Chieu_dai_noi_chong)
            .C_Config_Thong_ke.B_The_tich_tru_San = SYS_TK_Tru_BT_San

            .D_Config_MISC.A_Ty_le_mat_cat_doc = SYS_Draw_Scale
            .D_Config_MISC.B_A_Symbol = SYS_MISC_ASymbol

            .D_Config_MISC.C_Lop_be_tong_norlazo_ve = CInt(SYS_Bar_Ao)


        End With

        Dim FileName As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        FileName = IO.Path.GetDirectoryName(FileName)
        If Strings.Right(FileName, 1) <> "\" Then FileName = FileName & "\"
        FileName = FileName & "cbd5.arx"

        Dim FN As Integer = FreeFile()
        If System.IO.File.Exists(FileName) Then
            'File Exist
            Try
                ' Deleting first means FilePut starts from an empty file, so no bytes from an
                ' older, longer file remain after record 1.
                IO.File.Delete(FileName)
            Catch ex As Exception
                MsgBox("Không tìm thấy file 'cbd5.arx'", vbCritical, "Thông báo")
                Exit Sub
            End Try
        End If

        FileOpen(FN, FileName, OpenMode.Random, OpenAccess.Write, _
                OpenShare.Default, Len(SYS_Config))

        ' Record number 1 puts the structure at the start of the file, which is the record that
        ' Load_Config_Info's FileGet reads, since it passes no record number right after opening.
        FilePut(FN, SYS_Config, 1)

        FileClose(FN)
    End Sub

#End Region

#Region "Project Open"
    ''' <summary>
    ''' Cancel leaves Open_Done untouched, so callers need to initialise it themselves.
    ''' SYS_File_Name changes only on success, so after a failed load it still names the previous
    ''' project.
    ''' </summary>
    Sub Project_Open(ByRef Open_Done As Boolean)
        Dim OPN As OpenFileDialog = New OpenFileDialog
        OPN.Filter = "File CBD (*.cbd)|*.cbd"
        OPN.RestoreDirectory = True
        If OPN.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

        Dim File_Name As String
        File_Name = OPN.FileName

        ' Project_Open_Ex increments Plan_Num without resetting it, so the count must start at
        ' zero here; any other caller of Project_Open_Ex has to do the same.
        Plan_Num = 0
        Project_Open_Ex(File_Name, Open_Done)
        If Not Open_Done Then
            MsgBox("Đọc file không thành công!", vbCritical, "Thông báo")
        Else
            SYS_File_Name = OPN.FileName
        End If
    End Sub

    ''' <summary>
    ''' Loads a project in two passes. The chosen file holds the Plan_List records, and cbd.cbd in
    ''' the folder from Return_Project_Data_Folder_Name holds the beam records of all plans back to
    ''' back. The second pass depends on the first, because the number of beam records read for each
    ''' plan comes from Plan_List(Plan_ID).D_Beam_Num.
    ''' </summary>
    Sub Project_Open_Ex(ByVal File_Name As String, ByRef Open_Done As Boolean)
        Dim Temp_Path As String
        Temp_Path = Return_Project_Data_Folder_Name(File_Name)

        Dim File_Name_General As String
        File_Name_General = Temp_Path & "\cbd.cbd"

        'Open File General
        Dim FN As Integer
        Dim FN_Task As String

        FN_Task = File_Name
        FN = FreeFile()
        Try
            FileOpen(FN, FN_Task, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Plan_List(0)))
            ' The counter is raised before each FileGet, so plans fill slots from 1 upward and
            ' slot 0 only supplies the record length.
            Do While Not EOF(FN)
                Plan_Num = Plan_Num + 1
                FileGet(FN, Plan_List(Plan_Num))
            Loop
            FileClose(FN)
        Catch ex As Exception
            FileClose(FN)
            Open_Done = False
            Exit Sub
        End Try

        'Open EStruct
        FN_Task = File_Name_General
        FN = FreeFile()
        Try
            FileOpen(FN, FN_Task, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Plan_Beam_List(0, 0)))
            ' Beams are read in plan order, then beam order, with no per-plan offset. With plan 1
            ' holding 3 beams and plan 2 holding 2, records 1 to 3 go to plan 1 and records 4 and
            ' 5 go to plan 2, so the file must have been written in exactly that order.
            For Plan_ID = 1 To Plan_Num
                For Beam_ID = 1 To Plan_List(Plan_ID).D_Beam_Num
                    FileGet(FN, Plan_Beam_List(Plan_ID, Beam_ID))
                Next
            Next
            FileClose(FN)
        Catch ex As Exception
            FileClose(FN)
            Open_Done = False
            Exit Sub
        End Try
        ' Set only when both passes finish; a failure in the second pass still leaves Plan_List
        ' and Plan_Num replaced.
        Open_Done = True
    End Sub

    ''' <summary>
    ''' Loads one beam's detail in a fixed order: spans, supports, rebar, bottom main and added
    ''' bars, top main and added bars, stirrups, then sub-points. Each comes from its own file in
    ''' the beam folder built from SYS_File_Name. Spans must come first, because Span_Num and each
    ''' span's D_SubPoint_Num set how many records the later files supply. The first failing file
    ''' ends the call with Open_Done False, and lists already read stay replaced.
    ''' </summary>
    Sub Beam_Full_Open_Ex(ByVal Plan_ID As Integer, ByVal Beam_ID As Integer, ByRef Open_Done As Boolean)
        Dim Temp_Path As String
        Temp_Path = Return_Project_Beam_Folder_Name(SYS_File_Name, Plan_ID, Beam_ID)

        ' Creating the folder does not create the files; for a beam with no saved data, the first
        ' FileOpen below throws and the call returns Open_Done False.
        If Not IO.Directory.Exists(Temp_Path) Then IO.Directory.CreateDirectory(Temp_Path)

        Dim Path_Span As String
        Dim Path_Support As String
        Dim Path_Rebar As String
        Dim Path_Bat_M As String, Path_Bat_Ph As String, Path_Lan As String, Path_Nhi As String, Path_Hai As String
        Dim Path_SubPoint As String

        Path_Span = Temp_Path & "\"

        ' Variable names and file names do not line up: stirrups are read from hai.cbd and top
        ' added bars from nhi.cbd, so match readers to writers by path, not by variable name.
        Path_Support = Path_Span & "tam.cbd"
        Path_Rebar = Path_Span & "tha.cbd"
        Path_Bat_M = Path_Span & "vie.cbd"
        Path_Nhi = Path_Span & "hai.cbd"
        Path_Lan = Path_Span & "lan.cbd"
        Path_Hai = Path_Span & "nhi.cbd"
        Path_Bat_Ph = Path_Span & "min.cbd"
        Path_SubPoint = Path_Span & "thu.cbd"

        ' Path_Span is reused: it held the folder prefix for the other paths and now becomes the
        ' span file itself.
        Path_Span = Path_Span & "thy.cbd"

        'Open span
        Dim FN As Integer
        Dim FN_Task As String

        FN = FreeFile()
        Try
            FN_Task = Path_Span
            FN = FreeFile()
            ' Span_Num is reset here, unlike Plan_Num in Project_Open_Ex, so repeated calls do not
            ' accumulate.
            Span_Num = 0
            FileOpen(FN, FN_Task, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Span_List(1)))
            Do While Not EOF(FN)
                Span_Num = Span_Num + 1
                FileGet(FN, Span_List(Span_Num))
            Loop
            FileClose(FN)
        Catch ex As Exception
            FileClose(FN)
            Open_Done = False
            Exit Sub
        End Try

        'Open Support
        Try
            FN = FreeFile()
            FN_Task = Path_Support
            FN = FreeFile()
            FileOpen(FN, FN_Task, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Support_List(1)))
            ' Supports run from index 0 to Span_Num, one more record than there are spans; with 3
            ' spans, 4 records fill slots 0 to 3.
            For Span_ID = 0 To Span_Num
                FileGet(FN, Support_List(Span_ID))
            Next
            FileClose(FN)
        Catch ex As Exception
            FileClose(FN)
            Open_Done = False
            Exit Sub
        End Try


        'Open Rebar
        Try
            FN = FreeFile()
            FN_Task = Path_Rebar
            FN = FreeFile()
            FileOpen(FN, FN_Task, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Rebar_List(1)))
            ' Rebar, like stirrups later, takes exactly Span_Num records into slots 1 to Span_Num.
            For Span_ID = 1 To Span_Num
                FileGet(FN, Rebar_List(Span_ID))
            Next
            FileClose(FN)
        Catch ex As Exception
            FileClose(FN)
            Open_Done = False
            Exit Sub
        End Try


        'Open Bar_Main_Bottom
        Try
            FN = FreeFile()
            ' The bottom and top bar counts do not depend on Span_Num; each comes from how many
            ' records its own file holds, and each is reset to zero before its read.
            Bar_Main_Bottom_Num = 0
            FN_Task = Path_Bat_Ph
            FN = FreeFile()
            FileOpen(FN, FN_Task, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Bar_Main_Bottom_List(1)))
            Do While Not EOF(FN)
                Bar_Main_Bottom_Num = Bar_Main_Bottom_Num + 1
                FileGet(FN, Bar_Main_Bottom_List(Bar_Main_Bottom_Num))
            Loop
            FileClose(FN)
        Catch ex As Exception
            FileClose(FN)
            Open_Done = False
            Exit Sub
        End Try

        'Open Bar_Add_Bottom
        Try
            FN = FreeFile()
            Bar_Add_Bottom_Num = 0
            FN_Task = Path_Bat_M
            FN = FreeFile()
            FileOpen(FN, FN_Task, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Bar_Add_Bottom_List(1)))
            Do While Not EOF(FN)
                Bar_Add_Bottom_Num = Bar_Add_Bottom_Num + 1
                FileGet(FN, Bar_Add_Bottom_List(Bar_Add_Bottom_Num))
            Loop
            FileClose(FN)
        Catch ex As Exception
            FileClose(FN)
            Open_Done = False
            Exit Sub
        End Try

        'Open Bar_Main_Top
        Try
            FN = FreeFile()
            Bar_Main_Top_Num = 0
            Dim Bar_Main_Info_Temp As Bar_Main_Info
            FN_Task = Path_Lan
            FN = FreeFile()
            ' The record length comes from a local of type Bar_Main_Info rather than from a list
            ' element; it must equal the size of the Bar_Main_Top_List records for the reads to
            ' stay aligned.
            FileOpen(FN, FN_Task, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Bar_Main_Info_Temp))
            Do While Not EOF(FN)
                Bar_Main_Top_Num = Bar_Main_Top_Num + 1
                FileGet(FN, Bar_Main_Top_List(Bar_Main_Top_Num))
            Loop
            FileClose(FN)
        Catch ex As Exception
            FileClose(FN)
            Open_Done = False
            Exit Sub
        End Try

        'Open Bar_Add_Top
        Try
            FN = FreeFile()
            Bar_Add_Top_Num = 0
            Dim Bar_Add_Info_Temp As Bar_Add_Info
            FN_Task = Path_Hai
            FN = FreeFile()
            ' Same approach as the top main bars, with a Bar_Add_Info local setting the record
            ' length for Bar_Add_Top_List.
            FileOpen(FN, FN_Task, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Bar_Add_Info_Temp))
            Do While Not EOF(FN)
                Bar_Add_Top_Num = Bar_Add_Top_Num + 1
                FileGet(FN, Bar_Add_Top_List(Bar_Add_Top_Num))
            Loop
            FileClose(FN)
        Catch ex As Exception
            FileClose(FN)
            Open_Done = False
            Exit Sub
        End Try

        'Open Stirrup
        Try
            FN = FreeFile()
            FN_Task = Path_Nhi
            FN = FreeFile()
            FileOpen(FN, FN_Task, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Stirrup_List(1)))
            For Span_ID = 1 To Span_Num
                FileGet(FN, Stirrup_List(Span_ID))
            Next
            FileClose(FN)
        Catch ex As Exception
            FileClose(FN)
            Open_Done = False
            Exit Sub
        End Try

        'Open SubPoint_Info
        Try
            FN = FreeFile()
            FN_Task = Path_SubPoint
            FN = FreeFile()
            FileOpen(FN, FN_Task, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(SubPoint_List(1, 1)))
            For Span_ID = 1 To Span_Num
                ' Sub-points are stored span by span, each span contributing D_SubPoint_Num
                ' records. For spans with 2, 0 and 1 sub-points, records 1 and 2 go to span 1,
                ' none to span 2, and record 3 to span 3.
                For SubPoint_ID = 1 To Span_List(Span_ID).D_SubPoint_Num
                    FileGet(FN, SubPoint_List(Span_ID, SubPoint_ID))
                Next
            Next
            FileClose(FN)
        Catch ex As Exception
            FileClose(FN)
            Open_Done = False
            Exit Sub
        End Try
        Open_Done = True
    End Sub

    ''' <summary>
    ''' Reads the single Beam_Section_Total_Info record from cbd.cbd in the beam folder. Like
    ''' Beam_Full_Open_Ex, it creates the folder first, so a beam with no saved section fails the
    ''' read with Open_Done False while the empty folder remains.
    ''' </summary>
    Sub Beam_Section_Open_Ex(ByVal Plan_ID As Integer, ByVal Beam_ID As Integer, ByRef Open_Done As Boolean)
        Dim Temp_Path As String
        Temp_Path = Return_Project_Beam_Folder_Name(SYS_File_Name, Plan_ID, Beam_ID)

        If Not IO.Directory.Exists(Temp_Path) Then IO.Directory.CreateDirectory(Temp_Path)

        Dim Path_Section As String

        Path_Section = Temp_Path & "\"
        Path_Section = Path_Section & "cbd.cbd"

        'Open Section info
        Dim FN As Integer
        Dim FN_Task As String

        FN = FreeFile()
        FN_Task = Path_Section

        Try

            ' The record length is the size of the section structure, so the first FileGet after
            ' opening reads record 1, the only one expected.
            FileOpen(FN, FN_Task, OpenMode.Random, OpenAccess.Read, OpenShare.Default, Len(Beam_Section_Total_Info))
            FileGet(FN, Beam_Section_Total_Info)
            FileClose(FN)
        Catch ex As Exception
            FileClose(FN)
            Open_Done = False
            Exit Sub
        End Try
        Open_Done = True

    End Sub

#End Region
End Module
