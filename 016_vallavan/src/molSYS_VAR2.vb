Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports sxFND_mol2.molPilecap
#Disable Warning IDE1006 ' Naming Styles
''' <summary>
''' This module holds the shared state for the command. The tables are replaced whenever Data_Format
''' runs, and the drawing settings below are plain public fields that any caller can change.
''' </summary>
Module molSYS_VAR2

    '=======================================================================================================
    'PILE CAP ENUM
    'Pilecap Shape in Plan 8.1

#Region "IDs SXCAD_V7.2.1"
    ''' <summary>
    ''' These IDs run from 1 to 3 and do not equal the side count: the 4-side cap is 1 and the
    ''' 6-side cap is 3.
    ''' </summary>
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_SO_CANH_01_4_CANH As Integer = 1
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_SO_CANH_02_5_CANH As Integer = 2
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_SO_CANH_03_6_CANH As Integer = 3

    ''' <summary>
    ''' The 5-side and 6-side direction sets both reuse 1 to 4. A stored direction value identifies
    ''' a direction only together with the side-count ID.
    ''' </summary>
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_01_5CANH_01_UP_LEFT As Integer = 1
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_01_5CANH_02_UP_RIGHT As Integer = 2
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_01_5CANH_03_DOWN_LEFT As Integer = 3
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_01_5CANH_04_DOWN_RIGHT As Integer = 4

    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_02_6CANH_01_UP As Integer = 1
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_02_6CANH_02_DOWN As Integer = 2
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_02_6CANH_03_LEFT As Integer = 3
    Public Const SYS_ID_PILECAP_SHAPE_PLAN_PHUONG_VE_02_6CANH_04_RIGHT As Integer = 4

    'Pilecap rebar

    Public Const SYS_ID_PILECAP_REBAR_PHUONG_CHINH_01_X As Integer = 1
    Public Const SYS_ID_PILECAP_REBAR_PHUONG_CHINH_02_Y As Integer = 2

    Public Const SYS_ID_SHAPE_01_SQUARE As Integer = 1
    Public Const SYS_ID_SHAPE_02_CIRCLE As Integer = 2

    Public Const SYS_TEXT_SHAPE_01_SQUARE As String = "Cọc vuông"
    Public Const SYS_TEXT_SHAPE_02_CIRCLE As String = "Cọc tròn"

    Public Const SYS_ID_Location_01_Left As Integer = 1
    Public Const SYS_ID_Location_02_Mid As Integer = 2
    Public Const SYS_ID_Location_03_Right As Integer = 3

#End Region

    '=======================================================================================================
    'Pilecap Data Table
    '=======================================================================================================
    Public Data_Pilecap_Table As DataTable
    Public Data_Pile_Table As DataTable
    Public Data_Column_Table As DataTable
    Public Data_Rebar_Table As DataTable

    '=======================================================================================================
    Public Const SYS_SAY_HELLO2 As String = "sxCAD chúc bạn làm việc hiệu quả *_*"
    Public SYS_GET_OUT2 As Boolean
    Public SYS_File_Project2 As String
    Public Const SYS_SYMBOL_TABLE As String = "TABLE*"
    Public Const SYS_SYMBOL_SEPARATOR As String = "#"
    Public TuyenTinh As Boolean = True
    Public SYS_Load_File_Status2 As Boolean = False

    '=======================================================================================================
    'Const Var
    '=======================================================================================================
    Public SYS_Rebar_Doan_Be_Moc_Draw As Integer = 150
    Public SYS_Rebar_Khoang_Cach_Hai_Lop_Thep As Integer = 600
    Public baove_2 As Integer = 10
    Public SYS_TextFoot As Integer = 20


    'DIMENSION STYLE
    Public SYS_DIMSTYLE2 As String = "SDIM25"

    '=============================================================================================
    'TEXT STYLE
    Public SYS_TS_TextStyleSM2 As String = "STEXT"  '3.5mm
    Public SYS_TS_TextStyleBIG2 As String = "STEXT" '3.5mm

    Public SYS_GRAPHIC_Draw_Scale As Decimal
    Public SYS_GRAPHIC_Draw_Xo As Decimal
    Public SYS_GRAPHIC_Draw_Yo As Decimal

    Public SYS_GRAPHIC_Draw_Ymax As Decimal
    Public SYS_GRAPHIC_Draw_Ymin As Decimal


    Public Const SYS_D_TextFoot2 As Decimal = 20
    Public Const SYS_D_TextWF2 As Decimal = 0.7D
    Public SYS_GRAPHIC_Ao1 As Decimal = CDec(22)
    Public SYS_GRAPHIC_Ao2 As Decimal = CDec(20)

End Module


#Enable Warning IDE1006 ' Naming Styles
