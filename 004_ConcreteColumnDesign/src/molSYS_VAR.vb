''' <summary>
''' Global state and default settings shared across the program's modules. It holds the project file
''' path, the load status, the last dialog result and the IDs of the current column and story group.
''' It also holds arrays of stories, story groups and columns, each paired with a separate count,
''' plus per-column properties and stirrup arrays. Default design dimensions and integer ID
''' constants for startup modes, bar layouts and stirrup types follow.
''' </summary>
Module molSYS_VAR


    ' 01) SYSTEM IDENTITY
    Public Const SYS_MAIN_CAPTION As String = "Concrete Column Design"

    ' 02) SYSTEM VARIABLE
    Public SYS_FILE_PROJECT As String
    Public SYS_Load_File_Status As Boolean
    Public SYS_Dialog_Result As Integer
    '****************************************************************************************'
    Public SYS_Current_Column_ID As Integer
    Public SYS_Current_GStory_ID As Integer

    '****************************************************************************************'

    Public Data_Story_List() As DATA_STORY_INFO
    ''' <summary>
    ''' Numbers from Data_Story_List and the other lists are kept in separate counters like this
    ''' one, not read from array bounds.
    ''' </summary>
    Public Data_Story_Num As Integer

    Public Data_Story_Group_List() As DATA_STORY_GROUP_INFO
    Public Data_Story_Group_Num As Integer

    Public Data_Column_List() As DATA_COLUMN_INFO
    Public Data_Column_Num As Integer

    ''' <summary>
    ''' Indexed by (column ID, story group ID), both 1-based.
    ''' </summary>
    Public Data_Column_Properties_List(,) As DATA_COLUMN_PROPERTIES_INFO
    ''' <summary>
    ''' Stirrups in each direction use their own three-dimensional array.
    ''' </summary>
    Public Data_Column_Stirrup_X_List(,,) As STIRRUP_INFO

    Public Data_Column_Stirrup_Y_List(,,) As STIRRUP_INFO

    ' 03) SYSTEM CONST
    Public Stirrup_Max_Num As Integer = 100
    ''' <summary>
    ''' Default section sizes for a new column, which feed the bar-row offset below.
    ''' </summary>
    Public SYS_DESIGN_Column_Cx As Integer = 300
    Public SYS_DESIGN_Column_Cy As Integer = 300
    ''' <summary>
    ''' Subtracted from each half-width to place the outer bar rows. A 300 section gives rows at -98
    ''' and +98.
    ''' </summary>
    Public SYS_DESIGN_Bar_Ao As Integer = 52
    Public SYS_DESIGN_Bar_Fi_Main As Integer = 18
    Public SYS_DESIGN_Stirrup_Fi_Main As Integer = 8
    Public SYS_DESIGN_Stirrup_Fi_Sub As Integer = 8
    Public SYS_DESIGN_Stirrup_A_Sub As Integer = 400

    ' 0.4) SYSTEM STARTUP
    Public Const SYS_ID_STARTUP_00_NONE = 0
    Public Const SYS_ID_STARTUP_01_NEW = 1
    Public Const SYS_ID_STARTUP_02_OPEN = 2

    ' 0.5) 
    Public Const SYS_ID_BAR_KIEU_BO_TRI_01_DEU As Integer = 1
    Public Const SYS_ID_BAR_KIEU_BO_TRI_02_TAP_TRUNG_Cx As Integer = 2
    Public Const SYS_ID_BAR_KIEU_BO_TRI_03_TAP_TRUNG_Cy As Integer = 3


    ''' <summary>
    ''' Stirrup types are stored as the integers 1 and 2.
    ''' </summary>
    Public Const SYS_ID_STIRRUP_TYPE_01_DAIKIN As Integer = 1
    Public Const SYS_ID_STIRRUP_TYPE_02_DAIMOC As Integer = 2

End Module
