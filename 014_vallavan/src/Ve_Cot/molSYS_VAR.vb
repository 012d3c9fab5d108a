' Global state for the column design program: the project file and current selections, code
' constants for bar layouts and stirrup types, the working data arrays, and default design values.
' The arrays start at size 0, and the routines in molFunc read them from index 1 up to the
' matching count, so index 0 stays unused.
Imports System.Runtime.CompilerServices

Namespace Ve_Cot
Module molSYS_VAR
    Public Const SYS_MAIN_CAPTION = "Concrete Column Design"
#Region "System Related"

    Public SYS_FILE_PROJECT As String
    Public SYS_Load_File_Status As Boolean
    Public SYS_Dialog_Result As Integer
    Public SYS_Current_Column_ID As Integer
    Public SYS_Current_GStory_ID As Integer

    Public Const SYS_ID_STARTUP_02_OPEN As Integer = 2

    Public Const SYS_ID_STARTUP_00_NONE As Integer = 0
    Public Const SYS_ID_STARTUP_01_NEW As Integer = 1


    Public Data_Story_Group_Num As Integer


#End Region

#Region "Bar Information"

    Public Const SYS_ID_BAR_KIEU_BO_TRI_01_DEU As Integer = 1
    Public Const SYS_ID_BAR_KIEU_BO_TRI_02_TAP_TRUNG_Cx As Integer = 2
    Public Const SYS_ID_BAR_KIEU_BO_TRI_03_TAP_TRUNG_Cy As Integer = 3

#End Region

#Region "Stirrup Related"
    Public Const SYS_ID_STIRRUP_TYPE_01_DAIKIN As Integer = 1
    Public Const SYS_ID_STIRRUP_TYPE_02_DAIMOC As Integer = 2

#End Region

#Region "DATA WORKING "
    Public Data_Story_List(0) As DATA_STORY_INFO
    Public Data_Story_Num As Integer = 0

    Public Data_Story_Group_List(0) As DATA_STORY_GROUP_INFO

    Public Data_Column_List(0) As DATA_COLUMN_INFO
    Public Data_Column_Num As Integer = 0

    ''' <summary>
    ''' Indexed by column ID, then story group ID.
    ''' </summary>
    Public Data_Column_Properties_List(0, 0) As DATA_COLUMN_PROPERTIES_INFO
    Public Data_Column_Stirrup_X_List(0, 0, 0) As STIRRUP_INFO
    Public Data_Column_Stirrup_Y_List(0, 0, 0) As STIRRUP_INFO

    Public Stirrup_Max_Num As Integer = 100
#End Region

#Region "Design Support"
    Public SYS_DESIGN_Column_Cx As Integer = 300
    Public SYS_DESIGN_Column_Cy As Integer = 300

    ''' <summary>
    ''' The distance from each section face to the bar centers, used when placing bars in
    ''' rectangular sections.
    ''' </summary>
    Public SYS_DESIGN_Bar_Ao As Integer = 52

    Public SYS_DESIGN_Bar_Fi_Main As Integer = 18

    Public SYS_DESIGN_Stirrup_Fi_Main As Integer = 8
    Public SYS_DESIGN_Stirrup_Fi_Sub As Integer = 8
    Public SYS_DESIGN_Stirrup_A_Sub As Integer = 400

#End Region
End Module
End Namespace
