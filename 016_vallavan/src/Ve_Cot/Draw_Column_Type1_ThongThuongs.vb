' Draws a paged table of column cross-sections into the AutoCAD drawing. Draw_Column_Type1_Ex asks
' for an insertion point and sizes one grid cell from the largest existing section. It then splits
' the columns into horizontal sheet groups, and each group's stories into vertical sheet groups,
' so each call of Draw_Column_Type1_Table_Ex draws one framed sheet. Each existing column/story
' cell gets its outline, dimensions, bar nodes, stirrup shapes (drawn in place and again shifted
' right by SYS_Cx_Max + 950), leader notes and a small corner table. Module-level SYS_ values
' carry the shared sizes and must be set before any sheet is drawn;
' Draw_Column_Type1_Section_Stirrup_Named writes the labels that later steps print.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Ve_Cot
Module Draw_Column_Type1_ThongThuongs
    Public Sub Draw_Column_Type1_Ex()
        ' Pnt is the origin for every sheet and for the statistics table; the check on the next
        ' line leaves before anything is drawn when SYS_GET_OUTc is set after the prompt.
        Dim Pnt = mdl2.Get_Pointc(" Chọn điểm chèn: ")
        If (SYS_GET_OUTc) Then Exit Sub
        ' SYS_Frame_Block_4_Height must be set here, before any sheet is paged or framed:
        ' Draw_Column_Type1_Array_Ex uses it to count how many stories fit, and Draw_Frame_Type1
        ' uses it for the extra band above a non-final story group.
        If (SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot) Then
            SYS_Frame_Block_4_Height = 1250
        Else
            SYS_Frame_Block_4_Height = 900
        End If
        '-----------------------------------------------------
        '
        Dim Xo As Double = Pnt.X
        Dim Yo As Double = Pnt.Y
        '----------------------------------------------
        Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()
        '--------------------------------------------------------
        '----XAC DINH CHUNG
        Dim Temp As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).B_Width
        ' Page_Num starts at 2 and grows while the three left strips plus Page_Num cells still fit
        ' strictly inside the scaled page width; the decrement after the loop keeps the last count
        ' that fit. Example: strips 3000, SYS_Frame_Cx 2500, width × scale 12000: 8000 and 10500
        ' fit, 13000 does not, so Page_Num = 3. If 2 cells already do not fit, the result is 1.
        Dim Page_Num As Integer = 2
        Do While (SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2 + SYS_Frame_Type1_DX3 + Page_Num * SYS_Frame_Cx) < Temp * SYS_Page_Size_Scale
            Page_Num = Page_Num + 1
        Loop
        Page_Num = Page_Num - 1


        Dim NN As Integer = 0
        ' Steps through column IDs in chunks of Page_Num; the inner check drops IDs past
        ' Data_Column_Num, so the last chunk may be shorter. Example: 7 columns, Page_Num 3 gives
        ' [1,2,3], [4,5,6], [7].
        For I = 1 To Data_Column_Num Step Page_Num
            Dim Column_Array As New ArrayList
            For K = 1 To Page_Num
                If ((I + K - 1) <= Data_Column_Num) Then
                    Column_Array.Add(I + K - 1)
                End If
            Next
            NN += 1

            ' Each column group is shifted right by 1.5 times the unscaled page width (NN − 1
            ' multiples), so sheets for different column groups sit side by side without
            ' overlapping.
            Draw_Column_Type1_Array_Ex(Column_Array, Xo + (NN - 1) * Temp * 1.5, Yo)
        Next I
        ' The table position reads TK_Numc after Column_Thong_Ke_Collected1 has run, moving the
        ' table 90 units further down per TK_Numc count below Yo; for example TK_Numc = 20 puts it
        ' at Yo − 2450.
        Column_Thong_Ke_Collected1()
        Draw_Bang_Thong_Ke_Thep_Cot(Xo, Yo - (TK_Numc * 90) + 350 - 1000)

    End Sub
    ''' <summary>
    ''' Scans every column and story group and keeps the largest A_Cx and B_Cy among entries whose
    ''' A_Exist is set; cells without a section do not count. With no existing entry both maxima
    ''' stay 0, giving SYS_Frame_Cx 1700 and SYS_Frame_Cy 2500.
    ''' </summary>
    Public Sub Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()
        Dim Cx_Max As Integer = 0
        Dim Cy_Max As Integer = 0
        For Col_ID As Integer = 1 To Data_Column_Num
            For Story_ID As Integer = 1 To Data_Story_Group_Num
                If (Data_Column_Properties_List(Col_ID, Story_ID).A_Exist) Then
                    Dim _sec As COLUMN_SECTION_INFO = Data_Column_Properties_List(Col_ID, Story_ID).B_Section
                    If (Cx_Max < _sec.A_Cx) Then
                        Cx_Max = _sec.A_Cx
                    End If
                    If (Cy_Max < _sec.B_Cy) Then
                        Cy_Max = _sec.B_Cy
                    End If
                End If
            Next
        Next
        ' These maxima are kept globally because Draw_Column_Type1_Section_Ex and the stirrup
        ' routines shift their second copy by SYS_Cx_Max + 950, which keeps those copies aligned
        ' within a column whatever each story's own width is.
        SYS_Cx_Max = Cx_Max
        SYS_Cy_Max = Cy_Max

        '--------------------------
        '-----XAC DINH FRAME_X---------
        SYS_Frame_Cx = 1700 + 2 * SYS_Cx_Max
        '-----XAC DINH FRAME_Y---------
        SYS_Frame_Cy = 1400 + SYS_Cy_Max
        ' Cell height is rounded up to one of four fixed steps. Example: SYS_Cy_Max 400 gives
        ' 1800, which becomes 2500; SYS_Cy_Max 1400 gives 2800, which becomes 2900. Any value
        ' above 2900 becomes 3100.
        If (SYS_Frame_Cy <= 2500) Then
            SYS_Frame_Cy = 2500
        ElseIf (SYS_Frame_Cy <= 2700) Then
            SYS_Frame_Cy = 2700
        ElseIf (SYS_Frame_Cy <= 2900) Then
            SYS_Frame_Cy = 2900
        Else
            SYS_Frame_Cy = 3100
        End If
    End Sub
    ''' <summary>
    ''' Pages one column group vertically. It counts how many story rows fit the page height, trims
    ''' leading and trailing stories in which none of the group's columns exists, and calls
    ''' Draw_Column_Type1_Table_Ex once per chunk of stories.
    ''' </summary>
    Public Sub Draw_Column_Type1_Array_Ex(ByVal Column_Array As ArrayList, ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim Temp As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).C_Height
        Dim Page_Num As Integer = 2
        ' Same fit-then-step-back rule as the width loop, with 700 reserved for the header bands
        ' under the rows and SYS_Frame_Block_4_Height for the top band. Example: SYS_Frame_Cy
        ' 2500, block 900, height × scale 12000: 6600, 9100 and 11600 fit, 14100 does not, so
        ' Page_Num = 4.
        Do While (700 + Page_Num * SYS_Frame_Cy + SYS_Frame_Block_4_Height) < Temp * SYS_Page_Size_Scale
            Page_Num = Page_Num + 1
        Loop
        Page_Num = Page_Num - 1
        '-------------------------------------
        '-------------------------------------
        Dim Last_Story As Integer = Data_Story_Group_Num

        ' Start_Story becomes the first story index in which any column of this group exists; the
        ' GoTo leaves both loops at the first hit. If nothing exists, Start_Story stays 1 and
        ' Last_Story stays Data_Story_Group_Num.
        Dim Start_Story As Integer = 1
        '-- First_Story
        For I = 1 To Data_Story_Group_Num
            For K = 1 To Column_Array.Count
                Dim Col_ID As Integer = Column_Array(K - 1)
                If (Data_Column_Properties_List(Col_ID, I).A_Exist = True) Then
                    Start_Story = I
                    GoTo LBC
                End If
            Next
        Next
LBC:
        '-- End_Story
        For I = Data_Story_Group_Num To 1 Step -1
            For K = 1 To Column_Array.Count
                Dim Col_ID As Integer = Column_Array(K - 1)
                If (Data_Column_Properties_List(Col_ID, I).A_Exist = True) Then
                    Last_Story = I
                    GoTo LBD
                End If
            Next
        Next
LBD:

        Dim NN As Integer = 0
        ' Chunks the story range by Page_Num. End_Story_Group is True only for the chunk that
        ' contains Last_Story, which tells the frame to close the top instead of adding the extra
        ' band. Example: stories 2–7, Page_Num 4 gives [2,3,4,5] (False) and [6,7] (True).
        For I = Start_Story To Last_Story Step Page_Num
            Dim Story_Array As New ArrayList
            Dim End_Story_Group As Boolean = False
            For K = 1 To Page_Num
                If ((I + K - 1) <= Last_Story) Then
                    Story_Array.Add(I + K - 1)
                End If
                If ((I + K - 1) = Last_Story) Then
                    End_Story_Group = True
                End If
            Next
            NN += 1
            ' Later story chunks are stacked upward, 1.5 unscaled page heights apart.
            Draw_Column_Type1_Table_Ex(Column_Array, Story_Array, End_Story_Group, Xo, Yo + (NN - 1) * Temp * 1.5)
        Next I
    End Sub
    ''' <summary>
    ''' Draws one sheet. The frame comes first, then each cell whose column/story entry exists gets
    ''' its section drawing and corner table; missing cells are left empty inside the frame.
    ''' </summary>
    Public Sub Draw_Column_Type1_Table_Ex(ByVal Column_Array As ArrayList, ByVal Story_Array As ArrayList, ByVal End_Story As Boolean, ByVal Xo As Decimal, ByVal Yo As Decimal)
        Draw_Frame_Type1(Column_Array, Story_Array, End_Story, Xo, Yo)

        For K = 1 To Column_Array.Count
            For I = 1 To Story_Array.Count
                Dim Cx As Integer = SYS_Frame_Cx
                Dim Cy As Integer = SYS_Frame_Cy
                Dim Col_ID As Integer = Column_Array(K - 1)
                Dim Story_ID As Integer = Story_Array(I - 1)
                Dim _sec As COLUMN_SECTION_INFO = Data_Column_Properties_List(Col_ID, Story_ID).B_Section
                Dim Xc As Double = Xo + Cx * (K - 1) + 600 + _sec.A_Cx / 2
                Dim Yc As Double = Yo + Cy * I - 500 - _sec.B_Cy / 2
                '------------------------------------------------------------
                If (Data_Column_Properties_List(Col_ID, Story_ID).A_Exist = True) Then
                    Draw_Column_Type1_Section_Ex(Col_ID, Story_ID, Xc, Yc)
                    '--------------------------------------------------------
                    '--GHI CHU GOC FRAME
                    Draw_Column_Type1_Section_Ghi_Chu_Goc_Frame(Col_ID, Story_ID, Xo + CDec(Cx) * K, Yo + CDec(Cy) * (I - 1))
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds the sheet grid. To the left of Xo are three strips of widths SYS_Frame_Type1_DX1, DX2
    ''' and DX3, with texts CAO ĐỘ and MẶT ĐỨNG. Right of Xo is one cell per column. Under Yo are
    ''' two 350-high header bands (column labels, then MẶT CẮT). At the end the whole sheet is
    ''' enclosed in a page-proportioned rectangle.
    ''' </summary>
    Public Sub Draw_Frame_Type1(ByVal Column_Array As ArrayList,
                                ByVal Row_Array As ArrayList,
                                ByVal End_Story As Boolean,
                                ByVal Xo As Double, ByVal Yo As Double)
        Dim Cx As Integer = SYS_Frame_Cx
        Dim Cy As Integer = SYS_Frame_Cy
        Dim X1, X2, Y1, Y2 As Double
        Dim DY_Text As Decimal = 350
        X1 = Xo
        Y1 = Yo
        ' Y2 is the top of the vertical grid lines: the top of the last row, or that top plus the
        ' extra band when more stories follow on another sheet.
        Y2 = Yo + Cy * Row_Array.Count
        If (End_Story = False) Then
            Y2 = Yo + Cy * Row_Array.Count + SYS_Frame_Block_4_Height
        End If
        ' The outermost left line and the line at Xo − DX3 run down through both header bands (to
        ' Yo − 700); the line between the first two strips stops at Yo.
        Add_Linec_with_Color(X1 - SYS_Frame_Type1_DX1 - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3, Y1 - 2 * DY_Text, X1 - SYS_Frame_Type1_DX1 - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3, Y2, LA_KHAC, 251)
        Add_Linec_with_Color(X1 - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3, Y1, X1 - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3, Y2, LA_KHAC, 251)
        Add_Text_M_BIGText(X1 - SYS_Frame_Type1_DX1 / 2 - SYS_Frame_Type1_DX2 / 2 - SYS_Frame_Type1_DX3, Y1 - DY_Text + 100, "CAO ĐỘ")

        Add_Linec_with_Color(X1 - SYS_Frame_Type1_DX3, Y1 - 2 * DY_Text, X1 - SYS_Frame_Type1_DX3, Y2, LA_KHAC, 251)
        Add_Text_M_BIGText(X1 - SYS_Frame_Type1_DX3 / 2, Y1 - DY_Text + 100, "MẶT ĐỨNG")

        Add_Frame_Block_1(X1 - SYS_Frame_Type1_DX3 + 380, Y1 - 320)
        '+--------------------------------------------------------+
        Add_Linec_with_Color(X1, Y1 - 2 * DY_Text, X1, Y2, LA_KHAC, 251)
        ' After each column a vertical line is drawn. Only the last one reaches the bottom header
        ' band, so the MẶT CẮT band is one open cell across all columns; the others stop at Yo −
        ' 350. Each label shows the column name with its D_Quantity.
        For K = 1 To Column_Array.Count
            X1 = Xo + K * Cx
            If (K = Column_Array.Count) Then
                Add_Linec_with_Color(X1, Y1 - 2 * DY_Text, X1, Y2, LA_KHAC, 251)
            Else
                Add_Linec_with_Color(X1, Y1 - DY_Text, X1, Y2, LA_KHAC, 251)
            End If
            Add_Text_M_BIGText(X1 - SYS_Frame_Cx / 2, Y1 - DY_Text + 100, Data_Column_List(Column_Array(K - 1)).A_Label.Trim & " (SL: " & Data_Column_List(Column_Array(K - 1)).D_Quantity & ")")
        Next
        ' Here X1 is the right edge of the last column, so subtracting half the total column width
        ' centres MẶT CẮT under all columns.
        Add_Text_M_BIGText(X1 - SYS_Frame_Cx * Column_Array.Count / 2, Y1 - 2 * DY_Text + 100, "MẶT CẮT")
        '+--------------------------------------------------------+
        X1 = Xo - SYS_Frame_Type1_DX1 - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3
        ' X1 is reused from here on as the sheet's left edge and X2 as its right edge.
        X2 = Xo + Cx * Column_Array.Count
        Y1 = Yo
        Add_Linec_with_Color(X1, Y1, X2, Y1, LA_KHAC, 251)
        '
        For K = 1 To Row_Array.Count
            ' Y1 is the top of row K. Inner row tops are drawn across the first two strips and
            ' across the cell area but not across the DX3 strip. The top of the last row is drawn
            ' only when End_Story is set; otherwise the extra band below closes it.
            Y1 = Yo + K * Cy
            If (K < Row_Array.Count) Then
                Add_Linec_with_Color(X1, Y1, X1 + SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2, Y1, LA_KHAC, 251)
                Add_Linec_with_Color(Xo, Y1, X2, Y1, LA_KHAC, 251)
            Else
                If (End_Story = True) Then
                    Add_Linec_with_Color(X1, Y1, X2, Y1, LA_KHAC, 251)
                End If
            End If
            '--------------------------
            Add_Text_M_BIGText_R90(X1 + SYS_Frame_Type1_DX1 - 100, Y1 - Cy / 2, Return_Story_Group_Name_by_IDc(Row_Array(K - 1)))
            '---------------------
            If (End_Story And K = Row_Array.Count) Then
                ' The block at the top of each row's DX3 strip differs only for the final row of
                ' the final story chunk.
                Add_Frame_Block_3(Xo - SYS_Frame_Type1_DX3, Y1)
            Else
                Add_Frame_Block_2(Xo - SYS_Frame_Type1_DX3, Y1)
            End If
            '-----LEVEL CD C
            Dim _level_1 As ArrayList = Return_Story_Group_Level(Row_Array(K - 1), True)
            ' Return_Story_Group_Level with True is placed at the row top and with False at the
            ' row bottom, both 25 right of the first strip.
            Dim _level_2 As ArrayList = Return_Story_Group_Level(Row_Array(K - 1), False)
            Add_CosCDc((X1 + SYS_Frame_Type1_DX1 + 25), Y1 - Cy, _level_2)
            '----LEVEL CD O
            Add_CosCDc_IN((X1 + SYS_Frame_Type1_DX1 + 25), Y1, _level_1)
        Next
        ' For a non-final chunk the extra band of height SYS_Frame_Block_4_Height is added above
        ' the rows, with lines at its bottom (skipping the DX3 strip) and a full-width line at its
        ' top.
        If (End_Story = False) Then
            Add_Frame_Block_4(Xo - SYS_Frame_Type1_DX3, Yo + Row_Array.Count * Cy)

            Add_Linec_with_Color(X1, Yo + Row_Array.Count * Cy, X1 + SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2, Yo + Row_Array.Count * Cy, LA_KHAC, 251)

            Add_Linec_with_Color(Xo, Yo + Row_Array.Count * Cy, X2, Yo + Row_Array.Count * Cy, LA_KHAC, 251)

            Add_Linec_with_Color(X1, Yo + Row_Array.Count * Cy + SYS_Frame_Block_4_Height, X2, Yo + Row_Array.Count * Cy + SYS_Frame_Block_4_Height, LA_KHAC, 251)
        End If

        '+--------------------------------------------------------+
        '-- GHI CHU THEP
        Add_Linec_with_Color(X1 + SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2 + SYS_Frame_Type1_DX3, Yo - DY_Text, X2, Yo - DY_Text, LA_KHAC, 251)
        ' Closes the header bands: the Yo − 350 line spans only the cell area (X1 + DX1 + DX2 +
        ' DX3 equals Xo here), while the Yo − 700 line spans the whole sheet.
        Add_Linec_with_Color(X1, Yo - 2 * DY_Text, X2, Yo - 2 * DY_Text, LA_KHAC, 251)

        'boundary
        Dim BX1, BY1, BX2, BY2, Page_W, Page_H As Double
        ' BX2 and BY2 start as the sheet's width and height plus margins (125 each side), and are
        ' then passed as a size rather than a corner, matching how Add_Rectangule is called for
        ' the section outline.
        BX2 = SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2 + SYS_Frame_Type1_DX3 + Column_Array.Count * Cx + 250
        BY2 = 700 + Row_Array.Count * Cy + 250
        If (End_Story = False) Then
            BY2 = 700 + Row_Array.Count * Cy + SYS_Frame_Block_4_Height + 250
        End If
        Page_W = SYS_Config_Page_Size(SYS_Page_Size_ID).B_Width
        Page_H = SYS_Config_Page_Size(SYS_Page_Size_ID).C_Height
        '+-----------------------------------------------------------------------+
        BX1 = Xo - SYS_Frame_Type1_DX1 - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3 - 125
        BY1 = Yo - 700 - 125

        ' The smaller side is stretched to the page aspect ratio. Example: 12000 × 9000 against a
        ' 420 × 297 page: 1.33 < 1.41, so BX2 becomes 9000 / 297 × 420 ≈ 12727. When the result is
        ' still shorter than the unscaled page height, the page size itself is used.
        If ((BX2 / BY2) > (Page_W / Page_H)) Then
            BY2 = (BX2 / Page_W) * Page_H
        Else
            BX2 = (BY2 / Page_H) * Page_W
        End If
        If (BY2 < Page_H) Then
            BX2 = Page_W
            BY2 = Page_H
        End If

        Add_Rectangule(BX1, BY1, BX2, BY2, LA_KHAC)
    End Sub
    ''' <summary>
    ''' Draws one cell's section centred on (Xo, Yo). The outline and dimensions come first, then
    ''' bar nodes, an inner stirrup rectangle inset by bv_thep() + 15, and the same rectangle again
    ''' 1025 right and 75 down with mark 3. The remaining calls then need this order: labels are
    ''' assigned before the stirrup drawings and notes read them.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ex(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Data_Section As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim _Section As COLUMN_SECTION_INFO = Data_Section.B_Section
        Dim _Bar As COLUMN_BAR_INFO = Data_Section.C_Bar
        Dim Dta As Double = bv_thep()
        Dim DW As Double = 15
        '----CHUA CHO TOAN BO TIET DIEN
        Add_Rectangule(Xo - (_Section.A_Cx) / 2, Yo - (_Section.B_Cy) / 2, _Section.A_Cx, _Section.B_Cy, LA_BT)
        '------
        Draw_Column_Type1_Section_DIM(Col_ID, Story_ID, Xo, Yo)

        Draw_Column_Type1_Section_SNode(Col_ID, Story_ID, Xo, Yo)

        Draw_Stirrup_Rectangule(Xo - _Section.A_Cx / 2 + Dta + DW, Yo - _Section.B_Cy / 2 + Dta + DW, _Section.A_Cx - (2 * Dta) - (2 * DW), _Section.B_Cy - (2 * Dta) - (2 * DW))


        ' The copy uses SYS_Cx_Max, not this section's A_Cx, so every copy in one column of the
        ' sheet starts at the same offset; the stirrup routines use SYS_Cx_Max + 950 for the same
        ' reason.
        Draw_Stirrup_Rectangule(Xo - _Section.A_Cx / 2 + Dta + DW + SYS_Cx_Max + 950 + 75, Yo - _Section.B_Cy / 2 + Dta + DW - 75, _Section.A_Cx - (2 * Dta) - (2 * DW), _Section.B_Cy - (2 * Dta) - (2 * DW))

        ' The mark sits below the copy's bottom edge, with a 50-long leader and a stick at the
        ' rectangle edge.
        Add_SoThepc(Xo + SYS_Cx_Max + 950 + 75, Yo - _Section.B_Cy / 2 + Dta - 75 - 50 - SYS_D_TextH_SMc, "3")
        Add_Linec_with_Color(Xo + SYS_Cx_Max + 950 + 75, Yo - _Section.B_Cy / 2 + Dta - 75, Xo + SYS_Cx_Max + 950 + 75, Yo - _Section.B_Cy / 2 + Dta - 75 - 50, LA_TEXT, 1)
        Add_Stickc_with_Layer(Xo + SYS_Cx_Max + 950 + 75, Yo - _Section.B_Cy / 2 + Dta - 75, LA_TEXT)
        '
        Draw_Column_Type1_Section_Stirrup_Named(Col_ID, Story_ID)

        Draw_Column_Type1_Section_Stirrup_X(Col_ID, Story_ID, Xo, Yo)

        Draw_Column_Type1_Section_Stirrup_Y(Col_ID, Story_ID, Xo, Yo)

        '~ >> THEP DAI DOC
        Draw_Column_Type1_Section_Ghi_Chu_Cot_Dai(Col_ID, Story_ID, Xo - _Section.A_Cx / 2, Yo - _Section.B_Cy / 2)
        '~ >> THEP CHINH DOC 20M
        Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - _Section.A_Cx / 2, Yo - _Section.B_Cy / 2)

    End Sub

    ''' <summary>
    ''' Places the width dimension 100 below the bottom edge and the height dimension 100 right of
    ''' the right edge. It returns without drawing when the entry does not exist.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_DIM(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        If (Data_Column_Properties_List(Col_ID, Story_ID).A_Exist = False) Then Exit Sub
        Dim _Section As COLUMN_SECTION_INFO = Data_Column_Properties_List(Col_ID, Story_ID).B_Section
        Dim X1 As Double = Xo - _Section.A_Cx / 2
        Dim X2 As Double = X1 + _Section.A_Cx
        Dim Y1 As Double = Yo - _Section.B_Cy / 2
        Dim Y2 As Double = Y1 + _Section.B_Cy
        Add_DimXc(X1, X1 + _Section.A_Cx, Y1 - 100, -SYS_D_DimFoot1c)
        Add_DimYc(X2 + 100, Y1, Y1 + _Section.B_Cy, SYS_D_DimFoot1c)
    End Sub
    Public Sub Draw_Column_Type1_Section_SNode(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Data As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim Section As COLUMN_SECTION_INFO = Data.B_Section
        Dim Bar As COLUMN_BAR_INFO = Data.C_Bar
        Dim Zero_Node As Integer = 0
        ' The loop count 2·E_nCx + 2·F_nCy − 4 counts perimeter positions with the corners counted
        ' once; for 4 × 3 that is 10. Positions from Return_SNode_Position_by_IDc are offsets from
        ' the section centre.
        For I = 1 To 2 * Bar.E_nCx + 2 * Bar.F_nCy - 4
            Zero_Node = Zero_Node + 1
            Dim Pos As POSITION_INFO = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, I)

            ' When D_Fi_Use_Sub is set, even-numbered nodes get False and odd ones True, so the
            ' two kinds alternate around the perimeter; otherwise every node gets True.
            If (NUMBER_Check_So_Chan(I) And Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub) Then
                Add_SNodec(Pos.A_X + Xo, Pos.B_Y + Yo, False)
            Else
                Add_SNodec(Pos.A_X + Xo, Pos.B_Y + Yo, True)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Numbers the extra stirrup entries of one section, starting at 4 because marks 1, 2 and 3 are
    ''' written as fixed strings elsewhere in this module. The order is Y list type 2, Y list type
    ''' 1, X list type 2, X list type 1; all entries of one kind share one number. The numbers are
    ''' written back into the shared lists, so this must run before the routines that print A_Label.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Stirrup_Named(ByVal Col_ID As Integer, ByVal Story_ID As Integer)
        Dim Label As Integer = 4
        Dim Data As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim Section As COLUMN_SECTION_INFO = Data.B_Section
        Dim Bar As COLUMN_BAR_INFO = Data.C_Bar
        Dim STirrup As COLUMN_STIRRUP_INFO = Data.D_Stirrup
        Dim ChecknA_Mai As Boolean = False, ChecknB_Mai As Boolean = False, ChecknA_Phu As Boolean = False

        '----------------------------------- NAME ---------------------------------------
        Dim ChecknB_SquareSection As Boolean = False
        If (Section.B_Cy = Section.A_Cx) Then ChecknB_SquareSection = True
        '-----GAN NHAN Y CHAN
        For I = 1 To STirrup.H_Sub_Ny
            Dim Data_S As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, Story_ID, I)
            If (Data_S.B_Type = 2) Then
                Data_Column_Stirrup_Y_List(Col_ID, Story_ID, I).A_Label = Label
                ChecknA_Mai = True
            End If
        Next
        If (ChecknA_Mai) Then Label = Label + 1
        '------
        For I = 1 To STirrup.H_Sub_Ny
            Dim Data_S As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, Story_ID, I)
            If (Data_S.B_Type = 1) Then
                Data_Column_Stirrup_Y_List(Col_ID, Story_ID, I).A_Label = Label
                ChecknB_Mai = True
            End If
        Next

        If (ChecknB_Mai) Then Label = Label + 1
        '----GAN NHAN X CHAN
        For I = 1 To STirrup.G_Sub_Nx
            Dim Data_S As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, Story_ID, I)
            If (Data_S.B_Type = 2) Then
                ' For a square section the first type 2 entry of the X list reuses the Y list's
                ' type 2 number; the check on ChecknA_Phu makes the step back happen only once.
                ' Example: square with both Y kinds: Y type 2 gets 4, Y type 1 gets 5, Label steps
                ' back from 6 to 4 for X type 2, then X type 1 gets 5. A non-square section gives
                ' 4, 5, 6, 7 instead.
                If (ChecknB_SquareSection And ChecknA_Mai And Not ChecknA_Phu) Then Label = Label - If(ChecknB_Mai, 2, 1)
                Data_Column_Stirrup_X_List(Col_ID, Story_ID, I).A_Label = Label
                ChecknA_Phu = True
            End If
        Next
        If (ChecknA_Phu) Then Label = Label + 1
        ' Square section with no X type 2 entry: Label steps back so X type 1 shares the Y type 1
        ' number. For example Y type 2 = 4 and Y type 1 = 5 leave Label at 6, which becomes 5.
        If (ChecknB_SquareSection And ChecknA_Phu = False And ChecknB_Mai) Then Label = Label - 1
        '----GAN NHAN X LE
        For I = 1 To STirrup.G_Sub_Nx
            Dim Data_S As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, Story_ID, I)
            If (Data_S.B_Type = 1) Then
                Data_Column_Stirrup_X_List(Col_ID, Story_ID, I).A_Label = Label
            End If
        Next
    End Sub
    ''' <summary>
    ''' Draws the stirrup entries of the Y list, in place and in the copy, each with its printed
    ''' A_Label. Type 2 entries are drawn as one horizontal piece between two perimeter nodes; type
    ''' 1 entries are drawn as a rectangle.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Stirrup_X(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Data As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim Section As COLUMN_SECTION_INFO = Data.B_Section
        Dim Bar As COLUMN_BAR_INFO = Data.C_Bar
        Dim Stirrup As COLUMN_STIRRUP_INFO = Data.D_Stirrup


        '-------------------------------------------------------------------
        For I = 1 To Stirrup.H_Sub_Ny
            Dim Data_S As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, I)
            If (Data_S.B_Type = 2) Then
                Dim Bar_1 As Integer = Data_S.C_Bar_ID_1
                ' The partner node indices come from arithmetic on the perimeter count. Example:
                ' E_nCx 4, F_nCy 4, C_Bar_ID_1 2 gives Bar_2_Phai 12 and Bar_2_Trai 5; the piece
                ' runs from node 12's X to node 5's X at node 12's Y.
                Dim Bar_2_Phai As Integer = 2 * Bar.E_nCx + 2 * Bar.F_nCy - 3 - Bar_1 + 1
                Dim Bar_2_Trai As Integer = Bar.E_nCx + Bar_1 - 1
                Dim X1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_2_Phai).A_X
                Dim X2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_2_Trai).A_X
                Dim Ys As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_2_Phai).B_Y
                Draw_Stirrup_CX(X1 + Xo, Ys + Yo, X2 - X1)
                Dim Xd As Decimal = X1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_CX(Xd, Ys + Yo, X2 - X1)

                ' The label sits left of the copy's start, past SYS_Bar_Ao2c, the 50-long leader
                ' and one text height.
                Add_SoThepc(Xd - SYS_Bar_Ao2c - 50 - SYS_D_TextH_SMc, Ys + Yo, Data_S.A_Label)
                '----------DIM----------
                Add_Linec_with_Color(Xd - SYS_Bar_Ao2c, Ys + Yo, Xd - SYS_Bar_Ao2c - 50, Ys + Yo, LA_TEXT, 1)
            End If
        Next
        '-------------------------------------------------------------------
        For I = 1 To Stirrup.H_Sub_Ny
            Dim Data_S As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, I)
            If (Data_S.B_Type = 1) Then
                Dim Bar_1 As Integer = Data_S.C_Bar_ID_1
                Dim Bar_2_Phai As Integer = Data_S.D_Bar_ID_2
                ' Example: E_nCx 4, F_nCy 4, C_Bar_ID_1 2, D_Bar_ID_2 3 gives Bar_2_Trai 11,
                ' Bar_3_Trai 6 and Bar_1_Phai 12. The rectangle spans node 11's X to node 6's X,
                ' and node 11's Y to node 12's Y.
                Dim Bar_2_Trai As Integer = 2 * Bar.E_nCx + 2 * Bar.F_nCy - 3 - Bar_2_Phai + 1
                Dim Bar_3_Trai As Integer = Bar.E_nCx + Bar_2_Phai - 1
                Dim Bar_1_Phai As Integer = 2 * Bar.E_nCx + 2 * Bar.F_nCy - 3 - Bar_1 + 1
                Dim X1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_2_Trai).A_X
                Dim X2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_3_Trai).A_X
                Dim Ys As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_2_Trai).B_Y
                Dim Ye As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_1_Phai).B_Y
                Draw_Stirrup_Rectangule(X1 + Xo, Ys + Yo, X2 - X1, Ye - Ys)
                '
                Dim Xd As Decimal = X1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_Rectangule(Xd, Ys + Yo, X2 - X1, Ye - Ys)

                ' Type 1 labels are placed at the rectangle's mid-height, left of the copy, with a
                ' leader and a stick at the copy's edge.
                Add_SoThepc(Xd - SYS_Bar_Ao2c - 50 - SYS_D_TextH_SMc, Ys + Yo + (Ye - Ys) / 2, Data_S.A_Label)
                '----------DIM----------
                Add_Linec_with_Color(Xd - SYS_Bar_Ao2c, Ys + Yo + (Ye - Ys) / 2, Xd - SYS_Bar_Ao2c - 50, Ys + Yo + (Ye - Ys) / 2, LA_TEXT, 1)
                Add_Stickc_with_Layer(Xd - SYS_Bar_Ao2c, Ys + Yo + (Ye - Ys) / 2, LA_TEXT)
            End If

        Next
    End Sub
    ''' <summary>
    ''' Draws the X list's stirrup entries, the vertical counterpart of
    ''' Draw_Column_Type1_Section_Stirrup_X, with labels placed above the copy instead of to its
    ''' left.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Stirrup_Y(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Data As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim Section As COLUMN_SECTION_INFO = Data.B_Section
        Dim Bar As COLUMN_BAR_INFO = Data.C_Bar
        Dim Stirrup_Y As COLUMN_STIRRUP_INFO = Data.D_Stirrup
        'FOR DAI CHAN
        For I = 1 To Stirrup_Y.G_Sub_Nx
            Dim Data_S As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, I)
            If (Data_S.B_Type = 2) Then
                Dim Bar_1 As Integer = Data_S.C_Bar_ID_1
                Dim Bar_2_Phai As Integer = Bar_1
                ' Example: E_nCx 4, F_nCy 4, C_Bar_ID_1 2 gives Bar_2_Trai 9. The vertical piece
                ' stands at node 2's X, from node 9's Y up to node 2's Y.
                Dim Bar_2_Trai As Integer = 2 * Bar.E_nCx + Bar.F_nCy - 2 - Bar_1 + 1
                Dim X1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_2_Phai).A_X
                Dim Ys As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_2_Trai).B_Y
                Dim Ye As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_2_Phai).B_Y
                Draw_Stirrup_CY(X1 + Xo, Ys + Yo, Ye - Ys)
                Dim Xd As Decimal = X1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_CY(Xd, Ys + Yo, Ye - Ys)

                Add_SoThepc(Xd, Ye + Yo + SYS_Bar_Ao2c + 50 + SYS_D_TextH_SMc, Data_S.A_Label)
                '----------DIM----------
                Add_Linec_with_Color(Xd, Ye + Yo + SYS_Bar_Ao2c, Xd, Ye + Yo + SYS_Bar_Ao2c + 50, LA_TEXT, 1)
            End If
        Next

        '
        For I = 1 To Stirrup_Y.G_Sub_Nx
            Dim Data_S As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, I)
            If (Data_S.B_Type = 1) Then
                Dim Bar_1 As Integer = Data_S.C_Bar_ID_1
                Dim Bar_2_Phai As Integer = Data_S.D_Bar_ID_2
                Dim Bar_2_Trai As Integer = Bar_1
                ' The rectangle spans node C_Bar_ID_1's X to node D_Bar_ID_2's X; vertically it
                ' spans from the mirrored node, computed as for type 2, to node C_Bar_ID_1's Y.
                ' Its label is centred on the rectangle's width.
                Dim Bar_3_Trai As Integer = 2 * Bar.E_nCx + Bar.F_nCy - 2 - Bar_1 + 1
                Dim Bar_3_Phai As Integer = Bar_2_Phai
                '-------------------------------------------------------
                Dim X1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_2_Trai).A_X
                Dim X2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_3_Phai).A_X
                Dim Ys As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_3_Trai).B_Y
                Dim Ye As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Bar_2_Trai).B_Y
                Draw_Stirrup_Rectangule(X1 + Xo, Ys + Yo, X2 - X1, Ye - Ys)

                Dim Xd As Decimal = X1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_Rectangule(Xd, Ys + Yo, X2 - X1, Ye - Ys)

                Add_SoThepc(Xd + (X2 - X1) / 2, Ye + Yo + SYS_Bar_Ao2c + 50 + SYS_D_TextH_SMc, Data_S.A_Label)
                '----------DIM----------
                Add_Linec_with_Color(Xd + (X2 - X1) / 2, Ye + Yo + SYS_Bar_Ao2c, Xd + (X2 - X1) / 2, Ye + Yo + SYS_Bar_Ao2c + 50, LA_TEXT, 1)
                Add_Stickc_with_Layer(Xd + (X2 - X1) / 2, Ye + Yo + SYS_Bar_Ao2c, LA_TEXT)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Draws the stirrup leader notes to the left of a section whose lower-left corner is (Xo, Yo):
    ''' mark 3 first, then the first Y type 2 entry, all Y type 1 entries, the first X type 2 entry
    ''' and all X type 1 entries. Each note carries a diameter string built with the %%c control
    ''' code.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ghi_Chu_Cot_Dai(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)

        '~ >> THEP DAI DOC
        Dim Xo_1 As Double = Xo + bv_thep()

        Dim Num_Bar_Cx As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim Num_Bar_Cy As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        ' Sp_Bar_Cx and Sp_Bar_Cy are centre spacings of the bars across each side after removing
        ' cover and SYS_Bar_Ao2c on both sides. Example: A_Cx 400 with bv_thep() 25 and
        ' SYS_Bar_Ao2c 10 and E_nCx 4 gives 330 / 3 = 110.
        Dim Sp_Bar_Cx As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (Num_Bar_Cx - 1)
        Dim Sp_Bar_Cy As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (Num_Bar_Cy - 1)
        '
        Dim Num_DaiDoc As Double = Int(125 / Sp_Bar_Cy) + 1
        Dim DY_BetweenCot As Double = Num_DaiDoc * Sp_Bar_Cy
        Dim Dy1 As Double = 0
        '
        Dim Y1 As Double = Yo + bv_thep() + SYS_Bar_Ao2c + Sp_Bar_Cy / 2
        Dim X1 As Double = Xo_1 - 400
        Dim X1_1 As Double = X1 - SYS_D_TextH_SMc
        ' X2 lies halfway between the third and fourth bar positions along the section width; the
        ' vertical leaders of the Y list notes run at X2 and X2 + Sp_Bar_Cx.
        Dim X2 As Double = Xo + bv_thep() + SYS_Bar_Ao2c + 2.5 * Sp_Bar_Cx
        Add_SoThepc(X1_1, Y1, "3")
        Add_Linec(X1, Y1, Xo_1, Y1, LA_KHAC)
        Add_Stickc(Xo_1, Y1)
        '---------- THEP DAI --------------
        Dim Tdoc_slg_Str As String
        Dim Tdoc_slg As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
        Tdoc_slg_Str = "%%c" & Tdoc_slg & SYS_Symbol_A & 200
        Add_Text_L_SMTextc_with_Layer(X1 + 15, Y1 + 20, Tdoc_slg_Str, LA_TEXT)

        '-----------------------      Than 1 hoac 2     -----------------------------------------
        '------ MAT VAI (Y)
        Dim nY As Integer
        For I = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim Data_S As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, I)
            If (Data_S.B_Type = 2) Then
                Y1 += DY_BetweenCot
                ' Despite its name, X2_1 is a Y coordinate: the height of bar C_Bar_ID_1 counted
                ' down from the top bar row, minus SYS_Bar_Ao2c. The leader goes right to X2 +
                ' Sp_Bar_Cx and then vertically to it. Exit For keeps only the first type 2 entry.
                Dim X2_1 As Double = Yo + bv_thep() + SYS_Bar_Ao2c + (Num_Bar_Cy - 1) * Sp_Bar_Cy - (Data_S.C_Bar_ID_1 - 1) * Sp_Bar_Cy - SYS_Bar_Ao2c
                Add_SoThepc(X1_1, Y1, Data_S.A_Label)
                Add_Linec(X1, Y1, X2 + Sp_Bar_Cx, Y1, LA_KHAC)
                Add_Linec(X2 + Sp_Bar_Cx, Y1, X2 + Sp_Bar_Cx, X2_1, LA_KHAC)
                Add_Stickc(X2 + Sp_Bar_Cx, X2_1)
                '.................THEP DAI 2
                Tdoc_slg = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                Tdoc_slg_Str = "%%c" & Tdoc_slg & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(X1 + 15, Y1 + 20, Tdoc_slg_Str, LA_TEXT)
                Exit For
            End If
        Next

        Dim YList As New ArrayList
        For I = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim Data_S As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, I)
            If (Data_S.B_Type = 1) Then
                ' Each type 1 entry contributes its D_Bar_ID_2 height and a stick at X2; nY ends
                ' up as the label of the last type 1 entry in the list.
                Dim X2_1 As Double = Yo + bv_thep() + SYS_Bar_Ao2c + (Num_Bar_Cy - 1) * Sp_Bar_Cy - (Data_S.D_Bar_ID_2 - 1) * Sp_Bar_Cy - SYS_Bar_Ao2c
                YList.Add(X2_1)
                Add_Stickc(X2, X2_1)
                nY = Data_S.A_Label
            End If
        Next
        '
        If (YList.Count > 0) Then
            Y1 += DY_BetweenCot
            Add_SoThepc(X1_1, Y1, nY)
            Add_Linec(X1, Y1, X2, Y1, LA_KHAC)
            ' The vertical leader joins the note row to the sticks. One stick means a single line
            ' to it. Otherwise, a row above YList(0) reaches the last entry, a row below the last
            ' entry reaches YList(0), and in between the line spans first to last entry. When the
            ' list runs from highest to lowest these branches cover the whole span.
            If (YList.Count = 1) Then
                Add_Linec(X2, Y1, X2, YList(0), LA_KHAC)
            Else
                If (Y1 > YList(0)) Then
                    Add_Linec(X2, Y1, X2, YList.Item(YList.Count - 1), LA_KHAC)
                Else
                    If (Y1 < YList(YList.Count - 1)) Then
                        Add_Linec(X2, Y1, X2, YList(0), LA_KHAC)
                    Else
                        Add_Linec(X2, YList(0), X2, YList.Item(YList.Count - 1), LA_KHAC)
                    End If
                End If
            End If
            '.................THEP DAI 2
            Tdoc_slg = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            Tdoc_slg_Str = "%%c" & Tdoc_slg & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(X1 + 15, Y1 + 20, Tdoc_slg_Str, LA_TEXT)
        End If
        '------ MAT NGANG (X)
        Y1 = Yo + bv_thep() + SYS_Bar_Ao2c + (Num_Bar_Cy - 1) * Sp_Bar_Cy - Sp_Bar_Cy / 2
        Dim nX As Integer
        For I = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim Data_S As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, I)
            If (Data_S.B_Type = 2) Then
                ' The type 2 stick sits SYS_Bar_Ao2c to the right of bar C_Bar_ID_1's centre line;
                ' only the first type 2 entry is noted.
                Dim X2_1 As Double = Xo + bv_thep() + SYS_Bar_Ao2c + (Data_S.C_Bar_ID_1 - 1) * Sp_Bar_Cx + SYS_Bar_Ao2c
                Add_SoThepc(X1_1, Y1, Data_S.A_Label)
                Add_Linec(X1, Y1, X2_1, Y1, LA_KHAC)
                Add_Stickc(X2_1, Y1)
                '.................THEP DAI 2
                Tdoc_slg = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                Tdoc_slg_Str = "%%c" & Tdoc_slg & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(X1 + 15, Y1 + 20, Tdoc_slg_Str, LA_TEXT)
                Y1 -= DY_BetweenCot
                Exit For
            End If
        Next
        Dim XList As New ArrayList
        For I = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim Data_S As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, I)
            If (Data_S.B_Type = 1) Then
                ' Type 1 sticks sit SYS_Bar_Ao2c left of each bar position on the same row. The
                ' leader ends at the last stick added, and nX takes the last type 1 label.
                Dim X2_1 As Double = Xo + bv_thep() + SYS_Bar_Ao2c + (Data_S.C_Bar_ID_1 - 1) * Sp_Bar_Cx - SYS_Bar_Ao2c
                XList.Add(X2_1)
                Add_Stickc(X2_1, Y1)
                nX = Data_S.A_Label
            End If
        Next
        '
        If (XList.Count > 0) Then
            Add_SoThepc(X1_1, Y1, nX)
            Add_Linec(X1, Y1, XList(XList.Count - 1), Y1, LA_KHAC)
            '.................THEP DAI 2
            Tdoc_slg = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            Tdoc_slg_Str = "%%c" & Tdoc_slg & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(X1 + 15, Y1 + 20, Tdoc_slg_Str, LA_TEXT)
        End If
    End Sub
    ''' <summary>
    ''' Draws the main bar notes above a section whose lower-left corner is (Xo, Yo). Mark 1 always
    ''' appears, and mark 2 appears when CHECK_Tiet_Dien_Can_2_Nhom_Thep returns True. Each comes
    ''' with a count and diameter text built with %%c.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        '~ >> THEP CHINH DOC 20M
        Dim Xo_1 As Double = Xo + bv_thep()
        '---------------------------------------------
        Dim Num_Bar_Cx As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim Num_Bar_Cy As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        Dim Sp_Bar_Cx As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (Num_Bar_Cx - 1)
        Dim Sp_Bar_Cy As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (Num_Bar_Cy - 1)
        '---------------------------------------------
        Dim DS As Decimal = 100
        Dim DS1 As Decimal = 75
        Dim DS2 As Decimal = 250
        ' The note row is 100 above the top edge. D11 is the vertical drop from the row to the top
        ' bar centre line, and each slanted leader starts 0.5·D11 left of its bar, giving a 2:1
        ' slope.
        Dim Y1 As Double = Yo + Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy + DS
        Dim X1 As Double = Xo_1 - 400
        Dim X2 As Double = X1 - SYS_D_TextH_SMc
        Dim X3 As Double = Xo + bv_thep() + SYS_Bar_Ao2c + 3 * Sp_Bar_Cx + 0.5 * (DS + DS1) - DS2 + SYS_D_TextH_SMc
        Dim Ct_Str As String = ""
        Dim gmain As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.B_Fi_Main
        Dim gphu As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.C_Fi_Sub
        '-----------------------      Than 1          -----------------------------------------
        Dim D11 As Double = DS + bv_thep() + SYS_Bar_Ao2c
        Add_SoThepc(X2, Y1, "1")
        ' With more than two bars across, the mark 1 row reaches the third bar and slanted leaders
        ' go to bars 1 and 3; with two or fewer only bar 1 gets a leader.
        If (Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx > 2) Then
            Add_Linec(X1, Y1, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * D11 + 2 * Sp_Bar_Cx, Y1, LA_KHAC)
            Add_Linec(Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * D11, Y1, Xo + bv_thep() + SYS_Bar_Ao2c, Y1 - DS - bv_thep() - SYS_Bar_Ao2c, LA_KHAC)
            Add_Linec(Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * D11 + 2 * Sp_Bar_Cx, Y1, Xo + bv_thep() + SYS_Bar_Ao2c + 2 * Sp_Bar_Cx, Y1 - DS - bv_thep() - SYS_Bar_Ao2c, LA_KHAC)

        Else
            Add_Linec(X1, Y1, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * D11, Y1, LA_KHAC)
            Add_Linec(Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * D11, Y1, Xo + bv_thep() + SYS_Bar_Ao2c, Y1 - DS - bv_thep() - SYS_Bar_Ao2c, LA_KHAC)

        End If
        ' Mark 2 sits 75 higher (DS1), so D11 grows by 75 to keep the same slope. Its leaders go
        ' to bar 2, and to bar 4 when there are more than three bars across.
        If (CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) = True) Then
            'Cong D11
            D11 = DS + bv_thep() + SYS_Bar_Ao2c + DS1
            'Them text 2
            Add_SoThepc(X3, Y1 + DS1, "2")
            Add_Linec(X3 - SYS_D_TextH_SMc, Y1 + DS1, Xo + bv_thep() + SYS_Bar_Ao2c + Sp_Bar_Cx - 0.5 * D11, Y1 + DS1, LA_KHAC)
            Add_Linec(Xo + bv_thep() + SYS_Bar_Ao2c + Sp_Bar_Cx - 0.5 * D11, Y1 + DS1, Xo + bv_thep() + SYS_Bar_Ao2c + Sp_Bar_Cx, Y1 - DS - bv_thep() - SYS_Bar_Ao2c, LA_KHAC)
            If (Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx > 3) Then
                Add_Linec(Xo + bv_thep() + SYS_Bar_Ao2c + 3 * Sp_Bar_Cx - 0.5 * D11, Y1 + DS1, Xo + bv_thep() + SYS_Bar_Ao2c + 3 * Sp_Bar_Cx, Y1 - DS - bv_thep() - SYS_Bar_Ao2c, LA_KHAC)
            End If
        End If
        '
        Dim R1 As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx + Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy - 2
        If (CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) = False) Then R1 = R1 * 2
        Ct_Str = R1 & "%%c" & gmain
        Add_Text_L_SMTextc_with_Layer(X1 + 15, Y1 + 20, Ct_Str, LA_TEXT)
        '.......................THEP PHU.........................
        If (CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) = True) Then
            ' When D_Fi_Use_Sub is False, Ct_Str keeps the main diameter text, so the mark 2 note
            ' repeats it.
            If (Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub = True) Then
                Ct_Str = R1 & "%%c" & gphu
            End If
            Add_Text_L_SMTextc_with_Layer(X3 - SYS_D_TextH_SMc - DS2 + 20, Y1 + 20 + DS1, Ct_Str, LA_TEXT)
        End If
    End Sub
    ''' <summary>
    ''' Draws a 1500 × 400 two-row table whose bottom-right corner is (Xo, Yo), split at 750 and
    ''' 200. Captions go in the left half, and the values are centred 375 left of the corner.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ghi_Chu_Goc_Frame(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Decimal, ByVal Yo As Decimal)
        Add_Linec_with_Color(Xo - 1500, Yo + 400, Xo, Yo + 400, LA_KHAC, 251)
        Add_Linec(Xo - 1500, Yo + 200, Xo, Yo + 200, LA_KHAC)
        '
        Add_Linec_with_Color(Xo - 1500, Yo, Xo - 1500, Yo + 400, LA_KHAC, 251)
        Add_Linec(Xo - 750, Yo, Xo - 750, Yo + 400, LA_KHAC)

        '--TEXT
        Add_Text_L_SMTextc_with_Layer(Xo - 1500 + 100, Yo + 200 + 50, "THÉP DỌC", LA_TC)
        Add_Text_L_SMTextc_with_Layer(Xo - 1500 + 100, Yo + 50, "THÉP ĐAI CHÍNH", LA_TC)
        '--VALUE
        Dim Text_Str As String
        Dim Data_Bar As COLUMN_BAR_INFO = Data_Column_Properties_List(Col_ID, Story_ID).C_Bar
        Dim Data_Stirrup As COLUMN_STIRRUP_INFO = Data_Column_Properties_List(Col_ID, Story_ID).D_Stirrup
        ' In VB the / operator gives a Double, so an odd total shows a half. For example
        ' G_Tong_So_Luong_Thep 10 gives 5 of each diameter, while 9 gives 4.5.
        Dim Tong_So_Luong As Integer = Data_Bar.G_Tong_So_Luong_Thep(Col_ID)
        If (Data_Bar.D_Fi_Use_Sub = True) Then
            Text_Str = (Tong_So_Luong / 2) & "%%c" & Data_Bar.B_Fi_Main & " + " & (Tong_So_Luong / 2) & "%%c" & Data_Bar.C_Fi_Sub
        Else
            Text_Str = (Tong_So_Luong) & "%%c" & Data_Bar.B_Fi_Main
        End If
        Add_Text_M_SMText_with_Layer(Xo - 375, Yo + 200 + 50, Text_Str, LA_TEXT)

        ' The second row shows only the diameter of D_Stirrup.A_Fi_Main, with no spacing.
        Text_Str = "%%c" & Data_Stirrup.A_Fi_Main
        Add_Text_M_SMText_with_Layer(Xo - 375, Yo + 50, Text_Str, LA_TEXT)
    End Sub
End Module
End Namespace
