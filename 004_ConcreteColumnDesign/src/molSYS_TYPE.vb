' =================================
' 01) SYSTEM INFORMATION USER TYPE
' =================================
Module molSYS_TYPE

    Public Structure POINT_INFO
        Dim X As Double
        Dim Y As Double
    End Structure

    Public Structure DATA_STORY_INFO
        Dim A_Label As String
        Dim B_Height As Double
        Dim C_Level As Double
    End Structure

    ''' <summary>
    ''' Inclusive range of 1-based story indexes; the group lookup matches a story when Start ≤
    ''' index ≤ End.
    ''' </summary>
    Public Structure DATA_STORY_GROUP_INFO
        Dim A_Story_Start As Integer
        Dim B_Story_End As Integer
    End Structure

    Public Structure DATA_COLUMN_INFO
        Dim A_Label As String
        Dim B_Material As String
    End Structure

    Public Structure POSITION_INFO
        Dim A_X As Decimal
        Dim B_Y As Decimal
    End Structure

    Public Structure DIMENSION_INFO
        Dim A_Cx As Decimal
        Dim B_Cy As Decimal
    End Structure

    ''' <summary>
    ''' E_nCx and F_nCy count the bars on each side including the corners, giving 2·nCx + 2·nCy - 4
    ''' around the perimeter; D_Fi_Use_Sub splits that total half B_Fi_Main and half C_Fi_Sub.
    ''' </summary>
    Public Structure COLUMN_BAR_INFO
        Dim A_Kieu_Bo_Tri As Integer
        Dim B_Fi_Main As Integer
        Dim C_Fi_Sub As Integer
        Dim D_Fi_Use_Sub As Boolean
        Dim E_nCx As Integer
        Dim F_nCy As Integer
        Dim G_As As Double
    End Structure

    Public Structure STIRRUP_INFO
        Dim A_Loai_Dai As Integer
        Dim B_Fi_Main As Integer
        Dim C_Fi_Sub As Integer
        Dim D_A_Sub As Double
        Dim E_N As Integer
    End Structure

    ''' <summary>
    ''' Stored per column and story group in Data_Column_Properties_List; B_Section holds the Cx and
    ''' Cy widths used to place the bars.
    ''' </summary>
    Public Structure DATA_COLUMN_PROPERTIES_INFO
        Dim A_Position As POSITION_INFO
        Dim B_Section As DIMENSION_INFO
        Dim C_Bar As COLUMN_BAR_INFO
    End Structure


End Module
