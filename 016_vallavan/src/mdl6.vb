' Holds the program-wide shared state for drawing column sections: page and scale settings, text
' and dimension style names, integer code constants, the story, group and column data arrays, and
' default design values. Several fields are set by calling helpers from the imported modules when
' the module is first used, so they keep those first results until they are assigned again. The
' section drawing routines read these fields directly, so an array must be sized and filled before
' any drawing routine indexes it.
Imports sxcad.math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.mdl5

Module mdl6
    Public SYS_GET_OUTc As Boolean
    Public SYS_Page_Size_ID As Integer = 1
    Public SYS_Page_Size_Scale As Decimal = 1.2
    Public SYS_FILE_PROJECT As String
    Public SYS_Load_File_Statusc As Boolean
    Public SYS_Dialog_Result As Integer
    Public SYS_Ti_Le_Mat_Dung As Decimal = 100
    ''' <summary>
    ''' Set once from Neo_thep_MD when the module initializes. SYS_TK_Chieu_dai_noi_chongc gets its
    ''' value from the same call, so the two fields start equal but change independently after that.
    ''' </summary>
    Public SYS_Chieu_Dai_Noi_Thep As Decimal = Neo_thep_MD()
    Public SYS_Kieu_The_Hien_Mat_Dung As Integer = 1
    Public SYS_Vi_Tri_Noi_Thep As Integer = 1
    '------------
    Public SYS_Current_Column_ID As Integer
    Public SYS_Current_GStory_ID As Integer
    '-----------
    '----------------------------------------------------------------
    Public Const SYS_TS_TextStyleSMc As String = "STEXT"   '----ten goi loai font chu cho ghi chu nho--TextStyleSM
    Public Const SYS_TS_TextStyleBIGc As String = "STEXT"  '----ten goi loai font chu cho ghi chu luon---- TextStyleBIG
    Public Const SYS_DIM_STYLE As String = "SDIM25"
    '--------------------------------------------------------------------
    Public Const SYS_ID_STARTUP_00_NONE As Integer = 0 '----TRANG THAI OPEN FILE
    Public Const SYS_ID_STARTUP_01_NEW As Integer = 1 '----TRANG THAI OPEN FILE
    Public Const SYS_ID_STARTUP_02_OPEN As Integer = 2 '----TRANG THAI OPEN FILE
    '-----
    Public Const SYS_ID_BAR_KIEU_BO_TRI_01_DEU As Integer = 1 '----KIEU bo tri deu
    Public Const SYS_ID_BAR_KIEU_BO_TRI_02_TAP_TRUNG_Cx As Integer = 2 '----KIEU bo tri tap trung Cx
    Public Const SYS_ID_BAR_KIEU_BO_TRI_03_TAP_TRUNG_Cy As Integer = 3 '----KIEU bo tri tap trung Cy
    '-------------------------------------------------------------------
    '-------------------------------------------------------------------
    Public Const SYS_ID_STIRRUP_TYPE_01_DAIKIN As Integer = 1 '----kieu dai kin
    Public Const SYS_ID_STIRRUP_TYPE_02_DAIMOC As Integer = 2 '----kieu dai moc
    '--------------------
    Public Const SYS_ID_KIEU_THE_HIEN_MAT_DUNG_01_THONG_THUONG As Integer = 1
    Public Const SYS_ID_KIEU_THE_HIEN_MAT_DUNG_02_NHA_DAN As Integer = 2
    '------------------------
    Public Const SYS_ID_VI_TRI_NOI_THEP_01_GIUA_COT As Integer = 1
    Public Const SYS_ID_VI_TRI_NOI_THEP_02_CHAN_COT As Integer = 2
    '--------------------------------------------

    '----------------------------------XU LY DU LIEU----------
    Public Data_Story_Num As Integer, Data_Story_Group_Num As Integer, Data_Column_Num As Integer
    ''' <summary>
    ''' Each array is declared with a single slot and has to be resized before real data is stored.
    ''' The section drawing code reads Data_Column_Properties_List as (column, story) and the
    ''' stirrup lists as (column, story, index), walking the index from 1 up to the per-column
    ''' count.
    ''' </summary>
    Public Data_Story_List(0) As DATA_STORY_INFO, Data_Story_Group_List(0) As DATA_STORY_GROUP_INFO, Data_Column_List(0) As DATA_COLUMN_INFO
    Public Data_Column_Properties_List(0, 0) As DATA_COLUMN_PROPERTIES_INFO
    Public Data_Column_Stirrup_X_List(0, 0, 0) As STIRRUP_INFOc
    Public Data_Column_Stirrup_Y_List(0, 0, 0) As STIRRUP_INFOc
    Public Stirrup_Max_Num As Integer = 100
    '----------------------------
    Public SYS_D_TextH_SMc As Decimal = caochu_MD()
    Public SYS_D_TextH_BIGc As Decimal = (caochu_MD() * 1.2)
    Public SYS_D_TextH_MIDc As Decimal = (caochu_MD() * 1.2)
    Public Const SYS_D_TextWFc As Decimal = 0.75
    ''' <summary>
    ''' Both dimension offsets take the same kc2dim result.
    ''' </summary>
    Public SYS_D_DimFoot1c As Decimal = kc2dim()
    Public SYS_D_DimFoot2c As Decimal = kc2dim()
    '================================
    Public Const SYS_Frame_Type1_DX1 As Decimal = 400
    Public Const SYS_Frame_Type1_DX2 As Decimal = 450
    Public Const SYS_Frame_Type1_DX3 As Decimal = 1700
    '------
    Public Const SYS_Frame_Type2_DX1 As Decimal = 1000
    Public Const SYS_Frame_Type2_DX2 As Decimal = 1000
    Public Const SYS_Frame_Type2_DX3 As Decimal = 1900
    Public Const SYS_Frame_Type2_DY1 As Decimal = 500
    Public Const SYS_Frame_Type2_DY2 As Decimal = 500
    Public SYS_Symbol_A As String = ky_hieu_rai_thep_MD()

    Public SYS_Frame_Block_4_Height As Integer = 1250

    Public SYS_TK_Chieu_dai_noi_chongc As Decimal = Neo_thep_MD()

    Public SYS_Cx_Max, SYS_Cy_Max As Integer
    Public SYS_Frame_Cx, SYS_Frame_Cy As Integer
    '----
    Public SYS_Config_Page_Size() As PAGE_SIZE_INFO
    Public SYS_Config_Page_Num As Integer
    '------USER INPUT
    Public SYS_Bar_Ao2c As Integer = (15)
    Public SYS_DIMSTYLE_SUBcc As String
    '-------CALCULATION DATA----
    '----DESIGN DATA
    Public SYS_DESIGN_Column_Cx As Integer = 300
    Public SYS_DESIGN_Column_Cy As Integer = 300
    ''' <summary>
    ''' Adds the same fixed 15 to bv_thep that the drawing code adds through SYS_Bar_Ao2c. This is
    ''' still a separate field, so changing SYS_Bar_Ao2c leaves it as it was.
    ''' </summary>
    Public SYS_DESIGN_Bar_Ao As Integer = (bv_thep() + 15)

    Public SYS_DESIGN_Bar_Fi_Main As Integer = 18
    Public SYS_DESIGN_Stirrup_Fi_Main As Integer = 8

    Public SYS_DESIGN_Stirrup_Fi_Sub As Integer = 8
    Public SYS_DESIGN_Stirrup_A_Sub As Integer = 400
End Module
