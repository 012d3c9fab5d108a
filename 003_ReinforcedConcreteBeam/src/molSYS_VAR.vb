''' <summary>
''' Holds the program's shared state as module-level Public fields and constants, so every form and
''' module reads and writes one copy. Fixed-size arrays store plans, beams, spans, supports, rebar
''' counts, bars, stirrups and sub-points, each paired with a separate count field that the calling
''' code must keep within the array bounds. The import arrays start with a single slot and must be
''' resized before they can hold more. The constant groups pair integer IDs with display texts; the
''' Integer fields that hold such IDs do not restrict them to these values.
''' </summary>
Module molSYS_VAR
	Public SYS_File_Name As String
	Public SYS_File_Import As String
	Public SYS_Dialog_Result As Integer
	Public SYS_Beam_Editor_Status As Integer
	Public SYS_Beam_Copy_Status As Integer

	Public SYS_DEMO_Time_Left As Integer = 9
	Public Const SYS_MAIN_CAPTION As String = "Concrete Beam Design"


	''' <summary>
	''' Plan_List(50) has 51 slots, indexes 0 to 50; Plan_Num is not tied to that size, so an index
	''' of 51 or more throws IndexOutOfRangeException.
	''' </summary>
	Public Plan_List(50) As PLAN_INFO
	''' <summary>
	''' Only index 0 exists here, so holding more needs ReDim, and ReDim Preserve is required to
	''' keep the entries already stored.
	''' </summary>
	Public Import_Plan_List(0) As PLAN_INFO
	Public Plan_Num As Integer
	Public Import_Plan_Num As Integer
	Public SYS_Current_Plan_ID As Integer

	Public SYS_Current_Beam_ID As Integer
	''' <summary>
	''' 51 by 201 gives 10,251 records; the first bound, 50, equals Plan_List's bound.
	''' </summary>
	Public Plan_Beam_List(50, 200) As Beam_General_Info
	''' <summary>
	''' ReDim Preserve can change only the last dimension of this two-dimensional array; growing the
	''' first dimension needs a plain ReDim, which clears every entry.
	''' </summary>
	Public Import_Plan_Beam_List(0, 0) As Beam_General_Info 'LUU TRU DAM CAN IMPORT


	''' <summary>
	''' These three arrays share the bound 50, so an index valid for one is valid for all; Span_Num
	''' must not exceed it.
	''' </summary>
	Public Span_List(50) As Span_Info
	Public Support_List(50) As Support_Info
	Public Rebar_List(50) As Beam_Rebar_Info
	Public Span_Num As Integer

	''' <summary>
	''' The bottom and top lists each have 51 slots and their own counter; the added-bar lists hold
	''' Bar_Add_Info, not Bar_Main_Info.
	''' </summary>
	Public Bar_Main_Bottom_List(50) As Bar_Main_Info
	Public Bar_Add_Bottom_List(50) As Bar_Add_Info 'Không tách 2 lớp
	Public Bar_Main_Bottom_Num As Integer
	Public Bar_Add_Bottom_Num As Integer
	Public Bar_Main_Top_List(50) As Bar_Main_Info
	Public Bar_Add_Top_List(50) As Bar_Add_Info 'Không tách 2 lớp
	Public Bar_Main_Top_Num As Integer
	Public Bar_Add_Top_Num As Integer
	Public Stirrup_List(50) As Stirrup_Info
	''' <summary>
	''' 51 by 11 slots, so the second index runs 0 to 10.
	''' </summary>
	Public SubPoint_List(50, 10) As SubPoint_Info

	''' <summary>
	''' Both are single Structure records, so assigning them to or from a local variable copies
	''' every nested field.
	''' </summary>
	Public General_Info As Beam_General_Info 'Load khi edit
	Public Beam_Section_Total_Info As Beam_Section_Info
	Public SYS_Load_File_Status As Boolean

	Public SYS_Draw_Scale As Decimal
	Public SYS_Draw_Xo As Decimal
	Public SYS_Draw_Yo As Decimal
	Public SYS_Draw_Ymax As Decimal
	Public SYS_Draw_Ymin As Decimal

	''' <summary>
	''' A compile-time constant of 8, kept apart from Config_Typical_Info.M_Typical_Bar_Bottom_Div,
	''' which can change at run time; changing this one needs a rebuild.
	''' </summary>
	Public Const SYS_Bar_Bottom_Div As Integer = 8

	Public SYS_Config As Config_Info
	Public SYS_Config_Parameter As Config_Parameter_Info
	''' <summary>
	''' These start at 1, not 0; SYS_Tab_Section's start value equals
	''' SYS_ID_TAB_SECTION_01_GEOMETRY.
	''' </summary>
	Public SYS_Tab_Section As Integer = 1
	Public SYS_Current_Span As Integer = 1
	Public SYS_Current_Support As Integer = 1
	''' <summary>
	''' Defaults are 30 for top, 20 for bottom and 10 for the added value; they are separate storage
	''' from the Config_Lo_Info fields of similar names, so changing one does not change the other.
	''' </summary>
	Public SYS_Bar_Lov_Top As Integer = 30
	Public SYS_Bar_Lov_Bottom As Integer = 20
	Public SYS_Bar_Loc_Top As Integer = 30
	Public SYS_Bar_Loc_Bottom As Integer = 20
	Public SYS_Bar_Lod_Top As Integer = 30
	Public SYS_Bar_Lod_Bottom As Integer = 20
	Public SYS_Bar_Lo_Add As Integer = 10

	''' <summary>
	''' Eleven slots, indexes 0 to 10, while the count starts at 7.
	''' </summary>
	Public Config_Bar_Capacity_List(10) As Config_Bar_Capacity_Info
	Public Config_Bar_Capacity_Num As Integer = 7

	Public SYS_Lech_Mep_Dam_Cho_Phep As Integer = 50

#Region "LOAI DAM"
	''' <summary>
	''' Support IDs run 1 to 7, and each pairs with the text constant below that has the same
	''' suffix.
	''' </summary>
	Public Const SYS_ID_SUPPORT_TYPE_01_COLUMN As Integer = 1
	Public Const SYS_ID_SUPPORT_TYPE_02_WALL As Integer = 2
	Public Const SYS_ID_SUPPORT_TYPE_03_WALL2 As Integer = 3

	Public Const SYS_ID_SUPPORT_TYPE_04_BEAM As Integer = 4
	Public Const SYS_ID_SUPPORT_TYPE_05_CONSOLE As Integer = 5
	Public Const SYS_ID_SUPPORT_TYPE_06_FREE As Integer = 6
	Public Const SYS_ID_SUPPORT_TYPE_07_COLUMN_TOP As Integer = 7

	Public Const SYS_TEXT_SUPPORT_TYPE_01_COLUMN As String = "Cột"
	Public Const SYS_TEXT_SUPPORT_TYPE_02_WALL As String = "Vách"
	Public Const SYS_TEXT_SUPPORT_TYPE_03_WALL2 As String = "Vách loại 2"
	Public Const SYS_TEXT_SUPPORT_TYPE_04_BEAM As String = "Dầm đỡ"
	Public Const SYS_TEXT_SUPPORT_TYPE_05_CONSOLE As String = "Console đỡ dầm"
	Public Const SYS_TEXT_SUPPORT_TYPE_06_FREE As String = "Console tự do"
	Public Const SYS_TEXT_SUPPORT_TYPE_07_COLUMN_TOP As String = "Cột tầng mái"
#End Region
#Region "TAB SECTON"
	''' <summary>
	''' Ten tab IDs run 1 to 10 with no gap.
	''' </summary>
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
#End Region
#Region "CAP BO TRI THEP"
	''' <summary>
	''' Unlike the other groups these IDs start at 0 and run to 9, each paired with the text
	''' constant of the same suffix.
	''' </summary>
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

	Public Const SYS_TEXT_BAR_CAPACITY_00_1THANH As String = "1 thanh"
	Public Const SYS_TEXT_BAR_CAPACITY_01_3THANH As String = "3 thanh"
	Public Const SYS_TEXT_BAR_CAPACITY_02_4THANH_LOAI_1 As String = "4 thanh loại 1"
	Public Const SYS_TEXT_BAR_CAPACITY_03_4THANH_LOAI_2 As String = "4 thanh loại 2"
	Public Const SYS_TEXT_BAR_CAPACITY_04_5THANH_LOAI_1 As String = "5 thanh loai 1"
	Public Const SYS_TEXT_BAR_CAPACITY_05_5THANH_LOAI_2 As String = "5 thanh loại 2"
	Public Const SYS_TEXT_BAR_CAPACITY_06_6THANH As String = "6 thanh"
	Public Const SYS_TEXT_BAR_CAPACITY_07_7THANH As String = "7 thanh"
	Public Const SYS_TEXT_BAR_CAPACITY_08_9THANH As String = "9 thanh"
	Public Const SYS_TEXT_BAR_CAPACITY_09_10THANH As String = "10 thanh"
#End Region
#Region "KIEU DAI"
	''' <summary>
	''' These two IDs are the 1 and 2 values used by Stirrup_Info.C_Distr_Type.
	''' </summary>
	Public Const SYS_ID_STIRRUP_PHANBO_01_DEU As Integer = 1
	Public Const SYS_ID_STIRRUP_PHANBO_02_14 As Integer = 2
	Public Const SYS_TEXT_STIRRUP_PHANBO_01_DEU As String = "Đều"
	Public Const SYS_TEXT_STIRRUP_PHANBO_02_14 As String = "1/4"

	''' <summary>
	''' Five stirrup-type IDs run 1 to 5, each with the text constant of the same suffix below.
	''' </summary>
	Public Const SYS_ID_STIRRUP_TYPE_01_DAI_KEP As Integer = 1
	Public Const SYS_ID_STIRRUP_TYPE_02_DAI_LONG_KIN As Integer = 2
	Public Const SYS_ID_STIRRUP_TYPE_03_DAI_LONG_CHU_U As Integer = 3
	Public Const SYS_ID_STIRRUP_TYPE_04_DAI_MOC As Integer = 4
	Public Const SYS_ID_STIRRUP_TYPE_05_DAI_DON As Integer = 5

	Public Const SYS_TEXT_STIRRUP_TYPE_01_DAI_KEP As String = "Đai Kép"
	Public Const SYS_TEXT_STIRRUP_TYPE_02_DAI_LONG_KIN As String = "Đai Lồng kín"
	Public Const SYS_TEXT_STIRRUP_TYPE_03_DAI_LONG_CHU_U As String = "Đai Lồng chữ U"
	Public Const SYS_TEXT_STIRRUP_TYPE_04_DAI_MOC As String = "Đai Móc"
	Public Const SYS_TEXT_STIRRUP_TYPE_05_DAI_DON As String = "Đai Đơn"

#End Region
#Region "DIEM KHAO SAT"
	''' <summary>
	''' Both the sub-point type set and the typical-type set use 1 and 2, so a value only has
	''' meaning together with the field that holds it.
	''' </summary>
	Public Const SYS_ID_SUBPOINT_TYPE_01_BEAM As Integer = 1
	Public Const SYS_ID_SUBPOINT_TYPE_02_PILAR As Integer = 2
	Public Const SYS_ID_SUBPOINT_TYPICAL_TYPE_01_STIRRUP As Integer = 1
	Public Const SYS_ID_SUBPOINT_TYPICAL_TYPE_02_HUNGBAR As Integer = 2

#End Region
#Region "STARTUP"
	''' <summary>
	''' Here 0 is a named value, so an Integer left at its default already equals
	''' SYS_ID_STARTUP_00_NONE.
	''' </summary>
	Public Const SYS_ID_STARTUP_00_NONE As Integer = 0
	Public Const SYS_ID_STARTUP_01_NEW As Integer = 1
	Public Const SYS_ID_STARTUP_02_OPEN As Integer = 2
#End Region
#Region "BEAM EDITOR"
	''' <summary>
	''' No ID is 0, so an Integer field still at its default matches neither status.
	''' </summary>
	Public Const SYS_ID_BEAM_EDITOR_STATUS_01_NEW As Integer = 1
	Public Const SYS_ID_BEAM_EDITOR_STATUS_02_MOD As Integer = 2
#End Region

#Region "COPY"
	''' <summary>
	''' As with the editor status IDs, no copy ID is 0, so a default 0 matches neither.
	''' </summary>
	Public Const SYS_ID_BEAM_COPY_01_ON_FILE As Integer = 1
	Public Const SYS_ID_BEAM_COPY_02_IMPORT As Integer = 2
#End Region
End Module
