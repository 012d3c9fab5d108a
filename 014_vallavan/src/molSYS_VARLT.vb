''' <summary>
''' Holds the state and constants the other modules share: the SYS_Work_Log_LT settings record saved
''' and loaded from file, the two element arrays and their counters filled from polyline extended
''' data, and the cover SYS_Ao subtracted from schedule bar lengths. Layer names are constants;
''' several text layers alias SYS_L_TEXT_LT, and SYS_L_CHI_LT, SYS_L_KHONG_IN and SYS_L_LANHTO name
''' the same layer. myPalette_LT is created with the module, so every caller works on that one form
''' instance.
''' </summary>
Module molSYS_VARLT

    Public Const SYS_SAY_HELLO_LT = "Thanks for using!  Le Quoc Norlazo"

    Public SYS_GET_OUT_LT As Boolean
    Public SYS_Work_Log_LT As WORK_LOG_INFO_LT


    Public Data_Element_List() As STR_ELEMENT_INFO_LT
    Public Data_Element_All_List() As STR_ELEMENT_INFO_LT
    Public Data_Element_Num As Integer
    Public Data_Element_All_Num As Integer

    Public Const SYS_XData_App_LT = "LEQUOCBAO"

    Public Const SYS_TextStyle_SM = "S.STEXT"
    Public Const SYS_TextStyle_BIG = "S.BTEXT"

    Public Const SYS_TextStyle_Width_Factor_LT = 0.75

    Public Const SYS_L_STEE_LTL = "LA.TC"

    Public Const SYS_L_TEXT_LT = "LA.TEXT"

    Public Const SYS_L_TEXT_LT_THEP = SYS_L_TEXT_LT
    Public Const SYS_L_TEXT_LT_SOTHEP = SYS_L_TEXT_LT
    Public Const SYS_L_TEXT_LT_TCK = SYS_L_TEXT_LT
    Public Const SYS_L_TEXT_LT_SLCK = SYS_L_TEXT_LT
    Public Const SYS_L_TEXT_LT_TK = SYS_L_TEXT_LT

    Public Const SYS_L_THONG_KE_LT = "LA.BT"
    Public Const SYS_L_TEXT_LT_THCT = SYS_L_TEXT_LT

    Public Const SYS_L_DIM_LT = "LA.DIM"
    Public Const SYS_L_BORDER_LT = "LA.BT"
    Public Const SYS_L_AXIS_LT = "LA.TRUC"
    Public Const SYS_L_CHI_LT = "LA.KHAC"
    Public Const SYS_L_KHONG_IN = "LA.KHAC"
    Public Const SYS_L_LANHTO = "LA.KHAC"

    Public myPalette_LT As New Main_lt
    Public SYS_DIM_STYLE_LT As String = "S.DIM25"
    Public SYS_Text_Height_LT As Double = 2.5
    Public SYS_Text_Height_LT_BIG As Double = 5
    Public SYS_A_Symbol_LT As String = "a"

    Public SYS_Draw_Scale_LT As Integer = 25
    Public SYS_Ao As Integer = 15
    Public SYS_Ao1 As Integer = 20 'khoang cách từ biên đến trục thép chân chìm

    Public SYS_Ao2 As Integer = 20
    Public SYS_Chieu_dai_noi_chong As Integer = 30
    Public SYS_TEXT_MAIN_CAPTION As String = "ltCAD (by Le Quoc Norlazo)"
    Public Const SYS_ID_TYPE_01_LANHTO As Integer = 1
    Public Const SYS_ID_TYPE_02_O_VANG As Integer = 2


End Module
