' Holds the shared state for the VMC_SXCAD command: two form instances, the integer codes kept in
' pile-cap table columns, and the names of layers and styles. It also holds the drawing sizes. The
' four DataTables are only declared here, and they stay Nothing until myCommand2.Data_Format
' creates them. The registry values under REGEDIT_MD are read once, when the module is first
' initialised, and copied into fields. Later registry changes are not seen until the process
' restarts.
Imports System
Imports Microsoft.VisualBasic
Imports Autodesk.AutoCAD.Runtime
Imports VB = Microsoft.VisualBasic
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports sx = Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module molSYS_VAR21
    ''' <summary>
    ''' Created once and shared by every caller, so each run of the command shows this same form
    ''' object.
    ''' </summary>
    Public frmMain1c As New frmMainPFD
    Public frmQuick_Setting1 As New frmQuick_PFD     '---quick settringg

End Module
Module molSYS_VAR2

    'LET CONFIRM GLOBAL VARIABLE 
    'Global constant 
    'id
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_SO_CANH_01_4_CANH As Integer = 1
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_SO_CANH_02_5_CANH As Integer = 2
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_SO_CANH_03_6_CANH As Integer = 3
    '--id phuong ve
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_01_5CANH_01_UP_LEFT As Integer = 1
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_01_5CANH_02_UP_RIGHT As Integer = 2
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_01_5CANH_03_DOWN_LEFT As Integer = 3
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_01_5CANH_04_DOWN_RIGHT As Integer = 4
    '--id phuong ve
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_02_6CANH_01_UP As Integer = 1
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_02_6CANH_02_DOWN As Integer = 2
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_02_6CANH_03_LEFT As Integer = 3
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_02_6CANH_04_RIGHT As Integer = 4


    'rebar
    Public Const SYS_ID_PILECAP_REBAR_PHUONG_CHINH_01_X As Integer = 1
    Public Const SYS_ID_PILECAP_REBAR_PHUONG_CHINH_02_Y As Integer = 2
    '--shape
    Public Const SYS_ID_SHAPE_01_SQUARE As Integer = 1
    Public Const SYS_ID_SHAPE_02_CIRCLE As Integer = 2
    Public Const SYS_TEXT_SHAPE_01_SQUARE As String = "Cọc vuông"
    Public Const SYS_TEXT_SHAPE_02_CIRCLE As String = "Cọc tròn"
    'Location pile
    Public Const SYS_ID_Location_01_Left As Integer = 1
    Public Const SYS_ID_Location_02_Mid As Integer = 2
    Public Const SYS_ID_Location_03_Right As Integer = 3


    '--data
    Public Data_Pilecap_Table As DataTable
    Public Data_Pile_Table As DataTable
    Public Data_Column_Table As DataTable
    Public Data_Rebar_Table As DataTable


    Public Const SYS_SAY_HELLO2 As String = "Cảm ơn bạn đã sử dụng sxCAD!"
    Public SYS_GET_OUT2 As Boolean
    Public SYS_File_Project2 As String

    Public Const SYS_SYMBOL_TABLE As String = "TABLE*"
    Public Const SYS_SYMBOL_SEPARATOR As String = "#"

    ''' <summary>
    ''' Several constants share one layer name: both axis names, HATCH and CHI2, every TEXT2
    ''' variant, and BORDER2 with THONG_KE. Giving one of them a new value moves its entities onto a
    ''' separate layer.
    ''' </summary>
    Public Const SYS_L_AXIS2 As String = "LA.TRUC"
    Public Const SYS_L_AXIS2_SUB As String = "LA.TRUC"
    Public Const SYS_L_DIM2 As String = "LA.DIM"
    Public Const SYS_L_BORDER2 As String = "LA.BT"
    Public Const SYS_L_HIDDEN2 As String = "LA.DUT"
    Public Const SYS_L_HATCH As String = "LA.KHAC"
    Public Const SYS_L_CHI2 As String = "LA.KHAC"

    Public Const SYS_L_TEXT2 As String = "LA.TEXT"
    Public Const SYS_L_TEXT2_TK As String = "LA.TEXT"
    Public Const SYS_L_TEXT2_TCK As String = "LA.TEXT"
    Public Const SYS_L_TEXT2_SLCK As String = "LA.TEXT"
    Public Const SYS_L_TEXT2_THCT As String = "LA.TEXT"

    Public Const SYS_L_STEEL2 As String = "LA.TC"
    Public Const SYS_L_STEEL2_TOP As String = "LA.TD"
    Public Const SYS_L_THONG_KE As String = "LA.BT"


    Public Const SYS_DIMSTYLE2 As String = "S.DIM25"
    Public Const SYS_TS_TextStyleSM2 As String = "S.STEXT"
    Public Const SYS_TS_TextStyleBIG2 As String = "S.BTEXT"

    'VBvar
    Public SYS_GRAPHIC_Draw_Scale As Decimal
    Public SYS_GRAPHIC_Draw_Xo As Decimal
    Public SYS_GRAPHIC_Draw_Yo As Decimal
    Public SYS_GRAPHIC_Draw_Ymax As Decimal
    Public SYS_GRAPHIC_Draw_Ymin As Decimal
    'on off form update data
    Public SYS_Load_File_Status2 As Boolean = False   '--dang truyen du lieu tu file vao form
    ''' <summary>
    ''' GetValue returns Nothing when the value is absent, and this String field then stays Nothing.
    ''' </summary>
    Public SYS_Rebar_ASymbol As String = My.Computer.Registry.GetValue(REGEDIT_MD, "ky_hieu_rai_thep_MD", Nothing)
    ''' <summary>
    ''' This must stay above SYS_Rebar_Doan_Be_Moc_Thong_Ke, because module fields initialise in
    ''' textual order. A missing value converts to 0.
    ''' </summary>
    Private Dim thep_chan_Cot_MD As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "thep_chan_Cot_MD", Nothing)
    Public SYS_Rebar_Doan_Be_Moc_Draw As Integer = 150
    ''' <summary>
    ''' Decimal to Integer conversion rounds half to even, so a stored 12.5 gives 12 and 13.5 gives
    ''' 14.
    ''' </summary>
    Public SYS_Rebar_Doan_Be_Moc_Thong_Ke As Integer = thep_chan_Cot_MD
    Public SYS_Rebar_Khoang_Cach_Hai_Lop_Thep As Integer = 600
    Public SYS_Rebar_Ao As Integer = My.Computer.Registry.GetValue(REGEDIT_MD, "baove_thep_MD", Nothing)

    Public SYS_Rebar_Ao_2 As Integer = 22


    Public SYS_TextFoot As Integer = 20
    ''' <summary>
    ''' Declared before the text-height fields that copy it. With caochu_MD = 25, SYS_D_TextH_SM2
    ''' and kc_duongtron are 25, and the BIG2 and MID2 heights are 55.
    ''' </summary>
    Private Dim caochu_MD As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "caochu_MD", Nothing)
    Private Dim kc2dim As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "kc2dim_MD", Nothing)
    Public SYS_D_TextH_SM2 As Decimal = caochu_MD
    Public kc_duongtron As Decimal = caochu_MD

    Public SYS_D_TextH_BIG2 As Decimal = caochu_MD + 30
    Public SYS_D_TextH_MID2 As Decimal = caochu_MD + 30
    Public Const SYS_D_TextFoot2 As Decimal = 20
    Public Const SYS_D_TextWF2 As Decimal = 0.7D
    ''' <summary>
    ''' Both dimension offsets copy kc2dim_MD, and they are 0 when that value is absent.
    ''' </summary>
    Public SYS_D_DimFoot12 As Decimal = kc2dim
    Public SYS_D_DimFoot2c As Decimal = kc2dim

    Public SYS_GRAPHIC_Ao1 As Decimal = 22
    Public SYS_GRAPHIC_Ao2 As Decimal = 20


End Module
