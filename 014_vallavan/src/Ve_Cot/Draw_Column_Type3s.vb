' Draws a column-reinforcement drawing set in AutoCAD (type 3 layout) from a user-picked insertion
' point. Each group of columns gets a table whose rows are story groups. Each occupied cell shows
' that column's cross-section with bar nodes, stirrups, dimensions, callouts and a small legend
' box. Control runs from Draw_Column_Type3_Ex to Draw_Column_Type3_Array_Ex, then
' Draw_Column_Type3_Table_Ex, which calls Draw_Frame_Type3 and then Draw_Column_Type3_Section_Ex
' for each cell. All state lives in shared globals. Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat must set
' SYS_Cx_Max and SYS_Frame_Cx/Cy before any table is laid out. A steel summary table is placed
' below the layout at the end.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.AutoCAD.Colors

Imports Autodesk.AutoCAD.GraphicsInterface

Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports vallavan.molFunc
Imports vallavan.molSYS_VAR
Imports vallavan.molSYS_TYPE
Imports vallavan.NumberToWord
Imports vallavan.mdl6
Imports vallavan.mdl2
Imports vallavan.mdl4

Imports System
Imports System.Math
Imports vallavan.mdlAddFrameBlocks

Imports vallavan.Thong_ke_thep_cot
Namespace Ve_Cot
Module  Draw_Column_Type3s


    ''' <summary>
    ''' Entry point. Writes the configured secondary-stirrup spacing into the column records, asks
    ''' for an insertion point, sizes the grid cells, then draws each column group side by side. It
    ''' ends with the collected steel table. If the point prompt is cancelled it returns without
    ''' drawing anything, but the F_Sub_A values written by the first loop remain.
    ''' </summary>
    Sub Draw_Column_Type3_Ex(Optional ByVal QickDrawOpen As Boolean = False)
        Dim Col_ID As Integer
        Dim Story_ID As Integer
        Dim Story_Group_ID As Integer
        
        For Col_ID = 1 To Data_Column_Num
            For Story_ID = 1 To Data_Story_Num
                ' The properties array is indexed by story group, not by story. Each story is
                ' therefore mapped to its group, and several stories of one group write the same
                ' cell with the same value.
                Story_Group_ID = Return_Story_Group_ID_by_Story_ID(Story_ID)
                Data_Column_Properties_List(Col_ID, Story_Group_ID).D_Stirrup.F_Sub_A = SYS_DESIGN_Stirrup_A_Sub
            Next
        Next

        ' SYS_GET_OUTc is read right after the prompt; when it is True the routine stops before
        ' any geometry is created.
        Dim Pnt As Point3d = Get_Pointc(" Chọn điểm chèn (Kiểu 3): ")
        If SYS_GET_OUTc = True Then Exit Sub

        'nếu khung thép đặt giữa côt thì cho chúng bằng nhau
        If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
            ' This height is also used by Draw_Column_Type3_Array_Ex in its height budget.
            ' Draw_Frame_Type3 adds it above a table that is not the last one, so it must be set
            ' before any table is drawn.
            SYS_Frame_Block_4_Height = 1250
        Else
            SYS_Frame_Block_4_Height = 900
        End If

        Dim Xo As Double = Pnt.X
        Dim Yo As Double = Pnt.Y

        ' Must run before the width calculation below, because SYS_Frame_Cx is read immediately
        ' afterwards.
        Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()


        Dim PageWidth As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).B_Width
        ' 2550 equals the three strips Draw_Frame_Type3 draws to the left of the grid (400 + 450 +
        ' 1700). Each column in a group then adds one SYS_Frame_Cx.
        Dim PageWidth_Used As Double = 2550 + 2 * SYS_Frame_Cx

        Dim Frame_Number As Integer = 2
        ' Grows the frame count until the used width reaches the scaled page width.
        Do While PageWidth_Used < PageWidth * SYS_Page_Size_Scale
            Frame_Number += 1
            PageWidth_Used = 2550 + Frame_Number * SYS_Frame_Cx
        Loop

        Frame_Number = Frame_Number - 1
        Frame_Number = 1

        ' PageWidth_Used becomes the horizontal step between consecutive column groups. For
        ' example, with SYS_Frame_Cx = 2900 and one column per group the step is 2550 + 2900 =
        ' 5450.
        PageWidth_Used = 2550 + Frame_Number * SYS_Frame_Cx

        Dim M As Integer = 0

        ' Splits columns into chunks of Frame_Number, and indices past Data_Column_Num are
        ' skipped, so the last chunk can be shorter. For example, 5 columns in chunks of 2 give
        ' {1,2}, {3,4}, {5}.
        For A = 1 To Data_Column_Num Step Frame_Number
            Dim Col_Array As New ArrayList
            For B = 1 To Frame_Number
                Dim C = A + B - 1
                If C <= Data_Column_Num Then Col_Array.Add(C)
            Next
            M = M + 1
            ' Groups share the same base Y and move right by one PageWidth_Used each; M counts the
            ' groups drawn so far.
            Draw_Column_Type3_Array_Ex(Col_Array, Xo + (M - 1) * PageWidth_Used, Yo)
        Next


        Column_Thong_Ke_Collected()
        ' The summary table moves down 90 per row of TK_Numc plus a further 650. For example,
        ' TK_Numc = 10 places it at Yo - 1550.
        Draw_Bang_Thong_Ke_Thep_Cot(Xo, Yo - TK_Numc * 90 + 350 - 1000)


    End Sub

    '    ve_cot
    Sub Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()

        ' Scans every existing column/story-group record for the widest Cx and Cy and stores them
        ' globally. It then derives the grid cell size from them. Records with A_Exist False are
        ' ignored; if none exist both maxima stay 0.
        Dim Cmax As Integer = 0
        Dim Bmax As Integer = 0
        For i As Integer = 1 To Data_Column_Num
            For j As Integer = 1 To Data_Story_Group_Num
                If Data_Column_Properties_List(i, j).A_Exist = True Then
                    Dim Co As COLUMN_SECTION_INFO = Data_Column_Properties_List(i, j).B_Section
                    If Cmax < Co.A_Cx Then Cmax = Co.A_Cx
                    If Bmax < Co.B_Cy Then Bmax = Co.B_Cy
                End If
            Next
        Next
        SYS_Cx_Max = Cmax
        SYS_Cy_Max = Bmax

        ' Each cell is 1700 plus twice the largest width. Every section is drawn twice in its
        ' cell: once in place and once as a copy shifted right by SYS_Cx_Max + 950.
        SYS_Frame_Cx = 1700 + 2 * SYS_Cx_Max
        SYS_Frame_Cy = 1400 + SYS_Cy_Max
        ' Cell height is rounded up to 2500, 2700 or 2900, and anything larger becomes 3100.
        ' Examples: Cy max 600 gives 2000, then 2500; Cy max 1450 gives 2850, then 2900; Cy max
        ' 1800 gives 3200, then 3100.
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
    ''' Draws one column group. It finds the highest story group in which any column of the group
    ''' exists, cuts the story groups into chunks and draws one table per chunk. Each new chunk is
    ''' stacked 1.5 sheet heights above the previous one.
    ''' </summary>
    Sub Draw_Column_Type3_Array_Ex(ByVal Column_Array As ArrayList, Xo As Decimal, Yo As Decimal)

        Dim SHEET_HEIGHT As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).C_Height
        Dim Table_Height_Used As Double = 700 + 2 * SYS_Frame_Cy + SYS_Frame_Block_4_Height

        Dim FRAME_NUMBER As Integer = 2
        Do While Table_Height_Used < SHEET_HEIGHT * SYS_Page_Size_Scale
            FRAME_NUMBER += 1
            Table_Height_Used = 700 + FRAME_NUMBER * SYS_Frame_Cy + SYS_Frame_Block_4_Height
        Loop

        FRAME_NUMBER = FRAME_NUMBER - 1

        FRAME_NUMBER = 100

        Dim K As Integer = Data_Story_Group_Num
        Dim Story_Start As Integer = 1

        ' Scans upward for the first story group where any column of this group exists. The GoTo
        ' leaves both loops at the first hit.
        For J = 1 To Data_Story_Group_Num
            For I = 1 To Column_Array.Count
                Dim K1 As Integer = Column_Array(I - 1)
                If Data_Column_Properties_List(K1, J).A_Exist Then
                    Story_Start = J
                    GoTo L
                End If
            Next

        Next
L:
        ' Scans downward for the topmost such story group and keeps it in K. Rows above K are
        ' never drawn. If no column exists anywhere, K keeps its initial value
        ' Data_Story_Group_Num.
        For J = Data_Story_Group_Num To 1 Step -1
            For I = 1 To Column_Array.Count
                Dim K1 As Integer = Column_Array(I - 1)
                If Data_Column_Properties_List(K1, J).A_Exist Then
                    K = J
                    GoTo L2
                End If
            Next
        Next
L2:
        Story_Start = 1
        Dim M As Integer = 0
        For StoryArray As Integer = Story_Start To Data_Story_Group_Num Step FRAME_NUMBER
            Dim Story_Array As New ArrayList
            Dim END_STORY As Boolean = False

            ' Story groups beyond K are not added to the chunk. END_STORY marks the chunk that
            ' reaches K (or the last group), so its frame gets a closing top border instead of
            ' extra space for frame block 4.
            For I As Integer = 1 To FRAME_NUMBER
                Dim A = StoryArray + I - 1
                If A <= K Then Story_Array.Add(A)
                If A = K Or A = Data_Story_Group_Num Then END_STORY = True
            Next
            M = M + 1
            ' Tables of one column group share Xo and step upward by 1.5 × SHEET_HEIGHT.
            Draw_Column_Type3_Table_Ex(Column_Array, Story_Array, END_STORY, Xo, Yo + (M - 1) * SHEET_HEIGHT * 1.5)
        Next


    End Sub



    Sub Draw_Column_Type3_Table_Ex(Column_Array As ArrayList, Story_Array As ArrayList, End_Story As Boolean, Xo As Decimal, Yo As Decimal)

        Draw_Frame_Type3(Column_Array, Story_Array, End_Story, Xo, Yo)

        Dim Cy As Integer = SYS_Frame_Cy
        For J = 1 To Column_Array.Count
            For I = 1 To Story_Array.Count
                Dim Cx As Integer = SYS_Frame_Cx
                Dim COL_ID As Integer = Column_Array(J - 1)
                Dim GSTORY_ID As Integer = Story_Array(I - 1)
                ' Positions are computed for every cell, but only cells whose record exists are
                ' drawn.
                Dim Co As COLUMN_SECTION_INFO = Data_Column_Properties_List(COL_ID, GSTORY_ID).B_Section
                ' The section centre sits 600 plus half the section width in from the cell's left
                ' edge, and its top sits 500 below the cell's top edge. For example, with cell
                ' 2900 × 2500, J = 2, I = 1 and a 400 × 600 section: Xc = Xo + 3700 and Yc = Yo +
                ' 1700.
                Dim Xc As Double = Xo + Cx * (J - 1) + 600 + Co.A_Cx / 2
                Dim Yc As Double = Yo + Cy * I - 500 - Co.B_Cy / 2

                If Data_Column_Properties_List(COL_ID, GSTORY_ID).A_Exist = True Then
                    Draw_Column_Type3_Section_Ex(COL_ID, GSTORY_ID, Xc, Yc)
                    ' The legend box is anchored at the cell's bottom-right corner.
                    Draw_Column_Type3_Section_Ghi_Chu_Goc_Frame(COL_ID, GSTORY_ID, Xo + Cx * J, Yo + Cy * (I - 1))
                End If

            Next
        Next

    End Sub

    ''' <summary>
    ''' Draws the grid on layer LA.KHAC with colour 251. To the left of Xo are strips of 400 (level
    ''' marks), 450 (story names) and 1700 ("MẶT ĐỨNG"). Below Yo are two header rows of H_Cao_Do =
    ''' 350 for column labels and the "MẶT CẮT" caption.
    ''' </summary>
    Sub Draw_Frame_Type3(Column_Array As ArrayList, Story_Array As ArrayList, End_Story As Boolean, Xo As Double, Yo As Double)
        Dim Cx As Integer = SYS_Frame_Cx
        Dim Cy As Integer = SYS_Frame_Cy

        Dim A, B, C, D As Double
        Dim H_Cao_Do As Decimal = 350

        A = Xo
        B = Yo
        D = Yo + Cy * Story_Array.Count

        If End_Story = False Then
            ' A table that does not reach the last story group extends upward by
            ' SYS_Frame_Block_4_Height so the vertical lines run through the extra block.
            D = Yo + Cy * Story_Array.Count + SYS_Frame_Block_4_Height
        End If

        Add_Linec_with_Color(A - 400 - 450 - 1700, B - 2 * H_Cao_Do, A - 400 - 450 - 1700, D, "LA.KHAC", 251)
        Add_Linec_with_Color(A - 450 - 1700, B, A - 450 - 1700, D, "LA.KHAC", 251)
        Add_Text_M_BIGText(A - 200 - 225 - 1700, B - H_Cao_Do + 100, "CAO ĐỘ")
        Add_Linec_with_Color(A - 1700, B - 2 * H_Cao_Do, A - 1700, D, "LA.KHAC", 251)
        Add_Text_M_BIGText(A - 850, B - H_Cao_Do + 100, "MẶT ĐỨNG")
        Add_Frame_Block_1_New(A - 1700 + 380, B - 320, "FRAME_BLOCK_L1")

        'Draw number and name columns
        Add_Linec_with_Color(A, B - 2 * H_Cao_Do, A, D, "LA.KHAC", 251)
        For I As Integer = 1 To Column_Array.Count
            A = Xo + (I) * Cx
            ' Inner column dividers stop at the first header row, so the lower row is one strip
            ' across all columns; only the right-most divider goes down through both rows.
            If I = Column_Array.Count Then
                Add_Linec_with_Color(A, B - 2 * H_Cao_Do, A, D, "LA.KHAC", 251)
            Else
                Add_Linec_with_Color(A, B - H_Cao_Do, A, D, "LA.KHAC", 251)
            End If
            ' Each column header reads label followed by "(SL: quantity)", centred in its cell.
            Add_Text_M_BIGText(A - SYS_Frame_Cx / 2, B - H_Cao_Do + 100, Data_Column_List(Column_Array(I - 1)).A_Label.Trim + " (SL: " + CStr(Data_Column_List(Column_Array(I - 1)).D_Quantity) + ")")
        Next

        Add_Text_M_BIGText(A - Column_Array.Count * SYS_Frame_Cx / 2, B - 2 * H_Cao_Do + 100, "MẶT CẮT")
        ' A and C are reused as the far-left edge (Xo - 2550) and the right edge of the grid for
        ' the horizontal lines.
        A = Xo - 400 - 450 - 1700
        C = Xo + Column_Array.Count * Cx
        B = Yo

        Add_Linec_with_Color(A, B, C, B, "LA.KHAC", 251)

        For I As Integer = 1 To Story_Array.Count
            B = Yo + I * Cy
            ' Between rows the divider is drawn in the 850-wide left strip and across the section
            ' grid, leaving the 1700-wide elevation strip open. The top line of the last row is
            ' drawn only when End_Story is True.
            If I < Story_Array.Count Then
                Add_Linec_with_Color(A, B, A + 400 + 450, B, "LA.KHAC", 251)
                Add_Linec_with_Color(Xo, B, C, B, "LA.KHAC", 251)
            Else
                If End_Story Then
                    Add_Linec_with_Color(A, B, C, B, "LA.KHAC", 251)
                End If
            End If
            ' The story-group name is rotated 90 degrees and centred vertically in its row inside
            ' the 450 strip.
            Add_Text_M_BIGText_R90(A + 400 - 100, B - Cy / 2, Return_Story_Group_Name_by_IDc(Story_Array(I - 1)))

            If Data_Column_Properties_List(Column_Array(0), I).A_Exist Then
                Dim END_STORY_BOOLEAN As Boolean = (End_Story And (I = Story_Array.Count))
                Add_Frame_Block_2_New(Xo - 1700, B, END_STORY_BOOLEAN, Column_Array(0), I)
            End If

            Dim List_Of_Level1 As ArrayList = Return_Story_Group_Level(Story_Array(I - 1), True)
            Dim List_Of_Level2 As ArrayList = Return_Story_Group_Level(Story_Array(I - 1), False)

            ' Level markers: each row's bottom edge gets the level list for the False argument.
            ' The top row additionally gets the True list at its top edge.
            Add_CosCDc(A + 400 + 25, B - Cy, List_Of_Level2)
            If I = Story_Array.Count Then
                List_Of_Level2 = Return_Story_Group_Level(Story_Array(I - 1), True)
                Add_CosCDc(A + 400 + 25, B, List_Of_Level2)
            End If
        Next

        'draw duong de
        Add_Linec_with_Color(A + 400 + 450 + 1700, Yo - H_Cao_Do, C, Yo - H_Cao_Do, "LA.KHAC", 251)
        ' Closes the header rows. The line at Yo - 350 starts at Xo, since A + 2550 = Xo; the line
        ' at Yo - 700 spans the full width.
        Add_Linec_with_Color(A, Yo - 2 * H_Cao_Do, C, Yo - 2 * H_Cao_Do, "LA.KHAC", 251)

    End Sub

    ''' <summary>
    ''' Draws one section centred at (Xo, Yo). For a non-rectangular column it first writes Cy = Cx
    ''' and F_nCy = 0 into the shared record. Later readers, including the callout routines,
    ''' therefore see a square footprint.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Ex(Col_ID As Integer, Story_ID As Integer, Xo As Double, Yo As Double)

        Dim DATA_Column As DATA_COLUMN_INFO = Data_Column_List(Col_ID)
        If DATA_Column.F_Rectangle = False Then
            Data_Column_Properties_List(Col_ID, Story_ID).B_Section.B_Cy = Data_Column_Properties_List(Col_ID, Story_ID).B_Section.A_Cx
            Data_Column_Properties_List(Col_ID, Story_ID).C_Bar.F_nCy = 0
        End If

        ' Read after the adjustment above, so a circular section's B_Cy already equals its A_Cx
        ' here.
        Dim DATA_Column_Properties As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim col_Section As COLUMN_SECTION_INFO = DATA_Column_Properties.B_Section
        Dim col_Bar As COLUMN_BAR_INFO = DATA_Column_Properties.C_Bar

        Dim A As Double = 25
        Dim B As Double = 22

        Dim GSTR_ID As Integer = Return_Story_Group_ID_by_Story_ID(Story_ID)
        Dim Pos_label As String = "2"
        ' Rectangular path: outline, dimensions and bar nodes come first. Then a perimeter stirrup
        ' inset 25 + 22 = 47 on each side; for a 400 × 600 section this is 306 × 506. A second
        ' copy of that stirrup is drawn 75 lower and SYS_Cx_Max + 1025 to the right, labelled "2".
        If DATA_Column.F_Rectangle = True Then
            Add_Rectangule(Xo - col_Section.A_Cx / 2, Yo - col_Section.B_Cy / 2, col_Section.A_Cx, col_Section.B_Cy, "LA.BT")
            Draw_Column_Type3_Section_DIM(Col_ID, Story_ID, Xo, Yo)
            Draw_Column_Type3_Section_SNode(Col_ID, Story_ID, Xo, Yo)
            Draw_Stirrup_Rectangule(Xo - col_Section.A_Cx / 2 + A + B, Yo - col_Section.B_Cy / 2 + A + B, col_Section.A_Cx - 2 * A - 2 * B, col_Section.B_Cy - 2 * A - 2 * B)
            'draw rectangule real
            Draw_Stirrup_Rectangule(Xo - col_Section.A_Cx / 2 + A + B + SYS_Cx_Max + 950 + 75, Yo - col_Section.B_Cy / 2 + A + B - 75, col_Section.A_Cx - 2 * A - 2 * B, col_Section.B_Cy - 2 * A - 2 * B)
            ' The label sits below the copy: a 50-long tick starts 75 under the copy's outer face,
            ' and the label centre is 62.5 further down.
            Add_SoThepc((Xo + SYS_Cx_Max + 950 + 75), Yo - col_Section.B_Cy / 2 + A - 75 - 50 - 62.5, Pos_label)
            Add_Linec_with_Color(Xo + SYS_Cx_Max + 950 + 75, Yo - col_Section.B_Cy / 2 + A - 75, Xo + SYS_Cx_Max + 950 + 75, Yo - col_Section.B_Cy / 2 + A - 75 - 50, "LA.TEXT", 1)
            Add_Stickc_with_Layer(Xo + SYS_Cx_Max + 950 + 75, Yo - col_Section.B_Cy / 2 + A - 75, "LA.TEXT")
            ' Labels must be assigned before the stirrup and callout routines below, because they
            ' print A_Label.
            Draw_Column_Type3_Section_Stirrup_Named(Col_ID, Story_ID)
            Draw_Column_Type3_Section_Stirrup_X(Col_ID, Story_ID, Xo, Yo)
            Draw_Column_Type3_Section_Stirrup_Y(Col_ID, Story_ID, Xo, Yo)
            Draw_Column_Type3_Section_Ghi_Chu_Cot_Dai(Col_ID, Story_ID, Xo - col_Section.A_Cx / 2, Yo - col_Section.B_Cy / 2, Pos_label)
            Draw_Column_Type3_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - col_Section.A_Cx / 2, Yo - col_Section.B_Cy / 2, Nothing)

        Else
            'draw circle

            Add_Circle(Xo, Yo, 0.5 * col_Section.A_Cx, "LA.BT")
            ' Circular path: outline radius Cx/2 on LA.BT and stirrup radius Cx/2 - 25 on LA.TD.
            ' The stirrup copy is centred at Xo + SYS_Cx_Max + 1025 - Cx/2.
            Add_Circle(Xo, Yo, 0.5 * col_Section.A_Cx - A, "LA.TD")
            Add_Circle(Xo + SYS_Cx_Max + 950 + 75 - 0.5 * col_Section.A_Cx, Yo, 0.5 * col_Section.A_Cx - A, "LA.TD")

            'so thep và duong danh chi
            Add_SoThepc(Xo + SYS_Cx_Max + 950 + 75 - 0.5 * col_Section.A_Cx, Yo - col_Section.A_Cx / 2 + A - 50 - 62.5, Pos_label)
            Add_Linec_with_Color(Xo + SYS_Cx_Max + 950 + 75 - 0.5 * col_Section.A_Cx, Yo - col_Section.A_Cx / 2 + A, Xo + SYS_Cx_Max + 950 + 75 - 0.5 * col_Section.A_Cx, Yo - col_Section.A_Cx / 2 + A - 50, "LA.TEXT", 1)
            Add_Stickc_with_Layer(Xo + SYS_Cx_Max + 950 + 75 - 0.5 * col_Section.A_Cx, Yo - col_Section.A_Cx / 2 + A, "LA.TEXT")

            Draw_Column_Type3_Section_DIM(Col_ID, Story_ID, Xo, Yo)
            ' The bar positions returned here are already in drawing coordinates. The main-bar
            ' callout uses them to aim its leaders at the nearest bars.
            Dim AllList As List(Of POSITION_INFO) = Draw_Column_Type3_Section_SNode(Col_ID, Story_ID, Xo, Yo)
            Draw_Column_Type3_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - col_Section.A_Cx / 2, Yo - col_Section.B_Cy / 2, AllList)
        End If
    End Sub

    ''' <summary>
    ''' Adds width and height dimensions for an existing record. The horizontal one is 100 below the
    ''' bottom face and the vertical one is 100 right of the right face.
    ''' </summary>
    Sub Draw_Column_Type3_Section_DIM(Col_ID As Integer, Story_ID As Integer, Xo As Double, Yo As Double)
        If Data_Column_Properties_List(Col_ID, Story_ID).A_Exist = False Then Exit Sub

        Dim col_Section As COLUMN_SECTION_INFO = Data_Column_Properties_List(Col_ID, Story_ID).B_Section
        Dim DATA_Column As DATA_COLUMN_INFO = Data_Column_List(Col_ID)

        Dim Xmin As Double
        Dim Xmax As Double
        Dim Ymin As Double
        Dim YMax As Double


        Xmin = Xo - col_Section.A_Cx / 2
        Xmax = Xmin + col_Section.A_Cx
        Ymin = Yo - col_Section.B_Cy / 2
        YMax = Ymin + col_Section.B_Cy


        'DRAW DIM
        Add_DimXc(Xmin, Xmin + col_Section.A_Cx, Ymin - 100, -150D)
        Add_DimYc(Xmax + 100, Ymin, Ymin + col_Section.B_Cy, 150D)

    End Sub

    Function Draw_Column_Type3_Section_SNode(Col_ID As Integer, GStory_ID As Integer, Xo As Double, Yo As Double) As List(Of POSITION_INFO)
        Dim AllList As New List(Of POSITION_INFO)

        Dim Col_Property As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim col_Section As COLUMN_SECTION_INFO = Col_Property.B_Section
        Dim col_Bar As COLUMN_BAR_INFO = Col_Property.C_Bar

        Dim TSLT As Integer = col_Bar.G_Tong_So_Luong_Thep(Col_ID)

        For I As Integer = 1 To TSLT
            Dim Rslt As POSITION_INFO = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, I)
            Rslt.A_X += Xo
            Rslt.B_Y += Yo
            AllList.Add(Rslt)
            ' When the column uses a secondary bar diameter, bars accepted by NUMBER_Check_So_Chan
            ' are drawn with the False flag and the rest with True. This lets the two bar sizes
            ' alternate.
            If NUMBER_Check_So_Chan(I) And Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub Then
                Add_SNodec(Rslt.A_X, Rslt.B_Y, False)
            Else
                Add_SNodec(Rslt.A_X, Rslt.B_Y, True)
            End If
        Next
        Return AllList
    End Function

    ''' <summary>
    ''' Numbers the inner stirrups starting at 3, since the callouts use 1, 1A and 2. Kinds are
    ''' taken in order: Y-list type 2, Y-list type 1, X-list type 2, X-list type 1. All stirrups of
    ''' one kind share a number, and the counter advances only if that kind occurs. For example, all
    ''' four kinds on a non-square section give 3, 4, 5, 6.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Stirrup_Named(Col_ID As Integer, Story_ID As Integer)
        Dim iOrder As Integer = 3

        Dim Col_Property As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim col_Section As COLUMN_SECTION_INFO = Col_Property.B_Section
        Dim col_Bar As COLUMN_BAR_INFO = Col_Property.C_Bar
        Dim col_Stirrup As COLUMN_STIRRUP_INFO = Col_Property.D_Stirrup

        Dim OutLabelTypeY_2 As Boolean = False
        Dim OutLabelTypeY_1 As Boolean = False
        Dim OutLabelTypeX_2 As Boolean = False
        Dim TYPE_2_WHY As Integer
        Dim TYPE_1_WHY As Integer

        Dim Square As Boolean = False

        If col_Section.B_Cy = col_Section.A_Cx Then Square = True
        For I = 1 To col_Stirrup.H_Sub_Ny
            Dim stirrup As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, Story_ID, I)
            If stirrup.B_Type = 2 Then
                Data_Column_Stirrup_Y_List(Col_ID, Story_ID, I).A_Label = iOrder
                OutLabelTypeY_2 = True
            End If
        Next

        ' The number is captured before the increment, so TYPE_2_WHY and TYPE_1_WHY hold exactly
        ' the numbers given to the Y-list kinds.
        TYPE_2_WHY = iOrder
        If OutLabelTypeY_2 = True Then iOrder = iOrder + 1

        For I = 1 To col_Stirrup.H_Sub_Ny
            Dim stirrup As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, Story_ID, I)
            If stirrup.B_Type = 1 Then
                Data_Column_Stirrup_Y_List(Col_ID, Story_ID, I).A_Label = iOrder
                OutLabelTypeY_1 = True
            End If
        Next

        TYPE_1_WHY = iOrder
        If OutLabelTypeY_1 = True Then iOrder = iOrder + 1

        For I = 1 To col_Stirrup.G_Sub_Nx
            Dim stirrup As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, Story_ID, I)
            If stirrup.B_Type = 2 Then
                ' On a square section the X-list stirrups reuse the matching Y-list number. With
                ' all four kinds present, a square section gets 3, 4, 3, 4. The counter still
                ' advances, but no later stirrup uses it.
                Data_Column_Stirrup_X_List(Col_ID, Story_ID, I).A_Label = If(Square AndAlso OutLabelTypeY_2, TYPE_2_WHY, iOrder)
                OutLabelTypeX_2 = True
            End If
        Next

        If OutLabelTypeX_2 = True Then iOrder = iOrder + 1

        For I = 1 To col_Stirrup.G_Sub_Nx
            Dim stirrup As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, Story_ID, I)
            If stirrup.B_Type = 1 Then
                Data_Column_Stirrup_X_List(Col_ID, Story_ID, I).A_Label = If(Square AndAlso OutLabelTypeY_1, TYPE_1_WHY, iOrder)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Draws the stirrups stored in the Y list as horizontal ties (type 2) or closed rectangles
    ''' (type 1). Each is drawn in the section and again in the copy shifted right by SYS_Cx_Max +
    ''' 950, and only the copy gets a label.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Stirrup_X(Col_ID As Integer, GStory_ID As Integer, Xo As Double, Yo As Double)
        Dim Col_Property As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim col_Section As COLUMN_SECTION_INFO = Col_Property.B_Section
        Dim col_Bar As COLUMN_BAR_INFO = Col_Property.C_Bar
        Dim col_Stirrup As COLUMN_STIRRUP_INFO = Col_Property.D_Stirrup

        For I = 1 To col_Stirrup.H_Sub_Ny
            Dim stirrup As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, I)
            If stirrup.B_Type = 2 Then
                Dim IDX1 As Integer = stirrup.C_Bar_ID_1
                ' The opposite bars come from the stored bar index. For example, with nCx = 3, nCy
                ' = 4 and IDX1 = 2: IDX2 = 6 + 8 - 2 - 2 = 10 and IDX3 = 3 + 2 - 1 = 4. The tie
                ' spans from bar 10's X to bar 4's X at bar 10's height.
                Dim IDX2 As Integer = 2 * col_Bar.E_nCx + 2 * col_Bar.F_nCy - 3 - IDX1 + 1
                Dim IDX3 As Integer = col_Bar.E_nCx + IDX1 - 1


                ' Xac dinh vi tri 2 diem NODE
                Dim NCx1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX2).A_X
                Dim NCx2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX3).A_X

                Dim NCy2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX2).B_Y

                Draw_Stirrup_CX(NCx1 + Xo, NCy2 + Yo, NCx2 - NCx1)
                'draw stirrup_Real
                Dim NCx1_Real As Decimal = (NCx1 + Xo + SYS_Cx_Max + 950)

                Draw_Stirrup_CX(NCx1_Real, NCy2 + Yo, NCx2 - NCx1)
                ' The label lies left of the copy: the tick runs from 22 to 72 left of its start,
                ' and the label centre is 62.5 beyond that.
                Add_SoThepc(NCx1_Real - 22 - 50 - 62.5D, NCy2 + Yo, stirrup.A_Label)
                Add_Linec_with_Color(NCx1_Real - 22, NCy2 + Yo, NCx1_Real - 22 - 50, NCy2 + Yo, "LA.TEXT", 1)
            End If
        Next

        For I = 1 To col_Stirrup.H_Sub_Ny
            Dim stirrup As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, I)
            If stirrup.B_Type = 1 Then
                Dim IDX1 As Integer = stirrup.C_Bar_ID_1
                Dim IDX2 As Integer = stirrup.D_Bar_ID_2
                ' A closed inner stirrup uses three bar positions. IDX3 gives its lower-left X and
                ' Y, IDX4 its right X, and IDX5 its top Y. It is labelled at mid-height.
                Dim IDX3 As Integer = 2 * col_Bar.E_nCx + 2 * col_Bar.F_nCy - 3 - IDX2 + 1
                Dim IDX4 As Integer = col_Bar.E_nCx + IDX2 - 1
                Dim IDX5 As Integer = 2 * col_Bar.E_nCx + 2 * col_Bar.F_nCy - 3 - IDX1 + 1

                ' Xac dinh vi tri 5 diem NODE

                Dim NCx1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX3).A_X
                Dim NCx2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX4).A_X
                Dim NCy1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX3).B_Y
                Dim NCy2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX5).B_Y

                Draw_Stirrup_Rectangule(NCx1 + Xo, NCy1 + Yo, NCx2 - NCx1, NCy2 - NCy1)

                Dim NCx1_Real As Decimal = (NCx1 + Xo + SYS_Cx_Max + 950)
                Draw_Stirrup_Rectangule(NCx1_Real, NCy1 + Yo, NCx2 - NCx1, NCy2 - NCy1)
                Add_SoThepc(NCx1_Real - 22 - 50 - 62.5D, NCy1 + Yo + (NCy2 - NCy1) / 2, stirrup.A_Label)
                Add_Linec_with_Color(NCx1_Real - 22, NCy1 + Yo + (NCy2 - NCy1) / 2, NCx1_Real - 22 - 50, NCy1 + Yo + (NCy2 - NCy1) / 2, "LA.TEXT", 1)
                Add_Stickc_with_Layer(NCx1_Real - 22, NCy1 + Yo + (NCy2 - NCy1) / 2, "LA.TEXT")
            End If
        Next

    End Sub

    ''' <summary>
    ''' Draws the stirrups stored in the X list as vertical ties (type 2) or rectangles (type 1), in
    ''' place and in the shifted copy. Labels go above the copy: 22 to 72 above the top bar, with
    ''' the label centre 62.5 higher.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Stirrup_Y(Col_ID As Integer, GStory_ID As Integer, Xo As Double, Yo As Double)
        Dim Col_Property As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim col_Section As COLUMN_SECTION_INFO = Col_Property.B_Section
        Dim col_Bar As COLUMN_BAR_INFO = Col_Property.C_Bar
        Dim col_Stirrup As COLUMN_STIRRUP_INFO = Col_Property.D_Stirrup

        For I = 1 To col_Stirrup.G_Sub_Nx
            Dim stirrup As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, I)
            If stirrup.B_Type = 2 Then
                Dim IDX1 As Integer = stirrup.C_Bar_ID_1
                Dim IDX2 As Integer = IDX1
                ' The partner bar index is 2·nCx + nCy - 1 - IDX1. For example, with nCx = 3, nCy
                ' = 4 and IDX1 = 2 this gives 7; the tie runs vertically at bar 2's X from bar 7's
                ' Y up to bar 2's Y.
                Dim IDX3 As Integer = 2 * col_Bar.E_nCx + col_Bar.F_nCy - 2 - IDX1 + 1

                Dim NCx1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX2).A_X
                Dim NCy2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX3).B_Y
                Dim NCy1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX2).B_Y

                Draw_Stirrup_CY(NCx1 + Xo, NCy2 + Yo, NCy1 - NCy2)
                Dim NCx1_Real As Decimal = (NCx1 + Xo + SYS_Cx_Max + 950)
                Draw_Stirrup_CY(NCx1_Real, NCy2 + Yo, NCy1 - NCy2)
                Add_SoThepc(NCx1_Real, NCy1 + Yo + 22 + 50 + 62.5, stirrup.A_Label)
                Add_Linec_with_Color(NCx1_Real, NCy1 + Yo + 22, NCx1_Real, NCy1 + Yo + 22 + 50, "LA.TEXT", 1)
            End If
        Next

        For I = 1 To col_Stirrup.G_Sub_Nx
            Dim stirrup As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, I)
            If stirrup.B_Type = 1 Then
                Dim IDX1 As Integer = stirrup.C_Bar_ID_1 'thep dau tien
                Dim IDX2 As Integer = stirrup.D_Bar_ID_2 'thep thu 2
                Dim IDX3 As Integer = IDX1
                ' The rectangle is spanned by bar IDX1 (top-left), bar IDX2 (right X) and the
                ' partner bar of IDX1 (bottom Y). The label is centred over its width.
                Dim IDX4 As Integer = 2 * col_Bar.E_nCx + col_Bar.F_nCy - 2 - IDX1 + 1
                Dim IDX5 As Integer = IDX2

                'CAP TOA DO DE XAC DINH VI TRI 4 CAP NODE
                Dim NCx1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX3).A_X
                Dim NCx2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX5).A_X
                Dim NCy2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX4).B_Y
                Dim NCy1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, IDX3).B_Y

                Draw_Stirrup_Rectangule(NCx1 + Xo, NCy2 + Yo, NCx2 - NCx1, NCy1 - NCy2)
                Dim NCx1_Real As Decimal = (NCx1 + Xo + SYS_Cx_Max + 950)
                Draw_Stirrup_Rectangule(NCx1_Real, NCy2 + Yo, NCx2 - NCx1, NCy1 - NCy2)
                Add_SoThepc(NCx1_Real + (NCx2 - NCx1) / 2, NCy1 + Yo + 22 + 50 + 62.5, stirrup.A_Label)
                Add_Linec_with_Color(NCx1_Real + (NCx2 - NCx1) / 2, NCy1 + Yo + 22, NCx1_Real + (NCx2 - NCx1) / 2, NCy1 + Yo + 22 + 50, "LA.TEXT", 1)
                Add_Stickc_with_Layer(NCx1_Real + (NCx2 - NCx1) / 2, NCy1 + Yo + 22, "LA.TEXT")
            End If

        Next
    End Sub


    ''' <summary>
    ''' Writes the stirrup callouts stacked on the left of a section whose lower-left corner is (Xo,
    ''' Yo). Leaders run from X1 = Xo - 375, and label bubbles sit 62.5 further left. It covers the
    ''' perimeter stirrup, the first Y-list tie, Y-list closed stirrups, the first X-list tie and
    ''' X-list closed stirrups, in that order.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Ghi_Chu_Cot_Dai(Col_ID As Integer, GStory_ID As Integer, Xo As Double, Yo As Double, stt_thepdai As String)

        Dim Xo1 As Double = Xo + 25
        Dim Cb1 As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim Cb2 As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy

        Dim StepX, StepY, Nx, Ny, YMax, Y1, X1, X2, X3, ThepDai_Strnum, ThepDai_Strnum1, ThepDai_Strnum2, Yi, Xi As Double
        Dim ThepPhu_StrNum, StrPos1 As String


        ' Xác định khoảng cách giữa 2 thanh thep
        ' Hay tính khoảng cách giữa 2 thanh thép theo StepX hoặc StepY
        ' I=1  Tại Tâm của thanh thép dọc dầu tiên
        Nx = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 50 - 44) / (Cb1 - 1)
        ' Bar pitch is (section size - 94) / (bars - 1). For example, Cx = 400 with 3 bars gives
        ' 153. F_nCy is 0 for circular sections, but this routine is only called on the
        ' rectangular path.
        Ny = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 50 - 44) / (Cb2 - 1)


        ' Xác định các thông số của Ghi Chú
        ThepDai_Strnum = Int(125 / Ny) + 1  'SL Thép dọc ghi chú
        StepY = ThepDai_Strnum * Ny 'bước nhảy ghi chú
        YMax = 0 'tọa độ y  cao nhất cần vẽ ghi....
        ' Despite its name, Xi holds a Y coordinate here: half a pitch above the first bar row.
        ' The perimeter-stirrup callout is drawn 197 below it, and later callouts climb from it by
        ' StepY.
        Xi = Yo + 25 + 22 + Ny / 2

        X1 = (Xo1 - 400)
        X2 = X1 - 62.5
        ' X3 is the X where leaders for closed inner stirrups drop. It is 2.5 pitches right of the
        ' first bar centre when there are more than 2 bars across, otherwise half a pitch left of
        ' it.
        X3 = Xo + 25 + 22 + (If(Cb1 > 2, 2.5 * Nx, -0.5 * Nx))

        ' Xác định SỐ LƯỢNG THÉP DỌC LÒNG vẽ ghi chú
        Dim ThepPhu_Fi As Integer
        ThepPhu_Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
        ' %%c is AutoCAD's diameter symbol code. The text is diameter, SYS_Symbol_A, then the two
        ' spacings read through Regs.Get (default 100), the second in brackets.
        ThepPhu_StrNum = "%%c" & ThepPhu_Fi &
                              SYS_Symbol_A & Regs.Get("ByDemands\NT\TKC", "aGiuaCot", 100, Nothing) & "(" & Regs.Get("ByDemands\NT\TKC", "aDauCot", 100, Nothing) & ")"


        ' The perimeter-stirrup leader drops 150 in from the inner face on sections wider than
        ' 250, otherwise at mid-width. For example, Cx = 200 gives 75.
        Dim Thep_Cao_Cot_Temp As Double = If(Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx > 250, 150, 0.5 * Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 25)

        Add_SoThepc(X2, Xi - 197, stt_thepdai)
        Add_Linec(X1, Xi - 197, Xo1 + Thep_Cao_Cot_Temp, Xi - 197, "LA.KHAC")
        Add_Linec(Xo1 + Thep_Cao_Cot_Temp, Xi - 197, Xo1 + Thep_Cao_Cot_Temp, Yo + 25, "LA.KHAC")
        Add_Stickc(Xo1 + Thep_Cao_Cot_Temp, Yo + 25)
        Add_Text_L_SMTextc_with_Layer(X1 + 15, Xi + 20 - 197, ThepPhu_StrNum, "LA.TEXT")


        ' Only the first Y-list tie is called out (Exit For), which is enough because all such
        ' ties share one label. The leader ends on the bar row selected by its C_Bar_ID_1, counted
        ' down from the top row, 22 below that row.
        For I = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim ThepPhu As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, I)
            If ThepPhu.B_Type = 2 Then
                Xi = Xi + StepY
                Yi = Yo + 25 + 22 + (Cb2 - 1) * Ny - (ThepPhu.C_Bar_ID_1 - 1) * Ny - 22
                Add_SoThepc(X2, Xi, ThepPhu.A_Label)
                Add_Linec(X1, Xi, X3 + Nx, Xi, "LA.KHAC")
                Add_Linec(X3 + Nx, Xi, X3 + Nx, Yi, "LA.KHAC")
                Add_Stickc(X3 + Nx, Yi)
                ThepPhu_Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                ThepPhu_StrNum = "%%c" & ThepPhu_Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(X1 + 15, Xi + 20, ThepPhu_StrNum, "LA.TEXT")
                Exit For
            End If
        Next

        Dim ArrayList_Thep_Dai_y As New ArrayList

        ' Tìm ray THÉP DỌC PHỤ,vẽ ghi chú trên mặt cắt
        For I = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim ThepPhu As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, I)
            If ThepPhu.B_Type = 1 Then
                Yi = Yo + 25 + 22 + (Cb2 - 1) * Ny - (ThepPhu.D_Bar_ID_2 - 1) * Ny - 22
                ArrayList_Thep_Dai_y.Add(Yi)
                Add_Stickc(X3, Yi)
                ThepDai_Strnum = ThepPhu.A_Label
            End If
        Next

        ' Vẽ đường ghi - chú cho loại thép dọc phụ này

        If ArrayList_Thep_Dai_y.Count > 0 Then
            Xi = Xi + StepY
            Add_SoThepc(X2, Xi, ThepDai_Strnum)
            Add_Linec(X1, Xi, X3, Xi, "LA.KHAC")
            ' The vertical leader joins the callout row and the ticks. It runs from the callout to
            ' the far tick when the callout lies above the first one, or to the first tick when it
            ' lies below the last. Otherwise it spans first to last.
            If ArrayList_Thep_Dai_y.Count = 1 Then
                Add_Linec(X3, Xi, X3, ArrayList_Thep_Dai_y(0), "LA.KHAC")
            Else
                If (Xi > ArrayList_Thep_Dai_y(0)) Then 'nếu ghi chú ở trên
                    Add_Linec(X3, Xi, X3, ArrayList_Thep_Dai_y(ArrayList_Thep_Dai_y.Count - 1), "LA.KHAC")
                Else
                    If Xi < ArrayList_Thep_Dai_y(ArrayList_Thep_Dai_y.Count - 1) Then 'nếu ghi chú ở dưới
                        Add_Linec(X3, Xi, X3, ArrayList_Thep_Dai_y(0), "LA.KHAC")
                    Else
                        Add_Linec(X3, ArrayList_Thep_Dai_y(0), X3, ArrayList_Thep_Dai_y(ArrayList_Thep_Dai_y.Count - 1), "LA.KHAC")
                    End If
                End If
            End If
            ThepPhu_Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            ThepPhu_StrNum = "%%c" & ThepPhu_Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(X1 + 15, Xi + 20, ThepPhu_StrNum, "LA.TEXT")
        End If


        ' XÁC ĐỊNH CÁC THÔNG SỐ GHI CHÚ THÉP DỌC LÒNG CỦA CHIỀU RỘNG

        Yi = Yo + 25 + 22 + (Cb2 - 1) * Ny - Ny / 2

        For I = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim ThepPhu As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, I)
            If ThepPhu.B_Type = 2 Then
                Xi = Xo + 25 + 22 + (ThepPhu.C_Bar_ID_1 - 1) * Nx + 22
                Add_SoThepc(X2, Yi, ThepPhu.A_Label)
                Add_Linec(X1, Yi, Xi, Yi, "LA.KHAC")
                Add_Stickc(Xi, Yi)
                ThepPhu_Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                ThepPhu_StrNum = "%%c" & ThepPhu_Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(X1 + 15, Yi + 20, ThepPhu_StrNum, "LA.TEXT")
                Yi = Yi - StepY
                Exit For
            End If
        Next


        Dim ArrayList_Thep_Dai_x As New ArrayList

        ' Tìm ray THÉP DỌC PHỤ theo x, vẽ ghi chú trên mặt cắt
        For I = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim ThepPhu As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, I)
            If ThepPhu.B_Type = 1 Then
                ' Closed X-list stirrups are ticked 22 left of their first bar's X. The horizontal
                ' leader stops at the last tick found.
                Xi = Xo + 25 + 22 + (ThepPhu.C_Bar_ID_1 - 1) * Nx - 22
                ArrayList_Thep_Dai_x.Add(Xi)
                Add_Stickc(Xi, Yi)
                ThepDai_Strnum = ThepPhu.A_Label
            End If
        Next

        ' Vẽ đường ghi - chú cho loại thép dọc phụ này

        If ArrayList_Thep_Dai_x.Count > 0 Then
            Add_SoThepc(X2, Yi, ThepDai_Strnum)
            Add_Linec(X1, Yi, ArrayList_Thep_Dai_x(ArrayList_Thep_Dai_x.Count - 1), Yi, "LA.KHAC")
            ThepPhu_Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            ThepPhu_StrNum = "%%c" & ThepPhu_Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(X1 + 15, Yi + 20, ThepPhu_StrNum, "LA.TEXT")

        End If


    End Sub

    ''' <summary>
    ''' Writes the main-bar callouts for a section whose lower-left corner is (Xo, Yo). Label "1"
    ''' sits 100 above the top face, and "1A" sits 75 higher when a secondary diameter is used.
    ''' Rectangles get slanted leaders to fixed bar positions. Circles use the pos list from
    ''' Draw_Column_Type3_Section_SNode and also get the mirrored stirrup callout "2".
    ''' </summary>
    Sub Draw_Column_Type3_Section_Ghi_Chu_Thep_Chinh(Col_ID As Integer, GStory_ID As Integer, Xo As Double, Yo As Double, Optional pos As List(Of POSITION_INFO) = Nothing)

        Dim Xo1 As Double = Xo + 25
        Dim Cb1 As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim Cb2 As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy

        Dim Nx As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 50 - 44) / (Cb1 - 1)
        Dim Ny As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 50 - 44) / (Cb2 - 1)
        Dim khoang_cach_goc_cot_frame As Decimal = 100
        Dim khoang_cach_ghi_chu As Decimal = 75
        Dim khoang_cach_cao_do_cot As Decimal = 250
        Dim Yi As Double = Yo + Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy + khoang_cach_goc_cot_frame
        Dim X1 As Double = (Xo1 - 400)
        Dim X2 As Double = X1 - 62.5
        ' X3 is where the "1A" bubble goes. For Nx = 153 it is Xo + 47 + 459 - 87.5 + 250 + 62.5 =
        ' Xo + 731.
        Dim X3 As Double = Xo + 25 + 22 + 3 * Nx - 0.5 * (khoang_cach_goc_cot_frame + khoang_cach_ghi_chu) + khoang_cach_cao_do_cot + 62.5

        'DRAW SO THEP DAI

        Dim col_Bar As COLUMN_BAR_INFO = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar
        Dim Fi_Main As Integer = col_Bar.B_Fi_Main
        Dim Fi_Sub As Integer = col_Bar.C_Fi_Sub


        ' Xác định hệ số để vẽ mũi tên chỉ ghi chú

        Dim A As Double
        Dim B As Double


        ' Chọn vẽ ghi chú thép     _______________________

        A = (khoang_cach_goc_cot_frame + 25 + 22)

        If F_Rectangle(Col_ID) Then
            Add_SoThepc(X2, Yi, "1")
            If col_Bar.E_nCx > 2 Then
                ' With more than 2 bars across, leaders reach the corner bar and the bar 2 pitches
                ' in; otherwise only the corner bar.
                Add_Linec(X1, Yi, Xo1 + 22 + 25 - 0.5 * A + 2 * Nx, Yi, "LA.KHAC")
                Add_Linec(Xo1 + 22 + 25 - 0.5 * A, Yi, Xo1 + 25 + 22, Yi - khoang_cach_goc_cot_frame - 25 - 22, "LA.KHAC")
                Add_Linec(Xo1 + 25 - 0.5 * A + 22 + 2 * Nx, Yi, Xo1 + 25 + 22 + 2 * Nx, Yi - khoang_cach_goc_cot_frame - 25 - 22, "LA.KHAC")
            Else
                Add_Linec(X1, Yi, Xo1 + 22 + 25 - 0.5 * A, Yi, "LA.KHAC")
                Add_Linec(Xo1 + 22 + 25 - 0.5 * A, Yi, Xo1 + 25 + 22, Yi - khoang_cach_goc_cot_frame - 25 - 22, "LA.KHAC")
            End If
            If Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub Then
                A = (khoang_cach_goc_cot_frame + 25 + 22 + khoang_cach_ghi_chu)
                Add_SoThepc(X3, Yi + khoang_cach_ghi_chu, "1A")
                Add_Linec(X2 + 62.5, Yi + khoang_cach_ghi_chu, Xo1 + 25 + 22 + Nx - 0.5 * A, Yi + khoang_cach_ghi_chu, "LA.KHAC")
                Add_Linec(Xo1 + 25 + 22 + Nx - 0.5 * A, Yi + khoang_cach_ghi_chu, Xo1 + 22 + 25 + Nx, Yi - khoang_cach_goc_cot_frame - 25 - 22, "LA.KHAC")
                ' The "1A" leaders go to the bar 1 pitch in, and to the bar 3 pitches in when
                ' there are more than 3 bars across.
                If col_Bar.E_nCx > 3 Then
                    Add_Linec(Xo1 + 22 + 25 + 3 * Nx - 0.5 * A, Yi + khoang_cach_ghi_chu, Xo1 + 22 + 25 + 3 * Nx, Yi - khoang_cach_goc_cot_frame - 25 - 22, "LA.KHAC")
                End If
            End If
            Dim DATA_Column As DATA_COLUMN_INFO = Data_Column_List(Col_ID)
            Dim NS1 As Integer = col_Bar.NS1(Col_ID)
            ' NS1 counts main-diameter bars; without a secondary diameter every bar is main, so
            ' the total count is used.
            If Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub = False Then NS1 = col_Bar.G_Tong_So_Luong_Thep(Col_ID)

            Dim CURR_TEXT As String = NS1 & "%%c" & Fi_Main
            Add_Text_L_SMTextc_with_Layer(X1 + 15, Yi + 20, CURR_TEXT, "LA.TEXT")

            If Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub Then
                If col_Bar.D_Fi_Use_Sub Then CURR_TEXT = col_Bar.NS2(Col_ID) & "%%c" & Fi_Sub
                Add_Text_L_SMTextc_with_Layer(X3 + 15, Yi + 20 + khoang_cach_ghi_chu, CURR_TEXT, "LA.TEXT")
            End If
        Else


            'vẽ ghi chú tròn
            Add_SoThepc(X2, Yi, "1")
            Dim PosStirrupIndex As Integer = -1
            ' When bars alternate between two diameters, same-size neighbours in pos are 2 apart.
            ' Buoc_Nhay is therefore 2, so the second leader lands on another main bar.
            Dim Buoc_Nhay As Integer = If(Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub, 2, 1)

            If col_Bar.E_nCx > 2 Then
                Add_Linec(Xo + 25 - 400, Yi, Xo + 25 + 22 - 0.5 * A + 2 * Nx - 100, Yi, "LA.KHAC")
                If pos Is Nothing = False AndAlso pos.Count > 1 Then
                    ' Sorts all bar positions by distance to the leader's end point and takes the
                    ' nearest. Its list index then drives the neighbour leaders below.
                    Dim LC2 As POSITION_INFO = (From st As POSITION_INFO In pos
                           Order By (New Point3d(Xo + 25 + 22 - 0.5 * A + 2 * Nx, Yi, 0)).DistanceTo(st.ToPoint3d())).FirstOrDefault

                    Add_Linec(LC2.A_X, LC2.B_Y, Xo + 25 + 22 - 0.5 * A + 2 * Nx - 100, Yi, "LA.KHAC")
                    PosStirrupIndex = pos.IndexOf(LC2)
                    ' The second leader goes to the bar Buoc_Nhay further along the list, or
                    ' Buoc_Nhay back when that would run past the end.
                    If PosStirrupIndex < pos.Count - Buoc_Nhay Then
                        Add_Linec(pos(PosStirrupIndex + Buoc_Nhay).A_X, pos(PosStirrupIndex + Buoc_Nhay).B_Y, Xo + 25 + 22 - 0.5 * A + 2 * Nx - 100, Yi, "LA.KHAC")
                    ElseIf PosStirrupIndex > Buoc_Nhay Then
                        Add_Linec(pos(PosStirrupIndex - Buoc_Nhay).A_X, pos(PosStirrupIndex - Buoc_Nhay).B_Y, Xo + 25 + 22 - 0.5 * A + 2 * Nx - 100, Yi, "LA.KHAC")
                    End If
                End If
            End If
            If Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub Then

                Add_SoThepc(X2, Yi - 200, "1A")
                Add_Linec(Xo + 25 - 400, Yi - 200, Xo + 25 + 22 - 0.5 * A + 2 * Nx - 100, Yi - 200, "LA.KHAC")
                ' "1A" leaders go to the bars 1 and 3 after the nearest main bar, each only if
                ' that index exists in pos.
                If PosStirrupIndex < pos.Count - 1 Then Add_Linec(pos(PosStirrupIndex + 1).A_X, pos(PosStirrupIndex + 1).B_Y, Xo + 25 + 22 - 0.5 * A + 2 * Nx - 100, Yi - 200, "LA.KHAC")

                If PosStirrupIndex < pos.Count - 3 Then Add_Linec(pos(PosStirrupIndex + 3).A_X, pos(PosStirrupIndex + 3).B_Y, Xo + 25 + 22 - 0.5 * A + 2 * Nx - 100, Yi - 200, "LA.KHAC")
            Else
                ' Without a secondary diameter, extra leaders go 2 ahead and 1 back, or 3 ahead
                ' when the nearest bar is the first in the list.
                If PosStirrupIndex < pos.Count - 2 Then Add_Linec(pos(PosStirrupIndex + 2).A_X, pos(PosStirrupIndex + 2).B_Y, Xo + 25 + 22 - 0.5 * A + 2 * Nx - 100, Yi, "LA.KHAC")
                If PosStirrupIndex > 0 Then
                    Add_Linec(pos(PosStirrupIndex - 1).A_X, pos(PosStirrupIndex - 1).B_Y, Xo + 25 + 22 - 0.5 * A + 2 * Nx - 100, Yi, "LA.KHAC")
                Else
                    If PosStirrupIndex < pos.Count - 3 Then Add_Linec(pos(PosStirrupIndex + 3).A_X, pos(PosStirrupIndex + 3).B_Y, Xo + 25 + 22 - 0.5 * A + 2 * Nx - 100, Yi, "LA.KHAC")
                End If
            End If


            Dim DATA_Column As DATA_COLUMN_INFO = Data_Column_List(Col_ID)
            Dim NS1 As Integer = col_Bar.NS1(Col_ID)
            If Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub = False Then NS1 = col_Bar.G_Tong_So_Luong_Thep(Col_ID)


            Dim CURR_TEXT As String = NS1 & "%%c" & Fi_Main

            Add_Text_L_SMTextc_with_Layer(X1 + 15, Yi + 20, CURR_TEXT, "LA.TEXT")


            If Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub Then
                If col_Bar.D_Fi_Use_Sub Then CURR_TEXT = col_Bar.NS2(Col_ID) & "%%c" & Fi_Sub
                Add_Text_L_SMTextc_with_Layer(X1 + 15, Yi + 20 - 200, CURR_TEXT, "LA.TEXT")
            End If


            'draw_leader_circle
            Dim Cstri As Double = 25
            Dim Column As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
            Dim Sec As COLUMN_SECTION_INFO = Column.B_Section

            ' (Xo, Yo) is the lower-left corner and Cy was set equal to Cx earlier, so Xo + Cx/2
            ' and Yo + Cx/2 give the section centre. The circle has the stirrup radius and is used
            ' here only for geometry queries.
            Dim resCircle As New Circle(New Point3d(Xo + Sec.A_Cx * 1 / 2, Yo + Sec.A_Cx * 1 / 2, 0), Vector3d.ZAxis, 1 / 2 * Sec.A_Cx - Cstri)
            Dim LC As New Point3d(X2, Yi, 0)
            ' Mirroring about the vertical line through the centre maps x to 2·cx - x while
            ' keeping Yi. For example, with the centre at x = 1000, X2 = 500 becomes 1500, so the
            ' "2" callout sits on the right side.
            Dim LocCircle As Point3d = LC.TransformBy(Matrix3d.Mirroring(New Line3d(resCircle.Center, New Point3d(resCircle.Center.X, resCircle.Center.Y + 10000, 0))))
            Add_SoThepc(LocCircle.X, Yi, "2")
            Dim LC1 As New Line(New Point3d(Xo + 25 - 400, Yi, 0), New Point3d(Xo + 25 + 22 - 0.5 * A + 2 * Nx - 100, Yi, 0))
            LC1.TransformBy(Matrix3d.Mirroring(New Line3d(resCircle.Center, New Point3d(resCircle.Center.X, resCircle.Center.Y + 10000, 0))))
            ' The mirrored leader is shortened by 120 at its inner end, leaving room for the text
            ' drawn at LC1.EndPoint.X - 110.
            Add_Linec(LC1.StartPoint.X, Yi, LC1.EndPoint.X - 120, Yi, "LA.KHAC")

            Dim NearestStirrup As POSITION_INFO = (From st As POSITION_INFO In pos
                                                   Order By LC1.EndPoint.DistanceTo(st.ToPoint3d())).FirstOrDefault
            PosStirrupIndex = pos.IndexOf(NearestStirrup)
            Dim PosstirrUp As Autodesk.AutoCAD.Geometry.Point3d = (resCircle.GetClosestPointTo(NearestStirrup.ToPoint3d(), True))
            ' The condition is False only when the nearest index is at most 1 and also at least
            ' pos.Count - 1, which needs a list of one or two bars. Otherwise the arrow aims at
            ' the midpoint between the nearest bar and a neighbour, projected onto the stirrup
            ' circle. The neighbour is 2 back, 1 back at index 2, or 1 ahead.
            If Not PosStirrupIndex <= 1 OrElse Not PosStirrupIndex >= pos.Count - 1 Then
                PosstirrUp = (resCircle.GetClosestPointTo(MidPointTo(NearestStirrup.ToPoint3d(), If(PosStirrupIndex > 1, pos(PosStirrupIndex - If(PosStirrupIndex > 2, 2, 1)).ToPoint3d(), pos(PosStirrupIndex + 1).ToPoint3d())), True))
            End If
            Add_Linec(PosstirrUp.X, PosstirrUp.Y, LC1.EndPoint.X - 120, Yi, "LA.KHAC")
            Add_Stickc(PosstirrUp.X, PosstirrUp.Y)
            Dim Fi_Stirup As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
            CURR_TEXT = "%%c" & Fi_Stirup & SYS_Symbol_A & Regs.Get("ByDemands\NT\TKC", "aGiuaCot", 100, Nothing) & "(" & Regs.Get("ByDemands\NT\TKC", "aDauCot", 100, Nothing) & ")" 'ADD NHU CAU (THEP DAI GHI CHU)
            Add_Text_L_SMTextc_with_Layer(LC1.EndPoint.X - 110, Yi + 20, CURR_TEXT, "LA.TEXT")
        End If

    End Sub

    ''' <summary>
    ''' Returns the component-wise average of two points.
    ''' </summary>
    Function MidPointTo(p1 As Point3d, p2 As Point3d) As Point3d
        Dim p As New Point3d(0.5 * (p1.X + p2.X), 0.5 * (p1.Y + p2.Y), 0.5 * (p1.Z + p2.Z))
        Return p
    End Function

    ''' <summary>
    ''' Draws a 1500 × 400 legend box ending at the cell's bottom-right corner. It has a
    ''' longitudinal-bar row (Y 200–400) and a main-stirrup row (Y 0–200). Captions start 100 in
    ''' from the left, and values are centred 375 from the right edge in the right half, X - 750 to
    ''' X.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Ghi_Chu_Goc_Frame(Col_ID As Integer, Story_ID As Integer, Xo As Decimal, Yo As Decimal)
        Add_Linec_with_Color(Xo - 1500, Yo + 400, Xo, Yo + 400, "LA.KHAC", 251)
        Add_Linec(Xo - 1500, Yo + 200, Xo, Yo + 200, "LA.KHAC")
        Add_Linec_with_Color(Xo - 1500, Yo, Xo - 1500, Yo + 400, "LA.KHAC", 251)
        Add_Linec(Xo - 750, Yo, Xo - 750, Yo + 400, "LA.KHAC")
        Add_Text_L_SMTextc_with_Layer(Xo - 1500 + 100, Yo + 200 + 50, "THÉP DỌC", "LA.TC")
        Add_Text_L_SMTextc_with_Layer(Xo - 1500 + 100, Yo + 50, "THÉP ĐAI CHÍNH", "LA.TC")

        Dim TEXT As String
        Dim Data_Column_Property As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        If Data_Column_Property.C_Bar.D_Fi_Use_Sub Then
            ' With a secondary diameter both counts are listed, joined by " + "; otherwise the
            ' total bar count and the main diameter are shown.
            TEXT = Data_Column_Property.C_Bar.NS1(Col_ID) & "%%c" & Data_Column_Property.C_Bar.B_Fi_Main & " + " & Data_Column_Property.C_Bar.NS2(Col_ID) & "%%c" & Data_Column_Property.C_Bar.C_Fi_Sub
        Else
            TEXT = Data_Column_Property.C_Bar.G_Tong_So_Luong_Thep(Col_ID) & "%%c" & Data_Column_Property.C_Bar.B_Fi_Main
        End If
        Add_Text_M_SMText_with_Layer(Xo - 375, Yo + 200 + 50, TEXT, "LA.TEXT")
        TEXT = "%%c" & Data_Column_Property.D_Stirrup.A_Fi_Main
        Add_Text_M_SMText_with_Layer(Xo - 375, Yo + 50, TEXT, "LA.TEXT")
    End Sub

End Module
End Namespace
