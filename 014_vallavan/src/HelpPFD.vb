' Builds an AutoCAD drawing of one pile cap from shared in-memory tables. It produces a bar
' schedule; a plan with the outline, piles, bar lines, columns and dimensions; a cross-section
' below the plan with piles, bars, column bars and dimensions; and a stack of column sections to
' the right. Draw_Main is the entry point and sets the order. The schedule routine runs first
' because it writes bar mark numbers (shxb, shyb, shxt, shyt, shm, sht to sht4, sh1 to sh3) back
' into the rebar and column rows, and the plan and section routines read those marks to label
' their bars. Sizes come from row 0 of Data_Pilecap_Table and Data_Rebar_Table and from each row
' of Data_Column_Table and Data_Pile_Table, all offset from the insertion point Xo, Yo, which plan
' and section share.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports sxcad.molFunc2

Module HelpPFD

    ''' <summary>
    ''' Lays out the whole sheet around (Xo, Yo). The schedule goes to the left, the plan is centred
    ''' on (Xo, Yo), the section goes below the plan at the same Xo, and the column sections go to
    ''' the right of the section.
    ''' </summary>
    Sub Draw_Main(ByVal Xo As Decimal, ByVal Yo As Decimal)
        ' A called routine that raises an error has no handler of its own. The error returns here
        ' and execution resumes at the next statement of this routine, so a bad table value leaves
        ' a partly drawn sheet instead of stopping the command.
        On Error Resume Next
        Dim LX As Integer, LY As Integer, H As Integer
        ' LX is needed before anything is drawn because the schedule anchor is LX/2 + 3000 left of
        ' the cap's left edge. For example, Xo 0 and LX 2000 put it at x = -5000.
        LX = Data_Pilecap_Table.Rows(0).Item("lx")
        'Ve bang thong ke cot thep
        Draw_Tap_Hop_Thong_Ke_Cot_Thep()

        ' Runs after the schedule routine, which has just refilled TK_List2, set TK_Num2 and
        ' stored the bar marks that the plan and section routines below read back from the tables.
        Draw_Thong_Ke2(New Point3d(Xo - LX - 3000, Yo, 0))

        Dim Is_X_Section As Boolean
        ' The same flag goes to every section routine. True cuts along X, with the plan markers
        ' placed left and right of the cap. False cuts along Y, with the markers placed below and
        ' above.
        Is_X_Section = Data_Pilecap_Table.Rows(0).Item("is_x_section")
        'Ve mat bang
        Draw_Plan_Border(Xo, Yo, Is_X_Section)
        ' The plan routines all centre on the same (Xo, Yo), so piles, bars and columns land
        ' inside the outline drawn just before.
        Draw_Plan_Pile(Xo, Yo)
        ' Labels its bars with the shxb, shyb, shxt and shyt marks, so it depends on the schedule
        ' routine having run in this call.
        Draw_Plan_Rebar(Xo, Yo)
        Draw_Plan_Column(Xo, Yo)
        Draw_Plan_DIM(Xo, Yo)

        ' LY and H are read here only for placing the section. H is not used further in this
        ' routine.
        LY = Data_Pilecap_Table.Rows(0).Item("ly")
        H = Data_Pilecap_Table.Rows(0).Item("h")

        Dim Is_Lap_At_Bottom As Boolean
        Dim Lap_Lenght As Integer
        Dim Ht As Integer

        ' Lap settings feed the same projection formula used by the schedule and section-dimension
        ' routines. A change here must be repeated there.
        Is_Lap_At_Bottom = Data_Pilecap_Table.Rows(0).Item("is_lap_at_bottom")
        Lap_Lenght = Data_Pilecap_Table.Rows(0).Item("lap_lenght")
        Ht = Data_Pilecap_Table.Rows(0).Item("ht")

        ' Tracks how far the tallest column bars rise above the cap top. Single-group columns
        ' contribute c_sh1_B_down and two-group columns contribute the longer c_sh2_B_Up. It
        ' starts at 0, so with no column rows only LY and the 1500 gap set the offset.
        Dim c_Mid_Beam_Down_Lenght = 0
        For Each r As Data.DataRow In Data_Column_Table.Rows
            Dim c_Is_Single As Integer
            Dim c_F1 As Integer
            Dim c_F2 As Integer

            Dim c_sh1_B_down As Integer
            Dim c_sh2_B_Up As Integer

            c_Is_Single = r.Item("is_single")
            c_F1 = r.Item("f1")
            c_F2 = r.Item("f2")

            ' With laps at the bottom, both lengths are multiples of the bar diameter: Lap_Lenght
            ' 40 and F1 20 give 800 and 1600. Otherwise they are taken from half of Ht: Ht 3600
            ' gives 1800 - 100 = 1700 and 1800 + 45 * 20 = 2700.
            c_sh1_B_down = Lap_Lenght * c_F1
            c_sh2_B_Up = 2 * Lap_Lenght * c_F1

            If Is_Lap_At_Bottom = False Then
                ' Ht / 2 is a Double assigned to an Integer, so a half value is rounded to the
                ' even whole number.
                c_sh1_B_down = Ht / 2 - 5 * c_F1
                c_sh2_B_Up = Ht / 2 + (Lap_Lenght + 5) * c_F1
            End If

            ' is_single is compared with -1 because a VB Boolean True converts to the Integer -1,
            ' and False to 0.
            If c_Is_Single = -1 Then
                c_Mid_Beam_Down_Lenght = Math.Max(c_Mid_Beam_Down_Lenght, c_sh1_B_down)
            Else
                c_Mid_Beam_Down_Lenght = Math.Max(c_Mid_Beam_Down_Lenght, c_sh2_B_Up)
            End If
        Next

        Dim Yo_New As Decimal
        ' Puts the section's top face below the plan's bottom edge by the tallest bar projection
        ' plus 1500, so the column bars in the section stay clear of the plan. Yo 0, LY 2000 and a
        ' projection of 1700 give Yo_New = -3700.
        Yo_New = Yo - LY / 2 - c_Mid_Beam_Down_Lenght - 1500

        'Ve mat cat
        Draw_Section_Border(Xo, Yo_New, Is_X_Section)
        ' Yo_New is the top face of the cap in every section call. The cap body runs down to
        ' Yo_New - H.
        Draw_Section_Pile(Xo, Yo_New, Is_X_Section)
        Draw_Section_Rebar(Xo, Yo_New, Is_X_Section)

        ' Column bars are drawn after the section outline and cap bars, on top of them in draw
        ' order.
        Draw_Section_Column_Rebar_Ex(Xo, Yo_New, Is_X_Section)

        Draw_Section_DIM(Xo, Yo_New, Is_X_Section)

        Dim Column_r As Data.DataRow
        ' Picks the column with the largest cx by sorting descending and taking the first row.
        ' Half its width is added to the offset below so the widest column section clears the
        ' cross-section.
        Column_r = Data_Column_Table.Select("", "cx DESC")(0)
        If Is_X_Section = False Then
            ' For a Y cut, LX and LY go through Trao_Doi_Gia_Tri2, the same treatment the section
            ' routines give them before using LX as the section's width.
            Trao_Doi_Gia_Tri2(LX, LY)
        End If
        ' The column sections start 1750 beyond the section's right edge plus half the widest
        ' column. Xo 0, LX 2000 and cx 400 give x = 2950.
        Draw_Column_Section(Xo + LX / 2 + 1750 + Column_r.Item("cx") / 2, Yo_New, Is_X_Section)
    End Sub

    ''' <summary>
    ''' Rebuilds the schedule array TK_List2 from index 1, with TK_Num2 always holding the last
    ''' index used. Each bar entry gets B_Name = index - 1, so entry 1 (A_Symbol 1) is a header
    ''' carrying the cap label and count, and bar marks run 1, 2, 3. Right after adding an entry,
    ''' the routine stores its mark in the rebar row or column row, which is how the drawing
    ''' routines find the mark to print.
    ''' </summary>
    Sub Draw_Tap_Hop_Thong_Ke_Cot_Thep()
        Dim r As Data.DataRow
        r = Data_Rebar_Table.Rows(0)

        Dim Is_Have_Top_Bar As Boolean
        Dim Is_Have_Mid_Bar As Boolean
        Dim Is_Have_Typical_Bar As Boolean
        Dim Is_Have_Basement_Floor As Boolean

        ' These four flags decide which entries exist and therefore how the marks are numbered.
        ' Adding or removing a layer shifts the marks of every later entry.
        Is_Have_Top_Bar = r.Item("is_have_top_bar")
        Is_Have_Mid_Bar = r.Item("is_have_mid_bar")
        Is_Have_Typical_Bar = r.Item("is_have_typical_bar")
        Is_Have_Basement_Floor = r.Item("is_have_basement_floor")

        Dim LX As Integer, LY As Integer, H As Integer
        LX = Data_Pilecap_Table.Rows(0).Item("lx")
        LY = Data_Pilecap_Table.Rows(0).Item("ly")
        H = Data_Pilecap_Table.Rows(0).Item("h")
        ' Stays 0 when there is no basement floor, so the mid-bar and typical-bar depth formulas
        ' below use the full H - 100 or H - 200.
        Dim basement_floor_thick As Integer = 0
        If Is_Have_Basement_Floor = True Then
            basement_floor_thick = Data_Rebar_Table.Rows(0).Item("basement_floor_thick")
        End If


        Dim FXB As Integer, AXB As Integer, SHXB As Integer
        Dim FYB As Integer, AYB As Integer, SHYB As Integer
        Dim FXT As Integer, AXT As Integer, SHXT As Integer
        Dim FYT As Integer, AYT As Integer, SHYT As Integer

        Dim SHFM As Integer, AM As Integer, FT As Integer, AT As Integer
        Dim BEND_LENGHT As Integer

        FXB = r.Item("fxb")
        AXB = r.Item("axb")
        SHXB = r.Item("shxb")
        FYB = r.Item("fyb")
        AYB = r.Item("ayb")
        SHYB = r.Item("shyb")

        FXT = r.Item("fxt")
        AXT = r.Item("axt")
        SHXT = r.Item("shxt")
        FYT = r.Item("fyt")
        AYT = r.Item("ayt")
        SHYT = r.Item("shyt")

        ' SHFM holds the fm column and is used as the diameter of the mid bars further down.
        SHFM = Data_Rebar_Table.Rows(0).Item("fm")
        AM = Data_Rebar_Table.Rows(0).Item("am")
        FT = Data_Rebar_Table.Rows(0).Item("ft")
        AT = Data_Rebar_Table.Rows(0).Item("at")
        BEND_LENGHT = Data_Rebar_Table.Rows(0).Item("bend_lenght")


        ' The cap count comes from the current user's registry. CDec of Nothing is 0, so a missing
        ' value puts 0 in the header's E_SL.
        Dim So_Luong_Dai As Decimal = CDec(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "soluongdai", Nothing))
        ' Restarting at 1 means each call overwrites the list from the header onward instead of
        ' appending to an earlier run.
        TK_Num2 = 1
        With TK_List2(TK_Num2)
            .A_Symbol = 1
            .B_Name = Data_Pilecap_Table.Rows(0).Item("label")
            .E_SL = So_Luong_Dai
        End With

        ' Bottom bars are straight (C_Type 1, only G_L2 set) only when the cap has neither top
        ' bars nor a basement floor. In the other three combinations they are C_Type 8 with
        ' BEND_LENGHT at both ends, matching the section routine, which draws a straight line or a
        ' U bar in the same cases.
        If Is_Have_Top_Bar = False Then
            If Is_Have_Basement_Floor = False Then
                '------------Thanh X bottom-------------
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 1
                    .D_Fi = FXB
                    ' Count = (width across the bars - 150) / spacing + 1. LY 1750 and AXB 200
                    ' give 1600 / 200 + 1 = 9 bars, each LX - 50 long.
                    .E_SL = (LY - 150) / AXB + 1
                    .G_L2 = LX - 50
                End With
                ' Stores the mark of the entry just added. TK_Num2 - 1 is the same value written
                ' into B_Name.
                r.Item("shxb") = TK_Num2 - 1

                '------------Thanh Y bottom-------------
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 1
                    .D_Fi = FYB
                    ' Y bars are counted across LX and run LY - 50. This mirrors the X bars with
                    ' the dimensions exchanged.
                    .E_SL = (LX - 150) / AYB + 1
                    .G_L2 = LY - 50
                End With
                r.Item("shyb") = TK_Num2 - 1
            Else
                '------------Thanh X bottom-------------
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FXB
                    .E_SL = (LY - 150) / AXB + 1
                    .F_L1 = BEND_LENGHT
                    .G_L2 = LX - 50
                    .H_L3 = BEND_LENGHT
                End With
                r.Item("shxb") = TK_Num2 - 1

                '------------Thanh Y bottom-------------
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FYB
                    .E_SL = (LX - 150) / AYB + 1
                    .F_L1 = BEND_LENGHT
                    .G_L2 = LY - 50
                    .H_L3 = BEND_LENGHT
                End With
                r.Item("shyb") = TK_Num2 - 1
            End If

        Else
            ' With top bars, both branches add the same four entries. A basement floor only
            ' changes the bottom-bar shape when there are no top bars.
            If Is_Have_Basement_Floor = False Then
                '------------Thanh X bottom-------------
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FXB
                    .E_SL = (LY - 150) / AXB + 1
                    .F_L1 = BEND_LENGHT
                    .G_L2 = LX - 50
                    .H_L3 = BEND_LENGHT
                End With
                r.Item("shxb") = TK_Num2 - 1

                '------------Thanh Y bottom-------------
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FYB
                    .E_SL = (LX - 150) / AYB + 1
                    .F_L1 = BEND_LENGHT
                    .G_L2 = LY - 50
                    .H_L3 = BEND_LENGHT
                End With
                r.Item("shyb") = TK_Num2 - 1

                '------------Thanh X Top-------------
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FXT
                    .E_SL = (LY - 150) / AXT + 1
                    ' Top bars hang down with legs of H - 150 at both ends. H 1200 gives legs of
                    ' 1050.
                    .F_L1 = H - 150
                    .G_L2 = LX - 50
                    .H_L3 = H - 150
                End With
                r.Item("shxt") = TK_Num2 - 1

                '------------Thanh Y Top-------------
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FYT
                    .E_SL = (LX - 150) / AYT + 1
                    .F_L1 = H - 150
                    .G_L2 = LY - 50
                    .H_L3 = H - 150
                End With
                r.Item("shyt") = TK_Num2 - 1
            Else
                '------------Thanh X bottom-------------
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FXB
                    .E_SL = (LY - 150) / AXB + 1
                    .F_L1 = BEND_LENGHT
                    .G_L2 = LX - 50
                    .H_L3 = BEND_LENGHT
                End With
                r.Item("shxb") = TK_Num2 - 1

                '------------Thanh Y bottom-------------
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FYB
                    .E_SL = (LX - 150) / AYB + 1
                    .F_L1 = BEND_LENGHT
                    .G_L2 = LY - 50
                    .H_L3 = BEND_LENGHT
                End With
                r.Item("shyb") = TK_Num2 - 1

                '------------Thanh X Top-------------
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FXT
                    .E_SL = (LY - 150) / AXT + 1
                    .F_L1 = H - 150
                    .G_L2 = LX - 50
                    .H_L3 = H - 150
                End With
                r.Item("shxt") = TK_Num2 - 1

                '------------Thanh Y Top-------------
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FYT
                    .E_SL = (LX - 150) / AYT + 1
                    .F_L1 = H - 150
                    .G_L2 = LY - 50
                    .H_L3 = H - 150
                End With
                r.Item("shyt") = TK_Num2 - 1
            End If
        End If

        ' One schedule entry covers all mid bars. Rows = (H - 100 - basement thickness) / AM - 1,
        ' so H 1200, no basement and AM 275 give 1100 / 275 - 1 = 3 rows. Each bar is sized LX -
        ' 50 by LY - 50.
        If Is_Have_Mid_Bar = True Then
            TK_Num2 = TK_Num2 + 1
            With TK_List2(TK_Num2)
                .A_Symbol = 2
                .B_Name = TK_Num2 - 1
                .C_Type = 13
                .D_Fi = SHFM
                .E_SL = (H - 100 - basement_floor_thick) / AM - 1
                .F_L1 = LX - 50
                .G_L2 = LY - 50
                .M_M = Get_M2(SHFM)
            End With
            r.Item("shm") = TK_Num2 - 1
        End If

        If Is_Have_Typical_Bar Then
            Dim SL1 As Integer
            ' CInt rounds to the nearest whole number, with halves going to even. LX 2100, LY 1600
            ' and AT 500 give CInt(4) * CInt(3) = 12 vertical bars, each H - 200 long.
            SL1 = CInt((LX - 100) / AT) * CInt((LY - 100) / AT)
            ' The entry is skipped when the count is 0, so marks stay consecutive. sht then keeps
            ' whatever the row already held.
            If SL1 > 0 Then
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FT
                    .E_SL = SL1
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = H - 200
                    .H_L3 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                End With
                r.Item("sht") = TK_Num2 - 1
            End If

            Dim SL2 As Integer
            ' Horizontal bars along X: rows down the usable depth times positions across LY. H
            ' 1200, no basement, AT 500 and LY 1600 give 2 * 3 = 6 bars, each LX - 50 long.
            SL2 = CInt((H - 200 - basement_floor_thick) / AT) * CInt((LY - 100) / AT)
            If SL2 > 0 Then
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FT
                    .E_SL = SL2
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = LX - 50
                    .H_L3 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                End With
                r.Item("sht2") = TK_Num2 - 1
            End If

            Dim SL3 As Integer
            ' Horizontal bars along Y use the same row count times positions across LX, each LY -
            ' 50 long.
            SL3 = CInt((H - 200 - basement_floor_thick) / AT) * CInt((LX - 100) / AT)
            If SL3 > 0 Then
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = FT
                    .E_SL = SL3
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = LY - 50
                    .H_L3 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                End With
                r.Item("sht3") = TK_Num2 - 1
            End If

            ' Basement bars are counted from the top-bar spacings on both directions, twice each.
            ' LX = LY = 1750 with AXT = AYT = 200 give 2 * 9 + 2 * 9 = 36.
            If Is_Have_Basement_Floor Then
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 5
                    .D_Fi = FT
                    .E_SL = 2 * CInt((LX - 150) / AXT + 1) + 2 * CInt((LY - 150) / AYT + 1)
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = H - 200
                End With
                r.Item("sht4") = TK_Num2 - 1
            End If
        End If

        Dim Is_Lap_At_Bottom As Boolean
        Dim Lap_Lenght As Integer
        Dim Ht As Integer

        ' The lap settings are read again here because this routine computes the column bar
        ' lengths itself, with the same formula as Draw_Main.
        Is_Lap_At_Bottom = Data_Pilecap_Table.Rows(0).Item("is_lap_at_bottom")
        Lap_Lenght = Data_Pilecap_Table.Rows(0).Item("lap_lenght")
        Ht = Data_Pilecap_Table.Rows(0).Item("ht")

        For Each c_Row As Data.DataRow In Data_Column_Table.Rows
            Dim c_CX As Integer
            Dim c_CY As Integer
            Dim c_X As Integer
            Dim c_Y As Integer

            Dim c_NCX As Integer
            Dim c_NCY As Integer

            Dim c_Is_Single As Integer
            Dim c_F1 As Integer
            Dim c_F2 As Integer
            Dim c_F3 As Integer
            Dim c_A3 As Integer

            Dim c_SL As Integer

            Dim c_sh1_B_down As Integer
            Dim c_sh2_B_Up As Integer

            c_CX = c_Row.Item("cx")
            c_CY = c_Row.Item("cy")
            c_X = c_Row.Item("x")
            c_Y = c_Row.Item("y")

            c_NCX = c_Row.Item("ncx")
            c_NCY = c_Row.Item("ncy")

            c_Is_Single = c_Row.Item("is_single")
            c_F1 = c_Row.Item("f1")
            c_F2 = c_Row.Item("f2")
            c_F3 = c_Row.Item("f3")
            c_A3 = c_Row.Item("a3")

            ' Default projections are based on laps at the bottom. They are replaced by Ht-based
            ' values when laps are not at the bottom, exactly as in Draw_Main and
            ' Draw_Section_DIM.
            c_sh1_B_down = Lap_Lenght * c_F1
            c_sh2_B_Up = 2 * Lap_Lenght * c_F1

            If Is_Lap_At_Bottom = False Then
                c_sh1_B_down = Ht / 2 - 5 * c_F1
                c_sh2_B_Up = Ht / 2 + (Lap_Lenght + 5) * c_F1
            End If

            ' Perimeter bars of an NCX by NCY grid, with corners counted once. 4 by 3 gives 2 * 4
            ' + 2 * 3 - 4 = 10.
            c_SL = 2 * c_NCX + 2 * c_NCY - 4

            If c_Is_Single = 0 Then
                ' A two-group column (is_single False, that is 0) splits the perimeter between two
                ' entries, 5 each for 10 bars. An odd total is rounded half to even when stored
                ' back in the Integer.
                c_SL = c_SL / 2
            End If

            ' A single group gives one entry (mark in sh1). Otherwise there are two entries, sh1
            ' with f1 and the shorter projection and sh2 with f2 and the longer one, so the two
            ' groups end at different heights.
            If c_Is_Single = -1 Then
                '-Add Bar Shape 5:
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 5
                    .D_Fi = c_F1
                    .E_SL = c_SL
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    ' Bar length is the cap depth less 150 plus the projection above the cap top.
                    ' H 1200 and a projection of 800 give 1850.
                    .G_L2 = H - 150 + c_sh1_B_down
                End With
                c_Row.Item("sh1") = TK_Num2 - 1
            Else
                '-Add Bar Shape 5:
                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 5
                    .D_Fi = c_F1
                    .E_SL = c_SL
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = H - 150 + c_sh1_B_down
                End With
                c_Row.Item("sh1") = TK_Num2 - 1

                TK_Num2 = TK_Num2 + 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 5
                    .D_Fi = c_F2
                    .E_SL = c_SL
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = H - 150 + c_sh2_B_Up
                End With
                c_Row.Item("sh2") = TK_Num2 - 1
            End If

            '-Add Bar Shape 13:
            TK_Num2 = TK_Num2 + 1
            With TK_List2(TK_Num2)
                .A_Symbol = 2
                .B_Name = TK_Num2 - 1
                .C_Type = 13
                .D_Fi = c_F3
                ' Int truncates, so H 1200 and A3 200 give Int(5) + 1 = 6 ties. The tie is sized
                ' cy - 50 by cx - 50.
                .E_SL = Int((H - 200) / c_A3) + 1
                .F_L1 = c_CY - 50
                .G_L2 = c_CX - 50
                .M_M = Get_M2(c_F3)
            End With
            c_Row.Item("sh3") = TK_Num2 - 1
        Next
    End Sub


    ''' <summary>
    ''' Draws the cap outline in plan as the rectangle Xb1..Xb2 by Yb1..Yb2, edge by edge. So_Canh 1
    ''' is the plain rectangle. So_Canh 2 replaces one corner with a diagonal that cuts LX1 along X
    ''' and LY1 along Y; Phuong_Ve picks the corner: 1 top-left, 2 top-right, 3 bottom-left, 4
    ''' bottom-right. So_Canh 3 cuts two corners: 1 both top, 2 both bottom, 3 both left, 4 both
    ''' right. Any other value draws no outline.
    ''' </summary>
    Sub Draw_Plan_Border(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim So_Canh As Integer
        Dim LX As Decimal, LY As Decimal
        Dim LX1 As Decimal, LY1 As Decimal
        Dim Phuong_Ve As Integer
        Dim Phuong_Chinh As String

        Dim Is_Have_Beam_Left As Boolean
        Dim Is_Have_Beam_Right As Boolean
        Dim Is_Have_Beam_Up As Boolean
        Dim Is_Have_Beam_Down As Boolean


        Dim BEAM_XL As Decimal, BEAM_BL As Decimal, BEAM_HL As Decimal
        Dim BEAM_XR As Decimal, BEAM_BR As Decimal, BEAM_HR As Decimal
        Dim BEAM_XU As Decimal, BEAM_BU As Decimal, BEAM_HU As Decimal
        Dim BEAM_XD As Decimal, BEAM_BD As Decimal, BEAM_HD As Decimal

        So_Canh = Data_Pilecap_Table.Rows(0).Item("so_canh")
        LX = Data_Pilecap_Table.Rows(0).Item("lx")
        LY = Data_Pilecap_Table.Rows(0).Item("ly")
        LX1 = Data_Pilecap_Table.Rows(0).Item("lx1")
        LY1 = Data_Pilecap_Table.Rows(0).Item("ly1")
        ' Phuong_Ve is used only when So_Canh is 2 or 3. Its cases must stay consistent with the
        ' break points chosen in Draw_Plan_DIM.
        Phuong_Ve = Data_Pilecap_Table.Rows(0).Item("phuong_ve")
        Phuong_Chinh = Data_Pilecap_Table.Rows(0).Item("phuong_chinh")

        Is_Have_Beam_Left = Data_Pilecap_Table.Rows(0).Item("is_have_beam_left")
        Is_Have_Beam_Right = Data_Pilecap_Table.Rows(0).Item("is_have_beam_right")
        Is_Have_Beam_Up = Data_Pilecap_Table.Rows(0).Item("is_have_beam_up")
        Is_Have_Beam_Down = Data_Pilecap_Table.Rows(0).Item("is_have_beam_down")

        BEAM_XL = Data_Pilecap_Table.Rows(0).Item("beam_xl")
        BEAM_BL = Data_Pilecap_Table.Rows(0).Item("beam_bl")
        BEAM_HL = Data_Pilecap_Table.Rows(0).Item("beam_hl")
        BEAM_XR = Data_Pilecap_Table.Rows(0).Item("beam_xr")
        BEAM_BR = Data_Pilecap_Table.Rows(0).Item("beam_br")
        BEAM_HR = Data_Pilecap_Table.Rows(0).Item("beam_hr")
        BEAM_XU = Data_Pilecap_Table.Rows(0).Item("beam_xu")
        BEAM_BU = Data_Pilecap_Table.Rows(0).Item("beam_bu")
        BEAM_HU = Data_Pilecap_Table.Rows(0).Item("beam_hu")
        BEAM_XD = Data_Pilecap_Table.Rows(0).Item("beam_xd")
        BEAM_BD = Data_Pilecap_Table.Rows(0).Item("beam_bd")
        BEAM_HD = Data_Pilecap_Table.Rows(0).Item("beam_hd")

        ' In VB.NET the As clause applies to every name in the list, so all four are Decimal.
        Dim Xb1, Xb2, Yb1, Yb2 As Decimal
        Xb1 = Xo - LX / 2
        Xb2 = Xo + LX / 2

        Yb1 = Yo - LY / 2
        Yb2 = Yo + LY / 2

        Dim Yb11, Yb12, Yb21, Yb22 As Decimal
        Dim Xb11, Xb12, Xb21, Xb22 As Decimal

        ' Sides without a beam keep both opening values at the centre line. They are only used
        ' when the matching flag is True.
        Yb11 = Yo
        Yb12 = Yo
        If Is_Have_Beam_Left = True Then
            ' The opening is centred BEAM_XL from the cap centre and is BEAM_BL wide. BEAM_XL 300
            ' and BEAM_BL 220 leave a gap from Yo + 190 to Yo + 410 on the left edge.
            Yb11 = Yo + BEAM_XL - BEAM_BL / 2
            Yb12 = Yo + BEAM_XL + BEAM_BL / 2
        End If

        Yb21 = Yo
        Yb22 = Yo
        If Is_Have_Beam_Right = True Then
            Yb21 = Yo + BEAM_XR - BEAM_BR / 2
            Yb22 = Yo + BEAM_XR + BEAM_BR / 2
        End If

        Xb11 = Xo
        Xb12 = Xo
        If Is_Have_Beam_Up = True Then
            Xb11 = Xo + BEAM_XU - BEAM_BU / 2
            Xb12 = Xo + BEAM_XU + BEAM_BU / 2
        End If

        Xb21 = Xo
        Xb22 = Xo
        If Is_Have_Beam_Down = True Then
            Xb21 = Xo + BEAM_XD - BEAM_BD / 2
            Xb22 = Xo + BEAM_XD + BEAM_BD / 2
        End If

        Select Case So_Canh
            Case 1
                '/////////////Dung 1 Canh//////////////////////////////////////
                If Is_Have_Beam_Left = False Then
                    ' Edges go clockwise from the lower-left corner: left edge up, top edge right,
                    ' right edge down, bottom edge left. Split edges keep that direction, so each
                    ' segment starts where the previous one ended.
                    Add_Line2(Xb1, Yb1, Xb1, Yb2, "LA.BT")
                Else
                    Add_Line2(Xb1, Yb1, Xb1, Yb11, "LA.BT")
                    Add_Line2(Xb1, Yb12, Xb1, Yb2, "LA.BT")
                End If

                If Is_Have_Beam_Up = False Then
                    Add_Line2(Xb1, Yb2, Xb2, Yb2, "LA.BT")
                Else
                    Add_Line2(Xb1, Yb2, Xb11, Yb2, "LA.BT")
                    Add_Line2(Xb12, Yb2, Xb2, Yb2, "LA.BT")
                End If

                If Is_Have_Beam_Right = False Then
                    Add_Line2(Xb2, Yb2, Xb2, Yb1, "LA.BT")
                Else
                    Add_Line2(Xb2, Yb2, Xb2, Yb22, "LA.BT")
                    Add_Line2(Xb2, Yb21, Xb2, Yb1, "LA.BT")
                End If

                If Is_Have_Beam_Down = False Then
                    Add_Line2(Xb2, Yb1, Xb1, Yb1, "LA.BT")
                Else
                    Add_Line2(Xb2, Yb1, Xb22, Yb1, "LA.BT")
                    Add_Line2(Xb21, Yb1, Xb1, Yb1, "LA.BT")
                End If
            Case 2
                '/////////////Dung 2 Canh//////////////////////////////////////
                Select Case Phuong_Ve
                    Case 1
                        If Is_Have_Beam_Left = False Then
                            Add_Line2(Xb1, Yb1, Xb1, Yb2 - LY1, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb1, Xb1, Yb11, "LA.BT")
                            Add_Line2(Xb1, Yb12, Xb1, Yb2 - LY1, "LA.BT")
                        End If
                        ' This diagonal is the chamfer: it joins the shortened left edge at Yb2 -
                        ' LY1 to the shortened top edge at Xb1 + LX1.
                        Add_Line2(Xb1, Yb2 - LY1, Xb1 + LX1, Yb2, "LA.BT")

                        If Is_Have_Beam_Up = False Then
                            Add_Line2(Xb1 + LX1, Yb2, Xb2, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1 + LX1, Yb2, Xb11, Yb2, "LA.BT")
                            Add_Line2(Xb12, Yb2, Xb2, Yb2, "LA.BT")
                        End If

                        If Is_Have_Beam_Right = False Then
                            Add_Line2(Xb2, Yb2, Xb2, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb2, Xb2, Yb22, "LA.BT")
                            Add_Line2(Xb2, Yb21, Xb2, Yb1, "LA.BT")
                        End If

                        If Is_Have_Beam_Down = False Then
                            Add_Line2(Xb2, Yb1, Xb1, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb1, Xb22, Yb1, "LA.BT")
                            Add_Line2(Xb21, Yb1, Xb1, Yb1, "LA.BT")
                        End If
                    Case 2
                        If Is_Have_Beam_Left = False Then
                            Add_Line2(Xb1, Yb1, Xb1, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb1, Xb1, Yb11, "LA.BT")
                            Add_Line2(Xb1, Yb12, Xb1, Yb2, "LA.BT")
                        End If

                        If Is_Have_Beam_Up = False Then
                            Add_Line2(Xb1, Yb2, Xb2 - LX1, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb2, Xb11, Yb2, "LA.BT")
                            Add_Line2(Xb12, Yb2, Xb2 - LX1, Yb2, "LA.BT")
                        End If
                        Add_Line2(Xb2 - LX1, Yb2, Xb2, Yb2 - LY1, "LA.BT")

                        If Is_Have_Beam_Right = False Then
                            Add_Line2(Xb2, Yb2 - LY1, Xb2, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb2 - LY1, Xb2, Yb22, "LA.BT")
                            Add_Line2(Xb2, Yb21, Xb2, Yb1, "LA.BT")
                        End If

                        If Is_Have_Beam_Down = False Then
                            Add_Line2(Xb2, Yb1, Xb1, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb1, Xb22, Yb1, "LA.BT")
                            Add_Line2(Xb21, Yb1, Xb1, Yb1, "LA.BT")
                        End If
                    Case 4
                        If Is_Have_Beam_Left = False Then
                            Add_Line2(Xb1, Yb1, Xb1, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb1, Xb1, Yb11, "LA.BT")
                            Add_Line2(Xb1, Yb12, Xb1, Yb2, "LA.BT")
                        End If

                        If Is_Have_Beam_Up = False Then
                            Add_Line2(Xb1, Yb2, Xb2, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb2, Xb11, Yb2, "LA.BT")
                            Add_Line2(Xb12, Yb2, Xb2, Yb2, "LA.BT")
                        End If

                        If Is_Have_Beam_Right = False Then
                            Add_Line2(Xb2, Yb2, Xb2, Yb1 + LY1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb2, Xb2, Yb22, "LA.BT")
                            Add_Line2(Xb2, Yb21, Xb2, Yb1 + LY1, "LA.BT")
                        End If
                        ' Lower-right chamfer from the shortened right edge at Yb1 + LY1 back to
                        ' the bottom edge at Xb2 - LX1.
                        Add_Line2(Xb2, Yb1 + LY1, Xb2 - LX1, Yb1, "LA.BT")

                        If Is_Have_Beam_Down = False Then
                            Add_Line2(Xb2 - LX1, Yb1, Xb1, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2 - LX1, Yb1, Xb22, Yb1, "LA.BT")
                            Add_Line2(Xb21, Yb1, Xb1, Yb1, "LA.BT")
                        End If
                    Case 3
                        If Is_Have_Beam_Left = False Then
                            Add_Line2(Xb1, Yb1 + LY1, Xb1, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb1 + LY1, Xb1, Yb11, "LA.BT")
                            Add_Line2(Xb1, Yb12, Xb1, Yb2, "LA.BT")
                        End If

                        If Is_Have_Beam_Up = False Then
                            Add_Line2(Xb1, Yb2, Xb2, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb2, Xb11, Yb2, "LA.BT")
                            Add_Line2(Xb12, Yb2, Xb2, Yb2, "LA.BT")
                        End If

                        If Is_Have_Beam_Right = False Then
                            Add_Line2(Xb2, Yb2, Xb2, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb2, Xb2, Yb22, "LA.BT")
                            Add_Line2(Xb2, Yb21, Xb2, Yb1, "LA.BT")
                        End If

                        If Is_Have_Beam_Down = False Then
                            Add_Line2(Xb2, Yb1, Xb1 + LX1, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb1, Xb22, Yb1, "LA.BT")
                            Add_Line2(Xb21, Yb1, Xb1 + LX1, Yb1, "LA.BT")
                        End If
                        Add_Line2(Xb1 + LX1, Yb1, Xb1, Yb1 + LY1, "LA.BT")
                End Select

                '/////////////Dung 3 Canh//////////////////////////////////////
            Case 3
                Select Case Phuong_Ve
                    Case 1
                        If Is_Have_Beam_Left = False Then
                            Add_Line2(Xb1, Yb1, Xb1, Yb2 - LY1, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb1, Xb1, Yb11, "LA.BT")
                            Add_Line2(Xb1, Yb12, Xb1, Yb2 - LY1, "LA.BT")
                        End If
                        Add_Line2(Xb1, Yb2 - LY1, Xb1 + LX1, Yb2, "LA.BT")

                        If Is_Have_Beam_Up = False Then
                            ' With both top corners cut, the top edge runs only between Xb1 + LX1
                            ' and Xb2 - LX1. A beam opening on it must fall inside that span to
                            ' split it correctly.
                            Add_Line2(Xb1 + LX1, Yb2, Xb2 - LX1, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1 + LX1, Yb2, Xb11, Yb2, "LA.BT")
                            Add_Line2(Xb12, Yb2, Xb2 - LX1, Yb2, "LA.BT")
                        End If
                        Add_Line2(Xb2 - LX1, Yb2, Xb2, Yb2 - LY1, "LA.BT")

                        If Is_Have_Beam_Right = False Then
                            Add_Line2(Xb2, Yb2 - LY1, Xb2, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb2 - LY1, Xb2, Yb22, "LA.BT")
                            Add_Line2(Xb2, Yb21, Xb2, Yb1, "LA.BT")
                        End If

                        If Is_Have_Beam_Down = False Then
                            Add_Line2(Xb2, Yb1, Xb1, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb1, Xb22, Yb1, "LA.BT")
                            Add_Line2(Xb21, Yb1, Xb1, Yb1, "LA.BT")
                        End If
                    Case 2
                        If Is_Have_Beam_Left = False Then
                            Add_Line2(Xb1, Yb1 + LY1, Xb1, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb1 + LY1, Xb1, Yb11, "LA.BT")
                            Add_Line2(Xb1, Yb12, Xb1, Yb2, "LA.BT")
                        End If

                        If Is_Have_Beam_Up = False Then
                            Add_Line2(Xb1, Yb2, Xb2, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb2, Xb11, Yb2, "LA.BT")
                            Add_Line2(Xb12, Yb2, Xb2, Yb2, "LA.BT")
                        End If

                        If Is_Have_Beam_Right = False Then
                            Add_Line2(Xb2, Yb2, Xb2, Yb1 + LY1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb2, Xb2, Yb22, "LA.BT")
                            Add_Line2(Xb2, Yb21, Xb2, Yb1 + LY1, "LA.BT")
                        End If
                        Add_Line2(Xb2, Yb1 + LY1, Xb2 - LX1, Yb1, "LA.BT")

                        If Is_Have_Beam_Down = False Then
                            Add_Line2(Xb2 - LX1, Yb1, Xb1 + LX1, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2 - LX1, Yb1, Xb22, Yb1, "LA.BT")
                            Add_Line2(Xb21, Yb1, Xb1 + LX1, Yb1, "LA.BT")
                        End If
                        Add_Line2(Xb1 + LX1, Yb1, Xb1, Yb1 + LY1, "LA.BT")
                    Case 3
                        If Is_Have_Beam_Left = False Then
                            ' With both left corners cut, the left edge is shortened at both ends,
                            ' from Yb1 + LY1 to Yb2 - LY1.
                            Add_Line2(Xb1, Yb1 + LY1, Xb1, Yb2 - LY1, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb1 + LY1, Xb1, Yb11, "LA.BT")
                            Add_Line2(Xb1, Yb12, Xb1, Yb2 - LY1, "LA.BT")
                        End If
                        Add_Line2(Xb1, Yb2 - LY1, Xb1 + LX1, Yb2, "LA.BT")

                        If Is_Have_Beam_Up = False Then
                            Add_Line2(Xb1 + LX1, Yb2, Xb2, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1 + LX1, Yb2, Xb11, Yb2, "LA.BT")
                            Add_Line2(Xb12, Yb2, Xb2, Yb2, "LA.BT")
                        End If

                        If Is_Have_Beam_Right = False Then
                            Add_Line2(Xb2, Yb2, Xb2, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb2, Xb2, Yb22, "LA.BT")
                            Add_Line2(Xb2, Yb21, Xb2, Yb1, "LA.BT")
                        End If

                        If Is_Have_Beam_Down = False Then
                            Add_Line2(Xb2, Yb1, Xb1 + LX1, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb1, Xb22, Yb1, "LA.BT")
                            Add_Line2(Xb21, Yb1, Xb1 + LX1, Yb1, "LA.BT")
                        End If

                        Add_Line2(Xb1 + LX1, Yb1, Xb1, Yb1 + LY1, "LA.BT")
                    Case 4
                        If Is_Have_Beam_Left = False Then
                            Add_Line2(Xb1, Yb1, Xb1, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb1, Xb1, Yb11, "LA.BT")
                            Add_Line2(Xb1, Yb12, Xb1, Yb2, "LA.BT")
                        End If

                        If Is_Have_Beam_Up = False Then
                            Add_Line2(Xb1, Yb2, Xb2 - LX1, Yb2, "LA.BT")
                        Else
                            Add_Line2(Xb1, Yb2, Xb11, Yb2, "LA.BT")
                            Add_Line2(Xb12, Yb2, Xb2 - LX1, Yb2, "LA.BT")
                        End If
                        Add_Line2(Xb2 - LX1, Yb2, Xb2, Yb2 - LY1, "LA.BT")

                        If Is_Have_Beam_Right = False Then
                            Add_Line2(Xb2, Yb2 - LY1, Xb2, Yb1 + LY1, "LA.BT")
                        Else
                            Add_Line2(Xb2, Yb2 - LY1, Xb2, Yb22, "LA.BT")
                            Add_Line2(Xb2, Yb21, Xb2, Yb1 + LY1, "LA.BT")
                        End If
                        Add_Line2(Xb2, Yb1 + LY1, Xb2 - LX1, Yb1, "LA.BT")

                        If Is_Have_Beam_Down = False Then
                            Add_Line2(Xb2 - LX1, Yb1, Xb1, Yb1, "LA.BT")
                        Else
                            Add_Line2(Xb2 - LX1, Yb1, Xb22, Yb1, "LA.BT")
                            Add_Line2(Xb21, Yb1, Xb1, Yb1, "LA.BT")
                        End If
                End Select
        End Select

        '//////////////////Ve Day Cap//////////////////////////////////////////////////
        If Is_Have_Beam_Left = True Then Add_Beam_Y(Xb1, Yb11, Yb12, False)
        ' Beam stubs are drawn at the same opening coordinates used to split the edges, so they
        ' sit exactly in the gaps.
        If Is_Have_Beam_Up = True Then Add_Beam_X(Xb11, Xb12, Yb2, True)
        If Is_Have_Beam_Right = True Then Add_Beam_Y(Xb2, Yb21, Yb22, True)
        If Is_Have_Beam_Down = True Then Add_Beam_X(Xb21, Xb22, Yb1, False)

        '////////////////MAT CAT/////////////////////////////////////
        If is_X_Section = True Then
            ' Cut-1 markers for an X cut sit 200 beyond each end at the centre height, each with a
            ' short underline 20 below, drawn on LA.TEXT in colour 4.
            Xb1 = Xo - LX / 2 - 200
            Xb2 = Xo + LX / 2 + 200

            Add_Text_M_MIDText2(Xb1, Yo, "1")
            Add_Text_M_MIDText2(Xb2, Yo, "1")

            Add_Line2_with_Layer_Color(Xb1 - 50, Yo - 20, Xb1 + 50, Yo - 20, "LA.TEXT", 4)
            Add_Line2_with_Layer_Color(Xb2 - 50, Yo - 20, Xb2 + 50, Yo - 20, "LA.TEXT", 4)
        Else
            ' For a Y cut the markers sit 250 below and 200 above the cap at Xo, with a 150-long
            ' vertical tick 50 to the right of each. The label is always "1", matching the section
            ' title drawn by Draw_Section_DIM.
            Yb1 = Yo - LY / 2 - 250
            Yb2 = Yo + LY / 2 + 200


            Add_Text_M_MIDText2(Xo, Yb1, "1")
            Add_Text_M_MIDText2(Xo, Yb2, "1")

            Add_Line2_with_Layer_Color(Xo + 50, Yb1 - 25, Xo + 50, Yb1 + 125, "LA.TEXT", 4)
            Add_Line2_with_Layer_Color(Xo + 50, Yb2 - 25, Xo + 50, Yb2 + 125, "LA.TEXT", 4)
        End If
    End Sub

    ''' <summary>
    ''' Each pile row's x and y are offsets from the cap centre. Size and shape come once from the
    ''' cap row and apply to every pile.
    ''' </summary>
    Sub Draw_Plan_Pile(ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim Pile_Size As Integer
        Dim Pile_Shape As Integer
        Pile_Size = Data_Pilecap_Table.Rows(0).Item("pile_size")
        Pile_Shape = Data_Pilecap_Table.Rows(0).Item("pile_shape")

        For Each r As Data.DataRow In Data_Pile_Table.Rows
            Add_Pile_Plan(Xo + r.Item("x"), Yo + r.Item("y"), Pile_Size, Pile_Shape)
        Next
    End Sub

    ''' <summary>
    ''' Draws one representative line per bar layer rather than every bar. The bottom X line sits
    ''' half of SYS_Rebar_Khoang_Cach_Hai_Lop_Thep below the centre and the bottom Y line the same
    ''' distance right of it. The top layers take the opposite sides, so the four lines do not
    ''' overlap.
    ''' </summary>
    Sub Draw_Plan_Rebar(ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim LX As Integer, LY As Integer
        LX = Data_Pilecap_Table.Rows(0).Item("lx")
        LY = Data_Pilecap_Table.Rows(0).Item("ly")

        Dim r As Data.DataRow
        r = Data_Rebar_Table.Rows(0)

        Dim Is_Have_Top_Bar As Boolean
        Dim Is_Have_Mid_Bar As Boolean
        Dim Is_Have_Typical_Bar As Boolean

        Is_Have_Top_Bar = r.Item("is_have_top_bar")
        Is_Have_Mid_Bar = r.Item("is_have_mid_bar")
        Is_Have_Typical_Bar = r.Item("is_have_typical_bar")

        Dim FXB As Integer, AXB As Integer, SHXB As Integer
        Dim FYB As Integer, AYB As Integer, SHYB As Integer
        Dim FXT As Integer, AXT As Integer, SHXT As Integer
        Dim FYT As Integer, AYT As Integer, SHYT As Integer

        FXB = r.Item("fxb")
        AXB = r.Item("axb")
        ' shxb, shyb, shxt and shyt are the marks written by the schedule routine. If it has not
        ' run, these hold whatever the row contained before.
        SHXB = r.Item("shxb")
        FYB = r.Item("fyb")
        AYB = r.Item("ayb")
        SHYB = r.Item("shyb")

        FXT = r.Item("fxt")
        AXT = r.Item("axt")
        SHXT = r.Item("shxt")
        FYT = r.Item("fyt")
        AYT = r.Item("ayt")
        SHYT = r.Item("shyt")

        'Duong thep phuong X lop duoi
        Add_Rebar_X(Xo - LX / 2, Xo + LX / 2, Yo - SYS_Rebar_Khoang_Cach_Hai_Lop_Thep / 2, FXB, AXB, SHXB, True)
        'Duong thep phuong Y lop duoi
        Add_Rebar_Y(Xo + SYS_Rebar_Khoang_Cach_Hai_Lop_Thep / 2, Yo - LY / 2, Yo + LY / 2, FYB, AYB, SHYB, True)

        ' Top layers are drawn only when the cap has top bars, matching the schedule, which only
        ' adds top entries in that case.
        If Is_Have_Top_Bar = True Then
            'Duong thep phuong X lop tren
            Add_Rebar_X(Xo - LX / 2, Xo + LX / 2, Yo + SYS_Rebar_Khoang_Cach_Hai_Lop_Thep / 2, FXT, AXT, SHXT, False)
            'Duong thep phuong Y lop tren
            Add_Rebar_Y(Xo - SYS_Rebar_Khoang_Cach_Hai_Lop_Thep / 2, Yo - LY / 2, Yo + LY / 2, FYT, AYT, SHYT, False)
        End If
    End Sub

    ''' <summary>
    ''' Each column is placed at its x, y offset from the cap centre. Shape 1 is a closed rectangle
    ''' polyline cx by cy, with the first point repeated to close it, plus a hatch. Any other shape
    ''' value is drawn as a circle of diameter cx.
    ''' </summary>
    Sub Draw_Plan_Column(ByVal Xo As Decimal, ByVal Yo As Decimal)
        For Each r As Data.DataRow In Data_Column_Table.Rows
            Dim c_CX As Integer
            Dim c_CY As Integer
            Dim c_X As Integer
            Dim c_Y As Integer
            Dim c_Shape As Integer
            c_CX = r.Item("cx")
            c_CY = r.Item("cy")
            c_X = r.Item("x")
            c_Y = r.Item("y")
            c_Shape = r.Item("shape")

            If c_Shape = 1 Then
                Dim List_Point As New ArrayList
                List_Point.Add(New Point2d(Xo + c_X - c_CX / 2, Yo + c_Y - c_CY / 2))
                List_Point.Add(New Point2d(Xo + c_X - c_CX / 2, Yo + c_Y + c_CY / 2))
                List_Point.Add(New Point2d(Xo + c_X + c_CX / 2, Yo + c_Y + c_CY / 2))
                List_Point.Add(New Point2d(Xo + c_X + c_CX / 2, Yo + c_Y - c_CY / 2))
                List_Point.Add(New Point2d(Xo + c_X - c_CX / 2, Yo + c_Y - c_CY / 2))
                Add_PLine2c(List_Point, "LA.BT")
                Add_HATCH_COT(Xo + c_X - c_CX / 2, Yo + c_Y - c_CY / 2, Xo + c_X + c_CX / 2, Yo + c_Y + c_CY / 2)
            Else
                Add_Circle2c(Xo + c_X, Yo + c_Y, c_CX / 2, "LA.BT")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Chain dimensions run 200 outside the cap, along the bottom and the right side. The X list
    ''' holds the left edge, the chamfer break points and the right edge in increasing order, and
    ''' each adjacent pair is dimensioned. Xo 0, LX 2000, LX1 500, So_Canh 2 and Phuong_Ve 1 give
    ''' -1000, -500, 1000, so the first row shows 500 and 1500.
    ''' </summary>
    Sub Draw_Plan_DIM(ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim So_Canh As Integer
        Dim LX As Decimal, LY As Decimal
        Dim LX1 As Decimal, LY1 As Decimal
        Dim Phuong_Ve As Integer
        So_Canh = Data_Pilecap_Table.Rows(0).Item("so_canh")
        LX = Data_Pilecap_Table.Rows(0).Item("lx")
        LY = Data_Pilecap_Table.Rows(0).Item("ly")
        LX1 = Data_Pilecap_Table.Rows(0).Item("lx1")
        LY1 = Data_Pilecap_Table.Rows(0).Item("ly1")
        Phuong_Ve = Data_Pilecap_Table.Rows(0).Item("phuong_ve")

        Dim DimOffsetY0 As Decimal, DimOffsetX0 As Decimal
        Dim Xm As Decimal, Ym As Decimal

        DimOffsetY0 = 200
        DimOffsetX0 = 200

        Xm = Xo + LX / 2 + DimOffsetX0
        Ym = Yo - LY / 2 - DimOffsetY0

        Dim List_X As New ArrayList
        Dim List_Y As New ArrayList

        'Tao danh sach ket qua X
        List_X.Add(Xo - LX / 2)
        Select Case So_Canh
            Case 1
            Case 2
                Select Case Phuong_Ve
                    Case 1
                        ' The break points follow the corners cut in Draw_Plan_Border. Two cuts on
                        ' the same side (both left or both right) share one X break, so only one
                        ' point is added.
                        List_X.Add(Xo - LX / 2 + LX1)
                    Case 2
                        List_X.Add(Xo + LX / 2 - LX1)
                    Case 3
                        List_X.Add(Xo - LX / 2 + LX1)
                    Case 4
                        List_X.Add(Xo + LX / 2 - LX1)
                End Select
            Case 3
                Select Case Phuong_Ve
                    Case 1
                        List_X.Add(Xo - LX / 2 + LX1)
                        List_X.Add(Xo + LX / 2 - LX1)
                    Case 2
                        List_X.Add(Xo - LX / 2 + LX1)
                        List_X.Add(Xo + LX / 2 - LX1)
                    Case 3
                        List_X.Add(Xo - LX / 2 + LX1)
                    Case 4
                        List_X.Add(Xo + LX / 2 - LX1)
                End Select
        End Select

        List_X.Add(Xo + LX / 2)

        For i As Integer = 1 To List_X.Count - 1
            Dim ix1 As Integer, ix2 As Integer
            ' Assigning to Integer rounds the Decimal coordinates to whole units before
            ' dimensioning.
            ix1 = List_X(i - 1)
            ix2 = List_X(i)
            Add_DimX2(ix1, ix2, Ym, -SYS_D_DimFoot12)
        Next

        'Add total dim:
        If So_Canh = 1 Then
            'Khong can khi so canh = 1
        Else
            ' The overall dimension goes on a second row further out. It is skipped for So_Canh 1,
            ' where the single chain segment already equals the total.
            Add_DimX2(Xo - LX / 2, Xo + LX / 2, Ym, -2 * SYS_D_DimFoot12)
        End If

        Dim DrawText As String
        ' %%u is the AutoCAD text code for underline. The title is the cap label, placed 300 below
        ' the outer dimension row.
        DrawText = "%%uĐÀI " & Data_Pilecap_Table.Rows(0).Item("label")
        Add_Text_M_BIGText_with_Layer_WFactor2(Xo, Ym - 2 * SYS_D_DimFoot12 - 300, DrawText, "LA.TEXT")


        'Tao Danh Sach Ket Qua Y
        List_Y.Add(Yo - LY / 2)
        ' Y break points are added bottom-up. Where both a bottom and a top cut exist, the bottom
        ' one is added first to keep the list ascending.
        Select Case So_Canh
            Case 1
            Case 2
                Select Case Phuong_Ve
                    Case 1
                        List_Y.Add(Yo + LY / 2 - LY1)
                    Case 2
                        List_Y.Add(Yo + LY / 2 - LY1)
                    Case 3
                        List_Y.Add(Yo - LY / 2 + LY1)
                    Case 4
                        List_Y.Add(Yo - LY / 2 + LY1)
                End Select
            Case 3
                Select Case Phuong_Ve
                    Case 1
                        List_Y.Add(Yo + LY / 2 - LY1)
                    Case 2
                        List_Y.Add(Yo - LY / 2 + LY1)
                    Case 3
                        List_Y.Add(Yo - LY / 2 + LY1)
                        List_Y.Add(Yo + LY / 2 - LY1)
                    Case 4
                        List_Y.Add(Yo - LY / 2 + LY1)
                        List_Y.Add(Yo + LY / 2 - LY1)
                End Select
        End Select
        List_Y.Add(Yo + LY / 2)

        For i As Integer = 1 To List_Y.Count - 1
            Dim iy1 As Integer, iy2 As Integer
            iy1 = List_Y(i - 1)
            iy2 = List_Y(i)
            ' Vertical chain dimensions sit on the line Xm, 200 right of the cap.
            Add_DimY2(Xm, iy1, iy2, SYS_D_DimFoot12)
        Next

        If So_Canh = 1 Then
            'Khong can khi so canh = 1
        Else
            Add_DimY2(Xm, Yo - LY / 2, Yo + LY / 2, 2 * SYS_D_DimFoot12)
        End If
    End Sub

    ''' <summary>
    ''' Draws the cut through the cap with Yo as the top face and Yo - H as the underside. It adds
    ''' beam stubs, lean concrete, basement floor lines, column stubs with their section labels, and
    ''' the top face split around the columns.
    ''' </summary>
    Sub Draw_Section_Border(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim LX As Integer, LY As Integer, H As Integer
        Dim Is_Have_Basement_Floor As Boolean
        Dim basement_floor_thick As Integer
        LX = Data_Pilecap_Table.Rows(0).Item("lx")
        LY = Data_Pilecap_Table.Rows(0).Item("ly")
        H = Data_Pilecap_Table.Rows(0).Item("h")
        Is_Have_Basement_Floor = Data_Rebar_Table.Rows(0).Item("is_have_basement_floor")
        ' Read unconditionally, unlike the other routines, but only used when the basement flag is
        ' True.
        basement_floor_thick = Data_Rebar_Table.Rows(0).Item("basement_floor_thick")

        ' For a Y cut, LX and LY go through Trao_Doi_Gia_Tri2 before LX is used as the section
        ' width.
        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(LX, LY)
        End If

        Dim Is_Have_Beam_Left As Boolean
        Dim BEAM_HL As Decimal
        Dim Is_Have_Beam_Right As Boolean
        Dim BEAM_HR As Decimal

        Is_Have_Beam_Left = Data_Pilecap_Table.Rows(0).Item("is_have_beam_left")
        BEAM_HL = Data_Pilecap_Table.Rows(0).Item("beam_hl")
        Is_Have_Beam_Right = Data_Pilecap_Table.Rows(0).Item("is_have_beam_right")
        BEAM_HR = Data_Pilecap_Table.Rows(0).Item("beam_hr")

        ' For a Y cut, the beams at the two ends of the section are taken from the down and up
        ' fields instead of left and right.
        If is_X_Section = False Then
            Is_Have_Beam_Left = Data_Pilecap_Table.Rows(0).Item("is_have_beam_down")
            BEAM_HL = Data_Pilecap_Table.Rows(0).Item("beam_hd")
            Is_Have_Beam_Right = Data_Pilecap_Table.Rows(0).Item("is_have_beam_up")
            BEAM_HR = Data_Pilecap_Table.Rows(0).Item("beam_hu")
        End If

        Dim Xb1, Xb2 As Decimal
        Xb1 = Xo - LX / 2
        Xb2 = Xo + LX / 2

        ' On a side with a beam, the cap side stops at the beam soffit Yo - BEAM_HL, a beam stub
        ' is drawn above it, and the basement lines are extended 100 further out.
        If Is_Have_Beam_Left = False Then
            Add_Line2(Xo - LX / 2, Yo - H, Xo - LX / 2, Yo, "LA.BT")
        Else
            Add_Line2(Xo - LX / 2, Yo - H, Xo - LX / 2, Yo - BEAM_HL, "LA.BT")
            Add_Beam_Y(Xo - LX / 2, Yo - BEAM_HL, Yo, False)

            Xb1 = Xb1 - 100
        End If

        If Is_Have_Beam_Right = False Then
            Add_Line2(Xo + LX / 2, Yo - H, Xo + LX / 2, Yo, "LA.BT")
        Else
            Add_Line2(Xo + LX / 2, Yo - H, Xo + LX / 2, Yo - BEAM_HR, "LA.BT")
            Add_Beam_Y(Xo + LX / 2, Yo - BEAM_HR, Yo, True)
            Xb2 = Xb2 + 100
        End If

        ' The lean concrete layer is 100 thick under the underside and 100 wider than the cap on
        ' each side. Draw_Section_DIM dimensions these 100 offsets.
        Add_Betong_Lot(Xo - LX / 2 - 100, Yo - H, Xo + LX / 2 + 100, Yo - H - 100)

        If Is_Have_Basement_Floor = True Then
            ' Basement floor: the underside line at its thickness on LA.DUT, and two LA.TD bar
            ' lines inset by the cover SYS_Rebar_Ao from its top and bottom.
            Add_Line2(Xb1, Yo - basement_floor_thick, Xb2, Yo - basement_floor_thick, "LA.DUT")
            Add_Line2(Xb1, Yo - SYS_Rebar_Ao, Xb2, Yo - SYS_Rebar_Ao, "LA.TD")
            Add_Line2(Xb1, Yo - basement_floor_thick + SYS_Rebar_Ao, Xb2, Yo - basement_floor_thick + SYS_Rebar_Ao, "LA.TD")
        End If

        Dim Section_index As Integer
        ' Incremented before first use, so the first column in the cut is labelled 2.
        ' Draw_Column_Section numbers its sections from the same start, so labels and sections
        ' correspond.
        Section_index = 1

        Dim List_M_Line As ArrayList
        ' Column ids in the cut. The top-face loop below assumes consecutive ids are neighbours
        ' along the cut, from left to right.
        List_M_Line = Tap_Hop_Cot_Theo_Mat_Cat(is_X_Section)

        For Each c_index As Integer In List_M_Line
            Dim r As Data.DataRow
            r = Data_Column_Table.Select("id=" & c_index)(0)

            Dim c_CX As Integer
            Dim c_CY As Integer
            Dim c_X As Integer
            Dim c_Y As Integer

            c_CX = r.Item("cx")
            c_CY = r.Item("cy")
            c_X = r.Item("x")
            c_Y = r.Item("y")

            If is_X_Section = False Then
                ' For a Y cut, the column's sizes and position pairs also go through
                ' Trao_Doi_Gia_Tri2 before they are used along the section.
                Trao_Doi_Gia_Tri2(c_CY, c_CX)
                Trao_Doi_Gia_Tri2(c_X, c_Y)
            End If


            Dim c_Khoang_Lui_Len As Integer
            c_Khoang_Lui_Len = 100

            ' Each column gets a stub 100 above the top face, closed by a break line, with its
            ' label 100 outside each face and underlined.
            Add_Line2(Xo + c_X - c_CX / 2, Yo, Xo + c_X - c_CX / 2, Yo + c_Khoang_Lui_Len, "LA.BT")
            Add_Line2(Xo + c_X + c_CX / 2, Yo, Xo + c_X + c_CX / 2, Yo + c_Khoang_Lui_Len, "LA.BT")

            Add_BreakLineX2(Xo + c_X - c_CX / 2, Xo + c_X + c_CX / 2, Yo + c_Khoang_Lui_Len)

            'Draw column Number
            Section_index = Section_index + 1

            Dim Text_H As Decimal
            Text_H = Yo + 50
            Dim Text_X1, Text_X2 As Decimal
            Text_X1 = Xo + c_X - c_CX / 2 - 100
            Text_X2 = Xo + c_X + c_CX / 2 + 100
            Add_Text_M_MIDText2(Text_X1, Text_H, Section_index)
            Add_Text_M_MIDText2(Text_X2, Text_H, Section_index)
            Add_Line2_with_Layer_Color(Text_X1 - 50, Text_H - 20, Text_X1 + 50, Text_H - 20, "LA.TEXT", 4)
            Add_Line2_with_Layer_Color(Text_X2 - 50, Text_H - 20, Text_X2 + 50, Text_H - 20, "LA.TEXT", 4)

        Next

        'Ve can coc:
        For i As Integer = 0 To List_M_Line.Count - 1
            If i = 0 Then
                Dim r As Data.DataRow
                r = Data_Column_Table.Select("id=" & List_M_Line(i))(0)

                Dim c_CX As Integer
                Dim c_CY As Integer
                Dim c_X As Integer
                Dim c_Y As Integer

                c_CX = r.Item("cx")
                c_CY = r.Item("cy")
                c_X = r.Item("x")
                c_Y = r.Item("y")

                If is_X_Section = False Then
                    Trao_Doi_Gia_Tri2(c_CY, c_CX)
                    Trao_Doi_Gia_Tri2(c_X, c_Y)
                End If

                Add_Line2(Xo - LX / 2, Yo, Xo + c_X - c_CX / 2, Yo, "LA.BT")

                If List_M_Line.Count > 1 Then
                    Dim r2 As Data.DataRow
                    ' Looks ahead to the next id to close the gap between the first two columns.
                    ' The middle branch below does the same for later pairs.
                    r2 = Data_Column_Table.Select("id=" & List_M_Line(i + 1))(0)

                    Dim c_CX2 As Integer
                    Dim c_CY2 As Integer
                    Dim c_X2 As Integer
                    Dim c_Y2 As Integer

                    c_CX2 = r2.Item("cx")
                    c_CY2 = r2.Item("cy")
                    c_X2 = r2.Item("x")
                    c_Y2 = r2.Item("y")

                    If is_X_Section = False Then
                        Trao_Doi_Gia_Tri2(c_CY2, c_CX2)
                        Trao_Doi_Gia_Tri2(c_X2, c_Y2)
                    End If

                    Add_Line2(Xo + c_X + c_CX / 2, Yo, Xo + c_X2 - c_CX2 / 2, Yo, "LA.BT")
                Else
                    Add_Line2(Xo + LX / 2, Yo, Xo + c_X + c_CX / 2, Yo, "LA.BT")
                End If

            ElseIf i = List_M_Line.Count - 1 Then
                Dim r As Data.DataRow
                r = Data_Column_Table.Select("id=" & List_M_Line(i))(0)

                Dim c_CX As Integer
                Dim c_CY As Integer
                Dim c_X As Integer
                Dim c_Y As Integer

                c_CX = r.Item("cx")
                c_CY = r.Item("cy")
                c_X = r.Item("x")
                c_Y = r.Item("y")

                If is_X_Section = False Then
                    Trao_Doi_Gia_Tri2(c_CY, c_CX)
                    Trao_Doi_Gia_Tri2(c_X, c_Y)
                End If

                Add_Line2(Xo + LX / 2, Yo, Xo + c_X + c_CX / 2, Yo, "LA.BT")
            Else
                Dim r1, r2 As Data.DataRow
                r1 = Data_Column_Table.Select("id=" & List_M_Line(i))(0)
                r2 = Data_Column_Table.Select("id=" & List_M_Line(i + 1))(0)

                Dim c1_CX, c2_CX As Integer
                Dim c1_CY, c2_CY As Integer
                Dim c1_X, c2_X As Integer
                Dim c1_Y, c2_Y As Integer

                c1_CX = r1.Item("cx")
                c1_CY = r1.Item("cy")
                c1_X = r1.Item("x")
                c1_Y = r1.Item("y")

                c2_CX = r2.Item("cx")
                c2_CY = r2.Item("cy")
                c2_X = r2.Item("x")
                c2_Y = r2.Item("y")

                If is_X_Section = False Then
                    Trao_Doi_Gia_Tri2(c1_CY, c1_CX)
                    Trao_Doi_Gia_Tri2(c1_X, c1_Y)
                    Trao_Doi_Gia_Tri2(c2_CY, c2_CX)
                    Trao_Doi_Gia_Tri2(c2_X, c2_Y)
                End If

                Add_Line2(Xo + c1_X + c1_CX / 2, Yo, Xo + c2_X - c2_CX / 2, Yo, "LA.BT")
            End If
        Next
    End Sub

    ''' <summary>
    ''' The pile offsets along the cut come from Tap_Hop_Coc_Theo_Mat_Cat and are added to Xo. Every
    ''' pile is drawn hanging from the cap underside at Yo - H.
    ''' </summary>
    Sub Draw_Section_Pile(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim LX As Integer, LY As Integer, H As Integer, DK As Integer
        LX = Data_Pilecap_Table.Rows(0).Item("lx")
        LY = Data_Pilecap_Table.Rows(0).Item("ly")
        H = Data_Pilecap_Table.Rows(0).Item("h")
        DK = Data_Pilecap_Table.Rows(0).Item("pile_size")

        Dim list_M As ArrayList
        list_M = Tap_Hop_Coc_Theo_Mat_Cat(is_X_Section)
        Dim Num_Of_Pile As Integer
        Num_Of_Pile = list_M.Count
        For i As Integer = 1 To Num_Of_Pile
            Add_Pile_Section(Xo + list_M(i - 1), Yo - H, DK)
        Next
    End Sub

    ''' <summary>
    ''' Main layers, then mid bars, then typical bars. The last two return at once when their flag
    ''' is off.
    ''' </summary>
    Sub Draw_Section_Rebar(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Draw_Section_Rebar_Main_Ex(Xo, Yo, is_X_Section)
        Draw_Section_Rebar_Mid_Ex(Xo, Yo, is_X_Section)
        Draw_Section_Rebar_Typical_Ex(Xo, Yo, is_X_Section)
    End Sub

    ''' <summary>
    ''' Draws the bottom layer (and the top layer when flagged) in the section. The bars running
    ''' along the cut are drawn as a line or a U bar, the bars crossing it as dots, and each gets a
    ''' leader labelled with its mark and "%%c" (the AutoCAD diameter symbol), diameter and spacing.
    ''' </summary>
    Sub Draw_Section_Rebar_Main_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim Bend_Lenght As Integer
        Bend_Lenght = Data_Rebar_Table.Rows(0).Item("bend_lenght")

        Dim Phuong_Chinh As Integer
        Phuong_Chinh = Data_Pilecap_Table.Rows(0).Item("phuong_chinh")

        Dim LX As Integer, LY As Integer, H As Integer, DK As Integer
        LX = Data_Pilecap_Table.Rows(0).Item("lx")
        LY = Data_Pilecap_Table.Rows(0).Item("ly")
        H = Data_Pilecap_Table.Rows(0).Item("h")

        Dim basement_floor_thick As Integer
        basement_floor_thick = Data_Rebar_Table.Rows(0).Item("basement_floor_thick")

        Dim Is_Have_Top_Bar As Boolean
        Dim Is_Have_Mid_Bar As Boolean
        Dim Is_Have_Typical_Bar As Boolean
        Dim Is_Have_Basement_Floor As Boolean

        Is_Have_Top_Bar = Data_Rebar_Table.Rows(0).Item("is_have_top_bar")
        Is_Have_Mid_Bar = Data_Rebar_Table.Rows(0).Item("is_have_mid_bar")
        Is_Have_Typical_Bar = Data_Rebar_Table.Rows(0).Item("is_have_typical_bar")
        Is_Have_Basement_Floor = Data_Rebar_Table.Rows(0).Item("is_have_basement_floor")

        Dim FXB As Integer, AXB As Integer, SHXB As Integer
        Dim FYB As Integer, AYB As Integer, SHYB As Integer


        Dim FXT As Integer, AXT As Integer, SHXT As Integer
        Dim FYT As Integer, AYT As Integer, SHYT As Integer

        FXB = Data_Rebar_Table.Rows(0).Item("fxb")
        AXB = Data_Rebar_Table.Rows(0).Item("axb")
        SHXB = Data_Rebar_Table.Rows(0).Item("shxb")
        FYB = Data_Rebar_Table.Rows(0).Item("fyb")
        AYB = Data_Rebar_Table.Rows(0).Item("ayb")
        SHYB = Data_Rebar_Table.Rows(0).Item("shyb")

        FXT = Data_Rebar_Table.Rows(0).Item("fxt")
        AXT = Data_Rebar_Table.Rows(0).Item("axt")
        SHXT = Data_Rebar_Table.Rows(0).Item("shxt")
        FYT = Data_Rebar_Table.Rows(0).Item("fyt")
        AYT = Data_Rebar_Table.Rows(0).Item("ayt")
        SHYT = Data_Rebar_Table.Rows(0).Item("shyt")

        ' When True, the bar running along the cut is the lowest layer and the dots sit one layer
        ' above it. When False the order is reversed. It becomes False for an X cut with
        ' phuong_chinh 2 and for a Y cut with phuong_chinh 1.
        Dim Is_Phuong_Chinh_Y_Section As Boolean

        Is_Phuong_Chinh_Y_Section = True

        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(LX, LY)
            Trao_Doi_Gia_Tri2(FXB, FYB)
            Trao_Doi_Gia_Tri2(AXB, AYB)
            Trao_Doi_Gia_Tri2(SHXB, SHYB)

            Trao_Doi_Gia_Tri2(FXT, FYT)
            Trao_Doi_Gia_Tri2(AXT, AYT)
            Trao_Doi_Gia_Tri2(SHXT, SHYT)

            If Phuong_Chinh = 1 Then
                Is_Phuong_Chinh_Y_Section = False

            End If
        Else
            If Phuong_Chinh = 2 Then
                Is_Phuong_Chinh_Y_Section = False
            End If
        End If

        Dim Yaxis_X_Section1, Yaxis_X_Section2 As Decimal
        If Is_Phuong_Chinh_Y_Section = True Then
            ' Layer heights start 100 above the underside plus cover. With, say, SYS_Rebar_Ao 50,
            ' SYS_Rebar_Ao_2 20, Yo 0 and H 1200, the lower layer is at -1050 and the upper at
            ' -1030.
            Yaxis_X_Section1 = Yo - H + 100 + SYS_Rebar_Ao
            Yaxis_X_Section2 = Yaxis_X_Section1 + SYS_Rebar_Ao_2
        Else
            Yaxis_X_Section2 = Yo - H + 100 + SYS_Rebar_Ao
            Yaxis_X_Section1 = Yaxis_X_Section2 + SYS_Rebar_Ao_2
        End If


        '---------------X section-----------
        Dim Xaxis_X_Section1 As Decimal, Xaxis_X_Section2 As Decimal
        ' The horizontal bar is inset by cover at both ends. It is pulled in one more layer for
        ' top bars or a basement floor, and another for mid bars, so it sits inside every layer
        ' that wraps it.
        Xaxis_X_Section1 = Xo - LX / 2 + SYS_Rebar_Ao 'PL Left
        Xaxis_X_Section2 = Xo + LX / 2 - SYS_Rebar_Ao 'PL Right

        If Is_Have_Top_Bar = True Or Is_Have_Basement_Floor = True Then
            Xaxis_X_Section1 = Xaxis_X_Section1 + SYS_Rebar_Ao_2
            Xaxis_X_Section2 = Xaxis_X_Section2 - SYS_Rebar_Ao_2
        End If

        If Is_Have_Mid_Bar = True Then
            Xaxis_X_Section1 = Xaxis_X_Section1 + SYS_Rebar_Ao_2
            Xaxis_X_Section2 = Xaxis_X_Section2 - SYS_Rebar_Ao_2
        End If

        'Draw Rebar X lower
        If Is_Have_Top_Bar = False And Is_Have_Basement_Floor = False Then
            ' Straight only when there are no top bars and no basement floor. Otherwise it is a U
            ' bar with legs of Bend_Lenght turned up, matching the schedule's C_Type 1 and C_Type
            ' 8 choice.
            Add_Line2(Xaxis_X_Section1, Yaxis_X_Section1, Xaxis_X_Section2, Yaxis_X_Section1, "LA.TC")
        Else
            Add_U_Bar_with_Round(Xaxis_X_Section1, Yaxis_X_Section1 + Bend_Lenght, Xaxis_X_Section2 - Xaxis_X_Section1, Bend_Lenght, True)
        End If


        'Draw Column
        Dim SL As Integer
        ' Dots are centred on Xo, starting at Xo - (SL - 1) * AYB / 2. LX 2150 and AYB 200 give
        ' Math.Round(10) + 1 = 11 dots from Xo - 1000 to Xo + 1000. Math.Round rounds halves to
        ' even.
        SL = Math.Round((LX - 150) / AYB) + 1
        For i As Integer = 1 To SL
            Add_SNode2(Xo - ((SL - 1) * AYB) / 2 + (i - 1) * AYB, Yaxis_X_Section2)
        Next

        'Draw Leader
        Dim LEADER_Xstart, LEADER_Xmid, LEADER_Xend As Integer
        Dim LEADER_Y As Integer
        LEADER_Xstart = Xo - LX / 2 - 450
        ' The first leader drops onto the second and third dots. The second leader, 125 lower,
        ' lands midway between them on the bar line. All of these are Integer, so positions are
        ' rounded.
        LEADER_Xmid = Xo - ((SL - 1) * AYB) / 2 + AYB
        LEADER_Xend = LEADER_Xmid + AYB
        LEADER_Y = Yo - H - 100 - kc_duongtron
        Dim LEADER_Y1 As Integer
        LEADER_Y1 = LEADER_Y - 125
        'Draw Rebar
        Add_SoThep2(LEADER_Xstart - kc_duongtron, LEADER_Y, SHYB)
        Dim RebarLabel As String
        RebarLabel = "%%c" & FYB & SYS_Rebar_ASymbol & AYB
        Add_Text_L_SMText2(LEADER_Xstart + 25, LEADER_Y + 20, RebarLabel)
        'Line
        Add_Line2(LEADER_Xstart, LEADER_Y, LEADER_Xend, LEADER_Y, "LA.KHAC")
        'MidLine
        Add_Line2(LEADER_Xmid, LEADER_Y, LEADER_Xmid, Yaxis_X_Section2, "LA.KHAC")
        'EndLine
        Add_Line2(LEADER_Xend, LEADER_Y, LEADER_Xend, Yaxis_X_Section2, "LA.KHAC")

        '-------------------
        Add_SoThep2(LEADER_Xstart - kc_duongtron, LEADER_Y1, SHXB)
        RebarLabel = "%%c" & FXB & SYS_Rebar_ASymbol & AXB
        Add_Text_L_SMText2(LEADER_Xstart + 25, LEADER_Y1 + 20, RebarLabel)
        'Line
        Add_Line2(LEADER_Xstart, LEADER_Y1, LEADER_Xmid / 2 + LEADER_Xend / 2, LEADER_Y1, "LA.KHAC")
        'MidLine
        Add_Line2(LEADER_Xmid / 2 + LEADER_Xend / 2, LEADER_Y1, LEADER_Xmid / 2 + LEADER_Xend / 2, Yaxis_X_Section1, "LA.KHAC")
        'EndLine
        Add_Stick2(LEADER_Xmid / 2 + LEADER_Xend / 2, Yaxis_X_Section1)

        If Is_Have_Top_Bar = True Then
            ' The top layers mirror the bottom ones under the top face: cover below Yo, then one
            ' layer further down, with the order following the same flag as the bottom.
            If Is_Phuong_Chinh_Y_Section = True Then
                Yaxis_X_Section1 = Yo - SYS_Rebar_Ao
                Yaxis_X_Section2 = Yaxis_X_Section1 - SYS_Rebar_Ao_2
            Else
                Yaxis_X_Section2 = Yo - SYS_Rebar_Ao
                Yaxis_X_Section1 = Yaxis_X_Section2 - SYS_Rebar_Ao_2
            End If

            Xaxis_X_Section1 = Xo - LX / 2 + SYS_Rebar_Ao 'PL Left
            Xaxis_X_Section2 = Xo + LX / 2 - SYS_Rebar_Ao 'PL Right

            If Is_Have_Mid_Bar = True Then
                Xaxis_X_Section1 = Xaxis_X_Section1 + SYS_Rebar_Ao_2
                Xaxis_X_Section2 = Xaxis_X_Section2 - SYS_Rebar_Ao_2
            End If

            'Draw Rebar X upper
            Dim Bend_Lenght_Bar As Integer
            ' The top U bar's legs run down to just above the bottom layers. They are shortened by
            ' two more layer steps when the layer order is reversed.
            Bend_Lenght_Bar = H - 100 - (2 * SYS_Rebar_Ao)
            If Is_Phuong_Chinh_Y_Section = False Then
                Bend_Lenght_Bar = H - 100 - (2 * SYS_Rebar_Ao) - (2 * SYS_Rebar_Ao_2)
            End If
            Add_U_Bar_with_Round(Xaxis_X_Section1, Yaxis_X_Section1, Xaxis_X_Section2 - Xaxis_X_Section1, Bend_Lenght_Bar, False)

            'Draw Column
            Dim SL1 As Integer
            ' Dot count and centring follow the bottom layer but use the top spacing AYT.
            SL1 = Math.Round((LX - 150) / AYT) + 1
            For i As Integer = 1 To SL1
                Add_SNode2(Xo - ((SL1 - 1) * AYT) / 2 + (i - 1) * AYT, Yaxis_X_Section2)
            Next

            'Draw Leader
            Dim LEADER_Xstart1, LEADER_Xmid1, LEADER_Xend1 As Integer
            Dim LEADER_Y1_1 As Integer
            LEADER_Xstart1 = Xo - LX / 2 - 450
            LEADER_Xmid1 = Xo - ((SL1 - 1) * AYT) / 2 + AYT
            LEADER_Xend1 = LEADER_Xmid1 + AYT
            LEADER_Y1_1 = Yo + kc_duongtron
            Dim LEADER_Y1_2 As Integer
            LEADER_Y1_2 = LEADER_Y1_1 + 125
            'Draw Rebar
            Add_SoThep2(LEADER_Xstart1 - kc_duongtron, LEADER_Y1_1, SHYT)
            RebarLabel = "%%c" & FYT & SYS_Rebar_ASymbol & AYT
            Add_Text_L_SMText2(LEADER_Xstart1 + 25, LEADER_Y1_1 + 20, RebarLabel)
            'Line
            Add_Line2(LEADER_Xstart1, LEADER_Y1_1, LEADER_Xend1, LEADER_Y1_1, "LA.KHAC")
            'MidLine
            Add_Line2(LEADER_Xmid1, LEADER_Y1_1, LEADER_Xmid1, Yaxis_X_Section2, "LA.KHAC")
            'EndLine
            Add_Line2(LEADER_Xend1, LEADER_Y1_1, LEADER_Xend1, Yaxis_X_Section2, "LA.KHAC")

            '-------------------
            Add_SoThep2(LEADER_Xstart1 - kc_duongtron, LEADER_Y1_2, SHXT)
            RebarLabel = "%%c" & FXT & SYS_Rebar_ASymbol & AXT
            Add_Text_L_SMText2(LEADER_Xstart1 + 25, LEADER_Y1_2 + 20, RebarLabel)
            'Line
            Add_Line2(LEADER_Xstart1, LEADER_Y1_2, LEADER_Xmid1 / 2 + LEADER_Xend1 / 2, LEADER_Y1_2, "LA.KHAC")
            'MidLine
            Add_Line2(LEADER_Xmid1 / 2 + LEADER_Xend1 / 2, LEADER_Y1_2, LEADER_Xmid1 / 2 + LEADER_Xend1 / 2, Yaxis_X_Section1, "LA.KHAC")
            'EndLine
            Add_Stick2(LEADER_Xmid1 / 2 + LEADER_Xend1 / 2, Yaxis_X_Section1)
        End If

        If (Is_Have_Basement_Floor = True) Then
            ' The basement leader starts 575 left of the cap edge and turns down 150 inside it,
            ' ticking the top bar 30 below Yo and the bottom bar 30 above the floor's underside.
            LEADER_Xstart = Xo - LX / 2 - 450 - 125
            LEADER_Xmid = Xo - LX / 2 + 150
            LEADER_Y = Yo + kc_duongtron
            Dim Lead_Y1 As Integer
            Lead_Y1 = Yo - basement_floor_thick + 30
            'Draw Leader
            RebarLabel = "THÉP SÀN TẦNG HẦM"
            Add_Text_L_SMText2(LEADER_Xstart, LEADER_Y + 20, RebarLabel)
            Add_Line2(LEADER_Xstart, LEADER_Y, LEADER_Xmid, LEADER_Y, "LA.KHAC")
            Add_Line2(LEADER_Xmid, LEADER_Y, LEADER_Xmid, Lead_Y1, "LA.KHAC")
            'EndLine
            Add_Stick2(LEADER_Xmid, Yo - 30)

            Add_Stick2(LEADER_Xmid, Lead_Y1)
        End If
    End Sub

    ''' <summary>
    ''' Draws the mid-bar rows as dots at both ends of the section, inset by cover, with one leader
    ''' on the left labelled with SHM.
    ''' </summary>
    Sub Draw_Section_Rebar_Mid_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim Phuong_Chinh As Integer
        Phuong_Chinh = Data_Pilecap_Table.Rows(0).Item("phuong_chinh")


        Dim Is_Have_Mid_Bar As Boolean
        Is_Have_Mid_Bar = Data_Rebar_Table.Rows(0).Item("is_have_mid_bar")

        If Is_Have_Mid_Bar = False Then
            Exit Sub
        End If

        Dim Is_Have_Basement_Floor As Boolean
        Is_Have_Basement_Floor = Data_Rebar_Table.Rows(0).Item("is_have_basement_floor")

        Dim LX As Integer, LY As Integer, H As Integer, DK As Integer
        LX = Data_Pilecap_Table.Rows(0).Item("lx")
        LY = Data_Pilecap_Table.Rows(0).Item("ly")
        H = Data_Pilecap_Table.Rows(0).Item("h")

        Dim basement_floor_thick As Integer = 0
        If Is_Have_Basement_Floor Then
            basement_floor_thick = Data_Rebar_Table.Rows(0).Item("basement_floor_thick")
        End If

        Dim FM As Integer, AM As Integer, SHM As Integer
        FM = Data_Rebar_Table.Rows(0).Item("fm")
        AM = Data_Rebar_Table.Rows(0).Item("am")
        SHM = Data_Rebar_Table.Rows(0).Item("shm")

        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(LX, LY)
        End If

        Dim X_S1 As Integer, X_S2 As Integer, Y1_X_S As Integer
        X_S1 = Xo - LX / 2 + SYS_Rebar_Ao
        X_S2 = Xo + LX / 2 - SYS_Rebar_Ao
        Dim SL As Integer
        ' Rows are centred in the depth below the basement floor. H 1200, no basement and AM 275
        ' give Math.Round(4) - 1 = 3 rows. The top row sits at Yo - 550 + 275 plus one layer step,
        ' and each row is AM lower.
        SL = Math.Round((H - 100 - basement_floor_thick) / AM) - 1
        Y1_X_S = Yo - basement_floor_thick - (H - 100 - basement_floor_thick) / 2 + (SL - 1) / 2 * AM + SYS_Rebar_Ao_2

        'Draw Column
        For i As Integer = 1 To SL
            Add_SNode2(X_S1, Y1_X_S - (i - 1) * AM)
            Add_SNode2(X_S2, Y1_X_S - (i - 1) * AM)
        Next

        'Draw Leader
        Dim LEADER_Xstart, LEADER_Y As Integer
        LEADER_Xstart = Xo - LX / 2 - 450
        LEADER_Y = Y1_X_S
        'Draw Rebar
        Add_SoThep2(LEADER_Xstart - kc_duongtron, LEADER_Y, SHM)
        Dim RebarLabel As String
        RebarLabel = "%%c" & FM & SYS_Rebar_ASymbol & AM
        ' With a single row, the spacing is meaningless, so the label shows only the diameter.
        If SL = 1 Then RebarLabel = "%%c" & FM
        Add_Text_L_SMText2(LEADER_Xstart + 25, LEADER_Y + 20, RebarLabel)
        'Line
        Add_Line2(LEADER_Xstart, LEADER_Y, X_S1 - 30, LEADER_Y, "LA.KHAC")
        Add_Circle2c(X_S1, LEADER_Y, 30, "LA.KHAC")
    End Sub

    ''' <summary>
    ''' Draws the typical bars: vertical bars across the section, rows of horizontal U bars with
    ''' dots for the bars crossing the cut, leaders for the sht, sht2 and sht3 marks, and for a
    ''' basement floor the side L bars with the sht4 leader.
    ''' </summary>
    Sub Draw_Section_Rebar_Typical_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim Phuong_Chinh As Integer
        Phuong_Chinh = Data_Pilecap_Table.Rows(0).Item("phuong_chinh")

        Dim Is_Have_Typical_Bar As Boolean
        Dim Is_Have_Mid_Bar As Boolean
        Dim Is_Have_Basement_Floor As Boolean

        Is_Have_Typical_Bar = Data_Rebar_Table.Rows(0).Item("is_have_typical_bar")
        Is_Have_Mid_Bar = Data_Rebar_Table.Rows(0).Item("is_have_mid_bar")
        Is_Have_Basement_Floor = Data_Rebar_Table.Rows(0).Item("is_have_basement_floor")

        If Is_Have_Typical_Bar = False Then
            Exit Sub
        End If

        Dim LX As Integer, LY As Integer, H As Integer, DK As Integer
        LX = Data_Pilecap_Table.Rows(0).Item("lx")
        LY = Data_Pilecap_Table.Rows(0).Item("ly")
        H = Data_Pilecap_Table.Rows(0).Item("h")

        Dim basement_floor_thick As Integer = 0
        If Is_Have_Basement_Floor = True Then
            basement_floor_thick = Data_Rebar_Table.Rows(0).Item("basement_floor_thick")
        End If

        Dim AXB As Integer, AYB As Integer
        AXB = Data_Rebar_Table.Rows(0).Item("axb")
        AYB = Data_Rebar_Table.Rows(0).Item("ayb")

        Dim FT As Integer, AT As Integer, SHT As Integer
        FT = Data_Rebar_Table.Rows(0).Item("ft")
        AT = Data_Rebar_Table.Rows(0).Item("at")
        SHT = Data_Rebar_Table.Rows(0).Item("sht")

        Dim SHT2 As Integer, SHT3 As Integer, SHT4 As Integer
        SHT2 = Data_Rebar_Table.Rows(0).Item("sht2")
        SHT3 = Data_Rebar_Table.Rows(0).Item("sht3")
        SHT4 = Data_Rebar_Table.Rows(0).Item("sht4")

        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(LX, LY)
            ' For a Y cut, sht2 and sht3 go through Trao_Doi_Gia_Tri2 along with LX and LY, so the
            ' horizontal bars are labelled with the entry for the direction seen in this cut.
            Trao_Doi_Gia_Tri2(SHT2, SHT3)
        End If

        Dim X_S1 As Integer, X_S2 As Integer, Y1_X_S As Integer, Y2_X_S As Integer
        X_S1 = Xo - LX / 2 + SYS_Rebar_Ao
        X_S2 = Xo + LX / 2 - SYS_Rebar_Ao

        ' The vertical bars span between the top and bottom mesh, inset two layer steps from each
        ' so they sit inside the main bars.
        Y1_X_S = Yo - SYS_Rebar_Ao - (2 * SYS_Rebar_Ao_2)
        Y2_X_S = Yo - H + 100 + SYS_Rebar_Ao + (2 * SYS_Rebar_Ao_2)

        Dim SL1, SL2, SL3, SL4 As Integer
        ' Assigning to Integer rounds. LX 2100, cover 50 and AT 500 give 2000 / 500 = 4 bars,
        ' centred on Xo at ±250 and ±750.
        SL1 = (X_S2 - X_S1) / AT
        SL2 = (H - 100 - basement_floor_thick) / AT
        'Draw Column
        For i As Integer = 1 To SL1
            Add_Typical_Bar(Xo - ((SL1 - 1) * AT) / 2 + ((i - 1) * AT), Y1_X_S, Y2_X_S)
        Next

        Dim LX_Xstart, LX_Xmid As Integer
        ' The leader for the vertical bars ends on the first bar, starting 375 left of it plus
        ' half the hook length.
        LX_Xstart = Xo - ((SL1 - 1) * AT) / 2 - SYS_Rebar_Doan_Be_Moc_Draw / 2 - 375
        LX_Xmid = LX_Xstart + 375

        Dim LX_Y As Integer
        LX_Y = Y1_X_S / 2 + Y2_X_S / 2
        'Draw Rebar
        Add_SoThep2(LX_Xstart - kc_duongtron, LX_Y, SHT)
        Dim RebarLabel As String
        RebarLabel = "%%c" & FT
        Add_Text_M_SMText2(LX_Xstart + 175, LX_Y + 20, RebarLabel)
        RebarLabel = SYS_Rebar_ASymbol & AT & "x" & AT
        Add_Text_M_SMText2(LX_Xstart + 175, LX_Y - 90, RebarLabel)
        'Line
        Add_Line2(LX_Xstart, LX_Y, LX_Xmid, LX_Y, "LA.KHAC")
        Add_Stick2(LX_Xmid, LX_Y)

        For j As Integer = 1 To SL2
            Dim Y3_X_S As Decimal
            ' Row j is AT below the previous one, with the whole group centred in the depth below
            ' the basement floor, like the mid bars.
            Y3_X_S = Yo - basement_floor_thick - (H - 100 - basement_floor_thick) / 2 + (SL2 - 1) / 2 * AT - (j - 1) * AT
            Add_U_Bar(Xo - LX / 2 + SYS_Rebar_Ao - SYS_Rebar_Ao_2, Y3_X_S, LX - 2 * SYS_Rebar_Ao + (2 * SYS_Rebar_Ao_2), SYS_Rebar_Doan_Be_Moc_Draw, False)
            'Draw Column
            For i As Integer = 1 To SL1
                Dim XX_S1 As Decimal
                XX_S1 = Xo - ((SL1 - 1) * AT) / 2 + ((i - 1) * AT)
                ' Crossing bars are drawn as dots beside each vertical bar, shifted by half the
                ' hook length and one layer step.
                Add_SNode2(XX_S1 - SYS_Rebar_Doan_Be_Moc_Draw / 2 - SYS_Rebar_Ao_2, Y3_X_S + SYS_Rebar_Ao_2)
            Next
        Next

        ' The leader for the horizontal rows sits three quarters of the way across and points down
        ' 150 onto the top row.
        LX_Xstart = X_S1 * 1 / 4 + X_S2 * 3 / 4 - 375
        LX_Xmid = LX_Xstart + 375
        LX_Y = (Yo - basement_floor_thick) - (H - 100 - basement_floor_thick) / 2 + (SL2 - 1) / 2 * AT + 150
        'Draw Rebar
        Add_SoThep2(LX_Xstart - kc_duongtron, LX_Y, SHT2)
        RebarLabel = "%%c" & FT
        Add_Text_M_SMText2(LX_Xstart + 175, LX_Y + 20, RebarLabel)
        RebarLabel = SYS_Rebar_ASymbol & AT & "x" & AT
        Add_Text_M_SMText2(LX_Xstart + 175, LX_Y - 90, RebarLabel)
        'Line
        Add_Line2(LX_Xstart, LX_Y, LX_Xmid, LX_Y, "LA.KHAC")
        Add_Line2(LX_Xmid, LX_Y, LX_Xmid, LX_Y - 150, "LA.KHAC")
        Add_Stick2(LX_Xmid, LX_Y - 150)

        'Draw Rebar 3
        LX_Xstart = Xo - ((SL1 - 1) * AT) / 2 - SYS_Rebar_Doan_Be_Moc_Draw / 2 - SYS_Rebar_Ao_2 - 375
        LX_Xmid = LX_Xstart + 375
        ' The two SYS_Rebar_Ao_2 terms cancel. This leader starts at the same height as the
        ' previous one but left of the first vertical bar, and ends in a small circle on a dot.
        LX_Y = (Yo - basement_floor_thick) - (H - 100 - basement_floor_thick) / 2 + (SL2 - 1) / 2 * AT + SYS_Rebar_Ao_2 + 150 - SYS_Rebar_Ao_2
        Add_SoThep2(LX_Xstart - kc_duongtron, LX_Y, SHT3)
        RebarLabel = "%%c" & FT
        Add_Text_M_SMText2(LX_Xstart + 175, LX_Y + 20, RebarLabel)
        RebarLabel = SYS_Rebar_ASymbol & AT & "x" & AT
        Add_Text_M_SMText2(LX_Xstart + 175, LX_Y - 90, RebarLabel)
        'Line
        Add_Line2(LX_Xstart, LX_Y, LX_Xmid, LX_Y, "LA.KHAC")
        Add_Line2(LX_Xmid, LX_Y, LX_Xmid, LX_Y - 150 + SYS_Rebar_Ao_2 + 30, "LA.KHAC")
        Add_Circle2c(LX_Xmid, LX_Y - 150 + SYS_Rebar_Ao_2, 30, "LA.KHAC")

        ' With a basement floor, L bars run down each side from the top mesh. They are inset one
        ' extra layer step when mid bars are present, and their hooks point inward.
        If Is_Have_Basement_Floor = True Then
            Dim X3_X_S As Integer
            X3_X_S = Xo - LX / 2 + SYS_Rebar_Ao
            If Is_Have_Mid_Bar = True Then X3_X_S = X3_X_S + SYS_Rebar_Ao_2
            Y1_X_S = Yo - SYS_Rebar_Ao - (2 * SYS_Rebar_Ao_2)
            Dim Bend_Lenght_Y_Bar, Bar_Lenght_Y_Bar As Integer
            Bend_Lenght_Y_Bar = SYS_Rebar_Doan_Be_Moc_Draw
            Bar_Lenght_Y_Bar = H - 100 - (2 * SYS_Rebar_Ao) - (2 * SYS_Rebar_Ao_2)
            Add_L_Bar(X3_X_S, Y1_X_S, Bend_Lenght_Y_Bar, -Bar_Lenght_Y_Bar)

            X3_X_S = Xo + LX / 2 - SYS_Rebar_Ao
            If Is_Have_Mid_Bar = True Then X3_X_S = X3_X_S - SYS_Rebar_Ao_2
            Add_L_Bar(X3_X_S, Y1_X_S, -Bend_Lenght_Y_Bar, -Bar_Lenght_Y_Bar)

            Dim LEADER2_Xstart As Integer '-Draw Rebar 4
            LEADER2_Xstart = Xo - LX / 2 - 450
            Dim LEADER2_Xmid As Integer
            LEADER2_Xmid = Xo - LX / 2 + SYS_Rebar_Ao
            If Is_Have_Mid_Bar = True Then LEADER2_Xmid = LEADER2_Xmid + SYS_Rebar_Ao_2
            Dim LEADER2_Y As Integer
            LEADER2_Y = Yo - basement_floor_thick / 2
            'Draw Rebar
            Add_SoThep2(LEADER2_Xstart - kc_duongtron, LEADER2_Y, SHT4)
            ' The label uses the bottom X spacing, adding the Y spacing in brackets only when the
            ' two differ.
            RebarLabel = "%%c" & FT & SYS_Rebar_ASymbol & AXB
            Add_Text_L_SMText2(LEADER2_Xstart + 25, LEADER2_Y + 20, RebarLabel)
            If AXB <> AYB Then
                RebarLabel = "(" & SYS_Rebar_ASymbol & AYB & ")"
                Add_Text_L_SMText2(LEADER2_Xstart + 25, LEADER2_Y - 95, RebarLabel)
            End If

            'Line
            Add_Line2(LEADER2_Xstart, LEADER2_Y, LEADER2_Xmid, LEADER2_Y, "LA.KHAC")
            'EndLine
            Add_Stick2(LEADER2_Xmid, LEADER2_Y)
        End If
    End Sub

    ''' <summary>
    ''' Each column in the cut gets its bars drawn by Add_Column_Rebar from the full column row and
    ''' the cut flag, at the same Xo and top face Yo.
    ''' </summary>
    Sub Draw_Section_Column_Rebar_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim list_M As ArrayList
        list_M = Tap_Hop_Cot_Theo_Mat_Cat(is_X_Section)
        For Each c_index As Integer In list_M
            Dim r As Data.DataRow
            r = Data_Column_Table.Select("id=" & c_index)(0)
            Add_Column_Rebar(Xo, Yo, r, is_X_Section)
        Next
    End Sub

    ''' <summary>
    ''' Dimensions the section: pile positions 350 below the underside, the lean concrete overhangs,
    ''' the overall width, the vertical build-up on the right, and the bar projection of the last
    ''' column above the top face. It then adds the elevation marker and the title.
    ''' </summary>
    Sub Draw_Section_DIM(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim LX As Integer, LY As Integer, H As Integer
        Dim DK As Integer
        LX = Data_Pilecap_Table.Rows(0).Item("lx")
        LY = Data_Pilecap_Table.Rows(0).Item("ly")
        H = Data_Pilecap_Table.Rows(0).Item("h")

        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(LX, LY)
        End If


        Dim list_M As ArrayList
        list_M = Tap_Hop_Coc_Theo_Mat_Cat(is_X_Section)

        'Danh rang buoc:DimX
        Dim DimOffsetY0 As Decimal
        DimOffsetY0 = 350
        Dim Ym As Decimal, Xm As Decimal
        Ym = Yo - H - DimOffsetY0
        ' A single pile gets two dimensions, from the pile to each edge. Otherwise the chain runs
        ' from the left edge through each pile to the right edge. LX 2000 with piles at -600 and
        ' 600 gives 400, 1200 and 400. With no piles, only the rows below are drawn.
        If list_M.Count = 1 Then
            Xm = Xo + list_M(0)
            Add_DimX2(Xm, Xo - LX / 2, Ym, -SYS_D_DimFoot12)
            Add_DimX2(Xm, Xo + LX / 2, Ym, -SYS_D_DimFoot12)
        Else
            For i As Integer = 1 To list_M.Count
                If i = 1 Then
                    Dim ii1, ii2 As Decimal
                    ii1 = Xo + list_M(i - 1)
                    ii2 = Xo + list_M(i)
                    Add_DimX2(Xo - LX / 2, ii1, Ym, -SYS_D_DimFoot12)
                    Add_DimX2(ii1, ii2, Ym, -SYS_D_DimFoot12)
                ElseIf i = list_M.Count Then
                    Dim i1 As Decimal
                    i1 = Xo + list_M(i - 1)
                    Add_DimX2(i1, Xo + LX / 2, Ym, -SYS_D_DimFoot12)
                Else
                    Dim ii1, ii2 As Decimal
                    ii1 = Xo + list_M(i - 1)
                    ii2 = Xo + list_M(i)
                    Add_DimX2(ii1, ii2, Ym, -SYS_D_DimFoot12)
                End If
            Next
        End If


        '----------Total Break dim-----------------
        Add_DimX2(Xo - LX / 2 - 100, Xo - LX / 2, Ym, -SYS_D_DimFoot12)
        ' 100 overhangs of the lean concrete on both sides, on the inner row. The full cap width
        ' goes on the outer row.
        Add_DimX2(Xo + LX / 2, Xo + LX / 2 + 100, Ym, -SYS_D_DimFoot12)

        Add_DimX2(Xo - LX / 2, Xo + LX / 2, Ym, -2 * SYS_D_DimFoot12)

        Dim DrawText As String
        DrawText = "%%uMẶT CẮT 1-1"
        Add_Text_M_BIGText_with_Layer_WFactor2(Xo, Ym - 2 * SYS_D_DimFoot12 - 300, DrawText, "LA.TEXT")

        Dim Xm2 As Decimal
        Xm2 = Xo + LX / 2 + 150
        Add_DimY2(Xm2, Yo - H - 100, Yo - H, SYS_D_DimFoot12)
        Add_DimY2(Xm2, Yo - H, Yo - H + 100, SYS_D_DimFoot12)
        Add_DimY2(Xm2, Yo - H + 100, Yo, SYS_D_DimFoot12)
        Add_DimY2(Xm2, Yo - H, Yo, 2 * SYS_D_DimFoot12)


        '-------DimY Column Top-----------------------------
        Dim list_Column_id As ArrayList
        list_Column_id = Tap_Hop_Cot_Theo_Mat_Cat(is_X_Section)

        Dim Column_index As Integer
        ' Takes the last column id in the cut for the projection dimensions.
        Column_index = list_Column_id(list_Column_id.Count - 1)

        Dim r As Data.DataRow
        r = Data_Column_Table.Select("id=" & Column_index)(0)

        Dim Is_Lap_At_Bottom As Boolean
        Dim Lap_Lenght As Integer
        Dim Ht As Integer
        Dim EL As Decimal

        Is_Lap_At_Bottom = Data_Pilecap_Table.Rows(0).Item("is_lap_at_bottom")
        Lap_Lenght = Data_Pilecap_Table.Rows(0).Item("lap_lenght")
        Ht = Data_Pilecap_Table.Rows(0).Item("ht")
        EL = Data_Pilecap_Table.Rows(0).Item("el")

        Dim c_Is_Single As Integer
        Dim c_F1 As Integer
        Dim c_SH1 As Integer
        Dim c_F2 As Integer
        Dim c_SH2 As Integer

        c_Is_Single = r.Item("is_single")
        c_F1 = r.Item("f1")
        c_SH1 = r.Item("sh1")
        c_F2 = r.Item("f2")
        c_SH2 = r.Item("sh2")

        Dim c_sh1_B_down As Integer
        Dim c_sh2_B_Up As Integer

        ' Same projection formula as Draw_Main and the schedule routine. It must stay in step with
        ' them or the dimensions will disagree with the scheduled bar lengths.
        c_sh1_B_down = Lap_Lenght * c_F1
        c_sh2_B_Up = 2 * Lap_Lenght * c_F1

        If Is_Lap_At_Bottom = False Then
            c_sh1_B_down = Ht / 2 - 5 * c_F1
            c_sh2_B_Up = Ht / 2 + (Lap_Lenght + 5) * c_F1
        End If

        ' A single group gets one dimension on the outer row. Two groups get both stacked
        ' projections on the inner row and their total on the outer row.
        If c_Is_Single = -1 Then
            Add_DimY2(Xm2, Yo, Yo + c_sh1_B_down, 2 * SYS_D_DimFoot12)

        Else
            Add_DimY2(Xm2, Yo, Yo + c_sh1_B_down, SYS_D_DimFoot12)
            Add_DimY2(Xm2, Yo + c_sh1_B_down, Yo + c_sh2_B_Up, SYS_D_DimFoot12)
            Add_DimY2(Xm2, Yo, Yo + c_sh2_B_Up, 2 * SYS_D_DimFoot12)
        End If

        ' The elevation marker sits at the top face, beyond both dimension rows, showing the cap's
        ' el value.
        Add_CosCD2(Xm2 + 2 * SYS_D_DimFoot12 + 50, Yo, EL)
    End Sub
    ''' <summary>
    ''' Stacks one section per column in the cut downward from (Xo, Yo), each placed cy + 1200 below
    ''' the previous one, so cy 400 puts the second at Yo - 1600. The index is incremented before
    ''' use, so numbering starts at 2, matching the labels drawn in Draw_Section_Border.
    ''' </summary>
    Sub Draw_Column_Section(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim list_M As ArrayList
        list_M = Tap_Hop_Cot_Theo_Mat_Cat(is_X_Section)

        Dim i As Integer
        Dim Yo_New As Decimal
        Yo_New = Yo
        i = 1
        For Each c_index As Integer In list_M
            i = i + 1
            Dim r As Data.DataRow
            r = Data_Column_Table.Select("id=" & c_index)(0)
            Add_Column_Section(Xo, Yo_New, r, i)
            Yo_New = Yo_New - r.Item("cy") - 1200
        Next

    End Sub

End Module
