' Draws column reinforcement sheets in AutoCAD: a grid of story rows and column cells, a
' bar-and-stirrup cross-section with leaders in each cell where the column exists, and a steel
' statistics table below the picked point. Two entry paths prompt for a point, size the cells from
' the largest section, then run an array, table, frame and section chain. The first path rows
' stories by height and also sends CotDocInfo records to VeMCDocCot.bwj; the second uses fixed row
' heights. Sizing writes globals such as SYS_Frame_Cx that later steps read, and section drawing
' writes stirrup labels and circular-section values back into molSYS_VAR before they are read.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.VeCotDocNet
Imports vallavan.VeMCDocCot


Namespace Ve_Cot
Module Draw_Column_Type3s
    ''' <summary>
    ''' Entry for the height-scaled layout. It stamps the global sub-stirrup spacing into the data,
    ''' sizes the cells and draws one section table per column, stepping right by DX. A second pass
    ''' gathers one CotDocInfo per existing story group of each column and hands the list, with
    ''' tyle, to VeMCDocCot.bwj at the same DX pitch, so each column's elevation lines up with its
    ''' table. The statistics table is drawn last, after Column_Thong_Ke_Collected.
    ''' </summary>
    Sub Draw_Column_Type3_Ex(ByVal tyle As Double, Optional QickDrawOpen As Boolean = False)
        Dim i, j, k, m2 As Integer
        For i = 1 To molSYS_VAR.Data_Column_Num
            For j = 1 To molSYS_VAR.Data_Story_Num
                k = Return_Story_Group_ID_by_Story_ID(j)
                ' Copies SYS_DESIGN_Stirrup_A_Sub into F_Sub_A of each (column, story) entry for
                ' stories 1 to Data_Story_Num. The CotDocInfo records below read AdaiBS from this
                ' field and the section notes print it, so all of them show this one spacing.
                molSYS_VAR.Data_Column_Properties_List(i, j).D_Stirrup.F_Sub_A = SYS_DESIGN_Stirrup_A_Sub
            Next
        Next

        Dim Point As Point3d
        ' When the pick sets SYS_GET_OUTc the routine returns before any geometry is drawn.
        ' Otherwise mXo and mYo anchor both the section tables and the elevations.
        Point = Get_Pointc(" Chọn điểm chèn cột: ")
        If SYS_GET_OUTc Then Exit Sub
        Dim mXo As Double = Point.X
        Dim mYo As Double = Point.Y

        ' Must run before DX is computed: it sets SYS_Cx_Max and SYS_Frame_Cx, and the next line
        ' copies SYS_Frame_Cx into SYS_Frame_Type1_DX3 so the elevation strip is one cell wide.
        Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()

        SYS_Frame_Type1_DX3 = SYS_Frame_Cx

        Dim Page_Width As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).B_Width
        Dim DX As Double = SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2 + SYS_Frame_Type1_DX3 + 2 * SYS_Frame_Cx
        Dim frameCol = 2
        Do While DX < Page_Width * SYS_Page_Size_Scale
            frameCol += 1
            DX = SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2 + SYS_Frame_Type1_DX3 + frameCol * SYS_Frame_Cx
        Loop
        frameCol -= 1

        ' frameCol is set to 1 here, so each table holds one column. DX becomes the horizontal
        ' pitch between tables: the three left strips, one cell and a 500 gap. Example: DX1 = DX2
        ' = 1000 and SYS_Frame_Cx = 3000 (so DX3 = 3000) give DX = 1000 + 1000 + 3000 + 3000 + 500
        ' = 8500.
        frameCol = 1
        DX = SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2 + SYS_Frame_Type1_DX3 + frameCol * SYS_Frame_Cx + 500

        Dim nTable As Integer = 0

        ' Groups consecutive column IDs into batches of frameCol, and the Exit For leaves the last
        ' batch short when the count does not divide evenly. Batch n is drawn at mXo + (n - 1) *
        ' DX, so with one column per batch, column i lands at mXo + (i - 1) * DX.
        For i = 1 To molSYS_VAR.Data_Column_Num Step frameCol
            Dim Column_Array As New ArrayList
            For m2 = 1 To frameCol
                Dim kcot As Integer = i + m2 - 1
                If kcot > molSYS_VAR.Data_Column_Num Then
                    Exit For
                Else
                    Column_Array.Add(kcot)
                End If

            Next
            nTable = nTable + 1
            Draw_Column_Type3_Array_Ex(Column_Array, mXo + (nTable - 1) * DX, mYo)
        Next

        ' In this second pass, SoCot_Th counts the columns already placed so the elevation offset
        ' matches the table pitch. For each column, Hmong accumulates the height below its first
        ' recorded group.
        Dim SoCot_Th As Integer = 0
        For i = 1 To molSYS_VAR.Data_Column_Num
            Dim sttCT_ChiaTang_List As List(Of CotDocInfo) = New List(Of CotDocInfo)
            Dim GroupStoryId As Integer = -1
            Dim Hmong As Double = 0
            For j = 1 To molSYS_VAR.Data_Story_Num
                ' Only the first story met for each group ID is processed, because GroupStoryId
                ' holds the last group seen. Stories of one group are expected to be consecutive;
                ' a group that reappears after another is processed again.
                Dim gId As Integer = Return_Story_Group_ID_by_Story_ID(j)
                If gId <> GroupStoryId Then
                    GroupStoryId = gId
                    Dim djur As DATA_COLUMN_PROPERTIES_INFO = molSYS_VAR.Data_Column_Properties_List(i, j)
                    Dim tInfo As DATA_STORY_INFO = molSYS_VAR.Data_Story_List(molSYS_VAR.Data_Story_Group_List(gId).A_Story_Start)
                    Dim ck As DATA_COLUMN_INFO = molSYS_VAR.Data_Column_List(i)

                    ' A group is recorded only if the entry for its first story exists and j does
                    ' not exceed C_Story_End. Groups skipped before the first record add their
                    ' start-story height to Hmong, lifting the elevation; skipped groups after it
                    ' add nothing. Example: two absent lower groups with heights 3300 and 3600
                    ' give Hmong = 6900.
                    If djur.A_Exist AndAlso j < ck.C_Story_End + 1 Then
                        Dim TenCot As String = molSYS_VAR.Data_Column_List(i).A_Label.Trim
                        Dim SL As Double = molSYS_VAR.Data_Column_List(i).D_Quantity
                        Dim KieuNoi13, NoiThepSole13 As Boolean
                        ' Values read through Regs.Get under ByDemands\NT\TKC are converted
                        ' implicitly to Boolean here. Together the two flags pick the splice code
                        ' below.
                        KieuNoi13 = Regs.Get("ByDemands\NT\TKC", "radVTNT_Chan_Cot", True.ToString, Nothing)
                        NoiThepSole13 = Regs.Get("ByDemands\NT\TKC", "cbNoiThepSole", True.ToString, Nothing)

                        ' The two flags map to a splice code. Both True gives 1; radVTNT_Chan_Cot
                        ' False with cbNoiThepSole True gives 2; True with False gives 3; both
                        ' False gives 4. The code is also left in SYS_KieuNoiCot, so after the
                        ' loop that global holds the code of the last record built.
                        Dim KieuNoi As Double
                        If KieuNoi13 = True And NoiThepSole13 = True Then
                            KieuNoi = 1
                        ElseIf KieuNoi13 = False And NoiThepSole13 = True Then
                            KieuNoi = 2
                        ElseIf KieuNoi13 = True And NoiThepSole13 = False Then
                            KieuNoi = 3
                        ElseIf KieuNoi13 = False And NoiThepSole13 = False Then
                            KieuNoi = 4
                        End If

                        SYS_KieuNoiCot = KieuNoi
                        Dim CotBien, CotBien13 As Boolean
                        CotBien13 = Regs.Get("ByDemands\NT\TKC", "rCotBien", True.ToString, Nothing)
                        ' CotGiua in the record receives the negation of the stored rCotBien flag,
                        ' so a True setting yields CotGiua = False.
                        CotBien = Not CotBien13
                        Dim dnoi As Double = Regs.Get("ByDemands\NT\TKC", "txtKhoangNoiThep", 30, Nothing)

                        Dim DoanNoiCot As Double = Regs.Get("ByDemands\NT\TKC", "L2MoiNoi", 0, Nothing)
                        ' The splice length goes both into the record as L2DoanNoi and into the
                        ' global SYS_L2DoanNoi. After the loop, that global holds the value read
                        ' for the last record.
                        SYS_L2DoanNoi = DoanNoiCot

                        ' Story height is looked up by group ID. The section, bar and stirrup
                        ' values come from the entry of the group's first story j, and the beam
                        ' depth comes from the group's start story. Hsan is fixed at 100 for every
                        ' record.
                        Dim Htang As Double = Return_Chieu_Cao_Tang_by_ID(GroupStoryId)

                        Dim Xcot As Double = djur.B_Section.A_Cx
                        Dim Ycot As Double = djur.B_Section.B_Cy
                        Dim Hdam As Double = tInfo.D_Beam
                        Dim Hsan As Double = 100
                        Dim fa As Double = djur.C_Bar.B_Fi_Main
                        Dim fabs As Double = djur.C_Bar.C_Fi_Sub

                        Dim slfax As Double = djur.C_Bar.E_nCx
                        Dim slfay As Double = djur.C_Bar.F_nCy
                        Dim faDai As Double = djur.D_Stirrup.A_Fi_Main
                        Dim Adai2Dau As Double = Regs.Get("ByDemands\NT\TKC", "aDauCot", 100, Nothing)
                        ' For the foot spacing, Regs.Get is given the head spacing Adai2Dau as its
                        ' third argument, whereas the head and middle spacings are given 100.
                        Dim AdaiChan As Double = Regs.Get("ByDemands\NT\TKC", "aChanCot", Adai2Dau, Nothing)
                        Dim AdaiGiua As Double = Regs.Get("ByDemands\NT\TKC", "aGiuaCot", 100, Nothing)
                        Dim AdaiBS As Double = djur.D_Stirrup.F_Sub_A
                        ' One record is built per recorded group, in ascending story order. It
                        ' carries the section size, bar diameters and counts, stirrup spacings,
                        ' label, quantity and the splice settings read above, and bwj receives the
                        ' list in that order.
                        Dim ctDocInfo As CotDocInfo = New CotDocInfo With {.Htang = Htang, .Xcot = Xcot, .Ycot = Ycot, .Hdam = Hdam, .Hsan = Hsan, .fa = fa, .fabs = fabs, .slfax = slfax, .slfay = slfay, .faDai = faDai, .Adai2Dau = Adai2Dau, .AdaiChan = AdaiChan, .AdaiGiua = AdaiGiua, .AdaiBS = AdaiBS, .TenCK = TenCot, .SLCK = SL, .KieuNoi = KieuNoi, .CotGiua = CotBien, .DNoi = dnoi, .L2DoanNoi = DoanNoiCot}
                        sttCT_ChiaTang_List.Add(ctDocInfo)

                    Else
                        If sttCT_ChiaTang_List.Count = 0 Then
                            Hmong += tInfo.B_Height
                        End If
                    End If
                End If
            Next

            ' Insertion point for this column's elevation: the same pitch DX as the section
            ' tables, plus the DX1 and DX2 strips, minus DX3, plus half the widest section, raised
            ' by Hmong. Example: SoCot_Th = 2, DX = 8500, DX1 = DX2 = 1000, DX3 = 3000 and
            ' SYS_Cx_Max = 400 give X = Point.X + 17000 + 2000 - 3000 + 200 = Point.X + 16200.
            Dim PtOffset As Point3d = New Point3d(Point.X + SoCot_Th * DX + SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3 + SYS_Cx_Max / 2, Point.Y + Hmong, 0)
            ' A column with no recorded group draws no elevation, but SoCot_Th still advances so
            ' later columns stay aligned with their tables.
            If sttCT_ChiaTang_List.Count > 0 Then VeMCDocCot.bwj(sttCT_ChiaTang_List, PtOffset, tyle)
            SoCot_Th += 1
        Next

        Column_Thong_Ke_Collected()
        ' The statistics table is placed TK_Numc * 90 + 650 below the insertion point; for TK_Numc
        ' = 10 its origin is 1550 below Point.Y.
        Draw_Bang_Thong_Ke_Thep_Cot(Point.X, Point.Y - TK_Numc * 90 + 350 - 1000)
    End Sub
    ''' <summary>
    ''' Scans the existing (column, group index) entries for the largest A_Cx and B_Cy and stores
    ''' them in SYS_Cx_Max and SYS_Cy_Max. Cell width is 1700 + 2 * Cx_Max + 500; cell height is
    ''' 1400 + Cy_Max rounded up to 2500, 2700, 2900 or 3100. Example: Cx_Max = 400 and Cy_Max =
    ''' 1200 give SYS_Frame_Cx = 3000, and 2600 rounds up to SYS_Frame_Cy = 2700. When no entry
    ''' exists, both maxima stay 0, giving a 2200 by 2500 cell.
    ''' </summary>
    Sub Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()
        Dim i, j As Integer
        Dim Cx_Max As Integer = 0
        Dim Cy_Max As Integer = 0
        Dim CH As COLUMN_SECTION_INFO
        For i = 1 To molSYS_VAR.Data_Column_Num
            For j = 1 To molSYS_VAR.Data_Story_Group_Num
                If molSYS_VAR.Data_Column_Properties_List(i, j).A_Exist = True Then
                    CH = molSYS_VAR.Data_Column_Properties_List(i, j).B_Section
                    If Cx_Max < CH.A_Cx Then
                        Cx_Max = CH.A_Cx
                    End If
                    If Cy_Max < CH.B_Cy Then
                        Cy_Max = CH.B_Cy
                    End If
                End If
            Next
        Next
        SYS_Cx_Max = Cx_Max
        SYS_Cy_Max = Cy_Max
        SYS_Frame_Cx = 1700 + 2 * SYS_Cx_Max + 500
        SYS_Frame_Cy = 1400 + SYS_Cy_Max
        ' Any height above 2900 becomes 3100, so a section deeper than 1500 still gets a 3100
        ' cell.
        If SYS_Frame_Cy <= 2500 Then
            SYS_Frame_Cy = 2500
        Else
            If SYS_Frame_Cy <= 2700 Then
                SYS_Frame_Cy = 2700
            Else
                If SYS_Frame_Cy <= 2900 Then
                    SYS_Frame_Cy = 2900
                Else
                    SYS_Frame_Cy = 3100
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Splits the story groups for one column batch into tables and draws each one. Tables for the
    ''' same batch stack upward by 1.5 page heights. Story_Array stops at the highest group in which
    ''' any column of the batch exists.
    ''' </summary>
    Sub Draw_Column_Type3_Array_Ex(ByVal Column_Array As ArrayList,
                                   ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim Page_Height As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).C_Height
        Dim DY As Double = 700 + 2 * SYS_Frame_Cy + SYS_Frame_Block_4_Height
        Dim Num_Frame As Integer = 2
        Do While DY < Page_Height * SYS_Page_Size_Scale
            Num_Frame = Num_Frame + 1
            DY = 700 + Num_Frame * SYS_Frame_Cy + SYS_Frame_Block_4_Height
        Loop
        Num_Frame = Num_Frame - 1
        ' Rows per table are fixed at 100 groups, so a model with up to 100 story groups yields a
        ' single table per batch.
        Num_Frame = 100
        Dim Num_Story_End As Integer = molSYS_VAR.Data_Story_Group_Num
        Dim Num_Story_Start As Integer = 1
        Dim Found As Boolean = False
        For i = 1 To molSYS_VAR.Data_Story_Group_Num
            For j = 1 To Column_Array.Count
                Dim k As Integer
                k = Column_Array.Item(j - 1)
                If molSYS_VAR.Data_Column_Properties_List(k, i).A_Exist = True Then
                    Num_Story_Start = i
                    Found = True
                    Exit For
                End If
            Next
            If Found Then Exit For
        Next
        Found = False
        ' Searches from the top for the highest group in which any column of the batch exists.
        ' Groups above it are left out of the table, and End_Story closes the frame at that row.
        For i = molSYS_VAR.Data_Story_Group_Num To 1 Step -1
            For j = 1 To Column_Array.Count
                Dim k As Integer
                k = Column_Array.Item(j - 1)
                If molSYS_VAR.Data_Column_Properties_List(k, i).A_Exist = True Then
                    Num_Story_End = i
                    Found = True
                    Exit For
                End If
            Next
            If Found Then Exit For
        Next
        Num_Story_Start = 1
        Dim nTable As Integer = 0
        For i = Num_Story_Start To molSYS_VAR.Data_Story_Group_Num Step Num_Frame
            Dim Story_Array As New ArrayList
            Dim End_Story As Boolean = False
            For j = 1 To Num_Frame
                Dim k As Integer
                k = i + j - 1
                If k <= Num_Story_End Then
                    ' Entries are stored as group index + 1. Each lookup on this path, in
                    ' Draw_Column_Type3_Table_Ex and Draw_Frame_Type3, subtracts 1 before reading
                    ' names, levels or group data.
                    Story_Array.Add(k + 1)
                End If
                ' End_Story marks a table that reaches the last drawn group or the last group
                ' overall. The frame then closes its top edge instead of extending
                ' SYS_Frame_Block_4_Height above it.
                If k = Num_Story_End Then
                    End_Story = True
                End If
                If k = molSYS_VAR.Data_Story_Group_Num Then
                    End_Story = True
                End If
            Next
            nTable = nTable + 1
            Call Draw_Column_Type3_Table_Ex(Column_Array, Story_Array,
                                  End_Story, Xo,
                                  Yo + (nTable - 1) * Page_Height * 1.5)
        Next
    End Sub

    ''' <summary>
    ''' Draws the frame, then places each section so its left edge is 600 inside the cell and its
    ''' top 500 below the row top, using the data of the group's start story. Example: SYS_Frame_Cx
    ''' = 3000, second column and A_Cx = 400 give a centre at Xo + 3000 + 600 + 200 = Xo + 3800.
    ''' Cells whose entry does not exist are left empty.
    ''' </summary>
    Sub Draw_Column_Type3_Table_Ex(ByVal Column_Array As ArrayList,
                                   ByVal Story_Array As ArrayList,
                                   ByVal End_Story As Boolean,
                                   ByVal Xo As Decimal, ByVal Yo As Decimal)
        Call Draw_Frame_Type3(Column_Array, Story_Array, End_Story, Xo, Yo)
        For i = 1 To Column_Array.Count
            For j = 1 To Story_Array.Count
                Dim DX As Integer = SYS_Frame_Cx
                Dim Cot, Tang As Integer
                Cot = Column_Array.Item(i - 1)
                Dim GroupStory_ID As Integer = Story_Array.Item(j - 1) - 1
                Dim STinfo As DATA_STORY_GROUP_INFO = molSYS_VAR.Data_Story_Group_List(GroupStory_ID)
                Tang = STinfo.A_Story_Start
                Dim mCH As COLUMN_SECTION_INFO = molSYS_VAR.Data_Column_Properties_List(Cot, Tang).B_Section
                Dim CH_Xo As Double = Xo + DX * (i - 1) + 600 + mCH.A_Cx / 2
                ' Row tops come from the running total of Return_Story_All_Height, so rows follow
                ' story heights rather than SYS_Frame_Cy. The corner note box is anchored at the
                ' cell's right edge and the row bottom, which is the previous total.
                Dim CH_Yo As Double = Yo + Return_Story_All_Height(Story_Array, j) - 500 - mCH.B_Cy / 2
                If molSYS_VAR.Data_Column_Properties_List(Cot, Tang).A_Exist = True Then
                    Call Draw_Column_Type3_Section_Ex(Cot, Tang, CH_Xo, CH_Yo)
                    Call Draw_Column_Type3_Section_Ghi_Chu_Goc_Frame(Cot, Tang, Xo + DX * i, Yo + Return_Story_All_Height(Story_Array, j - 1))
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Sums Return_Chieu_Cao_Tang_by_ID for IDs 1 to the list's count. The frame uses this total as
    ''' the height of the table body.
    ''' </summary>
    Function Return_Story_All_Height(ByVal Story_Array As ArrayList) As Double
        Dim Result As Double = 0.0#
        For i = 1 To Story_Array.Count
            Dim hTang As Double = Return_Chieu_Cao_Tang_by_ID(i)
            Result = Result + hTang
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Returns the running total for IDs 1 to Count. Count = 0 returns 0, which puts the first
    ''' row's bottom at Yo.
    ''' </summary>
    Function Return_Story_All_Height(ByVal Story_Array As ArrayList, ByVal Count As Integer) As Double
        Dim Result As Double = 0.0#
        For i = 1 To Count
            Dim hTang As Double = Return_Chieu_Cao_Tang_by_ID(i)
            Result = Result + hTang
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Draws the table grid: three left strips of widths DX1, DX2 and DX3 ending at Xo, one cell
    ''' per column to the right, and two header bands of 350 each below Yo. The top is Yo plus the
    ''' total story height, extended by SYS_Frame_Block_4_Height when End_Story is False. Each row
    ''' gets a rotated group name and a level mark at its bottom, and the last row also gets a level
    ''' mark at its top.
    ''' </summary>
    Sub Draw_Frame_Type3(ByVal Column_Array As ArrayList,
                           ByVal Story_Array As ArrayList,
                             ByVal End_Story As Boolean,
                           ByVal Xo As Double, ByVal Yo As Double)
        Dim i, j As Integer
        Dim DX As Integer
        DX = SYS_Frame_Cx
        Dim D_Rong_Khung As Decimal = 350
        Dim tX, Y1, Y2 As Double
        tX = Xo
        Y1 = Yo
        Y2 = Yo + Return_Story_All_Height(Story_Array)
        If End_Story = False Then Y2 = Yo + Return_Story_All_Height(Story_Array) + SYS_Frame_Block_4_Height
        ' The outer left line and the DX2|DX3 line drop through both header bands, while the
        ' DX1|DX2 line stops at Yo. Header texts sit 100 above the line between the two bands.
        Call Add_Linec_with_Color(tX - SYS_Frame_Type1_DX1 - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3, Y1 - 2 * D_Rong_Khung, tX - SYS_Frame_Type1_DX1 - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3, Y2, LA_KHAC, 154)
        Call Add_Linec_with_Color(tX - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3, Y1, tX - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3, Y2, LA_KHAC, 154)
        Call Add_Text_M_BIGText(tX - SYS_Frame_Type1_DX1 / 2 - SYS_Frame_Type1_DX2 / 2 - SYS_Frame_Type1_DX3, Y1 - D_Rong_Khung + 100, "CAO ĐỘ")
        Call Add_Linec_with_Color(tX - SYS_Frame_Type1_DX3, Y1 - 2 * D_Rong_Khung, tX - SYS_Frame_Type1_DX3, Y2, LA_KHAC, 154)
        Call Add_Text_M_BIGText(tX - SYS_Frame_Type1_DX3 / 2, Y1 - D_Rong_Khung + 100, "MẶT ĐỨNG")
        Call Add_Frame_Block_1_New(tX - SYS_Frame_Type1_DX3 + 380, Y1 - 320, "FRAME_BLOCK_L1")


        Call Add_Linec_with_Color(Xo, Y1 - 2 * D_Rong_Khung, Xo, Y2, LA_KHAC, 154)
        For i = 1 To Column_Array.Count
            tX = Xo + i * DX
            If i = Column_Array.Count Then
                Call Add_Linec_with_Color(tX, Y1 - 2 * D_Rong_Khung, tX, Y2, LA_KHAC, 154)
            Else
                Call Add_Linec_with_Color(tX, Y1 - D_Rong_Khung, tX, Y2, LA_KHAC, 154)
            End If
            Call Add_Text_M_BIGText(tX - SYS_Frame_Cx / 2, Y1 - D_Rong_Khung + 100, molSYS_VAR.Data_Column_List(Column_Array.Item(i - 1)).A_Label.Trim + " (SL: " + CStr(molSYS_VAR.Data_Column_List(Column_Array.Item(i - 1)).D_Quantity) + ")")
        Next

        ' tX is the last column's right edge here, so subtracting half the total width centres the
        ' caption over all cells.
        Call Add_Text_M_BIGText(tX - SYS_Frame_Cx * Column_Array.Count / 2, Y1 - 2 * D_Rong_Khung + 100, "MẶT CẮT")

        tX = Xo - SYS_Frame_Type1_DX1 - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3
        Dim X1 As Double = Xo + DX * Column_Array.Count
        Y1 = Yo
        Call Add_Linec_with_Color(tX, Y1, X1, Y1, LA_KHAC, 154)

        Dim yp As Double = 0
        ' For rows below the last, the line crosses the DX1 and DX2 strips and the cells but
        ' leaves the DX3 strip open. The last row is closed across the full width only when
        ' End_Story is True. yp carries each row's top so the next row's level mark sits at that
        ' row's bottom.
        For j = 1 To Story_Array.Count
            Dim GroupStory_ID As Integer = Return_Story_Group_ID_by_Story_ID(Story_Array(j - 1) - 1)
            ' Dh is the height returned for the row's group; it places the rotated group name at
            ' mid-height of the row.
            Dim tBeam As Double = Return_Chieu_Cao_Tang_by_ID(GroupStory_ID)
            Dim tDienTich As Double = tBeam
            Dim Dh As Double = tDienTich
            Y1 = Yo + Return_Story_All_Height(Story_Array, j)
            If j < Story_Array.Count Then
                Call Add_Linec_with_Color(tX, Y1, tX + SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2, Y1, LA_KHAC, 154)
                Call Add_Linec_with_Color(Xo, Y1, X1, Y1, LA_KHAC, 154)
            Else
                If End_Story = True Then
                    Call Add_Linec_with_Color(tX, Y1, X1, Y1, LA_KHAC, 154)
                End If
            End If
            Call Add_Text_M_BIGText_R90(tX + SYS_Frame_Type1_DX1 - 100, Y1 - Dh / 2, Return_Story_Group_Name_by_IDc(Story_Array(j - 1) - 1))
            Dim Cao_Do As ArrayList = Return_Story_Group_Level(Story_Array(j - 1) - 1, False)
            If j = 1 Then
                Call Add_CosCDc(tX + SYS_Frame_Type1_DX1 + 25, Yo, Cao_Do)
            Else
                Call Add_CosCDc(tX + SYS_Frame_Type1_DX1 + 25, yp, Cao_Do)
            End If
            yp = Y1
            If j = Story_Array.Count Then
                Cao_Do = Return_Story_Group_Level(Story_Array(j - 1) - 1, True)
                Call Add_CosCDc(tX + SYS_Frame_Type1_DX1 + 25, Y1, Cao_Do)
            End If
        Next
        ' The band line at Yo - 350 spans only the cells, because tX plus the three strip widths
        ' equals Xo. The bottom line at Yo - 700 spans the full width.
        Call Add_Linec_with_Color(tX + SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2 + SYS_Frame_Type1_DX3, Yo - D_Rong_Khung, X1, Yo - D_Rong_Khung, LA_KHAC, 154)
        Call Add_Linec_with_Color(tX, Yo - 2 * D_Rong_Khung, X1, Yo - 2 * D_Rong_Khung, LA_KHAC, 154)
    End Sub

    ''' <summary>
    ''' Entry for the fixed-row layout. Compared with Draw_Column_Type3_Ex, it stamps spacings by
    ''' group index, uses narrower cells, and spaces tables with no 500 gap. Rows are SYS_Frame_Cy
    ''' high, there is no elevation pass, and statistics come from Column_Thong_Ke_Collected1.
    ''' </summary>
    Sub Draw_Column_Type3_Ex1(Optional QickDrawOpen As Boolean = False)
        Dim i, j, k, m2 As Integer
        For i = 1 To molSYS_VAR.Data_Column_Num
            For j = 1 To molSYS_VAR.Data_Story_Num
                k = Return_Story_Group_ID_by_Story_ID(j)
                ' k is the group of story j, so each group's entry receives the same spacing once
                ' for every story it contains.
                molSYS_VAR.Data_Column_Properties_List(i, k).D_Stirrup.F_Sub_A = SYS_DESIGN_Stirrup_A_Sub
            Next
        Next

        Dim Point As Point3d
        Point = Get_Pointc(" Chọn điểm chèn cột: ")
        If SYS_GET_OUTc Then Exit Sub
        ' SYS_Frame_Block_4_Height must be set before the tables are laid out, because frames of
        ' tables that do not end the stack extend upward by it. It is 1250 when
        ' SYS_Vi_Tri_Noi_Thep is GiuaCot and 900 otherwise.
        If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
            SYS_Frame_Block_4_Height = 1250
        Else
            SYS_Frame_Block_4_Height = 900
        End If
        Dim mXo As Double = Point.X
        Dim mYo As Double = Point.Y

        Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat1()

        Dim Page_Width As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).B_Width
        Dim DX As Double = SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2 + SYS_Frame_Type1_DX3 + 2 * SYS_Frame_Cx
        Dim frameCol = 2
        Do While DX < Page_Width * SYS_Page_Size_Scale
            frameCol += 1
            DX = SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2 + SYS_Frame_Type1_DX3 + frameCol * SYS_Frame_Cx
        Loop
        frameCol -= 1

        frameCol = 1
        ' Each table holds one column, and DX here is the three strips plus one cell with no extra
        ' gap. The next table's left strip therefore starts exactly at the previous table's right
        ' edge.
        DX = SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2 + SYS_Frame_Type1_DX3 + frameCol * SYS_Frame_Cx

        Dim nTable As Integer = 0

        For i = 1 To molSYS_VAR.Data_Column_Num Step frameCol
            Dim Column_Array As New ArrayList
            For m2 = 1 To frameCol
                Dim kcot As Integer = i + m2 - 1
                If kcot <= molSYS_VAR.Data_Column_Num Then
                    Column_Array.Add(kcot)
                End If
            Next
            nTable = nTable + 1
            Draw_Column_Type3_Array_Ex1(Column_Array, mXo + (nTable - 1) * DX, mYo)
        Next

        Column_Thong_Ke_Collected1()
        Draw_Bang_Thong_Ke_Thep_Cot(mXo, mYo - TK_Numc * 90 + 350 - 1000)
    End Sub
    ''' <summary>
    ''' Same scan as Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat, but the cell width has no 500 allowance:
    ''' Cx_Max = 400 gives SYS_Frame_Cx = 1700 + 800 = 2500. Height rounding is identical.
    ''' </summary>
    Sub Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat1()
        Dim i, j As Integer
        Dim Cx_Max As Integer = 0
        Dim Cy_Max As Integer = 0
        Dim CH As COLUMN_SECTION_INFO
        For i = 1 To molSYS_VAR.Data_Column_Num
            For j = 1 To molSYS_VAR.Data_Story_Group_Num
                If molSYS_VAR.Data_Column_Properties_List(i, j).A_Exist = True Then
                    CH = molSYS_VAR.Data_Column_Properties_List(i, j).B_Section
                    If Cx_Max < CH.A_Cx Then
                        Cx_Max = CH.A_Cx
                    End If
                    If Cy_Max < CH.B_Cy Then
                        Cy_Max = CH.B_Cy
                    End If
                End If
            Next
        Next
        SYS_Cx_Max = Cx_Max
        SYS_Cy_Max = Cy_Max
        SYS_Frame_Cx = 1700 + 2 * SYS_Cx_Max
        SYS_Frame_Cy = 1400 + SYS_Cy_Max
        If SYS_Frame_Cy <= 2500 Then
            SYS_Frame_Cy = 2500
        Else
            If SYS_Frame_Cy <= 2700 Then
                SYS_Frame_Cy = 2700
            Else
                If SYS_Frame_Cy <= 2900 Then
                    SYS_Frame_Cy = 2900
                Else
                    SYS_Frame_Cy = 3100
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same batching as Draw_Column_Type3_Array_Ex, except that Story_Array holds plain group
    ''' indices, which Draw_Column_Type3_Table_Ex1 and Draw_Frame_Type31 use directly.
    ''' </summary>
    Sub Draw_Column_Type3_Array_Ex1(ByVal Column_Array As ArrayList,
                                    ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim Page_Height As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).C_Height
        Dim DY As Double = 700 + 2 * SYS_Frame_Cy + SYS_Frame_Block_4_Height
        Dim Num_Frame As Integer = 2
        Do While DY < Page_Height * SYS_Page_Size_Scale
            Num_Frame = Num_Frame + 1
            DY = 700 + Num_Frame * SYS_Frame_Cy + SYS_Frame_Block_4_Height
        Loop
        Num_Frame = Num_Frame - 1
        ' With 100 groups per table, a batch normally produces one table; any further tables would
        ' stack 1.5 page heights higher.
        Num_Frame = 100
        Dim Num_Story_End As Integer = molSYS_VAR.Data_Story_Group_Num
        Dim Num_Story_Start As Integer = 1
        Dim Found As Boolean = False
        For i = 1 To molSYS_VAR.Data_Story_Group_Num
            For j = 1 To Column_Array.Count
                Dim k As Integer
                k = Column_Array.Item(j - 1)
                If molSYS_VAR.Data_Column_Properties_List(k, i).A_Exist = True Then
                    Num_Story_Start = i
                    Found = True
                    Exit For
                End If
            Next
            If Found Then Exit For
        Next
        Found = False
        For i = molSYS_VAR.Data_Story_Group_Num To 1 Step -1
            For j = 1 To Column_Array.Count
                Dim k As Integer
                k = Column_Array.Item(j - 1)
                If molSYS_VAR.Data_Column_Properties_List(k, i).A_Exist = True Then
                    Num_Story_End = i
                    Found = True
                    Exit For
                End If
            Next
            If Found Then Exit For
        Next
        Num_Story_Start = 1
        Dim nTable As Integer = 0
        For i = Num_Story_Start To molSYS_VAR.Data_Story_Group_Num Step Num_Frame
            Dim Story_Array As New ArrayList
            Dim End_Story As Boolean = False
            For j = 1 To Num_Frame
                Dim k As Integer
                k = i + j - 1
                If k <= Num_Story_End Then
                    Story_Array.Add(k)
                End If
                If k = Num_Story_End Or k = molSYS_VAR.Data_Story_Group_Num Then
                    End_Story = True
                End If
            Next
            nTable = nTable + 1
            Call Draw_Column_Type3_Table_Ex1(Column_Array, Story_Array,
                                  End_Story, Xo,
                                  Yo + (nTable - 1) * Page_Height * 1.5)
        Next
    End Sub

    ''' <summary>
    ''' Places each section in a uniform grid of SYS_Frame_Cx by SYS_Frame_Cy cells, looking up the
    ''' entry by column and group index. Example: SYS_Frame_Cy = 2700, row 2 and B_Cy = 500 give a
    ''' centre Y of Yo + 5400 - 500 - 250 = Yo + 4650, which puts the section's top 500 below the
    ''' row top.
    ''' </summary>
    Sub Draw_Column_Type3_Table_Ex1(ByVal Column_Array As ArrayList,
                                    ByVal Story_Array As ArrayList,
                                    ByVal End_Story As Boolean,
                                    ByVal Xo As Decimal, ByVal Yo As Decimal)
        Call Draw_Frame_Type31(Column_Array, Story_Array, End_Story, Xo, Yo)
        For i = 1 To Column_Array.Count
            For j = 1 To Story_Array.Count
                Dim DX As Integer = SYS_Frame_Cx
                Dim DY As Integer = SYS_Frame_Cy
                Dim Cot, Tang As Integer
                Cot = Column_Array.Item(i - 1)
                Tang = Story_Array.Item(j - 1)
                Dim mCH As COLUMN_SECTION_INFO = molSYS_VAR.Data_Column_Properties_List(Cot, Tang).B_Section
                Dim CH_Xo As Double = Xo + DX * (i - 1) + 600 + mCH.A_Cx / 2
                Dim CH_Yo As Double = Yo + DY * j - 500 - mCH.B_Cy / 2
                If molSYS_VAR.Data_Column_Properties_List(Cot, Tang).A_Exist = True Then
                    Call Draw_Column_Type3_Section_Ex(Cot, Tang, CH_Xo, CH_Yo)
                    Call Draw_Column_Type3_Section_Ghi_Chu_Goc_Frame(Cot, Tang, Xo + DX * i, Yo + DY * (j - 1))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws the same grid as Draw_Frame_Type3, but with rows of constant height SYS_Frame_Cy. It
    ''' also adds a frame block in the DX3 strip at the top of each row where the first column
    ''' exists.
    ''' </summary>
    Sub Draw_Frame_Type31(ByVal Column_Array As ArrayList,
                          ByVal Story_Array As ArrayList,
                          ByVal End_Story As Boolean,
                          ByVal Xo As Double, ByVal Yo As Double)
        Dim i, j As Integer
        Dim DX As Integer = SYS_Frame_Cx
        Dim DY As Integer = SYS_Frame_Cy
        Dim D_Rong_Khung As Decimal = 350
        Dim tX, Y1, X1, Y2 As Double
        tX = Xo
        Y1 = Yo
        Y2 = Yo + DY * Story_Array.Count
        If End_Story = False Then Y2 = Yo + DY * Story_Array.Count + SYS_Frame_Block_4_Height
        Call Add_Linec_with_Color(tX - SYS_Frame_Type1_DX1 - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3, Y1 - 2 * D_Rong_Khung, tX - SYS_Frame_Type1_DX1 - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3, Y2, LA_KHAC, 154)
        Call Add_Linec_with_Color(tX - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3, Y1, tX - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3, Y2, LA_KHAC, 154)
        Call Add_Text_M_BIGText(tX - SYS_Frame_Type1_DX1 / 2 - SYS_Frame_Type1_DX2 / 2 - SYS_Frame_Type1_DX3, Y1 - D_Rong_Khung + 100, "CAO ĐỘ")
        Call Add_Linec_with_Color(tX - SYS_Frame_Type1_DX3, Y1 - 2 * D_Rong_Khung, tX - SYS_Frame_Type1_DX3, Y2, LA_KHAC, 154)
        Call Add_Text_M_BIGText(tX - SYS_Frame_Type1_DX3 / 2, Y1 - D_Rong_Khung + 100, "MẶT ĐỨNG")
        Call Add_Frame_Block_1_New(tX - SYS_Frame_Type1_DX3 + 380, Y1 - 320, "FRAME_BLOCK_L1")

        Call Add_Linec_with_Color(tX, Y1 - 2 * D_Rong_Khung, tX, Y2, LA_KHAC, 154)
        For i = 1 To Column_Array.Count
            tX = Xo + i * DX
            If i = Column_Array.Count Then
                Call Add_Linec_with_Color(tX, Y1 - 2 * D_Rong_Khung, tX, Y2, LA_KHAC, 154)
            Else
                Call Add_Linec_with_Color(tX, Y1 - D_Rong_Khung, tX, Y2, LA_KHAC, 154)
            End If
            Call Add_Text_M_BIGText(tX - SYS_Frame_Cx / 2, Y1 - D_Rong_Khung + 100, molSYS_VAR.Data_Column_List(Column_Array.Item(i - 1)).A_Label.Trim + " (SL: " + CStr(molSYS_VAR.Data_Column_List(Column_Array.Item(i - 1)).D_Quantity) + ")")
        Next

        Call Add_Text_M_BIGText(tX - SYS_Frame_Cx * Column_Array.Count / 2, Y1 - 2 * D_Rong_Khung + 100, "MẶT CẮT")

        tX = Xo - SYS_Frame_Type1_DX1 - SYS_Frame_Type1_DX2 - SYS_Frame_Type1_DX3
        X1 = Xo + DX * Column_Array.Count
        Y1 = Yo
        Call Add_Linec_with_Color(tX, Y1, X1, Y1, LA_KHAC, 154)

        For j = 1 To Story_Array.Count
            Y1 = Yo + j * DY
            If j < Story_Array.Count Then
                Call Add_Linec_with_Color(tX, Y1, tX + SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2, Y1, LA_KHAC, 154)
                Call Add_Linec_with_Color(Xo, Y1, X1, Y1, LA_KHAC, 154)
            Else
                If End_Story = True Then
                    Call Add_Linec_with_Color(tX, Y1, X1, Y1, LA_KHAC, 154)
                End If
            End If
            Call Add_Text_M_BIGText_R90(tX + SYS_Frame_Type1_DX1 - 100, Y1 - DY / 2, Return_Story_Group_Name_by_IDc(Story_Array(j - 1)))
            Dim Cao_Do_Tren, Cao_Do As ArrayList
            ' The block is placed when the table's first column exists in row j. Tang_Cuoi is True
            ' only for the top row of a table that ends the stack, and the block receives the
            ' column ID and row number.
            If molSYS_VAR.Data_Column_Properties_List(Column_Array.Item(0), j).A_Exist = True Then
                Dim Tang_Cuoi As Boolean = End_Story And j = Story_Array.Count
                Call Add_Frame_Block_2_New(Xo - SYS_Frame_Type1_DX3, Y1, Tang_Cuoi, Column_Array.Item(0), j)
            End If
            Cao_Do_Tren = Return_Story_Group_Level(Story_Array(j - 1), True)
            Cao_Do = Return_Story_Group_Level(Story_Array(j - 1), False)
            ' Each row's base level is marked at its bottom (Y1 - DY), and the top row also gets
            ' its upper level at its top.
            Call Add_CosCDc(tX + SYS_Frame_Type1_DX1 + 25, Y1 - DY, Cao_Do)
            If j = Story_Array.Count Then
                Cao_Do = Return_Story_Group_Level(Story_Array(j - 1), True)
                Call Add_CosCDc(tX + SYS_Frame_Type1_DX1 + 25, Y1, Cao_Do)
            End If
        Next
        Call Add_Linec_with_Color(tX + SYS_Frame_Type1_DX1 + SYS_Frame_Type1_DX2 + SYS_Frame_Type1_DX3, Yo - D_Rong_Khung, X1, Yo - D_Rong_Khung, LA_KHAC, 154)
        Call Add_Linec_with_Color(tX, Yo - 2 * D_Rong_Khung, X1, Yo - 2 * D_Rong_Khung, LA_KHAC, 154)
    End Sub

    ''' <summary>
    ''' Draws one cell's section centred at (Xo, Yo). For a non-rectangular column the shared entry
    ''' is first altered so B_Cy equals A_Cx and F_nCy is 0; all later reads, including the notes,
    ''' then see a circle of diameter A_Cx. Detached stirrup copies are drawn SYS_Cx_Max + 950 to
    ''' the right of each centre (plus 75 for the outer one), so copies line up across cells.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Ex(ByVal Col_ID As Integer, ByVal Story_ID As Integer,
                                     ByVal Xo As Double, ByVal Yo As Double)
        Dim CInfo As DATA_COLUMN_INFO = molSYS_VAR.Data_Column_List(Col_ID)
        If CInfo.F_Rectangle = False Then
            molSYS_VAR.Data_Column_Properties_List(Col_ID, Story_ID).B_Section.B_Cy = molSYS_VAR.Data_Column_Properties_List(Col_ID, Story_ID).B_Section.A_Cx
            molSYS_VAR.Data_Column_Properties_List(Col_ID, Story_ID).C_Bar.F_nCy = 0
        End If
        Dim CP As DATA_COLUMN_PROPERTIES_INFO = molSYS_VAR.Data_Column_Properties_List(Col_ID, Story_ID)
        Dim CH As COLUMN_SECTION_INFO = CP.B_Section
        Dim NorlazoVe As Double = bv_thep()
        Dim KhoangHo As Double = 15
        Dim stt As String = "2"
        ' In the rectangular path, order matters: Draw_Column_Type3_Section_Stirrup_Named assigns
        ' the labels that _Stirrup_X, _Stirrup_Y and the stirrup notes print. The outer stirrup is
        ' inset by cover plus 15 on each side; with a cover of 25, a 400 by 600 section gets a 320
        ' by 520 stirrup.
        If CInfo.F_Rectangle Then
            Call Add_Rectangule(Xo - CH.A_Cx / 2, Yo - CH.B_Cy / 2, CH.A_Cx, CH.B_Cy, LA_BT)
            Call Draw_Column_Type3_Section_DIM(Col_ID, Story_ID, Xo, Yo)
            Call Draw_Column_Type3_Section_SNode(Col_ID, Story_ID, Xo, Yo)
            Call Draw_Stirrup_Rectangule(Xo - CH.A_Cx / 2 + NorlazoVe + KhoangHo, Yo - CH.B_Cy / 2 + NorlazoVe + KhoangHo, CH.A_Cx - 2 * NorlazoVe - 2 * KhoangHo, CH.B_Cy - 2 * NorlazoVe - 2 * KhoangHo)
            ' The detached outer stirrup sits 75 further right and 75 lower than the inner-tie
            ' copies. Its leader and label 2 hang 50 below its bottom edge.
            Call Draw_Stirrup_Rectangule(Xo - CH.A_Cx / 2 + NorlazoVe + KhoangHo + SYS_Cx_Max + 950 + 75, Yo - CH.B_Cy / 2 + NorlazoVe + KhoangHo - 75, CH.A_Cx - 2 * NorlazoVe - 2 * KhoangHo, CH.B_Cy - 2 * NorlazoVe - 2 * KhoangHo)
            Call Add_SoThepc(Xo + SYS_Cx_Max + 950 + 75, Yo - CH.B_Cy / 2 + NorlazoVe - 75 - 50 - SYS_D_TextH_SMc, stt)
            Call Add_Linec_with_Color(Xo + SYS_Cx_Max + 950 + 75, Yo - CH.B_Cy / 2 + NorlazoVe - 75, Xo + SYS_Cx_Max + 950 + 75, Yo - CH.B_Cy / 2 + NorlazoVe - 75 - 50, LA_TEXT, 154)
            Call Add_Stickc_with_Layer(Xo + SYS_Cx_Max + 950 + 75, Yo - CH.B_Cy / 2 + NorlazoVe - 75, LA_TEXT)
            Call Draw_Column_Type3_Section_Stirrup_Named(Col_ID, Story_ID)
            Call Draw_Column_Type3_Section_Stirrup_X(Col_ID, Story_ID, Xo, Yo)
            Call Draw_Column_Type3_Section_Stirrup_Y(Col_ID, Story_ID, Xo, Yo)
            Call Draw_Column_Type3_Section_Ghi_Chu_Cot_Dai(Col_ID, Story_ID, Xo + CH.A_Cx / 2, Yo + CH.B_Cy / 2, stt)
            Call Draw_Column_Type3_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - CH.A_Cx / 2, Yo - CH.B_Cy / 2, Nothing)
        Else
            ' Circular path: a concrete outline of diameter A_Cx, a stirrup circle of radius A_Cx
            ' / 2 minus cover, and a detached stirrup copy to the right. The bar positions
            ' returned by Draw_Column_Type3_Section_SNode are passed on so the main-bar note can
            ' aim its leaders.
            Call Add_Circle(Xo, Yo, 0.5 * CH.A_Cx, LA_BT)
            Call Add_Circle(Xo, Yo, 0.5 * CH.A_Cx - NorlazoVe, LA_TD)
            Call Add_Circle(Xo + SYS_Cx_Max + 950 + 75 - 0.5 * CH.A_Cx, Yo, 0.5 * CH.A_Cx - NorlazoVe, LA_TD)
            Call Add_SoThepc(Xo + SYS_Cx_Max + 950 + 75 - 0.5 * CH.A_Cx, Yo - CH.A_Cx / 2 + NorlazoVe - 50 - SYS_D_TextH_SMc, stt)
            Call Add_Linec_with_Color(Xo + SYS_Cx_Max + 950 + 75 - 0.5 * CH.A_Cx, Yo - CH.A_Cx / 2 + NorlazoVe, Xo + SYS_Cx_Max + 950 + 75 - 0.5 * CH.A_Cx, Yo - CH.A_Cx / 2 + NorlazoVe - 50, LA_TEXT, 154)
            Call Add_Stickc_with_Layer(Xo + SYS_Cx_Max + 950 + 75 - 0.5 * CH.A_Cx, Yo - CH.A_Cx / 2 + NorlazoVe, LA_TEXT)
            Call Draw_Column_Type3_Section_DIM(Col_ID, Story_ID, Xo, Yo)
            Dim pos As List(Of POSITION_INFO) = Draw_Column_Type3_Section_SNode(Col_ID, Story_ID, Xo, Yo)
            Call Draw_Column_Type3_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - CH.A_Cx / 2, Yo - CH.B_Cy / 2, pos)
        End If
    End Sub

    Sub Draw_Column_Type3_Section_DIM(ByVal Col_ID As Integer, ByVal Story_ID As Integer,
                                      ByVal Xo As Double, ByVal Yo As Double)
        If molSYS_VAR.Data_Column_Properties_List(Col_ID, Story_ID).A_Exist = False Then Exit Sub
        Dim CH As COLUMN_SECTION_INFO = molSYS_VAR.Data_Column_Properties_List(Col_ID, Story_ID).B_Section
        Dim X1 As Double = Xo - CH.A_Cx / 2
        Dim X2 As Double = X1 + CH.A_Cx
        Dim Y1 As Double = Yo - CH.B_Cy / 2
        Dim Y2 As Double = Y1 + CH.B_Cy
        Call Add_DimXc(X1, X1 + CH.A_Cx, Y1 - 100, -SYS_D_DimFoot1c)
        Call Add_DimYc(X2 + 100, Y1, Y1 + CH.B_Cy, SYS_D_DimFoot1c)
    End Sub

    ''' <summary>
    ''' Places the bars. The count comes from G_Tong_So_Luong_Thep, and each position from
    ''' Return_SNode_Position_by_IDc relative to the centre, shifted by (Xo, Yo). With sub bars,
    ''' indices for which NUMBER_Check_So_Chan is True get BLOCK.TC_1 and the rest get BLOCK.TC;
    ''' without sub bars all get BLOCK.TC. The list keeps bar order, which the circular main-bar
    ''' note relies on when it steps by index.
    ''' </summary>
    Function Draw_Column_Type3_Section_SNode(ByVal Col_ID As Integer, ByVal GStory_ID As Integer,
                                             ByVal Xo As Double, ByVal Yo As Double) As List(Of POSITION_INFO)
        Dim Result As New List(Of POSITION_INFO)
        Dim CP As DATA_COLUMN_PROPERTIES_INFO = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim CB As COLUMN_BAR_INFO = CP.C_Bar
        For i As Integer = 1 To molSYS_TYPE_Extentsions.G_Tong_So_Luong_Thep(CB, Col_ID)
            Dim P As POSITION_INFO = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, i)
            P.A_X = P.A_X + Xo
            P.B_Y = P.B_Y + Yo
            Result.Add(P)
            If NUMBER_Check_So_Chan(i) And molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub Then
                Call Add_SNodec_tenBlock(P.A_X, P.B_Y, "BLOCK.TC_1")
            Else
                Call Add_SNodec_tenBlock(P.A_X, P.B_Y, "BLOCK.TC")
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Numbers inner ties from 3 in this order: Y-list type 2, Y-list type 1, X-list type 2, X-list
    ''' type 1. Each kind shares one label, and the counter advances only if that kind exists; on a
    ''' square section the X kinds reuse the matching Y labels. Example with all four kinds: square
    ''' gives 3, 4, 3, 4, and non-square gives 3, 4, 5, 6. Labels are written into molSYS_VAR and
    ''' persist.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Stirrup_Named(ByVal Col_ID As Integer, ByVal Story_ID As Integer)
        Dim Label As Integer = 3
        Dim CP As DATA_COLUMN_PROPERTIES_INFO = molSYS_VAR.Data_Column_Properties_List(Col_ID, Story_ID)
        Dim CH As COLUMN_SECTION_INFO = CP.B_Section
        Dim CS As COLUMN_STIRRUP_INFO = CP.D_Stirrup
        Dim Co_Y2 As Boolean = False
        Dim Co_Y1 As Boolean = False
        Dim Co_X2 As Boolean = False
        Dim Vuong As Boolean = False
        If CH.B_Cy = CH.A_Cx Then Vuong = True
        Dim Label_Y2, Label_Y1 As Integer
        For i As Integer = 1 To CS.H_Sub_Ny
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_Y_List(Col_ID, Story_ID, i)
            If ST.B_Type = 2 Then
                molSYS_VAR.Data_Column_Stirrup_Y_List(Col_ID, Story_ID, i).A_Label = Label
                Co_Y2 = True
            End If
        Next
        Label_Y2 = Label
        If Co_Y2 Then Label = Label + 1
        For i As Integer = 1 To CS.H_Sub_Ny
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_Y_List(Col_ID, Story_ID, i)
            If ST.B_Type = 1 Then
                molSYS_VAR.Data_Column_Stirrup_Y_List(Col_ID, Story_ID, i).A_Label = Label
                Co_Y1 = True
            End If
        Next
        Label_Y1 = Label
        If Co_Y1 Then Label = Label + 1
        For i As Integer = 1 To CS.G_Sub_Nx
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_X_List(Col_ID, Story_ID, i)
            If ST.B_Type = 2 Then
                molSYS_VAR.Data_Column_Stirrup_X_List(Col_ID, Story_ID, i).A_Label = If(Vuong And Co_Y2, Label_Y2, Label)
                Co_X2 = True
            End If
        Next
        If Co_X2 Then Label = Label + 1
        For i As Integer = 1 To CS.G_Sub_Nx
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_X_List(Col_ID, Story_ID, i)
            If ST.B_Type = 1 Then
                molSYS_VAR.Data_Column_Stirrup_X_List(Col_ID, Story_ID, i).A_Label = If(Vuong And Co_Y1, Label_Y1, Label)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws the ties in Data_Column_Stirrup_Y_List as horizontal elements, using node numbers
    ''' derived from the bar IDs, nCx and nCy. Type 2 is a single tie at node N1's height spanning
    ''' to node N2's X; type 1 is a rectangle from N1 across to N2 and vertically to N3. Example:
    ''' nCx = 4, nCy = 5 and ID1 = 2 give N1 = 8 + 10 - 3 - 2 + 1 = 14 and N2 = 4 + 2 - 1 = 5. Each
    ''' tie is repeated SYS_Cx_Max + 950 to the right with a labelled leader.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Stirrup_X(ByVal Col_ID As Integer, ByVal GStory_ID As Integer,
                                            ByVal Xo As Double, ByVal Yo As Double)
        Dim CP As DATA_COLUMN_PROPERTIES_INFO = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim CB As COLUMN_BAR_INFO = CP.C_Bar
        Dim CS As COLUMN_STIRRUP_INFO = CP.D_Stirrup
        For i As Integer = 1 To CS.H_Sub_Ny
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If ST.B_Type = 2 Then
                Dim ID1 As Integer = ST.C_Bar_ID_1
                Dim N1 As Integer = 2 * CB.E_nCx + 2 * CB.F_nCy - 3 - ID1 + 1
                Dim N2 As Integer = CB.E_nCx + ID1 - 1
                Dim X1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N1).A_X
                Dim X2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N2).A_X
                Dim Y1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N1).B_Y
                Call Draw_Stirrup_CX(X1 + Xo, Y1 + Yo, X2 - X1)
                Dim X3 As Decimal = X1 + Xo + SYS_Cx_Max + 950
                Call Draw_Stirrup_CX(X3, Y1 + Yo, X2 - X1)
                Call Add_SoThepc(X3 - SYS_Bar_Ao2c - 50 - SYS_D_TextH_SMc, Y1 + Yo, ST.A_Label)
                Call Add_Linec_with_Color(X3 - SYS_Bar_Ao2c, Y1 + Yo, X3 - SYS_Bar_Ao2c - 50, Y1 + Yo, LA_TEXT, 1)
            End If
        Next
        For i As Integer = 1 To CS.H_Sub_Ny
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If ST.B_Type = 1 Then
                Dim ID1 As Integer = ST.C_Bar_ID_1
                Dim ID2 As Integer = ST.D_Bar_ID_2
                Dim N1 As Integer = 2 * CB.E_nCx + 2 * CB.F_nCy - 3 - ID2 + 1
                Dim N2 As Integer = CB.E_nCx + ID2 - 1
                Dim N3 As Integer = 2 * CB.E_nCx + 2 * CB.F_nCy - 3 - ID1 + 1
                Dim X1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N1).A_X
                Dim X2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N2).A_X
                Dim Y1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N1).B_Y
                Dim Y2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N3).B_Y
                Call Draw_Stirrup_Rectangule(X1 + Xo, Y1 + Yo, X2 - X1, Y2 - Y1)
                Dim X3 As Decimal = X1 + Xo + SYS_Cx_Max + 950
                Call Draw_Stirrup_Rectangule(X3, Y1 + Yo, X2 - X1, Y2 - Y1)
                Call Add_SoThepc(X3 - SYS_Bar_Ao2c - 50 - SYS_D_TextH_SMc, Y1 + Yo + (Y2 - Y1) / 2, ST.A_Label)
                Call Add_Linec_with_Color(X3 - SYS_Bar_Ao2c, Y1 + Yo + (Y2 - Y1) / 2, X3 - SYS_Bar_Ao2c - 50, Y1 + Yo + (Y2 - Y1) / 2, LA_TEXT, 1)
                Call Add_Stickc_with_Layer(X3 - SYS_Bar_Ao2c, Y1 + Yo + (Y2 - Y1) / 2, LA_TEXT)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counterpart for Data_Column_Stirrup_X_List, drawn as vertical elements. N1 is the bar ID
    ''' itself and N2 = 2 * nCx + nCy - 2 - ID1 + 1, and the tie spans from N2's Y to N1's Y at N1's
    ''' X. Example: nCx = 4, nCy = 5 and ID1 = 2 give N2 = 10. Type 1 rectangles take their width
    ''' from node ID2. Labels sit above the copy, SYS_Bar_Ao2c + 50 clear of the bar.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Stirrup_Y(ByVal Col_ID As Integer, ByVal GStory_ID As Integer,
                                            ByVal Xo As Double, ByVal Yo As Double)
        Dim CP As DATA_COLUMN_PROPERTIES_INFO = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim CB As COLUMN_BAR_INFO = CP.C_Bar
        Dim CS As COLUMN_STIRRUP_INFO = CP.D_Stirrup
        For i As Integer = 1 To CS.G_Sub_Nx
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If ST.B_Type = 2 Then
                Dim ID1 As Integer = ST.C_Bar_ID_1
                Dim N1 As Integer = ID1
                Dim N2 As Integer = 2 * CB.E_nCx + CB.F_nCy - 2 - ID1 + 1
                Dim X1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N1).A_X
                Dim Y1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N2).B_Y
                Dim Y2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N1).B_Y
                Call Draw_Stirrup_CY(X1 + Xo, Y1 + Yo, Y2 - Y1)
                Dim X3 As Decimal = X1 + Xo + SYS_Cx_Max + 950
                Call Draw_Stirrup_CY(X3, Y1 + Yo, Y2 - Y1)
                Call Add_SoThepc(X3, Y2 + Yo + SYS_Bar_Ao2c + 50 + SYS_D_TextH_SMc, ST.A_Label)
                Call Add_Linec_with_Color(X3, Y2 + Yo + SYS_Bar_Ao2c, X3, Y2 + Yo + SYS_Bar_Ao2c + 50, LA_TEXT, 1)
            End If
        Next
        For i As Integer = 1 To CS.G_Sub_Nx
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If ST.B_Type = 1 Then
                Dim ID1 As Integer = ST.C_Bar_ID_1
                Dim ID2 As Integer = ST.D_Bar_ID_2
                Dim N1 As Integer = ID1
                Dim N2 As Integer = 2 * CB.E_nCx + CB.F_nCy - 2 - ID1 + 1
                Dim N3 As Integer = ID2
                Dim X1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N1).A_X
                Dim X2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N3).A_X
                Dim Y1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N2).B_Y
                Dim Y2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, N1).B_Y
                Call Draw_Stirrup_Rectangule(X1 + Xo, Y1 + Yo, X2 - X1, Y2 - Y1)
                Dim X3 As Decimal = X1 + Xo + SYS_Cx_Max + 950
                Call Draw_Stirrup_Rectangule(X3, Y1 + Yo, X2 - X1, Y2 - Y1)
                Call Add_SoThepc(X3 + (X2 - X1) / 2, Y2 + Yo + SYS_Bar_Ao2c + 50 + SYS_D_TextH_SMc, ST.A_Label)
                Call Add_Linec_with_Color(X3 + (X2 - X1) / 2, Y2 + Yo + SYS_Bar_Ao2c, X3 + (X2 - X1) / 2, Y2 + Yo + SYS_Bar_Ao2c + 50, LA_TEXT, 1)
                Call Add_Stickc_with_Layer(X3 + (X2 - X1) / 2, Y2 + Yo + SYS_Bar_Ao2c, LA_TEXT)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes stirrup leaders for a rectangular section whose top-right corner is (Xo, Yo); X_Trai
    ''' and Y_Duoi recover the left and bottom faces. Bar pitch is the clear span between outer bar
    ''' centres divided by the number of gaps. Example: A_Cx = 400, cover 25, SYS_Bar_Ao2c = 10 and
    ''' four bars give aX = (400 - 50 - 20) / 3 = 110.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Ghi_Chu_Cot_Dai(ByVal Col_ID As Integer, ByVal GStory_ID As Integer,
                                                  ByVal Xo As Double, ByVal Yo As Double,
                                                  ByVal stt_thepdai As String)
        Dim nX As Integer = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim nY As Integer = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        Dim Cx As Double = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx
        Dim Cy As Double = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy
        Dim aX As Double = (Cx - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (nX - 1)
        Dim aY As Double = (Cy - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (nY - 1)
        ' Buoc_Y is the smallest whole multiple of aY above 125 and is used to stack successive
        ' leaders. aY = 110 gives 2 * 110 = 220; aY = 60 gives 3 * 60 = 180.
        Dim So_Buoc As Double = Int(125 / aY) + 1
        Dim Buoc_Y As Double = So_Buoc * aY
        Dim X_Trai As Double = Xo - Cx
        Dim Y_Duoi As Double = Yo - Cy
        Dim X_Phai As Double = Xo + bv_thep()
        Dim Y_Tren As Double = Yo - bv_thep() - SYS_Bar_Ao2c
        Dim X_Ghi As Double = X_Phai + 300
        Dim X_So As Double = X_Ghi + SYS_D_TextH_SMc
        ' X_Dai is where type 1 tie leaders drop. It is measured from X_Trai + cover +
        ' SYS_Bar_Ao2c: two and a half pitches to the right when a side has more than two bars,
        ' otherwise half a pitch to the left.
        Dim X_Dai As Double = X_Trai + bv_thep() + SYS_Bar_Ao2c + If(nX > 2, 2.5 * aX, -0.5 * aX)
        Dim Fi As Integer = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
        Dim GhiChu As String = "%%c" & CStr(Fi) & SYS_Symbol_A & Regs.Get("ByDemands\NT\TKC", "aGiuaCot", 100, Nothing) & "(" & Regs.Get("ByDemands\NT\TKC", "aDauCot", 100, Nothing) & ")"
        ' The main stirrup leader runs from the label 300 right of the section to X_Phai - L_Moc,
        ' then down to the stirrup's top. L_Moc is 150 for sections wider than 250, otherwise half
        ' the width minus 25 (75 for a 200-wide section). The note uses the AutoCAD %%c diameter
        ' code followed by the middle spacing, with the head spacing in brackets.
        Dim L_Moc As Double = If(Cx > 250, 150, 0.5 * Cx - 25)
        Call Add_SoThepc(X_So, Y_Tren + (150 + bv_thep() + SYS_Bar_Ao2c), stt_thepdai)
        Call Add_Linec(X_Ghi, Y_Tren + (150 + bv_thep() + SYS_Bar_Ao2c), X_Phai - L_Moc, Y_Tren + (150 + bv_thep() + SYS_Bar_Ao2c), LA_KHAC)
        Call Add_Linec(X_Phai - L_Moc, Y_Tren + (150 + bv_thep() + SYS_Bar_Ao2c), X_Phai - L_Moc, Yo - bv_thep(), LA_KHAC)
        Call Add_Stickc(X_Phai - L_Moc, Yo - bv_thep())
        Call Add_Text_L_SMTextc_with_Layer(X_Phai - L_Moc, Y_Tren + 20 + (150 + bv_thep() + SYS_Bar_Ao2c), GhiChu, LA_TEXT)

        Dim Fi_Phu As Integer = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
        Dim a_Phu As Integer = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
        Dim X_Ghi2 As Double = X_Trai - 375
        Dim X_So2 As Double = X_Ghi2 - SYS_D_TextH_SMc
        Dim Y_Ghi2 As Double = Y_Duoi + 100
        Dim ListX As New List(Of Double)
        Dim Label_X As Integer = 0
        Dim Label_1 As Integer

        ' Type 2 ties in the X list share one leader along Y_Duoi + 100, running from 375 left of
        ' the section to the rightmost tie, with a tick at each tie. The number shown is the first
        ' tie's label, which Stirrup_Named gives to all of them.
        For i As Integer = 1 To molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If ST.B_Type = 2 Then
                Dim X_Thep As Double = X_Trai + bv_thep() + SYS_Bar_Ao2c + (ST.C_Bar_ID_1 - 1) * aX + SYS_Bar_Ao2c
                ListX.Add(X_Thep)
                If Label_X = 0 Then Label_X = ST.A_Label
            End If
        Next
        If ListX.Count > 0 Then
            Call Add_SoThepc(X_So2, Y_Ghi2, Label_X)
            Call Add_Linec(X_Ghi2, Y_Ghi2, ListX.Max, Y_Ghi2, LA_KHAC)
            For Each X_Thep As Double In ListX
                Call Add_Stickc(X_Thep, Y_Ghi2)
            Next
            GhiChu = "%%c" & CStr(Fi_Phu) & SYS_Symbol_A & CStr(a_Phu)
            Call Add_Text_L_SMTextc_with_Layer(X_Ghi2 + 15, Y_Ghi2 + 20, GhiChu, LA_TEXT)
        End If

        Dim X_Doc As Double = X_Trai + 100
        Dim Y_Ghi3 As Double = Y_Duoi - 100
        ' Type 2 ties in the Y list share a vertical leader 100 inside the left face. It rises
        ' from 100 below the section to the highest tie, with a tick at each one.
        Dim ListY As New List(Of Double)
        Dim Label_Y As Integer = 0
        For i As Integer = 1 To molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If ST.B_Type = 2 Then
                Dim Y_Thep As Double = Y_Duoi + bv_thep() + SYS_Bar_Ao2c + (nY - 1) * aY - (ST.C_Bar_ID_1 - 1) * aY - SYS_Bar_Ao2c
                ListY.Add(Y_Thep)
                If Label_Y = 0 Then Label_Y = ST.A_Label
            End If
        Next
        If ListY.Count > 0 Then
            Call Add_SoThepc(X_So2, Y_Ghi3, Label_Y)
            Call Add_Linec(X_Ghi2, Y_Ghi3, X_Doc, Y_Ghi3, LA_KHAC)
            Call Add_Linec(X_Doc, Y_Ghi3, X_Doc, ListY.Max, LA_KHAC)
            For Each Y_Thep As Double In ListY
                Call Add_Stickc(X_Doc, Y_Thep)
            Next
            GhiChu = "%%c" & CStr(Fi_Phu) & SYS_Symbol_A & CStr(a_Phu)
            Call Add_Text_L_SMTextc_with_Layer(X_Ghi2 + 15, Y_Ghi3 + 20, GhiChu, LA_TEXT)
        End If

        ' Type 1 Y-list ties are ticked at X_Dai, and their leader sits one Buoc_Y above the main
        ' stirrup label. With one tie, the vertical segment goes to that tie. It goes to the last
        ' tie when the leader is above the first, to the first when it is below the last, and
        ' otherwise spans first to last.
        Dim ListY1 As New ArrayList
        For i As Integer = 1 To molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If ST.B_Type = 1 Then
                Dim Y_Thep As Double = Y_Duoi + bv_thep() + SYS_Bar_Ao2c + (nY - 1) * aY - (ST.D_Bar_ID_2 - 1) * aY - SYS_Bar_Ao2c
                ListY1.Add(Y_Thep)
                Call Add_Stickc(X_Dai, Y_Thep)
                Label_1 = ST.A_Label
            End If
        Next
        If ListY1.Count > 0 Then
            Y_Tren += Buoc_Y
            Call Add_SoThepc(X_So, Y_Tren, Label_1)
            Call Add_Linec(X_Ghi, Y_Tren, X_Dai, Y_Tren, LA_KHAC)
            If ListY1.Count = 1 Then
                Call Add_Linec(X_Dai, Y_Tren, X_Dai, ListY1(0), LA_KHAC)
            ElseIf Y_Tren > ListY1(0) Then
                Call Add_Linec(X_Dai, Y_Tren, X_Dai, ListY1(ListY1.Count - 1), LA_KHAC)
            ElseIf Y_Tren < ListY1(ListY1.Count - 1) Then
                Call Add_Linec(X_Dai, Y_Tren, X_Dai, ListY1(0), LA_KHAC)
            Else
                Call Add_Linec(X_Dai, ListY1(0), X_Dai, ListY1(ListY1.Count - 1), LA_KHAC)
            End If
            Fi = Fi_Phu
            GhiChu = "%%c" & CStr(Fi) & SYS_Symbol_A & CStr(a_Phu)
            Call Add_Text_L_SMTextc_with_Layer(X_Ghi + 15, Y_Tren + 20, GhiChu, LA_TEXT)
        End If

        ' Type 1 X-list ties are ticked one Buoc_Y above the current Y_Tren, which is exactly
        ' where Y_Tren lands after its increment. The horizontal leader from the label therefore
        ' reaches the last tie at that height.
        Dim ListX1 As New ArrayList
        For i As Integer = 1 To molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If ST.B_Type = 1 Then
                Dim X_Thep As Double = X_Trai + bv_thep() + SYS_Bar_Ao2c + (ST.C_Bar_ID_1 - 1) * aX - SYS_Bar_Ao2c
                ListX1.Add(X_Thep)
                Call Add_Stickc(X_Thep, Y_Tren + Buoc_Y)
                Label_1 = ST.A_Label
            End If
        Next
        If ListX1.Count > 0 Then
            Y_Tren += Buoc_Y
            Call Add_SoThepc(X_So, Y_Tren, Label_1)
            Call Add_Linec(X_Ghi, Y_Tren, ListX1(ListX1.Count - 1), Y_Tren, LA_KHAC)
            Fi = Fi_Phu
            GhiChu = "%%c" & CStr(Fi) & SYS_Symbol_A & CStr(a_Phu)
            Call Add_Text_L_SMTextc_with_Layer(X_Ghi + 15, Y_Tren + 20, GhiChu, LA_TEXT)
        End If
    End Sub

    ''' <summary>
    ''' Variant of the stirrup notes for a section whose bottom-left corner is (Xo, Yo), with labels
    ''' 400 left of X_Phai. For each type 2 list, only the first tie found is annotated, each with
    ''' its own leader. Y-list leaders step up by Buoc_Y from half a pitch above the lowest bar row;
    ''' X-list leaders step down from half a pitch below the top row.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Ghi_Chu_Cot_Dai1(ByVal Col_ID As Integer, ByVal GStory_ID As Integer,
                                                   ByVal Xo As Double, ByVal Yo As Double,
                                                   ByVal stt_thepdai As String)
        Dim nX As Integer = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim nY As Integer = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        Dim aX As Double = (molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (nX - 1)
        Dim aY As Double = (molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (nY - 1)
        Dim So_Buoc As Double = Int(125 / aY) + 1
        Dim Buoc_Y As Double = So_Buoc * aY
        Dim X_Phai As Double = Xo + bv_thep()
        Dim Y_Ghi As Double = Yo + bv_thep() + SYS_Bar_Ao2c + aY / 2
        Dim X_Ghi As Double = X_Phai - 400
        Dim X_So As Double = X_Ghi - SYS_D_TextH_SMc
        Dim X_Dai As Double = Xo + bv_thep() + SYS_Bar_Ao2c + If(nX > 2, 2.5 * aX, -0.5 * aX)
        Dim Fi As Integer = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
        Dim GhiChu As String = "%%c" & CStr(Fi) & SYS_Symbol_A & Regs.Get("ByDemands\NT\TKC", "aGiuaCot", 100, Nothing) & "(" & Regs.Get("ByDemands\NT\TKC", "aDauCot", 100, Nothing) & ")"
        Dim L_Moc As Double = If(molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx > 250, 150, 0.5 * molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 25)
        Call Add_SoThepc(X_So, Y_Ghi - (150 + bv_thep() + SYS_Bar_Ao2c), stt_thepdai)
        Call Add_Linec(X_Ghi, Y_Ghi - (150 + bv_thep() + SYS_Bar_Ao2c), X_Phai + L_Moc, Y_Ghi - (150 + bv_thep() + SYS_Bar_Ao2c), LA_KHAC)
        Call Add_Linec(X_Phai + L_Moc, Y_Ghi - (150 + bv_thep() + SYS_Bar_Ao2c), X_Phai + L_Moc, Yo + bv_thep(), LA_KHAC)
        Call Add_Stickc(X_Phai + L_Moc, Yo + bv_thep())
        Call Add_Text_L_SMTextc_with_Layer(X_Ghi + 15, Y_Ghi + 20 - (150 + bv_thep() + SYS_Bar_Ao2c), GhiChu, LA_TEXT)

        Dim Label_1 As Integer
        For i As Integer = 1 To molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If ST.B_Type = 2 Then
                Y_Ghi += Buoc_Y
                Dim Y_Thep As Double = Yo + bv_thep() + SYS_Bar_Ao2c + (nY - 1) * aY - (ST.C_Bar_ID_1 - 1) * aY - SYS_Bar_Ao2c
                Call Add_SoThepc(X_So, Y_Ghi, ST.A_Label)
                Call Add_Linec(X_Ghi, Y_Ghi, X_Dai + aX, Y_Ghi, LA_KHAC)
                Call Add_Linec(X_Dai + aX, Y_Ghi, X_Dai + aX, Y_Thep, LA_KHAC)
                Call Add_Stickc(X_Dai + aX, Y_Thep)
                Fi = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                GhiChu = "%%c" & CStr(Fi) & SYS_Symbol_A & CStr(molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A)
                Call Add_Text_L_SMTextc_with_Layer(X_Ghi + 15, Y_Ghi + 20, GhiChu, LA_TEXT)
                Exit For
            End If
        Next

        Dim ListY1 As New ArrayList
        For i As Integer = 1 To molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If ST.B_Type = 1 Then
                Dim Y_Thep As Double = Yo + bv_thep() + SYS_Bar_Ao2c + (nY - 1) * aY - (ST.D_Bar_ID_2 - 1) * aY - SYS_Bar_Ao2c
                ListY1.Add(Y_Thep)
                Call Add_Stickc(X_Dai, Y_Thep)
                Label_1 = ST.A_Label
            End If
        Next
        If ListY1.Count > 0 Then
            Y_Ghi += Buoc_Y
            Call Add_SoThepc(X_So, Y_Ghi, Label_1)
            Call Add_Linec(X_Ghi, Y_Ghi, X_Dai, Y_Ghi, LA_KHAC)
            If ListY1.Count = 1 Then
                Call Add_Linec(X_Dai, Y_Ghi, X_Dai, ListY1(0), LA_KHAC)
            ElseIf Y_Ghi > ListY1(0) Then
                Call Add_Linec(X_Dai, Y_Ghi, X_Dai, ListY1(ListY1.Count - 1), LA_KHAC)
            ElseIf Y_Ghi < ListY1(ListY1.Count - 1) Then
                Call Add_Linec(X_Dai, Y_Ghi, X_Dai, ListY1(0), LA_KHAC)
            Else
                Call Add_Linec(X_Dai, ListY1(0), X_Dai, ListY1(ListY1.Count - 1), LA_KHAC)
            End If
            Fi = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            GhiChu = "%%c" & CStr(Fi) & SYS_Symbol_A & CStr(molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A)
            Call Add_Text_L_SMTextc_with_Layer(X_Ghi + 15, Y_Ghi + 20, GhiChu, LA_TEXT)
        End If

        Y_Ghi = Yo + bv_thep() + SYS_Bar_Ao2c + (nY - 1) * aY - aY / 2
        For i As Integer = 1 To molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If ST.B_Type = 2 Then
                Dim X_Thep As Double = Xo + bv_thep() + SYS_Bar_Ao2c + (ST.C_Bar_ID_1 - 1) * aX + SYS_Bar_Ao2c
                Call Add_SoThepc(X_So, Y_Ghi, ST.A_Label)
                Call Add_Linec(X_Ghi, Y_Ghi, X_Thep, Y_Ghi, LA_KHAC)
                Call Add_Stickc(X_Thep, Y_Ghi)
                Fi = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                GhiChu = "%%c" & CStr(Fi) & SYS_Symbol_A & CStr(molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A)
                Call Add_Text_L_SMTextc_with_Layer(X_Ghi + 15, Y_Ghi + 20, GhiChu, LA_TEXT)
                Y_Ghi -= Buoc_Y
                Exit For
            End If
        Next

        Dim ListX1 As New ArrayList
        For i As Integer = 1 To molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim ST As STIRRUP_INFO = molSYS_VAR.Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If ST.B_Type = 1 Then
                Dim X_Thep As Double = Xo + bv_thep() + SYS_Bar_Ao2c + (ST.C_Bar_ID_1 - 1) * aX - SYS_Bar_Ao2c
                ListX1.Add(X_Thep)
                Call Add_Stickc(X_Thep, Y_Ghi)
                Label_1 = ST.A_Label
            End If
        Next
        If ListX1.Count > 0 Then
            Call Add_SoThepc(X_So, Y_Ghi, Label_1)
            Call Add_Linec(X_Ghi, Y_Ghi, ListX1(ListX1.Count - 1), Y_Ghi, LA_KHAC)
            Fi = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            GhiChu = "%%c" & CStr(Fi) & SYS_Symbol_A & CStr(molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A)
            Call Add_Text_L_SMTextc_with_Layer(X_Ghi + 15, Y_Ghi + 20, GhiChu, LA_TEXT)
        End If
    End Sub

    ''' <summary>
    ''' Writes main-bar notes for a section whose bottom-left corner is (Xo, Yo). Label 1 sits 100
    ''' above the top face with a count: NS1 when sub bars are used, otherwise the total from
    ''' G_Tong_So_Luong_Thep. When sub bars are used, label 1A carries NS2 and the sub diameter.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Ghi_Chu_Thep_Chinh(ByVal Col_ID As Integer, ByVal GStory_ID As Integer,
                                                     ByVal Xo As Double, ByVal Yo As Double,
                                                     Optional ByVal pos As List(Of POSITION_INFO) = Nothing)
        Dim X_Bv As Double = Xo + bv_thep()
        Dim nX As Integer = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim nY As Integer = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        Dim aX As Double = (molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (nX - 1)
        Dim aY As Double = (molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (nY - 1)
        Dim D_Ghi_Chu As Decimal = 100
        Dim Y_Text As Double = Yo + molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy + D_Ghi_Chu
        Dim X_Text As Double = X_Bv - 400
        Dim X_So As Double = X_Text - SYS_D_TextH_SMc
        Dim CB As COLUMN_BAR_INFO = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar
        Dim Fi_Chinh As Integer = CB.B_Fi_Main
        Dim Fi_Phu As Integer = CB.C_Fi_Sub
        Dim KC As Double = D_Ghi_Chu + bv_thep() + SYS_Bar_Ao2c

        If molSYS_TYPE_Extentsions.F_Rectangle(Col_ID) Then
            Call Add_SoThepc(X_So, Y_Text, "1")
            ' With more than two bars across, two slanted leaders reach the first bar and the bar
            ' two pitches along. With two bars, a single leader reaches the first bar.
            If CB.E_nCx > 2 Then
                Call Add_Linec(X_Text, Y_Text, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX, Y_Text, LA_KHAC)
                Call Add_Linec(Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC, Y_Text, Xo + bv_thep() + SYS_Bar_Ao2c, Y_Text - D_Ghi_Chu - bv_thep() - SYS_Bar_Ao2c, LA_KHAC)
                Call Add_Linec(Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX, Y_Text, Xo + bv_thep() + SYS_Bar_Ao2c + 2 * aX, Y_Text - D_Ghi_Chu - bv_thep() - SYS_Bar_Ao2c, LA_KHAC)
            Else
                Call Add_Linec(X_Text, Y_Text, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC, Y_Text, LA_KHAC)
                Call Add_Linec(Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC, Y_Text, Xo + bv_thep() + SYS_Bar_Ao2c, Y_Text - D_Ghi_Chu - bv_thep() - SYS_Bar_Ao2c, LA_KHAC)
            End If
            If molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub Then
                Dim Cx_Cot As Double = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx
                ' 1A points to the bar one pitch in from the last on the bottom row. Its label
                ' sits 325 right of the section and 100 below it.
                Dim X_1A As Double = Xo + bv_thep() + SYS_Bar_Ao2c + (nX - 2) * aX
                Dim Y_1A As Double = Yo + bv_thep() + SYS_Bar_Ao2c
                Dim Y_Ghi As Double = Yo - 100
                Dim X_Ghi As Double = Xo + Cx_Cot + 325
                Call Add_SoThepc(X_Ghi + SYS_D_TextH_SMc, Y_Ghi, "1A")
                Call Add_Stickc(X_1A, Y_1A)
                Call Add_Linec(X_1A, Y_1A, X_1A, Y_Ghi, LA_KHAC)
                Call Add_Linec(X_1A, Y_Ghi, X_Ghi, Y_Ghi, LA_KHAC)
                Dim GhiChu_Phu As String = If(CB.D_Fi_Use_Sub, CStr(molSYS_TYPE_Extentsions.NS2(CB, Col_ID)) & "%%c" & CStr(Fi_Phu), "")
                Call Add_Text_L_SMTextc_with_Layer(X_Ghi - 185, Y_Ghi + 20, GhiChu_Phu, LA_TEXT)
            End If
            Dim So_Thanh As Integer = molSYS_TYPE_Extentsions.NS1(CB, Col_ID)
            If Not molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub Then So_Thanh = molSYS_TYPE_Extentsions.G_Tong_So_Luong_Thep(CB, Col_ID)
            Dim GhiChu As String = CStr(So_Thanh) & "%%c" & CStr(Fi_Chinh)
            Call Add_Text_L_SMTextc_with_Layer(X_Text + 15, Y_Text + 20, GhiChu, LA_TEXT)
        Else
            ' This branch reads pos in several places, so callers must pass the list from
            ' Draw_Column_Type3_Section_SNode, as Draw_Column_Type3_Section_Ex does. Leaders are
            ' aimed at bars chosen by index in that list.
            Dim DuongDai As Line
            Call Add_SoThepc(X_So, Y_Text, "1")
            Dim idx As Integer = -1
            ' Buoc is the index step between two bars of the same kind: 2 when main and sub bars
            ' alternate, 1 otherwise. The bar nearest the leader end is found by sorting on
            ' distance. A second leader goes Buoc places forward, or Buoc places back when forward
            ' is out of range and idx exceeds Buoc.
            Dim Buoc As Integer = If(molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub, 2, 1)
            If CB.E_nCx > 2 Then
                Call Add_Linec(Xo + bv_thep() - 400, Y_Text, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX - 100, Y_Text, LA_KHAC)
                If pos IsNot Nothing AndAlso pos.Count > 1 Then
                    Dim Gan_Nhat As POSITION_INFO = pos.OrderBy(Function(p) New Point3d(Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX, Y_Text, 0).DistanceTo(molSYS_TYPE_Extentsions.ToPoint3d(p))).FirstOrDefault()
                    Call Add_Linec(Gan_Nhat.A_X, Gan_Nhat.B_Y, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX - 100, Y_Text, LA_KHAC)
                    idx = pos.IndexOf(Gan_Nhat)
                    If idx < pos.Count - Buoc Then
                        Call Add_Linec(pos(idx + Buoc).A_X, pos(idx + Buoc).B_Y, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX - 100, Y_Text, LA_KHAC)
                    ElseIf idx > Buoc Then
                        Call Add_Linec(pos(idx - Buoc).A_X, pos(idx - Buoc).B_Y, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX - 100, Y_Text, LA_KHAC)
                    End If
                End If
            End If
            ' With sub bars, a leader 200 lower reaches the bars one and three places after the
            ' nearest main bar, when those exist. Without sub bars, extra leaders go two places
            ' ahead, and either one place back or, when the nearest bar is the first, three places
            ' ahead.
            If molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub Then
                Call Add_SoThepc(X_So, Y_Text - 200, "1A")
                Call Add_Linec(Xo + bv_thep() - 400, Y_Text - 200, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX - 100, Y_Text - 200, LA_KHAC)
                If idx < pos.Count - 1 Then
                    Call Add_Linec(pos(idx + 1).A_X, pos(idx + 1).B_Y, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX - 100, Y_Text - 200, LA_KHAC)
                End If
                If idx < pos.Count - 3 Then
                    Call Add_Linec(pos(idx + 3).A_X, pos(idx + 3).B_Y, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX - 100, Y_Text - 200, LA_KHAC)
                End If
            Else
                If idx < pos.Count - 2 Then
                    Call Add_Linec(pos(idx + 2).A_X, pos(idx + 2).B_Y, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX - 100, Y_Text, LA_KHAC)
                End If
                If idx > 0 Then
                    Call Add_Linec(pos(idx - 1).A_X, pos(idx - 1).B_Y, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX - 100, Y_Text, LA_KHAC)
                ElseIf idx < pos.Count - 3 Then
                    Call Add_Linec(pos(idx + 3).A_X, pos(idx + 3).B_Y, Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX - 100, Y_Text, LA_KHAC)
                End If
            End If
            Dim So_Thanh As Integer = molSYS_TYPE_Extentsions.NS1(CB, Col_ID)
            If Not molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub Then So_Thanh = molSYS_TYPE_Extentsions.G_Tong_So_Luong_Thep(CB, Col_ID)
            Dim GhiChu As String = CStr(So_Thanh) & "%%c" & CStr(Fi_Chinh)
            Call Add_Text_L_SMTextc_with_Layer(X_Text + 15, Y_Text + 20, GhiChu, LA_TEXT)
            If molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub Then
                If CB.D_Fi_Use_Sub Then GhiChu = CStr(molSYS_TYPE_Extentsions.NS2(CB, Col_ID)) & "%%c" & CStr(Fi_Phu)
                Call Add_Text_L_SMTextc_with_Layer(X_Text + 15, Y_Text + 20 - 200, GhiChu, LA_TEXT)
            End If
            Dim NorlazoVe As Double = bv_thep()
            Dim CP As DATA_COLUMN_PROPERTIES_INFO = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID)
            Dim CH As COLUMN_SECTION_INFO = CP.B_Section
            ' The stirrup circle is used only for geometry here. Mirroring across the vertical
            ' line through its centre moves label 2 and its leader to the side opposite the
            ' main-bar label. The centre uses A_Cx for both offsets, which matches B_Cy because
            ' Draw_Column_Type3_Section_Ex set them equal.
            Dim VongTron As Circle = New Circle(New Point3d(Xo + CH.A_Cx * 0.5, Yo + CH.A_Cx * 0.5, 0), Vector3d.ZAxis, 0.5 * CH.A_Cx - NorlazoVe)
            Dim dt As Point3d = New Point3d(X_So, Y_Text, 0)
            Dim P_So As Point3d = dt.TransformBy(Matrix3d.Mirroring(New Line3d(VongTron.Center, New Point3d(VongTron.Center.X, VongTron.Center.Y + 10000, 0))))
            Call Add_SoThepc(P_So.X, Y_Text, "2")
            DuongDai = New Line(New Point3d(Xo + bv_thep() - 400, Y_Text, 0), New Point3d(Xo + bv_thep() + SYS_Bar_Ao2c - 0.5 * KC + 2 * aX - 100, Y_Text, 0))
            DuongDai.TransformBy(Matrix3d.Mirroring(New Line3d(VongTron.Center, New Point3d(VongTron.Center.X, VongTron.Center.Y + 10000, 0))))
            Call Add_Linec(DuongDai.StartPoint.X, Y_Text, DuongDai.EndPoint.X - 120, Y_Text, LA_KHAC)
            ' The stirrup leader ends at the point on the circle nearest the midpoint between the
            ' bar closest to the leader end and a neighbour. The neighbour is two back when idx >
            ' 2, one back when idx is 2, and one ahead otherwise, so the tick lands on the stirrup
            ' between bars.
            Dim Diem_Gan As POSITION_INFO = pos.OrderBy(Function(p) DuongDai.EndPoint.DistanceTo(molSYS_TYPE_Extentsions.ToPoint3d(p))).FirstOrDefault()
            idx = pos.IndexOf(Diem_Gan)
            Dim P_Dai As Point3d = VongTron.GetClosestPointTo(molSYS_TYPE_Extentsions.ToPoint3d(pos(idx)), True)
            If idx > 1 Or idx < pos.Count - 1 Then
                P_Dai = VongTron.GetClosestPointTo(MidPointTo(molSYS_TYPE_Extentsions.ToPoint3d(pos(idx)), If(idx > 1, molSYS_TYPE_Extentsions.ToPoint3d(pos(idx - If(idx > 2, 2, 1))), molSYS_TYPE_Extentsions.ToPoint3d(pos(idx + 1)))), True)
            End If
            Call Add_Linec(P_Dai.X, P_Dai.Y, DuongDai.EndPoint.X - 120, Y_Text, LA_KHAC)
            Call Add_Stickc(P_Dai.X, P_Dai.Y)
            Dim Fi_Dai As Integer = molSYS_VAR.Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
            GhiChu = "%%c" & CStr(Fi_Dai) & SYS_Symbol_A & Regs.Get("ByDemands\NT\TKC", "aGiuaCot", 100, Nothing) & "(" & Regs.Get("ByDemands\NT\TKC", "aDauCot", 100, Nothing) & ")"
            Call Add_Text_L_SMTextc_with_Layer(DuongDai.EndPoint.X - 110, Y_Text + 20, GhiChu, LA_TEXT)
        End If
    End Sub

    ''' <summary>
    ''' Returns the midpoint in all three coordinates; the circular stirrup leader uses it to aim
    ''' between two bars.
    ''' </summary>
    Function MidPointTo(ByVal p1 As Point3d, ByVal p2 As Point3d) As Point3d
        Return New Point3d(0.5 * (p1.X + p2.X), 0.5 * (p1.Y + p2.Y), 0.5 * (p1.Z + p2.Z))
    End Function

    ''' <summary>
    ''' Draws a two-row note box whose lower-right corner is (Xo, Yo): 1500 wide, rows of 200, split
    ''' at 750. Fixed row captions sit on the left, and values are centred 375 from the right edge.
    ''' The upper value is NS1 main plus NS2 sub when sub bars are used, otherwise the total count
    ''' with the main diameter; the lower value is the stirrup diameter. Only the top and left edges
    ''' use colour 251.
    ''' </summary>
    Sub Draw_Column_Type3_Section_Ghi_Chu_Goc_Frame(ByVal Col_ID As Integer, ByVal Story_ID As Integer,
                                                    ByVal Xo As Decimal, ByVal Yo As Decimal)
        Call Add_Linec_with_Color(Xo - 1500, Yo + 400, Xo, Yo + 400, LA_KHAC, 251)
        Call Add_Linec(Xo - 1500, Yo + 200, Xo, Yo + 200, LA_KHAC)
        Call Add_Linec_with_Color(Xo - 1500, Yo, Xo - 1500, Yo + 400, LA_KHAC, 251)
        Call Add_Linec(Xo - 750, Yo, Xo - 750, Yo + 400, LA_KHAC)
        Call Add_Text_L_SMTextc_with_Layer(Xo - 1500 + 100, Yo + 200 + 50, "THÉP DỌC", LA_TC)
        Call Add_Text_L_SMTextc_with_Layer(Xo - 1500 + 100, Yo + 50, "THÉP ĐAI CHÍNH", LA_TC)
        Dim GhiChu As String
        Dim CP As DATA_COLUMN_PROPERTIES_INFO = molSYS_VAR.Data_Column_Properties_List(Col_ID, Story_ID)
        If CP.C_Bar.D_Fi_Use_Sub Then
            GhiChu = CStr(molSYS_TYPE_Extentsions.NS1(CP.C_Bar, Col_ID)) & "%%c" & CStr(CP.C_Bar.B_Fi_Main) & " + " & CStr(molSYS_TYPE_Extentsions.NS2(CP.C_Bar, Col_ID)) & "%%c" & CStr(CP.C_Bar.C_Fi_Sub)
        Else
            GhiChu = CStr(molSYS_TYPE_Extentsions.G_Tong_So_Luong_Thep(CP.C_Bar, Col_ID)) & "%%c" & CStr(CP.C_Bar.B_Fi_Main)
        End If
        Call Add_Text_M_SMText_with_Layer(Xo - 375, Yo + 200 + 50, GhiChu, LA_TEXT)
        GhiChu = "%%c" & CStr(CP.D_Stirrup.A_Fi_Main)
        Call Add_Text_M_SMText_with_Layer(Xo - 375, Yo + 50, GhiChu, LA_TEXT)
    End Sub
End Module

End Namespace
