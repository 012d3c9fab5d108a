''' <summary>
''' File I/O writes these fields in declaration order, which follows the A, B, C prefixes.
''' Inserting, removing, reordering or retyping a field changes the stored layout, so it will no
''' longer match files written earlier.
''' </summary>
Module molSYS_TYPE

#Region "Dữ liệu lưu trữ"
    ''' <summary>
    ''' III: Dữ liệu về tầng
    ''' </summary>
    Public Structure DATA_STORY_INFO
        ''' <summary>
        ''' VBFixedString stores the label as exactly 50 characters in file I/O. Longer text is cut
        ''' off and shorter text is padded with spaces, so values read back may need trimming.
        ''' </summary>
        <VBFixedString(50)> Dim A_Label As String
        Dim B_Height As Decimal
        Dim C_Level As Decimal
        Dim D_Beam As Decimal
    End Structure

    ''' <summary>
    ''' IV: Dữ liệu về nhóm tầng
    ''' </summary>
    Public Structure DATA_STORY_GROUP_INFO
        Dim A_Story_Start As Integer
        Dim B_Story_End As Integer
    End Structure

    ''' <summary>
    ''' III: DU LIEU CUA TUNG COT - DATA COLUMN
    ''' </summary>
    Public Structure DATA_COLUMN_INFO
        ''' <summary>
        ''' This is the same 50-character fixed length as the storey label. Changing it changes the
        ''' size of every stored column record.
        ''' </summary>
        <VBFixedString(50)> Dim A_Label As String
        Dim B_Story_Start As Integer
        Dim C_Story_End As Integer
        Dim D_Quantity As Integer
        Dim F_Rectangle As Boolean
        Dim G_A1 As Boolean
        Dim H_A2 As Boolean
        Dim I_A3 As Boolean

    End Structure

    ''' <summary>
    ''' Tiết diện : Cx, Cy, DCx, DCy
    ''' </summary>
    Public Structure COLUMN_SECTION_INFO
        Dim A_Cx As Decimal
        Dim B_Cy As Decimal
        Dim C_DCx As Decimal
        Dim D_DCy As Decimal
    End Structure

    ''' <summary>
    ''' Bố trí cốt dọc : Main, Sub, fi_sub_used,  nCx, nCy
    ''' </summary>
    Public Structure COLUMN_BAR_INFO
        Dim A_Kieu_Bo_Tri As Integer 'Lưu ý: Kiểu bố trí chỉ lưu tham khảo, không có giá trị thực
        Dim B_Fi_Main As Integer
        Dim C_Fi_Sub As Integer
        Dim D_Fi_Use_Sub As Boolean
        Dim E_nCx As Integer
        Dim F_nCy As Integer
    End Structure

    ''' <summary>
    ''' Cốt đai 4 số : fi_main, a1, a2, sub_fi, edge_a, sub_x, sub_y
    ''' </summary>
    Public Structure COLUMN_STIRRUP_INFO
        Dim A_Fi_Main As Integer
        Dim B_KIEU_PHANBO As Integer 'Lưu ý: Kiểu bố trí chỉ lưu tham khảo, không có giá trị thực
        Dim C_A1 As Integer
        Dim D_A2 As Integer
        Dim E_Sub_Fi As Integer
        Dim F_Sub_A As Integer
        Dim G_Sub_Nx As Integer
        Dim H_Sub_Ny As Integer
    End Structure

    ''' <summary>
    ''' Cột có dữ liệu khi có hình học và thông tin về cốt dọc và cốt đai
    ''' </summary>
    Public Structure DATA_COLUMN_PROPERTIES_INFO
        'Nếu không có dữ liệu
        Dim A_Exist As Boolean
        ''' <summary>
        ''' Nested structures are stored inline, so changing a field in the section, bar or stirrup
        ''' structures also changes the size of this record.
        ''' </summary>
        Dim B_Section As COLUMN_SECTION_INFO
        Dim C_Bar As COLUMN_BAR_INFO
        Dim D_Stirrup As COLUMN_STIRRUP_INFO
        Dim E_New As Boolean
    End Structure

    ''' <summary>
    ''' Dữ liệu cốt đai
    ''' </summary>
    Public Structure STIRRUP_INFO
        Dim A_Label As Integer
        Dim B_Type As Integer
        Dim C_Bar_ID_1 As Integer
        Dim D_Bar_ID_2 As Integer
    End Structure

    ''' <summary>
    ''' Vị trí (x,y)
    ''' </summary>
    Public Structure POSITION_INFO
        Dim A_X As Decimal
        Dim B_Y As Decimal
    End Structure


#End Region

End Module
