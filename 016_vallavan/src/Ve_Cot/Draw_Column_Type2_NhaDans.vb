' Draws a column schedule in AutoCAD from the shared column data, starting from a point the user
' picks. It builds a frame with one cell per column and one band per story group, then draws each
' column's elevation with its longitudinal bars and splice marks. It then draws a cross-section
' with its ties and notes for every column/story pair flagged as existing, and finally runs
' Column_Thong_Ke_Collected1 and places Draw_Bang_Thong_Ke_Thep_Cot below the frame. Every routine
' reads module state (Data_Column_List, Data_Column_Properties_List, the stirrup lists, the
' SYS_Frame_* offsets), and SYS_Frame_Cx must be set before any drawing, because each step uses it
' to locate a column's cell. Elevation heights are scaled by 25 / SYS_Ti_Le_Mat_Dung, while
' section sizes are added to cell positions without that factor.
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.molSYS_VAR
Imports vallavan.molSYS_VAR_SECTION
Imports vallavan.mdl2
Imports vallavan.mdl6
Imports vallavan.mdl4
Imports vallavan.molSYS_TYPE
Imports vallavan.molSYS_TYPE_Extentsions
Imports vallavan.mdlThongKe
Imports vallavan.molFunc
Imports vallavan.mdl8
Imports vallavan.mdl1
Imports vallavan.mdl_setup_vallavan
Imports vallavan.sx1

Namespace Ve_Cot
Module Draw_Column_Type2_NhaDans


    Sub Draw_Column_Type2_Ex()
        Dim Pcenter As Point3d = Get_Pointc(" Chọn điểm chèn mặt cắt cột: ")
        ' Nothing is drawn when SYS_GET_OUTc is True after the prompt; otherwise the picked point
        ' becomes the frame's lower-left corner and the anchor for every later step.
        If SYS_GET_OUTc = True Then Exit Sub

        Dim Xo As Double = Pcenter.X
        Dim Yo As Double = Pcenter.Y

        Call Draw_Column_Type1_ThongThuongs.Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat()
        ' The cell width is fixed only after Draw_Xac_Dinh_Kich_Thuoc_Cot_Lon_Nhat has run, and it
        ' is 2400 plus SYS_Cx_Max; the frame, elevation and section routines all read
        ' SYS_Frame_Cx, so this must stay ahead of them.
        SYS_Frame_Cx = 2400 + SYS_Cx_Max

        Call Draw_Column_Type2_Frame(Xo, Yo)
        Call Draw_Column_Type2_Mat_Dung(Xo, Yo)
        Call Draw_Column_Type2_Section(Xo, Yo)
        Call Column_Thong_Ke_Collected1()
        ' The table drops 90 per TK_Numc and is lifted by 350, so TK_Numc = 10 places it at Yo -
        ' 550.
        Call Draw_Bang_Thong_Ke_Thep_Cot(Xo, Yo - TK_Numc * 90 + 350)
    End Sub

    ''' <summary>
    ''' Lays out Data_Column_Num cells of width SYS_Frame_Cx from Xo, plus a right-hand strip
    ''' SYS_Frame_Type2_DX1 wide that holds story dimensions, names and level marks; X3 is the right
    ''' edge of the last cell.
    ''' </summary>
    Sub Draw_Column_Type2_Frame(Xo As Decimal, Yo As Decimal)
        Dim X1 As Decimal = Xo
        Dim X2 As Decimal = Xo + Data_Column_Num * SYS_Frame_Cx + SYS_Frame_Type2_DX1
        Dim X3 As Decimal = X2 - SYS_Frame_Type2_DX1


        Dim Y1 As Decimal = Yo
        ' Top of the frame is the base line (Yo + SYS_Frame_Type2_DY1) plus the last group's
        ' scaled top; with SYS_Ti_Le_Mat_Dung = 50, a value of 3600 becomes 1800 above the base.
        Dim Y2 As Decimal = Yo + SYS_Frame_Type2_DY1 + (Return_Tong_Chieu_Cao_Tang_by_ID(Data_Story_Group_Num) * 25D) / SYS_Ti_Le_Mat_Dung

        ' Starting at 0 gives Data_Column_Num + 1 separators, e.g. 3 columns give lines at Xo,
        ' Xo+Cx, Xo+2Cx and Xo+3Cx, the last one at X3.
        For i As Integer = 0 To Data_Column_Num
            Add_Linec(X1 + i * SYS_Frame_Cx, Y1, X1 + i * SYS_Frame_Cx, Y2, LA_DUT())
        Next


        Add_Linec(X2, Y1, X2, Y2, LA_DUT())

        Add_Linec(X1, Y1, X2, Y1, LA_DUT()) 'Line Dat
        ' The base line sits SYS_Frame_Type2_DY1 above the ground line; all story heights are
        ' measured from it.
        Add_Linec(X1, Y1 + SYS_Frame_Type2_DY1, X2, Y1 + SYS_Frame_Type2_DY1, LA_DUT())

        Dim YY As Decimal
        For i As Integer = 1 To Data_Story_Group_Num
            YY = Y1 + SYS_Frame_Type2_DY1 + (Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25D) / SYS_Ti_Le_Mat_Dung
            Add_Linec(X1, YY, X2, YY, LA_DUT())
        Next

        ' Return_Tong_Chieu_Cao_Tang_by_ID is used as the top of group i and
        ' Return_Chieu_Cao_Tang_by_ID as its height, so the bottom is top minus height. The same
        ' pair is recomputed here, in the next two loops and in the elevation routine, and all
        ' must agree for dimensions, names and levels to line up with the horizontal lines.
        For i As Integer = 1 To Data_Story_Group_Num
            Dim YYY As Decimal = Y1 + SYS_Frame_Type2_DY1 + (Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25D) / SYS_Ti_Le_Mat_Dung
            Dim YYYY As Decimal = YYY - (Return_Chieu_Cao_Tang_by_ID(i) * 25D) / SYS_Ti_Le_Mat_Dung
            Add_DimYc_Sub(X3 + 100, YYYY, YYY, SYS_D_DimFoot1c)
        Next

        For i As Integer = 1 To Data_Story_Group_Num
            Dim YYY As Decimal = Y1 + SYS_Frame_Type2_DY1 + (Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25D) / SYS_Ti_Le_Mat_Dung
            Dim YYYY As Decimal = YYY - (Return_Chieu_Cao_Tang_by_ID(i) * 25D) / SYS_Ti_Le_Mat_Dung
            ' The group name is rotated and centred between the group's bottom and top, 550 left
            ' of the frame's right edge.
            Add_Text_M_BIGText_R90(X2 - 550, YYYY / 2 + YYY / 2, Return_Story_Group_Name_by_IDc(i))

        Next

        For i As Integer = 1 To Data_Story_Group_Num
            Dim YMax As Decimal = Y1 + SYS_Frame_Type2_DY1 + (Return_Tong_Chieu_Cao_Tang_by_ID(i) * 25D) / SYS_Ti_Le_Mat_Dung
            Dim YMin As Decimal = YMax - (Return_Chieu_Cao_Tang_by_ID(i) * 25D) / SYS_Ti_Le_Mat_Dung
            ' True and False select the level lists for the top and bottom marks of group i; both
            ' marks sit 450 left of X2.
            Dim LYMax As ArrayList = Return_Story_Group_Level(i, True)
            Dim LYMin As ArrayList = Return_Story_Group_Level(i, False)

            Add_CosCDc(X2 - 450, YMin, LYMin)
            Add_CosCDc_IN(X2 - 450, YMax, LYMax)
        Next



        For i As Integer = 1 To Data_Column_Num


            ' Each column caption starts 750 into its cell and 150 above the ground line, and
            ' shows the trimmed label and the quantity.
            Dim XX1 As Decimal = X1 + (i - 1) * SYS_Frame_Cx + 750

            Add_Text_L_BIGText_with_WF(XX1, Y1 + 150, "CỘT " & Data_Column_List(i).A_Label.Trim & " (SL: " & Data_Column_List(i).D_Quantity & ")", 1)
        Next


    End Sub

    ''' <summary>
    ''' Draws each column only over its own range B_Story_Start..C_Story_End: an axis line, the
    ''' concrete outline story by story, then the longitudinal bars. Xo and Yo are untyped here,
    ''' unlike the other routines.
    ''' </summary>
    Sub Draw_Column_Type2_Mat_Dung(Xo, Yo)
        For Col_ID = 1 To Data_Column_Num


            Dim SXo As Decimal = Xo + (Col_ID - 1) * SYS_Frame_Cx
            Dim Story_Min As Integer = Data_Column_List(Col_ID).B_Story_Start
            Dim Story_Max As Integer = Data_Column_List(Col_ID).C_Story_End


            ' The axis extends 100 below the first story's bottom and 100 above the last story's
            ' top.
            Dim SSYo As Decimal = Yo + SYS_Frame_Type2_DY1 + (Return_Tong_Chieu_Cao_Tang_by_ID(Story_Min) - Return_Chieu_Cao_Tang_by_ID(Story_Min)) * 25 / SYS_Ti_Le_Mat_Dung - 100
            Dim SSYo2 As Decimal = Yo + SYS_Frame_Type2_DY1 + Return_Tong_Chieu_Cao_Tang_by_ID(Story_Max) * 25 / SYS_Ti_Le_Mat_Dung + 100

            Add_Linec(SXo + SYS_Frame_Type2_DX2, SSYo, SXo + SYS_Frame_Type2_DX2, SSYo2, LA_TRUC())
            For Story_ID = Story_Min To Story_Max

                Dim SSYmin As Decimal = Yo + SYS_Frame_Type2_DY1 + (Return_Tong_Chieu_Cao_Tang_by_ID(Story_ID) - Return_Chieu_Cao_Tang_by_ID(Story_ID)) * 25 / SYS_Ti_Le_Mat_Dung
                Dim SSYmax As Decimal = Yo + SYS_Frame_Type2_DY1 + (Return_Tong_Chieu_Cao_Tang_by_ID(Story_ID) * 25) / SYS_Ti_Le_Mat_Dung

                ' The outline stops 250 below each story top, and that last 250 is shown by
                ' 100-wide stubs and break lines on both sides. The fixed ±125 offsets draw a
                ' 250-wide column in elevation whatever the section size.
                Dim SMin As Decimal = SSYmax - 250
                Dim SMin2 As Decimal = SXo + SYS_Frame_Type2_DX2 - 125
                Dim SMin3 As Decimal = SXo + SYS_Frame_Type2_DX2 + 125

                Add_Linec(SMin2, SSYmin, SMin2, SMin, LA_BT())
                Add_Linec(SMin3, SSYmin, SMin3, SMin, LA_BT())

                Add_Linec(SMin2, SMin, SMin2 - 100, SMin, LA_BT())
                Add_Linec(SMin2, SSYmax, SMin2 - 100, SSYmax, LA_BT())

                Add_Linec(SMin3, SMin, SMin3 + 100, SMin, LA_BT())
                Add_Linec(SMin3, SSYmax, SMin3 + 100, SSYmax, LA_BT())

                Add_BreakLineYc(SMin2 - 100, SMin, SSYmax)
                Add_BreakLineYc(SMin3 + 100, SMin, SSYmax)

                ' A break line closes the bottom only on the first story, and a solid line closes
                ' the top only on the last.
                If Story_ID = Story_Min Then
                    Add_BreakLineXc(SMin2, SMin3, SSYmin)
                End If

                If Story_ID = Story_Max Then
                    Add_Linec(SMin2, SSYmax, SMin3, SSYmax, LA_BT())
                End If

            Next

            For Story_ID = Story_Min To Story_Max


                Dim BSYo As Decimal = Yo + SYS_Frame_Type2_DY1 + (Return_Tong_Chieu_Cao_Tang_by_ID(Story_ID) - Return_Chieu_Cao_Tang_by_ID(Story_ID)) * 25 / SYS_Ti_Le_Mat_Dung
                Dim BSYo2 As Decimal = Yo + SYS_Frame_Type2_DY1 + (Return_Tong_Chieu_Cao_Tang_by_ID(Story_ID) * 25) / SYS_Ti_Le_Mat_Dung

                ' The two bar lines sit 600 and 450 left of the axis, 150 apart and left of the
                ' outline at axis - 125.
                Dim BSXo1 As Decimal = SXo + SYS_Frame_Type2_DX2 - 600
                Dim BSXo2 As Decimal = SXo + SYS_Frame_Type2_DX2 - 450

                ' With two bar groups, half the total is drawn in each line; N is an Integer, so
                ' the division rounds half-to-even, e.g. 9 bars give 4.5, which becomes 4.
                If CHECK_Tiet_Dien_Can_2_Nhom_Thep(Col_ID, Story_ID) Then
                    Dim N As Integer = G_Tong_So_Luong_Thep(Data_Column_Properties_List(Col_ID, Story_ID).C_Bar, Col_ID) / 2
                    Dim Fi1 As Integer = Data_Column_Properties_List(Col_ID, Story_ID).C_Bar.B_Fi_Main
                    If Story_ID < Story_Max Then
                        ' Fi2 comes from the story above, which exists only below Story_Max; the
                        ' top story uses the variant that takes no Fi2.
                        Dim Fi2 As Integer = Data_Column_Properties_List(Col_ID, Story_ID + 1).C_Bar.B_Fi_Main

                        Draw_Thep_Mat_Dung_Tang_Dien_Hinh(BSXo1, BSYo, BSYo2, N, Fi1, Fi2, 1)
                        ' The second line may use sub diameters. Fi1 and Fi2 are overwritten only
                        ' after the first line has been drawn with the main diameters, and the
                        ' dimensions below use whatever Fi1 then holds.
                        If Data_Column_Properties_List(Col_ID, Story_ID).C_Bar.D_Fi_Use_Sub = True Then Fi1 = Data_Column_Properties_List(Col_ID, Story_ID).C_Bar.C_Fi_Sub
                        If Data_Column_Properties_List(Col_ID, Story_ID + 1).C_Bar.D_Fi_Use_Sub = True Then Fi2 = Data_Column_Properties_List(Col_ID, Story_ID + 1).C_Bar.C_Fi_Sub
                        Draw_Thep_Mat_Dung_Tang_Dien_Hinh(BSXo2, BSYo, BSYo2, N, Fi1, Fi2, 2)
                    Else
                        Draw_Thep_Mat_Dung_Tang_Tren_Cung(BSXo1, BSYo, BSYo2, N, Fi1, 1)
                        If Data_Column_Properties_List(Col_ID, Story_ID).C_Bar.D_Fi_Use_Sub = True Then Fi1 = Data_Column_Properties_List(Col_ID, Story_ID).C_Bar.C_Fi_Sub
                        Draw_Thep_Mat_Dung_Tang_Tren_Cung(BSXo2, BSYo, BSYo2, N, Fi1, 2)
                    End If

                    ' Stacked dimensions mark 0–30·Fi1 and 30–60·Fi1 above the story base at
                    ' elevation scale; with Fi1 = 20 and SYS_Ti_Le_Mat_Dung = 25, each spans 600.
                    Add_DimYc_Sub(BSXo1 - 75, BSYo, BSYo + 30 * Fi1 * 25 / SYS_Ti_Le_Mat_Dung, -125)
                    Add_DimYc_Sub(BSXo1 - 75, BSYo + 30 * Fi1 * 25 / SYS_Ti_Le_Mat_Dung, BSYo + 60 * Fi1 * 25 / SYS_Ti_Le_Mat_Dung, -125)

                    ' Only on the lowest story, hidden lines run from 200 below the base to 30·Fi1
                    ' for the first line and 60·Fi1 for the second. A leader at base - 150 with a
                    ' tick on each bar line carries the label text.
                    If Story_ID = Story_Min Then
                        Add_Linec_with_LineType(BSXo1, BSYo - 200, BSXo1, BSYo + 30 * Fi1 * 25 / SYS_Ti_Le_Mat_Dung, LA_TD, "HIDDEN")
                        Add_Linec_with_LineType(BSXo2, BSYo - 200, BSXo2, BSYo + 60 * Fi1 * 25 / SYS_Ti_Le_Mat_Dung, LA_TD, "HIDDEN")
                        Add_Linec(BSXo1 - 425, BSYo - 150, BSXo2, BSYo - 150, LA_KHAC)
                        Add_Stickc(BSXo1, BSYo - 150)
                        Add_Stickc(BSXo2, BSYo - 150)

                        Add_Text_L_SMTextc(BSXo1 - 425 + 20, BSYo - 150 + 20, "THÉP CHỜ")
                    End If
                Else
                    ' With a single group, all N bars go in the 450 line, and only one 30·Fi1
                    ' dimension and one hidden line are drawn.
                    Dim N As Integer = G_Tong_So_Luong_Thep(Data_Column_Properties_List(Col_ID, Story_ID).C_Bar, Col_ID)
                    Dim Fi1 As Integer = Data_Column_Properties_List(Col_ID, Story_ID).C_Bar.B_Fi_Main
                    If Story_ID < Story_Max Then
                        Dim Fi2 As Integer = Data_Column_Properties_List(Col_ID, Story_ID + 1).C_Bar.B_Fi_Main

                        Draw_Thep_Mat_Dung_Tang_Dien_Hinh(BSXo2, BSYo, BSYo2, N, Fi1, Fi2, 1)
                    Else
                        Draw_Thep_Mat_Dung_Tang_Tren_Cung(BSXo2, BSYo, BSYo2, N, Fi1, 1)
                    End If

                    Add_DimYc_Sub(BSXo2 - 75, BSYo, BSYo + 30 * Fi1 * 25 / SYS_Ti_Le_Mat_Dung, -125)

                    If Story_ID = Story_Min Then
                        Add_Linec_with_LineType(BSXo2, BSYo - 200, BSXo2, BSYo + 30 * Fi1 * 25 / SYS_Ti_Le_Mat_Dung, LA_TD, "HIDDEN")
                        Add_Linec(BSXo2 - 425, BSYo - 150, BSXo2, BSYo - 150, LA_KHAC)
                        Add_Stickc(BSXo2, BSYo - 150)

                        Add_Text_L_SMTextc(BSXo2 - 425 + 20, BSYo - 150 + 20, "THÉP CHỜ")
                    End If
                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' Visits every story group for every column, not just the column's range, and relies on
    ''' A_Exist to skip absent pairs. The section centre is the cell left edge + SYS_Frame_Type2_DX3
    ''' + half the width, and its top sits SYS_Frame_Type2_DY2 below the group's top line.
    ''' </summary>
    Sub Draw_Column_Type2_Section(Xo As Decimal, Yo As Decimal)
        For Col_ID = 1 To Data_Column_Num
            For Story_ID = 1 To Data_Story_Group_Num
                Dim CSection As COLUMN_SECTION_INFO = Data_Column_Properties_List(Col_ID, Story_ID).B_Section
                Dim Xoo As Double = Xo + SYS_Frame_Cx * (Col_ID - 1) + SYS_Frame_Type2_DX3 + CSection.A_Cx / 2
                Dim Yoo As Double = Yo + SYS_Frame_Type2_DY1 + (Return_Tong_Chieu_Cao_Tang_by_ID(Story_ID) * 25D) / SYS_Ti_Le_Mat_Dung - SYS_Frame_Type2_DY2 - CSection.B_Cy / 2


                If Data_Column_Properties_List(Col_ID, Story_ID).A_Exist = True Then
                    Call Draw_Column_Type2_Section_Ex(Col_ID, Story_ID, Xoo, Yoo)
                End If
            Next
        Next
    End Sub

    Sub Draw_Column_Type2_Section_Ex(Col_ID As Integer, Story_ID As Integer, Xo As Double, Yo As Double)

        ' Xo and Yo are the section centre. The tie routines add node offsets from
        ' Return_SNode_Position_by_IDc to them, while the note routines receive the lower-left
        ' corner instead.
        Dim C_Data As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, Story_ID)
        Dim CSection As COLUMN_SECTION_INFO = C_Data.B_Section
        Dim CBar As COLUMN_BAR_INFO = C_Data.C_Bar

        Dim Day_BV As Double = bv_thep() 'Bề dày thép bảo vệ
        Dim DYY As Double = SYS_Bar_Ao2c 'Bán kính thép


        Add_Rectangule(Xo - CSection.A_Cx / 2, Yo - CSection.B_Cy / 2, CSection.A_Cx, CSection.B_Cy, LA_BT())

        Call Draw_Column_Type1_Section_DIM(Col_ID, Story_ID, Xo, Yo)
        Call Draw_Column_Type1_Section_SNode(Col_ID, Story_ID, Xo, Yo)

        ' The outer hoop is inset by cover plus SYS_Bar_Ao2c on each side; Cx = 400, cover 25 and
        ' SYS_Bar_Ao2c = 10 give a width of 330.
        Draw_Stirrup_Rectangule(Xo - CSection.A_Cx / 2 + Day_BV + DYY, Yo - CSection.B_Cy / 2 + Day_BV + DYY, CSection.A_Cx - 2 * Day_BV - 2 * DYY, CSection.B_Cy - 2 * Day_BV - 2 * DYY)
        Call Draw_Column_Type1_Section_Stirrup_Named(Col_ID, Story_ID)
        Call Draw_Column_Type2_Section_Stirrup_X(Col_ID, Story_ID, Xo, Yo)
        Call Draw_Column_Type2_Section_Stirrup_Y(Col_ID, Story_ID, Xo, Yo)
        Call Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai(Col_ID, Story_ID, Xo - CSection.A_Cx / 2, Yo - CSection.B_Cy / 2)
        Call Draw_Column_Type1_Section_Ghi_Chu_Thep_Chinh(Col_ID, Story_ID, Xo - CSection.A_Cx / 2, Yo - CSection.B_Cy / 2)


    End Sub

    ''' <summary>
    ''' Reads Data_Column_Stirrup_Y_List over H_Sub_Ny entries and draws ties spanning in X. It
    ''' finds paired bar nodes by arithmetic on E_nCx and F_nCy.
    ''' </summary>
    Sub Draw_Column_Type2_Section_Stirrup_X(Col_ID As Integer, GStory_ID As Integer, Xo As Double, Yo As Double)
        Dim C_Data As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim CSection As COLUMN_SECTION_INFO = C_Data.B_Section
        Dim CBar As COLUMN_BAR_INFO = C_Data.C_Bar
        Dim CStirrup As COLUMN_STIRRUP_INFO = C_Data.D_Stirrup

        For i = 1 To CStirrup.H_Sub_Ny
            Dim CS As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If CS.B_Type = 2 Then
                Dim ID3 As Integer = CS.C_Bar_ID_1
                ' For type 2, ID2 = nCx + ID3 - 1 and ID1 = 2nCx + 2nCy - 2 - ID3; with nCx = nCy
                ' = 4 and ID3 = 2 that gives nodes 5 and 12, and one tie runs from X(12) to X(5)
                ' at Y(12).
                Dim ID1 As Integer = 2 * CBar.E_nCx + 2 * CBar.F_nCy - 3 - ID3 + 1
                Dim ID2 As Integer = CBar.E_nCx + ID3 - 1

                Dim X1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID1).A_X
                Dim X2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID2).A_X
                Dim YY As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID1).B_Y
                Draw_Stirrup_CX(X1 + Xo, YY + Yo, X2 - X1)
            End If
        Next


        ' Type 1 entries draw a rectangle after all type 2 ties. With nCx = nCy = 4, ID1 = 2 and
        ' ID2 = 3, the mapping gives ID3 = 11, ID4 = 6 and ID5 = 12, so the rectangle spans
        ' X(11)..X(6) and Y(11)..Y(12).
        For i = 1 To CStirrup.H_Sub_Ny

            Dim CS As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If CS.B_Type = 1 Then
                Dim ID1 As Integer = CS.C_Bar_ID_1
                Dim ID2 As Integer = CS.D_Bar_ID_2
                Dim ID3 As Integer = 2 * CBar.E_nCx + 2 * CBar.F_nCy - 3 - ID2 + 1
                Dim ID4 As Integer = CBar.E_nCx + ID2 - 1

                Dim ID5 As Integer = 2 * CBar.E_nCx + 2 * CBar.F_nCy - 3 - ID1 + 1

                Dim X1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID3).A_X
                Dim X2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID4).A_X
                Dim YY1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID3).B_Y
                Dim YY2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID5).B_Y
                Draw_Stirrup_Rectangule(X1 + Xo, YY1 + Yo, X2 - X1, YY2 - YY1)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads Data_Column_Stirrup_X_List over G_Sub_Nx entries and draws ties spanning in Y, using
    ''' the same node arithmetic.
    ''' </summary>
    Sub Draw_Column_Type2_Section_Stirrup_Y(Col_ID As Integer, GStory_ID As Integer, Xo As Double, Yo As Double)
        Dim C_Data As DATA_COLUMN_PROPERTIES_INFO = Data_Column_Properties_List(Col_ID, GStory_ID)
        Dim CSection As COLUMN_SECTION_INFO = C_Data.B_Section
        Dim CBar As COLUMN_BAR_INFO = C_Data.C_Bar
        Dim CStirrup As COLUMN_STIRRUP_INFO = C_Data.D_Stirrup


        For i = 1 To CStirrup.G_Sub_Nx
            Dim CS As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If CS.B_Type = 2 Then
                Dim ID3 As Integer = CS.C_Bar_ID_1
                Dim ID1 As Integer = ID3
                ' Pairs node ID3 with 2nCx + nCy - 1 - ID3; with nCx = nCy = 4 and ID3 = 2 that is
                ' node 9, so the tie stands at X(2) from Y(9) to Y(2).
                Dim ID2 As Integer = 2 * CBar.E_nCx + CBar.F_nCy - 2 - ID3 + 1

                Dim X1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID1).A_X
                Dim YY1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID2).B_Y
                Dim YY2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID1).B_Y
                Draw_Stirrup_CY(X1 + Xo, YY1 + Yo, YY2 - YY1)
            End If
        Next


        For i = 1 To CStirrup.G_Sub_Nx

            Dim CS As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If CS.B_Type = 1 Then
                Dim ID1 As Integer = CS.C_Bar_ID_1
                Dim ID2 As Integer = CS.D_Bar_ID_2
                Dim ID3 As Integer = ID1

                ' The rectangle spans X(ID1)..X(ID2) horizontally and Y(ID4)..Y(ID1) vertically;
                ' ID1 = 2 and ID2 = 3 give ID4 = 9.
                Dim ID4 As Integer = 2 * CBar.E_nCx + CBar.F_nCy - 2 - ID1 + 1

                Dim ID5 As Integer = ID2


                Dim X1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID3).A_X
                Dim X2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID5).A_X
                Dim YY1 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID4).B_Y
                Dim YY2 As Double = Return_SNode_Position_by_IDc(Col_ID, GStory_ID, ID3).B_Y
                Draw_Stirrup_Rectangule(X1 + Xo, YY1 + Yo, X2 - X1, YY2 - YY1)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Places bubbles, leaders and diameter/spacing text for the outer hoop and inner ties, left of
    ''' and over the section whose lower-left corner is Xo, Yo. Tie positions are rebuilt from
    ''' evenly spaced bar rows and columns, not from node positions.
    ''' </summary>
    Sub Draw_Column_Type2_Section_Ghi_Chu_Cot_Dai(Col_ID As Integer, GStory_ID As Integer, Xo As Double, Yo As Double)

        Dim XxoO As Double = Xo + bv_thep()
        Dim Nx As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.E_nCx
        Dim Ny As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).C_Bar.F_nCy
        ' Bar spacing is the clear width between the extreme bar lines divided by Nx - 1; Cx =
        ' 400, cover 25, SYS_Bar_Ao2c = 10 and Nx = 4 give 330 / 3 = 110. Nx = 1 yields an
        ' infinite Double rather than an exception.
        Dim DCx As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.A_Cx - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (Nx - 1)
        Dim DCy As Double = (Data_Column_Properties_List(Col_ID, GStory_ID).B_Section.B_Cy - 2 * bv_thep() - 2 * SYS_Bar_Ao2c) / (Ny - 1)
        ' The gap between stacked note rows is the smallest multiple of DCy greater than 125: DCy
        ' = 110 gives N = 2 and DY = 220, while DCy = 50 gives 150.
        Dim N As Double = Int(125 / DCy) + 1
        Dim DY As Double = N * DCy
        Dim CY As Double = 0

        ' The first note row sits halfway between the bottom two bar rows.
        Dim YooO As Double = Yo + bv_thep() + SYS_Bar_Ao2c + DCy / 2

        ' Leaders start 400 left of the cover line, the bubble sits a small-text height further
        ' left, and XX3 lies 2.5 spacings right of the first bar column.
        Dim XX1 As Double = XxoO - 400
        Dim XX2 As Double = XX1 - SYS_D_TextH_SMc
        Dim XX3 As Double = Xo + bv_thep() + SYS_Bar_Ao2c + 2.5 * DCx

        ' The outer hoop is always numbered "3" and shows the stirrup's main diameter with the
        ' fixed text 200; "%%c" is AutoCAD's diameter symbol.
        Add_SoThepc(XX2, YooO, "3")
        Add_Linec(XX1, YooO, XxoO, YooO, LA_KHAC())
        Add_Stickc(XxoO, YooO)
        Dim Fi As Integer = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.A_Fi_Main
        Dim BS As String = "%%c" & Fi & SYS_Symbol_A & "200"
        Add_Text_L_SMTextc_with_Layer(XX1 + 15, YooO + 20, BS, LA_TEXT())

        Dim A1 As Integer
        ' Only the first type 2 entry is noted, one row higher. Its leader runs right to XX3 +
        ' DCx, then down to a point SYS_Bar_Ao2c below the row C_Bar_ID_1 - 1 rows under the top;
        ' Ny = 4 and ID 2 give 2·DCy above the bottom row.
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim CS As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If CS.B_Type = 2 Then
                YooO = YooO + DY
                Dim YY2 As Double = Yo + bv_thep() + SYS_Bar_Ao2c + (Ny - 1) * DCy - (CS.C_Bar_ID_1 - 1) * DCy - SYS_Bar_Ao2c
                Add_SoThepc(XX2, YooO, CS.A_Label)
                Add_Linec(XX1, YooO, XX3 + DCx, YooO, LA_KHAC())
                Add_Linec(XX3 + DCx, YooO, XX3 + DCx, YY2, LA_KHAC())
                Add_Stickc(XX3 + DCx, YY2)
                Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                BS = "%%c" & Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(XX1 + 15, YooO + 20, BS, LA_TEXT())


                Exit For
            End If
        Next

        Dim LY2 As New ArrayList
        ' Every type 1 entry gets a tick at XX3, but the single bubble shows the label of the last
        ' entry found.
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.H_Sub_Ny
            Dim CS As STIRRUP_INFO = Data_Column_Stirrup_Y_List(Col_ID, GStory_ID, i)
            If CS.B_Type = 1 Then
                Dim YY2 As Double = Yo + bv_thep() + SYS_Bar_Ao2c + (Ny - 1) * DCy - (CS.D_Bar_ID_2 - 1) * DCy - SYS_Bar_Ao2c
                LY2.Add(YY2)
                Add_Stickc(XX3, YY2)
                A1 = CS.A_Label
            End If
        Next

        If LY2.Count > 0 Then
            YooO = YooO + DY
            Add_SoThepc(XX2, YooO, A1)
            Add_Linec(XX1, YooO, XX3, YooO, LA_KHAC())

            ' The vertical leader covers the note row and the ticks. If the row is above LY2(0) it
            ' runs to the last tick, if below the last tick it runs to the first, otherwise it
            ' spans first to last; a row at 300 with ticks at 250 and 150 gives 300 to 150.
            If LY2.Count = 1 Then
                Add_Linec(XX3, YooO, XX3, LY2(0), LA_KHAC())
            Else
                If YooO > LY2(0) Then
                    Add_Linec(XX3, YooO, XX3, LY2(LY2.Count - 1), LA_KHAC())
                ElseIf YooO < LY2(LY2.Count - 1) Then
                    Add_Linec(XX3, YooO, XX3, LY2(0), LA_KHAC())
                Else
                    Add_Linec(XX3, LY2(0), XX3, LY2(LY2.Count - 1), LA_KHAC())
                End If
            End If
            Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            BS = "%%c" & Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(XX1 + 15, YooO + 20, BS, LA_TEXT())
        End If
        '==========================================================================================================
        '==========================================================================================================
        YooO = Yo + bv_thep() + SYS_Bar_Ao2c + (Ny - 1) * DCy - DCy / 2

        ' The X-list notes start halfway between the top two bar rows and step downward. Only the
        ' first type 2 entry is noted, its leader ending SYS_Bar_Ao2c right of its bar column, and
        ' the row then drops by DY.
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim CS As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If CS.B_Type = 2 Then
                Dim XX4 As Double = Xo + bv_thep() + SYS_Bar_Ao2c + (CS.C_Bar_ID_1 - 1) * DCx + SYS_Bar_Ao2c
                Add_SoThepc(XX2, YooO, CS.A_Label)
                Add_Linec(XX1, YooO, XX4, YooO, LA_KHAC())
                Add_Stickc(XX4, YooO)
                Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
                BS = "%%c" & Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
                Add_Text_L_SMTextc_with_Layer(XX1 + 15, YooO + 20, BS, LA_TEXT())

                YooO = YooO - DY
                Exit For
            End If
        Next


        Dim LX2 As New ArrayList
        ' Type 1 ticks go SYS_Bar_Ao2c left of each bar column, all on the current row, and one
        ' leader reaches the last tick. If no type 2 entry was found, they stay on the starting
        ' row.
        For i = 1 To Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.G_Sub_Nx
            Dim CS As STIRRUP_INFO = Data_Column_Stirrup_X_List(Col_ID, GStory_ID, i)
            If CS.B_Type = 1 Then
                Dim XX4 As Double = Xo + bv_thep() + SYS_Bar_Ao2c + (CS.C_Bar_ID_1 - 1) * DCx - SYS_Bar_Ao2c
                LX2.Add(XX4)
                Add_Stickc(XX4, YooO)
                A1 = CS.A_Label
            End If
        Next

        If LX2.Count > 0 Then
            Add_SoThepc(XX2, YooO, A1)
            Add_Linec(XX1, YooO, LX2(LX2.Count - 1), YooO, LA_KHAC())
            Fi = Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.E_Sub_Fi
            BS = "%%c" & Fi & SYS_Symbol_A & Data_Column_Properties_List(Col_ID, GStory_ID).D_Stirrup.F_Sub_A
            Add_Text_L_SMTextc_with_Layer(XX1 + 15, YooO + 20, BS, LA_TEXT())
        End If

    End Sub
End Module
End Namespace
