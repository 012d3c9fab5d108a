' Draws the reinforcement of a column on a pile cap in AutoCAD, in two views: a lengthwise
' elevation cut (Add_Column_Rebar) and a plan cross-section (Add_Column_Section). Both read the
' pile-cap geometry from the first row of Data_Pilecap_Table. They read the column's size, offset,
' bar counts, diameters and mark numbers from the DataRow passed in, then hand coordinates to the
' module's drawing helpers. The two views use the same lap-height formulas, so bar lengths in the
' section agree with the bar tops in the elevation. Data_Pilecap_Table, and for the elevation
' Data_Rebar_Table, must hold at least one row, and the tie spacing a3 must be positive for the
' tie counts to make sense.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors

Partial Module molDRAW_ORG2
    ''' <summary>
    ''' Draws the elevation of the column bars and ties for one cut direction, measured from Xo, Yo.
    ''' Bar feet sit below Yo at Yo - Column_Height + 100 + bv_thep(), and lap tops sit above it at
    ''' Yo + Layer_Y1 or Layer_Y2. When is_X_Section is False, the width and offset pairs pass
    ''' through Trao_Doi_Gia_Tri2 before any coordinate is derived, so those calls must stay ahead
    ''' of every calculation that uses them.
    ''' </summary>
    Public Sub Add_Column_Rebar(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tRow As DataRow, ByVal is_X_Section As Boolean)
        Dim Column_Width As Integer
        Dim Column_Lengh As Integer
        Dim Column_Height As Integer

        Dim is_Lap_At_Bottom As Boolean
        Dim Lap_Lenght As Integer
        Dim Rebar_Diameter_HT As Integer

        ' Pile-cap values always come from row 0 of the shared table, whichever column row is
        ' drawn, so every column drawn in one run shares the same cap height, lap settings and
        ' label.
        Column_Width = CInt(Data_Pilecap_Table.Rows(0)("lx"))
        Column_Lengh = CInt(Data_Pilecap_Table.Rows(0)("ly"))
        Column_Height = CInt(Data_Pilecap_Table.Rows(0)("h"))

        is_Lap_At_Bottom = CBool(Data_Pilecap_Table.Rows(0)("is_lap_at_bottom"))
        Lap_Lenght = CInt(Data_Pilecap_Table.Rows(0)("lap_lenght"))
        Rebar_Diameter_HT = CInt(Data_Pilecap_Table.Rows(0)("ht"))

        ' Only the non-X section routes this pair through Trao_Doi_Gia_Tri2; the X section uses lx
        ' and ly as read.
        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(Column_Width, Column_Lengh)
        End If

        'mat cat:
        Dim As_Height As Integer
        Dim Rebar_Layer_MC_Label As String

        As_Height = CInt(Data_Pilecap_Table.Rows(0)("slck_dai_mong"))
        Rebar_Layer_MC_Label = CStr(Data_Pilecap_Table.Rows(0)("label"))

        '--------------------------------------------------------------------------
        'Ben duoi: f1 s,a1
        '--------------------------------------------------------------------------
        Dim is_Top_Bar As Boolean

        ' The top-bar flag comes from the first row of Data_Rebar_Table and only changes the tie
        ' count further down, where 300 is subtracted instead of 200.
        is_Top_Bar = CBool(Data_Rebar_Table.Rows(0)("is_have_top_bar"))

        '--------------------------------------------------------------------------
        'Lay bien
        '--------------------------------------------------------------------------
        Dim Rebar_Width As Integer
        Dim Rebar_Hight As Integer

        Dim km_x As Integer
        Dim km_y As Integer

        Dim no_Thep_x As Integer
        Dim no_Thep_y As Integer
        Dim is_single As Integer
        Dim f_Layer_1 As Integer
        Dim as_Layer_1 As Integer
        Dim f_Layer_2 As Integer
        Dim as_Layer_2 As Integer
        Dim f_Layer_3 As Integer
        Dim f_a3_arr As Integer
        Dim as_Layer_3 As Integer
        Dim h_Cocot As Integer

        ' cx and cy give the section size and x, y its centre offset from Xo, Yo; all bar and tie
        ' positions in this view are derived from these four values.
        Rebar_Width = CInt(tRow("cx"))
        Rebar_Hight = CInt(tRow("cy"))

        km_x = CInt(tRow("x"))
        km_y = CInt(tRow("y"))

        no_Thep_x = CInt(tRow("ncx"))
        no_Thep_y = CInt(tRow("ncy"))

        ' Tested here as zero versus nonzero: nonzero draws one layer of bars on both sides, while
        ' zero draws two layers with separate diameters, marks and lap tops.
        is_single = CInt(tRow("is_single"))

        f_Layer_1 = CInt(tRow("f1"))
        as_Layer_1 = CInt(tRow("sh1"))

        f_Layer_2 = CInt(tRow("f2"))
        as_Layer_2 = CInt(tRow("sh2"))

        f_Layer_3 = CInt(tRow("f3"))
        f_a3_arr = CInt(tRow("a3"))
        as_Layer_3 = CInt(tRow("sh3"))

        h_Cocot = CInt(Data_Pilecap_Table.Rows(0)("h_cocot"))

        '------------------------------------------------
        Dim I_CanCot As Integer

        ' Treated the same way as the width pair above, so the offset and section size stay
        ' consistent with Column_Width in the face tests below.
        If (is_X_Section = False) Then
            Trao_Doi_Gia_Tri2(Rebar_Width, Rebar_Hight)
            Trao_Doi_Gia_Tri2(km_x, km_y)
        End If

        '------------------------------------------------

        I_CanCot = 2

        ' I_CanCot picks the variant flag passed to Add_L_Bar_Y: 1 when the left face (km_x -
        ' Rebar_Width/2) is exactly half of Column_Width from the reference, 3 when the right face
        ' is at +Column_Width/2, otherwise 2. The tests are exact equalities. Example:
        ' Column_Width 1000, Rebar_Width 400, km_x -300 gives |-500| = 500, so 1; km_x 300 gives
        ' 300 + 200 = 500, so 3.
        If Column_Width / 2 = Math.Abs(km_x - Rebar_Width / 2) Then
            I_CanCot = 1
        End If

        ' Runs after the left test, so when both faces match (section as wide as the cap and
        ' centred), 3 wins.
        If Column_Width / 2 = (km_x + Rebar_Width / 2) Then
            I_CanCot = 3
        End If

        '------------------------------------------------
        Dim Layer_Y1 As Integer
        Dim Layer_Y2 As Integer

        ' Heights above Yo of the lap tops for the first and second bar layers. Lap at bottom with
        ' Lap 40, f1 20 and h_Cocot 500 gives 1300 and 2100. Otherwise they sit around half of ht:
        ' with ht 3000, 1500 - 100 + 500 = 1900 and 1500 + 900 + 500 = 2900. Assigning the Double
        ' results to Integer rounds them.
        Layer_Y1 = Lap_Lenght * f_Layer_1 + h_Cocot
        Layer_Y2 = 2 * Lap_Lenght * f_Layer_1 + h_Cocot
        If is_Lap_At_Bottom = False Then
            Layer_Y1 = Rebar_Diameter_HT / 2 - 5 * f_Layer_1 + h_Cocot
            Layer_Y2 = Rebar_Diameter_HT / 2 + (Lap_Lenght + 5) * f_Layer_1 + h_Cocot
        End If

        '-----------------------------------------------
        Dim toa_do_tmp As Decimal

        Dim x0 As Decimal
        Dim x_Layer_1 As Decimal

        Dim Y_Layer_1 As Decimal
        Dim Y_Layer2 As Decimal
        Dim Y_Layer_thep_mong As Decimal

        ' Left and right bar lines, each moved inward from the section faces by bv_thep().
        x0 = Xo + km_x - Rebar_Width / 2 + bv_thep()
        x_Layer_1 = Xo + km_x + Rebar_Width / 2 - bv_thep()

        Y_Layer_1 = Yo + Layer_Y1
        Y_Layer2 = Yo + Layer_Y2
        ' Lower end of the vertical bars, 100 plus bv_thep() above the level Column_Height below
        ' Yo.
        Y_Layer_thep_mong = Yo - Column_Height + 100 + bv_thep()

        '------------------------------------------------
        Dim Layer2_pen_line As Integer = 100

        '------------------------------------------------
        Dim so_thanh_thep_ben_duoi As Integer
        ' Perimeter bar count with each corner counted once: ncx 4 and ncy 3 give 8 + 6 - 4 = 10.
        ' With two layers (is_single 0) each layer gets half, 5. An odd total such as 9 gives 4.5,
        ' which the Integer assignment rounds to the even value 4.
        so_thanh_thep_ben_duoi = 2 * no_Thep_x + 2 * no_Thep_y - 4
        If is_single = 0 Then
            so_thanh_thep_ben_duoi = so_thanh_thep_ben_duoi / 2
        End If
        '------------------------------------------------
        Dim text_ben_duoi As String
        Dim x_so_tha_thep_ben_duoi As Decimal
        text_ben_duoi = ""
        ' Labels start 250 left of the section's left face, and every mark and leader in this view
        ' is drawn from this x.
        x_so_tha_thep_ben_duoi = Xo + km_x - Rebar_Width / 2 - 250

        '------------------------------------------------
        If is_single <> 0 Then
            ' One layer: both sides take layer-1 bars up to Y_Layer_1, and each side's call gets
            ' half the total count, passed as a Double.
            Select Case I_CanCot
                Case 1
                    Add_L_Bar_Y(x0, Y_Layer_1, Y_Layer_thep_mong, False, Rebar_Layer_MC_Label,
                    As_Height, as_Layer_1, f_Layer_1, so_thanh_thep_ben_duoi / 2, "MIVELIA.MBD.TCT.MB")
                    Add_L_Bar_Y(x_Layer_1, Y_Layer_1, Y_Layer_thep_mong, False, Rebar_Layer_MC_Label,
                                As_Height, as_Layer_1, f_Layer_1, so_thanh_thep_ben_duoi / 2, "MIVELIA.MBD.TCT.MB")
                Case 2
                    Add_L_Bar_Y(x0, Y_Layer_1, Y_Layer_thep_mong, True, Rebar_Layer_MC_Label,
                        As_Height, as_Layer_1, f_Layer_1, so_thanh_thep_ben_duoi / 2, "MIVELIA.MBD.TCT.MB")
                    Add_L_Bar_Y(x_Layer_1, Y_Layer_1, Y_Layer_thep_mong, False, Rebar_Layer_MC_Label,
                                As_Height, as_Layer_1, f_Layer_1, so_thanh_thep_ben_duoi / 2, "MIVELIA.MBD.TCT.MB")
                Case 3
                    Add_L_Bar_Y(x0, Y_Layer_1, Y_Layer_thep_mong, True, Rebar_Layer_MC_Label,
                    As_Height, as_Layer_1, f_Layer_1, so_thanh_thep_ben_duoi / 2, "MIVELIA.MBD.TCT.MB")
                    Add_L_Bar_Y(x_Layer_1, Y_Layer_1, Y_Layer_thep_mong, True, Rebar_Layer_MC_Label,
                    As_Height, as_Layer_1, f_Layer_1, so_thanh_thep_ben_duoi / 2, "MIVELIA.MBD.TCT.MB")
            End Select
            ' A single leader 100 below the lap top spans from the label across to the right bar
            ' line, with ticks at both bar lines. In the text, %%c is the AutoCAD control code for
            ' the diameter sign, giving for example 10%%c20.
            Add_SoThep2(x_so_tha_thep_ben_duoi - caochu_MD(), Y_Layer_1 - Layer2_pen_line, as_Layer_1)
            text_ben_duoi = CStr(so_thanh_thep_ben_duoi) & "%%c" & CStr(f_Layer_1)
            Add_Text_L_SMText2(x_so_tha_thep_ben_duoi + 25, Y_Layer_1 - Layer2_pen_line + 10, text_ben_duoi)
            Add_Line2(x_so_tha_thep_ben_duoi, Y_Layer_1 - Layer2_pen_line, x_Layer_1, Y_Layer_1 - Layer2_pen_line, LA_KHAC)
            Add_Stick2(x0, Y_Layer_1 - Layer2_pen_line)
            Add_Stick2(x_Layer_1, Y_Layer_1 - Layer2_pen_line)
        Else
            ' Two layers: the left bars are layer 1 ending at Y_Layer_1 and the right bars are
            ' layer 2 ending at Y_Layer2, with each call given the full per-layer count.
            Select Case I_CanCot
                Case 1
                    Add_L_Bar_Y(x0, Y_Layer_1, Y_Layer_thep_mong, False, Rebar_Layer_MC_Label,
                             As_Height, as_Layer_1, f_Layer_1, so_thanh_thep_ben_duoi, "MIVELIA.MBD.TCT.MB")
                    Add_L_Bar_Y(x_Layer_1, Y_Layer2, Y_Layer_thep_mong, False, Rebar_Layer_MC_Label,
                    As_Height, as_Layer_2, f_Layer_2, so_thanh_thep_ben_duoi, "MIVELIA.MBD.TCT.MB")
                Case 2
                    Add_L_Bar_Y(x0, Y_Layer_1, Y_Layer_thep_mong, True, Rebar_Layer_MC_Label,
                        As_Height, as_Layer_1, f_Layer_1, so_thanh_thep_ben_duoi, "MIVELIA.MBD.TCT.MB")
                    Add_L_Bar_Y(x_Layer_1, Y_Layer2, Y_Layer_thep_mong, False, Rebar_Layer_MC_Label,
                    As_Height, as_Layer_2, f_Layer_2, so_thanh_thep_ben_duoi, "MIVELIA.MBD.TCT.MB")
                Case 3
                    Add_L_Bar_Y(x0, Y_Layer_1, Y_Layer_thep_mong, True, Rebar_Layer_MC_Label,
                        As_Height, as_Layer_1, f_Layer_1, so_thanh_thep_ben_duoi, "MIVELIA.MBD.TCT.MB")
                    Add_L_Bar_Y(x_Layer_1, Y_Layer2, Y_Layer_thep_mong, True, Rebar_Layer_MC_Label,
                        As_Height, as_Layer_2, f_Layer_2, so_thanh_thep_ben_duoi, "MIVELIA.MBD.TCT.MB")
            End Select
            Add_SoThep2(x_so_tha_thep_ben_duoi - caochu_MD(), Y_Layer_1 - Layer2_pen_line, as_Layer_1)
            text_ben_duoi = CStr(so_thanh_thep_ben_duoi) & "%%c" & CStr(f_Layer_1)
            Add_Text_L_SMText2(x_so_tha_thep_ben_duoi + 25, Y_Layer_1 - Layer2_pen_line + 10, text_ben_duoi)
            ' Each layer gets its own label and leader: layer 1's reaches only the left bar line,
            ' and layer 2's, placed 100 below Y_Layer2, reaches only the right one.
            Add_Line2(x_so_tha_thep_ben_duoi, Y_Layer_1 - Layer2_pen_line, x0, Y_Layer_1 - Layer2_pen_line, LA_KHAC)
            Add_Stick2(x0, Y_Layer_1 - Layer2_pen_line)
            Add_SoThep2(x_so_tha_thep_ben_duoi - caochu_MD(), Y_Layer2 - Layer2_pen_line, as_Layer_2)
            text_ben_duoi = CStr(so_thanh_thep_ben_duoi) & "%%c" & CStr(f_Layer_2)
            Add_Text_L_SMText2(x_so_tha_thep_ben_duoi + 25, Y_Layer2 - Layer2_pen_line + 10, text_ben_duoi)
            Add_Line2(x_so_tha_thep_ben_duoi, Y_Layer2 - Layer2_pen_line, x_Layer_1, Y_Layer2 - Layer2_pen_line, LA_KHAC)
            Add_Stick2(x_Layer_1, Y_Layer2 - Layer2_pen_line)
        End If

        '------------------------------------------------
        'f3,a3,s3,
        '------------------------------------------------
        Dim So_Thanh_thep_thay_doi As Integer
        Dim x0smtext_layer3 As Decimal
        Dim f3_rai_Y As Decimal
        Dim y0smtext_layer3 As Decimal

        ' Tie count over Column_Height + h_Cocot: with 1500, 500 and a3 200, Int(1800 / 200) + 1 =
        ' 10. With a top bar, 300 is subtracted instead, so Int(8.5) + 1 = 9. Int drops partial
        ' spacings.
        So_Thanh_thep_thay_doi = Int((Column_Height + h_Cocot - 200) / f_a3_arr) + 1
        If is_Top_Bar = True Then
            So_Thanh_thep_thay_doi = Int((Column_Height + h_Cocot - 300) / f_a3_arr) + 1
        End If

        ' The vertical tie leader sits one third of the way from x0 to x_Layer_1: x0 100 and
        ' x_Layer_1 400 give 200.
        x0smtext_layer3 = x0 * 2 / 3 + x_Layer_1 / 3
        ' The tie label line lies 175 above the first tie, which is at Yo + h_Cocot - 50.
        f3_rai_Y = Yo + h_Cocot + 125
        y0smtext_layer3 = Yo + h_Cocot - 50
        If is_Top_Bar = True Then
            y0smtext_layer3 = Yo + h_Cocot - 50
        End If

        Dim m As Integer
        ' Ties step downward from the first one at spacing a3; the last lies (count - 1) * a3
        ' below it, the same value the leader uses for its end.
        For m = 1 To So_Thanh_thep_thay_doi
            toa_do_tmp = y0smtext_layer3 - (m - 1) * f_a3_arr

            ' Each call places one tie at x0, its size reduced by twice bv_thep() in each
            ' direction.
            AddTH14Dai(x0, toa_do_tmp, 0, 0, (Rebar_Width - 2 * bv_thep()), (Rebar_Hight - 2 * bv_thep()), Rebar_Layer_MC_Label, As_Height, as_Layer_3, f_Layer_3, 1, "MIVELIA.MBD.TCT.MC")
        Next

        ' The tie label reads diameter, the symbol from Ky_Hieu_Rai_Thep_MD() and the spacing, for
        ' example %%c8, that symbol, then 200.
        Add_SoThep2(x_so_tha_thep_ben_duoi - caochu_MD(), f3_rai_Y, as_Layer_3)
        text_ben_duoi = ("%%c" & f_Layer_3 & Ky_Hieu_Rai_Thep_MD() & f_a3_arr)
        Add_Text_L_SMText2(x_so_tha_thep_ben_duoi + 25, f3_rai_Y + 10, text_ben_duoi)
        Add_Line2(x_so_tha_thep_ben_duoi, f3_rai_Y, x0smtext_layer3, f3_rai_Y, LA_KHAC)
        ' The vertical leader runs from the label line down to the last tie, with ticks at the
        ' first and last tie marking the spaced range.
        Add_Line2(x0smtext_layer3, f3_rai_Y, x0smtext_layer3, y0smtext_layer3 - (So_Thanh_thep_thay_doi - 1) * f_a3_arr, LA_KHAC)
        Add_Stick2(x0smtext_layer3, y0smtext_layer3)
        Add_Stick2(x0smtext_layer3, y0smtext_layer3 - (So_Thanh_thep_thay_doi - 1) * f_a3_arr)
    End Sub

    ''' <summary>
    ''' Draws the plan cross-section of one column, centred horizontally on Xo with its top edge at
    ''' Yo. It adds the outline and dimensions, ties, perimeter bars with their marks, callouts, and
    ''' an underlined title 600 below the section (%%u is the AutoCAD underline code). The title
    ''' reads MẶT CẮT n-n with n from Ten_MC, for example 2-2. Unlike the elevation, no values pass
    ''' through Trao_Doi_Gia_Tri2, so cx is always drawn horizontally.
    ''' </summary>
    Public Sub Add_Column_Section(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal tRow As DataRow, ByVal Ten_MC As Integer)
        Dim Rebar_Width As Integer
        Dim Rebar_Hight As Integer

        Dim km_x As Integer
        Dim km_y As Integer
        Dim no_Thep_x As Integer
        Dim no_Thep_y As Integer
        Dim is_single As Integer
        Dim f_Layer_1 As Integer
        Dim as_Layer_1 As Integer
        Dim f_Layer_2 As Integer
        Dim as_Layer_2 As Integer
        Dim f_Layer_3 As Integer
        Dim f_a3_arr As Integer
        Dim as_Layer_3 As Integer

        Rebar_Width = CInt(tRow("cx"))
        Rebar_Hight = CInt(tRow("cy"))

        km_x = CInt(tRow("x"))
        km_y = CInt(tRow("y"))

        no_Thep_x = CInt(tRow("ncx"))
        no_Thep_y = CInt(tRow("ncy"))

        is_single = CInt(tRow("is_single"))

        f_Layer_1 = CInt(tRow("f1"))
        as_Layer_1 = CInt(tRow("sh1"))

        f_Layer_2 = CInt(tRow("f2"))
        as_Layer_2 = CInt(tRow("sh2"))

        f_Layer_3 = CInt(tRow("f3"))
        f_a3_arr = CInt(tRow("a3"))
        as_Layer_3 = CInt(tRow("sh3"))

        Dim Column_Height As Integer
        Dim h_Cocot As Integer
        Dim Rebar_Length_HT As Integer
        Column_Height = CInt(Data_Pilecap_Table.Rows(0)("h"))
        h_Cocot = CInt(Data_Pilecap_Table.Rows(0)("h_cocot"))
        Rebar_Length_HT = CInt(Data_Pilecap_Table.Rows(0)("slck_dai_mong"))

        '------------------------------------------------ 
        Dim arrMc As New ArrayList
        ' Five points, the last repeating the first, trace a closed rectangle clockwise from the
        ' top-left corner.
        arrMc.Add(New Point2d(Xo - Rebar_Width / 2, Yo))
        arrMc.Add(New Point2d(Xo + Rebar_Width / 2, Yo))
        arrMc.Add(New Point2d(Xo + Rebar_Width / 2, Yo - Rebar_Hight))
        arrMc.Add(New Point2d(Xo - Rebar_Width / 2, Yo - Rebar_Hight))
        arrMc.Add(New Point2d(Xo - Rebar_Width / 2, Yo))
        Add_PLine2c(arrMc, LA_BT, -1)

        ' The width dimension sits 100 below the outline and the height dimension 100 to its
        ' right.
        Add_DimX2(Xo - Rebar_Width / 2, Xo + Rebar_Width / 2, Yo - Rebar_Hight - 100, -kc2dim)
        Add_DimY2(Xo + Rebar_Width / 2 + 100, Yo, Yo - Rebar_Hight, kc2dim)

        Dim Rebar_Layer_MC_Label As String

        Rebar_Layer_MC_Label = CStr(Data_Pilecap_Table.Rows(0)("label"))

        '------------------------------------------------
        Dim num_of_layer_3_rebar As Double
        ' Same tie count as the elevation without the top-bar reduction. It is kept as a Double
        ' and passed to AddTH14 as the quantity, along with the full section size and bv_thep.
        num_of_layer_3_rebar = Int((h_Cocot + Column_Height - 200) / f_a3_arr) + 1

        AddTH14(Xo - Rebar_Width / 2, Yo - Rebar_Hight, 0, 0, Rebar_Width, Rebar_Hight, bv_thep, Rebar_Layer_MC_Label, Rebar_Length_HT, as_Layer_3, f_Layer_3, num_of_layer_3_rebar, "MIVELIA.MBD.TCT.MB")

        Dim so_thanh_thep_ben_duoi As Integer
        ' Same per-layer count as the elevation; here it feeds only the label text, while the loop
        ' below draws every perimeter bar.
        so_thanh_thep_ben_duoi = 2 * no_Thep_x + 2 * no_Thep_y - 4
        If is_single = 0 Then
            so_thanh_thep_ben_duoi = so_thanh_thep_ben_duoi / 2
        End If
        Dim Lap_Lenght As Integer
        Dim Column_Lap_Length As Integer
        Dim is_Lap_At_Bottom As Boolean
        Dim Column_RC_Height As Integer

        is_Lap_At_Bottom = CBool(Data_Pilecap_Table.Rows(0)("is_lap_at_bottom"))
        Lap_Lenght = CInt(Data_Pilecap_Table.Rows(0)("lap_lenght"))
        Column_RC_Height = CInt(Data_Pilecap_Table.Rows(0)("ht"))

        ' Matches the elevation lap heights.
        Column_Lap_Length = Lap_Lenght * f_Layer_1 + h_Cocot
        ' These heights enter the bar lengths below as Column_Height - 150 plus the lap height:
        ' Column_Height 1500 with a lap height of 1300 gives 2650.
        Dim Column_Lap_Length_Layer_2 As Integer = 2 * Lap_Lenght * f_Layer_1 + h_Cocot
        If is_Lap_At_Bottom = False Then
            Column_Lap_Length = Column_RC_Height / 2 - 5 * f_Layer_1 + h_Cocot
            Column_Lap_Length_Layer_2 = Column_RC_Height / 2 + (Lap_Lenght + 5) * f_Layer_1 + h_Cocot
        End If
        '------------------------------------------------
        Dim Rebar_Count As Integer = 2 * no_Thep_x + 2 * no_Thep_y - 4
        Dim i_Rebar As Integer
        For i_Rebar = 1 To Rebar_Count
            ' -1 is the Integer value of VB True, and only that value draws every bar as layer 1.
            ' Any other value lets Check_So_Chan2 on the bar number choose layer 2 for some bars,
            ' which get the layer-2 length, diameter and mark and a final argument of 1.
            If is_single = -1 Then
                Dim Rebar_Point As Point2d
                Rebar_Point = Return_Rebar_Coord(Xo - Rebar_Width / 2, Yo, Rebar_Width, Rebar_Hight, no_Thep_x, no_Thep_y, i_Rebar)
                AddTH6MC(Rebar_Point.X, Rebar_Point.Y, thep_chan_Cot_MD(), Column_Height - 150 + Column_Lap_Length, Rebar_Layer_MC_Label, Rebar_Length_HT, as_Layer_1, f_Layer_1, 1, 0, "MIVELIA.MBD.TCT.MC")
            Else
                Dim Rebar_Point As Point2d
                Rebar_Point = Return_Rebar_Coord(Xo - Rebar_Width / 2, Yo, Rebar_Width, Rebar_Hight, no_Thep_x, no_Thep_y, i_Rebar)
                If Not Check_So_Chan2(i_Rebar) Then
                    AddTH6MC(Rebar_Point.X, Rebar_Point.Y, thep_chan_Cot_MD(), Column_Height - 150 + Column_Lap_Length, Rebar_Layer_MC_Label, Rebar_Length_HT, as_Layer_1, f_Layer_1, 1, 0, "MIVELIA.MBD.TCT.MC")
                Else
                    AddTH6MC(Rebar_Point.X, Rebar_Point.Y, thep_chan_Cot_MD(), Column_Height - 150 + Column_Lap_Length_Layer_2, Rebar_Layer_MC_Label, Rebar_Length_HT, as_Layer_2, f_Layer_2, 1, 1, "MIVELIA.MBD.TCT.MC")
                End If
            End If
        Next
        '------------------------------------------------
        Dim Cordinate_Ext_Point_Rebar_Column_Cross_Section As Double
        Dim As_Rebar_Column_Cross_Section As Decimal
        Dim Ay_Rebar_Column_Cross_Section As Decimal
        Dim Toa_Do_Y_Text_MC As Decimal
        '------------------------------------------------
        Cordinate_Ext_Point_Rebar_Column_Cross_Section = bv_thep() + 15
        As_Rebar_Column_Cross_Section = Xo - Rebar_Width / 2 - 250
        Ay_Rebar_Column_Cross_Section = Xo - Rebar_Width / 2 + Cordinate_Ext_Point_Rebar_Column_Cross_Section
        Toa_Do_Y_Text_MC = Yo - Cordinate_Ext_Point_Rebar_Column_Cross_Section
        '------------------------------------------------
        Dim Layer_Xco As Decimal = 100
        Dim Layer_Xdo As Decimal = Layer_Xco + 125
        Dim Layer_Text As String = ""
        '------------------------------------------------
        Add_SoThep2(As_Rebar_Column_Cross_Section - caochu_MD, Yo + Layer_Xco, as_Layer_1)
        Layer_Text = CStr(so_thanh_thep_ben_duoi) & "%%c" & CStr(f_Layer_1)
        Add_Text_L_SMText2(As_Rebar_Column_Cross_Section + 25, Yo + Layer_Xco + 20, Layer_Text)
        ' The horizontal line stops 50 short of the bar in x, and a slanted line drops from there
        ' to the bar, which is circled with radius 30.
        Add_Line2(As_Rebar_Column_Cross_Section, Yo + Layer_Xco, Ay_Rebar_Column_Cross_Section - Layer_Xco * 0.5, Yo + Layer_Xco, LA_KHAC)
        Add_Line2(Ay_Rebar_Column_Cross_Section, Toa_Do_Y_Text_MC, Ay_Rebar_Column_Cross_Section - Layer_Xco * 0.5, Yo + Layer_Xco, LA_KHAC)
        Add_Circle2c(Ay_Rebar_Column_Cross_Section, Toa_Do_Y_Text_MC, 30, LA_KHAC)
        '------------------------------------------------ 
        If is_single = 0 Then
            Dim Rebar_Ay_Column_Cross_Section_Layer_2 As Point2d
            Rebar_Ay_Column_Cross_Section_Layer_2 = Return_Rebar_Coord(Xo - Rebar_Width / 2, Yo, Rebar_Width, Rebar_Hight, no_Thep_x, no_Thep_y, 2)
            Dim Layer_Cs_MC As Decimal
            Layer_Cs_MC = Rebar_Ay_Column_Cross_Section_Layer_2.X

            Add_SoThep2(As_Rebar_Column_Cross_Section - caochu_MD, Yo + Layer_Xdo, as_Layer_2)
            Layer_Text = CStr(so_thanh_thep_ben_duoi) & "%%c" & CStr(f_Layer_2)
            Add_Text_L_SMText2(As_Rebar_Column_Cross_Section + 25, Yo + Layer_Xdo + 20, Layer_Text)
            Add_Line2(As_Rebar_Column_Cross_Section, Yo + Layer_Xdo, Layer_Cs_MC - Layer_Xdo * 0.5, Yo + Layer_Xdo, LA_KHAC)
            Add_Line2(Layer_Cs_MC, Toa_Do_Y_Text_MC, Layer_Cs_MC - Layer_Xdo * 0.5, Yo + Layer_Xdo, LA_KHAC)
            Add_Circle2c(Layer_Cs_MC, Toa_Do_Y_Text_MC, 30, LA_KHAC)
        End If
        '------------------------------------------------ 
        Add_SoThep2(As_Rebar_Column_Cross_Section - caochu_MD, Yo - Rebar_Hight / 2, as_Layer_3)
        Layer_Text = ("%%c" & CStr(f_Layer_3) & Ky_Hieu_Rai_Thep_MD & f_a3_arr)
        Add_Text_L_SMText2(As_Rebar_Column_Cross_Section + 25, Yo - Rebar_Hight / 2 + 20, Layer_Text)
        Add_Line2(As_Rebar_Column_Cross_Section, Yo - Rebar_Hight / 2, Xo - Rebar_Width / 2 + bv_thep(), Yo - Rebar_Hight / 2, LA_KHAC)
        Add_Stick2(Xo - Rebar_Width / 2 + bv_thep(), Yo - Rebar_Hight / 2)
        '------------------------------------------------
        Add_Text_M_BIGText_with_Layer_WFactor2(Xo, Yo - Rebar_Hight - 600, "%%uMẶT CẮT " & CStr(Ten_MC) & "-" & CStr(Ten_MC), LA_TEXT, caochu_MD + 30)
    End Sub
End Module
