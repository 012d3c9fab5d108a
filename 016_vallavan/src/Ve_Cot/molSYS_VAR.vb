Namespace Ve_Cot
Module molSYS_VAR

    Public Const SYS_MAIN_CAPTION As String = "Concrete Column Design"


    Public SYS_FILE_PROJECT As String

    Public SYS_Load_File_Status As Boolean

    Public SYS_Dialog_Result As Integer


    ''' <summary>
    ''' This holds one element until it is resized. The live count is Data_Story_Num, not the array
    ''' length.
    ''' </summary>
    Public Data_Story_List(0) As molSYS_TYPE.DATA_STORY_INFO            'can xac dinh truoc de code deu hon
    Public Data_Story_Num As Integer = 0

    Public Data_Story_Group_List(0) As molSYS_TYPE.DATA_STORY_GROUP_INFO

    Public SYS_Current_Column_ID As Integer
    Public SYS_Current_GStory_ID As Integer
    Public Data_Story_Group_Num As Integer
    ''' <summary>
    ''' Data_Column_Num is the count to use, not this array's length.
    ''' </summary>
    Public Data_Column_List(0) As molSYS_TYPE.DATA_COLUMN_INFO
    Public Data_Column_Num As Integer = 0
    Public Data_Column_Properties_List(0, 0) As molSYS_TYPE.DATA_COLUMN_PROPERTIES_INFO

    'data thep dai kieu chia cot theo tang
    Public Data_Column_Stirrup_X_List(0, 0, 0) As molSYS_TYPE.STIRRUP_INFO
    Public Data_Column_Stirrup_Y_List(0, 0, 0) As molSYS_TYPE.STIRRUP_INFO

    'So thanh thep lon nhat co the trong dai
    Public Stirrup_Max_Num As Integer = 100




    'dung de hien thi trong du tinh
    Public SYS_DESIGN_Column_Cx As Integer = 300
    Public SYS_DESIGN_Column_Cy As Integer = 300
    ''' <summary>
    ''' This is set once, when the module is first used. Later changes in what bv_thep returns do
    ''' not update it.
    ''' </summary>
    Public SYS_DESIGN_Bar_Ao As Integer = bv_thep() + 15
    Public SYS_DESIGN_Bar_Fi_Main As Integer = 18
    Public SYS_DESIGN_Stirrup_Fi_Main As Integer = 8
    Public SYS_DESIGN_Stirrup_Fi_Sub As Integer = 8
    Public SYS_DESIGN_Stirrup_A_Sub As Integer = 400

    Public Const SYS_ID_STARTUP_00_NONE As Integer = 0
    Public Const SYS_ID_STARTUP_01_NEW As Integer = 1
    Public Const SYS_ID_STARTUP_02_OPEN As Integer = 2

    'kieu bo tri thep
    Public Const SYS_ID_BAR_KIEU_BO_TRI_01_DEU As Integer = 1
    Public Const SYS_ID_BAR_KIEU_BO_TRI_02_TAP_TRUNG_Cx As Integer = 2
    Public Const SYS_ID_BAR_KIEU_BO_TRI_03_TAP_TRUNG_Cy As Integer = 3


    ''' <summary>
    ''' cac loai kieu dai.
    ''' </summary>
    Public Const SYS_ID_STIRRUP_TYPE_01_DAIKIN As Integer = 1
    Public Const SYS_ID_STIRRUP_TYPE_02_DAIMOC As Integer = 2


End Module
End Namespace
