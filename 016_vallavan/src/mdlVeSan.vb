' Holds the slab-drawing add-in's shared state as module-wide globals: default drawing, section
' and text settings, integer IDs paired with display strings for bar types, directions and section
' options, the shared forms and palettes, and the section data arrays with their counts. The
' section arrays are one-based, and element 0 is kept so that Len of it gives the fixed record
' size used by the random-access file routines. Config_Load_Layer_list and Config_Save_Layer_List
' move the layer list to and from a file under the application path. Project_Section_New empties
' the section arrays and the section form. Project_Save_As_Ex writes the work log plus four
' companion record files next to the chosen file name.
Imports vallavan.Mat_Bang_Dam

Partial Module mdlVeSan

    Public Const SYS_SAY_HELLO_SAN As String = "Thanks for using slabdraw.example"

    Public SYS_GET_OUT_SAN As Boolean
    Public SYS_DIALOG_RESULT_INTEGER_1 As Integer
    Public SYS_DIALOG_RESULT_INTEGER_2 As Integer
    Public SYS_DIALOG_RESULT_INTEGER_3 As Integer

    ''' <summary>
    ''' The forms and palettes are created when the module is first initialized, and because they
    ''' are public fields every caller works with these same instances.
    ''' </summary>
    Public frmBarType1 As New frmBarType
    Public frmBar_Setting_1 As New frmBarMu1_Setting
    Public frmBar_Setting_2 As New frmBarMu2_Setting
    Public frmDrawSection1 As New frmDrawSection
    Public frmDrawSection_OPER1 As New frmDrawSection_OPER
    Public frmThiet_Lap_Che_Do_Chon_Nhanh1 As New frmThiet_Lap_Che_Do_Chon_Nhanh

    Public myPalette As New ctrMain
    Public myPalette1 As New Main_san

    Public SYS_Draw_Scale_SAN_SAN As Integer = 50
    Public SYS_DIM_STYLE_SAN As String = "SDIM25"

    Public SYS_Section_Ymax As Decimal
    Public SYS_Section_Ymin As Decimal
    Public SYS_Section_H1 As Decimal = 150
    Public SYS_Section_H2 As Decimal = 150
    Public SYS_Section_H3 As Decimal = 150
    Public SYS_Section_H4 As Decimal = 325
    Public SYS_Section_H5 As Decimal = 100
    Public SYS_Section_Text_Ghi_Chu_Thep_Width_Bottom As Decimal = 350
    Public SYS_Section_Text_Ghi_Chu_Thep_Width_Top As Decimal = 350


    Public SYS_SLAB_Ao As Integer = 15
    ''' <summary>
    ''' The value is computed once, when the module is first initialized, and is not recomputed on
    ''' later reads, so code that needs a fresh value must reassign the field.
    ''' </summary>
    Public SYS_SLAB_Chieu_dai_noi_chong As Integer = Neo_thep_MD()
    Public SYS_SLAB_Bar_Leg As Integer = 3

    Public SYS_Text_Height As Double = 2.5

    Public SYS_A_Symbol As String = ky_hieu_rai_thep_MD()
    ''' <summary>
    ''' Starts in the X direction, ID 1 of the SYS_ID_PHUONG set declared below.
    ''' </summary>
    Public SYS_SECTION_DIR As Integer = mdlVeSan.SYS_ID_PHUONG_01_X
    Public SYS_DynProp_KhoangRai As String = "OFF"

    Public SYS_VeTheoPalette As Boolean = False

    ''' <summary>
    ''' The default bar type is ID 1, which pairs with SYS_TEXT_STEEL_TYPE_01_THEP_DUOI_MOC.
    ''' </summary>
    Public SYS_BAR_TYPE As Integer = SYS_ID_STEEL_TYPE_01_THEP_DUOI_MOC

    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until something ReDims it.
    ''' </summary>
    Public Data_Bar_List() As DATA_BAR_INFO
    Public Data_Bar_Num_SAN As Integer

    Public TK_Num_SAN As Integer

    Public SYS_WORK_PATH As String

    Public SYS_Work_Log As WORK_LOG_INFO
    Public SYS_Section_Work_Log As SECTION_WORK_LOG_INFO
    Public SYS_Config_SAN As Config_Info_SAN

    ''' <summary>
    ''' Each section list starts with indices 0 and 1. Records live from index 1 up to the matching
    ''' _Num count, and element 0 serves as the template whose Len sets the record length when the
    ''' files are opened. The support list has no count of its own, and Project_Save_As_Ex sizes it
    ''' by Data_Section_Span_Num.
    ''' </summary>
    Public Data_Section_Axis_List(1) As DATA_SECTION_AXIS_INFO
    Public Data_Section_Axis_Num As Integer
    Public Data_Section_Border_List(1) As DATA_SECTION_BORDER_INFO
    Public Data_Section_Border_Num As Integer
    Public Data_Section_Span_List(1) As DATA_SECTION_SPAN_INFO
    Public Data_Section_Span_Num As Integer
    Public Data_Section_Support_List(1) As DATA_SECTION_SUPPORT_INFO
    Public Data_Section_Layer_List(1) As LAYER_INFO
    Public Data_Section_Layer_Num As Integer
    Public SYS_Load_File_Status_SAN As Boolean

    Public Const SYS_File_Section_Temp As String = "Data\csd5.arx"

    Public SYS_GRAPHIC_Draw_Scale_SAN_SAN As Decimal
    Public SYS_GRAPHIC_Draw_Xo_SAN As Decimal
    Public SYS_GRAPHIC_Draw_Yo_SAN As Decimal
    Public SYS_GRAPHIC_Draw_Ymax As Decimal
    Public SYS_GRAPHIC_Draw_Ymin As Decimal
    Public SYS_GRAPHIC_Ao1 As Decimal = 22
    Public SYS_GRAPHIC_Ao2 As Decimal = 20
    Public SYS_GRAPHIC_Select_Mode_ID As Integer
    Public SYS_GRAPHIC_Select_Object_ID As Integer
    Public SYS_GRAPHIC_Select_Delta As Decimal = 10

#If False Then ' mdlVeSan.BarLabelsDims.vb declares SYS_XData_App_SAN, which the build takes
    Public Const SYS_XData_App_SAN As String = "SLABAPP"
#End If

    Public Const SYS_TextStyle_VTS_SM As String = "STEXT"
    Public Const SYS_TextStyle_VTS_BIG As String = "STEXT"
    Public Const SYS_TextStyle_Width_Factor As Double = 0.75

    ''' <summary>
    ''' Bar type IDs are 1 to 9 and 101. Each has a SYS_TEXT_STEEL_TYPE_ string with the same
    ''' numeric suffix, so adding a type needs both constants.
    ''' </summary>
    Public Const SYS_ID_STEEL_TYPE_01_THEP_DUOI_MOC As Integer = 1
    Public Const SYS_ID_STEEL_TYPE_02_THEP_DUOI_THANG_LOAI_1 As Integer = 2
    Public Const SYS_ID_STEEL_TYPE_03_THEP_DUOI_THANG_LOAI_2 As Integer = 3
    Public Const SYS_ID_STEEL_TYPE_04_THEP_DUOI_THANG_LOAI_3 As Integer = 4

    Public Const SYS_ID_STEEL_TYPE_05_THEP_DUOI_MU As Integer = 5

    Public Const SYS_ID_STEEL_TYPE_06_THEP_TREN_MU_LOAI_1 As Integer = 6
    Public Const SYS_ID_STEEL_TYPE_07_THEP_TREN_MU_LOAI_2 As Integer = 7
    Public Const SYS_ID_STEEL_TYPE_08_THEP_TREN_MU_LOAI_3 As Integer = 8
    Public Const SYS_ID_STEEL_TYPE_09_THEP_TREN_THANG As Integer = 9
    Public Const SYS_ID_STEEL_TYPE_101_THEP_GIA_CHO_THEP_MU As Integer = 101


    Public Const SYS_TEXT_STEEL_TYPE_01_THEP_DUOI_MOC As String = "Thép dưới - Móc"
    Public Const SYS_TEXT_STEEL_TYPE_02_THEP_DUOI_THANG_LOAI_1 As String = "Thép dưới - Thẳng loai 1"
    Public Const SYS_TEXT_STEEL_TYPE_03_THEP_DUOI_THANG_LOAI_2 As String = "Thép dưới - Thẳng loai 2"
    Public Const SYS_TEXT_STEEL_TYPE_04_THEP_DUOI_THANG_LOAI_3 As String = "Thép dưới - Thẳng loai 3"
    Public Const SYS_TEXT_STEEL_TYPE_05_THEP_DUOI_MU As String = "Thép dưới - Mũ"

    Public Const SYS_TEXT_STEEL_TYPE_06_THEP_TREN_MU_LOAI_1 As String = "Thép trên - Mũ loai 1"
    Public Const SYS_TEXT_STEEL_TYPE_07_THEP_TREN_MU_LOAI_2 As String = "Thép trên - Mũ loai 2"
    Public Const SYS_TEXT_STEEL_TYPE_08_THEP_TREN_MU_LOAI_3 As String = "Thép trên - Mũ loai 3"
    Public Const SYS_TEXT_STEEL_TYPE_09_THEP_TREN_THANG As String = "Thép trên - Thẳng"
    Public Const SYS_TEXT_STEEL_TYPE_101_THEP_GIA_CHO_THEP_MU As String = "Thép giá cho thép mũ"

    Public Const SYS_TEXT_LOAI_BIEN_DAM_01_BIEN_THONG_THUONG As String = "---"
    Public Const SYS_TEXT_LOAI_BIEN_DAM_02_BIEN_DOC_LAP As String = "BDL"

    Public Const SYS_ID_PHUONG_01_X As Integer = 1
    Public Const SYS_ID_PHUONG_02_Y As Integer = 2
    Public Const SYS_ID_PHUONG_03_XY As Integer = 3

    Public Const SYS_ID_GET_OBJECT_01_CHON_DIEM As Integer = 1
    Public Const SYS_ID_GET_OBJECT_02_CHON_CAC_DOAN_THANG As Integer = 2
    Public Const SYS_ID_GET_OBJECT_03_CHON_GIAO_VOI_DOAN_THANG As Integer = 3

    Public SYS_FORM_SECTION_PAR_TAB As Integer

    Public Const SYS_ID_FORM_SECTION_TAB_01_GEO As Integer = 1
    Public Const SYS_ID_FORM_SECTION_TAB_02_BAR As Integer = 2

    Public Const SYS_ID_GRAPHIC_SELECT_MODE_01_AXIS As Integer = 1
    Public Const SYS_ID_GRAPHIC_SELECT_MODE_02_BORDER As Integer = 2
    Public Const SYS_ID_GRAPHIC_SELECT_MODE_03_SPAN As Integer = 3
    Public Const SYS_ID_GRAPHIC_SELECT_MODE_04_SUPPORT As Integer = 4

    ''' <summary>
    ''' Bottom and top section bar option IDs each start at 1 and pair with the
    ''' SYS_TEXT_SECTION_BAR_TYPE_ string of the same suffix.
    ''' </summary>
    Public Const SYS_ID_SECTION_BAR_TYPE_BOTTOM_01_KHONG_CO_THEP_LOP_DUOI As Integer = 1
    Public Const SYS_ID_SECTION_BAR_TYPE_BOTTOM_02_CHAM_PHIA_TREN As Integer = 2
    Public Const SYS_ID_SECTION_BAR_TYPE_BOTTOM_03_CHAM_PHIA_DUOI As Integer = 3
    Public Const SYS_TEXT_SECTION_BAR_TYPE_BOTTOM_01_KHONG_CO_THEP_LOP_DUOI As String = "Không có thép"
    Public Const SYS_TEXT_SECTION_BAR_TYPE_BOTTOM_02_CHAM_PHIA_TREN As String = "Thép ngang phía dưới"
    Public Const SYS_TEXT_SECTION_BAR_TYPE_BOTTOM_03_CHAM_PHIA_DUOI As String = "Thép chấm phía dưới"

    Public Const SYS_ID_SECTION_BAR_TYPE_TOP_01_KHONG_CO_THEP_MU As Integer = 1
    Public Const SYS_ID_SECTION_BAR_TYPE_TOP_02_THEP_MU_HAI_BEN As Integer = 2
    Public Const SYS_ID_SECTION_BAR_TYPE_TOP_03_THEP_MU_BEN_TRAI As Integer = 3
    Public Const SYS_ID_SECTION_BAR_TYPE_TOP_04_THEP_MU_BEN_PHAI As Integer = 4
    Public Const SYS_ID_SECTION_BAR_TYPE_TOP_05_THEP_LOP_TREN_DAY_DU As Integer = 5
    Public Const SYS_TEXT_SECTION_BAR_TYPE_TOP_01_KHONG_CO_THEP_MU As String = "Không có thép"
    Public Const SYS_TEXT_SECTION_BAR_TYPE_TOP_02_THEP_MU_HAI_BEN As String = "Thép mũ 2 bên"
    Public Const SYS_TEXT_SECTION_BAR_TYPE_TOP_03_THEP_MU_BEN_TRAI As String = "Thép mũ bên trái"
    Public Const SYS_TEXT_SECTION_BAR_TYPE_TOP_04_THEP_MU_BEN_PHAI As String = "Thép mũ bên phải"
    Public Const SYS_TEXT_SECTION_BAR_TYPE_TOP_05_THEP_LOP_TREN_DAY_DU As String = "Thép trên đầy đủ"

    ''' <summary>
    ''' Layer names are taken from the LA_ functions once, at module initialization. Several fields
    ''' take their value from the same function.
    ''' </summary>
    Public SYS_L_VTS_STEEL As String = LA_TD()   'Thong tin thanh thep duoi
    Public SYS_L_VTS_STEEL_TOP As String = LA_TC()   'Thong tin thanh thep tren
    Public SYS_L_VTS_STEEL_BOTTOM As String = LA_TC()   'Thong tin thanh thep duoi
    Public SYS_L_VTS_TEXT As String = LA_TEXT()   'Thong tin van ban
    Public SYS_L_VTS_TEXT_THEP As String = LA_TEXT()   'Thong tin ghi chu thep
    Public SYS_L_VTS_TEXT_SOTHEP As String = LA_TEXT_MC()  'Thong tin ghi chu thep
    Public SYS_L_VTS_TEXT_TCK As String = LA_TEXT()   'Thong tin ghi chu thep
    Public SYS_L_VTS_TEXT_SLCK As String = LA_TEXT()   'Thong tin ghi chu thep
    Public SYS_L_VTS_TEXT_TK As String = LA_TEXT()   'Thong tin ghi chu thep
    Public SYS_L_VTS_THONG_KE As String = LA_BT()   'Thong tin thong ke
    Public SYS_L_VTS_TEXT_THCT As String = LA_TEXT()   'Thong tin thong ke
    Public SYS_L_VTS_DIM As String = LA_DIM()   'Thong tin kich thuoc

    Public SYS_L_VTS_BORDER As String = LA_BT()    'Thong tin bien dam
    Public SYS_L_VTS_AXIS As String = LA_TRUC()   'Thong tin truc dam
    Public SYS_L_VTS_CHI As String = LA_KHAC()    'Thong tin chi

    Public SYS_L_KHONG_IN_SAN As String = LA_KHAC()    'Khong in san

    ''' <summary>
    ''' Bounds 0 to 10000 give a fixed 10001 slots.
    ''' </summary>
    Public TK_List_SAN(10000) As Thong_Ke_Info


    Public Const SYS_ID_LAYER_TYPE_01_AXIS As Integer = 1
    Public Const SYS_ID_LAYER_TYPE_02_BORDER As Integer = 2

    ''' <summary>
    ''' 350 / 1 is a Double division converted to the Integer constant, which gives 350; the row
    ''' height likewise gives 90.
    ''' </summary>
    Public Const SYS_TK_TITLE_HEIGHT As Integer = 350 / 1    '350
    Public Const SYS_TK_ROW_HEIGHT As Integer = 90 / 1   '90

    Public Const SYS_ID_TK_SYMBOL_CK As Integer = 1
    Public Const SYS_ID_TK_SYMBOL_TK As Integer = 2

    Public SYS_TEXT_MAIN_CAPTION As String = "CSD"

    Public SYS_DEMO_Time_Left As Integer = 9

    ''' <summary>
    ''' Reads the layer records from Data\csd4.arx under the application path into
    ''' Data_Section_Layer_List, one record per element starting at index 1, and sets
    ''' Data_Section_Layer_Num to the number of records read.
    ''' </summary>
    Public Sub Config_Load_Layer_list()

        Dim LS_PATH As String

        Dim LF_Num As Integer


        LS_PATH = Return_App_Path_SAN() & "Data\csd4.arx"

        LF_Num = FreeFile()

        ' The count is reset before the open, so a failed open leaves an empty list.
        Data_Section_Layer_Num = 0

        ' Any failure from here on, including a missing file, jumps to err_, which zeroes the
        ' count. Records already copied into the array stay there but are no longer counted.
        On Error GoTo err_
        ' The record length comes from element 0, which must exist and is never filled by this
        ' loop.
        FileOpen(LF_Num, LS_PATH,
OpenMode.Random, OpenAccess.Read, OpenShare.Default, [Len](Data_Section_Layer_List(0)))

        Do While (Not EOF(LF_Num))


            Data_Section_Layer_Num = Data_Section_Layer_Num + 1

            ' Grows the array by one element each pass while keeping earlier records; for 3
            ' records the array ends with indices 0 to 3.
            ReDim Preserve Data_Section_Layer_List(Data_Section_Layer_Num)

            ' Record number -1 reads the record after the previous read, so records arrive in file
            ' order.
            FileGet(LF_Num, Data_Section_Layer_List(Data_Section_Layer_Num), -1)

        Loop


        FileClose(LF_Num)

        Exit Sub


err_:
        Data_Section_Layer_Num = 0
        FileClose(LF_Num)

    End Sub

    ''' <summary>
    ''' Rewrites csd4.arx from records 1 to Data_Section_Layer_Num. It has no error handler, so an
    ''' I/O failure propagates to the caller.
    ''' </summary>
    Public Sub Config_Save_Layer_List()

        Dim LS_PATH As String
        LS_PATH = Return_App_Path_SAN() & "Data\csd4.arx"
        ' Deleting first matters because writing records over an existing random-access file would
        ' leave any trailing old records in place when the list has shrunk.
        If System.IO.File.Exists(LS_PATH) Then
            System.IO.File.Delete(LS_PATH)
        End If
        Dim LF_Num As Integer
        LF_Num = FreeFile()
        FileOpen(LF_Num, LS_PATH,
        OpenMode.Random, OpenAccess.Write, OpenShare.Default, [Len](Data_Section_Layer_List(0)))
        For i = 1 To Data_Section_Layer_Num
            ' File record i holds array index i, which is the same mapping Config_Load_Layer_list
            ' reads back sequentially.
            FilePut(LF_Num, Data_Section_Layer_List(i), i)
        Next i

        FileClose(LF_Num)

    End Sub

    ''' <summary>
    ''' Starts an empty section project: counts go to zero and each list is cut back to indices 0
    ''' and 1, keeping element 0 for the record length. The layer list is not touched.
    ''' </summary>
    Public Sub Project_Section_New()

        Data_Section_Axis_Num = 0
        ReDim Data_Section_Axis_List(1)

        Data_Section_Border_Num = 0
        ReDim Data_Section_Border_List(1)

        Data_Section_Span_Num = 0
        ReDim Data_Section_Span_List(1)

        ' Supports have no count to reset, because their size follows the span count.
        ReDim Data_Section_Support_List(1)

        SYS_Load_File_Status_SAN = True

        ' Clears the grid rows and the drawing picture so the form matches the emptied data.
        With frmDrawSection1

            .dataGEO_Axis.Rows.Clear()
            .dataGEO_Border.Rows.Clear()
            .dataGEO_Span.Rows.Clear()
            .dataBarBottom.Rows.Clear()
            .dataBarTop.Rows.Clear()

            GRAPHIC_Clear_Pic(.picModel)

        End With

    End Sub

    ''' <summary>
    ''' Writes the project as five files. File_Name holds the single work-log record, and four
    ''' siblings named after its base name with suffixes 1 to 4 and extension .arx hold axes,
    ''' borders, spans and supports. For example, C:\Proj\slab.sec gives C:\Proj\slab1.arx through
    ''' C:\Proj\slab4.arx. There is no error handler, so a failure partway through leaves the
    ''' earlier files already written.
    ''' </summary>
    Public Sub Project_Save_As_Ex(File_Name As String)

        Dim LS_Path = System.IO.Path.GetDirectoryName(File_Name)
        Dim LS_MainFile As String = System.IO.Path.GetFileNameWithoutExtension(File_Name)

        ' GetDirectoryName returns the folder without a trailing separator except for a drive root
        ' such as C:\, so the separator is added only when it is missing.
        If LS_Path.Right(1) <> "\" Then LS_Path = LS_Path & "\"

        Dim LS_File_Axis_Path As String = LS_Path & LS_MainFile & "1.arx"
        Dim LS_File_Border_Path As String = LS_Path & LS_MainFile & "2.arx"
        Dim LS_File_Span_Path As String = LS_Path & LS_MainFile & "3.arx"
        Dim LS_File_Support_Path As String = LS_Path & LS_MainFile & "4.arx"

        Dim LF_Num As Integer

        LF_Num = FreeFile()

        If System.IO.File.Exists(File_Name) Then
            System.IO.File.Delete(File_Name)
        End If


        ' The work-log fields are read from the section form at save time. Val takes the leading
        ' numeric part of the text, so "200mm" is saved as 200 and non-numeric text is saved as 0.
        SYS_Section_Work_Log.A_PhuongX = frmDrawSection1.radDIR_X.Checked
        SYS_Section_Work_Log.B_Slab_Thick = Val(frmDrawSection1.txtGEO_Chieu_Day_San_Mac_Dinh.Text)
        SYS_Section_Work_Log.C_Cao_Do_San = Val(frmDrawSection1.txtGEO_Cao_Do_San.Text)
        ' The length of SYS_Section_Work_Log sets the record size, and only record 1 is written.
        FileOpen(LF_Num, File_Name, OpenMode.Random, OpenAccess.Write, OpenShare.Default, [Len](SYS_Section_Work_Log))
        FilePut(LF_Num, SYS_Section_Work_Log, 1)
        FileClose(LF_Num)

        Dim i As Integer
        LF_Num = FreeFile()

        ' Each companion file is deleted before it is opened, so stale records past the new count
        ' do not remain.
        If System.IO.File.Exists(LS_File_Axis_Path) Then
            System.IO.File.Delete(LS_File_Axis_Path)
        End If
        FileOpen(LF_Num, LS_File_Axis_Path, OpenMode.Random, OpenAccess.Write, OpenShare.Default, [Len](Data_Section_Axis_List(0)))
        For i = 1 To Data_Section_Axis_Num
            FilePut(LF_Num, Data_Section_Axis_List(i), i)
        Next i

        FileClose(LF_Num)

        LF_Num = FreeFile()
        If System.IO.File.Exists(LS_File_Border_Path) Then
            System.IO.File.Delete(LS_File_Border_Path)
        End If
        FileOpen(LF_Num, LS_File_Border_Path, OpenMode.Random, OpenAccess.Write, OpenShare.Default, [Len](Data_Section_Border_List(0)))
        For i = 1 To Data_Section_Border_Num
            FilePut(LF_Num, Data_Section_Border_List(i), i)
        Next i

        FileClose(LF_Num)

        LF_Num = FreeFile()
        If System.IO.File.Exists(LS_File_Span_Path) Then
            System.IO.File.Delete(LS_File_Span_Path)
        End If
        FileOpen(LF_Num, LS_File_Span_Path, OpenMode.Random, OpenAccess.Write, OpenShare.Default, [Len](Data_Section_Span_List(0)))
        For i = 1 To Data_Section_Span_Num
            FilePut(LF_Num, Data_Section_Span_List(i), i)
        Next i

        FileClose(LF_Num)

        LF_Num = FreeFile()
        If System.IO.File.Exists(LS_File_Support_Path) Then
            System.IO.File.Delete(LS_File_Support_Path)
        End If
        FileOpen(LF_Num, LS_File_Support_Path, OpenMode.Random, OpenAccess.Write, OpenShare.Default, [Len](Data_Section_Support_List(0)))
        ' Supports are written from index 0 through Data_Section_Span_Num, which is one more
        ' record than the span count, into records starting at 1. With 3 spans, supports 0 to 3 go
        ' to records 1 to 4. Unlike the other lists, index 0 holds data here.
        For i = 0 To Data_Section_Span_Num
            FilePut(LF_Num, Data_Section_Support_List(i), i + 1)
        Next i

        FileClose(LF_Num)

        Exit Sub

    End Sub

End Module
