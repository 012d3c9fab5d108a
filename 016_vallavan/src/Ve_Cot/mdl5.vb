Namespace Ve_Cot
''' <summary>
''' These types are distinct from the same-named ones in sxcad.mdl5, so a value of one cannot be
''' assigned to the other.
''' </summary>
Module mdl5

#Region "INPUT"
    Public Structure PAGE_SIZE_INFO
        ''' <summary>
        ''' VBFixedString(50) fixes the length only for VB file I/O such as FilePut and FileGet. In
        ''' memory the string keeps whatever length it was assigned.
        ''' </summary>
        <VBFixedString(50)> Dim A_Label As String
        Dim B_Width As Integer
        Dim C_Height As Integer
        Sub New(ByVal tLabel As String, ByVal tWidth As Integer, ByVal tHeight As Integer)
            A_Label = tLabel
            B_Width = tWidth
            C_Height = tHeight
        End Sub
    End Structure

    Public Structure DATA_GRID_LINE_INFO
        <VBFixedString(50)> Dim A_Label As String             '50: Ten cap so
        ''' <summary>
        ''' The end points use molSYS_TYPE.POSITION_INFO, not the POSITION_INFO declared in
        ''' sxcad.mdl5.
        ''' </summary>
        Dim B_P1 As molSYS_TYPE.POSITION_INFO         'Toa do diem truc dau
        Dim C_P2 As molSYS_TYPE.POSITION_INFO         'Toa do diem truc cuoi
        Dim D_Primary As Boolean
        Dim F_Selected As Boolean
    End Structure

#End Region


#Region "VARIABLE"

#End Region


End Module
End Namespace
Module mdl5

#Region "INPUT"
    Public Structure PAGE_SIZE_INFO
        <VBFixedString(50)> Dim A_Label As String
        Dim B_Width As Integer
        Dim C_Height As Integer
        Sub New(ByVal tLabel As String, ByVal tWidth As Integer, ByVal tHeight As Integer)
            A_Label = tLabel
            B_Width = tWidth
            C_Height = tHeight
        End Sub
    End Structure
    Public Structure COLUMN_BAR_INFO
        Public A_Kieu_Bo_Tri As Integer
        Public B_Fi_Main As Integer
        Public C_Fi_Sub As Integer
        Public D_Fi_Use_Sub As Boolean
        Public E_nCx As Integer
        Public F_nCy As Integer
        ''' <summary>
        ''' Counts two rows of E_nCx and two of F_nCy, then takes off 4 so that each shared
        ''' corner bar is counted once. For example, nCx = 3 and nCy = 4 give 6 + 8 - 4 = 10.
        ''' Zero counts give -4, because no range check is made.
        ''' </summary>
        Public Function G_Tong_So_Luong_Thep() As Integer
            Return 2 * E_nCx + 2 * F_nCy - 4
        End Function
    End Structure
    Public Structure COLUMN_SECTION_INFO
        Public A_Cx As Decimal
        Public B_Cy As Decimal
        Public C_DCx As Decimal
        Public D_DCy As Decimal
    End Structure
    Public Structure COLUMN_STIRRUP_INFOc
        Public A_Fi_Main As Integer      'Duong kinh thep dai chinh
        Public B_KIEU_PHANBO As Integer
        Public C_A1 As Integer           'Khoang cach phan bo
        Public D_A2 As Integer           'Khoang cach phan bo
        Public E_Sub_Fi As Integer       'Duong kinh thep bo tri <> thep dai
        Public F_Sub_A As Integer        'Khoang cach bo tri <> thep dai
        Public G_Sub_Nx As Integer      'Khoang cach bo tri <> thep dai
        Public H_Sub_Ny As Integer      'Khoang cach bo tri <> thep dai
    End Structure
    Public Structure DATA_COLUMN_INFO
        <VBFixedString(50)> Dim A_Label As String       'Ten cot
        Dim B_Story_Start As Integer                    '1
        Dim C_Story_End As Integer                      '5
        Dim D_Quantity As Integer
        Dim F_Rectangle As Boolean
        Dim G_A1 As Boolean
        Dim H_A2 As Boolean
        Dim I_A3 As Boolean
    End Structure
    ''' <summary>
    ''' The nested structures are held by value. Copying a DATA_COLUMN_PROPERTIES_INFO copies
    ''' its section, bars and stirrups as well, and editing the copy leaves the source
    ''' unchanged.
    ''' </summary>
    Public Structure DATA_COLUMN_PROPERTIES_INFO
        Public A_Exist As Boolean
        Public B_Section As COLUMN_SECTION_INFO
        Public C_Bar As COLUMN_BAR_INFO
        Public D_Stirrup As COLUMN_STIRRUP_INFOc   'Toan bo thep dai/dia/doan ghim
        Public E_New As Boolean
    End Structure
    Public Structure DATA_GRID_LINE_INFO
        <VBFixedString(50)> Dim A_Label As String             '50: Ten cap so
        ''' <summary>
        ''' Uses the POSITION_INFO declared further down in this module, with Decimal
        ''' coordinates.
        ''' </summary>
        Dim B_P1 As POSITION_INFO         'Toa do diem truc dau
        Dim C_P2 As POSITION_INFO         'Toa do diem truc cuoi
        Dim D_Primary As Boolean
        Dim F_Selected As Boolean
    End Structure
    Public Structure DATA_STORY_GROUP_INFO
        Dim A_Story_Start As Integer
        Dim B_Story_End As Integer
    End Structure
    Public Structure DATA_STORY_INFO
        <VBFixedString(50)> Dim A_Label As String    ' Ten tang
        Dim B_Height As Decimal                      ' Chieu cao tang
        Dim C_Level As Decimal                       ' Cao do
        Dim D_Beam As Decimal
    End Structure
    Public Structure POSITION_INFO
        Dim A_X As Decimal
        Dim B_Y As Decimal
    End Structure
    Public Structure STIRRUP_INFOc
        Public A_Label As Integer     'Ten cot thep
        Public B_Type As Integer     'Loai thep 
        Public C_Bar_ID_1 As Integer     '1,2, 4
        Public D_Bar_ID_2 As Integer
    End Structure
#End Region


#Region "VARIABLE"

#End Region

End Module
