' Declares the record structures shared by this module and draws one member's block of a bar
' schedule table into the drawing. Draw_TK_Unit reads a header record and the rows that follow it
' in TK_List_SAN. It stacks one or two table rows per bar downward from the given point, hands
' each bar's row contents to a per-type drawing routine, and totals weight per diameter. It then
' draws the column lines, a sorted weight summary, the member name and the closing border, and
' moves the caller's point to the block's bottom so that consecutive calls stack.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports System.Windows.Forms

Partial Module mdlVeSan
#If False Then ' mdlVeSan.vb declares SYS_TK_ROW_HEIGHT, which the build takes
    Public Const SYS_TK_ROW_HEIGHT = 90
#End If

    ''' <summary>
    ''' VBFixedString fixes the length of a string field when the structure is read or written with
    ''' FileGet/FilePut, so each record keeps the same size on disk.
    ''' </summary>
    Public Structure LAYER_INFO
        <VBFixedString(20)> Public A_Label As String
        Public B_Type_ID As Integer
    End Structure

    Public Structure WORK_LOG_INFO
        Public A_Draw_Scale_SAN As Integer
        Public B_FI As Integer
        Public C_A As Integer
        Public D_BarType As Integer
        Public E_L1 As Integer
        Public F_L3 As Integer
        Public G_PHUONG As Integer
    End Structure

    Public Structure Thong_Ke_Info
        Public A_Symbol As Integer
        <VBFixedString(50)> Public B_Name As String
        Public C_Type As Integer
        Public D_Fi As Integer
        Public E_SL As Integer
        Public F_L1 As Integer
        Public G_L2 As Integer
        Public H_L3 As Integer
        Public I_L4 As Integer
        Public J_L5 As Integer
        Public K_L6 As Integer
        Public L_L7 As Integer
        Public M_M As Integer
        Public N_R As Integer
        Public P_D As Integer
        Public Q_H As Integer
    End Structure

    Public Structure Config_Info_SAN
        Public A_TextHeight As Double
        <VBFixedString(1)> Public B_A_Symbol As String
        Public C_Chieu_dai_noi_chong As Integer
        Public D_Lop_norlazo_ve As Integer
        Public E_Khoang_cach_thep_cau_tao As Integer
    End Structure

    Public Structure TK_Config_Info_SAN
        Public A_Chieu_dai_noi_chong As Integer
    End Structure

    Public Structure DATA_BAR_PROPERTIES
        Public A_Layer As Integer
        Public B_Axis As Integer
        Public C_Location As Integer
        Public D_Location_Sub As Integer
    End Structure

    Public Structure DATA_BAR_INFO
        Public A_Index As Integer
        Public B_CODE As String
        Public C_TYPE As Integer
        Public D_Fi As Integer
        Public E_A As Integer
        Public F_SL As Integer
        Public G_L1 As Integer
        Public H_L2 As Integer
        Public I_L3 As Integer
        Public K_Properties As DATA_BAR_PROPERTIES
    End Structure

    Public Structure SECTION_WORK_LOG_INFO
        Public A_PhuongX As Boolean
        Public B_Slab_Thick As Decimal
        Public C_Cao_Do_San As Decimal
    End Structure

    Public Structure DATA_BAR_CODE_INFO
        <VBFixedString(6)> Public A_CODE As String
    End Structure

    Public Structure DATA_SECTION_BORDER_INFO
        Public A_Toa_Do As Decimal
        Public B_Loai_Bien_Doc_Lap As Boolean
    End Structure

    Public Structure DATA_SECTION_SUPPORT_INFO
        Public A_Toa_Do As Decimal
        Public B_Kieu_Goi_Doc_Lap As Boolean
        Public C_B As Decimal
        Public D_Thep_Duoi_Lien_Tuc As Boolean
        Public E_Thep_Tren_Lien_Tuc As Boolean
    End Structure

    Public Structure DATA_SECTION_AXIS_INFO
        Public A_Toa_Do As Decimal
        <VBFixedString(10)> Public B_Label As String
        Public C_isHaveLabel As Boolean
    End Structure

    Public Structure DATA_SECTION_SPAN_GEO_INFO
        Public A_Thick As Decimal
        Public B_Dy As Decimal
    End Structure

    Public Structure DATA_SECTION_BAR_THEP_MU_INFO
        Public A_BAR As DATA_SECTION_BAR_UNIT_INFO
        Public B_SNode As DATA_SECTION_BAR_UNIT_INFO
    End Structure
    Public Structure DATA_SECTION_BAR_TOP_INFO
        Public A_Type As Integer
        Public B_BarLeft As DATA_SECTION_BAR_THEP_MU_INFO
        Public C_BarRight As DATA_SECTION_BAR_THEP_MU_INFO
    End Structure


    Public Structure DATA_SECTION_BAR_BOTTOM_INFO
        Public A_Type As Integer
        Public B_BAR As DATA_SECTION_BAR_UNIT_INFO
        Public C_SNode As DATA_SECTION_BAR_UNIT_INFO
    End Structure

    ''' <summary>
    ''' This structure is declared after the structures that embed it, which VB allows because
    ''' declaration order inside a module does not matter.
    ''' </summary>
    Public Structure DATA_SECTION_BAR_UNIT_INFO
        <VBFixedString(5)> Public A_SH As String
        Public B_Fi As Integer
        Public C_A As Integer
        Public D_Lenght As Integer
    End Structure

    Public Structure DATA_SECTION_SPAN_INFO
        Public A_GEO As DATA_SECTION_SPAN_GEO_INFO
        Public B_Bar_Bottom As DATA_SECTION_BAR_BOTTOM_INFO
        Public C_Bar_Top As DATA_SECTION_BAR_TOP_INFO
    End Structure

    ''' <summary>
    ''' TK_List_SAN(CK_ID) is the header record, whose B_Name and E_SL give the member name and
    ''' quantity, and its bar rows sit at CK_ID+1 through CK_ID+GET_CK_SLTK(CK_ID). Current_Point is
    ''' passed ByRef and comes back as the bottom-left corner of the drawn block.
    ''' </summary>
    Public Sub Draw_TK_Unit(CK_ID As Integer, ByRef Current_Point As Point3d)
        'chuan bi du lieu de ve chi tiet cau kien-----------------------------------------------------------------------
        Dim SL_Thong_Ke = GET_CK_SLTK(CK_ID)

        ' With no rows nothing is drawn and Current_Point is left unchanged, so the next block
        ' starts at the same place.
        If SL_Thong_Ke = 0 Then Exit Sub

        Dim Start_Point As Double = Current_Point.X
        Dim Start_Y As Double = Current_Point.Y
        Dim Current_Y As Double = Start_Y
        '----Chuan bi du lieu nhom thep-------------------------------------------------------------------------------

        Dim Arr_Fi(10) As Integer 'MAX SIZE THEP NHOM
        ' Index 0 of both arrays is never used, so slots 1 to 10 hold at most ten distinct
        ' diameters and their summed weights, kept in step by index.
        Dim Arr_Sl_Thep_Fi(10) As Double 'TONG TRONG LUONG SAT THEO NHOM SIZE THEP
        Dim Size_Thep_Nhom As Integer = 0

        ' Running count of row units used so far, which sets the Y position of every row relative
        ' to Start_Y rather than to the previous row.
        Dim n_Row As Integer = 0

        For i = 1 To SL_Thong_Ke

            Dim d As Thong_Ke_Info
            d = TK_List_SAN(CK_ID + i)

            Dim B_Name As String = d.B_Name 'Ten thep                          
            Dim C_Type As Integer = d.C_Type 'Kieu thep
            Dim D_Fi As Integer = d.D_Fi
            Dim E_SL As Integer = d.E_SL
            Dim F_L1 As Integer = d.F_L1
            Dim G_L2 As Integer = d.G_L2
            Dim H_L3 As Integer = d.H_L3
            Dim I_L4 As Integer = d.I_L4
            Dim J_L5 As Integer = d.J_L5
            Dim K_L6 As Integer = d.K_L6
            Dim L_L7 As Integer = d.L_L7
            Dim M_M As Integer = d.M_M
            Dim N_R As Integer = d.N_R
            Dim P_D As Integer = d.P_D
            Dim Q_H As Integer = d.Q_H

            ' The header quantity is passed to every type routine and also multiplies each bar's
            ' weight below.
            Dim SL_CK As Integer = TK_List_SAN(CK_ID).E_SL

            ' Types 29, 37 and 40 take two row units. With a row height of 90, a type 1 bar
            ' followed by a type 29 bar puts the rows' bottom edges at Start_Y - 90 and Start_Y -
            ' 270.
            Select Case C_Type

                Case 29, 37, 40
                    n_Row += 2

                Case Else
                    n_Row += 1

            End Select

            Current_Y = Start_Y - n_Row * SYS_TK_ROW_HEIGHT

            ' Separators are drawn only between rows and skip the span from x+250 to x+855. The
            ' last row's bottom edge is drawn after the loop as one full-width line.
            If i < SL_Thong_Ke Then
                Add_Line_SAN(Start_Point + 150, Current_Y, Start_Point + 250, Current_Y, SYS_L_VTS_BORDER)
                Add_Line_SAN(Start_Point + 855, Current_Y, Start_Point + 1890, Current_Y, SYS_L_VTS_BORDER)
            End If

            Select Case C_Type
                Case 1
                    Add_TK_Type1_Ex(Start_Point + 150, Current_Y, B_Name.Trim, G_L2, D_Fi, E_SL, SL_CK)

                Case 3

                    ' Only diameters of 8 or less use the Type3 routine. Larger ones are drawn as
                    ' type 1 from G_L2 alone, and M_M is not passed.
                    If D_Fi <= 8 Then

                        Add_TK_Type3_Ex(Start_Point + 150, Current_Y, B_Name.Trim, G_L2, M_M, D_Fi, E_SL, SL_CK)
                    Else
                        Add_TK_Type1_Ex(Start_Point + 150, Current_Y, B_Name.Trim, G_L2, D_Fi, E_SL, SL_CK)
                    End If

                Case 5
                    Add_TK_Type5_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, D_Fi, E_SL, SL_CK)

                Case 8
                    Add_TK_Type8_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, D_Fi, E_SL, SL_CK)

                Case 11
                    Add_TK_Type11_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, M_M, D_Fi, E_SL, SL_CK)

                Case 13
                    Add_TK_Type13_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, M_M, D_Fi, E_SL, SL_CK)

                Case 15
                    Add_TK_Type15_Ex(Start_Point + 150, Current_Y, B_Name.Trim, P_D, M_M, D_Fi, E_SL, SL_CK)

                Case 16
                    Add_TK_Type16_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, D_Fi, E_SL, SL_CK)

                Case 17
                    Add_TK_Type17_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, D_Fi, E_SL, SL_CK)

                Case 20
                    Add_TK_Type20_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, D_Fi, E_SL, SL_CK)

                Case 21
                    Add_TK_Type21_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, I_L4, J_L5, D_Fi, E_SL, SL_CK)

                Case 23
                    Add_TK_Type23_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, I_L4, D_Fi, E_SL, SL_CK)

                Case 24
                    Add_TK_Type24_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, I_L4, D_Fi, E_SL, SL_CK)

                Case 27
                    Add_TK_Type27_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, D_Fi, E_SL, SL_CK)

                Case 29
                    Add_TK_Type29_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, M_M, Q_H, D_Fi, E_SL, SL_CK)

                Case 36
                    Add_TK_Type36_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, I_L4, D_Fi, E_SL, SL_CK)

                Case 37
                    Add_TK_Type37_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, D_Fi, E_SL, SL_CK)

                Case 38
                    Add_TK_Type38_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, D_Fi, E_SL, SL_CK)

                Case 40
                    Add_TK_Type40_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, N_R, D_Fi, E_SL, SL_CK)

                Case 41
                    Add_TK_Type41_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, D_Fi, E_SL, SL_CK)

                Case 44
                    Add_TK_Type44_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, I_L4, J_L5, K_L6, D_Fi, E_SL, SL_CK)

                Case 45
                    Call Add_TK_Type45_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, I_L4, J_L5, K_L6, L_L7, D_Fi, E_SL, SL_CK) 'DXL

                Case 46
                    Add_TK_Type46_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, D_Fi, E_SL, SL_CK)

                Case 64
                    molThongKe2.Add_TK_Type64_Ex(Start_Point + 150, Current_Y, B_Name.Trim, F_L1, G_L2, H_L3, I_L4, D_Fi, E_SL, SL_CK)

                ' These types, like any type not listed, draw nothing in their row, yet they still
                ' take a row unit and add their weight to the diameter totals.
                Case 2

                Case 4

                Case 6

                Case 7

                Case 9

                Case 10

                Case 12

                Case 14

                Case 18

                Case 19

                Case 22

                Case 25

                Case 26

                Case 28

                Case 39

                Case 42

                Case 43

            End Select

            '---TLKT
            Dim TL As Double

            TL = Get_TK_TL(CK_ID + i)

            ' The length is adjusted for the bar diameter before the weight is computed.
            TL = Hieu_Chinh_Chieu_Dai(TL, D_Fi)
            ' Weight is length × Fi_To_Mass(diameter) / 1000 × bar count × member count. For
            ' example, length 2000 with a factor of 0.617 gives 1.234, and with 4 bars and 3
            ' members that gives 14.808.
            Dim Sl_Thep_Fi As Double = (TL * Fi_To_Mass(D_Fi) / 1000) * TK_List_SAN(CK_ID + i).E_SL * TK_List_SAN(CK_ID).E_SL

            Dim Co_Fi_Set_Nhom As Boolean = False

            ' Linear search of the groups filled so far. A matching diameter adds its weight to
            ' that group, and otherwise a new group is appended after the last one.
            For j = 1 To Size_Thep_Nhom 'Tinh tong nhom thep

                If D_Fi = Arr_Fi(j) Then
                    Arr_Sl_Thep_Fi(j) = Arr_Sl_Thep_Fi(j) + Sl_Thep_Fi
                    Co_Fi_Set_Nhom = True
                    Exit For
                End If
            Next

            If Co_Fi_Set_Nhom = False Then
                Size_Thep_Nhom = Size_Thep_Nhom + 1
                Arr_Fi(Size_Thep_Nhom) = D_Fi
                Arr_Sl_Thep_Fi(Size_Thep_Nhom) = Sl_Thep_Fi
            End If

        Next

        ' Closes the last row across the full table width.
        Add_Line_SAN(Start_Point + 150, Current_Y, Start_Point + 1890, Current_Y, SYS_L_VTS_BORDER)


        'Table column line
        Add_Line_SAN(Start_Point + 250, Start_Y, Start_Point + 250, Current_Y, SYS_L_VTS_BORDER)
        ' The column lines run from Start_Y to the final Current_Y, so they can only be drawn
        ' after every row has been laid out.
        Add_Line_SAN(Start_Point + 855, Start_Y, Start_Point + 855, Current_Y, SYS_L_VTS_BORDER)
        Add_Line_SAN(Start_Point + 980, Start_Y, Start_Point + 980, Current_Y, SYS_L_VTS_BORDER)
        Add_Line_SAN(Start_Point + 1200, Start_Y, Start_Point + 1200, Current_Y, SYS_L_VTS_BORDER)
        Add_Line_SAN(Start_Point + 1325, Start_Y, Start_Point + 1325, Current_Y, SYS_L_VTS_BORDER)
        Add_Line_SAN(Start_Point + 1450, Start_Y, Start_Point + 1450, Current_Y, SYS_L_VTS_BORDER)
        Add_Line_SAN(Start_Point + 1670, Start_Y, Start_Point + 1670, Current_Y, SYS_L_VTS_BORDER)

        ' Exchange sort into ascending diameter, moving each weight with its diameter. For
        ' example, diameters 12, 8, 10 end up as 8, 10, 12.
        For i = 1 To Size_Thep_Nhom - 1

            For j = (i + 1) To Size_Thep_Nhom

                If Arr_Fi(i) > Arr_Fi(j) Then

                    Dim FI_I As Integer = Arr_Fi(i)
                    Dim SL_FI_I As Double = Arr_Sl_Thep_Fi(i)

                    Arr_Fi(i) = Arr_Fi(j)
                    Arr_Sl_Thep_Fi(i) = Arr_Sl_Thep_Fi(j)

                    Arr_Fi(j) = FI_I
                    Arr_Sl_Thep_Fi(j) = SL_FI_I

                End If

            Next

        Next

        Dim Text_Size As String

        ' The summary entries sit in columns 220 apart starting at x+650. Up to five diameters fit
        ' on one centred line at Current_Y - 74, and six or more are split over two lines.
        If Size_Thep_Nhom < 6 Then

            For i = 1 To Size_Thep_Nhom
                ' %%c is the AutoCAD text control code for the diameter symbol, and each weight is
                ' rounded to one decimal place.
                Text_Size = "%%c" & Arr_Fi(i).ToString.Trim & ": " & Math.Round(Arr_Sl_Thep_Fi(i), 1).ToString.Trim
                Add_Text_Left_with_Height_Style_Layer(Start_Point + 650 + (i - 1) * 220, Current_Y - 74, Text_Size, 25, "STEXT", SYS_L_VTS_TEXT_TK)
            Next
        Else

            For i = 1 To 5
                Text_Size = "%%c" & Arr_Fi(i).ToString.Trim & ": " & Math.Round(Arr_Sl_Thep_Fi(i), 1).ToString.Trim
                Add_Text_Left_with_Height_Style_Layer(Start_Point + 650 + (i - 1) * 220, Current_Y - 43, Text_Size, 25, "STEXT", SYS_L_VTS_TEXT_TK)
            Next

            ' Entries from the sixth one onward restart at the first column on the lower line. For
            ' example, seven diameters give five entries on top and two below.
            For i = 1 To Size_Thep_Nhom - 5
                Text_Size = "%%c" & Arr_Fi(i + 5).ToString.Trim & ": " & Math.Round(Arr_Sl_Thep_Fi(i + 5), 1).ToString.Trim
                Add_Text_Left_with_Height_Style_Layer(Start_Point + 650 + (i - 1) * 220, Current_Y - 83, Text_Size, 25, "STEXT", SYS_L_VTS_TEXT_TK)
            Next

        End If

        ' Adds one more row height (the same 90 as SYS_TK_ROW_HEIGHT) below the table for the
        ' weights by diameter. The name is centred vertically between Start_Y and this new bottom.
        Current_Y = Current_Y - 90
        ' Name placement uses the final bottom edge, which includes the summary row, so it must
        ' come after Current_Y is lowered.
        Add_CK_Name(TK_List_SAN(CK_ID).B_Name.Trim, TK_List_SAN(CK_ID).E_SL, Start_Point, (Current_Y + Start_Y) / 2)
        Add_Line_SAN(Start_Point, Current_Y, Start_Point + 1890, Current_Y, SYS_L_VTS_BORDER)
        ' Handing back the new bottom lets the caller place the next block directly under this
        ' one.
        Current_Point = New Point3d(Start_Point, Current_Y, 0)

    End Sub
End Module
