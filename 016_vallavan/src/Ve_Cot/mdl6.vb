' Program-wide state and drawing defaults for the column-detailing code, held as public module
' fields and constants. Any code in the namespace reads and changes them directly instead of
' passing them around. Mutable fields start with defaults such as page scale, text heights, width
' factor, dimension and frame offsets, which later code can overwrite at runtime. Const members
' fix the identifiers used for startup modes, bar layouts, elevation display kinds and positions.
' Status flags such as SYS_GET_OUTc and SYS_Load_File_Statusc start False.
Imports System.Math
Imports Microsoft.Win32

Namespace Ve_Cot
Module mdl6
    Public SYS_GET_OUTc As Boolean
    Public SYS_Load_File_Statusc As Boolean
    Public SYS_Dialog_Result As Integer
#Region "No.1_System_Page_Sizec"
    ''' <summary>
    ''' SYS_Config_Page_Num is kept apart from the SYS_Config_Page_Size array, so code that fills
    ''' the array must also set the count.
    ''' </summary>
    Public SYS_Page_Size_ID As Integer = 1
    Public SYS_Page_Size_Scale As Decimal = 1.2D
    Public SYS_Config_Page_Size() As mdl5.PAGE_SIZE_INFO
    Public SYS_Config_Page_Num As Integer


#End Region

#Region "No.2_Detail_Drawing_Defaultc"
    '02_Detail_Drawing_Default
    Public Const SYS_TS_TextStyleSMc = "STEXT"
    ''' <summary>
    ''' Both text style constants hold "STEXT". Small and big text therefore share one style and
    ''' differ only through the SYS_D_TextH_* heights.
    ''' </summary>
    Public Const SYS_TS_TextStyleBIGc = "STEXT"
    Public SYS_DIMSTYLE_SUBcc As String
    Public SYS_Bar_Ao2c As Integer = 15
    ''' <summary>
    ''' These identifiers are constants, so they can serve as Select Case labels.
    ''' </summary>
    Public Const SYS_ID_BAR_KIEU_BO_TRI_02_TAP_TRUNG_Cx As Integer = 2
    Public Const SYS_ID_BAR_KIEU_BO_TRI_03_TAP_TRUNG_Cy As Integer = 3
    Public Const SYS_ID_STARTUP_00_NONE As Integer = 0
    Public Const SYS_ID_STARTUP_01_NEW As Integer = 1
    Public Const SYS_ID_STARTUP_02_OPEN As Integer = 2
    Public SYS_Symbol_A As String = "a"

#End Region

#Region "No.3_System_Bar_Formc"
#End Region

#Region "No.4_System_Dimc"
    Public SYS_DIM_STYLE As String = "SDIM25"
#End Region
    Public Const SYS_ID_KIEU_THE_HIEN_MAT_DUNG_01_THONG_THUONG As Integer = 1
    Public Const SYS_ID_KIEU_THE_HIEN_MAT_DUNG_02_NHA_DAN As Integer = 2
    ''' <summary>
    ''' These constants alias ViTriNoiThep members; SYS_Vi_Tri_Noi_Thep starts at the same value as
    ''' the first of them.
    ''' </summary>
    Public Const SYS_ID_VI_TRI_NOI_THEP_01_GIUA_COT As ViTriNoiThep = ViTriNoiThep.GiuaCot
    Public Const SYS_ID_VI_TRI_NOI_THEP_02_CHAN_COT As ViTriNoiThep = ViTriNoiThep.ChanCot
    Public SYS_Kieu_The_Hien_Mat_Dung As TheHienMatDung = TheHienMatDung.ThongThuong
    Public SYS_Ti_Le_Mat_Dung As Decimal = 100
    Public SYS_Chieu_Dai_Noi_Thep As Decimal = 30
    Public SYS_L2DoanNoi As Decimal = 10
    Public SYS_KieuNoiCot As Integer = 1
    Public SYS_Vi_Tri_Noi_Thep As ViTriNoiThep = ViTriNoiThep.GiuaCot
    ''' <summary>
    ''' SYS_Cx_Max through SYS_Frame_Cy have no initializer and stay 0 until assigned.
    ''' </summary>
    Public SYS_Cx_Max As Integer
    Public SYS_Cy_Max As Integer
    Public SYS_Frame_Cx As Integer
    Public SYS_Frame_Cy As Integer
    'Detail_Bar_Default and System_Dim_Frame_1_Columnc

    Public SYS_D_TextH_SMc As Decimal = 62.5D
    Public SYS_D_TextH_BIGc As Decimal = 80D
    Public SYS_D_TextH_MIDc As Decimal = 80D
    Public SYS_D_TextWFc As Decimal = 0.75D

    Public SYS_D_DimFoot1c As Decimal = 150.0D  'Kích thước chữ dưới DimFoot1 =150
    Public SYS_D_DimFoot2c As Decimal = 175.0D  'Kích thước chữ dưới DimFoot2 =175

    Public SYS_Frame_Type1_DX1 As Decimal = 400.0D
    Public SYS_Frame_Type1_DX2 As Decimal = 450.0D
    Public SYS_Frame_Type1_DX3 As Decimal = 2000.0D

    Public SYS_Frame_Type2_DX1 As Decimal = 1000.0D
    Public SYS_Frame_Type2_DX2 As Decimal = 1000.0D
    Public SYS_Frame_Type2_DX3 As Decimal = 1900.0D
    Public SYS_Frame_Type2_DY1 As Decimal = 500.0D
    Public SYS_Frame_Type2_DY2 As Decimal = 500.0D
    ''' <summary>
    ''' Unlike the Decimal offsets above, this block height is an Integer.
    ''' </summary>
    Public SYS_Frame_Block_4_Height As Integer = 1250

    'Frame_1_Columnc
    Public SYS_Frame_Cy1 As New List(Of Double)


#Region "7_Set_Khung_Sui_Coc_Mongc"
    ''' <summary>
    ''' Starts at 30, the same default as SYS_Chieu_Dai_Noi_Thep.
    ''' </summary>
    Public SYS_TK_Chieu_dai_noi_chongc As Decimal = 30.0D
#End Region
End Module
End Namespace
