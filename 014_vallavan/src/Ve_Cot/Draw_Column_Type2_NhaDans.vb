' Draws a column drawing in AutoCAD: a framed elevation with one bay per column and one horizontal
' band per story group, a cross-section for each column and story group, and a steel statistics
' table. Draw_Column_Type2_Ex asks for an insertion point and sets SYS_Frame_Cx. Frame, Mat_Dung
' and Section all read that value, so it must be set before they run. Every vertical position uses
' one rule: Yo + 500 + a height value * 25 / SYS_Ti_Le_Mat_Dung. Sections draw the concrete, ties
' and leader notes from the shared Data_Column_Properties_List and the stirrup lists. Tie
' positions come from Return_SNode_Position_by_IDc.
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.molSYS_VAR
Imports sxcad.molSYS_TYPE
Imports sxcad.molSYS_TYPE_Extentsions
Imports sxcad.molFunc
Imports sxcad.mdl1
Imports sxcad.mdl2
Imports sxcad.mdl4
Imports sxcad.mdl6
Imports sxcad.mdlThongKe

Namespace Ve_Cot
Module Draw_Column_Type2_NhaDans
    ''' <summary>
    ''' Entry point. The calls run in a fixed order: frame grid, elevation, sections, then
    ''' statistics and table. All of them take the same picked point as their origin, so the pieces
    ''' line up.
    ''' </summary>
    Public Sub Draw_Column_Type2_Ex()
        Dim INS As Point3d
        INS = Get_Pointc(" Chọn điểm chèn mặt cắt cột: ")
        ' When SYS_GET_OUTc is set after the prompt, the routine returns before anything is drawn.
        If SYS_GET_OUTc Then Exit Sub
        Dim Xo As Double
        Dim Yo As Double
        Xo = INS.X
        Yo = INS.Y

        ' This call runs before SYS_Cx_Max is read on the next line, so the bay width reflects
        ' whatever value this call leaves there.
        Call Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()

        ' Bay width per column. Example: SYS_Cx_Max = 600 gives 3000, so three columns span 9000
        ' before the extra 1000 strip on the right.
        SYS_Frame_Cx = 2400 + SYS_Cx_Max
        Draw_Column_Type2_Frame(Xo, Yo)
        Draw_Column_Type2_Mat_Dung(Xo, Yo)
        Draw_Column_Type2_Section(Xo, Yo)

        ' This runs before the table is placed. The table's Y offset reads
        ' Thong_ke_thep_cot.TK_Numc as it stands after this call: 90 lower per unit, raised by
        ' 350. For example, TK_Numc = 10 gives Yo - 550.
        Call Column_Thong_Ke_Collected()

        '--Bảng Thống Kê Cột - RESULT
        Thong_ke_thep_cot.Draw_Bang_Thong_Ke_Thep_Cot(Xo, Yo - Thong_ke_thep_cot.TK_Numc * 90 + 350)

    End Sub
    ''' <summary>
    ''' Draws the grid shared by the elevation and the sections. It draws the bay lines, the outer
    ''' border, a line at the top of each story group, story dimensions, group names and level marks
    ''' in the right strip, and a label under each bay.
    ''' </summary>
    Public Sub Draw_Column_Type2_Frame(ByVal Xo As Decimal, ByVal Yo As Decimal)
        ' DEFINE POINT COORDINATE
        Dim X0 As Decimal = Xo
        ' X1 is the right border, one 1000-wide strip past the last bay line X2, and that strip
        ' holds dimensions, names and level marks. Example: 3 columns with SYS_Frame_Cx 3000 give
        ' X2 = Xo + 9000 and X1 = Xo + 10000.
        Dim X1 As Decimal = Xo + Data_Column_Num * SYS_Frame_Cx + 1000
        Dim X2 As Decimal = X1 - 1000

        Dim Y0 As Decimal = Yo
        ' The top of the frame is the top of the last story group, and the 500 band above Y0 holds
        ' the column labels. Example: a value of 18000 at SYS_Ti_Le_Mat_Dung 50 gives 18000*25/50
        ' = 9000, so Y2 = Yo + 9500.
        Dim Y2 As Decimal = Yo + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(Data_Story_Group_Num) * 25 / SYS_Ti_Le_Mat_Dung

        ' OUTSIDE FRAME OF SECTION AND ELEVATION
        Dim I As Integer

        ' VERTICAL LINE FOR COLUMN ALIGNMENT
        For I = 0 To Data_Column_Num
            ' Draws Data_Column_Num + 1 lines: one at the left edge of each bay, plus one at X2
            ' that closes the last bay.
            Add_Linec(X0 + I * SYS_Frame_Cx, Y0, _
           X0 + I * SYS_Frame_Cx, Y2, "LA.DUT")
        Next I

        ' OUTSIDE FRAME OF SECTION AND ELEVATION
        Add_Linec(X1, Y0, X1, Y2, "LA.DUT")
        Add_Linec(X0, Y0, X1, Y0, "LA.DUT")

        ' HORIZONTAL LINE FOR STORY ALIGNMENT
        Add_Linec(X0, Y0 + 500, X1, Y0 + 500, "LA.DUT")
        Dim tY As Decimal

        ' Each group's top line sits at its Return_Tong_Chieu_Cao_Tang_by_ID value, scaled. The
        ' line at Y0 + 500 drawn just above serves as the bottom of group 1.
        For I = 1 To Data_Story_Group_Num
            tY = Y0 + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(I) * 25 / SYS_Ti_Le_Mat_Dung
            Add_Linec(X0, tY, X1, tY, "LA.DUT")
        Next I

        'DIM ALIGNMENT STORY 
        Dim aTop, aBot As Decimal
        For I = 1 To Data_Story_Group_Num
            aTop = Y0 + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(I) * 25 / SYS_Ti_Le_Mat_Dung
            ' A group's bottom is its top minus its own Return_Chieu_Cao_Tang_by_ID, scaled, so
            ' each dimension spans exactly one band. The next two loops recompute the same top and
            ' bottom pair the same way.
            aBot = aTop - Return_Chieu_Cao_Tang_by_ID(I) * 25 / SYS_Ti_Le_Mat_Dung
            Add_DimYc_Sub(X2 + 100, aBot, aTop, 150D)
        Next I

        ' TEXT GROUP STORY LABEL VERTICAL CENTER
        For I = 1 To Data_Story_Group_Num
            aTop = Y0 + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(I) * 25 / SYS_Ti_Le_Mat_Dung
            aBot = aTop - Return_Chieu_Cao_Tang_by_ID(I) * 25 / SYS_Ti_Le_Mat_Dung
            ' The group name is placed at the band's vertical midpoint, 550 left of X1.
            Add_Text_M_BIGText_R90(X1 - 550, (aBot / 2 + aTop / 2), Return_Story_Group_Name_by_IDc(I))
        Next I

        ' LEVEL STORY DRAW
        For I = 1 To Data_Story_Group_Num
            Dim TLevel As ArrayList
            Dim BLevel As ArrayList
            aTop = Y0 + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(I) * 25 / SYS_Ti_Le_Mat_Dung
            aBot = aTop - Return_Chieu_Cao_Tang_by_ID(I) * 25 / SYS_Ti_Le_Mat_Dung
            ' Return_Story_Group_Level is read with True for the top and False for the bottom. The
            ' bottom list is marked at aBot with Add_CosCDc and the top list at aTop with
            ' Add_CosCDc_IN, both 450 left of X1.
            TLevel = Return_Story_Group_Level(I, True)
            BLevel = Return_Story_Group_Level(I, False)
            Add_CosCDc(X1 - 450, aBot, BLevel)
            Add_CosCDc_IN(X1 - 450, aTop, TLevel)
        Next I

        '-- TEXT KICH THUOC CHIEU DAI COT HANG SO LENH
        Dim P0X As Decimal
        For tInteger As Integer = 1 To Data_Column_Num
            ' The label starts 750 into the bay and 150 above the baseline, inside the 500 band.
            ' It joins the trimmed A_Label with D_Quantity.
            P0X = X0 + (tInteger - 1) * SYS_Frame_Cx + 750
            Add_Text_L_BIGText_with_WF(P0X, Y0 + 150, "CỘT " & Data_Column_List(tInteger).A_Label.Trim & " (SL: " & Data_Column_List(tInteger).D_Quantity & ")", 1)
        Next tInteger

    End Sub

    ''' <summary>
    ''' Draws the elevation. For each column it draws an axis line, then for each story group from
    ''' B_Story_Start to C_Story_End it draws the concrete outline, followed by bar lines,
    ''' dimensions and starter-bar notes. Columns are spaced by SYS_Frame_Cx, with the axis 1000
    ''' into the bay.
    ''' </summary>
    Public Sub Draw_Column_Type2_Mat_Dung(ByVal Xo, ByVal Yo)
        For nC As Integer = 1 To Data_Column_Num
            Dim SID As Integer
            Dim EID As Integer
            SID = Data_Column_List(nC).B_Story_Start
            EID = Data_Column_List(nC).C_Story_End

            Dim aX As Decimal
            Dim aStartY As Decimal
            Dim aEndY As Decimal
            aX = Xo + (nC - 1) * SYS_Frame_Cx
            ' The axis runs 100 below the bottom of the first group and 100 above the top of the
            ' last group, so it overhangs the concrete at both ends.
            aStartY = Yo + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(SID) - Return_Chieu_Cao_Tang_by_ID(SID)) * 25 / SYS_Ti_Le_Mat_Dung - 100
            aEndY = Yo + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(EID) * 25 / SYS_Ti_Le_Mat_Dung + 100
            Add_Linec(aX + 1000, aStartY, aX + 1000, aEndY, "LA.TRUC")
            Dim tStartY As Decimal
            Dim tEndY As Decimal
            Dim tTopY As Decimal
            Dim tBotY As Decimal
            Dim tRightX As Decimal

            For tID As Integer = SID To EID
                tStartY = Yo + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(tID) - Return_Chieu_Cao_Tang_by_ID(tID)) * 25 / SYS_Ti_Le_Mat_Dung
                tEndY = Yo + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(tID) * 25 / SYS_Ti_Le_Mat_Dung
                ' The faces are drawn solid only up to 250 below the group top. The gap up to
                ' tEndY is covered by short ticks and break lines.
                tTopY = tEndY - 250

                ' Both values are X coordinates: the two faces, 125 on either side of the axis.
                ' The elevation outline is therefore always 250 wide, whatever the section size.
                tBotY = aX + 1000 - 125
                tRightX = aX + 1000 + 125

                Add_Linec(tBotY, tStartY, tBotY, tTopY, "LA.BT")
                Add_Linec(tRightX, tStartY, tRightX, tTopY, "LA.BT")
                ' Ticks 100 long run outward from each face at tTopY and tEndY, with break lines
                ' drawn along them between those two heights.
                Add_Linec(tBotY, tTopY, tBotY - 100, tTopY, "LA.BT")
                Add_Linec(tBotY, tEndY, tBotY - 100, tEndY, "LA.BT")
                Add_Linec(tRightX, tTopY, tRightX + 100, tTopY, "LA.BT")
                Add_Linec(tRightX, tEndY, tRightX + 100, tEndY, "LA.BT")
                Add_BreakLineYc(tBotY - 100, tTopY, tEndY)
                Add_BreakLineYc(tRightX + 100, tTopY, tEndY)
                ' Only the first group gets a horizontal break line across its foot, and only the
                ' last group is closed with a line across its top. Inner groups stay open so that
                ' adjacent bands join.
                If tID = SID Then
                    Add_BreakLineXc(tBotY, tRightX, tStartY)
                End If
                If tID = EID Then
                    Add_Linec(tBotY, tEndY, tRightX, tEndY, "LA.BT")

                End If
            Next tID
            ' KICH THUOC CAP THEP
            For tID As Integer = SID To EID
                Dim tBeginY As Decimal
                Dim tEndingY As Decimal
                ' This is a second pass over the same groups, for reinforcement. tBeginY and
                ' tEndingY repeat the group bottom and top from the outline loop.
                tBeginY = Yo + 500 + (Return_Tong_Chieu_Cao_Tang_by_ID(tID) - Return_Chieu_Cao_Tang_by_ID(tID)) * 25 / SYS_Ti_Le_Mat_Dung
                tEndingY = Yo + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(tID) * 25 / SYS_Ti_Le_Mat_Dung

                Dim tStartX1 As Decimal
                Dim tEndingX1 As Decimal
                ' Bar lines sit at two fixed offsets inside the bay: 400 for the first line and
                ' 550 for the second. A single-line column uses only the second.
                tStartX1 = aX + 1000 - 600
                tEndingX1 = aX + 1000 - 450
                ' When CHECK_Tiet_Dien_Can_2_Nhom_Thep holds for this column and group, the bar
                ' count is halved and drawn as two lines. Each line gets its own dimension and its
                ' own starter bar.
                If CHECK_Tiet_Dien_Can_2_Nhom_Thep(nC, tID) Then
                    Dim nBar As Integer ' Number of Main Bar
                    Dim rBar As Integer ' Diameter of Main Bar
                    ' Ben Trong Cung
                    rBar = Data_Column_Properties_List(nC, tID).C_Bar.B_Fi_Main
                    ' The division yields a Double, and assigning it to an Integer rounds to
                    ' nearest, with halves going to even. So 8 gives 4, 9 gives 4 (4.5 rounds to
                    ' even), and 11 gives 6 (5.5 rounds up).
                    nBar = G_Tong_So_Luong_Thep(Data_Column_Properties_List(nC, tID).C_Bar, nC) / 2

                    ' Groups below the last use Tang_Dien_Hinh, which also receives the next
                    ' group's main diameter aR1. The last group uses Tang_Tren_Cung, which takes
                    ' no next diameter. The final argument, 1 or 2, tells each call which line it
                    ' draws.
                    If tID < EID Then
                        '' Giai Pap PHan Rieng
                        Dim aR1 As Integer
                        aR1 = Data_Column_Properties_List(nC, tID + 1).C_Bar.B_Fi_Main
                        Draw_Thep_Mat_Dung_Tang_Dien_Hinh(tStartX1, tBeginY, tEndingY, nBar, rBar, aR1, 1)
                        ' He Du Trong Cung
                        If Data_Column_Properties_List(nC, tID).C_Bar.D_Fi_Use_Sub Then
                            rBar = Data_Column_Properties_List(nC, tID).C_Bar.C_Fi_Sub
                        End If
                        If Data_Column_Properties_List(nC, tID + 1).C_Bar.D_Fi_Use_Sub Then
                            aR1 = Data_Column_Properties_List(nC, tID + 1).C_Bar.C_Fi_Sub
                        End If
                        Draw_Thep_Mat_Dung_Tang_Dien_Hinh(tEndingX1, tBeginY, tEndingY, nBar, rBar, aR1, 2)

                    Else
                        Draw_Thep_Mat_Dung_Tang_Tren_Cung(tStartX1, tBeginY, tEndingY, nBar, rBar, 1)
                        If Data_Column_Properties_List(nC, tID).C_Bar.D_Fi_Use_Sub Then
                            rBar = Data_Column_Properties_List(nC, tID).C_Bar.C_Fi_Sub
                        End If
                        Draw_Thep_Mat_Dung_Tang_Tren_Cung(tEndingX1, tBeginY, tEndingY, nBar, rBar, 2)
                    End If

                    ' Ben ngoai Cung
                    Add_DimYc_Sub(tStartX1 - 75, tBeginY, tBeginY + 30 * rBar * 25 / SYS_Ti_Le_Mat_Dung, -125)
                    Add_DimYc_Sub(tStartX1 - 75, tBeginY + 30 * rBar * 25 / SYS_Ti_Le_Mat_Dung, tBeginY + 60 * rBar * 25 / SYS_Ti_Le_Mat_Dung, -125)

                    '--THEM THEP CHO
                    If tID = SID Then
                        ' Starter bars are drawn only for the first group, with the HIDDEN
                        ' linetype, starting 200 below its bottom. The first line stops at 30*rBar
                        ' and the second at 60*rBar, so their ends are staggered.
                        Add_Linec_with_LineType(tStartX1, tBeginY - 200, tStartX1, tBeginY + 30 * rBar * 25 / SYS_Ti_Le_Mat_Dung, "LA.TD", "HIDDEN")
                        Add_Linec_with_LineType(tEndingX1, tBeginY - 200, tEndingX1, tBeginY + 60 * rBar * 25 / SYS_Ti_Le_Mat_Dung, "LA.TD", "HIDDEN")
                        ' A leader 150 below the group bottom runs from 425 left of the first line
                        ' across to the second line. Each line gets a tick, and the note sits just
                        ' above the leader's left end.
                        Add_Linec(tStartX1 - 425, tBeginY - 150, tEndingX1, tBeginY - 150, "LA.KHAC")

                        Add_Stickc(tStartX1, tBeginY - 150)
                        Add_Stickc(tEndingX1, tBeginY - 150)

                        Add_Text_L_SMTextc(tStartX1 - 425 + 20, tBeginY - 150 + 20, "THÉP CHỜ")

                    End If
                Else
                    Dim nBar As Integer
                    Dim rBar As Integer
                    ' Single-line case: all bars are drawn at tEndingX1, with one 30*rBar
                    ' dimension and one starter bar. No sub-diameter switch applies here.
                    nBar = G_Tong_So_Luong_Thep(Data_Column_Properties_List(nC, tID).C_Bar, nC)
                    rBar = Data_Column_Properties_List(nC, tID).C_Bar.B_Fi_Main
                    If tID < EID Then
                        '' Giai Pap PHan Rieng
                        Dim aR1 As Integer
                        aR1 = Data_Column_Properties_List(nC, tID + 1).C_Bar.B_Fi_Main
                        Draw_Thep_Mat_Dung_Tang_Dien_Hinh(tEndingX1, tBeginY, tEndingY, nBar, rBar, aR1, 1)
                    Else
                        Draw_Thep_Mat_Dung_Tang_Tren_Cung(tEndingX1, tBeginY, tEndingY, nBar, rBar, 1)
                    End If
                    Add_DimYc_Sub(tEndingX1 - 75, tBeginY, tBeginY + 30 * rBar * 25 / SYS_Ti_Le_Mat_Dung, -125)

                    '--THEM THEP CHO
                    If tID = SID Then
                        Add_Linec_with_LineType(tEndingX1, tBeginY - 200, tEndingX1, tBeginY + 30 * rBar * 25 / SYS_Ti_Le_Mat_Dung, "LA.TD", "HIDDEN")
                        Add_Linec(tEndingX1 - 425, tBeginY - 150, tEndingX1, tBeginY - 150, "LA.KHAC")

                        Add_Stickc(tEndingX1, tBeginY - 150)
                        Add_Text_L_SMTextc(tEndingX1 - 425 + 20, tBeginY - 150 + 20, "THÉP CHỜ")

                    End If

                End If
            Next tID

        Next nC


    End Sub
    ''' <summary>
    ''' Places a section for every column and story group in the right part of its bay. Entries
    ''' whose A_Exist is not True are skipped.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section(ByVal Xo As Decimal, ByVal Yo As Decimal)
        For nC As Integer = 1 To Data_Column_Num
            For tStory As Integer = 1 To Data_Story_Group_Num
                Dim aSection As COLUMN_SECTION_INFO
                aSection = Data_Column_Properties_List(nC, tStory).B_Section
                Dim Xs As Double
                Dim Ys As Double
                ' The centre X is 1900 into the bay plus half the section width, so the left face
                ' sits at 1900. With a bay width of 2400 + SYS_Cx_Max, a section as wide as
                ' SYS_Cx_Max leaves 500 before the next bay line.
                Xs = Xo + SYS_Frame_Cx * (nC - 1) + 1900 + aSection.A_Cx / 2
                ' The centre Y puts the section's top face 500 below its group's top line. For
                ' example, B_Cy 500 puts the centre 750 below that line.
                Ys = Yo + 500 + Return_Tong_Chieu_Cao_Tang_by_ID(tStory) * 25 / SYS_Ti_Le_Mat_Dung - 500 - aSection.B_Cy / 2

                If Data_Column_Properties_List(nC, tStory).A_Exist = True Then
                    Draw_Column_Type2_Section_Ex(nC, tStory, Xs, Ys)
                End If
            Next tStory

        Next nC
    End Sub
    ''' <summary>
    ''' Draws one cross-section centred on Xo, Yo. The order is: concrete outline, dimensions and
    ''' node marks via the Type1 helpers, the outer tie and its name, inner X and Y ties, then tie
    ''' notes and main-bar notes. The two note helpers receive the lower-left corner rather than the
    ''' centre.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Ex(ByVal Col_ID As Integer, ByVal Story_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)

        Dim aColumn_Properties As DATA_COLUMN_PROPERTIES_INFO
        Dim aSection As COLUMN_SECTION_INFO
        Dim aBar As COLUMN_BAR_INFO

        aColumn_Properties = Data_Column_Properties_List(Col_ID, Story_ID)
        aSection = aColumn_Properties.B_Section
        aBar = aColumn_Properties.C_Bar

        Dim tFi As Double
        Dim Fd As Double
        ' Fd and tFi together set how far the outer tie is inset from the concrete: 47 on each
        ' side.
        Fd = 25
        tFi = 22

        ' DRAW CONCRETE SECTION
        Add_Rectangule(Xo - aSection.A_Cx / 2, Yo - aSection.B_Cy / 2, aSection.A_Cx, aSection.B_Cy, "LA.BT")

        For tStory As Integer = 1 To Data_Story_Group_Num

        Next tStory
        '-   Draw: GRID LINES
        Draw_Column_Type1_ThongThuongs.Draw_Column_Type1_Section_DIM(Col_ID, Story_ID, Xo, Yo)

        '-   Draw: DIM, NAMED GRID LINE
        Draw_Column_Type1_ThongThuongs.Draw_Column_Type1_Section_SNode(Col_ID, Story_ID, Xo, Yo)

        ' DRAW STIRRUPS
        Draw_Stirrup_Rectangule(Xo - aSection.A_Cx / 2 + Fd + tFi, Yo - aSection.B_Cy / 2 + Fd + tFi, aSection.A_Cx - 2 * Fd - 2 * tFi, aSection.B_Cy - 2 * Fd - 2 * tFi)
        Draw_Column_Type1_ThongThuongs.Draw_Column_Type1_Section_Stirrup_Named(Col_ID, Story_ID)

        ' -/+Draw: STIRRUP X
        Draw_Column_Type2_Section_Stirrup_X(Col_ID, Story_ID, Xo, Yo)

        ' -/+ Draw: STIRRUP Y
        Draw_Column_Type2_Section_Stirrup_Y(Col_ID, Story_ID, Xo, Yo)

        '-  Ghi Chu
        '- Draw: Ghi Chu Thep Cot Dai
        Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai(Col_ID, Story_ID, Xo - aSection.A_Cx / 2, Yo - aSection.B_Cy / 2)

        '- Draw: Ghi Chu Thep Chinh
        Draw_Column_Type1_ThongThuongs.Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - aSection.A_Cx / 2, Yo - aSection.B_Cy / 2)

    End Sub
    ''' <summary>
    ''' Draws inner ties read from Data_Column_Stirrup_Y_List, with H_Sub_Ny as the count. Type 2
    ''' entries become single ties drawn with Draw_Stirrup_CX, and type 1 entries become closed
    ''' rectangles. Positions are node offsets added to the section centre, and all type 2 entries
    ''' are drawn before any type 1.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Stirrup_X(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim aColumn_Properties As DATA_COLUMN_PROPERTIES_INFO
        Dim aSection As COLUMN_SECTION_INFO
        Dim aBar As COLUMN_BAR_INFO
        Dim aStirrup As COLUMN_STIRRUP_INFO

        aColumn_Properties = Data_Column_Properties_List(Col_ID, GStory_ID)
        aSection = aColumn_Properties.B_Section
        aBar = aColumn_Properties.C_Bar
        aStirrup = aColumn_Properties.D_Stirrup

        For tStirrup As Integer = 1 To aStirrup.H_Sub_Ny
            Dim aStirrupItem As STIRRUP_INFO
            aStirrupItem = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, tStirrup)

            If aStirrupItem.B_Type = 2 Then
                Dim tBar1 As Integer
                Dim tBar2 As Integer
                Dim tBar3 As Integer
                tBar1 = aStirrupItem.C_Bar_ID_1
                ' Partner node IDs are derived from nCx and nCy. Example with nCx 4, nCy 5 and
                ' tBar1 2: tBar2 = 8 + 10 - 3 - 2 + 1 = 14, and tBar3 = 4 + 2 - 1 = 5. The tie
                ' runs at node 14's Y, from node 14's X across the X distance to node 5.
                tBar2 = 2 * aBar.E_nCx + 2 * aBar.F_nCy - 3 - tBar1 + 1
                tBar3 = aBar.E_nCx + tBar1 - 1

                Dim tXB As Double
                Dim tXE As Double
                Dim tY As Double

                tXB = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, tBar2).A_X
                tXE = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, tBar3).A_X
                tY = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, tBar2).B_Y

                Draw_Stirrup_CX(tXB + Xo, tY + Yo, tXE - tXB)

            End If

        Next tStirrup

        '--/IN
        For tStirrup As Integer = 1 To aStirrup.H_Sub_Ny
            Dim aStirrupItem As STIRRUP_INFO
            aStirrupItem = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, tStirrup)
            If aStirrupItem.B_Type = 1 Then
                Dim tBarFL As Integer
                Dim tBarNL As Integer
                tBarFL = aStirrupItem.C_Bar_ID_1
                tBarNL = aStirrupItem.D_Bar_ID_2

                Dim tFL2 As Integer
                Dim tFL3 As Integer
                Dim tNL3 As Integer

                ' Uses the same formulas as the single tie. tFL2 and tFL3 come from D_Bar_ID_2 and
                ' fix the rectangle's two X ends; tNL3 comes from C_Bar_ID_1 and fixes the far Y.
                ' Example with nCx 4, nCy 5, C_Bar_ID_1 2 and D_Bar_ID_2 3: tFL2 13, tFL3 6, tNL3
                ' 14.
                tFL2 = 2 * aBar.E_nCx + 2 * aBar.F_nCy - 3 - tBarNL + 1
                tFL3 = aBar.E_nCx + tBarNL - 1
                tNL3 = 2 * aBar.E_nCx + 2 * aBar.F_nCy - 3 - tBarFL + 1

                Dim tXB As Double
                Dim tXE As Double
                Dim tYB As Double
                Dim tYE As Double

                tXB = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, tFL2).A_X
                tXE = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, tFL3).A_X
                tYB = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, tFL2).B_Y
                tYE = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, tNL3).B_Y

                Draw_Stirrup_Rectangule(tXB + Xo, tYB + Yo, tXE - tXB, tYE - tYB)

            End If
        Next tStirrup

    End Sub
    ''' <summary>
    ''' Mirrors Stirrup_X for the other direction. It reads Data_Column_Stirrup_X_List with G_Sub_Nx
    ''' as the count, draws type 2 entries as single ties with Draw_Stirrup_CY and type 1 entries as
    ''' rectangles, and draws all single ties first.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Stirrup_Y(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim aColumn_Properties As DATA_COLUMN_PROPERTIES_INFO
        Dim aSection As COLUMN_SECTION_INFO
        Dim aBar As COLUMN_BAR_INFO
        Dim aStirrup As COLUMN_STIRRUP_INFO

        aColumn_Properties = Data_Column_Properties_List(Col_ID, GStory_ID)
        aSection = aColumn_Properties.B_Section
        aBar = aColumn_Properties.C_Bar
        aStirrup = aColumn_Properties.D_Stirrup

        For tStirrup As Integer = 1 To aStirrup.G_Sub_Nx
            Dim aStirrupItem As STIRRUP_INFO
            aStirrupItem = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, tStirrup)

            If aStirrupItem.B_Type = 2 Then
                Dim nc1 As Integer
                Dim Nc2 As Integer
                Dim Nc3 As Integer
                nc1 = aStirrupItem.C_Bar_ID_1
                Nc2 = nc1
                ' Nc2 is the given node and Nc3 is its partner. Example with nCx 4, nCy 5 and nc1
                ' 2: Nc3 = 8 + 5 - 2 - 2 + 1 = 10. The tie runs at node 2's X, from node 10's Y to
                ' node 2's Y.
                Nc3 = 2 * aBar.E_nCx + aBar.F_nCy - 2 - nc1 + 1

                Dim tX As Double
                Dim tYB As Double
                Dim tYE As Double

                tX = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Nc2).A_X
                tYB = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Nc3).B_Y
                tYE = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, Nc2).B_Y

                Draw_Stirrup_CY(tX + Xo, tYB + Yo, tYE - tYB)

            End If

        Next tStirrup

        '--/IN
        For tStirrup As Integer = 1 To aStirrup.G_Sub_Nx
            Dim aStirrupItem As STIRRUP_INFO
            aStirrupItem = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, tStirrup)
            If aStirrupItem.B_Type = 1 Then
                Dim tBarFL As Integer
                Dim tBarNL As Integer
                tBarFL = aStirrupItem.C_Bar_ID_1
                tBarNL = aStirrupItem.D_Bar_ID_2

                Dim tFL2 As Integer
                Dim tFL3 As Integer
                Dim tNL3 As Integer

                ' The rectangle's X spans from the C_Bar_ID_1 node to the D_Bar_ID_2 node. Its Y
                ' spans from the partner of C_Bar_ID_1, found with the Nc3 formula, to the
                ' C_Bar_ID_1 node itself.
                tFL2 = tBarFL
                tFL3 = 2 * aBar.E_nCx + aBar.F_nCy - 2 - tBarFL + 1
                tNL3 = tBarNL

                Dim tXB As Double
                Dim tXE As Double
                Dim tYB As Double
                Dim tYE As Double

                tXB = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, tFL2).A_X
                tXE = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, tNL3).A_X
                tYB = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, tFL3).B_Y
                tYE = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, tFL2).B_Y

                Draw_Stirrup_Rectangule(tXB + Xo, tYB + Yo, tXE - tXB, tYE - tYB)

            End If
        Next tStirrup

    End Sub

    ''' <summary>
    ''' Writes tie notes to the left of a section whose lower-left corner is Xo, Yo. Each row has a
    ''' number from Add_SoThepc, a leader ending in ticks on the ties, and diameter and spacing
    ''' text. Rows for the outer tie and the Y-list ties stack upward from near the bottom; rows for
    ''' X-list ties stack downward from near the top.
    ''' </summary>
    Public Sub Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai(ByVal Col_ID As Integer, ByVal GStory_ID As Integer, ByVal Xo As Double, ByVal Yo As Double)
        Dim X1 As Double
        X1 = Xo + 25
        ' THEP CHU
        Dim nCx As Integer
        Dim nCy As Integer
        nCx = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        nCy = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy

        Dim dArrowX As Double
        Dim dArrowY As Double
        ' This is the node spacing along each face: the outer tie's span (A_Cx - 94) split into
        ' nCx - 1 gaps. Example: A_Cx 400 with nCx 4 gives 102, and B_Cy 500 with nCy 5 gives
        ' 101.5.
        dArrowX = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 50 - 44) / (nCx - 1)
        dArrowY = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 50 - 44) / (nCy - 1)
        Dim nStep As Double
        ' The row pitch is the smallest whole multiple of dArrowY strictly greater than 125. With
        ' dArrowY 101.5, Int(1.23) + 1 = 2 gives sStep 203. With dArrowY exactly 125, nStep is
        ' also 2, giving 250.
        nStep = Int(125 / dArrowY) + 1

        Dim sStep As Double
        sStep = nStep * dArrowY

        Dim tBotX As Double
        Dim tTopY As Double
        Dim tLeftX As Double

        Dim tY As Double = 0

        ' The first row sits 47 above the bottom face plus half a spacing. Leaders end at X1, 25
        ' inside the left face, and the row number sits 462.5 left of X1.
        tTopY = Yo + 25 + 22 + dArrowY / 2
        tLeftX = X1 - 400
        tBotX = tLeftX - 125 / 2
        Dim tX As Double
        ' This is the leader X for Y-list type 1 ticks: two and a half spacings in from the tie
        ' edge. The type 2 leader turns one spacing further right.
        tX = Xo + 25 + 22 + 2.5 * dArrowX
        Add_SoThepc(tBotX, tTopY, "3")
        Add_Linec(tLeftX, tTopY, X1, tTopY, "LA.KHAC")
        Add_Stickc(X1, tTopY)

        Dim aFi As Integer
        aFi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main

        Dim tMain As String
        ' %%c is AutoCAD's diameter control code. The outer-tie row uses A_Fi_Main followed by the
        ' fixed text 200 after SYS_Symbol_A.
        tMain = "%%c" & aFi & SYS_Symbol_A & "200"

        Add_Text_L_SMTextc_with_Layer(tLeftX + 15, tTopY + 20, tMain, "LA.TEXT")

        Dim FirstBar As Integer
        For tStirrup As Integer = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim aSTIRRUP As STIRRUP_INFO
            aSTIRRUP = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, tStirrup)

            ' Only the first type 2 entry gets a note, because of the Exit For. Its row is one
            ' sStep higher. Its leader runs right, then down to a Y counted from the top bar row
            ' by C_Bar_ID_1 and lowered a further 22.
            If aSTIRRUP.B_Type = 2 Then
                tTopY = tTopY + sStep
                tY = Yo + 25 + 22 + (nCy - 1) * dArrowY - (aSTIRRUP.C_Bar_ID_1 - 1) * dArrowY - 22
                Add_SoThepc(tBotX, tTopY, aSTIRRUP.A_Label)
                Add_Linec(tLeftX, tTopY, tX + dArrowX, tTopY, "LA.KHAC")
                Add_Linec(tX + dArrowX, tTopY, tX + dArrowX, tY, "LA.KHAC")
                Add_Stickc(tX + dArrowX, tY)
                aFi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                tMain = "%%c" & aFi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(tLeftX + 15, tTopY + 20, tMain, "LA.TEXT")
                Exit For
            End If
        Next tStirrup
        Dim arList As New ArrayList
        For tStirrup As Integer = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim aSTIRRUP As STIRRUP_INFO
            aSTIRRUP = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, tStirrup)
            ' Every type 1 entry gets a tick at tX, at the Y of its D_Bar_ID_2 row lowered 22. The
            ' shared row label takes the A_Label of the last type 1 entry met.
            If aSTIRRUP.B_Type = 1 Then
                tY = Yo + 25 + 22 + (nCy - 1) * dArrowY - (aSTIRRUP.D_Bar_ID_2 - 1) * dArrowY - 22
                arList.Add(tY)
                Add_Stickc(tX, tY)
                FirstBar = aSTIRRUP.A_Label
            End If
        Next tStirrup
        ' Add
        If arList.Count > 0 Then
            ' One shared row covers all type 1 entries. Its vertical leader goes to the single
            ' tick if there is one, to the last tick when the row is above the first, or to the
            ' first tick when the row is below the last. Otherwise it runs only between the first
            ' and last ticks.
            tTopY = tTopY + sStep
            Add_SoThepc(tBotX, tTopY, FirstBar)
            Add_Linec(tLeftX, tTopY, tX, tTopY, "LA.KHAC")

            If arList.Count = 1 Then
                Add_Linec(tX, tTopY, tX, arList(0), "LA.KHAC")
            Else
                If tTopY > arList(0) Then
                    Add_Linec(tX, tTopY, tX, arList(arList.Count - 1), "LA.KHAC")
                Else
                    If tTopY < arList(arList.Count - 1) Then
                        Add_Linec(tX, tTopY, tX, arList(0), "LA.KHAC")
                    Else
                        Add_Linec(tX, arList(0), tX, arList(arList.Count - 1), "LA.KHAC")
                    End If
                End If
            End If

            aFi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            tMain = "%%c" & aFi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(tLeftX + 15, tTopY + 20, tMain, "LA.TEXT")

        End If
        ' X-list notes restart half a spacing below the top bar row and move down by sStep for
        ' each row.
        tTopY = Yo + 25 + 22 + (nCy - 1) * dArrowY - dArrowY / 2
        For tStirrup As Integer = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim aSTIRRUP As STIRRUP_INFO
            aSTIRRUP = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, tStirrup)
            ' Only the first type 2 entry in the X list is noted. Its tick sits at its C_Bar_ID_1
            ' column plus 22, and the next row moves down one sStep.
            If aSTIRRUP.B_Type = 2 Then
                tX = Xo + 25 + 22 + (aSTIRRUP.C_Bar_ID_1 - 1) * dArrowX + 22
                Add_SoThepc(tBotX, tTopY, aSTIRRUP.A_Label)
                Add_Linec(tLeftX, tTopY, tX, tTopY, "LA.KHAC")
                Add_Stickc(tX, tTopY)
                aFi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                tMain = "%%c" & aFi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(tLeftX + 15, tTopY + 20, tMain, "LA.TEXT")

                tTopY = tTopY - sStep
                Exit For
            End If
        Next tStirrup
        Dim arList1 As New ArrayList
        For tStirrup As Integer = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim aSTIRRUP As STIRRUP_INFO
            aSTIRRUP = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, tStirrup)
            ' All type 1 entries share the current row. Each gets a tick at its C_Bar_ID_1 column
            ' minus 22, and the horizontal leader runs to the X of the last one added.
            If aSTIRRUP.B_Type = 1 Then
                tX = Xo + 25 + 22 + (aSTIRRUP.C_Bar_ID_1 - 1) * dArrowX - 22
                arList1.Add(tX)
                Add_Stickc(tX, tTopY)
                FirstBar = aSTIRRUP.A_Label
            End If
        Next tStirrup
        ' Add
        If arList1.Count > 0 Then
            Add_SoThepc(tBotX, tTopY, FirstBar)
            Add_Linec(tLeftX, tTopY, arList1(arList1.Count - 1), tTopY, "LA.KHAC")

            aFi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            tMain = "%%c" & aFi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(tLeftX + 15, tTopY + 20, tMain, "LA.TEXT")

        End If

    End Sub

End Module
End Namespace
