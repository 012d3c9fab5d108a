' Draws reinforced-concrete column schedules into the current AutoCAD drawing and fills the column
' steel statistics. Draw_Column_Type1_Ex lays out tables of cross-sections, paged by columns
' across and by story groups upward. Draw_Column_Type2_Ex draws one elevation band per column with
' a section beside each story group. Both read the shared module data
' (Data_Column_Properties_List, the stirrup X and Y lists, story data) and the SYS_ settings, and
' Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat must run first because the cell sizes come from it.
' Draw_Column_Type1_Section_Stirrup_Named writes stirrup labels back into the stirrup lists, and
' the section notes and Column_Thong_Ke_Collected then read them, so both entry points collect and
' draw the statistics only after drawing.
Imports Autodesk.AutoCAD.Geometry

Partial Module mdl1
    ''' <summary>
    ''' Entry point for the sectional schedule. It asks for an insertion point, sizes the cells, and
    ''' splits the columns into runs that fit the page width. Each run is drawn as its own stack of
    ''' tables, then the steel statistics are built and drawn and section data is written to the
    ''' registry. It returns at once, drawing nothing, when the point prompt is left (SYS_GET_OUTc).
    ''' </summary>
    Public Sub Draw_Column_Type1_Ex()
        Dim pt As Point3d
        pt = Get_Pointc("Chọn điểm chèn: ")
        If SYS_GET_OUTc Then Exit Sub
        ' The band drawn above a table that does not hold the top story group is 1250 high when
        ' SYS_Vi_Tri_Noi_Thep is 1, otherwise 900. Draw_Frame_Type1 and the row-count search in
        ' Draw_Column_Type1_Array_Ex both read this height, so it must be set before either runs.
        If SYS_Vi_Tri_Noi_Thep = 1 Then
            SYS_Frame_Block_4_Height = 800 + 450
        Else
            SYS_Frame_Block_4_Height = 800 + 100
        End If
        Dim Xo As Double = pt.X
        Dim Yo As Double = pt.Y
        ' Must run before the width search below, since it sets SYS_Frame_Cx (cell width) and
        ' SYS_Frame_Cy (cell height) that every later step reads.
        Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()
        Dim B_page As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).B_Width
        ' A table is 2550 wide for the level and elevation columns (400 + 450 + 1700), plus one
        ' SYS_Frame_Cx per section column. Starting at two columns, the loop grows the count until
        ' the width reaches the scaled page width, then steps back one. Example: SYS_Frame_Cx 2900
        ' and a scaled page of 12000 give 8350 for 2 columns, 11250 for 3 and 14150 for 4, so
        ' n_bang ends at 3. If two columns already reach the limit, the loop never runs and n_bang
        ' becomes 1, so the Step below is never zero.
        Dim B_bang As Double = 400 + 450 + 1700 + 2 * SYS_Frame_Cx
        Dim n_bang As Integer = 2
        While B_bang < B_page * SYS_Page_Size_Scale
            n_bang += 1
            B_bang = 400 + 450 + 1700 + n_bang * SYS_Frame_Cx
        End While
        n_bang -= 1
        'CHIA CAC BANG
        Dim SL_Bang_Cot_1_Hang As Integer
        Dim idx_bang As Integer = 0
        ' Takes the column IDs in runs of n_bang. The last run may be shorter because IDs past
        ' Data_Column_Num are not added; with 7 columns and n_bang 3 the runs are 1-3, 4-6 and 7.
        For i = 1 To Data_Column_Num Step n_bang
            Dim Column_Array As New ArrayList
            Dim SL_Temp As Integer = n_bang
            For Ib = 1 To SL_Temp
                Dim tmp As Integer = i + Ib - 1
                If tmp <= Data_Column_Num Then Column_Array.Add(tmp)
            Next
            idx_bang += 1
            ' Each run of columns is placed 1.5 unscaled page widths to the right of the previous
            ' one.
            Draw_Column_Type1_Array_Ex(Column_Array, Xo + (idx_bang - 1 + 0) * B_page * 1.5, Yo)
        Next
        ' Statistics are collected after every section is drawn because they read the stirrup
        ' labels that Draw_Column_Type1_Section_Stirrup_Named stores while drawing. The table goes
        ' below the insertion point, lower by 90 for each entry it holds.
        Column_Thong_Ke_Collected()
        Draw_Column_Thong_Ke(Xo, Yo - Thong_ke_thep_cot.TK_Numc * 90 + 350 - 1000)
        Ghi_Thong_Tin_Cot_Regedit()
    End Sub
    ''' <summary>
    ''' Finds the largest section width (A_Cx) and depth (B_Cy) over every column and story group
    ''' whose cell exists, and stores them in SYS_Cx_Max and SYS_Cy_Max. It then derives the cell
    ''' size used by all tables. With no existing cells both maxima stay 0.
    ''' </summary>
    Public Sub Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()
        Dim Max_x As Integer = 0
        Dim Max_y As Integer = 0
        For Col_ID = 1 To Data_Column_Num
            For Story_ID = 1 To Data_Story_Group_Num
                If Not Data_Column_Properties_List(Col_ID, Story_ID).A_Exist Then Continue For
                Dim Section_Info As COLUMN_SECTION_INFO = Data_Column_Properties_List(Col_ID, Story_ID).B_Section
                If Max_x < Section_Info.A_Cx Then Max_x = Section_Info.A_Cx
                If Max_y < Section_Info.B_Cy Then Max_y = Section_Info.B_Cy
            Next
        Next
        SYS_Cx_Max = Max_x : SYS_Cy_Max = Max_y
        ' The cell width is 1700 plus two section widths: one for the section itself and one for
        ' the stirrup details copied beside it in Draw_Column_Type1_Section_Ex.
        SYS_Frame_Cx = 1700 + 2 * SYS_Cx_Max
        SYS_Frame_Cy = 1400 + SYS_Cy_Max
        ' The cell height 1400 + SYS_Cy_Max is raised to the next of 2500, 2700 or 2900, and
        ' anything above 2900 becomes 3100, even where that is less than the computed value.
        ' Example: SYS_Cy_Max 1200 gives 2600, stored as 2700; SYS_Cy_Max 2000 gives 3400, stored
        ' as 3100.
        If SYS_Frame_Cy <= 2500 Then
            SYS_Frame_Cy = 2500

        ElseIf SYS_Frame_Cy <= 2700 Then
            SYS_Frame_Cy = 2700

        ElseIf SYS_Frame_Cy <= 2900 Then
            SYS_Frame_Cy = 2900

        Else
            SYS_Frame_Cy = 3100
        End If
    End Sub
    ''' <summary>
    ''' Draws one run of columns as one or more tables stacked upward, each holding as many story
    ''' groups as fit the scaled page height. Only the span from the lowest to the highest story
    ''' group in which any column of the run exists is drawn.
    ''' </summary>
    Public Sub Draw_Column_Type1_Array_Ex(ByVal Column_Array As ArrayList, ByVal Xo As Decimal, ByVal Yo As Decimal)
        'Big Frame (cot 1 hang)
        Dim H_page As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).C_Height
        ' Same fit search as the column count in Draw_Column_Type1_Ex, but vertical: 700 of
        ' header, one SYS_Frame_Cy per story group, and the band from SYS_Frame_Block_4_Height.
        ' Example: SYS_Frame_Cy 2700, band 900 and a scaled page height of 9000 give 7000 for 2
        ' rows and 9700 for 3, so n ends at 2.
        Dim H_cot As Double = 700 + (2 * SYS_Frame_Cy) + SYS_Frame_Block_4_Height
        Dim n As Integer = 2
        While H_cot < H_page * SYS_Page_Size_Scale
            n += 1
            H_cot = 700 + (n * SYS_Frame_Cy) + SYS_Frame_Block_4_Height
        End While
        n -= 1

        ' These defaults apply when no column of the run exists in any group; the whole range 1 to
        ' Data_Story_Group_Num is then drawn.
        Dim story_Group_End_ID As Integer = Data_Story_Group_Num
        Dim story_Group_Start_ID As Integer = 1
        Dim found As Boolean = False
        ' Scans groups upward and stops at the first group where at least one column of the run
        ' exists. The found flag carries the inner Exit For out of the outer loop.
        For Gs_id = 1 To Data_Story_Group_Num
            For i = 1 To Column_Array.Count
                Dim Col_ID As Integer = Column_Array(i - 1)
                If Data_Column_Properties_List(Col_ID, Gs_id).A_Exist Then
                    story_Group_Start_ID = Gs_id
                    found = True
                    Exit For
                End If
            Next
            If found Then Exit For
        Next
        ' The flag is reset so the downward scan for the highest occupied group starts fresh.
        found = False
        For Gs_id = Data_Story_Group_Num To 1 Step -1
            For i = 1 To Column_Array.Count
                Dim Col_ID As Integer = Column_Array(i - 1)
                If Data_Column_Properties_List(Col_ID, Gs_id).A_Exist Then
                    story_Group_End_ID = Gs_id
                    found = True
                    Exit For
                End If
            Next
            If found Then Exit For
        Next

        Dim idx_bang_in_cot As Integer = 0
        ' Splits the occupied group range into tables of n rows. End_Story marks the table that
        ' holds the top group; that table gets a closed top edge instead of the band. Example:
        ' groups 2 to 6 with n 2 give tables 2-3, 4-5 and 6, and only the last has End_Story set.
        For s_id = story_Group_Start_ID To story_Group_End_ID Step n
            Dim Story_Array As New ArrayList
            Dim End_Story As Boolean = False
            For Ib = 1 To n
                Dim tmp As Integer = s_id + Ib - 1
                If tmp <= story_Group_End_ID Then Story_Array.Add(tmp)
                If tmp = story_Group_End_ID Then End_Story = True
            Next
            idx_bang_in_cot += 1
            ' Tables of one run stack upward, 1.5 unscaled page heights apart.
            Draw_Column_Type1_Table_Ex(Column_Array, Story_Array, End_Story, Xo, Yo + (idx_bang_in_cot - 1 + 0) * H_page * 1.5)
        Next
    End Sub
    ''' <summary>
    ''' Draws the grid for one table, then places the cross-section and the small corner note box in
    ''' every cell whose column exists in that story group. Row 1 is the bottom row, and rows grow
    ''' upward from Yo.
    ''' </summary>
    Public Sub Draw_Column_Type1_Table_Ex(ByVal Column_Array As ArrayList, ByVal Story_Array As ArrayList, ByVal End_Story As Boolean, ByVal Xo As Decimal, ByVal Yo As Decimal)
        'Frame
        Draw_Frame_Type1(Column_Array, Story_Array, End_Story, Xo, Yo)
        For column_array_idx = 1 To Column_Array.Count
            For Story_array_idx = 1 To Story_Array.Count
                Dim W As Integer = SYS_Frame_Cx
                Dim H As Integer = SYS_Frame_Cy
                Dim Col_ID As Integer = Column_Array(column_array_idx - 1)
                Dim S_id As Integer = Story_Array(Story_array_idx - 1)
                Dim Section_Info As COLUMN_SECTION_INFO = Data_Column_Properties_List(Col_ID, S_id).B_Section

                ' The section centre sits 600 plus half the section width from the cell's left
                ' edge, and 500 plus half the section depth below the cell's top edge. The
                ' section's top-left corner therefore sits at the same offset from the cell corner
                ' whatever the section size.
                Dim X_temp As Double
                Dim y_temp As Double
                'Xo, Yo: Goc Frame hien tai

                X_temp = Xo + W * (column_array_idx - 1) + 600 + Section_Info.A_Cx / 2
                y_temp = Yo + H * (Story_array_idx - 0) - 500 - Section_Info.B_Cy / 2
                If Data_Column_Properties_List(Col_ID, S_id).A_Exist Then
                    Draw_Column_Type1_Section_Ex(Col_ID, S_id, X_temp, y_temp)
                    ' The note box is anchored at the cell's bottom-right corner.
                    Draw_Column_Type1_Section_Ghi_Chu_Goc_Frame(Col_ID, S_id, Xo + W * column_array_idx, Yo + H * (Story_array_idx - 1))
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Draws one table: the level column (400 + 450), the elevation column (1700), one SYS_Frame_Cx
    ''' column per section, two 350-high header rows below Yo and one SYS_Frame_Cy row per story
    ''' group above Yo. A table that is not the top one also gets the band above its rows. It ends
    ''' with a page-proportioned border around everything.
    ''' </summary>
    Public Sub Draw_Frame_Type1(ByVal Column_Array As ArrayList, ByVal Row_Array As ArrayList, ByVal End_Story As Boolean, ByVal Xo As Double, ByVal Yo As Double)
        KhoiTao("BLBLBL")
        Dim W As Integer = SYS_Frame_Cx
        Dim H As Integer = SYS_Frame_Cy
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim dx3 As Decimal = 350
        ' y2 is the top of the vertical lines. It includes the band when the table is not the top
        ' one.
        x1 = Xo : y1 = Yo : y2 = Yo + H * (Row_Array.Count)
        If Not End_Story Then y2 = Yo + H * (Row_Array.Count) + SYS_Frame_Block_4_Height
        ' The outermost line reaches down through both header rows, while the line between the 400
        ' and 450 parts starts at Yo. The two parts therefore share one header cell, whose caption
        ' is centred at x1 - 2125, the middle of that 850 span.
        Add_Linec_with_Color(x1 - 400 - 450 - 1700, y1 - 2 * dx3, x1 - 400 - 450 - 1700, y2, "LA.KHAC", 251)
        Add_Linec_with_Color(x1 - 450 - 1700, y1, x1 - 450 - 1700, y2, "LA.KHAC", 251)
        Add_Text_M_BIGText(x1 - 200 - 225 - 1700, y1 - dx3 + 100, "CAO ĐỘ")
        Add_Linec_with_Color(x1 - 1700, y1 - 2 * dx3, x1 - 1700, y2, "LA.KHAC", 251)
        Add_Text_M_BIGText(x1 - 850, y1 - dx3 + 100, "MẶT ĐỨNG")
        Add_Frame_Block_1(x1 - 1700 + 380, y1 - 320)

        Add_Linec_with_Color(x1, y1 - 2 * dx3, x1, y2, "LA.KHAC", 251)
        ' Inner column separators stop at the first header row, so the lower header row forms one
        ' merged cell across all sections. Only the rightmost separator reaches the bottom of both
        ' rows.
        For i = 1 To Column_Array.Count
            x1 = Xo + i * W

            If i = Column_Array.Count Then
                Add_Linec_with_Color(x1, y1 - 2 * dx3, x1, y2, "LA.KHAC", 251)
            Else
                Add_Linec_with_Color(x1, y1 - 1 * dx3, x1, y2, "LA.KHAC", 251)
            End If

            ' Each column header shows the column label and its quantity, centred in that column.
            Add_Text_M_BIGText(x1 - SYS_Frame_Cx / 2, y1 - dx3 + 100, Data_Column_List(Column_Array(i - 1)).A_Label.Trim & " (SL: " & Data_Column_List(Column_Array(i - 1)).D_Quantity & ")")
        Next
        ' After the loop x1 still holds the right edge, so subtracting half the total section
        ' width centres this caption over all columns.
        Add_Text_M_BIGText(x1 - SYS_Frame_Cx * Column_Array.Count / 2, y1 - 2 * dx3 + 100, "MẶT CẮT")
        ' From here on, x1 is the table's left edge and x2 its right edge.
        x1 = Xo - 400 - 450 - 1700 : x2 = Xo + W * Column_Array.Count : y1 = Yo
        Add_Linec_with_Color(x1, y1, x2, y1, "LA.KHAC", 251)
        For i = 1 To Row_Array.Count
            y1 = Yo + H * (i)
            ' Inner row boundaries are drawn across the level column and the section columns only,
            ' so the elevation column is not interrupted. The top boundary is drawn full width
            ' only on the top table, because otherwise the band sits above it.
            If i < Row_Array.Count Then
                Add_Linec_with_Color(x1, y1, x1 + 400 + 450, y1, "LA.KHAC", 251)
                Add_Linec_with_Color(Xo, y1, x2, y1, "LA.KHAC", 251)
            Else
                If End_Story Then Add_Linec_with_Color(x1, y1, x2, y1, "LA.KHAC", 251)
            End If

            ' The group name is centred in its row, 300 into the level column.
            Add_Text_M_BIGText_R90(x1 + 400 - 100, y1 - H / 2, Return_Story_Group_Name_by_ID(Row_Array(i - 1)))
            ' The topmost row of the top table gets Add_Frame_Block_3; every other row gets
            ' Add_Frame_Block_2.
            If End_Story And i = Row_Array.Count Then
                Add_Frame_Block_3(Xo - 1700, y1)
            Else
                Add_Frame_Block_2(Xo - 1700, y1)
            End If

            ' The level list returned for True is placed at the row's top line, and the list
            ' returned for False at its bottom line.
            Dim Cao_do_start As ArrayList = Return_Story_Group_Level(Row_Array(i - 1), True)
            Dim Cao_do_end As ArrayList = Return_Story_Group_Level(Row_Array(i - 1), False)
            Add_CosCDc(x1 + 400 + 25, y1 - H, Cao_do_end)
            Add_CosCDc_IN(x1 + 400 + 25, y1, Cao_do_start)
        Next
        ' A non-top table gets the Add_Frame_Block_4 band above its last row. It is closed by
        ' lines at its base, which skip the elevation column, and by a full-width line at its top.
        If Not End_Story Then
            Add_Frame_Block_4(Xo - 1700, Yo + Row_Array.Count * H)
            Add_Linec_with_Color(x1, Yo + Row_Array.Count * H, x1 + 400 + 450, Yo + Row_Array.Count * H, "LA.KHAC", 251)
            Add_Linec_with_Color(Xo, Yo + Row_Array.Count * H, x2, Yo + Row_Array.Count * H, "LA.KHAC", 251)
            Add_Linec_with_Color(x1, Yo + Row_Array.Count * H + SYS_Frame_Block_4_Height, x2, Yo + Row_Array.Count * H + SYS_Frame_Block_4_Height, "LA.KHAC", 251)
        End If
        ' x1 is the left edge, so x1 + 2550 is Xo. The upper header line spans only the section
        ' columns, and the lower one spans the whole width.
        Add_Linec_with_Color(x1 + 400 + 450 + 1700, Yo - dx3, x2, Yo - dx3, "LA.KHAC", 251)
        Add_Linec_with_Color(x1, Yo - 2 * dx3, x2, Yo - 2 * dx3, "LA.KHAC", 251)
        'Tinh toan Khung ve
        Dim frame_w As Double = 400 + 450 + 1700 + Column_Array.Count * W + 250
        Dim frame_h As Double = 700 + Row_Array.Count * H + 250
        If Not End_Story Then frame_h = 700 + Row_Array.Count * H + SYS_Frame_Block_4_Height + 250

        Dim Frame_Real_W As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).B_Width
        Dim Frame_Real_H As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).C_Height
        Dim frame_Real_x As Double = Xo - 400 - 450 - 1700 - 125
        Dim frame_Real_y As Double = Yo - 700 - 125

        ' The border is enlarged in whichever direction makes its proportions match the page's.
        ' Example: content of 14000 x 9000 on a 4200 x 2970 page has a ratio of 1.556 against
        ' 1.414, so the height becomes 14000 / 4200 x 2970 = 9900.
        If frame_w / frame_h > Frame_Real_W / Frame_Real_H Then
            frame_h = (frame_w / Frame_Real_W) * Frame_Real_H
        Else
            frame_w = (frame_h / Frame_Real_H) * Frame_Real_W
        End If
        ' If the adjusted border is still shorter than one page, it is replaced by the page size
        ' itself.
        If frame_h < Frame_Real_H Then
            frame_w = Frame_Real_W
            frame_h = Frame_Real_H
        End If

        Add_Rectangule(frame_Real_x, frame_Real_y, frame_w, frame_h, "LA.KHAC")
    End Sub
    ''' <summary>
    ''' Draws one cross-section centred at (Xo, Yo): the concrete outline, dimensions, bar symbols
    ''' and the perimeter stirrup. It then draws a labelled detail of each stirrup to the right,
    ''' followed by the leader notes on the left and above. Da and Dc are the two cover offsets
    ''' taken from SYS_Bar_Ao1c and SYS_Bar_Ao2c.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ex(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Story_Group_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim Section_Info As COLUMN_SECTION_INFO = Story_Group_Info.B_Section
        Dim Bar_Info As COLUMN_BAR_INFO = Story_Group_Info.C_Bar
        Dim Da As Double = SYS_Bar_Ao1c
        Dim Dc As Double = SYS_Bar_Ao2c
        Add_Rectangule(Xo - Section_Info.A_Cx / 2, Yo - Section_Info.B_Cy / 2, Section_Info.A_Cx, Section_Info.B_Cy, "LA.BT")
        Draw_Column_Type1_Section_DIM(Col_ID, Story_ID, Xo, Yo)
        Draw_Column_Type1_Section_SNode(Col_ID, Story_ID, Xo, Yo)
        ' The perimeter stirrup box is inset by Da + Dc on every side, and Draw_Stirrup_Rectangule
        ' draws its line Dc outside the box it is given.
        Draw_Stirrup_Rectangule(Xo - Section_Info.A_Cx / 2 + Da + Dc, Yo - Section_Info.B_Cy / 2 + Da + Dc, Section_Info.A_Cx - 2 * Da - 2 * Dc, Section_Info.B_Cy - 2 * Da - 2 * Dc)

        ' A copy of the perimeter stirrup is drawn SYS_Cx_Max + 1025 to the right and 75 lower, so
        ' it clears even the widest section. It is marked with label 3 through a short leader and
        ' a tick. The sub-stirrup copies in the X and Y methods use a shift of SYS_Cx_Max + 950.
        Draw_Stirrup_Rectangule(Xo - Section_Info.A_Cx / 2 + Da + Dc + SYS_Cx_Max + 950 + 75, Yo - Section_Info.B_Cy / 2 + Da + Dc - 75, Section_Info.A_Cx - 2 * Da - 2 * Dc, Section_Info.B_Cy - 2 * Da - 2 * Dc)
        Add_SoThepc(Xo + SYS_Cx_Max + 950 + 75, Yo - Section_Info.B_Cy / 2 + Da - 75 - 50 - 62.5, "3")
        Add_Linec_with_Color(Xo + SYS_Cx_Max + 950 + 75, Yo - Section_Info.B_Cy / 2 + Da - 75, Xo + SYS_Cx_Max + 950 + 75, Yo - Section_Info.B_Cy / 2 + Da - 75 - 50, "LA.TEXT", 1) 'Duong Day thep
        Add_Stickc_with_Layer(Xo + SYS_Cx_Max + 950 + 75, Yo - Section_Info.B_Cy / 2 + Da - 75, "LA.TEXT") 'Tich thep
        ' Labels must be assigned before the X and Y drawing and the notes, because those read
        ' A_Label from the stirrup lists.
        Draw_Column_Type1_Section_Stirrup_Named(Col_ID, Story_ID)
        Draw_Column_Type1_Section_Stirrup_X(Col_ID, Story_ID, Xo, Yo)
        Draw_Column_Type1_Section_Stirrup_Y(Col_ID, Story_ID, Xo, Yo)
        Draw_Column_Type1_Section_Ghi_Chu_Cot_Dai(Col_ID, Story_ID, Xo - Section_Info.A_Cx / 2, Yo - Section_Info.B_Cy / 2)
        Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - Section_Info.A_Cx / 2, Yo - Section_Info.B_Cy / 2)
    End Sub
    ''' <summary>
    ''' Dimensions the section width 100 below its bottom edge and its depth 100 to the right of its
    ''' right edge. Does nothing for a cell that does not exist.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_DIM(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Story_Group_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        If Not Story_Group_Info.A_Exist Then Exit Sub
        Dim Section_Info As COLUMN_SECTION_INFO = Story_Group_Info.B_Section
        Dim xs1, ys1, xs2, ys2, xe1, ye1, xe2, ye2 As Double

        xs1 = Xo - (Section_Info.A_Cx / 2) : xe1 = xs1 + Section_Info.A_Cx
        ys1 = Yo - (Section_Info.B_Cy / 2) : ye1 = ys1 + Section_Info.B_Cy

        Add_DimXc(xs1, xs1 + Section_Info.A_Cx, ys1 - 100, -150D)
        Add_DimYc(xe1 + 100, ys1, ys1 + Section_Info.B_Cy, 150D)
    End Sub
    ''' <summary>
    ''' Places one bar symbol per perimeter bar. Return_SNode_Position_by_ID gives positions
    ''' relative to the section centre, so Xo and Yo are added.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_SNode(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Story_Group_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim Section_Info As COLUMN_SECTION_INFO = Story_Group_Info.B_Section
        Dim Bar_Info As COLUMN_BAR_INFO = Story_Group_Info.C_Bar
        Dim Da As Double = SYS_Bar_Ao1c
        Dim Dc As Double = SYS_Bar_Ao2c

        Dim idx As Integer = 0
        ' Corner bars belong to two sides, so the count is 2*nCx + 2*nCy - 4. With 4 bars along X
        ' and 3 along Y that gives 10.
        For s_nodeid = 1 To 2 * Bar_Info.E_nCx + 2 * Bar_Info.F_nCy - 4
            idx += 1
            Dim sNodeInfo As POSITION_INFO = Return_SNode_Position_by_ID(Col_ID, GStory_ID, s_nodeid)
            ' When the section needs two bar groups, even-numbered bars get the second symbol, so
            ' the groups alternate round the perimeter.
            If NUMBER_Check_So_Chan(s_nodeid) And CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) Then
                Add_SNodec2(sNodeInfo.A_X + Xo, sNodeInfo.B_Y + Yo)
            Else
                Add_SNodec(sNodeInfo.A_X + Xo, sNodeInfo.B_Y + Yo)
            End If

        Next
    End Sub
    ''' <summary>
    ''' Numbers the sub-stirrups of one cell from 4 upward and writes the numbers into
    ''' Data_Column_Stirrup_Y_List and Data_Column_Stirrup_X_List; 1 and 2 are used for the main bar
    ''' groups and 3 for the perimeter stirrup in the notes. All entries of one kind share one
    ''' label, taken in the order Y type 2, Y type 1, X type 2, X type 1. A kind that is absent
    ''' takes no number.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Stirrup_Named(ByVal Col_ID As Integer, ByVal Story_ID As Integer)
        Dim MyLavel As Integer = 4
        Dim Story_Group_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim Section_Info As COLUMN_SECTION_INFO = Story_Group_Info.B_Section
        Dim Bar_Info As COLUMN_BAR_INFO = Story_Group_Info.C_Bar
        Dim Stirrup_Info As COLUMN_STIRRUP_INFOc = Story_Group_Info.D_Stirrup

        Dim has_StirrupY_02 As Boolean = False
        Dim has_StirrupY_01 As Boolean = False
        Dim has_StirrupX_02 As Boolean = False
        Dim doingSquare As Boolean = False
        ' For a square section, the X kinds take the numbers already given to the matching Y kinds
        ' instead of new ones.
        If Section_Info.B_Cy = Section_Info.A_Cx Then doingSquare = True

        For i = 1 To Stirrup_Info.H_Sub_Ny
            Dim tmp As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, Story_ID, i)
            If tmp.B_Type = 2 Then
                Data_Column_Stirrup_Y_List(Col_ID, Story_ID, i).A_Label = MyLavel
                has_StirrupY_02 = True
            End If
        Next
        If has_StirrupY_02 Then MyLavel += 1
        For i = 1 To Stirrup_Info.H_Sub_Ny
            Dim tmp As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, Story_ID, i)
            If tmp.B_Type = 1 Then
                Data_Column_Stirrup_Y_List(Col_ID, Story_ID, i).A_Label = MyLavel
                has_StirrupY_01 = True
            End If
        Next
        If has_StirrupY_01 Then MyLavel += 1
        For i = 1 To Stirrup_Info.G_Sub_Nx
            Dim tmp As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, Story_ID, i)
            If tmp.B_Type = 2 Then
                ' On the first X type 2 of a square section, the counter steps back to the Y type
                ' 2 label. Example: Y type 2 = 4 and Y type 1 = 5 leave the counter at 6.
                ' Subtracting 2 gives 4, the counter returns to 5 after this loop, and X type 1
                ' then also gets 5.
                If doingSquare And has_StirrupY_02 And Not has_StirrupX_02 Then MyLavel -= If(has_StirrupY_01, 2, 1)
                Data_Column_Stirrup_X_List(Col_ID, Story_ID, i).A_Label = MyLavel
                has_StirrupX_02 = True
            End If
        Next
        If has_StirrupX_02 Then MyLavel += 1
        ' For a square section without X type 2 but with Y type 1, the counter steps back so that
        ' X type 1 shares the Y type 1 label. Example: Y type 1 = 4 leaves the counter at 5, and
        ' it drops to 4 here.
        If doingSquare And Not has_StirrupX_02 And has_StirrupY_01 Then MyLavel -= 1
        For i = 1 To Stirrup_Info.G_Sub_Nx
            Dim tmp As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, Story_ID, i)
            If tmp.B_Type = 1 Then
                Data_Column_Stirrup_X_List(Col_ID, Story_ID, i).A_Label = MyLavel
            End If
        Next
    End Sub
    ''' <summary>
    ''' Draws the ties listed in Data_Column_Stirrup_Y_List: type 2 as a straight tie between two
    ''' bars and type 1 as a closed rectangle over four bars. Each is drawn first in the section and
    ''' then as a labelled copy SYS_Cx_Max + 950 to the right. Bar numbers are derived from the
    ''' stored bar IDs with nCx and nCy, and Return_SNode_Position_by_ID turns them into positions.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Stirrup_X(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Story_Group_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim Section_Info As COLUMN_SECTION_INFO = Story_Group_Info.B_Section
        Dim Bar_Info As COLUMN_BAR_INFO = Story_Group_Info.C_Bar
        Dim Stirrup_Info As COLUMN_STIRRUP_INFOc = Story_Group_Info.D_Stirrup
        For i = 1 To Stirrup_Info.H_Sub_Ny
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 2 Then
                Dim Stirrup_Node_ID_T1 As Integer = SubStirrup_Info.C_Bar_ID_1
                ' With N = 2*nCx + 2*nCy - 4 perimeter bars, the partner bars are N + 2 - T1 and
                ' nCx + T1 - 1. Example: nCx 4, nCy 3 (N 10) and T1 2 give bars 10 and 5. The tie
                ' runs at the height of bar 10, between the x positions of the two bars.
                Dim Stirrup_Node_ID_T1_ As Integer = 2 * Bar_Info.E_nCx + 2 * Bar_Info.F_nCy - 3 - Stirrup_Node_ID_T1 + 1
                Dim Stirrup_Node_ID_T2 As Integer = Bar_Info.E_nCx + Stirrup_Node_ID_T1 - 1
                Dim x1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_T1_).A_X
                Dim x2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_T2).A_X
                Dim y0 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_T1_).B_Y
                Draw_Stirrup_CX(x1 + Xo, y0 + Yo, x2 - x1)
                'Ghi chu
                Dim x0 As Decimal = x1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_CX(x0, y0 + Yo, x2 - x1)
                ' The label sits left of the copy, 50 beyond its hook plus a 62.5 offset, and a
                ' short leader joins them.
                Add_SoThepc(x0 - SYS_Bar_Ao2c - 50 - 62.5, y0 + Yo, SubStirrup_Info.A_Label)
                Add_Linec_with_Color(x0 - SYS_Bar_Ao2c, y0 + Yo, x0 - SYS_Bar_Ao2c - 50, y0 + Yo, "LA.TEXT", 1)
            End If
        Next
        For i = 1 To Stirrup_Info.H_Sub_Ny
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 1 Then
                Dim Stirrup_Node_ID_A1 As Integer = SubStirrup_Info.C_Bar_ID_1
                Dim Stirrup_Node_ID_A2 As Integer = SubStirrup_Info.D_Bar_ID_2
                ' The rectangle's corner comes from bar N + 2 - A2, its width from bar nCx + A2 -
                ' 1, and its height from bar N + 2 - A1. Example: nCx 4, nCy 3, A1 2 and A2 3 give
                ' bars 9, 6 and 10.
                Dim Stirrup_Node_ID_A1_ As Integer = 2 * Bar_Info.E_nCx + 2 * Bar_Info.F_nCy - 3 - Stirrup_Node_ID_A2 + 1
                Dim Stirrup_Node_ID_A2_ As Integer = Bar_Info.E_nCx + Stirrup_Node_ID_A2 - 1
                Dim Stirrup_Node_ID_B1_ As Integer = 2 * Bar_Info.E_nCx + 2 * Bar_Info.F_nCy - 3 - Stirrup_Node_ID_A1 + 1
                Dim x1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_A1_).A_X
                Dim x2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_A2_).A_X
                Dim y1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_A1_).B_Y
                Dim y2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_B1_).B_Y
                Draw_Stirrup_Rectangule(x1 + Xo, y1 + Yo, x2 - x1, y2 - y1)
                'Ghi chu
                Dim x0 As Decimal = x1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_Rectangule(x0, y1 + Yo, x2 - x1, y2 - y1)
                ' The type 1 label sits at half the rectangle's height, with a tick where the
                ' leader meets the tie.
                Add_SoThepc(x0 - SYS_Bar_Ao2c - 50 - 62.5, y1 + Yo + (y2 - y1) / 2, SubStirrup_Info.A_Label)
                Add_Linec_with_Color(x0 - SYS_Bar_Ao2c, y1 + Yo + (y2 - y1) / 2, x0 - SYS_Bar_Ao2c - 50, y1 + Yo + (y2 - y1) / 2, "LA.TEXT", 1)
                Add_Stickc_with_Layer(x0 - SYS_Bar_Ao2c, y1 + Yo + (y2 - y1) / 2, "LA.TEXT")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Counterpart of Draw_Column_Type1_Section_Stirrup_X for Data_Column_Stirrup_X_List: type 2
    ''' becomes a vertical tie and type 1 a rectangle. Each is drawn in the section and as a copy to
    ''' the right whose label sits above it.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Stirrup_Y(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Story_Group_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim Section_Info As COLUMN_SECTION_INFO = Story_Group_Info.B_Section
        Dim Bar_Info As COLUMN_BAR_INFO = Story_Group_Info.C_Bar
        Dim Stirrup_Info As COLUMN_STIRRUP_INFOc = Story_Group_Info.D_Stirrup
        For i = 1 To Stirrup_Info.G_Sub_Nx
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 2 Then
                Dim Stirrup_Node_ID_T1 As Integer = SubStirrup_Info.C_Bar_ID_1
                Dim Stirrup_Node_ID_T1_ As Integer = Stirrup_Node_ID_T1
                ' The partner bar is 2*nCx + nCy - 1 - T1. Example: nCx 4, nCy 3 and T1 2 give bar
                ' 8. The tie runs at bar 2's x, from bar 8's height to bar 2's height.
                Dim Stirrup_Node_ID_T2 As Integer = 2 * Bar_Info.E_nCx + Bar_Info.F_nCy - 2 - Stirrup_Node_ID_T1 + 1
                Dim x1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_T1_).A_X
                Dim y1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_T2).B_Y
                Dim y0 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_T1_).B_Y
                Draw_Stirrup_CY(x1 + Xo, y1 + Yo, y0 - y1)
                'Ghi Chu
                Dim x0 As Decimal = x1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_CY(x0, y1 + Yo, y0 - y1)
                ' The label sits above the copy, past its hook, the 50 leader and a 62.5 offset.
                Add_SoThepc(x0, y0 + Yo + SYS_Bar_Ao2c + 50 + 62.5, SubStirrup_Info.A_Label)
                Add_Linec_with_Color(x0, y0 + Yo + SYS_Bar_Ao2c, x0, y0 + Yo + SYS_Bar_Ao2c + 50, "LA.TEXT", 1)
            End If
        Next
        For i = 1 To Stirrup_Info.G_Sub_Nx
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 1 Then
                Dim Stirrup_Node_ID_A1 As Integer = SubStirrup_Info.C_Bar_ID_1
                Dim Stirrup_Node_ID_A2 As Integer = SubStirrup_Info.D_Bar_ID_2
                Dim Stirrup_Node_ID_A1_ As Integer = Stirrup_Node_ID_A1
                Dim Stirrup_Node_ID_A2_ As Integer = Stirrup_Node_ID_A2
                ' The rectangle spans bars A1 to A2 in x, and in y it runs from bar 2*nCx + nCy -
                ' 1 - A1 up to bar A1. Example: nCx 4, nCy 3 and A1 2 give bar 8 for the base.
                Dim Stirrup_Node_ID_B1_ As Integer = 2 * Bar_Info.E_nCx + Bar_Info.F_nCy - 2 - Stirrup_Node_ID_A1 + 1
                Dim Stirrup_Node_ID_B2_ As Integer = Stirrup_Node_ID_A2_
                Dim x1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_A1_).A_X
                Dim x2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_A2_).A_X
                Dim y1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_B1_).B_Y
                Dim y2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_A1_).B_Y
                Draw_Stirrup_Rectangule(x1 + Xo, y1 + Yo, x2 - x1, y2 - y1)
                'Ghi Chu
                Dim x0 As Decimal = x1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_Rectangule(x0, y1 + Yo, x2 - x1, y2 - y1)
                Add_SoThepc(x0 + (x2 - x1) / 2, y2 + Yo + SYS_Bar_Ao2c + 50 + 62.5, SubStirrup_Info.A_Label)
                Add_Linec_with_Color(x0 + (x2 - x1) / 2, y2 + Yo + SYS_Bar_Ao2c, x0 + (x2 - x1) / 2, y2 + Yo + SYS_Bar_Ao2c + 50, "LA.TEXT", 1)
                Add_Stickc_with_Layer(x0 + (x2 - x1) / 2, y2 + Yo + SYS_Bar_Ao2c, "LA.TEXT")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the stirrup leader notes on the left of one section, whose bottom-left corner is (Xo,
    ''' Yo). The first stack starts half a bar spacing above the bottom bar row with label 3, the
    ''' main stirrup diameter and a fixed spacing of 200, then adds the first Y type 2 tie and the Y
    ''' type 1 ties going upward. A second stack, for the X ties, starts just under the top bar row
    ''' and goes downward.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ghi_Chu_Cot_Dai(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim x0 As Double = Xo + SYS_Bar_Ao1c
        Dim nCx As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim nCy As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        ' Sub_Delta_x and Sub_Delta_y are the bar spacings: the section size less both covers on
        ' each side, divided by the gaps between nCx or nCy bars. Example: width 500, covers of 25
        ' and 15, and 4 bars along X give (500 - 80) / 3 = 140.
        Dim Sub_Delta_x As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 2 * SYS_Bar_Ao1c - 2 * SYS_Bar_Ao2c) / (nCx - 1)
        Dim Sub_Delta_y As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 2 * SYS_Bar_Ao1c - 2 * SYS_Bar_Ao2c) / (nCy - 1)
        ' Label rows must be more than 125 apart, so the step is the smallest whole number of bar
        ' spacings that exceeds 125. Example: a spacing of 100 gives Int(1.25) + 1 = 2, a step of
        ' 200; a spacing of 150 gives 1, a step of 150.
        Dim SoThepNhom As Double = Int(125 / Sub_Delta_y) + 1
        Dim delta_y As Double = SoThepNhom * Sub_Delta_y

        Dim y0 As Double = 0
        y0 = Yo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + Sub_Delta_y / 2
        Dim x01 As Double = x0 - 400
        Dim x01_ As Double = x01 - 62.5
        Dim x1 As Double = Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + 2.5 * Sub_Delta_x
        Add_SoThepc(x01_, y0, "3")
        Add_Linec(x01, y0, x0, y0, "LA.KHAC")
        Add_Stickc(x0, y0)
        Dim Fi As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
        ' %%c is the AutoCAD code for the diameter sign. The text reads diameter, SYS_Symbol_A,
        ' then spacing.
        Dim Content As String = "%%c" & Fi & SYS_Symbol_A & "200"
        Add_Text_L_SMTextc_with_Layer(x01 + 15, y0 + 20, Content, "LA.TEXT")

        Dim SoThep1 As Integer
        Dim Listy2 As ArrayList
        ' Only the first type 2 entry is annotated (Exit For), because
        ' Draw_Column_Type1_Section_Stirrup_Named gives every Y type 2 tie the same label.
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 2 Then
                y0 = y0 + delta_y
                ' y2 counts bar C_Bar_ID_1 down from the top bar row, then moves a further Dc
                ' lower, to where the tie passes that bar.
                Dim y2 As Double = Yo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (nCy - 1) * Sub_Delta_y - (SubStirrup_Info.C_Bar_ID_1 - 1) * Sub_Delta_y - SYS_Bar_Ao2c
                Add_SoThepc(x01_, y0, SubStirrup_Info.A_Label)
                Add_Linec(x01, y0, x1 + Sub_Delta_x, y0, "LA.KHAC")
                Add_Linec(x1 + Sub_Delta_x, y0, x1 + Sub_Delta_x, y2, "LA.KHAC")
                Add_Stickc(x1 + Sub_Delta_x, y2)

                Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                Content = "%%c" & Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(x01 + 15, y0 + 20, Content, "LA.TEXT")
                Exit For
            End If
        Next
        'Multi Line
        Listy2 = New ArrayList
        ' Every Y type 1 tie gets a tick at x1, Dc below its D_Bar_ID_2 bar counted from the top.
        ' The ticks share one label row, and the label printed is that of the last such entry.
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 1 Then
                Dim y2 As Double = Yo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (nCy - 1) * Sub_Delta_y - (SubStirrup_Info.D_Bar_ID_2 - 1) * Sub_Delta_y - SYS_Bar_Ao2c
                Listy2.Add(y2)
                Add_Stickc(x1, y2)
                SoThep1 = SubStirrup_Info.A_Label
            End If
        Next
        If Listy2.Count > 0 Then
            y0 = y0 + delta_y
            Add_SoThepc(x01_, y0, SoThep1)
            Add_Linec(x01, y0, x1, y0, "LA.KHAC")

            ' The vertical leader must reach every tick from the label row. When the entries come
            ' in rising bar order, Listy2 runs from highest to lowest. A label above all ticks
            ' then draws down to the last tick, one below all ticks draws up to the first, and one
            ' between them draws from first to last.
            If Listy2.Count = 1 Then
                Add_Linec(x1, y0, x1, Listy2(0), "LA.KHAC")
            Else
                If y0 > Listy2(0) Then
                    Add_Linec(x1, y0, x1, Listy2(Listy2.Count - 1), "LA.KHAC")
                ElseIf y0 < Listy2(Listy2.Count - 1) Then
                    Add_Linec(x1, y0, x1, Listy2(0), "LA.KHAC")
                Else
                    Add_Linec(x1, Listy2(0), x1, Listy2(Listy2.Count - 1), "LA.KHAC")
                End If
            End If

            Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            Content = "%%c" & Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(x01 + 15, y0 + 20, Content, "LA.TEXT")
        End If


        ' The X notes start half a spacing below the top bar row and step downward.
        y0 = Yo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (nCy - 1) * Sub_Delta_y - Sub_Delta_y / 2
        Dim SoThep2 As Integer
        Dim Listx3 As ArrayList
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 2 Then
                ' x2 is the x of bar C_Bar_ID_1 shifted Dc to the right. Only the first X type 2
                ' tie is annotated, and y0 then moves down one step for the type 1 row.
                Dim x2 As Double = Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (SubStirrup_Info.C_Bar_ID_1 - 1) * Sub_Delta_x + SYS_Bar_Ao2c
                Add_SoThepc(x01_, y0, SubStirrup_Info.A_Label)
                Add_Linec(x01, y0, x2, y0, "LA.KHAC")
                Add_Stickc(x2, y0)
                Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                Content = "%%c" & Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(x01 + 15, y0 + 20, Content, "LA.TEXT")

                y0 = y0 - delta_y
                Exit For
            End If
        Next
        'Multi Line
        Listx3 = New ArrayList
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 1 Then
                ' X type 1 ties put their ticks Dc left of bar C_Bar_ID_1, all on one shared row.
                ' The leader runs to the tick of the last entry.
                Dim x2 As Double = Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (SubStirrup_Info.C_Bar_ID_1 - 1) * Sub_Delta_x - SYS_Bar_Ao2c
                Listx3.Add(x2)
                Add_Stickc(x2, y0)
                SoThep2 = SubStirrup_Info.A_Label
            End If
        Next
        If Listx3.Count > 0 Then
            Add_SoThepc(x01_, y0, SoThep2)
            Add_Linec(x01, y0, Listx3(Listx3.Count - 1), y0, "LA.KHAC")

            Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            Content = "%%c" & Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(x01 + 15, y0 + 20, Content, "LA.TEXT")
        End If
    End Sub
    ''' <summary>
    ''' Writes the main bar notes above one section whose bottom-left corner is (Xo, Yo): label 1
    ''' with its count and diameter, and, when the section has two bar groups, label 2 on a row 75
    ''' higher. Slanted leaders drop from each label row to the top bar row.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim x0 As Double = Xo + SYS_Bar_Ao1c
        Dim nCx As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim nCy As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        Dim Sub_Delta_x As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 2 * SYS_Bar_Ao1c - 2 * SYS_Bar_Ao2c) / (nCx - 1)
        Dim Sub_Delta_y As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 2 * SYS_Bar_Ao1c - 2 * SYS_Bar_Ao2c) / (nCy - 1)
        Dim x_ero0 As Decimal = 100
        Dim x_ero1 As Decimal = 75
        Dim x_ero2 As Decimal = 250
        ' Label row 1 is 100 above the section's top edge.
        Dim y0 As Double = Yo + Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy + x_ero0
        Dim x01 As Double = x0 - 400
        Dim x01_ As Double = x01 - 62.5
        ' x1 places label 2 225 to the right of the fourth bar position, clear of group 1's
        ' slanted leaders.
        Dim x1 As Double = Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + 3 * Sub_Delta_x - (x_ero0 + x_ero1) / 2 + x_ero2 + 62.5
        Dim Story_info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim Bar_Info As COLUMN_BAR_INFO = Story_info.C_Bar
        Dim contentStr As String = ""

        Dim Fi_Main As Integer = Bar_Info.B_Fi_Main
        Dim Fi_Sub As Integer = Bar_Info.C_Fi_Sub
        ' Delta_x equals the vertical drop from the label row to the bar row (100 plus both
        ' covers). Each slanted leader starts half of it to the left of its bar, so it drops twice
        ' as far as it moves sideways.
        Dim Delta_x As Double = x_ero0 + SYS_Bar_Ao1c + SYS_Bar_Ao2c

        Add_SoThepc(x01_, y0, "1")
        ' With more than two bars along X, group 1 points at the first and third bars; otherwise
        ' it points only at the first.
        If Bar_Info.E_nCx > 2 Then
            Add_Linec(x01, y0, Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c - 0.5 * Delta_x + 2 * Sub_Delta_x, y0, "LA.KHAC")
            Add_Linec(Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c - 0.5 * Delta_x, y0, Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c, y0 - x_ero0 - SYS_Bar_Ao1c - SYS_Bar_Ao2c, "LA.KHAC")
            Add_Linec(Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c - 0.5 * Delta_x + 2 * Sub_Delta_x, y0, Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + 2 * Sub_Delta_x, y0 - x_ero0 - SYS_Bar_Ao1c - SYS_Bar_Ao2c, "LA.KHAC")
        Else
            Add_Linec(x01, y0, Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c - 0.5 * Delta_x, y0, "LA.KHAC")
            Add_Linec(Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c - 0.5 * Delta_x, y0, Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c, y0 - x_ero0 - SYS_Bar_Ao1c - SYS_Bar_Ao2c, "LA.KHAC")
        End If
        If CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) Then
            ' Row 2 is 75 higher, so Delta_x grows by 75 to keep the same slope. Group 2 points at
            ' the second bar and, when there are more than three bars, also at the fourth.
            Delta_x = x_ero0 + SYS_Bar_Ao1c + SYS_Bar_Ao2c + x_ero1
            Add_SoThepc(x1, y0 + x_ero1, "2")
            Add_Linec(x1 - 62.5, y0 + x_ero1, Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + Sub_Delta_x - 0.5 * Delta_x, y0 + x_ero1, "LA.KHAC")
            Add_Linec(Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + Sub_Delta_x - 0.5 * Delta_x, y0 + x_ero1, Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + Sub_Delta_x, y0 - x_ero0 - SYS_Bar_Ao1c - SYS_Bar_Ao2c, "LA.KHAC")
            If Bar_Info.E_nCx > 3 Then
                Add_Linec(Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + 3 * Sub_Delta_x - 0.5 * Delta_x, y0 + x_ero1, Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + 3 * Sub_Delta_x, y0 - x_ero0 - SYS_Bar_Ao1c - SYS_Bar_Ao2c, "LA.KHAC")
            End If
        End If
        ' nCx + nCy - 2 is half the perimeter bars, the size of one group; a single-group section
        ' shows the full count. Example: 4 and 3 bars give 5 per group, or 10 in total.
        Dim NoThep As Integer = Bar_Info.E_nCx + Bar_Info.F_nCy - 2
        If Not CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) Then
            NoThep = NoThep * 2
        End If
        contentStr = NoThep & "%%c" & Fi_Main
        Add_Text_L_SMTextc_with_Layer(x01 + 15, y0 + 20, contentStr, "LA.TEXT")
        If CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) Then
            ' Group 2 shows the sub diameter when D_Fi_Use_Sub is set; otherwise it repeats group
            ' 1's text.
            If Bar_Info.D_Fi_Use_Sub Then
                contentStr = NoThep & "%%c" & Fi_Sub
            End If
            Add_Text_L_SMTextc_with_Layer(x1 - 62.5 - x_ero2 + 20, y0 + 20 + x_ero1, contentStr, "LA.TEXT")
        End If
    End Sub
    ''' <summary>
    ''' Draws a 1500 x 400 note box whose bottom-right corner is (Xo, Yo). The top row, captioned
    ''' THÉP DỌC, shows the bar counts and diameters. The bottom row, captioned THÉP ĐAI CHÍNH,
    ''' shows the main stirrup diameter. Each row has a 750-wide caption cell and a value cell
    ''' centred 375 from the right edge.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ghi_Chu_Goc_Frame(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Decimal, ByVal Yo As Decimal)
        Add_Linec_with_Color(Xo - 1500, Yo + 400, Xo, Yo + 400, "LA.KHAC", 251)
        Add_Linec(Xo - 1500, Yo + 200, Xo, Yo + 200, "LA.KHAC")
        Add_Linec_with_Color(Xo - 1500, Yo, Xo - 1500, Yo + 400, "LA.KHAC", 251)
        Add_Linec(Xo - 750, Yo, Xo - 750, Yo + 400, "LA.KHAC")
        Add_Text_L_SMTextc_with_Layer(Xo - 1500 + 100, Yo + 200 + 50, "THÉP DỌC", "LA.TC")
        Add_Text_L_SMTextc_with_Layer(Xo - 1500 + 100, Yo + 50, "THÉP ĐAI CHÍNH", "LA.TC")
        Dim contentStr As String
        Dim Story_info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim T_value As Integer = Story_info.C_Bar.G_Tong_So_Luong_Thep
        ' With a sub diameter, the total G_Tong_So_Luong_Thep is split into two halves, one per
        ' diameter; 12 bars of diameters 20 and 16 read 6%%c20 + 6%%c16.
        If Story_info.C_Bar.D_Fi_Use_Sub Then
            contentStr = T_value / 2 & "%%c" & Story_info.C_Bar.B_Fi_Main & " + " & T_value / 2 & "%%c" & Story_info.C_Bar.C_Fi_Sub
        Else
            contentStr = T_value & "%%c" & Story_info.C_Bar.B_Fi_Main
        End If
        Add_Text_M_SMText_with_Layer(Xo - 375, Yo + 200 + 50, contentStr, "LA.TEXT")
        contentStr = "%%c" & Story_info.D_Stirrup.A_Fi_Main
        Add_Text_M_SMText_with_Layer(Xo - 375, Yo + 50, contentStr, "LA.TEXT")
    End Sub
    ''' <summary>
    ''' Entry point for the elevation schedule. It draws one frame with a band per column, the
    ''' elevation of every column with its bars, and a section beside each existing story group,
    ''' then the statistics table. Unlike Draw_Column_Type1_Ex, it writes the registry data before
    ''' prompting, so that step runs even if the prompt is left.
    ''' </summary>
    Public Sub Draw_Column_Type2_Ex()
        Ghi_Thong_Tin_Cot_Regedit()
        Dim pt As Point3d
        pt = Get_Pointc("Chọn điểm chèn mặt cắt cột: ")
        If SYS_GET_OUTc Then Exit Sub
        Dim Xo As Double = pt.X
        Dim Yo As Double = pt.Y
        Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()
        ' Overrides the cell width set by Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat, so it must come
        ' after that call.
        SYS_Frame_Cx = 2400 + SYS_Cx_Max
        Draw_Column_Type2_Frame(Xo, Yo)
        Draw_Column_Type2_Mat_Dung(Xo, Yo)
        Draw_Column_Type2_Section(Xo, Yo)
        Column_Thong_Ke_Collected()
        ' The table goes under the insertion point, lower by 90 for each entry, and 1000 higher
        ' than in Draw_Column_Type1_Ex.
        Draw_Column_Thong_Ke(Xo, Yo - Thong_ke_thep_cot.TK_Numc * 90 + 350)
    End Sub
    ''' <summary>
    ''' Writes registry values under the program's key in HKEY_CURRENT_USER for every column and
    ''' existing story group: a height^Cx^Cy string named after the group ID, the total height, and
    ''' the group ID itself. Later columns overwrite earlier ones for the same group, so Htong and
    ''' icot end up holding the data of the last existing cell.
    ''' </summary>
    Public Sub Ghi_Thong_Tin_Cot_Regedit()
        Dim Max_x As Integer = 0
        Dim Max_y As Integer = 0
        For Col_ID = 1 To Data_Column_Num
            Dim Col_story_s_id As Integer = Data_Column_List(Col_ID).B_Story_Start
            Dim Col_story_e_id As Integer = Data_Column_List(Col_ID).C_Story_End
            For Story_ID = 1 To Data_Story_Group_Num
                If Not Data_Column_Properties_List(Col_ID, Story_ID).A_Exist Then Continue For
                Dim Section_Info As COLUMN_SECTION_INFO = Data_Column_Properties_List(Col_ID, Story_ID).B_Section
                If Max_x < Section_Info.A_Cx Then Max_x = Section_Info.A_Cx
                If Max_y < Section_Info.B_Cy Then Max_y = Section_Info.B_Cy
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com\cot", "H^Cx^Cy" & Story_ID, _
                (Return_Chieu_Cao_Tang_by_ID(Story_ID) & "^" & Section_Info.A_Cx & "^" & Section_Info.B_Cy))
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com\cot", "Htong", Return_Tong_Chieu_Cao_Tang_by_ID(Story_ID))
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com\cot", "icot", Story_ID)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Registry variant that stores Cx and Cy as separate values per group. It then stores, per
    ''' column, the total height and the group height for each ID from the column's B_Story_Start to
    ''' its C_Story_End. As in Ghi_Thong_Tin_Cot_Regedit, later columns overwrite earlier ones.
    ''' </summary>
    Public Sub Ghi_Thong_Tin_Cot_Regedit1()
        Dim Max_x As Integer = 0
        Dim Max_y As Integer = 0
        For Col_ID = 1 To Data_Column_Num
            For Story_ID = 1 To Data_Story_Group_Num
                If Not Data_Column_Properties_List(Col_ID, Story_ID).A_Exist Then Continue For
                Dim Section_Info As COLUMN_SECTION_INFO = Data_Column_Properties_List(Col_ID, Story_ID).B_Section
                If Max_x < Section_Info.A_Cx Then Max_x = Section_Info.A_Cx
                If Max_y < Section_Info.B_Cy Then Max_y = Section_Info.B_Cy
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com\cot", "Cy" & Story_ID, Section_Info.B_Cy)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com\cot", "Cx" & Story_ID, Section_Info.A_Cx)
            Next
        Next
        For Col_ID = 1 To Data_Column_Num
            Dim Col_story_s_id As Integer = Data_Column_List(Col_ID).B_Story_Start
            Dim Col_story_e_id As Integer = Data_Column_List(Col_ID).C_Story_End
            For Story_ID = Col_story_s_id To Col_story_e_id
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com\cot", "Htong", Return_Tong_Chieu_Cao_Tang_by_ID(Story_ID))
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com\cot", "hcot" & Story_ID, Return_Chieu_Cao_Tang_by_ID(Story_ID))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws the elevation frame: one band of SYS_Frame_Cx per column, 1000 more on the right for
    ''' dimensions, names and levels, a 500-high header strip at the bottom, and a horizontal line
    ''' at the top of every story group. Heights are drawn at a scale of 25 / SYS_Ti_Le_Mat_Dung;
    ''' for example, a 3600 story with SYS_Ti_Le_Mat_Dung 50 is drawn 1800 tall.
    ''' </summary>
    Public Sub Draw_Column_Type2_Frame(ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim X1 As Decimal = Xo
        Dim X2 As Decimal = Xo + Data_Column_Num * SYS_Frame_Cx + 1000
        Dim XH As Decimal = X2 - 1000
        Dim Y1 As Decimal = Yo
        ' The total height of the last group gives the top of the frame. The code treats
        ' Return_Tong_Chieu_Cao_Tang_by_ID as the height reached at a group's top, and subtracts
        ' Return_Chieu_Cao_Tang_by_ID from it to find the bottom.
        Dim Y2 As Decimal = Yo + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(Data_Story_Group_Num) * 25) / SYS_Ti_Le_Mat_Dung
        ' The loop runs from 0 so that there is a line at each column boundary, including both
        ' outer ones.
        For i = 0 To Data_Column_Num
            Add_Linec(X1 + i * SYS_Frame_Cx, Y1, X1 + i * SYS_Frame_Cx, Y2, "LA.DUT")
        Next
        Add_Linec(X2, Y1, X2, Y2, "LA.DUT")
        Add_Linec(X1, Y1, X2, Y1, "LA.DUT")
        Add_Linec(X1, Y1 + 500, X2, Y1 + 500, "LA.DUT")
        For i = 1 To Data_Story_Group_Num
            Dim Y3 As Decimal = Y1 + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25) / SYS_Ti_Le_Mat_Dung
            Add_Linec(X1, Y3, X2, Y3, "LA.DUT")
        Next
        For i = 1 To Data_Story_Group_Num
            Dim Y3 As Decimal = Y1 + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25) / SYS_Ti_Le_Mat_Dung
            Dim Y3_ As Decimal = Y3 - (Return_Chieu_Cao_Tang_by_ID(i) * 25) / SYS_Ti_Le_Mat_Dung
            ' Each group's height is dimensioned on the right, just past the last column band.
            Add_DimYc_Sub(XH + 100, Y3_, Y3, 150D)
        Next
        For i = 1 To Data_Story_Group_Num
            Dim Y3 As Decimal = Y1 + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25) / SYS_Ti_Le_Mat_Dung
            Dim Y4 As Decimal = Y3 - (Return_Chieu_Cao_Tang_by_ID(i) * 25) / SYS_Ti_Le_Mat_Dung
            Add_Text_M_BIGText_R90(X2 - 550, Y4 / 2 + Y3 / 2, Return_Story_Group_Name_by_ID(i))
        Next
        For i = 1 To Data_Story_Group_Num
            Dim Y3 As Decimal = Y1 + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25) / SYS_Ti_Le_Mat_Dung
            Dim Y4 As Decimal = Y3 - (Return_Chieu_Cao_Tang_by_ID(i) * 25) / SYS_Ti_Le_Mat_Dung
            Dim Arr1 As ArrayList = Return_Story_Group_Level(i, True)
            Dim Arr2 As ArrayList = Return_Story_Group_Level(i, False)
            Add_CosCDc(X2 - 450, Y4, Arr2)
            Add_CosCDc_IN(X2 - 450, Y3, Arr1)
        Next
        ' Column titles sit in the header strip, 750 into each band.
        For i = 1 To Data_Column_Num
            Dim X3 As Decimal = X1 + (i - 1) * SYS_Frame_Cx + 750
            Dim Y3 As Decimal = Y1 + 150
            Add_Text_L_BIGText_with_WF(X3, Y3, ("CỘT " & Data_Column_List(i).A_Label.Trim & " (SL: " & Data_Column_List(i).D_Quantity & ")"), 1)
        Next
    End Sub
    ''' <summary>
    ''' Draws each column's elevation in its band: an axis 1000 into the band, a 250-wide outline
    ''' per story group with break marks at its top, and the longitudinal bars with lap dimensions
    ''' and starter-bar notes.
    ''' </summary>
    Public Sub Draw_Column_Type2_Mat_Dung(ByVal Xo, ByVal Yo)
        For Col_Id = 1 To Data_Column_Num
            Dim Col_story_s_id As Integer = Data_Column_List(Col_Id).B_Story_Start
            Dim Col_story_e_id As Integer = Data_Column_List(Col_Id).C_Story_End

            Dim Xb As Decimal = Xo + (Col_Id - 1) * SYS_Frame_Cx
            ' The axis runs from 100 below the bottom of the column's first group to 100 above the
            ' top of its last group.
            Dim Yb As Decimal = Yo + 500 + ((Return_Tong_Chieu_Cao_Tang_by_ID(Col_story_s_id) - Return_Chieu_Cao_Tang_by_ID(Col_story_s_id)) * 25) / SYS_Ti_Le_Mat_Dung - 100
            Dim Yt As Decimal = Yo + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(Col_story_e_id) * 25) / SYS_Ti_Le_Mat_Dung + 100

            Add_Linec(Xb + 1000, Yb, Xb + 1000, Yt, "LA.TRUC")
            For i = Col_story_s_id To Col_story_e_id
                Dim yb1 As Decimal = Yo + 500 + ((Return_Tong_Chieu_Cao_Tang_by_ID(i) - Return_Chieu_Cao_Tang_by_ID(i)) * 25) / SYS_Ti_Le_Mat_Dung
                Dim yt1 As Decimal = Yo + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25) / SYS_Ti_Le_Mat_Dung
                ' The sides stop 250 below the group top. That gap gets short 100 stubs and break
                ' lines on both sides, the first group gets a break line across its base, and only
                ' the last group is closed at the top.
                Dim yt0 As Decimal = yt1 - 250
                Dim xb1 As Decimal = Xb + 1000 - 125
                Dim xt1 As Decimal = Xb + 1000 + 125
                Add_Linec(xb1, yb1, xb1, yt0, "LA.BT")
                Add_Linec(xt1, yb1, xt1, yt0, "LA.BT")

                Add_Linec(xb1, yt0, xb1 - 100, yt0, "LA.BT")
                Add_Linec(xb1, yt1, xb1 - 100, yt1, "LA.BT")
                Add_Linec(xt1, yt0, xt1 + 100, yt0, "LA.BT")
                Add_Linec(xt1, yt1, xt1 + 100, yt1, "LA.BT")

                Add_BreakLineYc(xb1 - 100, yt0, yt1)
                Add_BreakLineYc(xt1 + 100, yt0, yt1)
                If i = Col_story_s_id Then
                    Add_BreakLineXc(xb1, xt1, yb1)
                End If
                If i = Col_story_e_id Then
                    Add_Linec(xb1, yt1, xt1, yt1, "LA.BT")
                End If
            Next
            For i = Col_story_s_id To Col_story_e_id
                Dim yb1 As Decimal = Yo + 500 + ((Return_Tong_Chieu_Cao_Tang_by_ID(i) - Return_Chieu_Cao_Tang_by_ID(i)) * 25) / SYS_Ti_Le_Mat_Dung
                Dim yt1 As Decimal = Yo + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25) / SYS_Ti_Le_Mat_Dung
                ' Bar lines sit 600 and 450 left of the axis. The first is for group 1 of a
                ' two-group section; the second is for group 2 or for the only group.
                Dim xb2 As Decimal = Xb + 1000 - 600
                Dim xt2 As Decimal = Xb + 1000 - 450

                ' With two groups, each gets half of G_Tong_So_Luong_Thep. Below the column's last
                ' group, the bars lap into the next group using that group's main diameter; in the
                ' last group they end at the top with a turn.
                If CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_Id, i) Then
                    Dim N_Thep As Integer = Data_Column_Properties_List(Col_Id, i).C_Bar.G_Tong_So_Luong_Thep / 2
                    Dim Fi1 As Integer = Data_Column_Properties_List(Col_Id, i).C_Bar.B_Fi_Main
                    If i < Col_story_e_id Then
                        Dim Fi2 As Integer = Data_Column_Properties_List(Col_Id, i + 1).C_Bar.B_Fi_Main
                        Draw_Thep_Mat_Dung_Tang_Dien_Hinh(xb2, yb1, yt1, N_Thep, Fi1, Fi2, 1)

                        ' Fi1 and Fi2 switch to the sub diameters only after group 1 is drawn, so
                        ' the group 2 line and the two dimensions below use them.
                        If Data_Column_Properties_List(Col_Id, i).C_Bar.D_Fi_Use_Sub Then
                            Fi1 = Data_Column_Properties_List(Col_Id, i).C_Bar.C_Fi_Sub
                        End If

                        If Data_Column_Properties_List(Col_Id, i + 1).C_Bar.D_Fi_Use_Sub Then
                            Fi2 = Data_Column_Properties_List(Col_Id, i + 1).C_Bar.C_Fi_Sub
                        End If
                        Draw_Thep_Mat_Dung_Tang_Dien_Hinh(xt2, yb1, yt1, N_Thep, Fi1, Fi2, 2)
                    Else
                        Draw_Thep_Mat_Dung_Tang_Tren_Cung(xb2, yb1, yt1, N_Thep, Fi1, 1)
                        If Data_Column_Properties_List(Col_Id, i).C_Bar.D_Fi_Use_Sub Then
                            Fi1 = Data_Column_Properties_List(Col_Id, i).C_Bar.C_Fi_Sub
                        End If
                        Draw_Thep_Mat_Dung_Tang_Tren_Cung(xt2, yb1, yt1, N_Thep, Fi1, 2)
                    End If
                    ' The dimensions show the two lap zones, 0 to 30 diameters and 30 to 60
                    ' diameters above the group base, scaled like the heights.
                    Add_DimYc_Sub(xb2 - 75, yb1, yb1 + (30 * Fi1 * 25) / SYS_Ti_Le_Mat_Dung, -125)
                    Add_DimYc_Sub(xb2 - 75, yb1 + (30 * Fi1 * 25) / SYS_Ti_Le_Mat_Dung, yb1 + (60 * Fi1 * 25) / SYS_Ti_Le_Mat_Dung, -125)
                    ' At the column's first group, hidden lines from 200 below the base mark the
                    ' THÉP CHỜ bars up to their lap heights. A note sits on a leader 150 below the
                    ' base, with a tick at each bar line.
                    If i = Col_story_s_id Then
                        Add_Linec_with_LineType(xb2, yb1 - 200, xb2, yb1 + (30 * Fi1 * 25) / SYS_Ti_Le_Mat_Dung, "LA.TD", "HIDDEN")
                        Add_Linec_with_LineType(xt2, yb1 - 200, xt2, yb1 + (60 * Fi1 * 25) / SYS_Ti_Le_Mat_Dung, "LA.TD", "HIDDEN")
                        Add_Linec(xb2 - 425, yb1 - 150, xt2, yb1 - 150, "LA.KHAC")
                        'Tao ky hieu thep cho
                        Add_Stickc(xb2, yb1 - 150)
                        Add_Stickc(xt2, yb1 - 150)
                        Add_Text_L_SMTextc(xb2 - 425 + 20, yb1 - 150 + 20, "THÉP CHỜ")
                    End If
                Else
                    ' With one group, all bars go on the 450 line with a single lap dimension of
                    ' 30 diameters.
                    Dim N_Thep As Integer = Data_Column_Properties_List(Col_Id, i).C_Bar.G_Tong_So_Luong_Thep
                    Dim Fi1 As Integer = Data_Column_Properties_List(Col_Id, i).C_Bar.B_Fi_Main
                    If i < Col_story_e_id Then
                        Dim Fi2 As Integer = Data_Column_Properties_List(Col_Id, i + 1).C_Bar.B_Fi_Main
                        Draw_Thep_Mat_Dung_Tang_Dien_Hinh(xt2, yb1, yt1, N_Thep, Fi1, Fi2, 1)
                    Else
                        Draw_Thep_Mat_Dung_Tang_Tren_Cung(xt2, yb1, yt1, N_Thep, Fi1, 1)
                    End If
                    Add_DimYc_Sub(xt2 - 75, yb1, yb1 + (30 * Fi1 * 25) / SYS_Ti_Le_Mat_Dung, -125)
                    If i = Col_story_s_id Then
                        Add_Linec_with_LineType(xt2, yb1 - 200, xt2, yb1 + (30 * Fi1 * 25) / SYS_Ti_Le_Mat_Dung, "LA.TD", "HIDDEN")
                        Add_Linec(xt2 - 425, yb1 - 150, xt2, yb1 - 150, "LA.KHAC")
                        'Tao ky hieu thep cho
                        Add_Stickc(xt2, yb1 - 150)
                        'Tao day chu thep cho
                        Add_Text_L_SMTextc(xt2 - 425 + 20, yb1 - 150 + 20, "THÉP CHỜ")
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Places a section for every existing cell, 1900 into its column band, with its top edge 500
    ''' below the top line of its story group in the elevation.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section(ByVal Xo As Decimal, ByVal Yo As Decimal)
        For Col_ID = 1 To Data_Column_Num
            For Story_ID = 1 To Data_Story_Group_Num
                Dim Section_Info As COLUMN_SECTION_INFO = Data_Column_Properties_List(Col_ID, Story_ID).B_Section
                Dim X_temp As Double = Xo + SYS_Frame_Cx * (Col_ID - 1) + 1900 + Section_Info.A_Cx / 2
                Dim y_temp As Double = Yo + 500 + ((Return_Tong_Chieu_Cao_Tang_by_ID(Story_ID) * 25) / SYS_Ti_Le_Mat_Dung) - 500 - Section_Info.B_Cy / 2
                If Data_Column_Properties_List(Col_ID, Story_ID).A_Exist Then
                    Draw_Column_Type2_Section_Ex(Col_ID, Story_ID, X_temp, y_temp)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Draws the same section as Draw_Column_Type1_Section_Ex, but without the stirrup detail
    ''' copies and their labels. The stirrup notes come from
    ''' Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Ex(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Story_Group_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim Section_Info As COLUMN_SECTION_INFO = Story_Group_Info.B_Section
        Dim Bar_Info As COLUMN_BAR_INFO = Story_Group_Info.C_Bar
        Dim Da As Double = SYS_Bar_Ao1c
        Dim Dc As Double = SYS_Bar_Ao2c
        Add_Rectangule(Xo - Section_Info.A_Cx / 2, Yo - Section_Info.B_Cy / 2, Section_Info.A_Cx, Section_Info.B_Cy, "LA.BT")
        Draw_Column_Type1_Section_DIM(Col_ID, Story_ID, Xo, Yo)
        Draw_Column_Type1_Section_SNode(Col_ID, Story_ID, Xo, Yo)
        Draw_Stirrup_Rectangule(Xo - Section_Info.A_Cx / 2 + Da + Dc, Yo - Section_Info.B_Cy / 2 + Da + Dc, Section_Info.A_Cx - 2 * Da - 2 * Dc, Section_Info.B_Cy - 2 * Da - 2 * Dc)
        ' Labels are assigned before the notes, which read them.
        Draw_Column_Type1_Section_Stirrup_Named(Col_ID, Story_ID)
        Draw_Column_Type2_Section_Stirrup_X(Col_ID, Story_ID, Xo, Yo)
        Draw_Column_Type2_Section_Stirrup_Y(Col_ID, Story_ID, Xo, Yo)
        Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai(Col_ID, Story_ID, Xo - Section_Info.A_Cx / 2, Yo - Section_Info.B_Cy / 2)
        Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - Section_Info.A_Cx / 2, Yo - Section_Info.B_Cy / 2)
    End Sub
    ''' <summary>
    ''' Draws the Y-list ties in the section only. The type 1 arithmetic starts from D_Bar_ID_2 but
    ''' gives the same bars as Draw_Column_Type1_Section_Stirrup_X: N + 2 - D_Bar_ID_2 for the
    ''' corner, nCx + D_Bar_ID_2 - 1 for the width, and N + 2 - C_Bar_ID_1 for the height.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Stirrup_X(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Story_Group_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim Section_Info As COLUMN_SECTION_INFO = Story_Group_Info.B_Section
        Dim Bar_Info As COLUMN_BAR_INFO = Story_Group_Info.C_Bar
        Dim Stirrup_Info As COLUMN_STIRRUP_INFOc = Story_Group_Info.D_Stirrup
        For i = 1 To Stirrup_Info.H_Sub_Ny
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 2 Then
                Dim Stirrup_Node_ID_T1 As Integer = SubStirrup_Info.C_Bar_ID_1
                Dim Stirrup_Node_ID_T1_ As Integer = 2 * Bar_Info.E_nCx + 2 * Bar_Info.F_nCy - 3 - Stirrup_Node_ID_T1 + 1
                Dim Stirrup_Node_ID_T2 As Integer = Bar_Info.E_nCx + Stirrup_Node_ID_T1 - 1
                Dim x1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_T1_).A_X
                Dim x2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_T2).A_X
                Dim y0 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_T1_).B_Y
                Draw_Stirrup_CX(x1 + Xo, y0 + Yo, x2 - x1)
            End If
        Next
        For i = 1 To Stirrup_Info.H_Sub_Ny
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 1 Then
                Dim Stirrup_Node_ID_A1 As Integer = SubStirrup_Info.D_Bar_ID_2
                Dim Stirrup_Node_ID_A2 As Integer = Bar_Info.E_nCx + Stirrup_Node_ID_A1 - 1
                Dim Stirrup_Node_ID_B1 As Integer = SubStirrup_Info.C_Bar_ID_1
                Dim Stirrup_Node_ID_A1_ As Integer = 2 * Bar_Info.E_nCx + 2 * Bar_Info.F_nCy - 3 - Stirrup_Node_ID_A1 + 1
                Dim Stirrup_Node_ID_A2_ As Integer = Stirrup_Node_ID_A2
                Dim Stirrup_Node_ID_B1_ As Integer = 2 * Bar_Info.E_nCx + 2 * Bar_Info.F_nCy - 3 - Stirrup_Node_ID_B1 + 1
                Dim Stirrup_Node_ID_B2_ As Integer = Stirrup_Node_ID_B1
                Dim x1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_A1_).A_X
                Dim x2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_A2_).A_X
                Dim y1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_A1_).B_Y
                Dim y2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_B1_).B_Y
                Draw_Stirrup_Rectangule(x1 + Xo, y1 + Yo, x2 - x1, y2 - y1)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Draws the X-list ties in the section only, with the same bar arithmetic as
    ''' Draw_Column_Type1_Section_Stirrup_Y.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Stirrup_Y(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Story_Group_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim Section_Info As COLUMN_SECTION_INFO = Story_Group_Info.B_Section
        Dim Bar_Info As COLUMN_BAR_INFO = Story_Group_Info.C_Bar
        Dim Stirrup_Info As COLUMN_STIRRUP_INFOc = Story_Group_Info.D_Stirrup
        For i = 1 To Stirrup_Info.G_Sub_Nx
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 2 Then
                Dim Stirrup_Node_ID_T1 As Integer = SubStirrup_Info.C_Bar_ID_1
                Dim Stirrup_Node_ID_T1_ As Integer = Stirrup_Node_ID_T1
                Dim Stirrup_Node_ID_T2 As Integer = 2 * Bar_Info.E_nCx + Bar_Info.F_nCy - 2 - Stirrup_Node_ID_T1 + 1
                Dim x1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_T1_).A_X
                Dim y1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_T2).B_Y
                Dim y0 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_T1_).B_Y
                Draw_Stirrup_CY(x1 + Xo, y1 + Yo, y0 - y1)
            End If
        Next
        For i = 1 To Stirrup_Info.G_Sub_Nx
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)

            If SubStirrup_Info.B_Type = 1 Then
                Dim Stirrup_Node_ID_A1 As Integer = SubStirrup_Info.C_Bar_ID_1
                Dim Stirrup_Node_ID_A2 As Integer = SubStirrup_Info.D_Bar_ID_2
                Dim Stirrup_Node_ID_A1_ As Integer = Stirrup_Node_ID_A1
                Dim Stirrup_Node_ID_A2_ As Integer = Stirrup_Node_ID_A2
                Dim Stirrup_Node_ID_B1_ As Integer = 2 * Bar_Info.E_nCx + Bar_Info.F_nCy - 2 - Stirrup_Node_ID_A1 + 1
                Dim Stirrup_Node_ID_B2_ As Integer = Stirrup_Node_ID_A2_
                Dim x1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_A1_).A_X
                Dim x2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_A2_).A_X
                Dim y1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_B1_).B_Y
                Dim y2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Stirrup_Node_ID_A1_).B_Y
                Draw_Stirrup_Rectangule(x1 + Xo, y1 + Yo, x2 - x1, y2 - y1)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the same stirrup notes, at the same positions and by the same rules, as
    ''' Draw_Column_Type1_Section_Ghi_Chu_Cot_Dai.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim x0 As Double = Xo + SYS_Bar_Ao1c
        Dim nCx As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim nCy As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        Dim Sub_Delta_x As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 2 * SYS_Bar_Ao1c - 2 * SYS_Bar_Ao2c) / (nCx - 1)
        Dim Sub_Delta_y As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 2 * SYS_Bar_Ao1c - 2 * SYS_Bar_Ao2c) / (nCy - 1)
        ' Label rows step by the smallest whole number of bar spacings that exceeds 125.
        Dim SoThepNhom As Double = Int(125 / Sub_Delta_y) + 1
        Dim delta_y As Double = SoThepNhom * Sub_Delta_y

        Dim y0 As Double = 0
        y0 = Yo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + Sub_Delta_y / 2
        Dim x01 As Double = x0 - 400
        Dim x01_ As Double = x01 - 62.5
        Dim x1 As Double = Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + 2.5 * Sub_Delta_x
        Add_SoThepc(x01_, y0, "3")
        Add_Linec(x01, y0, x0, y0, "LA.KHAC")
        Add_Stickc(x0, y0)
        Dim Fi As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
        Dim Content As String = "%%c" & Fi & SYS_Symbol_A & "200"
        Add_Text_L_SMTextc_with_Layer(x01 + 15, y0 + 20, Content, "LA.TEXT")

        Dim SoThep1 As Integer
        Dim Listy2 As ArrayList
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 2 Then
                y0 = y0 + delta_y
                Dim y2 As Double = Yo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (nCy - 1) * Sub_Delta_y - (SubStirrup_Info.C_Bar_ID_1 - 1) * Sub_Delta_y - SYS_Bar_Ao2c
                Add_SoThepc(x01_, y0, SubStirrup_Info.A_Label)
                Add_Linec(x01, y0, x1 + Sub_Delta_x, y0, "LA.KHAC")
                Add_Linec(x1 + Sub_Delta_x, y0, x1 + Sub_Delta_x, y2, "LA.KHAC")
                Add_Stickc(x1 + Sub_Delta_x, y2)

                Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                Content = "%%c" & Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(x01 + 15, y0 + 20, Content, "LA.TEXT")
                Exit For
            End If
        Next
        'Multi Line
        Listy2 = New ArrayList
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 1 Then
                Dim y2 As Double = Yo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (nCy - 1) * Sub_Delta_y - (SubStirrup_Info.D_Bar_ID_2 - 1) * Sub_Delta_y - SYS_Bar_Ao2c
                Listy2.Add(y2)
                Add_Stickc(x1, y2)
                SoThep1 = SubStirrup_Info.A_Label
            End If
        Next
        ' The vertical leader is chosen by the same rule as in the type 1 notes, so it reaches
        ' every tick from the label row.
        If Listy2.Count > 0 Then
            y0 = y0 + delta_y
            Add_SoThepc(x01_, y0, SoThep1)
            Add_Linec(x01, y0, x1, y0, "LA.KHAC")

            If Listy2.Count = 1 Then
                Add_Linec(x1, y0, x1, Listy2(0), "LA.KHAC")
            Else
                If y0 > Listy2(0) Then
                    Add_Linec(x1, y0, x1, Listy2(Listy2.Count - 1), "LA.KHAC")
                ElseIf y0 < Listy2(Listy2.Count - 1) Then
                    Add_Linec(x1, y0, x1, Listy2(0), "LA.KHAC")
                Else
                    Add_Linec(x1, Listy2(0), x1, Listy2(Listy2.Count - 1), "LA.KHAC")
                End If
            End If

            Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            Content = "%%c" & Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(x01 + 15, y0 + 20, Content, "LA.TEXT")
        End If


        y0 = Yo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (nCy - 1) * Sub_Delta_y - Sub_Delta_y / 2
        Dim SoThep2 As Integer
        Dim Listx3 As ArrayList
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 2 Then
                Dim x2 As Double = Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (SubStirrup_Info.C_Bar_ID_1 - 1) * Sub_Delta_x + SYS_Bar_Ao2c
                Add_SoThepc(x01_, y0, SubStirrup_Info.A_Label)
                Add_Linec(x01, y0, x2, y0, "LA.KHAC")
                Add_Stickc(x2, y0)
                Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                Content = "%%c" & Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(x01 + 15, y0 + 20, Content, "LA.TEXT")

                y0 = y0 - delta_y
                Exit For
            End If
        Next
        'Multi Line
        Listx3 = New ArrayList
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim SubStirrup_Info As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If SubStirrup_Info.B_Type = 1 Then
                Dim x2 As Double = Xo + SYS_Bar_Ao1c + SYS_Bar_Ao2c + (SubStirrup_Info.C_Bar_ID_1 - 1) * Sub_Delta_x - SYS_Bar_Ao2c
                Listx3.Add(x2)
                Add_Stickc(x2, y0)
                SoThep2 = SubStirrup_Info.A_Label
            End If
        Next
        If Listx3.Count > 0 Then
            Add_SoThepc(x01_, y0, SoThep2)
            Add_Linec(x01, y0, Listx3(Listx3.Count - 1), y0, "LA.KHAC")

            Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            Content = "%%c" & Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(x01 + 15, y0 + 20, Content, "LA.TEXT")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the column steel statistics in Thong_ke_thep_cot. For each column it walks the
    ''' individual stories, maps each one to its story group, and opens a new block of entries
    ''' wherever a run of stories begins. A block holds a header entry (symbol 1) with the column
    ''' label and quantity, bar group 1, bar group 2 when needed, the main stirrup (name 3), and one
    ''' entry per sub-stirrup label. Stories that continue a run only add their label to the list
    ''' appended to the header name.
    ''' </summary>
    Public Sub Column_Thong_Ke_Collected()
        ' Clearing first means each call starts the list from scratch.
        Thong_ke_thep_cot.Thong_Ke_Clear()
        Dim Arr_Story As New ArrayList
        For Col_ID = 1 To Data_Column_Num
            Dim TK_story_ID As Integer = 1
            ' A While loop lets the walk for the last column end early with Exit While once the
            ' final header name is written.
            While TK_story_ID <= Data_Story_Num
                ' Properties are looked up by story group and heights by single story, so each
                ' story is first mapped to its group.
                Dim Gs_id As Integer = Return_Story_Group_ID_by_Story_ID(TK_story_ID)
                If Not Data_Column_Properties_List(Col_ID, Gs_id).A_Exist Then
                    'Tang nay khong lay thong so thep
                Else
                    Dim NewDau, NewCuoi As Boolean
                    NewDau = False
                    NewCuoi = False
                    ' A run starts when group Gs_id - 1 does not exist for this column, or when
                    ' the previous story lies in another group.
                    If Not Data_Column_Properties_List(Col_ID, Gs_id - 1).A_Exist Then NewDau = True
                    If Return_Story_Group_ID_by_Story_ID(TK_story_ID) <> Return_Story_Group_ID_by_Story_ID(TK_story_ID - 1) Then NewDau = True
                    'xac dinh Cuoi Cung
                    If TK_story_ID = Data_Story_Num Then
                        NewCuoi = True
                    Else
                        If Return_Story_Group_ID_by_Story_ID(TK_story_ID + 1) <> Gs_id AndAlso Not Data_Column_Properties_List(Col_ID, Gs_id + 1).A_Exist Then NewCuoi = True
                    End If
                    ' H1, H2 and H3 are the heights of the previous, current and next stories. sF1
                    ' is the main bar diameter of group Gs_id + 1.
                    Dim H1, H2, H3 As Decimal
                    Dim sF1 As Decimal
                    H1 = Data_Story_List(TK_story_ID - 1).B_Height
                    H2 = Data_Story_List(TK_story_ID).B_Height
                    If TK_story_ID < Data_Story_Num Then
                        H3 = Data_Story_List(TK_story_ID + 1).B_Height
                        sF1 = Data_Column_Properties_List(Col_ID, Gs_id + 1).C_Bar.B_Fi_Main
                    End If

                    ' A run also starts when the previous and next stories differ in height.
                    If H1 <> H3 Then NewDau = True

                    ' Opening a run first closes the previous block. The collected story labels
                    ' are appended in brackets to the name of the entry that
                    ' Return_TK_Last_CK_ID_from_TK_ID gives for the current count. The label list
                    ' then restarts with this story.
                    If NewDau Then
                        Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(Thong_ke_thep_cot.TK_Numc)).B_Name = _
                        Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(Thong_ke_thep_cot.TK_Numc)).B_Name & _
                        " (" & Return_Story_Group_Label_by_Array(Arr_Story) & ")"
                        Arr_Story.Clear()
                        Arr_Story.Add(Data_Story_List(TK_story_ID).A_Label.Trim)

                        'CAC DINH THEP CHINH
                        'Them loai thep nay vao thong ke
                        Thong_ke_thep_cot.TK_Numc += 1
                        With Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.TK_Numc)
                            .A_Symbol = 1
                            .B_Name = Data_Column_List(Col_ID).A_Label.Trim
                            .E_SL = Data_Column_List(Col_ID).D_Quantity
                        End With
                        'Luu lai duong kinh thep cot
                        Dim TD_CT_Ni_A As COLUMN_BAR_INFO
                        TD_CT_Ni_A = Data_Column_Properties_List(Col_ID, Gs_id).C_Bar
                        ' Bar group 1 holds half the total count when the section needs two
                        ' groups, otherwise all the bars.
                        Thong_ke_thep_cot.TK_Numc += 1
                        With Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.TK_Numc)
                            .A_Symbol = 2
                            .B_Name = 1
                            .D_Fi = TD_CT_Ni_A.B_Fi_Main
                            .E_SL = TD_CT_Ni_A.G_Tong_So_Luong_Thep / 2
                            If Not CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, Gs_id) Then
                                .E_SL = TD_CT_Ni_A.G_Tong_So_Luong_Thep
                            End If
                            ' A bar that continues upward (type 1) reaches into the next story by
                            ' the lap, SYS_Chieu_Dai_Noi_Thep times a diameter. When
                            ' SYS_Vi_Tri_Noi_Thep is 1, it runs from mid-height to mid-height and
                            ' laps with its own diameter; otherwise it is one story tall and laps
                            ' with sF1. Example: H2 3300, H3 3600, a lap factor of 40 and diameter
                            ' 20 give 1650 + 1800 + 800 = 4250.
                            If Not NewCuoi Then
                                .C_Type = 1
                                If SYS_Vi_Tri_Noi_Thep = 1 Then
                                    .G_L2 = H2 / 2 + H3 / 2 + SYS_Chieu_Dai_Noi_Thep * .D_Fi
                                Else
                                    .G_L2 = H2 + SYS_Chieu_Dai_Noi_Thep * sF1
                                End If
                            Else
                                ' At the end of a run the bar is type 5, with a leg of 10
                                ' diameters. Its length stops 30 short of the limit set by the
                                ' splice mode.
                                .C_Type = 5
                                .F_L1 = .D_Fi * 10
                                If SYS_Vi_Tri_Noi_Thep = 1 Then
                                    .G_L2 = H2 / 2 + (SYS_Chieu_Dai_Noi_Thep + 5) * .D_Fi - 30
                                Else
                                    .G_L2 = H2 - 30
                                End If
                            End If
                        End With

                        ' Bar group 2 uses the sub diameter when D_Fi_Use_Sub is set. When both
                        ' groups share a diameter, its end-of-run length is (lap factor + 10)
                        ' diameters shorter than group 1's in either splice mode.
                        If CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, Gs_id) Then
                            Thong_ke_thep_cot.TK_Numc += 1
                            With Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.TK_Numc)
                                .A_Symbol = 2
                                .B_Name = 2
                                If TD_CT_Ni_A.D_Fi_Use_Sub Then
                                    .D_Fi = TD_CT_Ni_A.C_Fi_Sub
                                Else
                                    .D_Fi = TD_CT_Ni_A.B_Fi_Main
                                End If
                                .E_SL = TD_CT_Ni_A.G_Tong_So_Luong_Thep / 2
                                If Not NewCuoi Then
                                    .C_Type = 1
                                    If SYS_Vi_Tri_Noi_Thep = 1 Then
                                        .G_L2 = H2 / 2 + H3 / 2 + SYS_Chieu_Dai_Noi_Thep * .D_Fi
                                    Else
                                        .G_L2 = H2 + SYS_Chieu_Dai_Noi_Thep * sF1
                                    End If
                                Else
                                    .C_Type = 5
                                    .F_L1 = .D_Fi * 10
                                    If SYS_Vi_Tri_Noi_Thep = 1 Then
                                        .G_L2 = H2 / 2 - 5 * .D_Fi - 30
                                    Else
                                        .G_L2 = H2 - (SYS_Chieu_Dai_Noi_Thep + 10) * .D_Fi - 30
                                    End If
                                End If
                            End With
                        End If

                        'CAC DINH THEP DAI
                        Thong_ke_thep_cot.TK_Numc += 1
                        ' Main stirrup entry (name 3, type 13). Its count is the story height over
                        ' 133 plus one, or (height - 100) over 150 plus one when
                        ' SYS_Kieu_The_Hien_Mat_Dung is 2; a height of 3300 gives 25 or 22. Both
                        ' legs are the section sizes less 50.
                        With Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.TK_Numc)
                            .A_Symbol = 2
                            .B_Name = 3
                            .C_Type = 13
                            .D_Fi = Data_Column_Properties_List(Col_ID, Gs_id).D_Stirrup.A_Fi_Main
                            .E_SL = Int(H2 / 133) + 1
                            If SYS_Kieu_The_Hien_Mat_Dung = 2 Then
                                .E_SL = Int((H2 - 100) / 150) + 1
                            End If
                            .F_L1 = Data_Column_Properties_List(Col_ID, Gs_id).B_Section.B_Cy - 50
                            .G_L2 = Data_Column_Properties_List(Col_ID, Gs_id).B_Section.A_Cx - 50
                            .M_M = Thong_ke_thep_cot.Get_Mc(.D_Fi)
                        End With
                        ' Last_Dec anchors this block's sub-stirrup entries: label L goes to slot
                        ' Last_Dec + L. An entry already made for the same label, found by
                        ' searching from Last_Dec + 1 to TK_Numc, is added to instead of repeated.
                        Dim Last_Dec As Integer = Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(Thong_ke_thep_cot.TK_Numc)
                        'Cac ho stirrup Theo Phuong X
                        For i = 1 To Data_Column_Properties_List(Col_ID, Gs_id).D_Stirrup.G_Sub_Nx
                            Dim is_in_Temp As Boolean = False
                            Dim ID_in_Temp As Integer = 0
                            Dim SubStirrup_Info_X As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, Gs_id, i)
                            For j = Last_Dec + 1 To Thong_ke_thep_cot.TK_Numc
                                If SubStirrup_Info_X.A_Label = Val(Thong_ke_thep_cot.TK_Listc(j).B_Name) Then
                                    is_in_Temp = True
                                    ID_in_Temp = j
                                    Exit For
                                End If
                            Next
                            If is_in_Temp Then
                                ' The count per tie kind is the story height over the sub spacing
                                ' F_Sub_A, plus one; 3300 / 200 gives 17. A second tie with the
                                ' same label adds another such count.
                                Thong_ke_thep_cot.TK_Listc(ID_in_Temp).E_SL += Int(Data_Story_List(TK_story_ID).B_Height / Data_Column_Properties_List(Col_ID, Gs_id).D_Stirrup.F_Sub_A) + 1
                            Else
                                Dim index As Integer = Last_Dec + SubStirrup_Info_X.A_Label
                                ' TK_Numc is raised to the slot when needed, so that later
                                ' searches and entries cover it.
                                If Thong_ke_thep_cot.TK_Numc < index Then Thong_ke_thep_cot.TK_Numc = index
                                With Thong_ke_thep_cot.TK_Listc(index)
                                    .A_Symbol = 2
                                    .B_Name = SubStirrup_Info_X.A_Label
                                    .D_Fi = Data_Column_Properties_List(Col_ID, Gs_id).D_Stirrup.E_Sub_Fi
                                    .E_SL = Int(Data_Story_List(TK_story_ID).B_Height / Data_Column_Properties_List(Col_ID, Gs_id).D_Stirrup.F_Sub_A) + 1
                                    .M_M = Thong_ke_thep_cot.Get_Mc(.D_Fi)
                                    Select Case SubStirrup_Info_X.B_Type
                                        Case 1 'VUON O GIUA THEO X
                                            .C_Type = 13
                                            ' A type 1 tie's length spans its two bars at a
                                            ' spacing of (width - 80) over the gaps, rounded by
                                            ' Round_10c. Example: width 500, 4 bars, and bars 2 to
                                            ' 3 give 420 / 3 x 1 = 140.
                                            Dim Delta_x As Decimal = (Data_Column_Properties_List(Col_ID, Gs_id).B_Section.A_Cx - 80) / (Data_Column_Properties_List(Col_ID, Gs_id).C_Bar.E_nCx - 1)
                                            Dim new_L As Decimal = Round_10c(Delta_x * (SubStirrup_Info_X.D_Bar_ID_2 - SubStirrup_Info_X.C_Bar_ID_1))
                                            .F_L1 = new_L
                                            .G_L2 = Data_Column_Properties_List(Col_ID, Gs_id).B_Section.B_Cy - 50
                                        ' A type 2 tie becomes type 3, with only its other leg
                                        ' (depth less 50) set here.
                                        Case 2 'O 2 GOC BEN TREN BEN DUOI
                                            .C_Type = 3
                                            .G_L2 = Data_Column_Properties_List(Col_ID, Gs_id).B_Section.B_Cy - 50
                                    End Select
                                End With
                            End If
                        Next
                        'Cac ho stirrup Theo Phuong Y
                        For i = 1 To Data_Column_Properties_List(Col_ID, Gs_id).D_Stirrup.H_Sub_Ny
                            ' Y ties are handled the same way with depth and width swapped. In a
                            ' square section they share labels with the X ties, so they add to the
                            ' same entries.
                            Dim is_in_Temp As Boolean = False
                            Dim ID_in_Temp As Integer = 0
                            Dim SubStirrup_Info_Y As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, Gs_id, i)
                            For j = Last_Dec + 1 To Thong_ke_thep_cot.TK_Numc
                                If SubStirrup_Info_Y.A_Label = Val(Thong_ke_thep_cot.TK_Listc(j).B_Name) Then
                                    is_in_Temp = True
                                    ID_in_Temp = j
                                    Exit For
                                End If
                            Next
                            If is_in_Temp Then
                                Thong_ke_thep_cot.TK_Listc(ID_in_Temp).E_SL += Int(Data_Story_List(TK_story_ID).B_Height / Data_Column_Properties_List(Col_ID, Gs_id).D_Stirrup.F_Sub_A) + 1
                            Else
                                Dim index As Integer = Last_Dec + SubStirrup_Info_Y.A_Label
                                If Thong_ke_thep_cot.TK_Numc < index Then Thong_ke_thep_cot.TK_Numc = index
                                With Thong_ke_thep_cot.TK_Listc(index)
                                    .A_Symbol = 2
                                    .B_Name = SubStirrup_Info_Y.A_Label
                                    .D_Fi = Data_Column_Properties_List(Col_ID, Gs_id).D_Stirrup.E_Sub_Fi
                                    .E_SL = Int(Data_Story_List(TK_story_ID).B_Height / Data_Column_Properties_List(Col_ID, Gs_id).D_Stirrup.F_Sub_A) + 1
                                    .M_M = Thong_ke_thep_cot.Get_Mc(.D_Fi)
                                    Select Case SubStirrup_Info_Y.B_Type
                                        Case 1 'VUON O GIUA THEO Y
                                            .C_Type = 13
                                            Dim Delta_y As Decimal = (Data_Column_Properties_List(Col_ID, Gs_id).B_Section.B_Cy - 80) / (Data_Column_Properties_List(Col_ID, Gs_id).C_Bar.F_nCy - 1)
                                            Dim new_L As Decimal = Round_10c(Delta_y * (SubStirrup_Info_Y.D_Bar_ID_2 - SubStirrup_Info_Y.C_Bar_ID_1))
                                            .F_L1 = new_L
                                            .G_L2 = Data_Column_Properties_List(Col_ID, Gs_id).B_Section.A_Cx - 50
                                        Case 2 'O 2 GOC BEN TREN BEN DUOI
                                            .C_Type = 3
                                            .G_L2 = Data_Column_Properties_List(Col_ID, Gs_id).B_Section.A_Cx - 50
                                    End Select
                                End With
                            End If
                        Next
                    Else
                        ' A story that continues the run only adds its label to the list for the
                        ' block's name.
                        Arr_Story.Add(Data_Story_List(TK_story_ID).A_Label.Trim)
                    End If

                    ' The last run of the last column has no later run to close it, so its labels
                    ' are appended here and the walk ends.
                    If NewCuoi And Col_ID = Data_Column_Num Then 'DA XUAT RA DE BANG THONG KE
                        'In bang thong ke
                        Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(Thong_ke_thep_cot.TK_Numc)).B_Name = _
                        Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(Thong_ke_thep_cot.TK_Numc)).B_Name & _
                        " (" & Return_Story_Group_Label_by_Array(Arr_Story) & ")"
                        Exit While
                    End If
                End If
                TK_story_ID += 1
            End While
        Next
    End Sub
    ''' <summary>
    ''' Draws the collected statistics with their origin at (Xo, Yo) and zero elevation.
    ''' </summary>
    Public Sub Draw_Column_Thong_Ke(ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim pt As Point3d
        pt = New Point3d(Xo, Yo, 0)
        Thong_ke_thep_cot.Draw_Thong_Kec(pt)
    End Sub
End Module
