Namespace Ve_Cot
Module mdl_matcatcot
    'Vẽ cốt thép cột thể hiện mặt đứng
    Public Sub Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai_1(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        '------------------------------------------------
        'Vẽ ghi chú cho sơ đồ bố trí thép cột 
        '5 cạnh
        '- (2 ĐẦU, GIỮA)
        '- Chiều ngang
        '- Chiều dứng
        '- Theo vị trí Cốt thép
        '------------------------------------------------
        Dim Line_TopY As Double
        Dim Line_BotY As Double
        Dim Line_RightX As Double
        Dim Line_RightX1 As Double
        Dim Line_LeftX As Double
        Dim Sk_Dim As Double
        Dim TX_Cx As Integer
        Dim TX_Cy As Integer
        Dim Bv As Double

        Bv = Xo + bv_thep()
        TX_Cx = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        TX_Cy = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy

        'tính bước thép dọc theo chiều x, theo chiều Y
        Dim Bx As Double
        Dim By As Double
        ' Spacing between longitudinal bars along X: the clear width between the outermost bar
        ' centres divided by the gaps. For example, width 400, cover 25, Ao2c 10 and 4 bars gives
        ' (400-50-20)/3 = 110. At least two bars per side are needed, or the divisor is zero.
        Bx = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (TX_Cx - 1)
        By = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (TX_Cy - 1)

        'Tính kích thước cột
        Dim Col_San As Double
        Dim Hct As Double
        ' The row pitch is the smallest whole multiple of By that is greater than 125. For
        ' example, By = 110 gives Int(1.14)+1 = 2 and Hct = 220, while By = 50 gives 3 and Hct =
        ' 150.
        Col_San = Int(125 / By) + 1
        Hct = Col_San * By
        Dim Col_Hint As Double
        Col_Hint = 0
        '==================================================================================

        Line_TopY = Yo + bv_thep() + SYS_Bar_Ao2c + By / 2
        'Vẽ Đoạn thép dọc theo chiều ngang
        'Tầng dưới cùng
        '------------------------------------------------------------
        '------------------------------------------------------------
        Line_LeftX = Bv - 400
        ' The bar-number bubble sits one small-text height to the left of where each leader line
        ' starts.
        Sk_Dim = Line_LeftX - SYS_D_TextH_SMc

        ' The vertical leader for the Y-direction type 1 ties stands two and a half bar spacings
        ' past the first bar centre.
        Line_RightX1 = Xo + bv_thep() + SYS_Bar_Ao2c + 2.5 * Bx
        'Tạo điểm đánh số thép
        Add_SoThepc(Sk_Dim, Line_TopY, "3")

        Add_Linec(Line_LeftX, Line_TopY, Bv, Line_TopY, LA_KHAC())

        Add_Stickc(Bv, Line_TopY)
        Dim Fi_Sub As Integer
        'Ghi chú đường kính và bố trí
        'Đường kính thép
        Fi_Sub = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
        Dim StrGCh As String
        ' "%%c" is the AutoCAD code for the diameter sign. The main stirrup note always uses
        ' spacing 100, not a value from the data.
        StrGCh = "%%c" & Fi_Sub & SYS_Symbol_A & "100"
        'Đường kính thép và Ảm
        Add_Text_L_SMTextc_with_Layer(Line_LeftX + 15, Line_TopY + 20, StrGCh, LA_TEXT)
        Dim Xo1 As Double
        Dim Sub_Fi As Integer
        Dim Sub_A As Integer
        'Thép phần đai
        Sub_Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
        Sub_A = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
        '------------------------------------------------------------
        Line_BotY = Yo + 100

        'tạo một mảng chứa điểm x của thép dọc theo phương y
        Dim Arr_Point_X As New List(Of Double)
        Dim NumThep As Integer
        NumThep = 0
        Dim NumThepX As Integer
        ' Only type 2 ties are collected here. The label shown is the first one found, so later
        ' type 2 ties with another label are not numbered.
        For NumThepX = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            'Thép khác
            '-----------------------------------------------------------------------------------------
            If Data_Column_Stirrup_X_List(Col_ID, GStory_ID, NumThepX).B_Type = 2 Then

                Xo1 = Xo + bv_thep() + SYS_Bar_Ao2c + (Data_Column_Stirrup_X_List(Col_ID, GStory_ID, NumThepX).C_Bar_ID_1 - 1) * Bx + SYS_Bar_Ao2c
                Arr_Point_X.Add(Xo1)

                'tìm số hiệu thép
                If NumThep = 0 Then
                    NumThep = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, NumThepX).A_Label
                End If
            End If
        Next

        ' If no tie is of type 2, this row is skipped entirely, with no number, line or text.
        If Arr_Point_X.Count > 0 Then
            'Hiện số thép
            Add_SoThepc(Sk_Dim, Line_BotY, NumThep)
            ' The leader runs from the left margin to the rightmost tie point.
            Add_Linec(Line_LeftX, Line_BotY, Arr_Point_X.Max, Line_BotY, LA_KHAC())

            Dim XmGC As Double
            For Each XmGC In Arr_Point_X
                Add_Stickc(XmGC, Line_BotY)
            Next
            'Ghi chú đường kính và bố trí
            StrGCh = "%%c" & Sub_Fi & SYS_Symbol_A & Sub_A
            'Đường kính thép và Ảm
            Add_Text_L_SMTextc_with_Layer(Line_LeftX + 15, Line_BotY + 20, StrGCh, LA_TEXT)
        End If
        '==================================================================================
        'Vẽ đoạn thép dọc theo chiều đứng
        'Tầng bên Phải
        '------------------------------------------------------------
        Line_RightX = Xo + 100
        ' This row goes below the section. Line_LeftX and Sk_Dim are shared, so every row's number
        ' and text line up in one column.
        Line_BotY = Yo - 100
        '------------------------------------------------------------
        'tạo một mảng chứa điểm y của thép dọc theo phương x
        Dim Arr_Point_Y As New List(Of Double) 'Tạo một mảng động
        Dim Yy1 As Double
        Dim NumTY As Integer
        NumTY = 0
        Dim NumThepY As Integer
        For NumThepY = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            'Thép khác
            '-----------------------------------------------------------------------------------------
            If Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, NumThepY).B_Type = 2 Then
                'Tạo một mảng chứa điểm y của thép dọc theo phương dọc theo trục y
                'Xác định thép y nào trong hàng trùng
                'Nếu trùng với thép dọc đầu 1 thì điểm y của nó trùng với bố trí thép trong số hệu của hàng thép đó
                Yy1 = Yo + bv_thep() + SYS_Bar_Ao2c + (TX_Cy - 1) * By - (Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, NumThepY).C_Bar_ID_1 - 1) * By - SYS_Bar_Ao2c

                Arr_Point_Y.Add(Yy1)
                'tìm số hiệu thép
                If NumTY = 0 Then
                    NumTY = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, NumThepY).A_Label
                End If
            End If
        Next
        '------------------------------------------------------------
        If Arr_Point_Y.Count > 0 Then
            'Hiện số thép
            Add_SoThepc(Sk_Dim, Line_BotY, NumTY)
            Add_Linec(Line_LeftX, Line_BotY, Line_RightX, Line_BotY, LA_KHAC())

            Add_Linec(Line_RightX, Line_BotY, Line_RightX, Arr_Point_Y.Max, LA_KHAC())

            For Each YmGC In Arr_Point_Y
                Add_Stickc(Line_RightX, YmGC)
            Next

            'Ghi chú đường kính và bố trí
            StrGCh = "%%c" & Sub_Fi & SYS_Symbol_A & Sub_A
            'Đường kính thép và Ảm
            Add_Text_L_SMTextc_with_Layer(Line_LeftX + 15, Line_BotY + 20, StrGCh, LA_TEXT)
        End If

        '==================================================================================
        'Vẽ đoạn thép dọc theo chiều đứng
        'Tầng bên Phải
        '-----------------------------------------------------------------------------------------
        Dim ArrTPhai As New ArrayList 'Tạo một mảng động
        Dim ThepGiua As Integer
        ' Type 1 Y ties use D_Bar_ID_2 rather than C_Bar_ID_1. ThepGiua is overwritten on each
        ' match, so the last label wins.
        For Ty = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            If Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, Ty).B_Type = 1 Then
                'Duyet chon
                Yy1 = Yo + bv_thep() + Sys_Bar_Ao2c + (TX_Cy - 1) * By - (Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, Ty).D_Bar_ID_2 - 1) * By - Sys_Bar_Ao2c

                ArrTPhai.Add(Yy1)
                Add_Stickc(Line_RightX1, Yy1)
                ThepGiua = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, Ty).A_Label
            End If
        Next

        If ArrTPhai.Count > 0 Then
            ' Each printed row moves Line_TopY up by Hct, so later rows stack above earlier ones
            ' at the same pitch.
            Line_TopY = Line_TopY + Hct
            'Hiện số thép
            Add_SoThepc(Sk_Dim, Line_TopY, ThepGiua)
            Add_Linec(Line_LeftX, Line_TopY, Line_RightX1, Line_TopY, LA_KHAC())
            If ArrTPhai.Count = 1 Then
                Add_Linec(Line_RightX1, Line_TopY, Line_RightX1, ArrTPhai.Item(0), LA_KHAC())
            Else
                'LUu ý: Nếu Line_TopY lớn hơn giá trị thứ 1 thì lấy giá trị cuối và ngược lại
                If Line_TopY > ArrTPhai.Item(0) Then
                    Add_Linec(Line_RightX1, Line_TopY, Line_RightX1, ArrTPhai.Item(ArrTPhai.Count - 1), LA_KHAC())
                Else
                    If Line_TopY < ArrTPhai.Item(ArrTPhai.Count - 1) Then
                        Add_Linec(Line_RightX1, Line_TopY, Line_RightX1, ArrTPhai.Item(0), LA_KHAC())
                    Else
                        Add_Linec(Line_RightX1, ArrTPhai.Item(0), Line_RightX1, ArrTPhai.Item(ArrTPhai.Count - 1), LA_KHAC())
                    End If
                End If
            End If
            '-----------------------------------------------------------------------------------------
            'Ghi chú đường kính và bố trí
            Fi_Sub = Sub_Fi
            StrGCh = "%%c" & Fi_Sub & SYS_Symbol_A & Sub_A
            'Đường kính thép và Ảm
            Add_Text_L_SMTextc_with_Layer(Line_LeftX + 15, Line_TopY + 20, StrGCh, LA_TEXT)
        End If
        '==================================================================================
        'Tầng giữa
        Dim ArrTGiua As New ArrayList
        'Tạo một mảng chứa điểm x của thép dọc theo phương  dọc theo trục x
        'Xác định thép y nào trong hàng trùng
        'Nếu trùng với thép dọc đầu 1 thì điểm x của nó trùng với bố trí thép trong số hệu của hàng thép đó
        For Tx = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx

            If Data_Column_Stirrup_X_List(Col_ID, GStory_ID, Tx).B_Type = 1 Then
                'Duyet chon
                Xo1 = Xo + bv_thep() + SYS_Bar_Ao2c + (Data_Column_Stirrup_X_List(Col_ID, GStory_ID, Tx).C_Bar_ID_1 - 1) * Bx - SYS_Bar_Ao2c

                ArrTGiua.Add(Xo1)
                Add_Stickc(Xo1, Line_TopY + Hct)
                ThepGiua = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, Tx).A_Label
            End If
        Next

        If ArrTGiua.Count > 0 Then
            Line_TopY = Line_TopY + Hct
            'Hiện số thép
            Add_SoThepc(Sk_Dim, Line_TopY, ThepGiua)
            ' The line ends at the x of the last type 1 tie in list order, not at the largest x.
            Add_Linec(Line_LeftX, Line_TopY, CType(ArrTGiua.Item(ArrTGiua.Count - 1), Decimal), Line_TopY, LA_KHAC())
            '-----------------------------------------------------------------------------------------
            'Ghi chú đường kính và bố trí
            Fi_Sub = Sub_Fi
            StrGCh = "%%c" & Fi_Sub & SYS_Symbol_A & Sub_A
            'Đường kính thép và Ảm
            Add_Text_L_SMTextc_with_Layer(Line_LeftX + 15, Line_TopY + 20, StrGCh, LA_TEXT)
        End If

    End Sub


End Module
End Namespace
