' Draws reinforced-concrete column schedule sheets in AutoCAD. Each cell of a grid frame (one
' column by one story group) holds the cross-section with its bars, ties, dimensions and bar-mark
' callouts, plus a small note box; a steel quantity table is drawn after all sheets.
' Draw_Column_Type1_Ex sizes the grid cells from the largest section and splits the columns into
' sheets by page width. Draw_Column_Type1_Array_Ex splits the story groups of those columns into
' sheets by page height, and Draw_Column_Type1_Table_Ex draws the frame and then every existing
' cell. SYS_Frame_Cx, SYS_Frame_Cy, SYS_Cx_Max and SYS_Frame_Block_4_Height are module-wide values
' that must be set before any frame or section is drawn. Draw_Column_Type1_Section_Stirrup_Named
' writes tie marks into the stirrup lists that the tie drawing and callout routines then read.
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.BoundaryRepresentation

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports System.Math
Imports Microsoft.VisualBasic.ControlChars
Imports vallavan.vallavan.sxlib

Namespace Ve_Cot
Module Draw_Column_Type1_ThongThuongs


    ''' <summary>
    ''' Entry command: asks for an insertion point, sizes the frame cells, draws every sheet of
    ''' columns, then collects and draws the steel quantity table under the insertion point.
    ''' </summary>
    Public Sub Draw_Column_Type1_Ex()

        Dim P0 As Point3d = Get_Pointc(" Chọn điểm chèn: ")
        ' Stops before anything is drawn or any frame size is changed when SYS_GET_OUTc is set
        ' after the point prompt.
        If SYS_GET_OUTc Then Exit Sub
        ' The height of frame block 4 depends on the bar-splice position setting. It is the extra
        ' band above a sheet that does not end with the top story group, and it is also part of
        ' the sheet-height fit in Draw_Column_Type1_Array_Ex, so it must be set before any sheet
        ' is laid out.
        If SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Then
            SYS_Frame_Block_4_Height = 1250
        Else
            SYS_Frame_Block_4_Height = 900
        End If

        Dim Xo As Double = P0.X
        Dim Yo As Double = P0.Y

        ' Must run before the width fit below, because it sets SYS_Frame_Cx and SYS_Frame_Cy from
        ' the largest section.
        Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()


        Dim Chieu_Rong_Ban_Ve As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).B_Width

        ' 2550 is the width of the three left header strips (400 + 450 + 1700) that
        ' Draw_Frame_Type1 puts before the first column cell. The rest of the width is one
        ' SYS_Frame_Cx per column cell, starting from two cells.
        Dim Plan_Width As Double = 2550 + 2 * SYS_Frame_Cx

        Dim Num_Limit As Integer = 2
        ' Adds cells until the sheet no longer fits the scaled page width. Example: SYS_Frame_Cx
        ' 2900 and a scaled width of 14000 give 8350 and 11250 (both fit), then 14150 (too wide),
        ' so the loop stops at 4.
        While Plan_Width < Chieu_Rong_Ban_Ve * SYS_Page_Size_Scale
            Num_Limit = Num_Limit + 1
            Plan_Width = 2550 + Num_Limit * SYS_Frame_Cx
        End While
        ' Steps back to the last count that fitted (3 in the example). If two cells already fail
        ' to fit, the loop never runs and the count becomes 1, so each column gets its own sheet.
        Num_Limit = Num_Limit - 1

        Dim Array_Angle_Count As Integer = 0
        ' Cuts the column IDs into consecutive groups of Num_Limit. Example: 7 columns with
        ' Num_Limit 3 give {1,2,3}, {4,5,6}, {7}, and the last group can be shorter.
        For Column_ID = 1 To Data_Column_Num Step Num_Limit
            Dim Column_Array As New ArrayList
            For Pos_Num = 1 To Num_Limit
                Dim CollPos As Integer = Column_ID + Pos_Num - 1
                If CollPos <= Data_Column_Num Then
                    Column_Array.Add(CollPos)
                End If
            Next
            Array_Angle_Count = Array_Angle_Count + 1
            ' Sheets of columns go side by side to the right, 1.5 page widths apart. The spacing
            ' uses the page width without SYS_Page_Size_Scale, while the fit above uses it
            ' multiplied by the scale.
            Draw_Column_Type1_Array_Ex(Column_Array, Xo + (Array_Angle_Count - 1) * Chieu_Rong_Ban_Ve * 1.5, Yo)
        Next



        ' Statistics are collected only after every sheet has been drawn. TK_Numc is read after
        ' this call.
        Column_Thong_Ke_Collected()
        ' The table is placed below the insertion point, 650 lower plus 90 for each unit of
        ' TK_Numc.
        Draw_Bang_Thong_Ke_Thep_Cot(Xo, Yo - TK_Numc * 90 + 350 - 1000)

    End Sub
    ''' <summary>
    ''' Scans every existing column/story-group section for the largest width and depth, then
    ''' derives the frame cell size from them and stores it in the module-wide SYS_ values.
    ''' </summary>
    Public Sub Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()
        Dim Cx_Max As Integer = 0 : Dim Cy_Max As Integer = 0
        For Column_ID As Integer = 1 To Data_Column_Num
            For GStory_ID As Integer = 1 To Data_Story_Group_Num
                ' Only entries flagged A_Exist count. With none, both maxima stay 0, which gives a
                ' cell of 1700 by 2500.
                If Data_Column_Properties_List(Column_ID, GStory_ID).A_Exist Then
                    Dim Col_Section As COLUMN_SECTION_INFO = Data_Column_Properties_List(Column_ID, GStory_ID).B_Section
                    If Cx_Max < Col_Section.A_Cx Then Cx_Max = Col_Section.A_Cx
                    If Cy_Max < Col_Section.B_Cy Then Cy_Max = Col_Section.B_Cy
                End If
            Next
        Next


        SYS_Cx_Max = Cx_Max
        SYS_Cy_Max = Cy_Max


        ' A cell holds the section and, shifted SYS_Cx_Max + 950 to the right, a second copy
        ' showing the tie layout, hence twice the largest width. Example: Cx_Max 600 gives 1700 +
        ' 1200 = 2900.
        SYS_Frame_Cx = 1700 + 2 * SYS_Cx_Max
        SYS_Frame_Cy = 1400 + SYS_Cy_Max

        ' Rounds the cell height up to the next of 2500, 2700 or 2900. Anything above 2900 becomes
        ' 3100. Example: Cy_Max 600 gives 2000, so 2500; Cy_Max 1400 gives 2800, so 2900.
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
    ''' Lays out one group of columns: it finds the story-group range in which any of these columns
    ''' exists, cuts that range into sheets that fit the page height, and draws each sheet.
    ''' </summary>
    Public Sub Draw_Column_Type1_Array_Ex(ByVal Column_Array As ArrayList, ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim Chieu_Cao_Ban_Ve As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).C_Height
        ' Sheet height is a 700 header, one SYS_Frame_Cy per row, and the block 4 band, tried from
        ' two rows up. Example: cell height 2500, band 900 and a scaled page height of 12000 give
        ' 6600, 9100 and 11600 (all fit), then 14100, so the loop stops at 5 and steps back to 4.
        Dim Table_Height As Double = 700 + 2 * SYS_Frame_Cy + SYS_Frame_Block_4_Height
        Dim Num_Limit As Integer = 2

        While Table_Height < Chieu_Cao_Ban_Ve * SYS_Page_Size_Scale

            Num_Limit = Num_Limit + 1
            Table_Height = 700 + Num_Limit * SYS_Frame_Cy + SYS_Frame_Block_4_Height
        End While
        ' As for the width, this is at least 1: if two rows already overflow, each sheet holds one
        ' story group.
        Num_Limit = Num_Limit - 1

        Dim End_Story_GroupID As Integer = Data_Story_Group_Num

        ' The first story group in which any column of the group exists becomes the start. GoTo
        ' leaves both loops at the first hit. If none of the columns exists anywhere, the range
        ' stays the full 1 to Data_Story_Group_Num.
        Dim Start_Story_GroupID As Integer = 1
        For Story_GroupID = 1 To Data_Story_Group_Num
            Dim Num_Of_Angle As Integer = Column_Array.Count
            For Angle_ID = 1 To Num_Of_Angle
                Dim Column_ID As Integer = Column_Array.Item(Angle_ID - 1)
                If Data_Column_Properties_List(Column_ID, Story_GroupID).A_Exist Then
                    Start_Story_GroupID = Story_GroupID
                    GoTo Find_Start_Story_GroupID
                End If
            Next
        Next
Find_Start_Story_GroupID:
        ' Same search from the top down, so story groups above the highest existing section are
        ' left out.
        For Story_GroupID = Data_Story_Group_Num To 1 Step -1
            Dim Num_Of_Angle As Integer = Column_Array.Count
            For Angle_ID = 1 To Num_Of_Angle
                Dim Column_ID As Integer = Column_Array.Item(Angle_ID - 1)
                If Data_Column_Properties_List(Column_ID, Story_GroupID).A_Exist Then
                    End_Story_GroupID = Story_GroupID
                    GoTo Find_End_Story_GroupID
                End If
            Next
        Next
Find_End_Story_GroupID:
        Dim Table_ID As Integer = 0
        ' Rows are cut like the columns. End_Story is set only on the sheet that contains
        ' End_Story_GroupID. Example: range 2 to 8 with Num_Limit 3 gives {2,3,4}, {5,6,7}, {8},
        ' and only {8} is flagged.
        For Start_Row_ID = Start_Story_GroupID To End_Story_GroupID Step Num_Limit
            Dim Row_Array As New ArrayList
            Dim End_Story As Boolean = False
            For Pos_Num = 1 To Num_Limit
                Dim RowPos As Integer = Start_Row_ID + Pos_Num - 1
                If RowPos <= End_Story_GroupID Then
                    Row_Array.Add(RowPos)
                    If RowPos = End_Story_GroupID Then End_Story = True
                End If
            Next
            Table_ID = Table_ID + 1
            ' Sheets stack upward, 1.5 page heights apart, so the lowest story groups are drawn at
            ' the insertion height.
            Draw_Column_Type1_Table_Ex(Column_Array, Row_Array, End_Story, Xo, Yo + (Table_ID - 1) * Chieu_Cao_Ban_Ve * 1.5)
        Next
    End Sub
    ''' <summary>
    ''' Draws one sheet: the frame first, then the section and note box for each column/story-group
    ''' cell whose entry exists. Empty cells remain blank grid.
    ''' </summary>
    Public Sub Draw_Column_Type1_Table_Ex(ByVal Column_Array As ArrayList, ByVal Story_Array As ArrayList, ByVal End_Story As Boolean, _
                                          ByVal Xo As Decimal, ByVal Yo As Decimal)

        Dim Col_Num As Integer = Column_Array.Count
        Dim Row_Num As Integer = Story_Array.Count

        Dim Cx_Max As Integer = SYS_Frame_Cx
        Dim Cy_Max As Integer = SYS_Frame_Cy


        ' The frame uses the same SYS_Frame_Cx and SYS_Frame_Cy as the cell positions below, so
        ' both stay aligned.
        Draw_Frame_Type1(Column_Array, Story_Array, End_Story, Xo, Yo)
        For Column_ID As Integer = 1 To Col_Num
            For Story_ID As Integer = 1 To Row_Num
                Dim Column_ID_Get As Integer = Column_Array.Item(Column_ID - 1)
                Dim GStory_ID_Get As Integer = Story_Array.Item(Story_ID - 1)
                ' The section is read before the existence check. Its values are used only inside
                ' the If.
                Dim Column_Section As COLUMN_SECTION_INFO = Data_Column_Properties_List(Column_ID_Get, GStory_ID_Get).B_Section

                ' Section centre x is 600 right of the cell's left line plus half the section
                ' width. Example: width 400 puts the centre 800 into the cell, and the tie-layout
                ' copy at 800 + Cx_Max + 950.
                Dim SxSec As Double = Xo + Cx_Max * (Column_ID - 1) + 600 + Column_Section.A_Cx / 2

                ' Rows grow upward from Yo, so the first story in Story_Array is the bottom row.
                ' The section's top edge sits 500 below the row's top line.
                Dim SySec As Double = Yo + Cy_Max * (Story_ID) - 500 - Column_Section.B_Cy / 2

                If Data_Column_Properties_List(Column_ID_Get, GStory_ID_Get).A_Exist Then

                    Draw_Column_Type1_Section_Ex(Column_ID_Get, GStory_ID_Get, SxSec, SySec)


                    ' The note box is anchored at the cell's lower-right corner and extends 1500
                    ' to the left and 400 up.
                    Draw_Column_Type1_Section_Ghi_Chu_Goc_Frame(Column_ID_Get, GStory_ID_Get, Xo + (Cx_Max * Column_ID), Yo + (Cy_Max * (Story_ID - 1)))

                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws the grid lines, headers, story names, level marks, frame blocks and page border of one
    ''' sheet. Rows run upward from Yo and the two 350-high header bands lie below Yo.
    ''' </summary>
    Public Sub Draw_Frame_Type1(ByVal Column_Array As ArrayList, ByVal Row_Array As ArrayList, ByVal End_Story As Boolean, ByVal Xo As Double, ByVal Yo As Double)
        Dim Cx As Integer = SYS_Frame_Cx
        Dim Cy As Integer = SYS_Frame_Cy

        Dim sx As Double
        Dim sy As Double
        Dim ex As Double
        Dim ey As Double
        ' Two header bands of this height: column labels in the band from Yo - 350 to Yo, and the
        ' MẶT CẮT title in the band below it, down to Yo - 700.
        Dim Dim_Offsetx As Decimal = 350

        sx = Xo
        sy = Yo
        ey = Yo + Cy * Row_Array.Count
        ' On a sheet that does not reach the top story group, the verticals continue through the
        ' block 4 band drawn above the last row.
        If End_Story = False Then ey = Yo + Cy * Row_Array.Count + SYS_Frame_Block_4_Height

        ' Verticals at Xo - 2550, Xo - 2150, Xo - 1700 and Xo make the 400, 450 and 1700 wide left
        ' strips whose total of 2550 is reserved in the sheet-width fit and in the border size.
        Add_Linec_with_Color(sx - 400 - 450 - 1700, _
                             sy - 2 * Dim_Offsetx, _
                             sx - 400 - 450 - 1700, _
                             ey, _
                             "LA.KHAC", _
                             251)
        ' This line starts at Yo, not in the header, so the CAO ĐỘ header spans both of the two
        ' leftmost strips.
        Add_Linec_with_Color(sx - 450 - 1700, _
                             sy, _
                             sx - 450 - 1700, _
                             ey, _
                             "LA.KHAC", _
                             251)

        ' Centred at Xo - 2125, midway between Xo - 2550 and Xo - 1700.
        Add_Text_M_BIGText(sx - 200 - 225 - 1700, _
                           sy - Dim_Offsetx + 100, _
                           "CAO ĐỘ")

        ' This line runs down to Yo - 700, through both header bands. The MẶT ĐỨNG title below is
        ' centred at Xo - 850, the middle of the 1700-wide strip.
        Add_Linec_with_Color(sx - 1700, _
                             sy - 2 * Dim_Offsetx, _
                             sx - 1700, _
                             ey, _
                             "LA.KHAC", _
                             251)


        Add_Text_M_BIGText(sx - 850, _
                           sy - Dim_Offsetx + 100, _
                           "MẶT ĐỨNG")

        Add_Frame_Block_1(sx - 1700 + 380, _
                          sy - 320)

        Add_Linec_with_Color(sx, _
                             sy - 2 * Dim_Offsetx, _
                             sx, _
                             ey, _
                             "LA.KHAC", _
                             251)

        ' Interior column separators stop at Yo - 350, so the MẶT CẮT band stays unbroken across
        ' all columns. The last separator runs down to Yo - 700 to close it.
        For Column_ID = 1 To Column_Array.Count
            sx = Xo + Column_ID * Cx
            If Column_ID = Column_Array.Count Then
                Add_Linec_with_Color(sx, _
                                     sy - 2 * Dim_Offsetx, _
                                     sx, _
                                     ey, _
                                     "LA.KHAC", _
                                     251)
            Else
                Add_Linec_with_Color(sx, _
                                     sy - Dim_Offsetx, _
                                     sx, _
                                     ey, _
                                     "LA.KHAC", _
                                     251)
            End If
            ' The column label and its quantity are centred in each column cell.
            Add_Text_M_BIGText(sx - SYS_Frame_Cx / 2, _
                               sy - Dim_Offsetx + 100, _
                               Data_Column_List(Column_Array.Item(Column_ID - 1)).A_Label.Trim & " (SL: " & _
                               Data_Column_List(Column_Array.Item(Column_ID - 1)).D_Quantity & ")")
        Next

        ' After the loop, sx is Xo + n·Cx, so this centres the title at Xo + n·Cx/2 over all
        ' column cells.
        Add_Text_M_BIGText(sx - SYS_Frame_Cx * Column_Array.Count / 2, _
                           sy - 2 * Dim_Offsetx + 100, _
                           "MẶT CẮT")

        ' Horizontal lines run from the far left header line to the right edge of the last column
        ' cell.
        sx = Xo - 400 - 450 - 1700
        ex = Xo + Cx * Column_Array.Count
        sy = Yo

        Add_Linec_with_Color(sx, _
                             sy, _
                             ex, _
                             sy, _
                             "LA.KHAC", _
                             251)

        For Row_ID = 1 To Row_Array.Count

            sy = Yo + Row_ID * Cy
            ' Inner row lines are drawn in two pieces that skip the strip from Xo - 1700 to Xo, so
            ' the elevation strip stays continuous across rows.
            If Row_ID < Row_Array.Count Then
                Add_Linec_with_Color(sx, _
                                     sy, _
                                     sx + 400 + 450, _
                                     sy, _
                                     "LA.KHAC", _
                                     251)
                Add_Linec_with_Color(Xo, _
                                     sy, _
                                     ex, _
                                     sy, _
                                     "LA.KHAC", _
                                     251)
            Else
                ' The full-width closing line over the last row is drawn only on the sheet with
                ' the top story group. Other sheets get the block 4 band instead.
                If End_Story Then
                    Add_Linec_with_Color(sx, _
                                         sy, _
                                         ex, _
                                         sy, _
                                         "LA.KHAC", _
                                         251)
                End If


            End If
            ' The story-group name is rotated and centred in the row, at Xo - 2250.
            Add_Text_M_BIGText_R90(sx + 400 - 100, sy - Cy / 2, Return_Story_Group_Name_by_IDc(Row_Array.Item(Row_ID - 1)))
            ' Every row top gets a frame block at Xo - 1700. Block 3 is used only at the top of
            ' the last sheet, and block 2 is used everywhere else.
            If End_Story And Row_ID = Row_Array.Count Then
                Add_Frame_Block_3(Xo - 1700, sy)

            Else
                Add_Frame_Block_2(Xo - 1700, sy)
            End If
            Dim Tang_List As ArrayList = Return_Story_Group_Level(Row_Array.Item(Row_ID - 1), True)
            Dim Cos_List As ArrayList = Return_Story_Group_Level(Row_Array.Item(Row_ID - 1), False)
            ' The two level lists come from the same story group with the flag False and True. The
            ' first is marked at the row's bottom and the second at its top, both at Xo - 2125.
            Add_CosCDc(sx + 400 + 25, sy - Cy, Cos_List)
            Add_CosCDc_IN(sx + 400 + 25, sy, Tang_List)
        Next

        ' Continuation band: block 4 sits on the top row line, which is split like the inner
        ' lines, and a full-width line closes the band SYS_Frame_Block_4_Height higher.
        If End_Story = False Then

            Add_Frame_Block_4(Xo - 1700, Yo + Row_Array.Count * Cy)

            Add_Linec_with_Color(sx, _
                                 Yo + Row_Array.Count * Cy, _
                                 sx + 400 + 450, _
                                 Yo + Row_Array.Count * Cy, _
                                 "LA.KHAC", _
                                 251)
            Add_Linec_with_Color(Xo, _
                                 Yo + Row_Array.Count * Cy, _
                                 ex, _
                                 Yo + Row_Array.Count * Cy, _
                                 "LA.KHAC", _
                                 251)
            Add_Linec_with_Color(sx, _
                                 Yo + Row_Array.Count * Cy + SYS_Frame_Block_4_Height, _
                                 ex, _
                                 Yo + Row_Array.Count * Cy + SYS_Frame_Block_4_Height, _
                                 "LA.KHAC", _
                                 251)

        End If
        ' sx + 2550 equals Xo, so this divider between the two header bands runs only under the
        ' column cells.
        Add_Linec_with_Color(sx + 400 + 450 + 1700, _
                             Yo - Dim_Offsetx, _
                             ex, _
                             Yo - Dim_Offsetx, _
                             "LA.KHAC", _
                             251)
        Add_Linec_with_Color(sx, _
                             Yo - 2 * Dim_Offsetx, _
                             ex, _
                             Yo - 2 * Dim_Offsetx, _
                             "LA.KHAC", _
                             251)


        Dim size_ex As Double
        Dim size_ey As Double
        Dim size_sx As Double
        Dim size_sy As Double

        ' The border is the drawn extent (2550 header, cells, 700 header, optional band) plus 250,
        ' which is 125 of margin on each side. This matches the corner at Xo - 2675, Yo - 825.
        size_ex = 2550 + (Column_Array.Count * Cx) + 250
        size_ey = 700 + (Row_Array.Count * Cy) + 250
        If End_Story = False Then size_ey = 700 + (Row_Array.Count * Cy) + SYS_Frame_Block_4_Height + 250
        Dim A2_Width As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).B_Width
        Dim A2_Height As Double = SYS_Config_Page_Size(SYS_Page_Size_ID).C_Height
        size_sx = Xo - 400 - 450 - 1700 - 125
        size_sy = Yo - 700 - 125
        ' The border is grown in one direction to match the page aspect ratio. Example: 15000 by
        ' 9000 on a 594 by 420 page has a ratio of 1.67, above 1.41, so the height becomes 15000 /
        ' 594 × 420 ≈ 10606.
        If size_ex / size_ey > A2_Width / A2_Height Then
            size_ey = size_ex / A2_Width * A2_Height
        Else
            size_ex = size_ey / A2_Height * A2_Width
        End If
        ' A border shorter than the page height is replaced by the page size itself.
        If size_ey < A2_Height Then
            size_ex = A2_Width
            size_ey = A2_Height
        End If

        ' Add_Rectangule takes a corner followed by width and height here, as in the section
        ' outline calls.
        Add_Rectangule(size_sx, size_sy, size_ex, size_ey, "LA.KHAC")

    End Sub

    ''' <summary>
    ''' Draws one section centred at (Xo, Yo): outline, dimensions, bars and outer tie. It then adds
    ''' the tie-layout copy to the right, numbers and draws the inner ties, and writes the tie and
    ''' main-bar callouts.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ex(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Data_Column_Properties As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim Column_Section As COLUMN_SECTION_INFO = Data_Column_Properties.B_Section
        Dim Column_Bar As COLUMN_BAR_INFO = Data_Column_Properties.C_Bar

        ' Cover 25 plus tie 22 give an inset of 47 on each side. Example: a 400 by 600 section
        ' gets an outer tie of 306 by 506.
        Dim Norlazo_Ve_Bt As Double = 25
        Dim Norlazo_Ve_Dai As Double = 22

        Add_Rectangule(Xo - Column_Section.A_Cx / 2, Yo - Column_Section.B_Cy / 2, _
                       Column_Section.A_Cx, Column_Section.B_Cy, "LA.BT")

        Draw_Column_Type1_Section_DIM(Col_ID, Story_ID, Xo, Yo)
        Draw_Column_Type1_Section_SNode(Col_ID, Story_ID, Xo, Yo)

        Draw_Stirrup_Rectangule(Xo - Column_Section.A_Cx / 2 + Norlazo_Ve_Bt + Norlazo_Ve_Dai, _
                                Yo - Column_Section.B_Cy / 2 + Norlazo_Ve_Bt + Norlazo_Ve_Dai, _
                                Column_Section.A_Cx - (2 * Norlazo_Ve_Bt) - (2 * Norlazo_Ve_Dai), _
                                Column_Section.B_Cy - (2 * Norlazo_Ve_Bt) - (2 * Norlazo_Ve_Dai))

        'SoDoDat Thep
        Draw_Stirrup_Rectangule(Xo - Column_Section.A_Cx / 2 + Norlazo_Ve_Bt + Norlazo_Ve_Dai + SYS_Cx_Max + 950 + 75, _
                                Yo - Column_Section.B_Cy / 2 + Norlazo_Ve_Bt + Norlazo_Ve_Dai - 75, _
                                Column_Section.A_Cx - (2 * Norlazo_Ve_Bt) - (2 * Norlazo_Ve_Dai), _
                                Column_Section.B_Cy - (2 * Norlazo_Ve_Bt) - (2 * Norlazo_Ve_Dai))
        ' The copy's outer tie is shifted 75 right and 75 down from the other copies. Mark 3 hangs
        ' below it on a 50-long leader with the bubble centre 62.5 further down, the same mark 3
        ' that the tie callout uses for the main tie.
        Add_SoThepc(Xo + SYS_Cx_Max + 950 + 75, _
                    Yo - Column_Section.B_Cy / 2 + Norlazo_Ve_Bt - 75 - 50 - 62.5, _
                    "3")

        Add_Linec_with_Color(Xo + SYS_Cx_Max + 950 + 75, _
                             Yo - Column_Section.B_Cy / 2 + Norlazo_Ve_Bt - 75, _
                             Xo + SYS_Cx_Max + 950 + 75, _
                             Yo - Column_Section.B_Cy / 2 + Norlazo_Ve_Bt - 75 - 50, _
                             "LA.TEXT", 1)

        Add_Stickc_with_Layer(Xo + SYS_Cx_Max + 950 + 75, _
                    Yo - Column_Section.B_Cy / 2 + Norlazo_Ve_Bt - 75, _
                    "LA.TEXT")
        'SoDoDat Thep

        Draw_Column_Type1_Section_Stirrup_Named(Col_ID, Story_ID)
        ' Draw_Column_Type1_Section_Stirrup_Named, called just before this, has written the
        ' A_Label values that this call, the next one and the tie callout read, so it must stay
        ' ahead of them. Stirrup_X draws ties from the Y list, and Stirrup_Y draws ties from the X
        ' list.
        Draw_Column_Type1_Section_Stirrup_X(Col_ID, Story_ID, Xo, Yo)
        Draw_Column_Type1_Section_Stirrup_Y(Col_ID, Story_ID, Xo, Yo)

        ' Both callout routines receive the lower-left corner of the section, not its centre.
        Draw_Column_Type1_Section_Ghi_Chu_Cot_Dai(Col_ID, Story_ID, _
                                                  Xo - Column_Section.A_Cx / 2, Yo - Column_Section.B_Cy / 2)
        Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, _
                                                     Xo - Column_Section.A_Cx / 2, Yo - Column_Section.B_Cy / 2)


    End Sub
    ''' <summary>
    ''' Adds a width dimension 100 below the section and a height dimension 100 right of it. Entries
    ''' without a section draw nothing.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_DIM(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        If Not Data_Column_Properties_List(Col_ID, Story_ID).A_Exist Then Exit Sub
        Dim Column_Section As COLUMN_SECTION_INFO = Data_Column_Properties_List(Col_ID, Story_ID).B_Section

        Dim dim_sx As Double = Xo - Column_Section.A_Cx / 2
        Dim dim_ex As Double = dim_sx + Column_Section.A_Cx
        Dim dim_sy As Double = Yo - Column_Section.B_Cy / 2
        Dim dim_ey As Double = dim_sy + Column_Section.B_Cy

        Add_DimXc(dim_sx, _
                  dim_sx + Column_Section.A_Cx, _
                  dim_sy - 100, _
                  -150D)
        Add_DimYc(dim_ex + 100, _
                  dim_sy, _
                  dim_sy + Column_Section.B_Cy, _
                  150D)
    End Sub
    ''' <summary>
    ''' Places one bar symbol at each perimeter node. The node offsets come from
    ''' Return_SNode_Position_by_IDc relative to the section centre.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_SNode(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Data_Column_Properties As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim Column_Section As COLUMN_SECTION_INFO = Data_Column_Properties.B_Section
        Dim Column_Bar As COLUMN_BAR_INFO = Data_Column_Properties.C_Bar

        Dim SNode_Count As Integer = 0

        ' Bars around a grid of nCx by nCy, with the corners counted once: 2·nCx + 2·nCy - 4.
        ' Example: 3 by 4 gives 10 nodes.
        For SNode_ID = 1 To 2 * Column_Bar.E_nCx + 2 * Column_Bar.F_nCy - 4
            SNode_Count = SNode_Count + 1
            Dim SPosition As POSITION_INFO = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, SNode_ID)
            ' With a second bar diameter in use, nodes for which NUMBER_Check_So_Chan is true are
            ' drawn with the False flag, so the two bar kinds alternate around the perimeter.
            If (NUMBER_Check_So_Chan(SNode_ID) And Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.D_Fi_Use_Sub) Then
                Add_SNodec(SPosition.A_X + Xo, SPosition.B_Y + Yo, False)
            Else
                Add_SNodec(SPosition.A_X + Xo, SPosition.B_Y + Yo, True)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Assigns bar marks to the inner ties of one section and stores them as A_Label in the global
    ''' stirrup lists. Marks start at 4 after the main bars (1, 2) and the main tie (3). Every tie
    ''' of the same kind and direction shares one mark.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Stirrup_Named(ByVal Col_ID As Integer, ByVal Story_ID As Integer)
        Dim Bat_Dau_Danh_So_ID As Integer = 4

        Dim Data_Column_Properties As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)

        Dim Column_Section As COLUMN_SECTION_INFO = Data_Column_Properties.B_Section
        Dim Column_Bar As COLUMN_BAR_INFO = Data_Column_Properties.C_Bar
        Dim Stirrup_Com As COLUMN_STIRRUP_INFO = Data_Column_Properties.D_Stirrup
        Dim Stirrup As STIRRUP_INFO

        Dim DateSub_Ny_Exist As Boolean = False
        Dim Stirrup_Main_NoDoc_Exist As Boolean = False
        Dim DateSub_Ny_NoDoc_Exist As Boolean = False
        Dim Cot_Vuong_Goc As Boolean = False

        If Column_Section.B_Cy = Column_Section.A_Cx Then Cot_Vuong_Goc = True

        'Đai xiên mép
        For Sub_Ny_ID = 1 To Stirrup_Com.H_Sub_Ny
            ' Type 2 entries are edge ties, named in the Vietnamese comment above the loop.
            Stirrup = Data_Column_Stirrup_Y_List(Col_ID, Story_ID, Sub_Ny_ID)

            If Stirrup.B_Type = 2 Then
                Data_Column_Stirrup_Y_List(Col_ID, Story_ID, Sub_Ny_ID).A_Label = Bat_Dau_Danh_So_ID
                DateSub_Ny_Exist = True
            End If
        Next

        If DateSub_Ny_Exist Then
            ' The counter moves on once per kind that is present, not once per tie.
            Bat_Dau_Danh_So_ID = Bat_Dau_Danh_So_ID + 1
        End If

        'Đai xiên giữa
        For Sub_Ny_ID = 1 To Stirrup_Com.H_Sub_Ny
            Stirrup = Data_Column_Stirrup_Y_List(Col_ID, Story_ID, Sub_Ny_ID)

            If Stirrup.B_Type = 1 Then
                Data_Column_Stirrup_Y_List(Col_ID, Story_ID, Sub_Ny_ID).A_Label = Bat_Dau_Danh_So_ID
                DateSub_Ny_NoDoc_Exist = True
            End If

        Next

        If DateSub_Ny_NoDoc_Exist Then
            Bat_Dau_Danh_So_ID = Bat_Dau_Danh_So_ID + 1
        End If

        'Stirrup_MainDoc
        For Sub_Nx_ID = 1 To Stirrup_Com.G_Sub_Nx
            Stirrup = Data_Column_Stirrup_X_List(Col_ID, Story_ID, Sub_Nx_ID)

            If Stirrup.B_Type = 2 Then
                ' On a square section the X ties reuse the Y numbers. With all four kinds present
                ' the marks are: Y edge 4, Y middle 5, X edge 4 (stepped back to the Y edge
                ' number), X middle 5. A non-square section gets 4, 5, 6, 7. The step back applies
                ' to the first X edge tie only.
                If Cot_Vuong_Goc And DateSub_Ny_Exist And Not Stirrup_Main_NoDoc_Exist Then
                    Bat_Dau_Danh_So_ID = Bat_Dau_Danh_So_ID - 1 - If(DateSub_Ny_NoDoc_Exist, 1, 0)
                End If

                Data_Column_Stirrup_X_List(Col_ID, Story_ID, Sub_Nx_ID).A_Label = Bat_Dau_Danh_So_ID
                Stirrup_Main_NoDoc_Exist = True
            End If
        Next
        If Stirrup_Main_NoDoc_Exist Then
            Bat_Dau_Danh_So_ID = Bat_Dau_Danh_So_ID + 1
        End If
        ' On a square section with no X edge tie, the X middle ties step back one so they
        ' share the number of the Y middle ties, when there are any.
        If Cot_Vuong_Goc And Not Stirrup_Main_NoDoc_Exist And DateSub_Ny_NoDoc_Exist Then
            Bat_Dau_Danh_So_ID = Bat_Dau_Danh_So_ID - 1
        End If

        ' Middle ties of the X list take the current counter. Example on a square section with
        ' only middle ties: Y middle gets 4 and the counter becomes 5, the step back above returns
        ' it to 4, so X middle also gets 4. A non-square section would give 5.
        For Sub_Nx_ID = 1 To Stirrup_Com.G_Sub_Nx

            Stirrup = Data_Column_Stirrup_X_List(Col_ID, Story_ID, Sub_Nx_ID)

            If Stirrup.B_Type = 1 Then
                Data_Column_Stirrup_X_List(Col_ID, Story_ID, Sub_Nx_ID).A_Label = Bat_Dau_Danh_So_ID

            End If
        Next
    End Sub
    ''' <summary>
    ''' Draws the inner ties listed in the Y list: edge ties as single straight ties and middle ties
    ''' as rectangles. Each tie is drawn in the section and again in the tie-layout copy SYS_Cx_Max
    ''' + 950 to the right, where its mark is placed.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Stirrup_X(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Data_Column_Properties As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim Column_Section As COLUMN_SECTION_INFO = Data_Column_Properties.B_Section
        Dim Column_Bar As COLUMN_BAR_INFO = Data_Column_Properties.C_Bar
        Dim Stirrup_Com As COLUMN_STIRRUP_INFO = Data_Column_Properties.D_Stirrup

        'Đai xiên mép
        For Sub_Ny_ID = 1 To Stirrup_Com.H_Sub_Ny
            Dim Stirrup As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, Sub_Ny_ID)
            If Stirrup.B_Type = 2 Then
                Dim Stirrup_Position_ID_1 As Integer = Stirrup.C_Bar_ID_1
                ' Maps bar position p to two perimeter nodes at the same height on opposite sides.
                ' Example: nCx 3, nCy 4, p 2 gives node 2·3 + 2·4 - 3 - 2 + 1 = 10 and node 3 + 2
                ' - 1 = 4.
                Dim Snode_ID_1 As Integer = 2 * Column_Bar.E_nCx + 2 * Column_Bar.F_nCy - 3 - Stirrup_Position_ID_1 + 1
                Dim Snode_ID_2 As Integer = Column_Bar.E_nCx + Stirrup_Position_ID_1 - 1
                Dim Sx1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_1).A_X
                Dim Sx2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_2).A_X
                Dim Sy As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_1).B_Y
                ' Both ends use the y of the first node, so the tie is horizontal between the two
                ' nodes' x values.
                Draw_Stirrup_CX(Sx1 + Xo, Sy + Yo, Sx2 - Sx1)

                Dim Sx_Offset As Decimal = Sx1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_CX(Sx_Offset, Sy + Yo, Sx2 - Sx1)
                ' The bubble centre sits 22 + 50 + 62.5 left of the tie start, with a 50-long
                ' leader between them.
                Add_SoThepc(Sx_Offset - 22 - 50 - 62.5D, _
                            Sy + Yo, _
                            Stirrup.A_Label)
                Add_Linec_with_Color(Sx_Offset - 22, _
                                     Sy + Yo, _
                                     Sx_Offset - 22 - 50, _
                                     Sy + Yo, _
                                     "LA.TEXT", 1)
            End If
        Next


        ' This pass also walks the Y list up to H_Sub_Ny, despite the loop variable's name.
        For Sub_Nx_ID = 1 To Stirrup_Com.H_Sub_Ny


            Dim Stirrup As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, Sub_Nx_ID)

            If Stirrup.B_Type = 1 Then
                Dim Stirrup_Position_ID_1 As Integer = Stirrup.C_Bar_ID_1
                Dim Stirrup_Position_ID_2 As Integer = Stirrup.D_Bar_ID_2

                ' D_Bar_ID_2 gives both side nodes for one edge of the rectangle, and C_Bar_ID_1
                ' gives the height of the other edge. Example: nCx 3, nCy 4, p1 2, p2 3 give nodes
                ' 9, 5 and 10.
                Dim Snode_ID_1 As Integer = 2 * Column_Bar.E_nCx + 2 * Column_Bar.F_nCy - 3 - Stirrup_Position_ID_2 + 1
                Dim Snode_ID_2 As Integer = Column_Bar.E_nCx + Stirrup_Position_ID_2 - 1
                Dim Snode_ID_3 As Integer = 2 * Column_Bar.E_nCx + 2 * Column_Bar.F_nCy - 3 - Stirrup_Position_ID_1 + 1

                Dim Sx1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_1).A_X
                Dim Sx2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_2).A_X
                Dim Sy1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_1).B_Y
                Dim Sy2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_3).B_Y
                ' The rectangle spans the x of the two side nodes and the y of the two positions,
                ' so its width and height can come out negative, depending on node order.
                Draw_Stirrup_Rectangule(Sx1 + Xo, Sy1 + Yo, Sx2 - Sx1, Sy2 - Sy1)

                Dim Sx_Offset As Decimal = Sx1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_Rectangule(Sx_Offset, Sy1 + Yo, Sx2 - Sx1, Sy2 - Sy1)

                Add_SoThepc(Sx_Offset - 22 - 50 - 62.5D, _
                            Sy1 + Yo + (Sy2 - Sy1) / 2, _
                            Stirrup.A_Label)
                Add_Linec_with_Color(Sx_Offset - 22, _
                                     Sy1 + Yo + (Sy2 - Sy1) / 2, _
                                     Sx_Offset - 22 - 50, _
                                     Sy1 + Yo + (Sy2 - Sy1) / 2, _
                                     "LA.TEXT", 1)
                ' The mark for a middle tie sits at half its height, with a tick at the leader
                ' end.
                Add_Stickc_with_Layer(Sx_Offset - 22, _
                    Sy1 + Yo + (Sy2 - Sy1) / 2, _
                    "LA.TEXT")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws the inner ties listed in the X list, as vertical edge ties and as rectangles, in the
    ''' section and in the tie-layout copy. Marks are placed above each tie.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Stirrup_Y(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim Data_Column_Properties As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim Column_Section As COLUMN_SECTION_INFO = Data_Column_Properties.B_Section
        Dim Column_Bar As COLUMN_BAR_INFO = Data_Column_Properties.C_Bar
        Dim Stirrup_Com As COLUMN_STIRRUP_INFO = Data_Column_Properties.D_Stirrup

        'Đai xiên mép
        For Sub_Ny_ID = 1 To Stirrup_Com.G_Sub_Nx
            Dim Stirrup As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, Sub_Ny_ID)
            If Stirrup.B_Type = 2 Then
                Dim Stirrup_Position_ID_1 As Integer = Stirrup.C_Bar_ID_1
                Dim Snode_ID_1 As Integer = Stirrup_Position_ID_1
                ' Position p is used directly as a node ID, and the opposite node is counted back
                ' along the far side. Example: nCx 3, nCy 4, p 2 gives node 2·3 + 4 - 2 - 2 + 1 =
                ' 7 opposite node 2.
                Dim Snode_ID_2 As Integer = 2 * Column_Bar.E_nCx + Column_Bar.F_nCy - 2 - Stirrup_Position_ID_1 + 1

                Dim Sx As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_1).A_X
                Dim Sy1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_2).B_Y
                Dim Sy2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_1).B_Y
                ' Draw_Stirrup_CY draws a vertical tie at the first node's x, between the two
                ' nodes' y values.
                Draw_Stirrup_CY(Sx + Xo, Sy1 + Yo, Sy2 - Sy1)

                Dim sX_Offset As Decimal = Sx + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_CY(sX_Offset, Sy1 + Yo, Sy2 - Sy1)
                Add_SoThepc(sX_Offset, _
                            Sy2 + Yo + 22 + 50 + 62.5, _
                            Stirrup.A_Label)
                Add_Linec_with_Color(sX_Offset, _
                                     Sy2 + Yo + 22, _
                                     sX_Offset, _
                                     Sy2 + Yo + 22 + 50, _
                                     "LA.TEXT", 1)
            End If
        Next


        For Sub_Nx_ID = 1 To Stirrup_Com.G_Sub_Nx
            Dim Stirrup As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, Sub_Nx_ID)
            If Stirrup.B_Type = 1 Then
                Dim Stirrup_Position_ID_1 As Integer = Stirrup.C_Bar_ID_1
                Dim Stirrup_Position_ID_2 As Integer = Stirrup.D_Bar_ID_2

                Dim Snode_ID_1 As Integer = Stirrup_Position_ID_1

                ' Same opposite-node formula as for the edge ties, applied to the first position
                ' only. Its y sets the far edge of the rectangle.
                Dim Snode_ID_2 As Integer = _
                    2 * Column_Bar.E_nCx + Column_Bar.F_nCy - 2 - Stirrup_Position_ID_1 + 1

                Dim Snode_ID_3 As Integer = Stirrup_Position_ID_2

                Dim Sx1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_1).A_X
                Dim Sx2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_3).A_X

                Dim Sy1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_2).B_Y
                Dim Sy2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Snode_ID_1).B_Y
                Draw_Stirrup_Rectangule(Sx1 + Xo, Sy1 + Yo, Sx2 - Sx1, Sy2 - Sy1)

                Dim Sx_Offset As Decimal = Sx1 + Xo + SYS_Cx_Max + 950
                Draw_Stirrup_Rectangule(Sx_Offset, Sy1 + Yo, Sx2 - Sx1, Sy2 - Sy1)

                ' The mark is centred over the rectangle's width, 22 + 50 + 62.5 above the first
                ' node's y.
                Add_SoThepc(Sx_Offset + (Sx2 - Sx1) / 2, _
                            Sy2 + Yo + 22 + 50 + 62.5, _
                            Stirrup.A_Label)
                Add_Linec_with_Color(Sx_Offset + (Sx2 - Sx1) / 2, _
                                     Sy2 + Yo + 22, _
                                     Sx_Offset + (Sx2 - Sx1) / 2, _
                                     Sy2 + Yo + 22 + 50, _
                                     "LA.TEXT", 1)
                Add_Stickc_with_Layer(Sx_Offset + (Sx2 - Sx1) / 2, _
                    Sy2 + Yo + 22, _
                    "LA.TEXT")
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes the tie callouts to the left of the section: main tie mark 3, then one callout for
    ''' the Y-list edge ties and one for the Y-list middle ties stacked upward, then the same pair
    ''' for the X list stacked downward from near the top. Each callout has a mark bubble, a leader
    ''' line to the ties and a diameter/spacing text.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ghi_Chu_Cot_Dai(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)

        Dim Sub1_Xo As Double = Xo + 25
        Dim Nx As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim Ny As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        ' Bar centre spacing along x: width less 2·25 cover and 2·22 tie, over the gaps between
        ' bars. Example: width 400 and 3 bars give (400 - 94) / 2 = 153.
        Dim Sx As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 50 - 44) / (Nx - 1)
        Dim sy As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 50 - 44) / (Ny - 1)

        ' Callouts are spaced by the smallest multiple of the bar row spacing that exceeds 125.
        ' Example: spacing 100 gives Int(1.25) + 1 = 2, so 200; spacing 153 gives 1, so 153.
        Dim Offset_Yo As Double = Int(125 / sy) + 1
        Dim Kc_Offset_Yo As Double = Offset_Yo * sy
        Dim Text_Yo As Double = 0

        ' Despite the name this is a y value: halfway between the first and second bar rows, where
        ' the main-tie callout starts.
        Dim Sub2_sx As Double = Yo + 25 + 22 + sy / 2

        Dim Chu_Sub_Dim_Bar_X1 As Double = Sub1_Xo - 400
        Dim Chu_Sub_Dim_Bar_X2 As Double = Chu_Sub_Dim_Bar_X1 - 62.5

        Dim Sub_Num_Bar_X As Double = Xo + 25 + 22 + (2.5 * Sx)

        ' The bubble sits 400 + 62.5 left of the section's inner cover line, and every callout
        ' uses this same x.
        Add_SoThepc(Chu_Sub_Dim_Bar_X2, Sub2_sx, "3")

        Add_Linec(Chu_Sub_Dim_Bar_X1, _
                  Sub2_sx, _
                  Sub1_Xo, _
                  Sub2_sx, _
                  "LA.KHAC")
        Add_Stickc(Sub1_Xo, Sub2_sx)
        Dim Note_Fi As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main

        ' %%c is the AutoCAD text code for the diameter sign. The main-tie text always ends in
        ' 200.
        Dim CChu_St_Main As String = _
                "%%c" & Note_Fi & SYS_Symbol_A & "200"

        Add_Text_L_SMTextc_with_Layer(Chu_Sub_Dim_Bar_X1 + 15, _
                  Sub2_sx + 20, _
                  CChu_St_Main, _
                  "LA.TEXT")


        Dim Tung_Sub_Mieng_Coso As New ArrayList

        ' Only the first edge tie in the Y list is called out, because Exit For leaves the loop.
        ' All edge ties share its mark.
        For Sub_Ny_ID = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim Stirrup As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, Sub_Ny_ID)
            If Stirrup.B_Type = 2 Then
                Sub2_sx = Sub2_sx + Kc_Offset_Yo
                ' Despite its name this is a y value: the centre of bar row p, counted down from
                ' the top row. The leader ends 22 below it.
                Dim Snode_ID_1 As Double = (Yo + 25 + 22 + (Ny - 1) * sy) - ((Stirrup.C_Bar_ID_1 - 1) * sy)
                Dim Kc_Truc_Giao_Cac_Doan_Thang As Double = Snode_ID_1 - 22
                'vẽ số thép xuyên 
                Add_SoThepc(Chu_Sub_Dim_Bar_X2, Sub2_sx, Stirrup.A_Label)
                ' The leader runs right to one bar spacing past Sub_Num_Bar_X, then drops
                ' vertically to the tie.
                Add_Linec(Chu_Sub_Dim_Bar_X1, Sub2_sx, Sub_Num_Bar_X + Sx, Sub2_sx, "LA.KHAC")
                Add_Linec(Sub_Num_Bar_X + Sx, Sub2_sx, Sub_Num_Bar_X + Sx, Kc_Truc_Giao_Cac_Doan_Thang, "LA.KHAC")
                Add_Stickc(Sub_Num_Bar_X + Sx, Kc_Truc_Giao_Cac_Doan_Thang)
                Note_Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                CChu_St_Main = _
                        "%%c" & Note_Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(Chu_Sub_Dim_Bar_X1 + 15, _
                          Sub2_sx + 20, _
                          CChu_St_Main, _
                          "LA.TEXT")
                Exit For
            End If
        Next


        ' Every middle tie gets a tick at Sub_Num_Bar_X and adds the y value of its D_Bar_ID_2
        ' row, less 22, to the list.
        For Sub_Ny_ID = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim Stirrup As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, Sub_Ny_ID)
            If Stirrup.B_Type = 1 Then
                Dim Kc_Truc_Giao_Cac_Doan_Thang As Double = (Yo + 25 + 22 + (Ny - 1) * sy) - ((Stirrup.D_Bar_ID_2 - 1) * sy) _
                - 22
                Tung_Sub_Mieng_Coso.Add(Kc_Truc_Giao_Cac_Doan_Thang)
                Add_Stickc(Sub_Num_Bar_X, Kc_Truc_Giao_Cac_Doan_Thang)
                ' Note_Fi is reused for the mark, so the bubble shows the last middle tie's label.
                ' Before the text is built it is reset to the tie diameter.
                Note_Fi = Stirrup.A_Label
            End If
        Next
        If Tung_Sub_Mieng_Coso.Count > 0 Then
            Sub2_sx = Sub2_sx + Kc_Offset_Yo
            Add_SoThepc(Chu_Sub_Dim_Bar_X2, Sub2_sx, Note_Fi)
            Add_Linec(Chu_Sub_Dim_Bar_X1, Sub2_sx, Sub_Num_Bar_X, Sub2_sx, "LA.KHAC")
            If Tung_Sub_Mieng_Coso.Count = 1 Then
                Add_Linec(Sub_Num_Bar_X, Sub2_sx, Sub_Num_Bar_X, Tung_Sub_Mieng_Coso.Item(0), "LA.KHAC")
            Else
                ' The vertical leader joins the callout to the far end of the list when the
                ' callout lies above the first value, to the first value when it lies below the
                ' last, and otherwise spans the list from first to last. The result depends on the
                ' list order.
                If Sub2_sx > Tung_Sub_Mieng_Coso.Item(0) Then
                    Add_Linec(Sub_Num_Bar_X, Sub2_sx, Sub_Num_Bar_X, Tung_Sub_Mieng_Coso.Item(Tung_Sub_Mieng_Coso.Count - 1), "LA.KHAC")
                ElseIf Sub2_sx < Tung_Sub_Mieng_Coso.Item(Tung_Sub_Mieng_Coso.Count - 1) Then
                    Add_Linec(Sub_Num_Bar_X, Sub2_sx, Sub_Num_Bar_X, Tung_Sub_Mieng_Coso.Item(0), "LA.KHAC")
                Else
                    Add_Linec(Sub_Num_Bar_X, _
                              Tung_Sub_Mieng_Coso.Item(0), _
                              Sub_Num_Bar_X, _
                              Tung_Sub_Mieng_Coso.Item(Tung_Sub_Mieng_Coso.Count - 1), _
                              "LA.KHAC")
                End If
            End If
            Note_Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            CChu_St_Main = _
                    "%%c" & Note_Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A

            Add_Text_L_SMTextc_with_Layer(Chu_Sub_Dim_Bar_X1 + 15, _
                  Sub2_sx + 20, _
                  CChu_St_Main, _
                  "LA.TEXT")
        End If

        ' X ties are called out from halfway between the two top bar rows, working downward.
        Sub2_sx = Yo + 25 + 22 + ((Ny - 1) * sy) - sy / 2

        For Sub_Nx_ID = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim Stirrup As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, Sub_Nx_ID)
            If Stirrup.B_Type = 2 Then
                ' The leader ends 22 right of the centre of bar column p, with the first edge tie
                ' only.
                Dim Truc_Giao_Cac_Doan_Thang_Co_So As Double = Xo + 25 + 22 + ((Stirrup.C_Bar_ID_1 - 1) * Sx) + 22

                Add_SoThepc(Chu_Sub_Dim_Bar_X2, Sub2_sx, Stirrup.A_Label)
                Add_Linec(Chu_Sub_Dim_Bar_X1, Sub2_sx, Truc_Giao_Cac_Doan_Thang_Co_So, Sub2_sx, "LA.KHAC")
                Add_Stickc(Truc_Giao_Cac_Doan_Thang_Co_So, Sub2_sx)

                Note_Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                CChu_St_Main = _
                        "%%c" & Note_Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A

                Add_Text_L_SMTextc_with_Layer(Chu_Sub_Dim_Bar_X1 + 15, _
                      Sub2_sx + 20, _
                      CChu_St_Main, _
                      "LA.TEXT")
                ' Steps down so a later middle-tie callout does not overlap this one.
                Sub2_sx = Sub2_sx - Kc_Offset_Yo
                Exit For
            End If
        Next


        Dim Ngang_Sub_Mieng_Coso As New ArrayList
        For Sub_Nx_ID = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim Stirrup As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, Sub_Nx_ID)
            If Stirrup.B_Type = 1 Then
                ' Middle-tie ticks go 22 left of bar column p, all on the same callout line.
                Dim Truc_Giao_Cac_Doan_Thang_Co_So As Double = Xo + 25 + 22 + ((Stirrup.C_Bar_ID_1 - 1) * Sx) - 22
                Ngang_Sub_Mieng_Coso.Add(Truc_Giao_Cac_Doan_Thang_Co_So)

                Add_Stickc(Truc_Giao_Cac_Doan_Thang_Co_So, Sub2_sx)

                Note_Fi = Stirrup.A_Label
            End If
        Next

        If Ngang_Sub_Mieng_Coso.Count > 0 Then
            Add_SoThepc(Chu_Sub_Dim_Bar_X2, Sub2_sx, Note_Fi)
            ' The horizontal leader runs to the x of the last middle tie collected.
            Add_Linec(Chu_Sub_Dim_Bar_X1, Sub2_sx, Ngang_Sub_Mieng_Coso.Item(Ngang_Sub_Mieng_Coso.Count - 1), Sub2_sx, "LA.KHAC")

            Note_Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            CChu_St_Main = _
                    "%%c" & Note_Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A

            Add_Text_L_SMTextc_with_Layer(Chu_Sub_Dim_Bar_X1 + 15, _
                  Sub2_sx + 20, _
                  CChu_St_Main, _
                  "LA.TEXT")
        End If



    End Sub
    ''' <summary>
    ''' Writes the main-bar callouts above the section. Mark 1 has slanted leaders to the first and
    ''' third bars of the top row. Mark 2, only when the section needs two bar groups, has leaders
    ''' to the second and fourth bars. Each mark gets a count-and-diameter text.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)

        Dim Sub1_Xo As Double = Xo + 25
        Dim Nx As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim Ny As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        Dim Sx As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 50 - 44) / (Nx - 1)
        Dim sy As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 50 - 44) / (Ny - 1)

        Dim A As Decimal = 100
        Dim A1 As Decimal = 75
        Dim A2 As Decimal = 250
        ' The callout line is 100 above the top face. Each slanted leader ends 100 + 47 lower, at
        ' the top-row bar centres.
        Dim Sub2_sx As Double = Yo + Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy + A
        Dim Chu_Sub_Dim_Bar_X1 As Double = Sub1_Xo - 400
        Dim Chu_Sub_Dim_Bar_X2 As Double = Chu_Sub_Dim_Bar_X1 - 62.5
        ' Mark 2's bubble x: 47 + 3·Sx - 87.5 + 250 + 62.5 from the corner, which is Xo + 3·Sx +
        ' 272. Example: Sx 153 gives Xo + 731.
        Dim Sub_Num_Bar_X As Double = Xo + 25 + 22 + 3 * Sx - 0.5 * (A + A1) + A2 + 62.5


        Dim Colbar As COLUMN_BAR_INFO = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar
        Dim CChu As String = ""
        Dim nofi As Integer = Colbar.B_Fi_Main
        Dim nofi1 As Integer = Colbar.C_Fi_Sub

        Dim Sub_Sx As Double = A + 25 + 22
        Add_SoThepc(Chu_Sub_Dim_Bar_X2, Sub2_sx, "1")

        ' With more than two bars along x, the horizontal leader reaches the third bar and a
        ' second slant is added. Otherwise only the corner bar is marked. Each slant starts half
        ' of Sub_Sx (73.5) left of its bar.
        If Colbar.E_nCx > 2 Then

            Add_Linec(Chu_Sub_Dim_Bar_X1, _
                      Sub2_sx, _
                      Xo + 25 + 22 - (0.5 * Sub_Sx) + 2 * Sx, _
                      Sub2_sx, _
                      "LA.KHAC")
            Add_Linec(Xo + 25 + 22 - (0.5 * Sub_Sx), _
                      Sub2_sx, _
                      Xo + 25 + 22, _
                      Sub2_sx - A - 25 - 22, _
                      "LA.KHAC")
            Add_Linec(Xo + 25 + 22 - (0.5 * Sub_Sx) + 2 * Sx, _
                      Sub2_sx, _
                      Xo + 25 + 22 + 2 * Sx, _
                      Sub2_sx - A - 25 - 22, _
                      "LA.KHAC")
        Else
            Add_Linec(Chu_Sub_Dim_Bar_X1, _
                      Sub2_sx, _
                      Xo + 25 + 22 - (0.5 * Sub_Sx), _
                      Sub2_sx, _
                      "LA.KHAC")
            Add_Linec(Xo + 25 + 22 - (0.5 * Sub_Sx), _
                      Sub2_sx, _
                      Xo + 25 + 22, _
                      Sub2_sx - A - 25 - 22, _
                      "LA.KHAC")
        End If

        ' The second group sits 75 higher, and its slants start 111 left of the bars because
        ' Sub_Sx grows by A1.
        If (CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID)) Then
            Sub_Sx = A + 25 + 22 + A1
            Add_SoThepc(Sub_Num_Bar_X, Sub2_sx + A1, "2")
            Add_Linec(Sub_Num_Bar_X - 62.5, Sub2_sx + A1, _
              Xo + 25 + 22 + Sx - (0.5 * Sub_Sx), _
                Sub2_sx + A1, _
                "LA.KHAC")
            Add_Linec(Xo + 25 + 22 + Sx - (0.5 * Sub_Sx), _
                      Sub2_sx + A1, _
                      Xo + 25 + 22 + Sx, _
                      Sub2_sx - A - 25 - 22, _
                      "LA.KHAC")

            If Colbar.E_nCx > 3 Then
                Add_Linec(Xo + 25 + 22 + 3 * Sx - (0.5 * Sub_Sx), _
                          Sub2_sx + A1, _
                          Xo + 25 + 22 + 3 * Sx, _
                          Sub2_sx - A - 25 - 22, _
                          "LA.KHAC")
            End If
        End If

        ' nCx + nCy - 2 is half the perimeter count. Doubled, it gives the full count for a single
        ' group. Example: 3 by 4 gives 5 per group, or 10 for one group.
        Dim num As Integer = Colbar.E_nCx + Colbar.F_nCy - 2
        If CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) = False Then
            num = num * 2
        End If

        CChu = num & "%%c" & nofi
        Add_Text_L_SMTextc_with_Layer(Chu_Sub_Dim_Bar_X1 + 15, _
              Sub2_sx + 20, _
              CChu, "LA.TEXT")


        ' Group 2 shows the secondary diameter only when D_Fi_Use_Sub is set. Otherwise it repeats
        ' the group 1 text.
        If CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, GStory_ID) Then
            If Colbar.D_Fi_Use_Sub Then
                CChu = num & "%%c" & nofi1
            End If
            Add_Text_L_SMTextc_with_Layer(Sub_Num_Bar_X - 62.5 - A2 + 20, _
                      Sub2_sx + 20 + A1, _
                      CChu, "LA.TEXT")
        End If

    End Sub

    ''' <summary>
    ''' Draws the note box anchored at a cell's lower-right corner. It is 1500 wide and 400 tall,
    ''' with rows for the longitudinal bars and the main tie, labels in the left half and values
    ''' centred at Xo - 375 in the right half.
    ''' </summary>
    Public Sub Draw_Column_Type1_Section_Ghi_Chu_Goc_Frame(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Decimal, ByVal Yo As Decimal)
        Add_Linec_with_Color(Xo - 1500, _
                             Yo + 400, _
                             Xo, _
                             Yo + 400, _
                             "LA.KHAC", _
                             251)
        Add_Linec(Xo - 1500, _
                  Yo + 200, _
                  Xo, _
                  Yo + 200, _
                  "LA.KHAC")
        ' Only the outer top line and the left edge use colour 251. The middle divider lines are
        ' drawn with Add_Linec.
        Add_Linec_with_Color(Xo - 1500, _
                             Yo, _
                             Xo - 1500, _
                             Yo + 400, _
                             "LA.KHAC", _
                             251)
        Add_Linec(Xo - 750, _
                  Yo, _
                  Xo - 750, _
                  Yo + 400, _
                  "LA.KHAC")

        Add_Text_L_SMTextc_with_Layer(Xo - 1500 + 100, _
                     Yo + 200 + 50, _
                     "THÉP DỌC", _
                     "LA.TC")
        Add_Text_L_SMTextc_with_Layer(Xo - 1500 + 100, _
                     Yo + 50, _
                     "THÉP ĐAI CHÍNH", _
                     "LA.TC")

        Dim CChu_Thep_Chinh As String

        Dim Data_Column_Properties As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        ' The total comes from G_Tong_So_Luong_Thep indexed by the column ID.
        Dim Tong_So_Thep_Chinh As Integer = Data_Column_Properties.C_Bar.G_Tong_So_Luong_Thep(Col_ID)
        If Data_Column_Properties.C_Bar.D_Fi_Use_Sub Then

            ' With two diameters, the total is split evenly between them. Example: 12 gives 6 of
            ' the main diameter plus 6 of the secondary one.
            CChu_Thep_Chinh = Tong_So_Thep_Chinh / 2 & "%%c" & Data_Column_Properties.C_Bar.B_Fi_Main _
                                & " + " & Tong_So_Thep_Chinh / 2 & "%%c" & Data_Column_Properties.C_Bar.C_Fi_Sub
        Else
            CChu_Thep_Chinh = Tong_So_Thep_Chinh & "%%c" & Data_Column_Properties.C_Bar.B_Fi_Main
        End If

        Add_Text_M_SMText_with_Layer(Xo - 375, _
                     Yo + 200 + 50, _
                     CChu_Thep_Chinh, _
                     "LA.TEXT")


        ' The main-tie row shows only the diameter, without a spacing.
        CChu_Thep_Chinh = "%%c" & Data_Column_Properties.D_Stirrup.A_Fi_Main
        Add_Text_M_SMText_with_Layer(Xo - 375, _
                     Yo + 50, _
                     CChu_Thep_Chinh, _
                     "LA.TEXT")
    End Sub

End Module
End Namespace
