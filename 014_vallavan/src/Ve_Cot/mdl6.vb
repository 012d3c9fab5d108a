Option Strict Off
Option Explicit On
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Ve_Cot
Module mdl6

    Public SYS_GET_OUTc As Boolean
    Public SYS_Load_File_Statusc As Boolean
    Public SYS_Dialog_Result As Integer
    Public SYS_Config_Page_Size() As PAGE_SIZE_INFO
    Public SYS_Config_Page_Num As Integer
    Public SYS_DIMSTYLE_SUBcc As String

    ' ----- Ten Layer cua he thong
    Public Const SYS_L_AXIS = "LA.TRUC"
    Public Const SYS_L_BORDER = "LA.BT"
    Public Const SYS_L_HIDDEN = "LA.DUT"
    Public Const SYS_L_STEEL = "LA.TD"
    Public Const SYS_L_STEEL_SNODE = "LA.TC"
    Public Const SYS_L_CHI = "LA.KHAC"
    Public Const SYS_L_DIM = "LA.DIM"
    Public Const SYS_L_TEXT = "LA.TEXT"
    Public Const SYS_L_TEXT_TK = "LA.TEXT"
    Public Const SYS_L_TEXT_STEEL_NOTE = "LA.TC"
    Public Const SYS_L_TEXT_TCK = "LA.TEXT"
    Public Const SYS_L_TEXT_SLCK = "LA.TEXT"
    Public Const SYS_L_TEXT_THCT = "LA.TEXT"
    Public Const SYS_L_TEXT_THBT = "LA.TEXT"
    Public Const SYS_L_THONGKE = "LA.BT"
    Public Const SYS_L_KHONGIN = "LA.KHAC"

    ' --- Ten Text Style cua he thong 
    Public Const SYS_TS_TextStyleSMc = "S.STEXT"
    Public Const SYS_TS_TextStyleBIGc = "S.BTEXT"

    ' -------  He thong cac lop
    Public Const SYS_DIM_STYLE = "S.DIM25" 'Style dim

    ' -------- Cac gia tri cap dinh cua he thong ----
    Public Const SYS_Bar_Ao1c As Integer = 25 'As chinh la 25
    Public Const SYS_Bar_Ao2c As Integer = 22 ' As 22

    ' --------------- Cac bien tap trung ve bo tri ------------------
    '    Bo tri cot
    Public SYS_Page_Size_ID As Integer = 1
    Public SYS_Page_Size_Scale As Decimal = 1.2
    Public SYS_Ti_Le_Mat_Dung As Decimal = 100
    ''' <summary>
    ''' This is separate from SYS_TK_Chieu_dai_noi_chongc, though both default to 30. Changing one
    ''' leaves the other as it is.
    ''' </summary>
    Public SYS_Chieu_Dai_Noi_Thep As Decimal = 30
    Public SYS_Kieu_The_Hien_Mat_Dung As TheHienMatDung = TheHienMatDung.ThongThuong
    ''' <summary>
    ''' The default matches SYS_ID_VI_TRI_NOI_THEP_01_GIUA_COT.
    ''' </summary>
    Public SYS_Vi_Tri_Noi_Thep As ViTriNoiThep = ViTriNoiThep.GiuaCot

    ' -------------- Tinh toan Symbol ---------
    Public Const SYS_D_TextH_SMc As Decimal = 62.5D
    Public Const SYS_D_TextH_BIGc As Decimal = 80
    ''' <summary>
    ''' The middle text height is the same as the big one, 80.
    ''' </summary>
    Public Const SYS_D_TextH_MIDc As Decimal = 80

    Public Const SYS_D_TextWFc As Decimal = 0.75D
    Public Const SYS_D_DimFoot1c As Decimal = 150
    Public Const SYS_D_DimFoot2c As Decimal = 175
    Public Const SYS_Frame_Type1_DX1 As Decimal = 400
    Public Const SYS_Frame_Type1_DX2 As Decimal = 450
    Public Const SYS_Frame_Type1_DX3 As Decimal = 1700
    Public Const SYS_Frame_Type2_DX1 As Decimal = 1000
    Public Const SYS_Frame_Type2_DX2 As Decimal = 1000
    Public Const SYS_Frame_Type2_DX3 As Decimal = 1900
    Public Const SYS_Frame_Type2_DY1 As Decimal = 500
    Public Const SYS_Frame_Type2_DY2 As Decimal = 500
    Public SYS_Symbol_A As String = "a"
    Public SYS_Cx_Max As Integer
    Public SYS_Cy_Max As Integer
    Public SYS_Frame_Cx As Integer
    Public SYS_Frame_Cy As Integer
    Public SYS_Frame_Block_4_Height As Integer = 1250
    ' Khai norlazo co ban so lieu tinh toan
    ' ----Tho theo quy chuan VN
    Public SYS_TK_Chieu_dai_noi_chongc As Decimal = 30

    ' ******** He thong cac Hang so duoc su dung.

    Public Const SYS_ID_STARTUP_00_NONE As Integer = 0 ' Khong thong tin gi
    Public Const SYS_ID_STARTUP_01_NEW As Integer = 1
    Public Const SYS_ID_STARTUP_02_OPEN As Integer = 2 'Khi thiep lap khoi dong mo

    ' ******** CAC HANG SO VE BO TRI CAC THEP COT
    ' ---------- Kieu bo tri thep cot
    Public Const SYS_ID_BAR_KIEU_BO_TRI_02_TAP_TRUNG_Cx As Integer = 2
    Public Const SYS_ID_BAR_KIEU_BO_TRI_03_TAP_TRUNG_Cy As Integer = 3

    ' -------------- Kieu the hien mat dung
    Public Const SYS_ID_KIEU_THE_HIEN_MAT_DUNG_01_THONG_THUONG As Integer = 1
    Public Const SYS_ID_KIEU_THE_HIEN_MAT_DUNG_02_NHA_DAN As Integer = 2

    ' -------------- Vi tri noi thep
    Public Const SYS_ID_VI_TRI_NOI_THEP_01_GIUA_COT As ViTriNoiThep = ViTriNoiThep.GiuaCot
    Public Const SYS_ID_VI_TRI_NOI_THEP_02_CHAN_COT As ViTriNoiThep = ViTriNoiThep.ChanCot

End Module
End Namespace
