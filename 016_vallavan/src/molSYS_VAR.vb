''' <summary>
''' Holds the program-wide shared state: fixed-size arrays for plans, beams, spans, supports and bar
''' data, the counts that bound them, paired ID/text constants for each category, and default design
''' parameters. The helpers in molFunc read these fields directly. Span_List and Support_List are
''' indexed by node, with Span_Num as the last node, and Plan_List runs from 1 to Plan_Num. Because
''' everything is public module state, callers must fill a list and set its count before calling any
''' helper that reads it.
''' </summary>
Module molSYS_VAR
    Public Const SYS_MAIN_CAPTION As String = "Thiết kế dầm bê tông cốt thép."
    Public Const SYS_SAY_HELLO As String = "vallaVan - Thanks for using!"
    Public SYS_File_Name As String
    Public SYS_Load_File_Status As Boolean



    ''' <summary>
    ''' Declared with upper bound 50, giving slots 0 to 50. Relist_Plan_List fills the list box from
    ''' index 1 to Plan_Num, so Plan_Num must stay at or below 50.
    ''' </summary>
    Public Plan_List(50) As PLAN_INFO
    ''' <summary>
    ''' Indexed as (Plan_ID, Beam_ID). Relist_Beam_List walks Beam_ID from 1 to
    ''' Plan_List(Plan_ID).D_Beam_Num, so that count must stay at or below 200.
    ''' Return_Project_Beam_Folder_Name uses the B_CODE found here as the last folder segment.
    ''' </summary>
    Public Plan_Beam_List(50, 200) As Beam_General_Info
    ''' <summary>
    ''' Span_List and Support_List share node numbering. Each extend check reads Support_List(iNode)
    ''' and compares Span_List(iNode), the left span, with Span_List(iNode + 1), the right span.
    ''' </summary>
    Public Span_List(50) As Span_Info
    Public Support_List(50) As Support_Info
    Public Rebar_List(50) As Beam_Rebar_Info
    '
    Public Bar_Main_Bottom_List(50) As Bar_Main_Info
    Public Bar_Add_Bottom_List(50) As Bar_Add_Info
    '
    Public Bar_Main_Top_List(50) As Bar_Main_Info
    Public Bar_Add_Top_List(50) As Bar_Add_Info
    '
    Public Stirrup_List(50) As Stirrup_Info
    Public SubPoint_List(50, 10) As SubPoint_Info
    '
    Public Bar_Typical_Mid_List(50) As Bar_Typical_Mid_Info
    Public Bar_Typical_Top_List(50) As Bar_Typical_Top_Info
    Public Hungbar_List(50) As Bar_Main_Info
    '
    Public CONKE_List(50) As CONKE_Span_Serial_Info

    Public Section_List(150) As Section_Serial_Info
    Public Section_Label_List(50) As Section_Label_Info
    '=================================================================

    Public SYS_Draw_Scale As Integer = 30
    ''' <summary>
    ''' Computed once from the initial SYS_Draw_Scale, giving 25 / 30 ≈ 0.833. Later changes to
    ''' SYS_Draw_Scale do not update this factor unless it is reassigned too.
    ''' </summary>
    Public SYS_Draw_Scale_factor As Decimal = 25 / SYS_Draw_Scale
    '====================================
    Public SYS_TK_Tru_BT_San As Boolean
    '
    Public SYS_Config As Config_Info
    '
    ' Xac dinh ID support
    Public Const SYS_ID_SUPPORT_TYPE_01_COLUMN As Integer = 1
    Public Const SYS_ID_SUPPORT_TYPE_02_WALL As Integer = 2
    Public Const SYS_ID_SUPPORT_TYPE_03_WALL2 As Integer = 3
    Public Const SYS_ID_SUPPORT_TYPE_04_BEAM As Integer = 4
    Public Const SYS_ID_SUPPORT_TYPE_05_CONSOLE As Integer = 5
    Public Const SYS_ID_SUPPORT_TYPE_06_FREE As Integer = 6
    Public Const SYS_ID_SUPPORT_TYPE_07_COLUMN_TOP As Integer = 7
    '
    Public Const SYS_TEXT_SUPPORT_TYPE_01_COLUMN As String = "Cột"
    Public Const SYS_TEXT_SUPPORT_TYPE_02_WALL As String = "Vách I"
    Public Const SYS_TEXT_SUPPORT_TYPE_03_WALL2 As String = "Vách II"
    Public Const SYS_TEXT_SUPPORT_TYPE_04_BEAM As String = "Dầm đỡ"
    Public Const SYS_TEXT_SUPPORT_TYPE_05_CONSOLE As String = "Console đỡ dầm"
    Public Const SYS_TEXT_SUPPORT_TYPE_06_FREE As String = "Console tự do"
    Public Const SYS_TEXT_SUPPORT_TYPE_07_COLUMN_TOP As String = "Cột mái"
    '=============================================================
    ' xac dinh id tab  section
    Public Const SYS_ID_TAB_SECTION_01_GEOMETRY As Integer = 1
    Public Const SYS_ID_TAB_SECTION_02_SLAB As Integer = 2
    Public Const SYS_ID_TAB_SECTION_03_SUPPORT As Integer = 3
    Public Const SYS_ID_TAB_SECTION_04_BAR_MAIN_BOT As Integer = 4
    Public Const SYS_ID_TAB_SECTION_05_BAR_ADD_BOT As Integer = 5
    Public Const SYS_ID_TAB_SECTION_06_BAR_MAIN_TOP As Integer = 6
    Public Const SYS_ID_TAB_SECTION_07_BAR_ADD_TOP As Integer = 7
    Public Const SYS_ID_TAB_SECTION_08_STIRRUP As Integer = 8
    Public Const SYS_ID_TAB_SECTION_09_SUB_POINT As Integer = 9
    Public Const SYS_ID_TAB_SECTION_10_GENERAL_INFO As Integer = 10
    '
    ' Xac dinh id sức chịu tải canh treo
    Public Const SYS_ID_BAR_CAPACITY_00_1THANH As Integer = 0
    Public Const SYS_ID_BAR_CAPACITY_01_3THANH As Integer = 1
    Public Const SYS_ID_BAR_CAPACITY_02_4THANH_LOAI_1 As Integer = 2
    Public Const SYS_ID_BAR_CAPACITY_03_4THANH_LOAI_2 As Integer = 3
    Public Const SYS_ID_BAR_CAPACITY_04_5THANH_LOAI_1 As Integer = 4
    Public Const SYS_ID_BAR_CAPACITY_05_5THANH_LOAI_2 As Integer = 5
    Public Const SYS_ID_BAR_CAPACITY_06_6THANH As Integer = 6
    Public Const SYS_ID_BAR_CAPACITY_07_7THANH As Integer = 7
    Public Const SYS_ID_BAR_CAPACITY_08_9THANH As Integer = 8
    Public Const SYS_ID_BAR_CAPACITY_09_10THANH As Integer = 9
    Public Const SYS_ID_BAR_CAPACITY_10_8THANH As Integer = 10
    Public Const SYS_ID_BAR_CAPACITY_11_11THANH As Integer = 11
    Public Const SYS_ID_BAR_CAPACITY_12_12THANH As Integer = 12
    Public Const SYS_ID_BAR_CAPACITY_13_13THANH As Integer = 13
    Public Const SYS_ID_BAR_CAPACITY_14_14THANH As Integer = 14
    Public Const SYS_ID_BAR_CAPACITY_15_15THANH As Integer = 15
    Public Const SYS_ID_BAR_CAPACITY_16_16THANH As Integer = 16
    Public Const SYS_ID_BAR_CAPACITY_17_17THANH As Integer = 17
    Public Const SYS_ID_BAR_CAPACITY_18_18THANH As Integer = 18
    Public Const SYS_ID_BAR_CAPACITY_19_19THANH As Integer = 19
    Public Const SYS_ID_BAR_CAPACITY_20_20THANH As Integer = 20
    '=================================================================
    Public Const SYS_TEXT_BAR_CAPACITY_01_3THANH As String = "3 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_02_4THANH_LOAI_1 As String = "4 thanh loại 1"
    Public Const SYS_TEXT_BAR_CAPACITY_03_4THANH_LOAI_2 As String = "4 thanh loại 2"
    Public Const SYS_TEXT_BAR_CAPACITY_04_5THANH_LOAI_1 As String = "5 thanh loai 1"
    Public Const SYS_TEXT_BAR_CAPACITY_05_5THANH_LOAI_2 As String = "5 thanh loại 2"
    Public Const SYS_TEXT_BAR_CAPACITY_06_6THANH As String = "6 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_07_7THANH As String = "7 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_08_9THANH As String = "9 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_09_10THANH As String = "10 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_10_8THANH As String = "8 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_11_11THANH As String = "11 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_12_12THANH As String = "12 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_13_13THANH As String = "13 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_14_14THANH As String = "14 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_15_15THANH As String = "15 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_16_16THANH As String = "16 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_17_17THANH As String = "17 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_18_18THANH As String = "18 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_19_19THANH As String = "19 thanh"
    Public Const SYS_TEXT_BAR_CAPACITY_20_20THANH As String = "20 thanh"
    '
    ' Định nghĩa cách phân bố
    Public Const SYS_ID_STIRRUP_PHANBO_01_DEU = 1
    Public Const SYS_ID_STIRRUP_PHANBO_02_14 = 2
    ' Định nghĩa chuỗi phân bố
    Public Const SYS_TEXT_STIRRUP_PHANBO_01_DEU = "Đều"
    Public Const SYS_TEXT_STIRRUP_PHANBO_02_14 = "1/4"
    '
    ' Định nghĩa stirrup type
    Public Const SYS_ID_STIRRUP_TYPE_01_DAI_KEP As Integer = 1
    Public Const SYS_ID_STIRRUP_TYPE_02_DAI_LONG_KIN As Integer = 2
    Public Const SYS_ID_STIRRUP_TYPE_03_DAI_LONG_CHU_U As Integer = 3
    Public Const SYS_ID_STIRRUP_TYPE_04_DAI_MOC As Integer = 4
    Public Const SYS_ID_STIRRUP_TYPE_05_DAI_DON As Integer = 5
    '
    Public Const SYS_TEXT_STIRRUP_TYPE_01_DAI_KEP As String = "Đai Kép"
    Public Const SYS_TEXT_STIRRUP_TYPE_02_DAI_LONG_KIN As String = "Đai Lồng kín"
    Public Const SYS_TEXT_STIRRUP_TYPE_03_DAI_LONG_CHU_U As String = "Đai Lồng chữ U"
    Public Const SYS_TEXT_STIRRUP_TYPE_04_DAI_MOC As String = "Đai Móc"
    Public Const SYS_TEXT_STIRRUP_TYPE_05_DAI_DON As String = "Đai Đơn"
    '
    '
    Public Const SYS_ID_SUBPOINT_TYPE_01_BEAM As Integer = 1
    Public Const SYS_ID_SUBPOINT_TYPE_02_PILAR As Integer = 2
    'DINH NGHIA LOAI THANH CHIEU
    Public Const SYS_ID_SUBPOINT_TYPICAL_TYPE_01_STIRRUP As Integer = 1
    Public Const SYS_ID_SUBPOINT_TYPICAL_TYPE_02_HUNGBAR As Integer = 2
    '
    Public Const SYS_ID_CACH_TINH_NEO_01_Lo As Integer = 1
    Public Const SYS_ID_CACH_TINH_NEO_02_None As Integer = 2
    '
    ' Property  Option
    Public SYS_CACH_TINH_NEO As Integer = 1
    ' Chieu dai neo tren va duoi cua cac loai theo thuat toan
    Public SYS_Bar_Lov_Top As Integer = 30
    Public SYS_Bar_Lov_Bottom As Integer = 20
    Public SYS_Bar_Loc_Top As Integer = 30
    Public SYS_Bar_Loc_Bottom As Integer = 20
    Public SYS_Bar_Lod_Top As Integer = 30
    Public SYS_Bar_Lod_Bottom As Integer = 20
    '
    ' Chieu dai cong cua to
    Public SYS_Bar_Lo_Add As Integer = 10
    '
    ' Chia ra norlazo nhieu doan
    Public SYS_Bar_Div_Bottom As Integer = 8
    Public SYS_Bar_Div_Top_1 As Integer = 3
    Public SYS_Bar_Div_Top_2 As Integer = 4
    Public SYS_Bar_Div_Top_3 As Integer = 5
    '
    ' Chieu dai noi chong
    Public SYS_TK_Chieu_dai_noi_chong As Decimal = 30
    ' Cac thong so cua thanh choang mach 1 van
    Public SYS_Bar_Typical_Mid_H As Integer = 600
    Public SYS_Bar_Typical_Mid_Fi As Integer = 14
    Public SYS_Bar_Typical_Mid_Len As Integer = 100
    ''' <summary>
    ''' This spacing is the step A used in the count above. Changing it shifts every threshold.
    ''' </summary>
    Public SYS_Bar_Typical_Mid_A As Integer = 400
    Public SYS_Bar_Typical_Mid_Stirrup_Fi As Integer = 8
    Public SYS_Bar_Typical_Mid_Stirrup_A As Integer = 600
    '
    ' cac thong so cua thanh chong mat
    Public SYS_Bar_Typical_Top_Fi As Integer = 14
    Public SYS_Bar_Typical_Top_Len As Integer = 500
    '
    Public SYS_STIRRUP_SUB_Fi As Integer = 8
    Public SYS_STIRRUP_SUB_A As Integer = 600
    Public SYS_CONKE_Fi As Integer = 25
    Public SYS_CONKE_A1 As Integer = 2000
    Public SYS_CONKE_ENABLE As Boolean = True

    ''' <summary>
    ''' Round_50 and Round_Hoop raise any result below this value up to it. For example,
    ''' Round_50(120) gives Math.Round(2.4) = 2, then 100, then 150. Round_50(180) gives 4, then
    ''' 200.
    ''' </summary>
    Public SYS_Hoop_Lenght_Min As Integer = 150
    '
    Public SYS_Hungbar_Leg As Integer = 200
    '
    ' Bien dinh nghia ky hieu rai thep
    Public SYS_MISC_ASymbol As String = ky_hieu_rai_thep_MD()


    '
    Public SYS_Dim_Add_Bottom As Boolean = True
    '
    ' Thong so tinh toan cua dam ban
    Public SYS_DB_H1 As Decimal = 100
    Public SYS_DB_H2 As Decimal = 150
    Public SYS_DB_H3 As Decimal = 150
    Public SYS_DB_H4 As Decimal = 100
    Public SYS_DB_H5 As Decimal = 100
    Public SYS_DB_H6 As Decimal = 150
    '
    Public SYS_Break_At_Lenght As Integer = 150
    ' Ao1 bien kieu decimal
    Public SYS_Bar_Ao1 As Decimal = 25
    ' Ao2 bien kieu decimal
    Public SYS_Bar_Ao2 As Decimal = 25
    ' Lop bo norlazo ve
    Public SYS_Bar_Ao As Decimal = 25
    ' Chieu cao cua frame
    Public Const SYS_DB_FRAME_H As Decimal = 2800
    ' Chieu rong cua frame
    Public Const SYS_DB_FRAME_W As Decimal = 2000
    Public Const SYS_DB_FRAME_TOP As Decimal = 700
    Public Const SYS_DB_FRAME_LINE_LEFT As Decimal = 925

    ' Chieu cao chu
    Public SYS_D_TextH_SM As Decimal = caochu_MD()
    Public SYS_D_TextH_BIG As Decimal = caochu_MD() * 2
    Public SYS_D_TextH_MID As Decimal = caochu_MD() * 1.4

    Public SYS_D_TextFoot As Decimal = 20
    Public Const SYS_D_TextWF As Decimal = 0.75
    ''' <summary>
    ''' Both dimension offsets come from kc2dim() at initialization and hold whatever it returned
    ''' then.
    ''' </summary>
    Public SYS_D_DimFoot1 As Decimal = kc2dim()
    Public SYS_D_DimFoot2 As Decimal = kc2dim()

    Public SYS_DIMSTYLE As String = "SDIM25"
    Public SYS_DIMSTYLE_SUB As String = "SDIM25"
    Public Const SYS_TS_TextStyleSM As String = "STEXT"
    Public Const SYS_TS_TextStyleBIG As String = "STEXT"

    '
    Public Max_Y As Decimal
    Public Min_Y As Decimal

    Public Beam_DIM_Axis_Num As Integer

    Public Section_Num As Integer
    '
    Public Bar_Label_Num As Integer
    '
    Public SYS_GET_OUT As Boolean
    '
    Public Beam_DIM_Axis_List(1) As Decimal
    Public Beam_DIM_Span_List(1) As STR_BEAM_DIM_SPAN_INFO
    Public Beam_DIM_SUP_List(1) As STR_BEAM_DIM_SUP_INFO
    '
    Public Hungbar_Num As Integer




    Public General_Info As Beam_General_Info

    Public Beam_Section_Total_Info As Beam_Section_Info
    '
    Public Plan_Num As Integer
    Public ID_Array As ArrayList

    ''' <summary>
    ''' The right-node extend checks return False when iNode equals Span_Num, and the left-node
    ''' checks do the same at iNode = 0. Those two values act as the beam's end nodes.
    ''' </summary>
    Public Span_Num As Integer

    Public Bar_Main_Top_Num As Integer
    Public Bar_Main_Bottom_Num As Integer
    Public Bar_Add_Top_Num As Integer
    Public Bar_Add_Bottom_Num As Integer



    Public Bar_Typical_Mid_Num As Integer


    ''' <summary>
    ''' The keys follow a pattern. The tens digit marks top bars (1x), bottom bars (2x) or span
    ''' border (3x). The units digit marks main (1), add M (2) or add K (3).
    ''' </summary>
    Public Const SYS_XData_Key_Main_Top As Integer = 11
    Public Const SYS_XData_Key_Add_Top_M As Integer = 12
    Public Const SYS_XData_Key_Add_Top_K As Integer = 13

    Public Const SYS_XData_Key_Main_Bottom As Integer = 21
    Public Const SYS_XData_Key_Add_Bottom_M As Integer = 22
    Public Const SYS_XData_Key_Add_Bottom_K As Integer = 23

    Public Const SYS_XData_Key_Span_Border_Bottom As Integer = 32

End Module
