' Draws column reinforcement in AutoCAD from the shared column, story and stirrup globals, then
' builds the steel schedule. Draw_Column_Type1_Ex lays columns and story groups out as framed
' tables of cross sections split into pages. Draw_Column_Type2_Ex draws one frame with a bar
' elevation per story plus the sections. Both call Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat first to
' size the cells, then Column_Thong_Ke_Collected refills Thong_ke_thep_cot before
' Draw_Column_Thong_Ke draws it. The stirrup shapes are point lists passed to Add_PLinec, and the
' marks that Draw_Column_Type1_Section_Stirrup_Named writes into the stirrup lists are read by the
' note, drawing and schedule routines.
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.mdl2
Imports vallavan.mdl_setup_vallavan
Imports vallavan.mdl4
Imports vallavan.mdl6

''' <summary>
''' Every routine is a Sub and returns nothing; results travel through module-level globals such as
''' SYS_Cx_Max, SYS_Frame_Cx, SYS_Frame_Cy, the stirrup lists and Thong_ke_thep_cot, so the call
''' order set by the two entry points matters.
''' </summary>
Module mdl1
    ''' <summary>
    ''' Builds a rounded rectangular tie: the box (X, Y, B, H) grown by TR on every side, with each
    ''' corner a quarter circle of radius BV. It visits the bottom-left, top-left, top-right and
    ''' bottom-right corners, then repeats the first point so the outline closes. Example: with X =
    ''' 0, B = 300 and TR = 10, the left edge is at x = -10 and the right edge at x = 310, and each
    ''' arc centre sits BV in from both edges of its corner.
    ''' </summary>
    Public Sub Draw_Stirrup_Rectangule(X As Double, Y As Double, B As Double, H As Double)
        Dim Arr6 As New ArrayList, BV As Double = bv_thep, TR As Double = SYS_Bar_Ao2c, Px As Double, Py As Double, Xi As Double, Yi As Double
        ' Centre of the bottom-left arc, one BV up and right from the grown corner (X - TR, Y -
        ' TR), so the arc touches both the bottom edge and the left edge.
        Xi = X - TR + BV : Yi = Y - TR + BV
        ' The offsets (0,1), (0.5,0.866), (0.866,0.5) and (1,0) lie on a unit circle, so these
        ' four points step round the corner in 30-degree increments, from the bottom tangent point
        ' to the left tangent point.
        Px = Xi - 0 * BV : Py = Yi - 1 * BV : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0.5 * BV : Py = Yi - 0.866 * BV : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0.866 * BV : Py = Yi - 0.5 * BV : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 1 * BV : Py = Yi - 0 * BV : Arr6.Add(New Point2d(Px, Py))

        ' Centre of the top-left arc. The straight left edge is the jump from the previous point
        ' to the first point here, and this arc runs from the left tangent point to the top
        ' tangent point.
        Xi = X - TR + BV : Yi = Y + H + TR - BV
        Px = Xi - 1 * BV : Py = Yi + 0 * BV : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0.866 * BV : Py = Yi + 0.5 * BV : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0.5 * BV : Py = Yi + 0.866 * BV : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0 * BV : Py = Yi + 1 * BV : Arr6.Add(New Point2d(Px, Py))

        ' Centre of the top-right arc, mirrored in x. The points run from the top tangent point to
        ' the right tangent point.
        Xi = X + B + TR - BV : Yi = Y + H + TR - BV 'Xác định Điểm B xong;
        Px = Xi + 0 * BV : Py = Yi + 1 * BV : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0.5 * BV : Py = Yi + 0.866 * BV : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0.866 * BV : Py = Yi + 0.5 * BV : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 1 * BV : Py = Yi + 0 * BV : Arr6.Add(New Point2d(Px, Py))

        ' Centre of the bottom-right arc. It ends on the bottom tangent point, so the straight
        ' bottom edge leads back toward the start.
        Xi = X + B + TR - BV : Yi = Y - TR + BV 'Xác định Điểm C xong;
        Px = Xi + 1 * BV : Py = Yi - 0 * BV : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0.866 * BV : Py = Yi - 0.5 * BV : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0.5 * BV : Py = Yi - 0.866 * BV : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0 * BV : Py = Yi - 1 * BV : Arr6.Add(New Point2d(Px, Py))

        ' Re-adds the very first point so the polyline ends where it began and the loop is closed.
        Xi = X - TR + BV : Yi = Y - TR + BV 'Xác định Điểm A xong;
        Px = Xi - 0 * BV : Py = Yi - 1 * BV : Arr6.Add(New Point2d(Px, Py))

        ' Callers pass the box already shrunk by TR, because the outline grows it back by TR.
        Add_PLinec(Arr6, LA_TD)
    End Sub
    ''' <summary>
    ''' Draws a straight open tie from (X, Y) to (X + B, Y) as a band of half-width TR wrapped round
    ''' both end bars. It starts on the top line at X + TR, runs a half circle round the left end,
    ''' along the bottom line and round the right end, then stops on the top line at X + B - TR. The
    ''' top is therefore drawn only over the two short tails. With B = 200 and TR = 10 it is open
    ''' from X + 10 to X + 190.
    ''' </summary>
    Public Sub Draw_Stirrup_CX(X As Double, Y As Double, B As Double)
        Dim Arr6 As New ArrayList, BV As Double = bv_thep, TR As Double = SYS_Bar_Ao2c, Px As Double, Py As Double, Xi As Double, Yi As Double
        Xi = X : Yi = Y
        ' Left tail: one TR to the right of the left centre, on the top line.
        Px = Xi + 1 * TR : Py = Yi + 1 * TR : Arr6.Add(New Point2d(Px, Py))
        ' These seven points trace the left half circle from its top, through its leftmost point,
        ' to its bottom, using the same 30-degree offsets as the rectangular tie but with radius
        ' TR.
        Px = Xi - 0 * TR : Py = Yi + 1 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0.5 * TR : Py = Yi + 0.866 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0.866 * TR : Py = Yi + 0.5 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 1 * TR : Py = Yi + 0 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0.866 * TR : Py = Yi - 0.5 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0.5 * TR : Py = Yi - 0.866 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0 * TR : Py = Yi - 1 * TR : Arr6.Add(New Point2d(Px, Py))

        ' Switches to the right-end centre. The jump from the previous point to the next one is
        ' the straight bottom line, of length B.
        Xi = X + B : Yi = Y
        Px = Xi + 0 * TR : Py = Yi - 1 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0.5 * TR : Py = Yi - 0.866 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0.866 * TR : Py = Yi - 0.5 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 1 * TR : Py = Yi - 0 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0.866 * TR : Py = Yi + 0.5 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0.5 * TR : Py = Yi + 0.866 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0 * TR : Py = Yi + 1 * TR : Arr6.Add(New Point2d(Px, Py))

        ' Right tail: one TR to the left of the right centre, on the top line, which leaves the
        ' gap between the two tails.
        Px = Xi - 1 * TR : Py = Yi + 1 * TR : Arr6.Add(New Point2d(Px, Py))

        ' Goes on layer LA_TC, while the closed rectangular tie goes on LA_TD.
        Add_PLinec(Arr6, LA_TC)
    End Sub
    ''' <summary>
    ''' Vertical counterpart of Draw_Stirrup_CX, for a tie from (X, Y) up to (X, Y + H). It starts
    ''' on the left line at Y + TR, goes round the bottom end, up the right line and round the top
    ''' end, then stops on the left line at Y + H - TR. The left side is open between those two
    ''' heights.
    ''' </summary>
    Public Sub Draw_Stirrup_CY(X As Double, Y As Double, H As Double)
        Dim Arr6 As New ArrayList, TR As Double = SYS_Bar_Ao2c, Px As Double, Py As Double, Xi As Double, Yi As Double
        Xi = X : Yi = Y
        Px = Xi - 1 * TR : Py = Yi + 1 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 1 * TR : Py = Yi - 0 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0.866 * TR : Py = Yi - 0.5 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0.5 * TR : Py = Yi - 0.866 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0 * TR : Py = Yi - 1 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0.5 * TR : Py = Yi - 0.866 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0.866 * TR : Py = Yi - 0.5 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 1 * TR : Py = Yi - 0 * TR : Arr6.Add(New Point2d(Px, Py))

        Xi = X : Yi = Y + H
        Px = Xi + 1 * TR : Py = Yi + 0 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0.866 * TR : Py = Yi + 0.5 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0.5 * TR : Py = Yi + 0.866 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi + 0 * TR : Py = Yi + 1 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0.5 * TR : Py = Yi + 0.866 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 0.866 * TR : Py = Yi + 0.5 * TR : Arr6.Add(New Point2d(Px, Py))
        Px = Xi - 1 * TR : Py = Yi + 0 * TR : Arr6.Add(New Point2d(Px, Py))
        ' Upper tail: one TR below the top centre, on the left line.
        Px = Xi - 1 * TR : Py = Yi - 1 * TR : Arr6.Add(New Point2d(Px, Py))

        Add_PLinec(Arr6, LA_TC)
    End Sub

    ''' <summary>
    ''' Draws one bar group in elevation for a story that has a story above it, then its leader and
    ''' label. The bar rises 25 left of X, cranks over a height of 75 to reach X, and continues up
    ''' to the crank height of the story above. Lengths given in bar diameters become drawing units
    ''' through * 25 / SYS_Ti_Le_Mat_Dung. Nhom = 2 doubles the crank height and raises the start
    ''' point, so the two groups are staggered.
    ''' </summary>
    Public Sub Draw_Thep_Mat_Dung_Tang_Dien_Hinh(X As Decimal, Y_bot As Decimal, Y_top As Decimal, n1%, Fi1%, Fi2%, Nhom%)
        Dim A_Bar As Int32 = 30
        If Nhom = 2 Then A_Bar = 60
        ' Crank height: A_Bar diameters above the story bottom. Example with Fi1 = 20 and
        ' SYS_Ti_Le_Mat_Dung = 50: group 1 cranks at 30 * 20 * 25 / 50 = 300 above Y_bot, and
        ' group 2 at 600.
        Dim _6p As Decimal = Y_bot + A_Bar * Fi1 * 25 / SYS_Ti_Le_Mat_Dung
        ' The top end uses Fi2 and is measured from Y_top with the same formula, so it meets the
        ' crank height that the next story's call computes for the same group when it is given
        ' that diameter as Fi1.
        Dim _6p2 As Decimal = Y_top + A_Bar * Fi2 * 25 / SYS_Ti_Le_Mat_Dung
        ' The crank passes through two intermediate points, from 12.5 below _6p to 62.5 above it,
        ' and shifts the bar 25 to the right.
        Dim _6p3 As Decimal = _6p - 12.5
        Dim _6p4 As Decimal = _6p + 10
        Dim _6p5 As Decimal = _6p + 40
        Dim _6p6 As Decimal = _6p + 62.5
        ' These x values run from 25 left of X back to X, across the crank.
        Dim _6px As Decimal = X - 5
        Dim _6px2 As Decimal = X - 20
        Dim _6px3 As Decimal = X - 25
        Dim _6py As Decimal = Y_bot
        ' Group 2 starts 30 diameters above the story bottom instead of at it. In the example
        ' above that is 300 up, the same height at which group 1 cranks.
        If Nhom = 2 Then
            _6py += 30 * Fi1 * 25 / SYS_Ti_Le_Mat_Dung
        End If
        Dim Arr_6 As New ArrayList
        Arr_6.Add(New Point2d(_6px3, _6py))
        Arr_6.Add(New Point2d(_6px3, _6p3))
        Arr_6.Add(New Point2d(_6px2, _6p4))
        Arr_6.Add(New Point2d(_6px, _6p5))
        Arr_6.Add(New Point2d(X, _6p6))
        ' Last vertex, straight above X at the top height computed from Fi2.
        Arr_6.Add(New Point2d(X, _6p2))
        Add_PLinec(Arr_6, LA_TC)

        ' The label sits at the story's mid-height. Group 2 labels go 175 higher and start 500
        ' left of X instead of 350.
        Dim _6py2 As Decimal = (Y_bot + Y_top) / 2
        If Nhom = 2 Then _6py2 += 175
        Dim _6px4 As Decimal = X - 350
        If Nhom = 2 Then _6px4 = X - 500

        ' Nhom is passed as the mark, in the same argument where other calls pass the mark text,
        ' so the bar marks read 1 or 2.
        Add_SoThepc(_6px4, _6py2, Nhom)
        ' Leader from just right of the mark to the bar, with a tick at the bar.
        Add_Linec(_6px4 + SYS_D_TextH_SMc, _6py2, X, _6py2, LA_KHAC)
        Add_Stickc(X, _6py2)
        ' The label is the count, the AutoCAD %%c diameter code, then the diameter. For example n1
        ' = 8 and Fi1 = 20 give 8%%c20.
        Add_Text_L_SMTextc(_6px4 + SYS_D_TextH_SMc + 20, _6py2 + 20, n1 & "%%c" & Fi1)
    End Sub

    ''' <summary>
    ''' Same crank, leader and label as Draw_Thep_Mat_Dung_Tang_Dien_Hinh, but for the top story of
    ''' a column. Instead of continuing into a story above, the bar stops 30 below Y_top and turns
    ''' 100 to the right, so no upper diameter is needed.
    ''' </summary>
    Public Sub Draw_Thep_Mat_Dung_Tang_Tren_Cung(X As Decimal, Y_bot As Decimal, Y_top As Decimal, n1%, Fi1%, Nhom%)
        Dim A_Bar As Int32 = 30
        If Nhom = 2 Then A_Bar = 60
        Dim _6p As Decimal = Y_bot + A_Bar * Fi1 * 25 / SYS_Ti_Le_Mat_Dung
        ' No continuation: the end point is fixed just under the story top.
        Dim _6p2 As Decimal = Y_top - 30
        Dim _6p3 As Decimal = _6p - 12.5
        Dim _6p4 As Decimal = _6p + 10
        Dim _6p5 As Decimal = _6p + 40
        Dim _6p6 As Decimal = _6p + 62.5
        Dim _6px As Decimal = X - 5
        Dim _6px2 As Decimal = X - 20
        Dim _6px3 As Decimal = X - 25
        Dim _6py As Decimal = Y_bot
        If Nhom = 2 Then
            _6py += 30 * Fi1 * 25 / SYS_Ti_Le_Mat_Dung
        End If
        Dim Arr_6 As New ArrayList
        Arr_6.Add(New Point2d(_6px3, _6py))
        Arr_6.Add(New Point2d(_6px3, _6p3))
        Arr_6.Add(New Point2d(_6px2, _6p4))
        Arr_6.Add(New Point2d(_6px, _6p5))
        Arr_6.Add(New Point2d(X, _6p6))
        Arr_6.Add(New Point2d(X, _6p2))
        ' Horizontal end leg of the bar.
        Arr_6.Add(New Point2d(X + 100, _6p2))
        Add_PLinec(Arr_6, LA_TC)

        Dim _6py2 As Decimal = (Y_bot + Y_top) / 2
        If Nhom = 2 Then _6py2 += 175
        Dim _6px4 As Decimal = X - 350
        If Nhom = 2 Then _6px4 = X - 500

        Add_SoThepc(_6px4, _6py2, Nhom)
        Add_Linec(_6px4 + SYS_D_TextH_SMc, _6py2, X, _6py2, LA_KHAC)
        Add_Stickc(X, _6py2)
        Add_Text_L_SMTextc(_6px4 + SYS_D_TextH_SMc + 20, _6py2 + 20, n1 & "%%c" & Fi1)
    End Sub

    ''' <summary>
    ''' Table-style layout. Asks for an insertion point, sizes the cells, splits the columns into
    ''' pages that fit the page width, draws each page, then collects the steel schedule and draws
    ''' it below the insertion point.
    ''' </summary>
    Public Sub Draw_Column_Type1_Ex()
        Dim Pinsert As Point3d = Get_Pointc("Chọn điểm chèn: ")
        ' When SYS_GET_OUTc is set after the prompt, the routine stops before changing any global
        ' or drawing anything.
        If SYS_GET_OUTc Then Exit Sub
        ' Height of the extra block drawn above a table that does not end at the top story group:
        ' 1250 when SYS_Vi_Tri_Noi_Thep is 1, otherwise 900. Draw_Column_Type1_Array_Ex uses it
        ' when fitting story rows.
        If SYS_Vi_Tri_Noi_Thep = 1 Then
            SYS_Frame_Block_4_Height = 1250
        Else
            SYS_Frame_Block_4_Height = 900
        End If
        Dim Xo As Double = Pinsert.X, Yo As Double = Pinsert.Y
        ' Must run before the width loop, because it sets SYS_Frame_Cx from the largest section.
        Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()
        ' Page width comes from the chosen page size entry, and the loop below multiplies it by
        ' SYS_Page_Size_Scale.
        Dim Page_Max_Width As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).B_Width
        ' Fixed label widths 400 + 450 + 1700, the same ones Draw_Frame_Type1 draws left of Xo,
        ' plus one cell per column.
        Dim Frame_Max_Width As Double = 400 + 450 + 1700 + 2 * SYS_Frame_Cx 'Đã norlazo gồm 2 cột mặt cắt
        Dim Max_Col As Int32 = 2
        ' Example: scaled page width 10000 and SYS_Frame_Cx 2500. Two columns need 7550, three
        ' need 10050, which ends the loop, and the decrement leaves 2. If two columns already do
        ' not fit, the loop never runs and the result is 1. An exact fit counts as not fitting.
        Do While Frame_Max_Width < Page_Max_Width * SYS_Page_Size_Scale
            Max_Col += 1
            Frame_Max_Width = 400 + 450 + 1700 + Max_Col * SYS_Frame_Cx
        Loop
        Max_Col -= 1 'Số cột tối đa tương ứng với chiều rộng khung và giấy A3
        '----------------------------------------------------------------
        Dim Col_Page As Int32 = 0
        ' Groups column IDs in consecutive runs of Max_Col. With 5 columns and Max_Col 2 the pages
        ' hold columns 1-2, 3-4 and 5, the last run being shorter.
        For i% = 1 To Data_Column_Num Step Max_Col
            Dim COLU_Sa As New ArrayList
            For j As Int32 = 1 To Max_Col
                Dim jj As Int32 = i + j - 1 'GSA_ID (Giá trị thực)
                If jj <= Data_Column_Num Then
                    COLU_Sa.Add(jj)
                End If
            Next
            Col_Page += 1
            ' Each page is moved right by 1.5 page widths, which leaves half a page width between
            ' pages.
            Draw_Column_Type1_Array_Ex(COLU_Sa, Xo + (Col_Page - 1) * Page_Max_Width * 1.5, Yo)
        Next i
        ' This has to come first: it clears and refills Thong_ke_thep_cot, and the next line reads
        ' its TK_Numc.
        Column_Thong_Ke_Collected()
        ' The schedule is placed at Yo minus 90 per collected entry minus 650, which is 1000 lower
        ' than in the Type 2 layout.
        Draw_Column_Thong_Ke(Xo, Yo - Thong_ke_thep_cot.TK_Numc * 90 + 350 - 1000)
    End Sub

    ''' <summary>
    ''' Scans every column and story group slot that has A_Exist set and keeps the largest A_Cx and
    ''' B_Cy as SYS_Cx_Max and SYS_Cy_Max, then derives the cell sizes from them. Slots without
    ''' A_Exist are ignored. If no slot exists, both maxima stay 0, which gives a cell width of 1700
    ''' and a height that snaps to 2500.
    ''' </summary>
    Public Sub Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()
        Dim Cx_Max As Int32 = 0, Cy_Max As Int32 = 0
        For i% = 1 To Data_Column_Num
            For j% = 1 To Data_Story_Group_Num
                If Data_Column_Properties_List(i, j).A_Exist Then
                    Dim SecInf As COLUMN_SECTION_INFO = Data_Column_Properties_List(i, j).B_Section
                    If Cx_Max < SecInf.A_Cx Then Cx_Max = SecInf.A_Cx 'Xác định giá trị lớn nhất theo phương X
                    If Cy_Max < SecInf.B_Cy Then Cy_Max = SecInf.B_Cy 'Xác định giá trị lớn nhất theo phương Y
                End If
            Next j
        Next i
        SYS_Cx_Max = Cx_Max
        SYS_Cy_Max = Cy_Max

        ' The width allows two times the widest section. Type 1 draws each section and a copy of
        ' its ties SYS_Cx_Max + 950 to its right. Draw_Column_Type2_Ex overwrites this value
        ' afterwards.
        SYS_Frame_Cx = 1700 + 2 * SYS_Cx_Max
        SYS_Frame_Cy = 1400 + SYS_Cy_Max

        ' Snaps the height up to one of four steps. Example: SYS_Cy_Max 1200 gives 2600, which
        ' becomes 2700. Any sum above 2900 becomes 3100, even if it is larger than that.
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
    ''' For one page of columns, works out how many story-group rows fit the page height. It trims
    ''' the story groups at the bottom and top in which none of these columns exist, then draws the
    ''' remaining range in chunks, each chunk 1.5 page heights above the previous one.
    ''' </summary>
    Public Sub Draw_Column_Type1_Array_Ex(Column_Array As ArrayList, Xo As Decimal, Yo As Decimal)
        Dim Page_Max_Height As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).C_Height
        ' Height model: 700 for the header bands below the rows, one SYS_Frame_Cy per row, and the
        ' extra block above. The loop overshoots by one and steps back, the same pattern as the
        ' column count in Draw_Column_Type1_Ex.
        Dim Frame_Max_Height As Double = 700 + 2 * SYS_Frame_Cy + SYS_Frame_Block_4_Height
        Dim Max_Story_Group As Int32 = 2
        Do While Frame_Max_Height < Page_Max_Height * SYS_Page_Size_Scale
            Max_Story_Group += 1
            Frame_Max_Height = 700 + Max_Story_Group * SYS_Frame_Cy + SYS_Frame_Block_4_Height
        Loop
        Max_Story_Group -= 1 'Số tầng tối đa tương ứng với chiều cao khung và giấy
        '----------------------------------------------------------------
        Dim S_Story_ID As Int32 = Data_Story_Group_Num, S_Story_Min As Int32 = 1, COL_ID As Int32
        ' Finds the lowest story group in which any column of this page exists; the GoTo leaves
        ' both loops at the first hit. If nothing exists, S_Story_Min keeps 1.
        For i% = 1 To Data_Story_Group_Num
            For j% = 0 To Column_Array.Count - 1
                COL_ID = Column_Array(j)
                If Data_Column_Properties_List(COL_ID, i).A_Exist Then
                    S_Story_Min = i
                    GoTo Thoat_Tang_De_Ve_Dau
                End If
            Next j
        Next i
Thoat_Tang_De_Ve_Dau:
        ' Same search from the top down, for the highest group; the default is
        ' Data_Story_Group_Num. Example: columns that exist only in groups 2 to 5 of 6 give the
        ' range 2..5.
        For i% = Data_Story_Group_Num To 1 Step -1
            For j% = 0 To Column_Array.Count - 1
                COL_ID = Column_Array(j)
                If Data_Column_Properties_List(COL_ID, i).A_Exist Then
                    S_Story_ID = i
                    GoTo Thoat_Tang_De_Ve_Cuoi
                End If
            Next j
        Next i
Thoat_Tang_De_Ve_Cuoi:
        Dim Col_Page As Int32 = 0
        ' Chunks of Max_Story_Group. For example, range 2..6 with 2 per page gives 2-3, 4-5 and 6.
        For i% = S_Story_Min To S_Story_ID Step Max_Story_Group
            Dim S_ARR As New ArrayList, Chk_End_Story As Boolean = False
            For j As Int32 = 1 To Max_Story_Group
                Dim jj As Int32 = i + j - 1 'GSA_ID (Giá trị thực)
                If jj <= S_Story_ID Then S_ARR.Add(jj)
                ' Only the chunk holding the top group is flagged. That flag makes
                ' Draw_Frame_Type1 close the table instead of adding the extra block above it.
                If jj = S_Story_ID Then Chk_End_Story = True
            Next
            Col_Page += 1
            ' Chunks go upward, so the first page holds the lowest story groups.
            Draw_Column_Type1_Table_Ex(Column_Array, S_ARR, Chk_End_Story, Xo, Yo + (Col_Page - 1) * Page_Max_Height * 1.5)
        Next i
    End Sub

    ''' <summary>
    ''' Draws the frame, then draws the section and the corner note box for each cell whose slot
    ''' exists. Row j = 1 is the bottom row, because y grows with j.
    ''' </summary>
    Public Sub Draw_Column_Type1_Table_Ex(Column_Array As ArrayList, Story_Array As ArrayList, End_Story As Boolean, Xo As Decimal, Yo As Decimal)
        Draw_Frame_Type1(Column_Array, Story_Array, End_Story, Xo, Yo)
        For i% = 1 To Column_Array.Count
            For j% = 1 To Story_Array.Count
                Dim _CX As Int32 = SYS_Frame_Cx
                Dim _CY As Int32 = SYS_Frame_Cy
                Dim COL_Array_ID As Int32 = Column_Array(i - 1)
                Dim Story_Array_ID As Int32 = Story_Array(j - 1)
                Dim _Tk As COLUMN_SECTION_INFO = Data_Column_Properties_List(COL_Array_ID, Story_Array_ID).B_Section
                ' Section centre, placed so the left face is 600 right of the cell's left line and
                ' the top face is 500 below the cell's top line. The section info is read before
                ' the A_Exist check, but it is only used when the check passes.
                Dim _Px As Double = Xo + _CX * (i - 1) + 600 + _Tk.A_Cx / 2
                Dim _Py As Double = Yo + _CY * j - 500 - _Tk.B_Cy / 2
                If Data_Column_Properties_List(COL_Array_ID, Story_Array_ID).A_Exist Then
                    Draw_Column_Type1_Section_Ex(COL_Array_ID, Story_Array_ID, _Px, _Py)
                    ' The note box is anchored at the cell's lower-right corner.
                    Draw_Column_Type1_Section_Ghi_Chu_Goc_Frame(COL_Array_ID, Story_Array_ID, Xo + _CX * i, Yo + _CY * (j - 1))
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Draws the table grid for one page. It has three label columns left of Xo (widths 400, 450
    ''' and 1700), one cell per column and one row per story group, with two header bands of
    ''' DimFloor each below Yo. It also places the story names, level marks and side blocks, and
    ''' finally a print rectangle matched to the page's aspect ratio.
    ''' </summary>
    Public Sub Draw_Frame_Type1(Column_Array As ArrayList, Row_Array As ArrayList, End_Story As Boolean, Xo As Double, Yo As Double)
        Dim _Cx As Int32 = SYS_Frame_Cx
        Dim _Cy As Int32 = SYS_Frame_Cy
        Dim Px As Double, Py As Double, Px2 As Double, Py2 As Double
        Dim DimFloor As Decimal = 350
        ' Py2 is the top of the table: one SYS_Frame_Cy per row above Yo.
        Px = Xo : Py = Yo : Py2 = Yo + _Cy * Row_Array.Count
        ' On a page that does not end the column, the vertical lines also run up through the extra
        ' block.
        If Not End_Story Then Py2 += SYS_Frame_Block_4_Height
        ' The outermost line and the lines at Xo - 1700 and Xo reach down through both header
        ' bands, while the line at Xo - 2150 stops at Yo.
        Add_Linec_with_Color(Px - 400 - 450 - 1700, Py - 2 * DimFloor, Px - 400 - 450 - 1700, Py2, LA_KHAC, 251)
        Add_Linec_with_Color(Px - 450 - 1700, Py, Px - 450 - 1700, Py2, LA_KHAC, 251)
        Add_Text_M_BIGText(Px - 200 - 225 - 1700, Py - DimFloor + 100, "CAO ĐỘ")
        Add_Linec_with_Color(Px - 1700, Py - 2 * DimFloor, Px - 1700, Py2, LA_KHAC, 251)
        Add_Text_M_BIGText(Px - 850, Py - DimFloor + 100, "MẶT ĐỨNG")
        Add_Frame_Block_1(Px - 1700 + 380, Py - 320)
        Add_Linec_with_Color(Px, Py - 2 * DimFloor, Px, Py2, LA_KHAC, 251)
        ' Column dividers stop at Yo - DimFloor, so the lower band stays one merged cell under all
        ' columns. Only the last divider goes down through both bands to close the table.
        For i = 1 To Column_Array.Count
            Px = Xo + i * _Cx
            If i = Column_Array.Count Then
                Add_Linec_with_Color(Px, Py - 2 * DimFloor, Px, Py2, LA_KHAC, 251)
            Else
                Add_Linec_with_Color(Px, Py - DimFloor, Px, Py2, LA_KHAC, 251)
            End If
            Add_Text_M_BIGText(Px - SYS_Frame_Cx / 2, Py - DimFloor + 100, Data_Column_List(Column_Array(i - 1)).A_Label.Trim & " (SL: " & Data_Column_List(Column_Array(i - 1)).D_Quantity & ")")
        Next
        ' After the loop Px is the last column line, so this centres the text under all the
        ' columns of the page.
        Add_Text_M_BIGText(Px - SYS_Frame_Cx * Column_Array.Count / 2, Py - 2 * DimFloor + 100, "MẶT CẮT")
        ' Px is reused here as the table's far-left x and Px2 as its right x, with the base line
        ' at Yo.
        Px = Xo - 400 - 450 - 1700 : Px2 = Xo + _Cx * Column_Array.Count : Py = Yo : Add_Linec_with_Color(Px, Py, Px2, Py, LA_KHAC, 251)
        ' Each row's top line sits at Yo + i * _Cy, and its name and level marks are placed
        ' relative to that line.
        For i = 1 To Row_Array.Count
            Py = Yo + i * _Cy
            ' Between rows the divider skips the 1700-wide column, so the blocks there span
            ' unbroken. The last row's top line is drawn full width only when this page ends the
            ' column.
            If i < Row_Array.Count Then
                Add_Linec_with_Color(Px, Py, Px + 400 + 450, Py, LA_KHAC, 251)
                Add_Linec_with_Color(Xo, Py, Px2, Py, LA_KHAC, 251)
            Else
                If End_Story Then Add_Linec_with_Color(Px, Py, Px2, Py, LA_KHAC, 251)
            End If
            ' The story group name is written rotated in the 400-wide column, at the row's
            ' mid-height.
            Add_Text_M_BIGText_R90(Px + 400 - 100, Py - _Cy / 2, Return_Story_Group_Name_by_ID(Row_Array(i - 1)))
            ' Block 3 goes at the top of the final page's last row, and block 2 at every other
            ' row's top line, both in the 1700-wide column.
            If End_Story And i = Row_Array.Count Then
                Add_Frame_Block_3(Xo - 1700, Py)
            Else
                Add_Frame_Block_2(Xo - 1700, Py)
            End If
            ' Level lists: the one fetched with False goes at the row's bottom line, the one
            ' fetched with True at its top line.
            Dim ARR_t As ArrayList = Return_Story_Group_Level(Row_Array(i - 1), True)
            Dim ARR_b As ArrayList = Return_Story_Group_Level(Row_Array(i - 1), False)
            Add_CosCDc(Px + 400 + 25, Py - _Cy, ARR_b)
            Add_CosCDc_IN(Px + 400 + 25, Py, ARR_t)
        Next i
        ' A page that is not final gets block 4 above its last row, boxed by lines across the
        ' label columns and the cells.
        If Not End_Story Then
            Add_Frame_Block_4(Xo - 1700, Yo + Row_Array.Count * _Cy)
            Add_Linec_with_Color(Px, Yo + Row_Array.Count * _Cy, Px + 400 + 450, Yo + Row_Array.Count * _Cy, LA_KHAC, 251)
            Add_Linec_with_Color(Xo, Yo + Row_Array.Count * _Cy, Px2, Yo + Row_Array.Count * _Cy, LA_KHAC, 251)
            Add_Linec_with_Color(Px, Yo + Row_Array.Count * _Cy + SYS_Frame_Block_4_Height, Px2, Yo + Row_Array.Count * _Cy + SYS_Frame_Block_4_Height, LA_KHAC, 251)
        End If
        ' Header band lines. The first one starts at Xo, because Px + 400 + 450 + 1700 equals Xo
        ' here.
        Add_Linec_with_Color(Px + 400 + 450 + 1700, Yo - DimFloor, Px2, Yo - DimFloor, LA_KHAC, 251)
        Add_Linec_with_Color(Px, Yo - 2 * DimFloor, Px2, Yo - 2 * DimFloor, LA_KHAC, 251)

        ' Width includes the label columns, the cells and a 125 margin on each side.
        Dim FW As Double = 400 + 450 + 1700 + Column_Array.Count * _Cx + 250 'Chiều rộng của khung norlazo

        Dim FH As Double = 700 + Row_Array.Count * _Cy + 250 'Chiều cao của khung norlazo
        If End_Story = False Then FH = 700 + Row_Array.Count * _Cy + SYS_Frame_Block_4_Height + 250
        Dim _PW As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).B_Width
        Dim _PH As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).C_Height
        ' The print frame's corner sits 125 left of the far-left line and 125 below the lower
        ' header band.
        Dim FP_X As Double = Xo - 400 - 450 - 1700 - 125 'Điểm X của khung in
        Dim FP_Y As Double = Yo - 700 - 125 'Điểm Y của khung in
        ' Grows the short side to the page's aspect ratio, using the unscaled page size. Example:
        ' page 420 by 297 and frame 12000 by 6000; 2.0 is more than about 1.414, so FH becomes
        ' 12000 / 420 * 297, about 8486.
        If FW / FH > _PW / _PH Then
            FH = FW / _PW * _PH
        Else
            FW = FH / _PH * _PW
        End If
        ' A frame whose height is still under the page height is replaced by the bare page size.
        If FH < _PH Then
            FW = _PW : FH = _PH
        End If
        Add_Rectangule(FP_X, FP_Y, FW, FH, LA_KHAC)
    End Sub

    ''' <summary>
    ''' Draws one section in a Type 1 cell: outline, dimensions, bar dots and the outer tie, then a
    ''' copy of the outer tie to the right with mark 3. It then sets the stirrup marks, draws the
    ''' cross ties in place and in the copy, and writes the tie and main bar notes. The marking call
    ''' must come before the cross ties, because they print A_Label.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ex(Col_ID As Int32, Story_ID As Int32, Xo As Double, Yo As Double)
        Dim D_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim SecInf As COLUMN_SECTION_INFO = D_Info.B_Section
        Dim BarInfo As COLUMN_BAR_INFO = D_Info.C_Bar
        ' The box passed to the outer tie is shrunk by BV + TR on each side, and
        ' Draw_Stirrup_Rectangule grows it back by TR, so the tie lies BV inside the faces.
        ' Example: Cx 400, BV 25, TR 10 gives a box 330 wide and a tie from 175 left to 175 right
        ' of the centre.
        Dim BV As Double = bv_thep, TR As Double = SYS_Bar_Ao2c
        'Vẽ norlazo tiết diện;
        Add_Rectangule(Xo - SecInf.A_Cx / 2, Yo - SecInf.B_Cy / 2, SecInf.A_Cx, SecInf.B_Cy, LA_BT)
        'Vẽ DIM;
        Draw_Column_Type1_Section_DIM(Col_ID, Story_ID, Xo, Yo)
        'Vẽ nodes thép;
        Draw_Column_Type1_Section_SNode(Col_ID, Story_ID, Xo, Yo)

        'Vẽ đai ngoài;
        Draw_Stirrup_Rectangule(Xo - SecInf.A_Cx / 2 + BV + TR, Yo - SecInf.B_Cy / 2 + BV + TR, SecInf.A_Cx - 2 * BV - 2 * TR, SecInf.B_Cy - 2 * BV - 2 * TR)
        'Vẽ đai trong;
        Draw_Stirrup_Rectangule(Xo - SecInf.A_Cx / 2 + BV + TR + SYS_Cx_Max + 950 + 75, Yo - SecInf.B_Cy / 2 + BV + TR - 75, SecInf.A_Cx - 2 * BV - 2 * TR, SecInf.B_Cy - 2 * BV - 2 * TR)

        'Vẽ số thép và đường kẻ đai trong;
        Add_SoThepc(Xo + SYS_Cx_Max + 950 + 75, Yo - SecInf.B_Cy / 2 + BV - 75 - 50 - SYS_D_TextH_SMc, "3")
        ' Short 50-long leader down from the bottom edge of the copied outer tie, which sits 75
        ' lower than the section's own tie, to mark 3 just below it.
        Add_Linec_with_Color(Xo + SYS_Cx_Max + 950 + 75, Yo - SecInf.B_Cy / 2 + BV - 75, Xo + SYS_Cx_Max + 950 + 75, Yo - SecInf.B_Cy / 2 + BV - 75 - 50, LA_TEXT, 1)
        Add_Stickc_with_Layer(Xo + SYS_Cx_Max + 950 + 75, Yo - SecInf.B_Cy / 2 + BV - 75, LA_TEXT)

        'Ghi số hiệu đai;
        Draw_Column_Type1_Section_Stirrup_Named(Col_ID, Story_ID)
        'Vẽ mặt cắt Stringer
        Draw_Column_Type1_Section_Stirrup_X(Col_ID, Story_ID, Xo, Yo)
        ' Despite the names, Stirrup_X draws ties from the Y list and Stirrup_Y draws ties from
        ' the X list.
        Draw_Column_Type1_Section_Stirrup_Y(Col_ID, Story_ID, Xo, Yo)
        '-----------
        Draw_Column_Type1_Section_Ghi_Chu_Cot_Dai(Col_ID, Story_ID, Xo - SecInf.A_Cx / 2, Yo - SecInf.B_Cy / 2)
        ' Both note routines receive the section's lower-left corner.
        Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - SecInf.A_Cx / 2, Yo - SecInf.B_Cy / 2)
    End Sub
    ''' <summary>
    ''' Skips missing slots. Places the horizontal dimension 100 below the bottom face and the
    ''' vertical one 100 right of the right face, each spanning the full section size.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_DIM(Col_ID As Int32, Story_ID As Int32, Xo As Double, Yo As Double)
        If Data_Column_Properties_List(Col_ID, Story_ID).A_Exist = False Then Exit Sub
        Dim SecInf As COLUMN_SECTION_INFO = Data_Column_Properties_List(Col_ID, Story_ID).B_Section
        Dim x0 As Double = Xo - SecInf.A_Cx / 2
        Dim x1 As Double = x0 + SecInf.A_Cx
        Dim y0 As Double = Yo - SecInf.B_Cy / 2
        Dim y1 As Double = y0 + SecInf.B_Cy
        Add_DimXc(x0, x0 + SecInf.A_Cx, y0 - 100, -SYS_D_DimFoot1c)
        Add_DimYc(x1 + 100, y0, y0 + SecInf.B_Cy, SYS_D_DimFoot1c)
    End Sub
    ''' <summary>
    ''' Positions returned by Return_SNode_Position_by_ID are added to the section centre.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_SNode(Col_ID As Int32, GStory_ID As Int32, Xo As Double, Yo As Double)
        Dim D_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim SecInf As COLUMN_SECTION_INFO = D_Info.B_Section
        Dim BarInfo As COLUMN_BAR_INFO = D_Info.C_Bar
        Dim BV As Double = bv_thep, TR As Double = SYS_Bar_Ao2c
        Dim Stt As Int32 = 0
        ' 2 * nCx + 2 * nCy - 4 counts the bars on a grid border with each corner counted once;
        ' for example 4 by 3 gives 10.
        For i = 1 To (2 * BarInfo.E_nCx + 2 * BarInfo.F_nCy - 4)
            Stt += 1
            Dim SNode_Inf As POSITION_INFO = Return_SNode_Position_by_ID(Col_ID, GStory_ID, i)
            ' When the section needs two groups, even-numbered bars are drawn with Add_SNodec2 and
            ' odd-numbered ones with Add_SNodec, so the two groups alternate around the perimeter.
            If NUMBER_Check_So_Chan(i) And CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) Then
                Add_SNodec2(SNode_Inf.A_X + Xo, SNode_Inf.B_Y + Yo)
            Else
                Add_SNodec(SNode_Inf.A_X + Xo, SNode_Inf.B_Y + Yo)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Assigns stirrup marks, starting at 4, in this order: Y-list type 2, Y-list type 1, X-list
    ''' type 2, X-list type 1. Every entry of one kind shares a single mark, and a kind that is
    ''' absent uses no number. For square sections the X kinds reuse the Y marks.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Stirrup_Named(Col_ID As Int32, Story_ID As Int32)
        Dim A_label As Int32 = 4
        Dim D_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim SecInf As COLUMN_SECTION_INFO = D_Info.B_Section
        Dim BarInfo As COLUMN_BAR_INFO = D_Info.C_Bar
        Dim StrInfo As COLUMN_STIRRUP_INFOc = D_Info.D_Stirrup
        Dim Chk_Stt_R As Boolean = False 'Kiểm tra đã đánh số đai rút
        Dim Chk_Stt_Y As Boolean = False 'Kiểm tra đã đánh số đai trong
        Dim Chk_Stt_X As Boolean = False 'Kiểm tra đã đánh số đai ngoài
        Dim Chk_Stt_XR As Boolean = False 'Kiểm tra đã có đai rút theo X
        Dim Chk_Stt_Cx_Equal_Cy As Boolean = False
        ' Example for a square section with all four kinds: Y type 2 gets 4 and Y type 1 gets 5.
        ' At the first X type 2 the counter, now 6, drops by 2 to 4. After that loop it rises to
        ' 5, and X type 1 gets 5. A section that is not square gets 4, 5, 6 and 7.
        If SecInf.B_Cy = SecInf.A_Cx Then Chk_Stt_Cx_Equal_Cy = True
        'Đánh số đai cắt qua theo Y
        For i = 1 To StrInfo.H_Sub_Ny
            Dim Str_Info_Y As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, Story_ID, i)
            If Str_Info_Y.B_Type = 2 Then
                Data_Column_Stirrup_Y_List(Col_ID, Story_ID, i).A_Label = A_label
                Chk_Stt_R = True
            End If
        Next i
        If Chk_Stt_R Then A_label += 1
        'Đánh số đai y trong và đai ngoài
        For i = 1 To StrInfo.H_Sub_Ny
            Dim Str_Info_Y As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, Story_ID, i)
            If Str_Info_Y.B_Type = 1 Then
                Data_Column_Stirrup_Y_List(Col_ID, Story_ID, i).A_Label = A_label
                Chk_Stt_Y = True
            End If
        Next i
        If Chk_Stt_Y Then A_label += 1
        For i = 1 To StrInfo.G_Sub_Nx
            Dim Str_Info_X As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, Story_ID, i)
            If Str_Info_X.B_Type = 2 Then
                If Chk_Stt_Cx_Equal_Cy And Not Chk_Stt_XR Then
                    ' Runs only for the first X type 2, because Chk_Stt_XR is set right after it.
                    ' It steps the counter back over the Y marks already handed out.
                    If Chk_Stt_R Then A_label -= If(Chk_Stt_Y, 2, 1)
                End If
                Data_Column_Stirrup_X_List(Col_ID, Story_ID, i).A_Label = A_label
                Chk_Stt_XR = True
            End If
        Next i
        If (Chk_Stt_XR) Then A_label += 1
        ' Square section with no X type 2 but with a Y type 1: the counter falls back by one so X
        ' type 1 reuses the Y type 1 mark, for example 6 becomes 5.
        If Chk_Stt_Cx_Equal_Cy And Not Chk_Stt_XR And Chk_Stt_Y Then A_label -= 1
        For i = 1 To StrInfo.G_Sub_Nx
            Dim Str_Info_X As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, Story_ID, i)
            If Str_Info_X.B_Type = 1 Then
                Data_Column_Stirrup_X_List(Col_ID, Story_ID, i).A_Label = A_label
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Walks the Y-list entries. Type 2 becomes an open horizontal tie and type 1 a rectangular
    ''' tie. Each is drawn in the section and again SYS_Cx_Max + 950 to the right, where the copy
    ''' gets its mark and a 50-long leader on its left.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Stirrup_X(Col_ID As Int32, GStory_ID As Int32, Xo As Double, Yo As Double)
        Dim D_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim SecInf As COLUMN_SECTION_INFO = D_Info.B_Section
        Dim BarInfo As COLUMN_BAR_INFO = D_Info.C_Bar
        Dim StrInfo As COLUMN_STIRRUP_INFOc = D_Info.D_Stirrup
        For i = 1 To StrInfo.H_Sub_Ny
            Dim CostInf As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If CostInf.B_Type = 2 Then 'Đai cắt qua không kín
                Dim Ix1 As Int32 = CostInf.C_Bar_ID_1
                ' With N = 2nCx + 2nCy - 4, Ix2 is N + 2 - Ix1. Example nCx = nCy = 4 and Ix1 = 2:
                ' Ix2 = 12 and Ix3 = 5. The tie runs at Ix2's y, from Ix2's x to Ix3's x.
                Dim Ix2 As Int32 = 2 * BarInfo.E_nCx + 2 * BarInfo.F_nCy - 3 - Ix1 + 1
                Dim Ix3 As Int32 = BarInfo.E_nCx + Ix1 - 1
                Dim xi As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix2).A_X
                Dim _Px2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix3).A_X
                Dim yi As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix2).B_Y

                ' B is the x distance between the two bars, so the hooks wrap round both bar
                ' centres.
                Draw_Stirrup_CX(xi + Xo, yi + Yo, _Px2 - xi)
                Dim X_Tao_Bien_2 As Decimal = xi + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_CX(X_Tao_Bien_2, yi + Yo, _Px2 - xi)
                ' The mark is placed left of the copy, past the hook radius and a 50-long leader.
                Add_SoThepc(X_Tao_Bien_2 - SYS_Bar_Ao2c - 50 - SYS_D_TextH_SMc, yi + Yo, CostInf.A_Label)
                Add_Linec_with_Color(X_Tao_Bien_2 - SYS_Bar_Ao2c, yi + Yo, X_Tao_Bien_2 - SYS_Bar_Ao2c - 50, yi + Yo, LA_TEXT, 1)

            End If
        Next i
        'Đai rút
        For i = 1 To StrInfo.H_Sub_Ny
            Dim CostInf As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If CostInf.B_Type = 1 Then '1. Đai ngoài/2.Đai trong/3.Đai cắt qua không kín
                Dim Ix1 As Int32 = CostInf.C_Bar_ID_1
                Dim Ix2 As Int32 = CostInf.D_Bar_ID_2
                ' Ix3 and Ix5 mirror the two bar IDs with the same formula as Ix2 above, and Ix4
                ' offsets ID 2 by nCx - 1. Example nCx = nCy = 4, IDs 2 and 3: Ix3 = 11, Ix4 = 6,
                ' Ix5 = 12. The rectangle spans x from Ix3 to Ix4 and y from Ix3 to Ix5.
                Dim Ix3 As Int32 = 2 * BarInfo.E_nCx + 2 * BarInfo.F_nCy - 3 - Ix2 + 1
                Dim Ix4 As Int32 = BarInfo.E_nCx + Ix2 - 1
                Dim Ix5 As Int32 = 2 * BarInfo.E_nCx + 2 * BarInfo.F_nCy - 3 - Ix1 + 1
                Dim _Px1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix3).A_X
                Dim _Px2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix4).A_X
                Dim _Py1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix3).B_Y
                Dim _Py2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix5).B_Y
                'Vẽ đai trong
                Draw_Stirrup_Rectangule(_Px1 + Xo, _Py1 + Yo, _Px2 - _Px1, _Py2 - _Py1)
                Dim X_Tao_Bien_2 As Decimal = _Px1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_Rectangule(X_Tao_Bien_2, _Py1 + Yo, _Px2 - _Px1, _Py2 - _Py1)
                ' The mark sits at the rectangle's mid-height, left of the copy, with a tick on
                ' the copy's edge.
                Add_SoThepc(X_Tao_Bien_2 - SYS_Bar_Ao2c - 50 - SYS_D_TextH_SMc, _Py1 + Yo + (_Py2 - _Py1) / 2, CostInf.A_Label)
                Add_Linec_with_Color(X_Tao_Bien_2 - SYS_Bar_Ao2c, _Py1 + Yo + (_Py2 - _Py1) / 2, X_Tao_Bien_2 - SYS_Bar_Ao2c - 50, _Py1 + Yo + (_Py2 - _Py1) / 2, LA_TEXT, 1)
                Add_Stickc_with_Layer(X_Tao_Bien_2 - SYS_Bar_Ao2c, _Py1 + Yo + (_Py2 - _Py1) / 2, LA_TEXT)
            End If

        Next i 'Đai rút-------------
    End Sub
    ''' <summary>
    ''' Mirror of Draw_Column_Type1_Section_Stirrup_X for the X-list entries. Type 2 becomes an open
    ''' vertical tie and type 1 a rectangle, each drawn in place and in the copy. The mark goes
    ''' above the copy on a 50-long vertical leader.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Stirrup_Y(Col_ID As Int32, GStory_ID As Int32, Xo As Double, Yo As Double)
        Dim D_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim SecInf As COLUMN_SECTION_INFO = D_Info.B_Section
        Dim BarInfo As COLUMN_BAR_INFO = D_Info.C_Bar
        Dim StrInfo As COLUMN_STIRRUP_INFOc = D_Info.D_Stirrup
        For i = 1 To StrInfo.G_Sub_Nx
            Dim CostInf As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If CostInf.B_Type = 2 Then 'Đai cắt qua không kín
                Dim Ix1 As Int32 = CostInf.C_Bar_ID_1
                Dim Ix2 As Int32 = Ix1
                ' The opposite bar for a vertical tie is 2nCx + nCy - 1 - Ix1. For example nCx =
                ' nCy = 4 and Ix1 = 2 give 9. The tie runs at Ix1's x, from that bar's y up to
                ' Ix1's y.
                Dim Ix3 As Int32 = 2 * BarInfo.E_nCx + BarInfo.F_nCy - 2 - Ix1 + 1
                Dim xi As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix2).A_X
                Dim yi As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix3).B_Y
                Dim _Py1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix2).B_Y
                Draw_Stirrup_CY(xi + Xo, yi + Yo, _Py1 - yi)

                Dim X_Tao_Bien_2 As Decimal = xi + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_CY(X_Tao_Bien_2, yi + Yo, _Py1 - yi)
                ' The mark goes above the tie's top hook: TR plus a 50-long leader plus one text
                ' height.
                Add_SoThepc(X_Tao_Bien_2, _Py1 + Yo + SYS_Bar_Ao2c + 50 + SYS_D_TextH_SMc, CostInf.A_Label)
                Add_Linec_with_Color(X_Tao_Bien_2, _Py1 + Yo + SYS_Bar_Ao2c, X_Tao_Bien_2, _Py1 + Yo + SYS_Bar_Ao2c + 50, LA_TEXT, 1)

            End If
        Next i
        'Đai rút-------------
        For i = 1 To StrInfo.G_Sub_Nx
            Dim CostInf As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If CostInf.B_Type = 1 Then '1. Đai ngoài/2.Đai trong/3.Đai cắt qua không kín
                Dim Ix1 As Int32 = CostInf.C_Bar_ID_1
                Dim Ix2 As Int32 = CostInf.D_Bar_ID_2
                Dim Ix3 As Int32 = Ix1
                ' The rectangle spans x between the two IDs, and y from the bar opposite ID 1 up
                ' to ID 1 itself.
                Dim Ix4 As Int32 = 2 * BarInfo.E_nCx + BarInfo.F_nCy - 2 - Ix1 + 1
                Dim Ix5 As Int32 = Ix2
                Dim _Px1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix3).A_X
                Dim _Px2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix5).A_X
                Dim _Py1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix4).B_Y
                Dim _Py2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix3).B_Y
                'Vẽ đai trong
                Draw_Stirrup_Rectangule(_Px1 + Xo, _Py1 + Yo, _Px2 - _Px1, _Py2 - _Py1)
                Dim X_Tao_Bien_2 As Decimal = _Px1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_Rectangule(X_Tao_Bien_2, _Py1 + Yo, _Px2 - _Px1, _Py2 - _Py1)
                ' The mark is centred over the rectangle, above its top edge, with a tick at the
                ' edge.
                Add_SoThepc(X_Tao_Bien_2 + (_Px2 - _Px1) / 2, _Py2 + Yo + SYS_Bar_Ao2c + 50 + SYS_D_TextH_SMc, CostInf.A_Label)
                Add_Linec_with_Color(X_Tao_Bien_2 + (_Px2 - _Px1) / 2, _Py2 + Yo + SYS_Bar_Ao2c, X_Tao_Bien_2 + (_Px2 - _Px1) / 2, _Py2 + Yo + SYS_Bar_Ao2c + 50, LA_TEXT, 1)
                Add_Stickc_with_Layer(X_Tao_Bien_2 + (_Px2 - _Px1) / 2, _Py2 + Yo + SYS_Bar_Ao2c, LA_TEXT)
            End If

        Next i 'Đai rút-------------
    End Sub

    ''' <summary>
    ''' Writes the stirrup notes to the left of the section. First comes the outer tie (mark 3) with
    ''' its diameter and a fixed 200. Then the first Y-list type 2 tie, the Y-list type 1 ties, and
    ''' the X-list ties starting near the top. Each note is a mark, a leader and a text; Xo, Yo is
    ''' the section's lower-left corner.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ghi_Chu_Cot_Dai(Col_ID As Int32, GStory_ID As Int32, Xo As Double, Yo As Double)
        Dim Xn As Double = Xo + bv_thep
        Dim Bn As Int32 = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim Hn As Int32 = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        ' Centre spacing of the bars between the tie lines. Example: Cy 500, BV 25, TR 10 and 4
        ' rows give (500 - 70) / 3, about 143.3.
        Dim bbx As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 2 * bv_thep - 2 * SYS_Bar_Ao2c) / (Bn - 1)
        Dim bby As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 2 * bv_thep - 2 * SYS_Bar_Ao2c) / (Hn - 1)
        ' Notes step by the smallest whole number of spacings that is more than 125, so leaders
        ' stay midway between bar rows. A spacing of 100 gives m1 2 and a step of 200; a spacing
        ' of 143.3 gives a step of 143.3.
        Dim m1 = Int(125 / bby) + 1
        Dim m2 = m1 * bby
        Dim Px2 As Double = 0
        ' The first note sits half a spacing above the bottom bar row.
        Dim Py As Double = Yo + bv_thep + SYS_Bar_Ao2c + bby / 2
        Dim x8 As Double = Xn - 400
        Dim x9 As Double = x8 - SYS_D_TextH_SMc
        ' Vertical leaders for the Y ties run 2.5 spacings right of the left bar column, between
        ' bar columns.
        Dim x5 As Double = Xo + bv_thep + SYS_Bar_Ao2c + 2.5 * bbx 'x cắn ghi chú;

        ''Vẽ đường kẻ số thép đai Y
        Add_SoThepc(x9, Py, "3")
        ' A tick at the section's inner face marks the outer tie.
        Add_Linec(x8, Py, Xn, Py, LA_KHAC)
        Add_Stickc(Xn, Py)
        'Điền số thép và kí hiệu.
        Dim _3stt As Int32 = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
        ' Text: the %%c code, the main tie diameter, SYS_Symbol_A, then a fixed 200.
        Dim _3str As String = "%%c" & _3stt & SYS_Symbol_A & "200"
        Add_Text_L_SMTextc_with_Layer(x8 + 15, Py + 20, _3str, LA_TEXT)

        'Vẽ Dim và số thép đai Y
        Dim _3py As Double
        ' Only the first type 2 entry is noted (Exit For). Its leader goes across to x5 + bbx and
        ' then down to the tie.
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim Itk = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If Itk.B_Type = 2 Then 'Đai cắt qua không kín
                Py += m2
                ' Height of bar row C_Bar_ID_1 counted down from the top row, where ID 1 is the
                ' top row, less TR. Example: Hn 4 and ID 2 give two spacings above the bottom row,
                ' minus TR.
                _3py = Yo + bv_thep + SYS_Bar_Ao2c + (Hn - 1) * bby - (Itk.C_Bar_ID_1 - 1) * bby - SYS_Bar_Ao2c
                Add_SoThepc(x9, Py, Itk.A_Label)
                Add_Linec(x8, Py, x5 + bbx, Py, LA_KHAC)
                Add_Linec(x5 + bbx, Py, x5 + bbx, _3py, LA_KHAC)
                Add_Stickc(x5 + bbx, _3py)
                _3stt = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                _3str = "%%c" & _3stt & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(x8 + 15, Py + 20, _3str, LA_TEXT)
                Exit For
            End If
        Next i
        ' Collects the height of each type 1 entry's second bar, ticks it at x5, and keeps the
        ' last mark seen for the shared note.
        Dim Arr_3y As New ArrayList
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim Itk = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If Itk.B_Type = 1 Then 'Đai ngoài
                _3py = Yo + bv_thep + SYS_Bar_Ao2c + (Hn - 1) * bby - (Itk.D_Bar_ID_2 - 1) * bby - SYS_Bar_Ao2c
                Arr_3y.Add(_3py)
                Add_Stickc(x5, _3py)
                _3stt = Itk.A_Label
            End If
        Next
        ' Nothing is written when no type 1 Y tie exists.
        If Arr_3y.Count > 0 Then
            Py += m2
            Add_SoThepc(x9, Py, _3stt)
            Add_Linec(x8, Py, x5, Py, LA_KHAC)
            ' One tie gets a straight leader. With several, a note above the first collected
            ' height runs down to the last one, a note below the last runs up to the first, and
            ' otherwise the line spans from the first to the last.
            If Arr_3y.Count = 1 Then
                Add_Linec(x5, Py, x5, Arr_3y(0), LA_KHAC)
            Else
                'Kiểm tra số thép đai trên cùng
                If Py > Arr_3y(0) Then
                    Add_Linec(x5, Py, x5, Arr_3y(Arr_3y.Count - 1), LA_KHAC)
                ElseIf Py < Arr_3y(Arr_3y.Count - 1) Then
                    Add_Linec(x5, Py, x5, Arr_3y(0), LA_KHAC)
                Else
                    Add_Linec(x5, Arr_3y(0), x5, Arr_3y(Arr_3y.Count - 1), LA_KHAC)
                End If
            End If
            ' Type 1 and type 2 ties share the same sub diameter and F_Sub_A text.
            _3stt = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            _3str = "%%c" & _3stt & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(x8 + 15, Py + 20, _3str, LA_TEXT)
        End If


        'VẼ THÉP ĐAI X
        'VẼ THÉP ĐAI X (PHẦN TRÊN CÙNG);
        Py = Yo + bv_thep + SYS_Bar_Ao2c + (Hn - 1) * bby - bby / 2
        ' The X-list notes start half a spacing below the top bar row and move down by m2 after
        ' the type 2 note.
        Dim _3px As Double
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim Itk = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If Itk.B_Type = 2 Then 'Đai cắt qua không kín
                ' The tick sits TR right of bar column C_Bar_ID_1, counted from the left.
                _3px = Xo + bv_thep + SYS_Bar_Ao2c + (Itk.C_Bar_ID_1 - 1) * bbx + SYS_Bar_Ao2c
                Add_SoThepc(x9, Py, Itk.A_Label)
                Add_Linec(x8, Py, _3px, Py, LA_KHAC)
                Add_Stickc(_3px, Py)
                _3stt = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                _3str = "%%c" & _3stt & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(x8 + 15, Py + 20, _3str, LA_TEXT)
                Py = Py - m2
                Exit For
            End If
        Next i
        Dim Arr_3X As New ArrayList
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim Itk = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If Itk.B_Type = 1 Then 'Đai ngoài
                ' Type 1 ticks sit TR left of their bar column, all at the same note height. The
                ' leader stops at the last one collected.
                _3px = Xo + bv_thep + SYS_Bar_Ao2c + (Itk.C_Bar_ID_1 - 1) * bbx - SYS_Bar_Ao2c
                Arr_3X.Add(_3px)
                Add_Stickc(_3px, Py)
                _3stt = Itk.A_Label
            End If
        Next
        ' Nothing is written when no type 1 X tie exists.
        If Arr_3X.Count > 0 Then
            Add_SoThepc(x9, Py, _3stt)
            Add_Linec(x8, Py, Arr_3X(Arr_3X.Count - 1), Py, LA_KHAC)
            _3stt = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            _3str = "%%c" & _3stt & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(x8 + 15, Py + 20, _3str, LA_TEXT)
        End If
    End Sub
    Public Sub Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(Col_ID As Int32, GStory_ID As Int32, Xo As Double, Yo As Double)
        Dim Xn As Double = Xo + bv_thep
        Dim Bn As Int32 = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim Hn As Int32 = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        Dim bbx As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 2 * bv_thep - 2 * SYS_Bar_Ao2c) / (Bn - 1)
        Dim bby As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 2 * bv_thep - 2 * SYS_Bar_Ao2c) / (Hn - 1)
        Dim B_n_Top As Decimal = 100
        Dim B_n_2 As Decimal = 75
        Dim B_n_Noi_Thep As Decimal = 250
        Dim Py As Double = Yo + Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy + B_n_Top
        Dim x8 As Double = Xn - 400
        Dim x9 As Double = x8 - SYS_D_TextH_SMc
        Dim x5 As Double = Xo + bv_thep + SYS_Bar_Ao2c + 3 * bbx - 0.5 * (B_n_Top + B_n_2) + B_n_Noi_Thep + SYS_D_TextH_SMc 'x cắn ghi chú thép chính phụ Chờ;

        '1.Thép chính đường kính 'Fitop':
        Dim Itk As COLUMN_BAR_INFO = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar
        Dim _1str As String = ""
        Dim Fitop As Int32 = Itk.B_Fi_Main
        Dim Fibot As Int32 = Itk.C_Fi_Sub
        ' Vertical run of each diagonal leader. Half of it is the horizontal offset at the top, so
        ' the leaders slope two down for one across.
        Dim Fix1_c As Double = B_n_Top + bv_thep + SYS_Bar_Ao2c
        ''Vẽ đường kẻ số thép dọc
        Add_SoThepc(x9, Py, "1")
        ' With more than two bar columns the leaders form a V to bar columns 0 and 2; otherwise
        ' only column 0 gets one.
        If Itk.E_nCx > 2 Then
            Add_Linec(x8, Py, Xo + bv_thep + SYS_Bar_Ao2c - 0.5 * Fix1_c + 2 * bbx, Py, LA_KHAC) 'Đường kẻ thép ngang
            Add_Linec(Xo + bv_thep + SYS_Bar_Ao2c - 0.5 * Fix1_c, Py, Xo + bv_thep + SYS_Bar_Ao2c, Py - B_n_Top - bv_thep - SYS_Bar_Ao2c, LA_KHAC) 'Vẽ đường kẻ chéo.
            Add_Linec(Xo + bv_thep + SYS_Bar_Ao2c - 0.5 * Fix1_c + 2 * bbx, Py, Xo + bv_thep + SYS_Bar_Ao2c + 2 * bbx, Py - B_n_Top - bv_thep - SYS_Bar_Ao2c, LA_KHAC) 'Vẽ đường chéo chữ v
        Else
            Add_Linec(x8, Py, Xo + bv_thep + SYS_Bar_Ao2c - 0.5 * Fix1_c, Py, LA_KHAC) 'Đường kẻ thép ngang
            Add_Linec(Xo + bv_thep + SYS_Bar_Ao2c - 0.5 * Fix1_c, Py, Xo + bv_thep + SYS_Bar_Ao2c, Py - B_n_Top - bv_thep - SYS_Bar_Ao2c, LA_KHAC) 'Vẽ đường kẻ chéo.
        End If

        'GHI CHÚ THÉP 2
        'Vẽ đường kẻ số thép 2'
        If CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) Then
            ' Group 2's line is 75 higher, so its run is 75 longer. It leads to bar column 1 and,
            ' with more than three columns, to column 3, matching the alternating dots.
            Fix1_c = B_n_Top + bv_thep + SYS_Bar_Ao2c + B_n_2
            Add_SoThepc(x5, Py + B_n_2, "2")
            Add_Linec(x5 - SYS_D_TextH_SMc, Py + B_n_2, Xo + bv_thep + SYS_Bar_Ao2c + bbx - 0.5 * Fix1_c, Py + B_n_2, LA_KHAC)  'Đường kẻ thép ngang 2
            Add_Linec(Xo + bv_thep + SYS_Bar_Ao2c + bbx - 0.5 * Fix1_c, Py + B_n_2, Xo + bv_thep + SYS_Bar_Ao2c + bbx, Py - B_n_Top - bv_thep - SYS_Bar_Ao2c, LA_KHAC) 'Đường kẻ thép chéo
            If Itk.E_nCx > 3 Then
                Add_Linec(Xo + bv_thep + SYS_Bar_Ao2c + 3 * bbx - 0.5 * Fix1_c, Py + B_n_2, Xo + bv_thep + SYS_Bar_Ao2c + 3 * bbx, Py - B_n_Top - bv_thep - SYS_Bar_Ao2c, LA_KHAC) 'Đường kẻ thép chéo
            End If
        End If

        ' nCx + nCy - 2 is half the perimeter count; it is doubled when one group holds all the
        ' bars. Example 4 by 4: 6 per group, or 12 in all.
        Dim _1n As Int32 = Itk.E_nCx + Itk.F_nCy - 2
        If CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) = False Then _1n *= 2
        _1str = _1n & "%%c" & Fitop
        Add_Text_L_SMTextc_with_Layer(x8 + 15, Py + 20, _1str, LA_TEXT)   'Ghi số thép Vào Bản vẽ( Thép 1 và 2 đồng dạng)
        If CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) Then
            ' Without a sub diameter, group 2 repeats group 1's text.
            If Itk.D_Fi_Use_Sub Then _1str = _1n & "%%c" & Fibot
            Add_Text_L_SMTextc_with_Layer(x5 - SYS_D_TextH_SMc - B_n_Noi_Thep + 20, Py + 20 + B_n_2, _1str, LA_TEXT)
        End If
    End Sub

    ''' <summary>
    ''' Corner note: a 1500 by 400 box left of and above the given point, split into two rows. The
    ''' upper row gives the total main bars and the lower row the outer tie diameter.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ghi_Chu_Goc_Frame(Col_ID As Int32, Story_ID As Int32, Xo As Decimal, Yo As Decimal)
        '=================================================================================================================
        'Vẽ nhãn);
        Add_Linec_with_Color(Xo - 1500, Yo + 400, Xo, Yo + 400, LA_KHAC, 251)
        Add_Linec(Xo - 1500, Yo + 200, Xo, Yo + 200, LA_KHAC)
        Add_Linec_with_Color(Xo - 1500, Yo, Xo - 1500, Yo + 400, LA_KHAC, 251)
        Add_Linec(Xo - 750, Yo, Xo - 750, Yo + 400, LA_KHAC)
        Add_Text_L_SMTextc_with_Layer(Xo - 1500 + 100, Yo + 200 + 50, "THÉP DỌC", LA_TC)
        Add_Text_L_SMTextc_with_Layer(Xo - 1500 + 100, Yo + 50, "THÉP ĐAI CHÍNH", LA_TC)
        'CÔNG THỨC
        Dim ALLSTR As String
        Dim Itk As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim ALLCount As Int32 = Itk.C_Bar.G_Tong_So_Luong_Thep
        ' With a sub diameter the total is split into halves, the main diameter first. For
        ' example, 16 bars with main 20 and sub 18 read 8%%c20 + 8%%c18.
        If Itk.C_Bar.D_Fi_Use_Sub Then
            ALLSTR = ALLCount / 2 & "%%c" & Itk.C_Bar.B_Fi_Main & " + " & ALLCount / 2 & "%%c" & Itk.C_Bar.C_Fi_Sub '8%%c20 + 8%%c20
        Else
            ALLSTR = ALLCount & "%%c" & Itk.C_Bar.B_Fi_Main '16%%c20
        End If
        'Thông tin thép chính
        Add_Text_M_SMText_with_Layer(Xo - 375, Yo + 200 + 50, ALLSTR, LA_TEXT)
        'Thông tin thép đai chính
        ALLSTR = "%%c" & Itk.D_Stirrup.A_Fi_Main
        Add_Text_M_SMText_with_Layer(Xo - 375, Yo + 50, ALLSTR, LA_TEXT)
    End Sub

    ''' <summary>
    ''' Single-frame layout. It uses the same sizing call, then overrides the cell width, then draws
    ''' the frame, the bar elevations and the sections, and finally collects and draws the schedule.
    ''' </summary>
    Public Sub Draw_Column_Type2_Ex()
        Dim Pinsert As Point3d = Get_Pointc("Chọn điểm chèn mặt cắt cột: ")
        If SYS_GET_OUTc Then Exit Sub
        Dim Xo As Double = Pinsert.X, Yo As Double = Pinsert.Y
        Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()
        ' Must follow the sizing call, because it replaces the SYS_Frame_Cx that call set with a
        ' strip width of 2400 plus the widest section.
        SYS_Frame_Cx = 2400 + SYS_Cx_Max
        'Vẽ khung norlazo
        Draw_Column_Type2_Frame(Xo, Yo)
        'Vẽ thép mặt đứng của cột
        Draw_Column_Type2_Mat_Dung(Xo, Yo)
        'Vẽ mặt cắt của cột;
        Draw_Column_Type2_Section(Xo, Yo)
        'Tính thống kê
        Column_Thong_Ke_Collected()
        'Vẽ thống kê
        Draw_Column_Thong_Ke(Xo, Yo - Thong_ke_thep_cot.TK_Numc * 90 + 350)
    End Sub

    ''' <summary>
    ''' Draws one vertical strip per column plus a 1000-wide level column on the right. Horizontal
    ''' lines mark the 500-high title band and the top of each story group, with heights scaled by
    ''' 25 / SYS_Ti_Le_Mat_Dung. A group's bottom is its Return_Tong_Chieu_Cao_Tang_by_ID value
    ''' minus its Return_Chieu_Cao_Tang_by_ID value.
    ''' </summary>
    Public Sub Draw_Column_Type2_Frame(Xo As Decimal, Yo As Decimal)
        Dim X1 As Decimal = Xo, X2 As Decimal = Xo + Data_Column_Num * SYS_Frame_Cx + 1000, X3 As Decimal = X2 - 1000
        ' Example: a cumulative height of 12000 at scale 50 becomes 6000, so Y2 = Yo + 6500.
        Dim Y1 As Decimal = Yo, Y2 As Decimal = Yo + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(Data_Story_Group_Num) * 25 / SYS_Ti_Le_Mat_Dung
        For i% = 0 To Data_Column_Num
            Add_Linec(X1 + i * SYS_Frame_Cx, Y1, X1 + i * SYS_Frame_Cx, Y2, LA_DUT)
        Next i
        Add_Linec(X2, Y1, X2, Y2, LA_DUT)
        Add_Linec(X1, Y1, X2, Y1, LA_DUT)

        Add_Linec(X1, Y1 + 500, X2, Y1 + 500, LA_DUT)
        Dim Ps As Decimal, Pb As Decimal
        For i% = 1 To Data_Story_Group_Num
            Ps = Y1 + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25 / SYS_Ti_Le_Mat_Dung
            Add_Linec(X1, Ps, X2, Ps, LA_DUT)
        Next

        ' Height dimensions are drawn per story group, just right of the last strip.
        For i% = 1 To Data_Story_Group_Num
            Ps = Y1 + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25 / SYS_Ti_Le_Mat_Dung
            Pb = Ps - Return_Chieu_Cao_Tang_by_ID(i) * 25 / SYS_Ti_Le_Mat_Dung
            Add_DimYc_Sub(X3 + 100, Pb, Ps, SYS_D_DimFoot1c)
        Next

        For i% = 1 To Data_Story_Group_Num
            Ps = Y1 + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25 / SYS_Ti_Le_Mat_Dung
            Pb = Ps - Return_Chieu_Cao_Tang_by_ID(i) * 25 / SYS_Ti_Le_Mat_Dung
            Add_Text_M_BIGText_R90(X2 - 550, Pb / 2 + Ps / 2, Return_Story_Group_Name_by_ID(i))
        Next

        ' The level lists from False go at each group's bottom and those from True at its top.
        Dim Gli As ArrayList, Gle As ArrayList
        For i% = 1 To Data_Story_Group_Num
            Ps = Y1 + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25 / SYS_Ti_Le_Mat_Dung
            Pb = Ps - Return_Chieu_Cao_Tang_by_ID(i) * 25 / SYS_Ti_Le_Mat_Dung
            Gli = Return_Story_Group_Level(i, True)
            Gle = Return_Story_Group_Level(i, False)
            Add_CosCDc(X2 - 450, Pb, Gle)
            Add_CosCDc_IN(X2 - 450, Ps, Gli)
        Next
        ' Column title in the title band, 750 into its strip.
        For i% = 1 To Data_Column_Num
            Add_Text_L_BIGText_with_WF(X1 + (i - 1) * SYS_Frame_Cx + 750, Y1 + 150, "CỘT " & Data_Column_List(i).A_Label.Trim & " (SL: " & Data_Column_List(i).D_Quantity & ")", 1)
        Next i
    End Sub

    ''' <summary>
    ''' For each column, draws the axis, the concrete outline story by story, and the bars of each
    ''' story from B_Story_Start to C_Story_End. The parameters are untyped.
    ''' </summary>
    Public Sub Draw_Column_Type2_Mat_Dung(Xo, Yo)
        Dim Bot_Story_index As Int32, Top_STory_Index As Int32, X1 As Decimal, Y1 As Decimal, Y2 As Decimal
        For i% = 1 To Data_Column_Num
            Bot_Story_index = Data_Column_List(i).B_Story_Start
            Top_STory_Index = Data_Column_List(i).C_Story_End
            X1 = Xo + (i - 1) * SYS_Frame_Cx
            ' The axis runs 100 below the first story's base and 100 above the last story's top.
            Y1 = Yo + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(Bot_Story_index) - Return_Chieu_Cao_Tang_by_ID(Bot_Story_index)) * 25 / SYS_Ti_Le_Mat_Dung - 100
            Y2 = Yo + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(Top_STory_Index) * 25 / SYS_Ti_Le_Mat_Dung + 100
            Add_Linec(X1 + 1000, Y1, X1 + 1000, Y2, LA_TRUC)
            Dim Ypi As Decimal, YpT As Decimal, YpB As Decimal, X1f As Decimal, X2f As Decimal
            For j = Bot_Story_index To Top_STory_Index
                Ypi = Yo + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(j) - Return_Chieu_Cao_Tang_by_ID(j)) * 25 / SYS_Ti_Le_Mat_Dung 'Cao độ đáy tầng
                YpT = Yo + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(j) * 25 / SYS_Ti_Le_Mat_Dung 'Cao độ Đỉnh tầng
                ' The outline stops 250 below each story top, with short stubs and break lines
                ' across that gap. The faces are 125 each side of the axis.
                YpB = YpT - 250
                X1f = X1 + 1000 - 125 : X2f = X1 + 1000 + 125
                '----------------------------------------------
                Add_Linec(X1f, Ypi, X1f, YpB, LA_BT)
                Add_Linec(X2f, Ypi, X2f, YpB, LA_BT)
                Add_Linec(X1f, YpB, X1f - 100, YpB, LA_BT)
                Add_Linec(X1f, YpT, X1f - 100, YpT, LA_BT)
                Add_Linec(X2f, YpB, X2f + 100, YpB, LA_BT)
                Add_Linec(X2f, YpT, X2f + 100, YpT, LA_BT)
                Add_BreakLineYc(X1f - 100, YpB, YpT)
                Add_BreakLineYc(X2f + 100, YpB, YpT)
                'Vẽ đường cắt đứt giữa
                If j = Bot_Story_index Then Add_BreakLineXc(X1f, X2f, Ypi)
                If j = Top_STory_Index Then Add_Linec(X1f, YpT, X2f, YpT, LA_BT)
            Next

            'Bắt đầu vẽ thép;
            Dim YY1 As Decimal, YY2 As Decimal
            For j = Bot_Story_index To Top_STory_Index
                YY1 = Yo + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(j) - Return_Chieu_Cao_Tang_by_ID(j)) * 25 / SYS_Ti_Le_Mat_Dung 'Cao độ đáy tầng
                YY2 = Yo + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(j) * 25 / SYS_Ti_Le_Mat_Dung 'Cao độ Đỉnh tầng

                Dim XF1 As Decimal = X1 + 1000 - 600
                Dim XF2 As Decimal = X1 + 1000 - 450
                ' Two groups: group 1 goes at XF1, 600 left of the axis, and group 2 at XF2, 450
                ' left, each with half the total count. The upper end uses story j + 1's main
                ' diameter, or its sub diameter for group 2 when j + 1 has one.
                If CHECK_Tiet_Dien_Can_2_Nhom_Thep(i, j) Then
                    Dim TDS_Chinh As Int32 = Data_Column_Properties_List(i, j).C_Bar.G_Tong_So_Luong_Thep / 2
                    Dim Fi_Chinh As Int32 = Data_Column_Properties_List(i, j).C_Bar.B_Fi_Main
                    If j < Top_STory_Index Then
                        Dim Fi_Chinh_Top As Int32 = Data_Column_Properties_List(i, j + 1).C_Bar.B_Fi_Main
                        Draw_Thep_Mat_Dung_Tang_Dien_Hinh(XF1, YY1, YY2, TDS_Chinh, Fi_Chinh, Fi_Chinh_Top, 1)
                        If Data_Column_Properties_List(i, j).C_Bar.D_Fi_Use_Sub Then Fi_Chinh = Data_Column_Properties_List(i, j).C_Bar.C_Fi_Sub
                        If Data_Column_Properties_List(i, j + 1).C_Bar.D_Fi_Use_Sub Then Fi_Chinh_Top = Data_Column_Properties_List(i, j + 1).C_Bar.C_Fi_Sub
                        Draw_Thep_Mat_Dung_Tang_Dien_Hinh(XF2, YY1, YY2, TDS_Chinh, Fi_Chinh, Fi_Chinh_Top, 2)
                    Else
                        Draw_Thep_Mat_Dung_Tang_Tren_Cung(XF1, YY1, YY2, TDS_Chinh, Fi_Chinh, 1)
                        If Data_Column_Properties_List(i, j).C_Bar.D_Fi_Use_Sub Then Fi_Chinh = Data_Column_Properties_List(i, j).C_Bar.C_Fi_Sub
                        Draw_Thep_Mat_Dung_Tang_Tren_Cung(XF2, YY1, YY2, TDS_Chinh, Fi_Chinh, 2)
                    End If
                    ' Two stacked dimensions of 30 diameters each, from the story bottom. They use
                    ' the diameter left in Fi_Chinh, which is the sub diameter when this story has
                    ' one.
                    Add_DimYc_Sub(XF1 - 75, YY1, YY1 + (30 * Fi_Chinh * 25 / SYS_Ti_Le_Mat_Dung), -125)
                    Add_DimYc_Sub(XF1 - 75, YY1 + (30 * Fi_Chinh * 25 / SYS_Ti_Le_Mat_Dung), YY1 + (60 * Fi_Chinh * 25 / SYS_Ti_Le_Mat_Dung), -125)
                    ' At the bottom story, hidden-line starter bars run from 200 below the base,
                    ' with one leader ticking both groups and labelled at its left end.
                    If j = Bot_Story_index Then
                        Add_Linec_with_LineType(XF1, YY1 - 150 - 50, XF1, YY1 + (30 * Fi_Chinh * 25 / SYS_Ti_Le_Mat_Dung), LA_TD, "HIDDEN")
                        Add_Linec_with_LineType(XF2, YY1 - 150 - 50, XF2, YY1 + (60 * Fi_Chinh * 25 / SYS_Ti_Le_Mat_Dung), LA_TD, "HIDDEN")
                        Add_Linec(XF1 - 150 - 275, YY1 - 150, XF2, YY1 - 150, LA_KHAC)
                        Add_Stickc(XF1, YY1 - 150)
                        Add_Stickc(XF2, YY1 - 150)

                        Add_Text_L_SMTextc(XF1 - 150 - 275 + 20, YY1 - 150 + 20, "THÉP CHỜ")
                    End If
                Else    'Không có thép nối
                    ' Single group: all bars go at XF2 with the full count, and one 30-diameter
                    ' dimension is drawn.
                    Dim TDS_Chinh As Int32 = Data_Column_Properties_List(i, j).C_Bar.G_Tong_So_Luong_Thep
                    Dim Fi_Chinh As Int32 = Data_Column_Properties_List(i, j).C_Bar.B_Fi_Main
                    If j < Top_STory_Index Then
                        Dim Fi_Chinh_Top As Int32 = Data_Column_Properties_List(i, j + 1).C_Bar.B_Fi_Main
                        Draw_Thep_Mat_Dung_Tang_Dien_Hinh(XF2, YY1, YY2, TDS_Chinh, Fi_Chinh, Fi_Chinh_Top, 1)
                    Else
                        Draw_Thep_Mat_Dung_Tang_Tren_Cung(XF2, YY1, YY2, TDS_Chinh, Fi_Chinh, 1)
                    End If
                    Add_DimYc_Sub(XF2 - 75, YY1, YY1 + (30 * Fi_Chinh * 25 / SYS_Ti_Le_Mat_Dung), -125)
                    If j = Bot_Story_index Then
                        Add_Linec_with_LineType(XF2, YY1 - 150 - 50, XF2, YY1 + (30 * Fi_Chinh * 25 / SYS_Ti_Le_Mat_Dung), LA_TD, "HIDDEN")
                        Add_Linec(XF2 - 150 - 275, YY1 - 150, XF2, YY1 - 150, LA_KHAC)
                        Add_Stickc(XF2, YY1 - 150)
                        Add_Text_L_SMTextc(XF2 - 150 - 275 + 20, YY1 - 150 + 20, "THÉP CHỜ")
                    End If
                End If
            Next

        Next
    End Sub
    ''' <summary>
    ''' Places each existing section 1900 right of its strip's left line, with its top face 500
    ''' below the story group's top.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section(Xo As Decimal, Yo As Decimal)
        Dim Ps_x As Decimal, Ps_y As Decimal
        For i% = 1 To Data_Column_Num
            For j% = 1 To Data_Story_Group_Num
                Dim SecInf As COLUMN_SECTION_INFO = Data_Column_Properties_List(i, j).B_Section
                ' The section info is read before the A_Exist check, but it is only used when the
                ' check passes.
                Ps_x = Xo + SYS_Frame_Cx * (i - 1) + 1900 + SecInf.A_Cx / 2
                Ps_y = Yo + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(j) * 25 / SYS_Ti_Le_Mat_Dung - 500 - SecInf.B_Cy / 2
                If Data_Column_Properties_List(i, j).A_Exist Then
                    Draw_Column_Type2_Section_Ex(i, j, Ps_x, Ps_y)
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Type 2 version of the Type 1 section: it draws no tie copy and no mark 3, and the cross ties
    ''' are drawn only in place. The marking call still runs first, because the notes and the
    ''' schedule read A_Label.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Ex(Col_ID As Int32, Story_ID As Int32, Xo As Double, Yo As Double)
        Dim D_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim SecInf As COLUMN_SECTION_INFO = D_Info.B_Section
        Dim BarInfo As COLUMN_BAR_INFO = D_Info.C_Bar
        Dim BV As Double = bv_thep, TR As Double = SYS_Bar_Ao2c
        'Vẽ norlazo tiết diện;
        Add_Rectangule(Xo - SecInf.A_Cx / 2, Yo - SecInf.B_Cy / 2, SecInf.A_Cx, SecInf.B_Cy, LA_BT)
        For i% = 1 To Data_Story_Group_Num
        Next i
        'Vẽ DIM;
        Draw_Column_Type1_Section_DIM(Col_ID, Story_ID, Xo, Yo)
        'Vẽ nodes thép;
        Draw_Column_Type1_Section_SNode(Col_ID, Story_ID, Xo, Yo)
        'Vẽ đai ngoài;
        Draw_Stirrup_Rectangule(Xo - SecInf.A_Cx / 2 + BV + TR, Yo - SecInf.B_Cy / 2 + BV + TR, SecInf.A_Cx - 2 * BV - 2 * TR, SecInf.B_Cy - 2 * BV - 2 * TR)

        'Ghi số hiệu đai;
        Draw_Column_Type1_Section_Stirrup_Named(Col_ID, Story_ID)
        'Vẽ mặt cắt Stringer
        Draw_Column_Type2_Section_Stirrup_X(Col_ID, Story_ID, Xo, Yo)
        Draw_Column_Type2_Section_Stirrup_Y(Col_ID, Story_ID, Xo, Yo)
        '-----------
        Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai(Col_ID, Story_ID, Xo - SecInf.A_Cx / 2, Yo - SecInf.B_Cy / 2)
        Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - SecInf.A_Cx / 2, Yo - SecInf.B_Cy / 2)
    End Sub

    ''' <summary>
    ''' Same bar-index choice as Draw_Column_Type1_Section_Stirrup_X, drawing only the in-place
    ''' ties, with no marks.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Stirrup_X(Col_ID As Int32, GStory_ID As Int32, Xo As Double, Yo As Double)
        Dim D_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim SecInf As COLUMN_SECTION_INFO = D_Info.B_Section
        Dim BarInfo As COLUMN_BAR_INFO = D_Info.C_Bar
        Dim StrInfo As COLUMN_STIRRUP_INFOc = D_Info.D_Stirrup
        For i = 1 To StrInfo.H_Sub_Ny
            Dim CostInf As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If CostInf.B_Type = 2 Then 'Đai cắt qua không kín
                Dim Ix1 As Int32 = CostInf.C_Bar_ID_1
                ' Example nCx = nCy = 4 and Ix1 = 2: Ix2 = 12 and Ix3 = 5.
                Dim Ix2 As Int32 = 2 * BarInfo.E_nCx + 2 * BarInfo.F_nCy - 3 - Ix1 + 1
                Dim Ix3 As Int32 = BarInfo.E_nCx + Ix1 - 1
                Dim xi As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix2).A_X
                Dim _Px2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix3).A_X
                Dim yi As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix2).B_Y

                Draw_Stirrup_CX(xi + Xo, yi + Yo, _Px2 - xi)

            End If
        Next i
        For i = 1 To StrInfo.H_Sub_Ny
            Dim CostInf As STIRRUP_INFOc = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If CostInf.B_Type = 1 Then '1. Đai ngoài/2.Đai trong/3.Đai cắt qua không kín
                Dim Ix1 As Int32 = CostInf.C_Bar_ID_1
                Dim Ix2 As Int32 = CostInf.D_Bar_ID_2
                ' Example nCx = nCy = 4 with IDs 2 and 3: Ix3 = 11, Ix4 = 6, Ix5 = 12.
                Dim Ix3 As Int32 = 2 * BarInfo.E_nCx + 2 * BarInfo.F_nCy - 3 - Ix2 + 1
                Dim Ix4 As Int32 = BarInfo.E_nCx + Ix2 - 1
                Dim Ix5 As Int32 = 2 * BarInfo.E_nCx + 2 * BarInfo.F_nCy - 3 - Ix1 + 1
                Dim _Px1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix3).A_X
                Dim _Px2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix4).A_X
                Dim _Py1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix3).B_Y
                Dim _Py2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix5).B_Y
                'Vẽ đai trong
                Draw_Stirrup_Rectangule(_Px1 + Xo, _Py1 + Yo, _Px2 - _Px1, _Py2 - _Py1)
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Same bar-index choice as Draw_Column_Type1_Section_Stirrup_Y, drawing only the in-place
    ''' ties, with no marks.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Stirrup_Y(Col_ID As Int32, GStory_ID As Int32, Xo As Double, Yo As Double)
        Dim D_Info As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim SecInf As COLUMN_SECTION_INFO = D_Info.B_Section
        Dim BarInfo As COLUMN_BAR_INFO = D_Info.C_Bar
        Dim StrInfo As COLUMN_STIRRUP_INFOc = D_Info.D_Stirrup
        For i = 1 To StrInfo.G_Sub_Nx
            Dim CostInf As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If CostInf.B_Type = 2 Then 'Đai cắt qua không kín
                Dim Ix1 As Int32 = CostInf.C_Bar_ID_1
                Dim Ix2 As Int32 = Ix1
                ' Example nCx = nCy = 4 and Ix1 = 2 give 9.
                Dim Ix3 As Int32 = 2 * BarInfo.E_nCx + BarInfo.F_nCy - 2 - Ix1 + 1
                Dim xi As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix2).A_X
                Dim yi As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix3).B_Y
                Dim _Py1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix2).B_Y
                Draw_Stirrup_CY(xi + Xo, yi + Yo, _Py1 - yi)
            End If
        Next i
        'Đai rút-------------
        For i = 1 To StrInfo.G_Sub_Nx
            Dim CostInf As STIRRUP_INFOc = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If CostInf.B_Type = 1 Then '1. Đai ngoài/2.Đai trong/3.Đai cắt qua không kín
                Dim Ix1 As Int32 = CostInf.C_Bar_ID_1
                Dim Ix2 As Int32 = CostInf.D_Bar_ID_2
                Dim Ix3 As Int32 = Ix1
                Dim Ix4 As Int32 = 2 * BarInfo.E_nCx + BarInfo.F_nCy - 2 - Ix1 + 1
                Dim Ix5 As Int32 = Ix2
                Dim _Px1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix3).A_X
                Dim _Px2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix5).A_X
                Dim _Py1 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix4).B_Y
                Dim _Py2 As Double = Return_SNode_Position_by_ID(Col_ID, GStory_ID, Ix3).B_Y
                'Vẽ đai trong
                Draw_Stirrup_Rectangule(_Px1 + Xo, _Py1 + Yo, _Px2 - _Px1, _Py2 - _Py1)
            End If

        Next i 'Đai rút-------------
    End Sub

    ''' <summary>
    ''' Writes the same notes at the same positions as Draw_Column_Type1_Section_Ghi_Chu_Cot_Dai,
    ''' including the spacing step m2 and the leader rules.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai(Col_ID As Int32, GStory_ID As Int32, Xo As Double, Yo As Double)

        Dim Xn As Double = Xo + bv_thep
        Dim Bn As Int32 = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim Hn As Int32 = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        Dim bbx As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 2 * bv_thep - 2 * SYS_Bar_Ao2c) / (Bn - 1)
        Dim bby As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 2 * bv_thep - 2 * SYS_Bar_Ao2c) / (Hn - 1)
        ' Example: a spacing of 50 gives m1 3 and a note step of 150.
        Dim m1 = Int(125 / bby) + 1
        Dim m2 = m1 * bby
        Dim Px2 As Double = 0
        Dim Py As Double = Yo + bv_thep + SYS_Bar_Ao2c + bby / 2
        Dim x8 As Double = Xn - 400
        Dim x9 As Double = x8 - SYS_D_TextH_SMc
        Dim x5 As Double = Xo + bv_thep + SYS_Bar_Ao2c + 2.5 * bbx 'x cắn ghi chú;

        ''Vẽ đường kẻ số thép đai Y
        Add_SoThepc(x9, Py, "3")
        Add_Linec(x8, Py, Xn, Py, LA_KHAC)
        Add_Stickc(Xn, Py)
        'Điền số thép và kí hiệu.
        Dim _3stt As Int32 = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
        Dim _3str As String = "%%c" & _3stt & SYS_Symbol_A & "200"
        Add_Text_L_SMTextc_with_Layer(x8 + 15, Py + 20, _3str, LA_TEXT)

        'Vẽ Dim và số thép đai Y
        Dim _3py As Double
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim Itk = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If Itk.B_Type = 2 Then 'Đai cắt qua không kín
                Py += m2
                _3py = Yo + bv_thep + SYS_Bar_Ao2c + (Hn - 1) * bby - (Itk.C_Bar_ID_1 - 1) * bby - SYS_Bar_Ao2c
                Add_SoThepc(x9, Py, Itk.A_Label)
                Add_Linec(x8, Py, x5 + bbx, Py, LA_KHAC)
                Add_Linec(x5 + bbx, Py, x5 + bbx, _3py, LA_KHAC)
                Add_Stickc(x5 + bbx, _3py)
                _3stt = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                _3str = "%%c" & _3stt & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(x8 + 15, Py + 20, _3str, LA_TEXT)
                Exit For
            End If
        Next i
        Dim Arr_3y As New ArrayList
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim Itk = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If Itk.B_Type = 1 Then 'Đai ngoài
                _3py = Yo + bv_thep + SYS_Bar_Ao2c + (Hn - 1) * bby - (Itk.D_Bar_ID_2 - 1) * bby - SYS_Bar_Ao2c
                Arr_3y.Add(_3py)
                Add_Stickc(x5, _3py)
                _3stt = Itk.A_Label
            End If
        Next
        If Arr_3y.Count > 0 Then
            Py += m2
            Add_SoThepc(x9, Py, _3stt)
            Add_Linec(x8, Py, x5, Py, LA_KHAC)
            If Arr_3y.Count = 1 Then
                Add_Linec(x5, Py, x5, Arr_3y(0), LA_KHAC)
            Else
                'Kiểm tra số thép đai trên cùng
                If Py > Arr_3y(0) Then
                    Add_Linec(x5, Py, x5, Arr_3y(Arr_3y.Count - 1), LA_KHAC)
                ElseIf Py < Arr_3y(Arr_3y.Count - 1) Then
                    Add_Linec(x5, Py, x5, Arr_3y(0), LA_KHAC)
                Else
                    Add_Linec(x5, Arr_3y(0), x5, Arr_3y(Arr_3y.Count - 1), LA_KHAC)
                End If
            End If
            _3stt = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            _3str = "%%c" & _3stt & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(x8 + 15, Py + 20, _3str, LA_TEXT)
        End If


        'VẼ THÉP ĐAI X
        'VẼ THÉP ĐAI X (PHẦN TRÊN CÙNG);
        Py = Yo + bv_thep + SYS_Bar_Ao2c + (Hn - 1) * bby - bby / 2
        Dim _3px As Double
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim Itk = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If Itk.B_Type = 2 Then 'Đai cắt qua không kín
                _3px = Xo + bv_thep + SYS_Bar_Ao2c + (Itk.C_Bar_ID_1 - 1) * bbx + SYS_Bar_Ao2c
                Add_SoThepc(x9, Py, Itk.A_Label)
                Add_Linec(x8, Py, _3px, Py, LA_KHAC)
                Add_Stickc(_3px, Py)
                _3stt = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                _3str = "%%c" & _3stt & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(x8 + 15, Py + 20, _3str, LA_TEXT)
                Py = Py - m2
                Exit For
            End If
        Next i
        Dim Arr_3X As New ArrayList
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim Itk = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If Itk.B_Type = 1 Then 'Đai ngoài
                _3px = Xo + bv_thep + SYS_Bar_Ao2c + (Itk.C_Bar_ID_1 - 1) * bbx - SYS_Bar_Ao2c
                Arr_3X.Add(_3px)
                Add_Stickc(_3px, Py)
                _3stt = Itk.A_Label
            End If
        Next
        If Arr_3X.Count > 0 Then
            Add_SoThepc(x9, Py, _3stt)
            Add_Linec(x8, Py, Arr_3X(Arr_3X.Count - 1), Py, LA_KHAC)
            _3stt = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            _3str = "%%c" & _3stt & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(x8 + 15, Py + 20, _3str, LA_TEXT)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the steel schedule by walking each column story by story and grouping consecutive
    ''' stories into runs. A run starts a block of rows: a header, one or two main bar rows, the
    ''' outer tie row, then one row per sub-tie mark. Later stories of the same run are only added
    ''' to ARR_V, whose labels are appended to the block's name when the next block starts.
    ''' </summary>
    Public Sub Column_Thong_Ke_Collected()
        ' Clears the schedule first; rows are then added by raising TK_Numc.
        Thong_ke_thep_cot.Thong_Ke_Clear() 'Xóa hết cái trước theo biến toàn cục sau đó mới thực hiện thống kê lại.
        'Tạo biến đếm dải tầng;
        Dim ARR_V As New ArrayList 'Đây là biến đếm tầng mà không có gì thay đổi với 3 loại đường kính và bước đai;
        'Tạo vòng lặp đừng lên Y hoặc X nếu gặp sự thay đổi đột biến thì cộng thêm TK_Num++ để bắt đầu tạo thông tin THỐNG KÊ mới.
        Dim GiF As Boolean, GeF As Boolean
        ' Despite its name, Fi_Chinh_Be_Top holds the next story's height. Fi_Chinh_Be_Mid holds
        ' the next group's main diameter. At the last story both keep their earlier values.
        Dim Fi_Chinh_Be_Top As Decimal, Fi_Chinh_Be_Mid As Decimal
        For i = 1 To Data_Column_Num
            ' j walks individual stories, not groups; each story is mapped to its group below.
            Dim j% = 1
            Do While True
                If j > Data_Story_Num Then Exit Do
                Dim Gi_index As Int32 = Return_Story_Group_ID_by_Story_ID(j) 'Tạo tầng nhóm của phần tử tầng;

                'Nếu phần tử tầng j không tồn tại dữ liệu của phần tử i thì bắt đầu duyệt phần tử tầng kế tiếp;
                If Not Data_Column_Properties_List(i, Gi_index).A_Exist Then
                Else
                    GiF = False 'Gán cờ tạo bảng thông tin mới----------------------------
                    GeF = False 'Gán cờ kết thúc và xuất kết quả------------------------
                    If Not Data_Column_Properties_List(i, Gi_index - 1).A_Exist Then GiF = True
                    If Return_Story_Group_ID_by_Story_ID(j) <> Return_Story_Group_ID_by_Story_ID(j - 1) Then GiF = True
                    ' A run ends at the last story, or when the next story is in another group
                    ' where this column does not exist.
                    If j = Data_Story_Num Then GeF = True Else If Return_Story_Group_ID_by_Story_ID(j + 1) <> Gi_index AndAlso Not Data_Column_Properties_List(i, Gi_index + 1).A_Exist Then GeF = True

                    Dim Height_GT As Decimal = Data_Story_List(j - 1).B_Height, Height_Gi As Decimal = Data_Story_List(j).B_Height
                    If j < Data_Story_Num Then
                        Fi_Chinh_Be_Top = Data_Story_List(j + 1).B_Height
                        Fi_Chinh_Be_Mid = Data_Column_Properties_List(i, Gi_index + 1).C_Bar.B_Fi_Main
                    End If
                    'Nếu chiều cao tầng trước và sau khác tầng hiện tại thì gán Gi kết luận tạo bảng mới
                    If Height_GT <> Height_Gi Or Height_Gi <> Fi_Chinh_Be_Top Then GiF = True
                    'Lập bảng thống kê nếu đúng điều kiện bắt đầu và kết thúc bảng thống kê.
                    If GiF Then '-------------------------------------TẠO BẢNG 1;

                        ' Before opening a block, the labels of the run just finished are added in
                        ' brackets to the name of the last header row.
                        Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(Thong_ke_thep_cot.TK_Numc)).B_Name = Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(Thong_ke_thep_cot.TK_Numc)).B_Name & " (" & Return_Story_Group_Label_by_Array(ARR_V) & ")"
                        ARR_V.Clear() 'Xóa dữ liệu cũ;
                        ARR_V.Add(Data_Story_List(j).A_Label.Trim) 'Thêm dữ liệu mới
                        ' Header row, symbol 1, carrying the column label and quantity.
                        Thong_ke_thep_cot.TK_Numc += 1 '------------------------------LẦN 1--------------
                        With Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.TK_Numc)
                            .A_Symbol = 1
                            .B_Name = Data_Column_List(i).A_Label.Trim 'TÊN CẤU KIỆN
                            .E_SL = Data_Column_List(i).D_Quantity
                        End With
                        Dim A00 As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(i, Gi_index) 'Thông tin tầng nhóm chi tiết;
                        Thong_ke_thep_cot.TK_Numc += 1 '------------------------------LẦN 2--------------
                        With Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.TK_Numc)
                            .A_Symbol = 2
                            .B_Name = 1
                            .D_Fi = A00.C_Bar.B_Fi_Main
                            ' The count is halved when a sub diameter is used, and full otherwise.
                            .E_SL = A00.C_Bar.G_Tong_So_Luong_Thep / 2
                            If Not Data_Column_Properties_List(i, Gi_index).C_Bar.D_Fi_Use_Sub Then .E_SL = A00.C_Bar.G_Tong_So_Luong_Thep
                            If Not GeF Then
                                .C_Type = 1
                                ' A continuing bar has type 1. Example with SYS_Vi_Tri_Noi_Thep 1,
                                ' heights 3300 and 3300, SYS_Chieu_Dai_Noi_Thep 30 and diameter
                                ' 20: 1650 + 1650 + 600 = 3900. Otherwise the length is 3300 plus
                                ' 30 times the next group's main diameter.
                                If SYS_Vi_Tri_Noi_Thep = 1 Then
                                    .G_L2 = (Height_Gi / 2 + Fi_Chinh_Be_Top / 2 + SYS_Chieu_Dai_Noi_Thep * .D_Fi)
                                Else
                                    .G_L2 = Height_Gi + SYS_Chieu_Dai_Noi_Thep * Fi_Chinh_Be_Mid
                                End If
                            Else
                                ' A bar ending the run has type 5, with L1 equal to 10 diameters.
                                ' Example in mode 1 with the same values: 1650 + 35 * 20 - 30 =
                                ' 2320; otherwise 3300 - 30.
                                .C_Type = 5
                                .F_L1 = .D_Fi * 10
                                If SYS_Vi_Tri_Noi_Thep = 1 Then
                                    .G_L2 = Height_Gi / 2 + (SYS_Chieu_Dai_Noi_Thep + 5) * .D_Fi - 30
                                Else
                                    .G_L2 = Height_Gi - 30
                                End If
                            End If
                        End With
                        ' The second bar row exists only with a sub diameter. Its top-of-run
                        ' lengths differ from group 1's.
                        If Data_Column_Properties_List(i, Gi_index).C_Bar.D_Fi_Use_Sub Then
                            Thong_ke_thep_cot.TK_Numc += 1 '------------------------------LẦN 2-----------
                            With Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.TK_Numc)
                                .A_Symbol = 2
                                .B_Name = 2
                                If A00.C_Bar.D_Fi_Use_Sub Then
                                    .D_Fi = A00.C_Bar.C_Fi_Sub
                                Else
                                    .D_Fi = A00.C_Bar.B_Fi_Main
                                End If
                                .E_SL = A00.C_Bar.G_Tong_So_Luong_Thep / 2
                                If Not GeF Then
                                    .C_Type = 1
                                    If SYS_Vi_Tri_Noi_Thep = 1 Then
                                        .G_L2 = Height_Gi / 2 + Fi_Chinh_Be_Top / 2 + SYS_Chieu_Dai_Noi_Thep * .D_Fi
                                    Else
                                        .G_L2 = Height_Gi + SYS_Chieu_Dai_Noi_Thep * Fi_Chinh_Be_Mid
                                    End If
                                Else
                                    .C_Type = 5
                                    .F_L1 = .D_Fi * 10
                                    If SYS_Vi_Tri_Noi_Thep = 1 Then
                                        ' Example with height 3300 and diameter 18: 1650 - 90 - 30
                                        ' = 1530.
                                        .G_L2 = Height_Gi / 2 - 5 * .D_Fi - 30
                                    Else
                                        .G_L2 = Height_Gi - (SYS_Chieu_Dai_Noi_Thep + 10) * .D_Fi - 30
                                    End If
                                End If
                            End With
                        End If
                        'Thống kê thép đai Y trước
                        Thong_ke_thep_cot.TK_Numc += 1 '------------------------------LẦN 3---Rẽ đai y và đai x--------------
                        ' Outer tie row: mark 3, type 13, with L1 and L2 equal to the section
                        ' sides minus 50.
                        With Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.TK_Numc)
                            .A_Symbol = 2
                            .B_Name = 3 'Số hiệu theo trật tự đã sắp xếp
                            .C_Type = 13
                            .D_Fi = A00.D_Stirrup.A_Fi_Main
                            ' Example: height 3300 gives Int(3300 / 133) + 1 = 25. In mode 2,
                            ' Int(3200 / 150) + 1 = 22.
                            .E_SL = Int(Height_Gi / 133) + 1
                            If SYS_Kieu_The_Hien_Mat_Dung = 2 Then .E_SL = Int((Height_Gi - 100) / 150) + 1
                            .F_L1 = A00.B_Section.B_Cy - 50
                            .G_L2 = A00.B_Section.A_Cx - 50
                            .M_M = Thong_ke_thep_cot.Get_Mc(.D_Fi)
                        End With

                        'ĐAI X-----------------------------------------------------------------------------
                        Dim Ub As Int32 = Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(Thong_ke_thep_cot.TK_Numc)
                        For j2 = 1 To A00.D_Stirrup.G_Sub_Nx
                            Dim TDIF As Boolean = False, Ib As Int32 = 0
                            Dim Da_Str_X = Data_Column_Stirrup_X_List(i, Gi_index, j2)
                            'Kiểm tra đai cắt đứt
                            For h = Ub + 1 To Thong_ke_thep_cot.TK_Numc
                                ' B_Name is compared through Val. A mark already present in this
                                ' block only adds this story's count to that row.
                                If Da_Str_X.A_Label = Val(Thong_ke_thep_cot.TK_Listc(h).B_Name) Then
                                    TDIF = True : Ib = h
                                    Exit For
                                End If
                            Next
                            If TDIF Then
                                ' Example: story height 3300 and F_Sub_A 200 add Int(16.5) + 1 =
                                ' 17.
                                Thong_ke_thep_cot.TK_Listc(Ib).E_SL = Thong_ke_thep_cot.TK_Listc(Ib).E_SL + Int(Data_Story_List(j).B_Height / A00.D_Stirrup.F_Sub_A) + 1
                            Else
                                'Kiểm tra và tăng giá trị TK_Num cao nhất bar lần lượt theo số hiệu đai;
                                Dim TK_NUM_Inder = Ub + Da_Str_X.A_Label
                                ' Raises TK_Numc so the count covers the slot written below.
                                If Thong_ke_thep_cot.TK_Numc < TK_NUM_Inder Then Thong_ke_thep_cot.TK_Numc = TK_NUM_Inder
                                With Thong_ke_thep_cot.TK_Listc(TK_NUM_Inder)
                                    .A_Symbol = 2 'Symbol =2 là đai cột
                                    .B_Name = Da_Str_X.A_Label 'Số hiệu thép đai này sẽ là của đai X nhận được
                                    .D_Fi = A00.D_Stirrup.E_Sub_Fi  'Đường kính thép
                                    .E_SL = Int(Data_Story_List(j).B_Height / A00.D_Stirrup.F_Sub_A) + 1 'Tính số lượng thép đai của giải
                                    .M_M = Thong_ke_thep_cot.Get_Mc(.D_Fi) 'Tính khối lượng từng thanh thép
                                    Select Case Da_Str_X.B_Type 'Tìm chiều dài và số chân cho thanh đai loại này.
                                        Case 1 'Đai ngoài
                                            .C_Type = 13
                                            ' Width per bar spacing times the number of spacings
                                            ' between the two IDs, passed to Round_10c. Example:
                                            ' Cx 400 with 5 bars gives 80, and IDs 2 to 4 give
                                            ' 160.
                                            Dim dx As Decimal = (A00.B_Section.A_Cx - 80) / (A00.C_Bar.E_nCx - 1), FxL As Decimal = Round_10c(dx * (Da_Str_X.D_Bar_ID_2 - Da_Str_X.C_Bar_ID_1))
                                            .F_L1 = FxL
                                            .G_L2 = A00.B_Section.B_Cy - 50
                                        Case 2 'NẾU là đai rút
                                            ' A type 2 tie gets type 3 and only L2.
                                            .C_Type = 3
                                            .G_L2 = A00.B_Section.B_Cy - 50
                                    End Select
                                End With
                            End If


                        Next
                        'ĐAI Y----------------------------------------------------------------------
                        For j2 = 1 To A00.D_Stirrup.H_Sub_Ny
                            Dim TDIF As Boolean = False, Ib As Int32 = 0
                            Dim Da_Str_Y = Data_Column_Stirrup_Y_List(i, Gi_index, j2)
                            'Kiểm tra đai cắt đứt
                            For h = Ub + 1 To Thong_ke_thep_cot.TK_Numc
                                If Da_Str_Y.A_Label = Val(Thong_ke_thep_cot.TK_Listc(h).B_Name) Then
                                    TDIF = True : Ib = h
                                    Exit For
                                End If
                            Next
                            If TDIF Then
                                Thong_ke_thep_cot.TK_Listc(Ib).E_SL = Thong_ke_thep_cot.TK_Listc(Ib).E_SL + Int(Data_Story_List(j).B_Height / A00.D_Stirrup.F_Sub_A) + 1
                            Else
                                'Kiểm tra và tăng giá trị TK_Num cao nhất bar lần lượt theo số hiệu đai;
                                Dim TK_NUM_Inder = Ub + Da_Str_Y.A_Label
                                ' Same slotting rule as for the X marks, so an X and a Y tie with
                                ' the same mark share one row.
                                If Thong_ke_thep_cot.TK_Numc < TK_NUM_Inder Then Thong_ke_thep_cot.TK_Numc = TK_NUM_Inder
                                With Thong_ke_thep_cot.TK_Listc(TK_NUM_Inder)
                                    .A_Symbol = 2 'Symbol =2 là đai cột
                                    .B_Name = Da_Str_Y.A_Label 'Số hiệu thép đai này sẽ là của đai Y nhận được
                                    .D_Fi = A00.D_Stirrup.E_Sub_Fi  'Đường kính thép
                                    .E_SL = Int(Data_Story_List(j).B_Height / A00.D_Stirrup.F_Sub_A) + 1 'Tính số lượng thép đai của giải
                                    .M_M = Thong_ke_thep_cot.Get_Mc(.D_Fi) 'Tính khối lượng từng thanh thép
                                    Select Case Da_Str_Y.B_Type 'Tìm chiều dài và số chân cho thanh đai loại này.
                                        Case 1 'Đai ngoài
                                            .C_Type = 13
                                            ' Same length rule as for the X ties, using the
                                            ' section's height and the bar count along y.
                                            Dim dy As Decimal = (A00.B_Section.B_Cy - 80) / (A00.C_Bar.F_nCy - 1), FxL As Decimal = Round_10c(dy * (Da_Str_Y.D_Bar_ID_2 - Da_Str_Y.C_Bar_ID_1))
                                            .F_L1 = FxL
                                            .G_L2 = A00.B_Section.A_Cx - 50
                                        Case 2 'NẾU là đai rút
                                            .C_Type = 3
                                            .G_L2 = A00.B_Section.A_Cx - 50
                                    End Select
                                End With
                            End If
                        Next

                    Else 'Chưa đủ điều kiện lập bảng mới;
                        ' A story in the same run only adds its label to ARR_V.
                        ARR_V.Add(Data_Story_List(j).A_Label.Trim) 'Thêm dữ liệu mới
                    End If

                    ' Only for the last column does the end of a run close the block's name and
                    ' leave the loop. For other columns the name is closed at the next block
                    ' start.
                    If GeF And (i = Data_Column_Num) Then '---------------------------------TẠO BẢNG 1-----------------
                        Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(Thong_ke_thep_cot.TK_Numc)).B_Name = Thong_ke_thep_cot.TK_Listc(Thong_ke_thep_cot.Return_TK_Last_CK_ID_from_TK_ID(Thong_ke_thep_cot.TK_Numc)).B_Name & " (" & Return_Story_Group_Label_by_Array(ARR_V) & ")"
                        Exit Do
                    End If
                End If
                j += 1
            Loop
        Next
    End Sub
    ''' <summary>
    ''' Draws the collected schedule with its insertion point at (Xo, Yo).
    ''' </summary>
    Public Sub Draw_Column_Thong_Ke(Xo As Decimal, Yo As Decimal)
        Thong_ke_thep_cot.Draw_Thong_Kec(New Point3d(Xo, Yo, 0))
    End Sub
End Module
