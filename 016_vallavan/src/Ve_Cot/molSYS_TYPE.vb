' Plain record structures for column design data: sections, main bars, stirrups, story levels,
' plan positions and per-column labels with story ranges. DATA_COLUMN_PROPERTIES_INFO nests one
' section, one bar set and one stirrup set, so a single value holds a full column definition.
' Fields carry letter prefixes in declared order. Sizes and levels use Decimal, while bar
' diameters and counts use Integer.
Namespace Ve_Cot
Public Module molSYS_TYPE

    ''' <summary>
    ''' Main bar layout: a layout code, main and secondary diameters, and bar counts along x and y.
    ''' </summary>
    Public Structure COLUMN_BAR_INFO
        Public A_Kieu_Bo_Tri As Integer
        Public B_Fi_Main As Integer
        Public C_Fi_Sub As Integer
        Public D_Fi_Use_Sub As Boolean
        Public E_nCx As Integer
        Public F_nCy As Integer
    End Structure

    Public Structure COLUMN_SECTION_INFO
        Public A_Cx As Decimal
        Public B_Cy As Decimal
        Public C_DCx As Decimal
        Public D_DCy As Decimal
    End Structure

    Public Structure COLUMN_STIRRUP_INFO
        Public A_Fi_Main As Integer
        Public B_KIEU_PHANBO As Integer
        Public C_A1 As Integer
        Public D_A2 As Integer
        Public E_Sub_Fi As Integer
        Public F_Sub_A As Integer
        Public G_Sub_Nx As Integer
        Public H_Sub_Ny As Integer
    End Structure

    Public Structure DATA_COLUMN_INFO
        ''' <summary>
        ''' VBFixedString(50) makes the VB FilePut and FileGet functions read and write the label as
        ''' exactly 50 characters, padding or cutting it to that length.
        ''' </summary>
        <VBFixedString(50)> Public A_Label As String
        Public B_Story_Start As Integer
        Public C_Story_End As Integer
        Public D_Quantity As Integer
        Public F_Rectangle As Boolean
        Public G_A1 As Boolean
        Public H_A2 As Boolean
        Public I_A3 As Boolean
    End Structure

    Public Structure DATA_COLUMN_PROPERTIES_INFO
        ''' <summary>
        ''' A_Exist and E_New are plain flags; nothing here sets or checks them.
        ''' </summary>
        Public A_Exist As Boolean
        Public B_Section As COLUMN_SECTION_INFO
        Public C_Bar As COLUMN_BAR_INFO
        Public D_Stirrup As COLUMN_STIRRUP_INFO
        Public E_New As Boolean
    End Structure

    Public Structure DATA_STORY_GROUP_INFO
        ''' <summary>
        ''' A story range given by its start and end numbers.
        ''' </summary>
        Public A_Story_Start As Integer
        Public B_Story_End As Integer
    End Structure

    Public Structure DATA_STORY_INFO
        <VBFixedString(50)> Public A_Label As String
        Public B_Height As Decimal
        Public C_Level As Decimal
        Public D_Beam As Decimal
    End Structure

    Public Structure POSITION_INFO
        Public A_X As Decimal
        Public B_Y As Decimal
    End Structure

    Public Structure STIRRUP_INFO
        Public A_Label As Integer
        Public B_Type As Integer
        Public C_Bar_ID_1 As Integer
        Public D_Bar_ID_2 As Integer
    End Structure

End Module
End Namespace
