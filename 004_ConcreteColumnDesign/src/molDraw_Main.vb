''' <summary>
''' Renders the two column-design pictures onto fresh bitmaps. Draw_General_Model shows all columns
''' against story-group bands. Draw_Detail_Section shows one column's cross-section for one story
''' group, with its ties and bars. Each public entry point sizes a bitmap to its picture box, draws
''' into it, swaps it into the box and then disposes the previous image. The general view draws the
''' frame, then the columns, then the focus box, and all three share the same band geometry. Every
''' band is an equal share of the frame height above the bottom strip of SYS_FRAME_GENERAL_Y1. The
''' detail view scales model coordinates so the section fits a square of at most 350 pixels, centred
''' in the bitmap.
''' </summary>
Module molDraw_Main
    Public SYS_FRAME_GENERAL_TOP As Decimal = 10
    Public SYS_FRAME_GENERAL_LEFT As Decimal = 10
    Public SYS_FRAME_GENERAL_BOTTOM As Decimal = 10
    Public SYS_FRAME_GENERAL_RIGHT As Decimal = 10
    Public SYS_FRAME_GENERAL_X1 As Decimal = 150
    Public SYS_FRAME_GENERAL_Y1 As Decimal = 40
    Public SYS_FRAME_GENERAL_DX As Decimal = 150
    Public SYS_General_Model_Col_Start_ID As Integer = 1
    ' ---------------------------------------------------
    Private Gioi_Han_X_1 As Decimal = 10
    Private Gioi_Han_Y_1 As Decimal = 10
    ' ---------------------------------------------------
    Public Sub Draw_General_Model()
        Dim mWidth, mHeigth As Integer
        mWidth = frmMain.picModel.Width
        mHeigth = frmMain.picModel.Height
        ' The bitmap matches the picture box size exactly, so the frame insets measured from
        ' picModel.Width and Height land inside the image.
        Dim bm As New Bitmap(mWidth, mHeigth)
        ' ----------------------------------------------------------------------
        Draw_General_Frame(bm)
        Draw_General_Column(bm)
        Draw_General_Focus(bm)
        ' ----------------------------------------------------------------------
        Dim tOld_Image As Image = frmMain.picModel.Image
        frmMain.picModel.Image = bm
        If tOld_Image IsNot Nothing Then tOld_Image.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the dashed outer border, a vertical divider SYS_FRAME_GENERAL_X1 in from the left, and
    ''' a horizontal divider SYS_FRAME_GENERAL_Y1 above the bottom. It then splits the area above
    ''' that divider into Data_Story_Group_Num equal bands and names each one in the left strip.
    ''' </summary>
    Private Sub Draw_General_Frame(ByRef bm As Bitmap)
        Dim Left_X, Right_X, Top_Y, Bottom_Y As Decimal
        Left_X = SYS_FRAME_GENERAL_LEFT
        Right_X = frmMain.picModel.Width - SYS_FRAME_GENERAL_RIGHT
        Top_Y = SYS_FRAME_GENERAL_TOP
        Bottom_Y = frmMain.picModel.Height - SYS_FRAME_GENERAL_BOTTOM
        ' ----------------------------------------------------------------------
        Dim tPen As New Pen(Color.Black)
        tPen.DashStyle = Drawing2D.DashStyle.DashDotDot
        ' ----------------------------------------------------------------------
        Add_Rectangule(bm, Left_X, Top_Y, Left_X, Bottom_Y, Right_X, Bottom_Y, Right_X, Top_Y, tPen)
        ' ----------------------------------------------------------------------
        Add_Line(bm, Left_X + SYS_FRAME_GENERAL_X1, Top_Y, Left_X + SYS_FRAME_GENERAL_X1, Bottom_Y, tPen)
        Add_Line(bm, Left_X, Bottom_Y - SYS_FRAME_GENERAL_Y1, Right_X, Bottom_Y - SYS_FRAME_GENERAL_Y1, tPen)
        ' ----------------------------------------------------------------------
        Dim Dim_Y As Decimal
        Dim tY As Decimal
        Dim tText As String
        Dim i As Integer
        ' ----------------------------------------------------------------------
        Dim All_Length_Y As Decimal = Bottom_Y - Top_Y - SYS_FRAME_GENERAL_Y1
        Dim Per_Length_Y As Decimal
        ' ----------------------------------------------------------------------
        Per_Length_Y = All_Length_Y / Data_Story_Group_Num
        ' ----------------------------------------------------------------------
        For i = 1 To Data_Story_Group_Num - 1
            Dim_Y = Bottom_Y - SYS_FRAME_GENERAL_Y1 - i * Per_Length_Y
            Add_Line(bm, Left_X, Dim_Y, Right_X, Dim_Y, tPen)
        Next
        ' ----------------------------------------------------------------------
        For i = 1 To Data_Story_Group_Num
            tY = Bottom_Y - SYS_FRAME_GENERAL_Y1 - i * Per_Length_Y + 5
            tText = Return_Story_Group_Name_by_ID(i)
            Add_Text_with_Size(bm, tText, Left_X + 10, tY, Brushes.Yellow, 10)
        Next
        ' The pen was created here, so it is released here. Add_Line and Add_Rectangule do not
        ' dispose pens passed to them.
        tPen.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out one slot of width SYS_FRAME_GENERAL_DX per column, starting right of the left
    ''' strip. In each slot it draws a green bar spanning the column's story range, a label in the
    ''' bottom strip, and section and bar text in every band the column occupies.
    ''' </summary>
    Private Sub Draw_General_Column(ByRef bm As Bitmap)
        If Data_Column_Num = 0 Then Exit Sub
        Dim Left_X, Right_X, Top_Y, Bottom_Y As Decimal
        ' Column slots begin at the left divider. With the defaults this is 10 + 150 = 160.
        Left_X = SYS_FRAME_GENERAL_LEFT + SYS_FRAME_GENERAL_X1
        Right_X = frmMain.picModel.Width - SYS_FRAME_GENERAL_RIGHT
        Top_Y = SYS_FRAME_GENERAL_TOP
        Bottom_Y = frmMain.picModel.Height - SYS_FRAME_GENERAL_BOTTOM
        Dim Col_Width As Decimal = SYS_FRAME_GENERAL_DX
        '
        Dim Per_Length_Y As Decimal
        Dim All_Length_Y As Decimal = Bottom_Y - Top_Y - SYS_FRAME_GENERAL_Y1
        '
        Per_Length_Y = All_Length_Y / Data_Story_Group_Num
        '
        Dim i As Integer
        ' Dividers go only between slots, so the last column has no line on its right. With a
        ' start ID of 1, column 1's right divider is at 160 + 1 * 150 = 310.
        For i = SYS_General_Model_Col_Start_ID To Data_Column_Num - 1
            Dim Dim_X = Left_X + (i - SYS_General_Model_Col_Start_ID + 1) * Col_Width

            Dim tPen As New Pen(Color.Black)
            tPen.DashStyle = Drawing2D.DashStyle.DashDotDot
            Add_Line(bm, Dim_X, Top_Y, Dim_X, Bottom_Y, tPen)
            tPen.Dispose()
        Next
        ' ----------------------------------------------------------------------
        Dim Start_Y, End_Y As Decimal
        Dim tColName As String
        ' Data_Column_List and Data_Column_Properties_List are indexed by column ID from
        ' SYS_General_Model_Col_Start_ID through Data_Column_Num.
        For i = SYS_General_Model_Col_Start_ID To Data_Column_Num
            Dim Dim_X = Left_X + (i - SYS_General_Model_Col_Start_ID) * Col_Width + 20
            ' The bar starts at the bottom of band B_Story_Start (hence the -1) and ends at the
            ' top of band C_Story_End. Example: range 1 to 3 with Per_Length_Y 110 gives Start_Y
            ' 450 and End_Y 450 - 330 = 120.
            Start_Y = Bottom_Y - SYS_FRAME_GENERAL_Y1 - (Data_Column_List(i).B_Story_Start - 1) * Per_Length_Y
            End_Y = Bottom_Y - SYS_FRAME_GENERAL_Y1 - (Data_Column_List(i).C_Story_End) * Per_Length_Y

            Add_Line_with_Width(bm, Dim_X, Start_Y, Dim_X, End_Y, Color.Green, 10)
            ' ----------------------------------------
            ' ---------------------------------------- chèn tên của cột
            Dim tCX As Decimal
            ' The label sits 10 pixels into the slot and 10 pixels below the bottom divider, so it
            ' falls inside the bottom strip.
            tCX = Left_X + (i - SYS_General_Model_Col_Start_ID) * Col_Width + 10
            tColName = Data_Column_List(i).A_Label.Trim
            Add_Text_Column_Label(bm, "Cột: " & tColName, tCX, Bottom_Y - SYS_FRAME_GENERAL_Y1 + 10, Brushes.Yellow)
            '
            ' ----------------------------------------
            ' ----------------------------------------
            ' chèn thông tin tiết điện và thép đai
            Dim tCY, ts_SectionX, ts_SectionY As Decimal
            ' Text is offset 40 pixels into the slot so it clears the 10-pixel-wide bar drawn at
            ' offset 20.
            tCX = Left_X + (i - SYS_General_Model_Col_Start_ID) * Col_Width + 40
            For j = Data_Column_List(i).B_Story_Start To Data_Column_List(i).C_Story_End
                ' Each occupied band gets two lines of text. The section size goes 5 pixels below
                ' the band top and the bar summary 15 pixels below that, so a band must be tall
                ' enough for both.
                tCY = Bottom_Y - SYS_FRAME_GENERAL_Y1 - (j) * Per_Length_Y + 5
                ts_SectionX = Data_Column_Properties_List(i, j).B_Section.A_Cx
                ts_SectionY = Data_Column_Properties_List(i, j).B_Section.B_Cy
                tColName = ts_SectionX & " x " & ts_SectionY
                Add_Text(bm, "Tiết diện: " & tColName, tCX, tCY, Brushes.White)
                '   
                tCY = tCY + 15
                tColName = Return_Tong_Hop_So_Luong_Thep_Doc(i, j)
                Add_Text(bm, "Thép: " & tColName, tCX, tCY, Brushes.White)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Outlines the cell for the selected column and story group in blue. It exits without drawing
    ''' when either selection falls outside the current data ranges, so a stale selection after data
    ''' shrinks is simply not shown.
    ''' </summary>
    Private Sub Draw_General_Focus(ByRef bm As Bitmap)
        If SYS_Current_Column_ID < 1 Or SYS_Current_Column_ID > Data_Column_Num Then Exit Sub
        If SYS_Current_GStory_ID < 1 Or SYS_Current_GStory_ID > Data_Story_Group_Num Then Exit Sub
        '
        Dim Left_X, Right_X, Top_Y, Bottom_Y As Decimal
        Left_X = SYS_FRAME_GENERAL_LEFT + SYS_FRAME_GENERAL_X1
        Right_X = frmMain.picModel.Width - SYS_FRAME_GENERAL_RIGHT
        Top_Y = SYS_FRAME_GENERAL_TOP
        Bottom_Y = frmMain.picModel.Height - SYS_FRAME_GENERAL_BOTTOM
        Dim Col_Width As Decimal = SYS_FRAME_GENERAL_DX
        '
        Dim Per_Length_Y As Decimal
        Dim All_Length_Y As Decimal = Bottom_Y - Top_Y - SYS_FRAME_GENERAL_Y1
        Per_Length_Y = All_Length_Y / Data_Story_Group_Num
        '
        Dim DX1, DX2, DY1, DY2 As Decimal
        ' The rectangle covers the whole column slot and the whole band, widened by 5 pixels on
        ' each side so it does not sit on the dashed grid lines.
        DX1 = Left_X + (SYS_Current_Column_ID - SYS_General_Model_Col_Start_ID) * Col_Width - 5
        DX2 = Left_X + (SYS_Current_Column_ID - SYS_General_Model_Col_Start_ID + 1) * Col_Width + 5
        DY1 = Bottom_Y - SYS_FRAME_GENERAL_Y1 - SYS_Current_GStory_ID * Per_Length_Y - 5
        DY2 = Bottom_Y - SYS_FRAME_GENERAL_Y1 - (SYS_Current_GStory_ID - 1) * Per_Length_Y + 5
        '
        Dim tFocusPen As Pen = Pens.Blue
        Add_Rectangule(bm, DX1, DY1, DX1, DY2, DX2, DY2, DX2, DY1, tFocusPen)
    End Sub


    ' ====================================================================================================
    Public Sub Draw_Detail_Section(ByVal Col_ID As Integer, ByVal GStory_ID As Integer)
        Dim mWidth, mHeigth As Integer
        mWidth = frmColumn_Detail.picDetail.Width
        mHeigth = frmColumn_Detail.picDetail.Height
        Dim bm As New Bitmap(mWidth, mHeigth)
        ' ----------------------------------------------------------------------
        Draw_Detail_Section_Ex(bm, Col_ID, GStory_ID)
        ' ----------------------------------------------------------------------
        Dim tOld_Image As Image = frmColumn_Detail.picDetail.Image
        frmColumn_Detail.picDetail.Image = bm
        If tOld_Image IsNot Nothing Then tOld_Image.Dispose()
    End Sub
    ''' <summary>
    ''' Draws into a bitmap supplied by the caller, so it can also target images other than the
    ''' picture box. Col_ID and GStory_ID must be valid indices into the column property and stirrup
    ''' lists.
    ''' </summary>
    Public Sub Draw_Detail_Section_Ex(ByVal bm As Bitmap, ByVal Col_ID As Integer, ByVal GStory_ID As Integer)
        '
        Dim SYS_COLOR_STIRRUP_COLOR As Color = Color.Cyan
        Dim tPen_Tie As New Pen(SYS_COLOR_STIRRUP_COLOR, 4)
        Dim tData As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim A_X, B_Y As Decimal
        Dim r_Stirrup_Bar, tPadding As Decimal
        Dim Pic_Width_Limited As Single
        Dim Scale_Dimension As Decimal
        ' ------------------------------ Kích thước tiết diện, kích thước vẽ của tiết diện ---------------------------
        A_X = tData.B_Section.A_Cx : B_Y = tData.B_Section.B_Cy
        r_Stirrup_Bar = 7.5 : tPadding = 5.5
        ' --------------------- Giới hạn kích thước giá trị, giớ hạn kích thước vẽ --------------------------
        Pic_Width_Limited = 350
        ' --------------------------------------------------------------------------------------
        Dim tCenter_X, tCenter_Y As Decimal
        ' ---------------------------------------------------------------
        Dim Pic_Height, Pic_Width As Decimal ' Kích thước vẽ của đối tượng, dùng để vẽ lên màn hình
        ' The drawable area is the bitmap minus a 10-pixel margin on every side. The centre is
        ' fixed before clamping, so the section stays centred even when it is drawn smaller than
        ' the area.
        Pic_Height = bm.Height - 2 * Gioi_Han_Y_1 : Pic_Width = bm.Width - 2 * Gioi_Han_X_1
        tCenter_X = Gioi_Han_X_1 + Pic_Width / 2 : tCenter_Y = Gioi_Han_Y_1 + Pic_Height / 2

        ' ----------------------------------------------------------
        If Pic_Height > Pic_Width_Limited Then Pic_Height = Pic_Width_Limited
        If Pic_Width > Pic_Width_Limited Then Pic_Width = Pic_Width_Limited
        ' -----------------------tính hệ số scale cho đối tượng sẽ vẽ lên-----------------
        Scale_Dimension = System.Math.Min(Pic_Height / B_Y, Pic_Width / A_X)
        A_X = A_X * Scale_Dimension : B_Y = B_Y * Scale_Dimension
        '
        r_Stirrup_Bar = 30 * Scale_Dimension
        tPadding = molSYS_VAR.SYS_DESIGN_Bar_Ao * Scale_Dimension - r_Stirrup_Bar
        ' 
        Dim tSTC_X, tSTC_Y, tEND_X, tEND_Y As Decimal
        tSTC_X = tCenter_X - A_X / 2 : tSTC_Y = tCenter_Y - B_Y / 2
        tEND_X = tCenter_X + A_X / 2 : tEND_Y = tCenter_Y + B_Y / 2
        ' ------------------------------- Vẽ tiết diện norlazo gồm: Viền của tiết diện, Đai tiết diện, hiển thị thông tin thép -----------------------------
        ' ------------------------------------------ Vẽ viền của tiết diện --------------------------------------
        Dim tColor As Color : tColor = Color.White
        Dim tPen_Border As New Pen(tColor, 2)
        Add_Line(bm, tSTC_X, tSTC_Y, tEND_X, tSTC_Y, tPen_Border)
        Add_Line(bm, tSTC_X, tEND_Y, tEND_X, tEND_Y, tPen_Border)
        Add_Line(bm, tSTC_X, tSTC_Y, tSTC_X, tEND_Y, tPen_Border)
        Add_Line(bm, tEND_X, tSTC_Y, tEND_X, tEND_Y, tPen_Border)
        ' ----------------------------------------- Vẽ đai của tiết diện ---------------------------------------
        Dim tColor_Stirrup As Color = Color.YellowGreen
        Dim tPen_Stirrup As New Pen(tColor_Stirrup, 4)
        Dim tSTART_X, tSTART_Y, tSTOP_X, tSTOP_Y As Decimal
        ' The outer tie is inset r from the border. Its straight edges stop 2r short of each
        ' corner, where quarter arcs of radius r centred 2r in from the corner join them.
        tSTART_X = tSTC_X + (2 * r_Stirrup_Bar) : tSTART_Y = tSTC_Y + r_Stirrup_Bar : tSTOP_X = tEND_X - (2 * r_Stirrup_Bar) : tSTOP_Y = tSTC_Y + r_Stirrup_Bar
        Add_Line(bm, tSTART_X, tSTART_Y, tSTOP_X, tSTOP_Y, tPen_Stirrup)
        tSTART_X = tSTC_X + (2 * r_Stirrup_Bar) : tSTART_Y = tEND_Y - r_Stirrup_Bar : tSTOP_X = tEND_X - (2 * r_Stirrup_Bar) : tSTOP_Y = tEND_Y - r_Stirrup_Bar
        Add_Line(bm, tSTART_X, tSTART_Y, tSTOP_X, tSTOP_Y, tPen_Stirrup)

        tSTART_X = tSTC_X + r_Stirrup_Bar : tSTART_Y = tSTC_Y + (2 * r_Stirrup_Bar) : tSTOP_X = tSTC_X + r_Stirrup_Bar : tSTOP_Y = tEND_Y - (2 * r_Stirrup_Bar)
        Add_Line(bm, tSTART_X, tSTART_Y, tSTOP_X, tSTOP_Y, tPen_Stirrup)
        tSTART_X = tEND_X - r_Stirrup_Bar : tSTART_Y = tSTC_Y + (2 * r_Stirrup_Bar) : tSTOP_X = tEND_X - r_Stirrup_Bar : tSTOP_Y = tEND_Y - (2 * r_Stirrup_Bar)
        Add_Line(bm, tSTART_X, tSTART_Y, tSTOP_X, tSTOP_Y, tPen_Stirrup)
        'Arc_Start_Angles
        Add_Arc(bm, tSTC_X + (2 * r_Stirrup_Bar), tSTC_Y + (2 * r_Stirrup_Bar), r_Stirrup_Bar, 180, 90, tPen_Stirrup)
        Add_Arc(bm, tEND_X - (2 * r_Stirrup_Bar), tSTC_Y + (2 * r_Stirrup_Bar), r_Stirrup_Bar, 270, 90, tPen_Stirrup)
        Add_Arc(bm, tEND_X - (2 * r_Stirrup_Bar), tEND_Y - (2 * r_Stirrup_Bar), r_Stirrup_Bar, 0, 90, tPen_Stirrup)
        Add_Arc(bm, tSTC_X + (2 * r_Stirrup_Bar), tEND_Y - (2 * r_Stirrup_Bar), r_Stirrup_Bar, 90, 90, tPen_Stirrup)
        '  -------------------------------------------------- Vẽ node của cột ------------------------------------------------------
        Dim tD_X, tD_Y As Decimal
        Dim tStirrup_As As COLUMN_STIRRUP_INFO = tData.D_Stirrup
        ' Bars are numbered around the perimeter, and the corner bars are shared by both
        ' directions. For example, E_nCx 3 and F_nCy 4 give 6 + 8 - 4 = 10 bars.
        For i = 1 To 2 * tData.C_Bar.E_nCx + 2 * tData.C_Bar.F_nCy - 4
            tD_X = Return_SNode_Position_by_ID(Col_ID, GStory_ID, i).A_X
            tD_Y = Return_SNode_Position_by_ID(Col_ID, GStory_ID, i).B_Y
            ' Node positions are model offsets from the section centre with y pointing up. They
            ' are scaled and the y value is negated to convert them into screen pixels.
            tD_X = tCenter_X + tD_X * Scale_Dimension : tD_Y = tCenter_Y - tD_Y * Scale_Dimension
            ' A node is drawn hollow only when both calls return True. Otherwise it is drawn
            ' filled. The diameter is 20 model units, scaled.
            If NUMBER_Check_So_Chan(i) And CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) Then
                Add_SNode_Hollow(bm, tD_X, tD_Y, 20 * Scale_Dimension)
            Else
                Add_SNode(bm, tD_X, tD_Y, 20 * Scale_Dimension)
            End If
        Next
        ' ------------------------------------------------------- Vẽ chuỗi đai của cột ----------------------------------------------------
        Dim tSTIRRUP_X_Sub_Nx As Integer
        Dim tCol_Stirrup_X As molSYS_TYPE.STIRRUP_INFO
        tSTIRRUP_X_Sub_Nx = tStirrup_As.G_Sub_Nx
        For i = 1 To tSTIRRUP_X_Sub_Nx
            tCol_Stirrup_X = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            Dim tBarI, tBarJ As Integer
            tBarI = tCol_Stirrup_X.C_Bar_ID_1
            tBarJ = tCol_Stirrup_X.D_Bar_ID_2
            Dim tB_Top As Integer
            Dim tB_Down As Integer
            ' From here on, A_X, tEND_X, tSTC_Y and tEND_Y are reused as screen coordinates of
            ' bars. The section outline has already been drawn, so overwriting them does not
            ' affect it.
            tB_Top = (2 * tData.C_Bar.E_nCx) + tData.C_Bar.F_nCy - 1
            tB_Down = (2 * tData.C_Bar.E_nCx) + tData.C_Bar.F_nCy - 1
            ' The bottom bar of this tie is found by counting back from the bar perimeter.
            ' Example: E_nCx 3, F_nCy 4 and tBarI 2 give tB_Top = 6 + 4 - 1 - 2 = 7.
            tB_Top = tB_Top - tBarI
            tB_Down = tB_Down - tBarJ
            A_X = Return_SNode_Position_by_ID(Col_ID, GStory_ID, tBarI).A_X * Scale_Dimension + tCenter_X
            tEND_X = Return_SNode_Position_by_ID(Col_ID, GStory_ID, tBarJ).A_X * Scale_Dimension + tCenter_X
            tSTC_Y = Return_SNode_Position_by_ID(Col_ID, GStory_ID, tBarI).B_Y * Scale_Dimension * (-1) + tCenter_Y
            tEND_Y = Return_SNode_Position_by_ID(Col_ID, GStory_ID, tB_Top).B_Y * Scale_Dimension * (-1) + tCenter_Y
            ' The first type is drawn with two vertical runs offset outward by tPadding, plus four
            ' quarter arcs centred on the two pairs of bars. The second type is drawn as a single
            ' vertical run with a half circle at each end and two 15-pixel legs.
            If tCol_Stirrup_X.B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN Then
                Add_Line(bm, A_X - tPadding, tSTC_Y, A_X - tPadding, tEND_Y, tPen_Tie)
                Add_Line(bm, tEND_X + tPadding, tSTC_Y, tEND_X + tPadding, tEND_Y, tPen_Tie)
                Add_Arc(bm, A_X, tSTC_Y, tPadding, 180, 90, tPen_Tie)
                Add_Arc(bm, A_X, tEND_Y, tPadding, 90, 90, tPen_Tie)
                Add_Arc(bm, tEND_X, tSTC_Y, tPadding, 270, 90, tPen_Tie)
                Add_Arc(bm, tEND_X, tEND_Y, tPadding, 0, 90, tPen_Tie)
                '
            ElseIf tCol_Stirrup_X.B_Type = SYS_ID_STIRRUP_TYPE_02_DAIMOC Then
                Add_Line(bm, A_X + tPadding, tSTC_Y, A_X + tPadding, tEND_Y, tPen_Tie)
                Add_Arc(bm, A_X, tSTC_Y, tPadding, 180, 180, tPen_Tie)
                Add_Arc(bm, A_X, tEND_Y, tPadding, 0, 180, tPen_Tie)
                Add_Line(bm, A_X - tPadding, tSTC_Y, A_X - tPadding, tSTC_Y + 15, tPen_Tie)
                Add_Line(bm, A_X - tPadding, tEND_Y, A_X - tPadding, tEND_Y - 15, tPen_Tie)
            End If
        Next
        ' --------------------------------- Vẽ chuỗi đai của cột theo phương y -------------------------------------------------
        Dim tSTIRRUP_Y_Sub_Ny As Integer
        Dim tCol_Stirrup_Y As STIRRUP_INFO
        tSTIRRUP_Y_Sub_Ny = tStirrup_As.H_Sub_Ny
        Dim tRBarI, tRBarJ As Integer
        For i = 1 To tSTIRRUP_Y_Sub_Ny
            Dim tBarI, tBarJ As Integer
            tCol_Stirrup_Y = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            ' The right-hand bar is offset by E_nCx - 1 along the perimeter numbering, and the
            ' left-hand bar is mirrored from the end of the numbering. Example: E_nCx 3, F_nCy 4
            ' and C_Bar_ID_1 2 give tRBarI 4 and tBarI -2 + 6 + 8 - 2 = 10.
            tRBarI = tCol_Stirrup_Y.C_Bar_ID_1 + tData.C_Bar.E_nCx - 1
            tRBarJ = tCol_Stirrup_Y.D_Bar_ID_2 + tData.C_Bar.E_nCx - 1
            tBarI = 0 - tCol_Stirrup_Y.C_Bar_ID_1 + 2 * tData.C_Bar.E_nCx + 2 * tData.C_Bar.F_nCy - 2
            tBarJ = 0 - tCol_Stirrup_Y.D_Bar_ID_2 + 2 * tData.C_Bar.E_nCx + 2 * tData.C_Bar.F_nCy - 2

            A_X = Return_SNode_Position_by_ID(Col_ID, GStory_ID, tBarI).A_X * Scale_Dimension + tCenter_X
            tEND_X = Return_SNode_Position_by_ID(Col_ID, GStory_ID, tRBarI).A_X * Scale_Dimension + tCenter_X
            tSTC_Y = Return_SNode_Position_by_ID(Col_ID, GStory_ID, tRBarI).B_Y * Scale_Dimension * (-1) + tCenter_Y
            tEND_Y = Return_SNode_Position_by_ID(Col_ID, GStory_ID, tRBarJ).B_Y * Scale_Dimension * (-1) + tCenter_Y
            ' These mirror the x-direction shapes turned a quarter: the runs here are horizontal,
            ' offset above and below the bar centres by tPadding.
            If tCol_Stirrup_Y.B_Type = SYS_ID_STIRRUP_TYPE_01_DAIKIN Then
                Add_Line(bm, A_X, tSTC_Y - tPadding, tEND_X, tSTC_Y - tPadding, tPen_Tie)
                Add_Line(bm, A_X, tEND_Y + tPadding, tEND_X, tEND_Y + tPadding, tPen_Tie)
                '
                Add_Arc(bm, A_X, tSTC_Y, tPadding, 180, 90, tPen_Tie)
                Add_Arc(bm, A_X, tEND_Y, tPadding, 90, 90, tPen_Tie)
                Add_Arc(bm, tEND_X, tSTC_Y, tPadding, 270, 90, tPen_Tie)
                Add_Arc(bm, tEND_X, tEND_Y, tPadding, 0, 90, tPen_Tie)
                '
            ElseIf tCol_Stirrup_Y.B_Type = SYS_ID_STIRRUP_TYPE_02_DAIMOC Then
                Add_Line(bm, A_X, tSTC_Y + tPadding, tEND_X, tSTC_Y + tPadding, tPen_Tie)
                Add_Arc(bm, A_X, tSTC_Y, tPadding, 90, 180, tPen_Tie)
                Add_Arc(bm, tEND_X, tSTC_Y, tPadding, 270, 180, tPen_Tie)
                Add_Line(bm, A_X, tSTC_Y - tPadding, A_X + 15, tSTC_Y - tPadding, tPen_Tie)
                Add_Line(bm, tEND_X, tSTC_Y - tPadding, tEND_X - 15, tSTC_Y - tPadding, tPen_Tie)
            End If
        Next
        ' All three pens were created in this method and are released only after the last drawing
        ' call that uses them.
        tPen_Border.Dispose()
        tPen_Stirrup.Dispose()
        tPen_Tie.Dispose()
    End Sub

End Module
