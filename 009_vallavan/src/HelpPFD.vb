''' <summary>
''' Builds a pile-cap drawing in AutoCAD from the single rows of Data_Pilecap_Table and
''' Data_Rebar_Table and from all rows of Data_Column_Table and Data_Pile_Table. Draw_Main is the
''' entry point: it first fills the bar schedule, which writes each bar's schedule number back into
''' the rebar and column rows. It then draws the plan centred on (Xo, Yo), a cross-section placed
''' below the plan, and column sections to the right of that cross-section. The plan and section
''' routines read the written-back numbers as bar labels, so the schedule has to be built before any
''' of them run. For a cut along Y, the section routines pass paired X/Y values through
''' Trao_Doi_Gia_Tri2 before laying out geometry.
''' </summary>
Module HelpPFD
    Public Sub Draw_Main(ByVal Xo As Decimal, ByVal Yo As Decimal)
        ' A run-time error resumes at the next statement here, including one raised inside a
        ' called drawing routine that has no handler of its own. A failing step therefore abandons
        ' the rest of that routine, but the later parts of the drawing are still attempted.
        On Error Resume Next
        'Draw Plan-----------------
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        ' The schedule writes bar numbers into shxb, shyb, shxt, shyt, shm and sht to sht4 of the
        ' rebar row, and into sh1, sh2 and sh3 of each column row. The plan and section routines
        ' read those fields as labels, so calling them first would show whatever numbers the rows
        ' held before.
        Draw_Tap_Hop_Thong_Ke_Cot_Thep() 'Phai goi truoc Draw_Plan_Rebar
        ' The schedule table is placed lx plus 3000 to the left of the plan centre, which keeps it
        ' clear of the plan's left edge at Xo - lx / 2.
        Draw_Thong_Ke2(New Autodesk.AutoCAD.Geometry.Point3d(Xo - lx - 3000, Yo, 0))
        ' When True the cut runs along X and the plan marks its ends left and right; when False
        ' the section routines re-pair X and Y values through Trao_Doi_Gia_Tri2 and the plan marks
        ' the cut above and below.
        Dim is_X_Section As Boolean = Data_Pilecap_Table.Rows(0)("is_X_section")
        Draw_Plan_Border(Xo, Yo, is_X_Section)
        Draw_Plan_Pile(Xo, Yo)
        Draw_Plan_Rebar(Xo, Yo)
        Draw_Plan_Column(Xo, Yo)
        Draw_Plan_DIM(Xo, Yo)
        'Draw Section--------------
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim h As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim is_lap_at_bottom As Boolean = Data_Pilecap_Table.Rows(0)("is_lap_at_bottom")
        Dim lap_lenght As Integer = Data_Pilecap_Table.Rows(0)("lap_lenght")
        Dim ht As Integer = Data_Pilecap_Table.Rows(0)("ht")
        ' Tallest projection of column bars above the cap top over all columns; it pushes the
        ' section far enough below the plan for those bars to fit.
        Dim maxyextend As Integer = 0
        For Each drc As DataRow In Data_Column_Table.Rows
            Dim is_single As Integer = drc("is_single")
            Dim f1 As Integer = drc("f1")
            Dim f2 As Integer = drc("f2")
            ' With the lap at the bottom, starter bars project lap_lenght times the diameter, and
            ' the second set projects twice that. Example: lap_lenght 30 and f1 20 give ld1 600
            ' and ld2 1200.
            Dim ld1 As Integer = lap_lenght * f1
            Dim ld2 As Integer = 2 * lap_lenght * f1
            ' Otherwise the lap is measured from mid-height of ht. Example: ht 3000, f1 20 and
            ' lap_lenght 30 give ld1 = 1500 - 100 = 1400 and ld2 = 1500 + 35 * 20 = 2200. The same
            ' formulas appear in the schedule and in Draw_Section_DIM, so changing one without the
            ' others puts lengths, dimensions and layout out of step.
            If is_lap_at_bottom = False Then
                ld1 = ht / 2 - 5 * f1
                ld2 = ht / 2 + (lap_lenght + 5) * f1
            End If
            ' An is_single of -1 means only the first bar set exists, so only ld1 counts; any
            ' other value brings in the longer ld2.
            If is_single = -1 Then
                maxyextend = Math.Max(maxyextend, ld1)
            Else
                maxyextend = Math.Max(maxyextend, ld2)
            End If
        Next
        ' The section's top face sits below the plan's bottom edge by the bar projection plus a
        ' 1500 gap. Example: ly 2000 and maxyextend 1200 give newYo = Yo - 1000 - 1200 - 1500 = Yo
        ' - 3700.
        Dim newYo As Decimal = Yo - ly / 2 - maxyextend - 1500
        ' Every section routine takes newYo as the level of the cap's top face, with the cap body
        ' between newYo - h and newYo.
        Draw_Section_Border(Xo, newYo, is_X_Section)
        Draw_Section_Pile(Xo, newYo, is_X_Section)
        Draw_Section_Rebar(Xo, newYo, is_X_Section)
        Draw_Section_Column_Rebar_Ex(Xo, newYo, is_X_Section)
        Draw_Section_DIM(Xo, newYo, is_X_Section)
        'drawing column in right longtitudial--------------
        Dim drc0 As DataRow = Data_Column_Table.Select("", "cx DESC")(0)
        ' For a Y cut, lx goes through Trao_Doi_Gia_Tri2 with ly before it sets the offset, the
        ' same pairing the section routines use.
        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(lx, ly)
        End If
        ' Column sections start 1750 plus half the widest cx beyond the section's right edge at Xo
        ' + lx / 2, level with the section top.
        Draw_Column_Section(Xo + lx / 2 + 1750 + drc0("cx") / 2, newYo, is_X_Section)
    End Sub

    ''' <summary>
    ''' Fills TK_List2 from index 1. Entry 1 is the cap header, carrying the label and SoLuongDai;
    ''' every later entry is one bar type with B_Name = TK_Num2 - 1, so bar numbers run 1, 2, 3 in
    ''' the order the entries are added. After each entry its number is stored in the matching field
    ''' of the rebar row or of the column row being processed, which is how the drawings show the
    ''' schedule's numbers. TK_Num2 is reset on every call, so calling again rebuilds the list from
    ''' the start.
    ''' </summary>
    Public Sub Draw_Tap_Hop_Thong_Ke_Cot_Thep()
        Dim drc As DataRow = Data_Rebar_Table.Rows(0)
        Dim is_have_top_bar As Boolean = drc("is_have_top_bar")
        Dim is_have_mid_bar As Boolean = drc("is_have_mid_bar")
        Dim is_have_typical_bar As Boolean = drc("is_have_typical_bar")
        Dim is_have_basement_floor As Boolean = drc("is_have_basement_floor")
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim h As Integer = Data_Pilecap_Table.Rows(0)("h")
        ' Without a basement floor the thickness stays 0, so the mid and typical depth formulas
        ' below use the full h - 100 or h - 200.
        Dim basement_floor_thick As Integer = 0
        If is_have_basement_floor Then
            basement_floor_thick = Data_Rebar_Table.Rows(0)("basement_floor_thick")
        End If

        Dim fxb As Integer = drc("fxb")
        Dim axb As Integer = drc("axb")
        Dim shxb As Integer = drc("shxb")
        Dim fyb As Integer = drc("fyb")
        Dim ayb As Integer = drc("ayb")
        Dim fxt As Integer = drc("fxt")
        Dim axt As Integer = drc("axt")
        Dim fyt As Integer = drc("fyt")
        Dim ayt As Integer = drc("ayt")
        Dim fm As Integer = Data_Rebar_Table.Rows(0)("fm")
        Dim am As Integer = Data_Rebar_Table.Rows(0)("am")
        Dim ft As Integer = Data_Rebar_Table.Rows(0)("ft")
        Dim at As Integer = Data_Rebar_Table.Rows(0)("at")
        Dim bend_lenght As Integer = Data_Rebar_Table.Rows(0)("bend_lenght")
        ' Read from the current user's registry. When the value is absent, GetValue returns
        ' Nothing, which converts to 0 here.
        Dim SoLuongDai As Decimal = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "soluongdai", Nothing)

        '*******************************************************************
        ''1. Long
        '*******************************************************************

        TK_Num2 = 1
        ' TK_Num2 is set to 1 just above, so the header always occupies entry 1 and the first bar
        ' becomes number 1.
        With TK_List2(TK_Num2)
            .A_Symbol = 1
            .B_Name = Data_Pilecap_Table.Rows(0)("label")
            .E_SL = SoLuongDai
        End With

        '-------------------------------------------------------------------------
        ' Main bars
        '-------------------------------------------------------------------------

        If is_have_top_bar = False Then
            ' The bottom mesh has three layouts. With neither top bars nor a basement floor, the
            ' bars are straight (C_Type 1, length only). With a basement floor, or with top bars,
            ' they get bend_lenght legs at both ends (C_Type 8).
            If is_have_basement_floor = False Then
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 1
                    .D_Fi = fxb
                    ' Bars along X are spaced across ly: count = Math.Round((ly - 150) / axb) + 1.
                    ' Example: ly 2000 and axb 200 give 1850 / 200 = 9.25, rounded to 9, plus 1 =
                    ' 10 bars of length lx - 50. Math.Round sends halves to the even neighbour, so
                    ' 9.5 becomes 10 but 8.5 becomes 8.
                    .E_SL = Math.Round((ly - 150) / axb) + 1
                    .G_L2 = lx - 50
                End With
                ' Draw_Plan_Rebar and Draw_Section_Rebar_Main_Ex read this stored number back as
                ' the bar's label.
                drc("shxb") = TK_Num2 - 1

                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 1
                    .D_Fi = fyb
                    ' Y bars mirror the X bars: they are spaced across lx with ayb and cut to ly -
                    ' 50.
                    .E_SL = Math.Round((lx - 150) / ayb) + 1
                    .G_L2 = ly - 50
                End With
                drc("shyb") = TK_Num2 - 1

            Else
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = fxb
                    .E_SL = Math.Round((ly - 150) / axb) + 1
                    .F_L1 = bend_lenght
                    .G_L2 = lx - 50
                    .H_L3 = bend_lenght
                End With
                drc("shxb") = TK_Num2 - 1

                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = fyb
                    .E_SL = Math.Round((lx - 150) / ayb) + 1
                    .F_L1 = bend_lenght
                    .G_L2 = ly - 50
                    .H_L3 = bend_lenght
                End With
                drc("shyb") = TK_Num2 - 1
            End If
        Else
            ' With top bars, both bottom layers take bend_lenght legs and the two top layers
            ' follow, so the numbers run bottom X, bottom Y, top X, top Y.
            TK_Num2 += 1
            With TK_List2(TK_Num2)
                .A_Symbol = 2
                .B_Name = TK_Num2 - 1
                .C_Type = 8
                .D_Fi = fxb
                .E_SL = Math.Round((ly - 150) / axb) + 1
                .F_L1 = bend_lenght
                .G_L2 = lx - 50
                .H_L3 = bend_lenght
            End With
            drc("shxb") = TK_Num2 - 1

            TK_Num2 += 1
            With TK_List2(TK_Num2)
                .A_Symbol = 2
                .B_Name = TK_Num2 - 1
                .C_Type = 8
                .D_Fi = fyb
                .E_SL = Math.Round((lx - 150) / ayb) + 1
                .F_L1 = bend_lenght
                .G_L2 = ly - 50
                .H_L3 = bend_lenght
            End With
            drc("shyb") = TK_Num2 - 1

            TK_Num2 += 1
            With TK_List2(TK_Num2)
                .A_Symbol = 2
                .B_Name = TK_Num2 - 1
                .C_Type = 8
                .D_Fi = fxt
                .E_SL = Math.Round((ly - 150) / axt) + 1
                ' Top-bar legs are h - 150 long, against bend_lenght for the bottom bars.
                .F_L1 = h - 150
                .G_L2 = lx - 50
                .H_L3 = h - 150
            End With
            drc("shxt") = TK_Num2 - 1

            TK_Num2 += 1
            With TK_List2(TK_Num2)
                .A_Symbol = 2
                .B_Name = TK_Num2 - 1
                .C_Type = 8
                .D_Fi = fyt
                .E_SL = Math.Round((lx - 150) / ayt) + 1
                .F_L1 = h - 150
                .G_L2 = ly - 50
                .H_L3 = h - 150
            End With
            drc("shyt") = TK_Num2 - 1
        End If

        '-------------------------------------------------------------------------
        'Mid Bar
        If is_have_mid_bar AndAlso Math.Round((h - 100 - basement_floor_thick) / am) - 1 > 0 Then
            TK_Num2 += 1
            With TK_List2(TK_Num2)
                .A_Symbol = 2
                .B_Name = TK_Num2 - 1
                .C_Type = 13
                .D_Fi = fm
                ' Mid bars are counted over the depth below the basement floor. With h 1200, no
                ' floor and am 300: 1100 / 300 = 3.67 rounds to 4, minus 1 gives 3 layers. For a
                ' shallow cap this reaches 0 or less, and then no entry is added.
                ' Draw_Section_Rebar_Mid_Ex uses the same count.
                .E_SL = Math.Round((h - 100 - basement_floor_thick) / am) - 1
                ' The entry records both plan lengths, lx - 50 and ly - 50, plus a value from
                ' Get_M2 for the diameter fm.
                .F_L1 = lx - 50
                .G_L2 = ly - 50
                .M_M = Get_M2(fm)
            End With
            drc("shm") = TK_Num2 - 1

        End If

        '-------------------------------------------------------------------------
        'Typical Bar
        If is_have_typical_bar Then
            ' Vertical typical bars form a grid at spacing at over the plan, one bar per grid
            ' point. Example: lx 2000, ly 1500 and at 400 give Math.Round(4.75) = 5 and
            ' Math.Round(3.5) = 4 (halves go to even), so 20 bars of length h - 200.
            Dim sttsl As Integer = Math.Round((lx - 100) / at) * Math.Round((ly - 100) / at)
            ' Each typical entry is added only when its count is positive; a skipped entry leaves
            ' its sht field in the rebar row as it was.
            If sttsl > 0 Then
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = ft
                    .E_SL = sttsl
                    ' Schedule hook lengths come from SYS_Rebar_Doan_Be_Moc_Thong_Ke, while the
                    ' section drawing uses SYS_Rebar_Doan_Be_Moc_Draw.
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = h - 200
                    .H_L3 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                End With
                drc("sht") = TK_Num2 - 1
            End If

            ' Horizontal typical bars along X: the rounded number of layers over the depth below
            ' the floor, times the rounded number of positions across ly, each bar lx - 50 long.
            Dim sttsl2 As Integer = Math.Round((h - 200 - basement_floor_thick) / at) * Math.Round((ly - 100) / at)
            If sttsl2 > 0 Then
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = ft
                    .E_SL = sttsl2
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = lx - 50
                    .H_L3 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                End With
                drc("sht2") = TK_Num2 - 1
            End If

            ' The matching set along Y uses the same layer count times the positions across lx,
            ' each bar ly - 50 long.
            Dim sttsl3 As Integer = Math.Round((h - 200 - basement_floor_thick) / at) * Math.Round((lx - 100) / at)
            If sttsl3 > 0 Then
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = ft
                    .E_SL = sttsl3
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = ly - 50
                    .H_L3 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                End With
                drc("sht3") = TK_Num2 - 1
            End If

            If is_have_basement_floor = True Then
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 5
                    .D_Fi = ft
                    ' The count reuses the bottom mesh formulas: twice the bottom X count plus
                    ' twice the bottom Y count. Example: 10 X bars and 8 Y bars give 2 * 10 + 2 *
                    ' 8 = 36.
                    .E_SL = 2 * (Math.Round((ly - 150) / axb) + 1) + 2 * (Math.Round((lx - 150) / ayb) + 1)
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = h - 200
                End With
                drc("sht4") = TK_Num2 - 1
            End If

        End If

        '********************************************************************
        ''2. Column
        '********************************************************************
        Dim is_lap_at_bottom As Boolean = Data_Pilecap_Table.Rows(0)("is_lap_at_bottom")
        Dim lap_lenght As Integer = Data_Pilecap_Table.Rows(0)("lap_lenght")
        Dim ht As Integer = Data_Pilecap_Table.Rows(0)("ht")
        ' Each column adds one or two vertical bar sets and one stirrup entry, writing sh1, sh2
        ' (two sets only) and sh3 into its own row.
        For Each drc2 As DataRow In Data_Column_Table.Rows
            Dim cx As Integer = drc2("cx")
            Dim cy As Integer = drc2("cy")
            Dim x As Integer = drc2("x")
            Dim y As Integer = drc2("y")
            Dim ncx As Integer = drc2("ncx")
            Dim ncy As Integer = drc2("ncy")
            Dim is_single As Integer = drc2("is_single")
            Dim f1 As Integer = drc2("f1")
            Dim f2 As Integer = drc2("f2")
            Dim f3 As Integer = drc2("f3")
            Dim a3 As Integer = drc2("a3")
            ' These projection formulas match Draw_Main and Draw_Section_DIM; each vertical bar's
            ' length is h - 150 plus its projection.
            Dim ld1 As Integer = lap_lenght * f1
            Dim ld2 As Integer = 2 * lap_lenght * f1
            If is_lap_at_bottom = False Then
                ld1 = ht / 2 - 5 * f1
                ld2 = ht / 2 + (lap_lenght + 5) * f1
            End If

            '-----------------------------------------------------------------
            'Ligature
            Dim sttsl As Integer = 2 * ncx + 2 * ncy - 4
            ' The perimeter count of an ncx by ncy layout counts corners once: ncx 4 and ncy 3
            ' give 8 + 6 - 4 = 10. That value equals 2 * (ncx + ncy - 2) and is always even, so
            ' halving for is_single = 0 is exact (10 becomes 5).
            If is_single = 0 Then sttsl /= 2
            ' A value of -1 gives one f1 set of length h - 150 + ld1. Any other value gives an f1
            ' set with ld1 and an f2 set with ld2, and both sets carry the same count, halved only
            ' when is_single is 0.
            If is_single = -1 Then
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 5
                    .D_Fi = f1
                    .E_SL = sttsl
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = h - 150 + ld1
                End With
                drc2("sh1") = TK_Num2 - 1
            Else
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 5
                    .D_Fi = f1
                    .E_SL = sttsl
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = h - 150 + ld1
                End With
                drc2("sh1") = TK_Num2 - 1

                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 5
                    .D_Fi = f2
                    .E_SL = sttsl
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Thong_Ke
                    .G_L2 = h - 150 + ld2
                End With
                drc2("sh2") = TK_Num2 - 1
            End If

            '-----------------------------------------------------------------
            'Stirrup in verticle direction
            TK_Num2 += 1
            With TK_List2(TK_Num2)
                .A_Symbol = 2
                .B_Name = TK_Num2 - 1
                .C_Type = 13
                .D_Fi = f3
                ' Stirrups use Int, which floors, rather than Math.Round. Example: h 1200 and a3
                ' 200 give Int(1000 / 200) + 1 = 6, and a3 300 gives Int(3.33) + 1 = 4.
                .E_SL = Int((h - 200) / a3) + 1
                ' The stirrup's two recorded lengths are the column sides less 50: cy - 50 and cx
                ' - 50.
                .F_L1 = cy - 50
                .G_L2 = cx - 50
                .M_M = Get_M2(f3)
            End With
            drc2("sh3") = TK_Num2 - 1
        Next
    End Sub

    ''' <summary>
    ''' Draws the cap outline in plan as separate LA.BT lines, leaving a gap wherever a beam meets
    ''' an edge, then draws the beams and the 1-1 cut markers. so_canh picks the outline: 1 is a
    ''' plain rectangle, 2 has one corner cut by a diagonal spanning lx1 along X and ly1 along Y,
    ''' and 3 has two corners cut. phuong_ve picks which corners are cut. Any other so_canh, or a
    ''' phuong_ve not listed for it, draws no outline, but the beams and markers are still drawn.
    ''' </summary>
    Public Sub Draw_Plan_Border(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        'Drawing footing size
        Dim so_canh As Integer = Data_Pilecap_Table.Rows(0)("so_canh")
        Dim lx As Decimal = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Decimal = Data_Pilecap_Table.Rows(0)("ly")
        Dim lx1 As Decimal = Data_Pilecap_Table.Rows(0)("lx1")
        Dim ly1 As Decimal = Data_Pilecap_Table.Rows(0)("ly1")
        Dim phuong_ve As Integer = Data_Pilecap_Table.Rows(0)("phuong_ve")
        Dim phuong As String = Data_Pilecap_Table.Rows(0)("phuong_chinh")
        Dim is_have_beam_left As Boolean = Data_Pilecap_Table.Rows(0)("is_have_beam_left")
        Dim is_have_beam_right As Boolean = Data_Pilecap_Table.Rows(0)("is_have_beam_right")
        Dim is_have_beam_up As Boolean = Data_Pilecap_Table.Rows(0)("is_have_beam_up")
        Dim is_have_beam_down As Boolean = Data_Pilecap_Table.Rows(0)("is_have_beam_down")
        Dim beam_xl As Decimal = Data_Pilecap_Table.Rows(0)("beam_xl")
        Dim beam_bl As Decimal = Data_Pilecap_Table.Rows(0)("beam_bl")
        Dim beam_hl As Decimal = Data_Pilecap_Table.Rows(0)("beam_hl")
        Dim beam_xr As Decimal = Data_Pilecap_Table.Rows(0)("beam_xr")
        Dim beam_br As Decimal = Data_Pilecap_Table.Rows(0)("beam_br")
        Dim beam_hr As Decimal = Data_Pilecap_Table.Rows(0)("beam_hr")
        Dim beam_xu As Decimal = Data_Pilecap_Table.Rows(0)("beam_xu")
        Dim beam_bu As Decimal = Data_Pilecap_Table.Rows(0)("beam_bu")
        Dim beam_hu As Decimal = Data_Pilecap_Table.Rows(0)("beam_hu")
        Dim beam_xd As Decimal = Data_Pilecap_Table.Rows(0)("beam_xd")
        Dim beam_bd As Decimal = Data_Pilecap_Table.Rows(0)("beam_bd")
        Dim beam_hd As Decimal = Data_Pilecap_Table.Rows(0)("beam_hd")

        ' The cap is centred on (Xo, Yo), so x1 to x2 spans lx and y1 to y2 spans ly.
        Dim x1 As Decimal = Xo - lx / 2
        Dim x2 As Decimal = Xo + lx / 2
        Dim y1 As Decimal = Yo - ly / 2
        Dim y2 As Decimal = Yo + ly / 2

        '----------------------------------------------------------
        'Neu ko co dam thi cay dam = voi canh mong
        Dim ys1 As Decimal = Yo
        Dim ys2 As Decimal = Yo
        If is_have_beam_left Then
            ys1 = Yo + beam_xl - beam_bl / 2
            ys2 = Yo + beam_xl + beam_bl / 2
        End If

        ' Despite their names, the right-beam gap limits are Y values, measured from Yo with
        ' beam_xr and beam_br; they are only read when that beam exists.
        Dim xs1 As Decimal = Yo
        Dim xs2 As Decimal = Yo
        If is_have_beam_right Then
            xs1 = Yo + beam_xr - beam_br / 2
            xs2 = Yo + beam_xr + beam_br / 2
        End If

        ' The up and down beam gaps are X values, measured from Xo.
        Dim xsu1 As Decimal = Xo
        Dim xsu2 As Decimal = Xo
        If is_have_beam_up Then
            xsu1 = Xo + beam_xu - beam_bu / 2
            xsu2 = Xo + beam_xu + beam_bu / 2
        End If

        Dim xsd1 As Decimal = Xo
        Dim xsd2 As Decimal = Xo
        If is_have_beam_down Then
            xsd1 = Xo + beam_xd - beam_bd / 2
            xsd2 = Xo + beam_xd + beam_bd / 2
        End If

        Select Case so_canh
            ' Edges are drawn clockwise from the bottom-left corner: left, top, right, then
            ' bottom. A beam splits its edge into two lines, one on each side of the gap.
            Case 1
                'Vat lieu norlazo
                If is_have_beam_left = False Then
                    Add_Line2(x1, y1, x1, y2, "LA.BT")
                Else
                    Add_Line2(x1, y1, x1, ys1, "LA.BT")
                    Add_Line2(x1, ys2, x1, y2, "LA.BT")
                End If

                If is_have_beam_up = False Then
                    Add_Line2(x1, y2, x2, y2, "LA.BT")
                Else
                    Add_Line2(x1, y2, xsu1, y2, "LA.BT")
                    Add_Line2(xsu2, y2, x2, y2, "LA.BT")
                End If

                If is_have_beam_right = False Then
                    Add_Line2(x2, y2, x2, y1, "LA.BT")
                Else
                    Add_Line2(x2, y2, x2, xs2, "LA.BT")
                    Add_Line2(x2, xs1, x2, y1, "LA.BT")
                End If

                If is_have_beam_down = False Then
                    Add_Line2(x2, y1, x1, y1, "LA.BT")
                Else
                    Add_Line2(x2, y1, xsd2, y1, "LA.BT")
                    Add_Line2(xsd1, y1, x1, y1, "LA.BT")
                End If

        'Vat lieu norlazo
            Case 2
                ' With one cut corner, phuong_ve 1 cuts top-left, 2 top-right, 4 bottom-right and
                ' 3 bottom-left. The two straight edges next to the cut are shortened by lx1 and
                ' ly1.
                Select Case phuong_ve
                    Case 1
                        If is_have_beam_left = False Then
                            Add_Line2(x1, y1, x1, y2 - ly1, "LA.BT")
                        Else
                            Add_Line2(x1, y1, x1, ys1, "LA.BT")
                            Add_Line2(x1, ys2, x1, y2 - ly1, "LA.BT")
                        End If

                        ' The top-left diagonal runs from ly1 below the top on the left edge to
                        ' lx1 in from the left on the top edge.
                        Add_Line2(x1, y2 - ly1, x1 + lx1, y2, "LA.BT")

                        If is_have_beam_up = False Then
                            Add_Line2(x1 + lx1, y2, x2, y2, "LA.BT")
                        Else
                            Add_Line2(x1 + lx1, y2, xsu1, y2, "LA.BT")
                            Add_Line2(xsu2, y2, x2, y2, "LA.BT")
                        End If

                        If is_have_beam_right = False Then
                            Add_Line2(x2, y2, x2, y1, "LA.BT")
                        Else
                            Add_Line2(x2, y2, x2, xs2, "LA.BT")
                            Add_Line2(x2, xs1, x2, y1, "LA.BT")
                        End If

                        If is_have_beam_down = False Then
                            Add_Line2(x2, y1, x1, y1, "LA.BT")
                        Else
                            Add_Line2(x2, y1, xsd2, y1, "LA.BT")
                            Add_Line2(xsd1, y1, x1, y1, "LA.BT")
                        End If
                    Case 2
                        If is_have_beam_left = False Then
                            Add_Line2(x1, y1, x1, y2, "LA.BT")
                        Else
                            Add_Line2(x1, y1, x1, ys1, "LA.BT")
                            Add_Line2(x1, ys2, x1, y2, "LA.BT")
                        End If

                        If is_have_beam_up = False Then
                            Add_Line2(x1, y2, x2 - lx1, y2, "LA.BT")
                        Else
                            Add_Line2(x1, y2, xsu1, y2, "LA.BT")
                            Add_Line2(xsu2, y2, x2 - lx1, y2, "LA.BT")
                        End If

                        Add_Line2(x2 - lx1, y2, x2, y2 - ly1, "LA.BT")

                        If is_have_beam_right = False Then
                            Add_Line2(x2, y2 - ly1, x2, y1, "LA.BT")
                        Else
                            Add_Line2(x2, y2 - ly1, x2, xs2, "LA.BT")
                            Add_Line2(x2, xs1, x2, y1, "LA.BT")
                        End If

                        If is_have_beam_down = False Then
                            Add_Line2(x2, y1, x1, y1, "LA.BT")
                        Else
                            Add_Line2(x2, y1, xsd2, y1, "LA.BT")
                            Add_Line2(xsd1, y1, x1, y1, "LA.BT")
                        End If
                    Case 4
                        If is_have_beam_left = False Then
                            Add_Line2(x1, y1, x1, y2, "LA.BT")
                        Else
                            Add_Line2(x1, y1, x1, ys1, "LA.BT")
                            Add_Line2(x1, ys2, x1, y2, "LA.BT")
                        End If

                        If is_have_beam_up = False Then
                            Add_Line2(x1, y2, x2, y2, "LA.BT")
                        Else
                            Add_Line2(x1, y2, xsu1, y2, "LA.BT")
                            Add_Line2(xsu2, y2, x2, y2, "LA.BT")
                        End If

                        If is_have_beam_right = False Then
                            Add_Line2(x2, y2, x2, y1 + ly1, "LA.BT")
                        Else
                            Add_Line2(x2, y2, x2, xs2, "LA.BT")
                            Add_Line2(x2, xs1, x2, y1 + ly1, "LA.BT")
                        End If

                        Add_Line2(x2, y1 + ly1, x2 - lx1, y1, "LA.BT")

                        If is_have_beam_down = False Then
                            Add_Line2(x2 - lx1, y1, x1, y1, "LA.BT")
                        Else
                            Add_Line2(x2 - lx1, y1, xsd2, y1, "LA.BT")
                            Add_Line2(xsd1, y1, x1, y1, "LA.BT")
                        End If
                    Case 3
                        If is_have_beam_left = False Then
                            Add_Line2(x1, y1 + ly1, x1, y2, "LA.BT")
                        Else
                            Add_Line2(x1, y1 + ly1, x1, ys1, "LA.BT")
                            Add_Line2(x1, ys2, x1, y2, "LA.BT")
                        End If

                        If is_have_beam_up = False Then
                            Add_Line2(x1, y2, x2, y2, "LA.BT")
                        Else
                            Add_Line2(x1, y2, xsu1, y2, "LA.BT")
                            Add_Line2(xsu2, y2, x2, y2, "LA.BT")
                        End If

                        If is_have_beam_right = False Then
                            Add_Line2(x2, y2, x2, y1, "LA.BT")
                        Else
                            Add_Line2(x2, y2, x2, xs2, "LA.BT")
                            Add_Line2(x2, xs1, x2, y1, "LA.BT")
                        End If

                        If is_have_beam_down = False Then
                            Add_Line2(x2, y1, x1 + lx1, y1, "LA.BT")
                        Else
                            Add_Line2(x2, y1, xsd2, y1, "LA.BT")
                            Add_Line2(xsd1, y1, x1 + lx1, y1, "LA.BT")
                        End If

                        Add_Line2(x1 + lx1, y1, x1, y1 + ly1, "LA.BT")
                End Select
            Case 3
                ' With two cut corners, phuong_ve 1 cuts both top corners, 2 both bottom, 3 both
                ' left and 4 both right. An edge between two cuts loses lx1 or ly1 at each end.
                Select Case phuong_ve
                    Case 1
                        If is_have_beam_left = False Then
                            Add_Line2(x1, y1, x1, y2 - ly1, "LA.BT")
                        Else
                            Add_Line2(x1, y1, x1, ys1, "LA.BT")
                            Add_Line2(x1, ys2, x1, y2 - ly1, "LA.BT")
                        End If

                        Add_Line2(x1, y2 - ly1, x1 + lx1, y2, "LA.BT")

                        If is_have_beam_up = False Then
                            Add_Line2(x1 + lx1, y2, x2 - lx1, y2, "LA.BT")
                        Else
                            Add_Line2(x1 + lx1, y2, xsu1, y2, "LA.BT")
                            Add_Line2(xsu2, y2, x2 - lx1, y2, "LA.BT")
                        End If

                        Add_Line2(x2 - lx1, y2, x2, y2 - ly1, "LA.BT")

                        If is_have_beam_right = False Then
                            Add_Line2(x2, y2 - ly1, x2, y1, "LA.BT")
                        Else
                            Add_Line2(x2, y2 - ly1, x2, xs2, "LA.BT")
                            Add_Line2(x2, xs1, x2, y1, "LA.BT")
                        End If

                        If is_have_beam_down = False Then
                            Add_Line2(x2, y1, x1, y1, "LA.BT")
                        Else
                            Add_Line2(x2, y1, xsd2, y1, "LA.BT")
                            Add_Line2(xsd1, y1, x1, y1, "LA.BT")
                        End If
                    Case 2
                        If is_have_beam_left = False Then
                            Add_Line2(x1, y1 + ly1, x1, y2, "LA.BT")
                        Else
                            Add_Line2(x1, y1 + ly1, x1, ys1, "LA.BT")
                            Add_Line2(x1, ys2, x1, y2, "LA.BT")
                        End If

                        If is_have_beam_up = False Then
                            Add_Line2(x1, y2, x2, y2, "LA.BT")
                        Else
                            Add_Line2(x1, y2, xsu1, y2, "LA.BT")
                            Add_Line2(xsu2, y2, x2, y2, "LA.BT")
                        End If

                        If is_have_beam_right = False Then
                            Add_Line2(x2, y2, x2, y1 + ly1, "LA.BT")
                        Else
                            Add_Line2(x2, y2, x2, xs2, "LA.BT")
                            Add_Line2(x2, xs1, x2, y1 + ly1, "LA.BT")
                        End If

                        Add_Line2(x2, y1 + ly1, x2 - lx1, y1, "LA.BT")

                        If is_have_beam_down = False Then
                            Add_Line2(x2 - lx1, y1, x1 + lx1, y1, "LA.BT")
                        Else
                            Add_Line2(x2 - lx1, y1, xsd2, y1, "LA.BT")
                            Add_Line2(xsd1, y1, x1 + lx1, y1, "LA.BT")
                        End If

                        Add_Line2(x1 + lx1, y1, x1, y1 + ly1, "LA.BT")
                    Case 3
                        If is_have_beam_left = False Then
                            Add_Line2(x1, y1 + ly1, x1, y2 - ly1, "LA.BT")
                        Else
                            Add_Line2(x1, y1 + ly1, x1, ys1, "LA.BT")
                            Add_Line2(x1, ys2, x1, y2 - ly1, "LA.BT")
                        End If

                        Add_Line2(x1, y2 - ly1, x1 + lx1, y2, "LA.BT")

                        If is_have_beam_up = False Then
                            Add_Line2(x1 + lx1, y2, x2, y2, "LA.BT")
                        Else
                            Add_Line2(x1 + lx1, y2, xsu1, y2, "LA.BT")
                            Add_Line2(xsu2, y2, x2, y2, "LA.BT")
                        End If

                        If is_have_beam_right = False Then
                            Add_Line2(x2, y2, x2, y1, "LA.BT")
                        Else
                            Add_Line2(x2, y2, x2, xs2, "LA.BT")
                            Add_Line2(x2, xs1, x2, y1, "LA.BT")
                        End If

                        If is_have_beam_down = False Then
                            Add_Line2(x2, y1, x1 + lx1, y1, "LA.BT")
                        Else
                            Add_Line2(x2, y1, xsd2, y1, "LA.BT")
                            Add_Line2(xsd1, y1, x1 + lx1, y1, "LA.BT")
                        End If

                        Add_Line2(x1 + lx1, y1, x1, y1 + ly1, "LA.BT")
                    Case 4
                        If is_have_beam_left = False Then
                            Add_Line2(x1, y1, x1, y2, "LA.BT")
                        Else
                            Add_Line2(x1, y1, x1, ys1, "LA.BT")
                            Add_Line2(x1, ys2, x1, y2, "LA.BT")
                        End If

                        If is_have_beam_up = False Then
                            Add_Line2(x1, y2, x2 - lx1, y2, "LA.BT")
                        Else
                            Add_Line2(x1, y2, xsu1, y2, "LA.BT")
                            Add_Line2(xsu2, y2, x2 - lx1, y2, "LA.BT")
                        End If

                        Add_Line2(x2 - lx1, y2, x2, y2 - ly1, "LA.BT")

                        If is_have_beam_right = False Then
                            Add_Line2(x2, y2 - ly1, x2, y1 + ly1, "LA.BT")
                        Else
                            Add_Line2(x2, y2 - ly1, x2, xs2, "LA.BT")
                            Add_Line2(x2, xs1, x2, y1 + ly1, "LA.BT")
                        End If

                        Add_Line2(x2, y1 + ly1, x2 - lx1, y1, "LA.BT")

                        If is_have_beam_down = False Then
                            Add_Line2(x2 - lx1, y1, x1, y1, "LA.BT")
                        Else
                            Add_Line2(x2 - lx1, y1, xsd2, y1, "LA.BT")
                            Add_Line2(xsd1, y1, x1, y1, "LA.BT")
                        End If
                End Select
        End Select

        '------------------------------------------------------------------
        'Add beam
        If is_have_beam_left Then Add_Beam_Y(x1, ys1, ys2, False)
        ' Beams are drawn at the gap limits found above. The Boolean is True for the up and right
        ' beams and False for the left and down ones.
        If is_have_beam_up Then Add_Beam_X(xsu1, xsu2, y2, True)
        If is_have_beam_right Then Add_Beam_Y(x2, xs1, xs2, True)
        If is_have_beam_down Then Add_Beam_X(xsd1, xsd2, y1, False)

        '-----------------------------------------------------------------
        'Add Ca nhung doan phu
        If is_X_Section Then
            ' Cut markers: for an X cut, the "1" labels stand 200 outside the left and right edges
            ' at Yo, each with a short underline. For a Y cut they stand below and above the plan
            ' on Xo, each with a vertical tick 50 to the right.
            x1 = Xo - lx / 2 - 200
            x2 = Xo + lx / 2 + 200
            Add_Text_M_MIDText2(x1, Yo, "1")
            Add_Text_M_MIDText2(x2, Yo, "1")

            Add_Line2_with_Layer_Color(x1 - 50, Yo - 20, x1 + 50, Yo - 20, "LA.TEXT", 4)
            Add_Line2_with_Layer_Color(x2 - 50, Yo - 20, x2 + 50, Yo - 20, "LA.TEXT", 4)
        Else
            y1 = Yo - ly / 2 - 250
            y2 = Yo + ly / 2 + 200
            Add_Text_M_MIDText2(Xo, y1, "1")
            Add_Text_M_MIDText2(Xo, y2, "1")

            Add_Line2_with_Layer_Color(Xo + 50, y1 - 25, Xo + 50, y1 + 125, "LA.TEXT", 4)
            Add_Line2_with_Layer_Color(Xo + 50, y2 - 25, Xo + 50, y2 + 125, "LA.TEXT", 4)
        End If
    End Sub

    ''' <summary>
    ''' Each pile is drawn at its x, y offset from the cap centre; size and shape come from the cap
    ''' row and are shared by all piles.
    ''' </summary>
    Public Sub Draw_Plan_Pile(ByVal Xo As Decimal, ByVal Yo As Decimal)
        Dim size As Integer = Data_Pilecap_Table.Rows(0)("pile_size")
        Dim shape As Integer = Data_Pilecap_Table.Rows(0)("pile_shape")
        For Each drc As DataRow In Data_Pile_Table.Rows
            Add_Pile_Plan(Xo + drc("x"), Yo + drc("y"), size, shape)
        Next

    End Sub

    ''' <summary>
    ''' Draws the bottom mesh, and the top mesh when is_have_top_bar, as one Add_Rebar_X and one
    ''' Add_Rebar_Y call per layer, labelled with the numbers the schedule wrote. The bottom layer
    ''' sits half of SYS_Rebar_Khoang_Cach_Hai_Lop_Thep below and right of the centre lines, and the
    ''' top layer the same distance above and left. The last argument is True for bottom bars and
    ''' False for top bars.
    ''' </summary>
    Public Sub Draw_Plan_Rebar(ByVal Xo As Decimal, ByVal Yo As Decimal)
        'Rebar at top face
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim is_have_top_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_top_bar")
        Dim is_have_mid_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_mid_bar")
        Dim is_have_typical_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_typical_bar")

        Dim fxb As Integer = Data_Rebar_Table.Rows(0)("fxb") 'diameter of rebar inlength
        Dim axb As Integer = Data_Rebar_Table.Rows(0)("axb") 'distance of rebar in y
        Dim shxb As Integer = Data_Rebar_Table.Rows(0)("shxb") ' Rebar name label

        Dim fyb As Integer = Data_Rebar_Table.Rows(0)("fyb") 'diameters of rebar in y
        Dim ayb As Integer = Data_Rebar_Table.Rows(0)("ayb")
        Dim shyb As Integer = Data_Rebar_Table.Rows(0)("shyb")

        Dim fxt As Integer = Data_Rebar_Table.Rows(0)("fxt")
        Dim axt As Integer = Data_Rebar_Table.Rows(0)("axt")
        Dim shxt As Integer = Data_Rebar_Table.Rows(0)("shxt")
        Dim fyt As Integer = Data_Rebar_Table.Rows(0)("fyt")
        Dim ayt As Integer = Data_Rebar_Table.Rows(0)("ayt")
        Dim shyt As Integer = Data_Rebar_Table.Rows(0)("shyt")
        Add_Rebar_X(Xo - lx / 2, Xo + lx / 2, Yo - SYS_Rebar_Khoang_Cach_Hai_Lop_Thep / 2, fxb, axb, shxb, True)
        Add_Rebar_Y(Xo + SYS_Rebar_Khoang_Cach_Hai_Lop_Thep / 2, Yo - ly / 2, Yo + ly / 2, fyb, ayb, shyb, True)
        If is_have_top_bar = True Then
            Add_Rebar_X(Xo - lx / 2, Xo + lx / 2, Yo + SYS_Rebar_Khoang_Cach_Hai_Lop_Thep / 2, fxt, axt, shxt, False)
            Add_Rebar_Y(Xo - SYS_Rebar_Khoang_Cach_Hai_Lop_Thep / 2, Yo - ly / 2, Yo + ly / 2, fyt, ayt, shyt, False)
        End If

    End Sub

    ''' <summary>
    ''' Columns sit at their x, y offsets from the cap centre; shape 1 is a cx by cy rectangle, and
    ''' any other shape is a circle of diameter cx.
    ''' </summary>
    Public Sub Draw_Plan_Column(ByVal Xo As Decimal, ByVal Yo As Decimal)
        For Each drc As DataRow In Data_Column_Table.Rows
            Dim cx As Integer = drc("cx")
            Dim cy As Integer = drc("cy")
            Dim x As Integer = drc("x")
            Dim y As Integer = drc("y")
            Dim shape As Integer = drc("shape")
            If shape = 1 Then
                Dim Pts As New ArrayList
                ' Five points, with the first repeated last, close the polyline; the hatch covers
                ' the same rectangle given by two opposite corners.
                Pts.Add(New Autodesk.AutoCAD.Geometry.Point2d(Xo + x - cx / 2, Yo + y - cy / 2))
                Pts.Add(New Autodesk.AutoCAD.Geometry.Point2d(Xo + x - cx / 2, Yo + y + cy / 2))
                Pts.Add(New Autodesk.AutoCAD.Geometry.Point2d(Xo + x + cx / 2, Yo + y + cy / 2))
                Pts.Add(New Autodesk.AutoCAD.Geometry.Point2d(Xo + x + cx / 2, Yo + y - cy / 2))
                Pts.Add(New Autodesk.AutoCAD.Geometry.Point2d(Xo + x - cx / 2, Yo + y - cy / 2))
                Add_PLine2c(Pts, "LA.BT")
                Add_HATCH_COT(Xo + x - cx / 2, Yo + y - cy / 2, Xo + x + cx / 2, Yo + y + cy / 2)
            Else
                Add_Circle2c(Xo + x, Yo + y, cx / 2, "LA.BT")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws chain dimensions below and to the right of the plan, breaking the chain at the end of
    ''' every cut-corner diagonal. It adds an outer overall dimension whenever so_canh is not 1, and
    ''' writes the cap title below.
    ''' </summary>
    Public Sub Draw_Plan_DIM(ByVal Xo As Decimal, ByVal Yo As Decimal)
        'Diemension for plan
        Dim so_canh As Integer = Data_Pilecap_Table.Rows(0)("so_canh")
        Dim lx As Decimal = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Decimal = Data_Pilecap_Table.Rows(0)("ly")
        Dim lx1 As Decimal = Data_Pilecap_Table.Rows(0)("lx1")
        Dim ly1 As Decimal = Data_Pilecap_Table.Rows(0)("ly1")
        Dim phuong_ve As Integer = Data_Pilecap_Table.Rows(0)("phuong_ve")

        Dim a As Decimal = 200 'So best
        Dim b As Decimal = 200 'So best
        ' dimYo is the X position of the vertical dimensions, 200 right of the plan, and dimXo is
        ' the Y position of the horizontal ones, 200 below it.
        Dim dimYo As Decimal = Xo + lx / 2 + a
        Dim dimXo As Decimal = Yo - ly / 2 - b

        'dimension in X
        Dim ColXConner As New ArrayList
        ' Break points along X start at the left edge, add x1 + lx1 for a cut on the left and x2 -
        ' lx1 for a cut on the right, and end at the right edge. Example: Xo 0, lx 3000, lx1 600
        ' and one left cut give -1500, -900 and 1500, so dimensions of 600 and 2400.
        ColXConner.Add(Xo - lx / 2)
        Select Case so_canh
            Case 2
                Select Case phuong_ve
                    Case 1, 3
                        ColXConner.Add(Xo - lx / 2 + lx1)
                    Case 2, 4
                        ColXConner.Add(Xo + lx / 2 - lx1)
                End Select
            Case 3
                Select Case phuong_ve
                    Case 1, 2
                        ColXConner.Add(Xo - lx / 2 + lx1)
                        ColXConner.Add(Xo + lx / 2 - lx1)
                    Case 3
                        ColXConner.Add(Xo - lx / 2 + lx1)
                    Case 4
                        ColXConner.Add(Xo + lx / 2 - lx1)
                End Select
        End Select

        ColXConner.Add(Xo + lx / 2)

        For i As Integer = 1 To ColXConner.Count - 1
            ' Points are converted to Integer here, so half-unit positions round to even before
            ' being dimensioned.
            Dim x1 As Integer = ColXConner(i - 1)
            Dim x2 As Integer = ColXConner(i)
            Add_DimX2(x1, x2, dimXo, -150)
        Next
        ' For so_canh 1 the chain is a single dimension that already spans the width, so the outer
        ' overall one is skipped.
        If so_canh <> 1 Then Add_DimX2(Xo - lx / 2, Xo + lx / 2, dimXo, -300)
        '' Add ten ban ve
        Dim ts As String = "%%u" & "ĐÀI " & Data_Pilecap_Table.Rows(0)("label")
        Add_Text_M_BIGText_with_Layer_WFactor2(Xo, dimXo - 300 - 300, ts, "LA.TEXT")

        'dimension in Y
        Dim ColYConner As New ArrayList
        ' Break points along Y: y2 - ly1 for a cut at the top and y1 + ly1 for a cut at the
        ' bottom, matching the corners cut in Draw_Plan_Border.
        ColYConner.Add(Yo - ly / 2)
        Select Case so_canh
            Case 2
                Select Case phuong_ve
                    Case 1, 2
                        ColYConner.Add(Yo + ly / 2 - ly1)
                    Case 3, 4
                        ColYConner.Add(Yo - ly / 2 + ly1)
                End Select
            Case 3
                Select Case phuong_ve
                    Case 1
                        ColYConner.Add(Yo + ly / 2 - ly1)
                    Case 2
                        ColYConner.Add(Yo - ly / 2 + ly1)
                    Case 3, 4
                        ColYConner.Add(Yo - ly / 2 + ly1)
                        ColYConner.Add(Yo + ly / 2 - ly1)
                End Select
        End Select
        ColYConner.Add(Yo + ly / 2)
        For i As Integer = 1 To ColYConner.Count - 1
            Dim y1 As Integer = ColYConner(i - 1)
            Dim y2 As Integer = ColYConner(i)
            Add_DimY2(dimYo, y1, y2, 150)
        Next
        If so_canh <> 1 Then Add_DimY2(dimYo, Yo - ly / 2, Yo + ly / 2, 300)
    End Sub

    ''' <summary>
    ''' Draws the cap in elevation with its top at Yo and its bottom at Yo - h. The drawing covers
    ''' the side faces, any beams at the sides, the lean concrete, basement floor lines, column
    ''' stubs with their cut markers, and the top face broken where columns sit. For a Y cut, the
    ''' down and up beams take the place of the left and right ones.
    ''' </summary>
    Public Sub Draw_Section_Border(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        'Drawing footing size
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim h As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim is_have_basement_floor As Boolean = Data_Rebar_Table.Rows(0)("is_have_basement_floor")
        Dim basement_floor_thick As Integer = Data_Rebar_Table.Rows(0)("basement_floor_thick")
        ' For a Y cut, lx and ly go through Trao_Doi_Gia_Tri2 before any width is used, as in the
        ' other section routines.
        If is_X_Section = False Then Trao_Doi_Gia_Tri2(lx, ly)

        Dim is_have_beam_left As Boolean = Data_Pilecap_Table.Rows(0)("is_have_beam_left")
        Dim beam_hl As Decimal = Data_Pilecap_Table.Rows(0)("beam_hl")
        Dim is_have_beam_right As Boolean = Data_Pilecap_Table.Rows(0)("is_have_beam_right")
        Dim beam_hr As Decimal = Data_Pilecap_Table.Rows(0)("beam_hr")

        If is_X_Section = False Then
            is_have_beam_left = Data_Pilecap_Table.Rows(0)("is_have_beam_down")
            beam_hl = Data_Pilecap_Table.Rows(0)("beam_hd")
            is_have_beam_right = Data_Pilecap_Table.Rows(0)("is_have_beam_up")
            beam_hr = Data_Pilecap_Table.Rows(0)("beam_hu")
        End If

        Dim x1 As Decimal = Xo - lx / 2
        Dim x2 As Decimal = Xo + lx / 2
        '----------------------------------------------------------

        'Norlazo Mong
        If is_have_beam_left = False Then
            Add_Line2(Xo - lx / 2, Yo - h, Xo - lx / 2, Yo, "LA.BT")
        Else
            ' A side beam stops the face beam_hl below the top and the beam is drawn above that
            ' point; x1 or x2 then move 100 outward so the floor lines reach into the beam.
            Add_Line2(Xo - lx / 2, Yo - h, Xo - lx / 2, Yo - beam_hl, "LA.BT")
            Add_Beam_Y(Xo - lx / 2, Yo - beam_hl, Yo, False)
            x1 -= 100
        End If

        If is_have_beam_right = False Then
            Add_Line2(Xo + lx / 2, Yo - h, Xo + lx / 2, Yo, "LA.BT")
        Else
            Add_Line2(Xo + lx / 2, Yo - h, Xo + lx / 2, Yo - beam_hr, "LA.BT")
            Add_Beam_Y(Xo + lx / 2, Yo - beam_hr, Yo, True)
            x2 += 100
        End If

        'Betong lot
        Add_Betong_Lot(Xo - lx / 2 - 100, Yo - h, Xo + lx / 2 + 100, Yo - h - 100)


        ' Floor lines: a dashed line at the floor underside, plus two lines SYS_Rebar_Ao inside
        ' the floor's top and bottom faces.
        If is_have_basement_floor Then
            Add_Line2(x1, Yo - basement_floor_thick, x2, Yo - basement_floor_thick, "LA.DUT")
            Add_Line2(x1, Yo - SYS_Rebar_Ao, x2, Yo - SYS_Rebar_Ao, "LA.TD")
            Add_Line2(x1, Yo - basement_floor_thick + SYS_Rebar_Ao, x2, Yo - basement_floor_thick + SYS_Rebar_Ao, "LA.TD")
        End If

        'columns in cross section
        Dim count As Integer = 1
        ' Tap_Hop_Cot_Theo_Mat_Cat yields the ids of the columns in this cut, and each id is
        ' looked up in Data_Column_Table with a filter expression.
        Dim rs As ArrayList = Tap_Hop_Cot_Theo_Mat_Cat(is_X_Section)
        For Each r As Integer In rs
            Dim drc As DataRow = Data_Column_Table.Select("id=" & r)(0)
            Dim cxx As Integer = drc("cx")
            Dim cyy As Integer = drc("cy")
            Dim xx As Integer = drc("x")
            Dim yy As Integer = drc("y")
            If is_X_Section = False Then
                Trao_Doi_Gia_Tri2(cxx, cyy)
                Trao_Doi_Gia_Tri2(xx, yy)
            End If

            ' Each column appears as a stub 100 high above the top face, closed by a break line.
            Dim coteH As Integer = 100
            Add_Line2(Xo + xx - cxx / 2, Yo, Xo + xx - cxx / 2, Yo + coteH, "LA.BT")
            Add_Line2(Xo + xx + cxx / 2, Yo, Xo + xx + cxx / 2, Yo + coteH, "LA.BT")
            Add_BreakLineX2(Xo + xx - cxx / 2, Xo + xx + cxx / 2, Yo + coteH)
            ' count starts at 1 and is raised before use, so the first column's markers read 2.
            ' Draw_Column_Section numbers its sections the same way, so each section matches its
            ' marker.
            count += 1

            Dim yText As Decimal = Yo + 50
            Dim xText1 As Decimal = Xo + xx - cxx / 2 - 100
            Dim xText2 As Decimal = Xo + xx + cxx / 2 + 100
            Add_Text_M_MIDText2(xText1, yText, count)
            Add_Text_M_MIDText2(xText2, yText, count)
            Add_Line2_with_Layer_Color(xText1 - 50, yText - 20, xText1 + 50, yText - 20, "LA.TEXT", 4)
            Add_Line2_with_Layer_Color(xText2 - 50, yText - 20, xText2 + 50, yText - 20, "LA.TEXT", 4)
        Next

        'Va nut giua cac coc
        For i As Integer = 0 To rs.Count - 1
            If i = 0 Then
                Dim strArr2 As String = "id=" & rs(i)
                Dim drc2 As DataRow = Data_Column_Table.Select(strArr2)(0)
                Dim cxx As Integer = drc2("cx")
                Dim cyy As Integer = drc2("cy")
                Dim xx As Integer = drc2("x")
                Dim yy As Integer = drc2("y")
                If is_X_Section = False Then
                    Trao_Doi_Gia_Tri2(cxx, cyy)
                    Trao_Doi_Gia_Tri2(xx, yy)
                End If
                Add_Line2(Xo - lx / 2, Yo, Xo + xx - cxx / 2, Yo, "LA.BT")
                ' With a single column, the piece to the right edge is drawn here, since no other
                ' index is visited.
                If rs.Count > 1 Then
                    Dim strArr3 As String = "id=" & rs(i + 1)
                    Dim drc3 As DataRow = Data_Column_Table.Select(strArr3)(0)
                    Dim cxx3 As Integer = drc3("cx")
                    Dim cyy3 As Integer = drc3("cy")
                    Dim xx3 As Integer = drc3("x")
                    Dim yy3 As Integer = drc3("y")
                    If is_X_Section = False Then
                        Trao_Doi_Gia_Tri2(cxx3, cyy3)
                        Trao_Doi_Gia_Tri2(xx3, yy3)
                    End If
                    Add_Line2(Xo + xx + cxx / 2, Yo, Xo + xx3 - cxx3 / 2, Yo, "LA.BT")
                Else
                    Add_Line2(Xo + lx / 2, Yo, Xo + xx + cxx / 2, Yo, "LA.BT")
                End If
            ElseIf i = rs.Count - 1 Then
                Dim strArr2 As String = "id=" & rs(i)
                Dim drc2 As DataRow = Data_Column_Table.Select(strArr2)(0)
                Dim cxx As Integer = drc2("cx")
                Dim cyy As Integer = drc2("cy")
                Dim xx As Integer = drc2("x")
                Dim yy As Integer = drc2("y")
                If is_X_Section = False Then
                    Trao_Doi_Gia_Tri2(cxx, cyy)
                    Trao_Doi_Gia_Tri2(xx, yy)
                End If
                Add_Line2(Xo + lx / 2, Yo, Xo + xx + cxx / 2, Yo, "LA.BT")
            Else
                Dim strArr1 As String = "id=" & rs(i)
                Dim drc1 As DataRow = Data_Column_Table.Select(strArr1)(0)
                Dim strArr2 As String = "id=" & rs(i + 1)
                Dim drc2 As DataRow = Data_Column_Table.Select(strArr2)(0)
                Dim cxx1 As Integer = drc1("cx")
                Dim cyy1 As Integer = drc1("cy")
                Dim xx1 As Integer = drc1("x")
                Dim yy1 As Integer = drc1("y")
                Dim cxx2 As Integer = drc2("cx")
                Dim cyy2 As Integer = drc2("cy")
                Dim xx2 As Integer = drc2("x")
                Dim yy2 As Integer = drc2("y")
                If is_X_Section = False Then
                    Trao_Doi_Gia_Tri2(cxx1, cyy1)
                    Trao_Doi_Gia_Tri2(xx1, yy1)
                    Trao_Doi_Gia_Tri2(cxx2, cyy2)
                    Trao_Doi_Gia_Tri2(xx2, yy2)
                End If
                Add_Line2(Xo + xx1 + cxx1 / 2, Yo, Xo + xx2 - cxx2 / 2, Yo, "LA.BT")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Piles in the cut are drawn with their tops at the cap bottom, Yo - h.
    ''' Tap_Hop_Coc_Theo_Mat_Cat returns horizontal offsets from Xo, which are used directly as
    ''' positions.
    ''' </summary>
    Public Sub Draw_Section_Pile(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim h As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim pile_size As Integer = Data_Pilecap_Table.Rows(0)("pile_size")
        Dim rs As ArrayList = Tap_Hop_Coc_Theo_Mat_Cat(is_X_Section)
        ' With no piles in the cut, count is 0 and the loop draws nothing.
        Dim count As Integer = rs.Count
        For i As Integer = 1 To count
            Add_Pile_Section(Xo + rs(i - 1), Yo - h, pile_size)
        Next
    End Sub

    ''' <summary>
    ''' Main, mid and typical bars are drawn in that order, each routine reading the numbers the
    ''' schedule stored.
    ''' </summary>
    Public Sub Draw_Section_Rebar(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Draw_Section_Rebar_Main_Ex(Xo, Yo, is_X_Section)
        Draw_Section_Rebar_Mid_Ex(Xo, Yo, is_X_Section)
        Draw_Section_Rebar_Typical_Ex(Xo, Yo, is_X_Section)
    End Sub

    ''' <summary>
    ''' Draws the bottom bars, and the top bars when is_have_top_bar, in section. Bars along the cut
    ''' appear as lines or U shapes and crossing bars as dots, with leaders carrying the schedule
    ''' number and diameter/spacing text to the left of the cap.
    ''' </summary>
    Public Sub Draw_Section_Rebar_Main_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim bend_lenght As Integer = Data_Rebar_Table.Rows(0)("bend_lenght")
        Dim phuong As Integer = Data_Pilecap_Table.Rows(0)("phuong_chinh")

        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim h As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim basement_floor_thick As Integer = Data_Rebar_Table.Rows(0)("basement_floor_thick")
        Dim is_have_top_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_top_bar")
        Dim is_have_mid_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_mid_bar")
        Dim is_have_typical_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_typical_bar")
        Dim is_have_basement_floor As Boolean = Data_Rebar_Table.Rows(0)("is_have_basement_floor")

        Dim fxb As Integer = Data_Rebar_Table.Rows(0)("fxb")
        Dim axb As Integer = Data_Rebar_Table.Rows(0)("axb")
        Dim shxb As Integer = Data_Rebar_Table.Rows(0)("shxb")
        Dim fyb As Integer = Data_Rebar_Table.Rows(0)("fyb")
        Dim ayb As Integer = Data_Rebar_Table.Rows(0)("ayb")
        Dim shyb As Integer = Data_Rebar_Table.Rows(0)("shyb")
        Dim fxt As Integer = Data_Rebar_Table.Rows(0)("fxt")
        Dim axt As Integer = Data_Rebar_Table.Rows(0)("axt")
        Dim shxt As Integer = Data_Rebar_Table.Rows(0)("shxt")
        Dim fyt As Integer = Data_Rebar_Table.Rows(0)("fyt")
        Dim ayt As Integer = Data_Rebar_Table.Rows(0)("ayt")
        Dim shyt As Integer = Data_Rebar_Table.Rows(0)("shyt")

        ' Force_xz_In_Process decides which bottom layer is lower. It stays True except for an X
        ' cut with phuong 2 or a Y cut with phuong 1. When True, the bar along the cut (y1) is the
        ' lower layer and the crossing dots (y2) sit SYS_Rebar_Ao_2 above it; when False the order
        ' is swapped.
        Dim Force_xz_In_Process As Boolean = True
        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(lx, ly)
            Trao_Doi_Gia_Tri2(fxb, fyb)
            Trao_Doi_Gia_Tri2(axb, ayb)
            Trao_Doi_Gia_Tri2(shxb, shyb)
            Trao_Doi_Gia_Tri2(fxt, fyt)
            Trao_Doi_Gia_Tri2(axt, ayt)
            Trao_Doi_Gia_Tri2(shxt, shyt)
            If phuong = 1 Then Force_xz_In_Process = False
        End If
        If is_X_Section = True Then
            If phuong = 2 Then Force_xz_In_Process = False
        End If

        '----------------------------------------------------------------
        ' Rebar at bottom face (Hai lop thep thang goc)
        '----------------------------------------------------------------
        Dim y1 As Decimal
        Dim y2 As Decimal
        Dim x1 As Decimal
        Dim x2 As Decimal

        If Force_xz_In_Process Then
            y1 = Yo - h + 100 + SYS_Rebar_Ao
            y2 = y1 + SYS_Rebar_Ao_2
        Else
            y2 = Yo - h + 100 + SYS_Rebar_Ao
            y1 = y2 + SYS_Rebar_Ao_2
        End If
        ' Bars along the cut stop SYS_Rebar_Ao inside each side face. They step a further
        ' SYS_Rebar_Ao_2 inward when a U bar is used, and again when mid bars exist.
        x1 = Xo - lx / 2 + SYS_Rebar_Ao
        x2 = Xo + lx / 2 - SYS_Rebar_Ao
        If is_have_top_bar Or is_have_basement_floor Then
            x1 = x1 + SYS_Rebar_Ao_2
            x2 = x2 - SYS_Rebar_Ao_2
        End If

        If is_have_mid_bar = True Then
            x1 = x1 + SYS_Rebar_Ao_2
            x2 = x2 - SYS_Rebar_Ao_2
        End If

        ' The bar is straight only in the case where the schedule also lists straight bars (no top
        ' bar and no basement floor); otherwise it is a U bar with bend_lenght legs, matching the
        ' C_Type 8 entries.
        If is_have_top_bar = False And is_have_basement_floor = False Then
            Add_Line2(x1, y1, x2, y1, "LA.TC")

        Else
            Add_U_Bar_with_Round(x1, y1 + bend_lenght, x2 - x1, bend_lenght, True)
        End If


        '****************************************************
        'Yy--------------------
        Dim count As Integer = Math.Round((lx - 150) / ayb) + 1
        ' The dots for the crossing bars use the schedule's count formula and are centred on Xo.
        ' Example: lx 2000 and ayb 200 give 10 dots from Xo - 900 to Xo + 900.
        For i As Integer = 1 To count
            Add_SNode2(Xo - (count - 1) * ayb / 2 + (i - 1) * ayb, y2)
        Next
        ''Label
        Dim xtext As Integer = Xo - lx / 2 - 450
        ' xnode1 and xnode2 are the positions of the second and third dots, where the crossing-bar
        ' leader lands.
        Dim xnode1 As Integer = Xo - (count - 1) * ayb / 2 + ayb
        Dim xnode2 As Integer = xnode1 + ayb
        ' Bottom labels go below the lean concrete: the crossing-bar label 162.5 below the cap
        ' bottom, and the along-cut label a further 125 lower.
        Dim ytext As Integer = Yo - h - 100 - 62.5


        Add_SoThep2(xtext - 62.5, ytext, shyb)
        ' %%c is the AutoCAD code for the diameter symbol; the text reads diameter,
        ' SYS_Rebar_ASymbol, then spacing.
        Dim th3 As String = "%%c" & fyb & SYS_Rebar_ASymbol & ayb
        Add_Text_L_SMText2(xtext + 25, ytext + 20, th3)
        Add_Line2(xtext, ytext, xnode2, ytext, "LA.KHAC")
        Add_Line2(xnode1, ytext, xnode1, y2, "LA.KHAC")
        Add_Line2(xnode2, ytext, xnode2, y2, "LA.KHAC")

        'Xx-------------------------
        Dim ytext2 As Integer = Yo - h - 100 - 62.5 - 125
        Add_SoThep2(xtext - 62.5, ytext2, shxb)
        Dim th4 As String = "%%c" & fxb & SYS_Rebar_ASymbol & axb
        Add_Text_L_SMText2(xtext + 25, ytext2 + 20, th4)
        ' Despite its name, ynode1 is an X position: the midpoint of xnode1 and xnode2, where the
        ' along-cut bar's leader drops.
        Dim ynode1 As Decimal = xnode1 / 2 + xnode2 / 2

        Add_Line2(xtext, ytext2, ynode1, ytext2, "LA.KHAC")
        Add_Line2(ynode1, ytext2, ynode1, y1, "LA.KHAC")
        Add_Stick2(ynode1, y1)
        '********************************
        ' rebar in Top
        '----------------------------------------------------------------

        If is_have_top_bar = True Then
            ' At the top, the along-cut bar is the outer layer, SYS_Rebar_Ao below the top face,
            ' when Force_xz_In_Process is True, with the crossing layer below it; otherwise the
            ' two swap.
            If Force_xz_In_Process Then
                y1 = Yo - SYS_Rebar_Ao
                y2 = y1 - SYS_Rebar_Ao_2
            Else
                y2 = Yo - SYS_Rebar_Ao
                y1 = y2 - SYS_Rebar_Ao_2
            End If


            x1 = Xo - lx / 2 + SYS_Rebar_Ao
            x2 = Xo + lx / 2 - SYS_Rebar_Ao
            If is_have_mid_bar = True Then
                x1 = x1 + SYS_Rebar_Ao_2
                x2 = x2 - SYS_Rebar_Ao_2
            End If

            ' Top U-bar legs run down h - 100 - 2 * SYS_Rebar_Ao, and are shortened by 2 *
            ' SYS_Rebar_Ao_2 when the bar is the inner layer.
            Dim L_Bend As Integer = h - 100 - 2 * SYS_Rebar_Ao
            If Force_xz_In_Process = False Then
                L_Bend = h - 100 - 2 * SYS_Rebar_Ao - 2 * SYS_Rebar_Ao_2
            End If

            Add_U_Bar_with_Round(x1, y1, x2 - x1, L_Bend, False)


            count = Math.Round((lx - 150) / ayt) + 1
            For i As Integer = 1 To count
                Add_SNode2(Xo - (count - 1) * ayt / 2 + (i - 1) * ayt, y2)
            Next

            ''Label
            xtext = Xo - lx / 2 - 450
            xnode1 = Xo - (count - 1) * ayt / 2 + ayt
            xnode2 = xnode1 + ayt

            ' Top labels stack above the top face, at 62.5 for the crossing bars and 187.5 for the
            ' along-cut bars.
            ytext = Yo + 62.5
            Dim ytext3 As Integer = Yo + 62.5 + 125
            Add_SoThep2(xtext - 62.5, ytext, shyt)
            Dim ts3 As String = "%%c" & fyt & SYS_Rebar_ASymbol & ayt
            Add_Text_L_SMText2(xtext + 25, ytext + 20, ts3)

            Add_Line2(xtext, ytext, xnode2, ytext, "LA.KHAC")
            Add_Line2(xnode1, ytext, xnode1, y2, "LA.KHAC")
            Add_Line2(xnode2, ytext, xnode2, y2, "LA.KHAC")


            'xx rebar at top face-----------------
            Add_SoThep2(xtext - 62.5, ytext3, shxt)
            Dim ts2 As String = "%%c" & fxt & SYS_Rebar_ASymbol & axt
            Add_Text_L_SMText2(xtext + 25, ytext3 + 20, ts2)
            ynode1 = xnode1 / 2 + xnode2 / 2
            Add_Line2(xtext, ytext3, ynode1, ytext3, "LA.KHAC")
            Add_Line2(ynode1, ytext3, ynode1, y1, "LA.KHAC")
            Add_Stick2(ynode1, y1)

        End If

        '------------------------------------------------------------------
        'Label Rebars for Basement Floor

        If is_have_basement_floor Then
            ' The basement-floor label sits 125 further left than the bar labels. Its leader
            ' carries ticks 30 below the top face and 30 above the floor underside.
            xtext = Xo - lx / 2 - 450 - 125
            xnode1 = Xo - lx / 2 + 150
            ytext = Yo + 62.5
            ytext2 = Yo - basement_floor_thick + 30
            Dim tksth2t As String = "THÉP SÀN TẦNG HẦM"
            Add_Text_L_SMText2(xtext, ytext + 20, tksth2t)
            Add_Line2(xtext, ytext, xnode1, ytext, "LA.KHAC")
            Add_Line2(xnode1, ytext, xnode1, ytext2, "LA.KHAC")
            Add_Stick2(xnode1, Yo - 30)
            Add_Stick2(xnode1, ytext2)

        End If
        '----------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Draws the mid-depth bar layers as pairs of dots just inside both side faces, centred on the
    ''' depth below the basement floor, with a single label on the top layer.
    ''' </summary>
    Public Sub Draw_Section_Rebar_Mid_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim phuong As Integer = Data_Pilecap_Table.Rows(0)("phuong_chinh")
        Dim is_have_mid_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_mid_bar")
        If is_have_mid_bar = False Then Exit Sub

        Dim is_have_basement_floor As Boolean = Data_Rebar_Table.Rows(0)("is_have_basement_floor")
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim h As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim basement_floor_thick As Integer = 0
        If is_have_basement_floor Then
            basement_floor_thick = Data_Rebar_Table.Rows(0)("basement_floor_thick")
        End If
        Dim fm As Integer = Data_Rebar_Table.Rows(0)("fm")
        Dim am As Integer = Data_Rebar_Table.Rows(0)("am")
        Dim shm As Integer = Data_Rebar_Table.Rows(0)("shm")

        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(lx, ly)
        End If

        '----------------------------------------------------------------
        ' Rebar at Mid face
        '----------------------------------------------------------------
        Dim x1 As Integer = Xo - lx / 2 + SYS_Rebar_Ao
        Dim x2 As Integer = Xo + lx / 2 - SYS_Rebar_Ao
        ' Same count as the schedule's mid-bar entry, so the drawn layers and the schedule
        ' quantity agree.
        Dim count As Integer = Math.Round((h - 100 - basement_floor_thick) / am) - 1
        If count <= 0 Then Exit Sub
        ' Layers are centred on the middle of the depth from the floor underside down to 100 above
        ' the cap bottom, then raised by SYS_Rebar_Ao_2. Example: Yo 0, h 1200, no floor and am
        ' 300 give count 3 and layers at -250, -550 and -850, each plus SYS_Rebar_Ao_2.
        Dim ynode As Integer = Yo - basement_floor_thick - (h - 100 - basement_floor_thick) / 2 + (count - 1) / 2 * am + SYS_Rebar_Ao_2
        For i As Integer = 1 To count
            Add_SNode2(x1, ynode - (i - 1) * am)
            Add_SNode2(x2, ynode - (i - 1) * am)
        Next

        ''Label
        Dim xtext As Integer = Xo - lx / 2 - 450
        Add_SoThep2(xtext - 62.5, ynode, shm)
        Dim ts4 As String = "%%c" & fm & SYS_Rebar_ASymbol & am
        ' A single layer has no spacing, so its text shows only the diameter.
        If count = 1 Then ts4 = "%%c" & fm
        Add_Text_L_SMText2(xtext + 25, ynode + 20, ts4)
        Add_Line2(xtext, ynode, x1 - 30, ynode, "LA.KHAC")
        ' A circle of radius 30 marks the top-left dot that the leader points to.
        Add_Circle2c(x1, ynode, 30, "LA.KHAC")
    End Sub

    ''' <summary>
    ''' Draws the typical bars in section. Vertical bars stand at spacing at across the width, and
    ''' horizontal U-bar layers fill the depth below the floor, with dots for the crossing bars and
    ''' three labels. With a basement floor it adds L bars down each side and their label.
    ''' </summary>
    Public Sub Draw_Section_Rebar_Typical_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim phuong As Integer = Data_Pilecap_Table.Rows(0)("phuong_chinh")
        Dim is_have_typical_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_typical_bar")
        Dim is_have_mid_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_mid_bar")
        Dim is_have_basement_floor As Boolean = Data_Rebar_Table.Rows(0)("is_have_basement_floor")

        If is_have_typical_bar = False Then Exit Sub
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim h As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim basement_floor_thick As Integer = 0
        If is_have_basement_floor Then
            basement_floor_thick = Data_Rebar_Table.Rows(0)("basement_floor_thick")
        End If
        Dim axb As Integer = Data_Rebar_Table.Rows(0)("axb")
        Dim ayb As Integer = Data_Rebar_Table.Rows(0)("ayb")
        Dim ft As Integer = Data_Rebar_Table.Rows(0)("ft")
        Dim at As Integer = Data_Rebar_Table.Rows(0)("at")
        Dim sht As Integer = Data_Rebar_Table.Rows(0)("sht")
        Dim sht2 As Integer = Data_Rebar_Table.Rows(0)("sht2")
        Dim sht3 As Integer = Data_Rebar_Table.Rows(0)("sht3")
        Dim sht4 As Integer = Data_Rebar_Table.Rows(0)("sht4")

        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(lx, ly)
            ' sht2 and sht3 are paired like lx and ly, because the schedule's sht2 set runs along
            ' X and its sht3 set along Y.
            Trao_Doi_Gia_Tri2(sht2, sht3)
        End If

        Dim x1 As Integer = Xo - lx / 2 + SYS_Rebar_Ao
        Dim x2 As Integer = Xo + lx / 2 - SYS_Rebar_Ao
        ' Vertical bars run between SYS_Rebar_Ao plus two SYS_Rebar_Ao_2 inside the top face and
        ' the same distance inside the bottom cover of 100.
        Dim y1 As Integer = Yo - SYS_Rebar_Ao - 2 * SYS_Rebar_Ao_2
        Dim y2 As Integer = Yo - h + 100 + SYS_Rebar_Ao + 2 * SYS_Rebar_Ao_2
        ' Assigning a division to Integer rounds halves to even. Example: x2 - x1 of 1900 and at
        ' 400 give 4.75, so 5 vertical bars centred on Xo at offsets -800, -400, 0, 400 and 800.
        Dim count1 As Integer = (x2 - x1) / at
        ' The depth count takes the depth below the floor less the 100 cover: h 1200, no floor and
        ' at 400 give 2.75, so 3 layers.
        Dim count2 As Integer = (h - 100 - basement_floor_thick) / at

        For i As Integer = 1 To count1
            Add_Typical_Bar(Xo - (count1 - 1) * at / 2 + (i - 1) * at, y1, y2)
        Next

        Dim xT As Integer = Xo - (count1 - 1) * at / 2 - SYS_Rebar_Doan_Be_Moc_Draw / 2 - 375
        Dim xT2 As Integer = xT + 375
        Dim yT As Integer = y1 / 2 + y2 / 2
        Add_SoThep2(xT - 62.5, yT, sht)
        Dim tspbt3 As String = "%%c" & ft
        Add_Text_M_SMText2(xT + 175, yT + 20, tspbt3)
        Dim tspbt4 As String = SYS_Rebar_ASymbol & at & "x" & at
        Add_Text_M_SMText2(xT + 175, yT - 90, tspbt4)
        Add_Line2(xT, yT, xT2, yT, "LA.KHAC")
        Add_Stick2(xT2, yT)


        For j As Integer = 1 To count2
            ' Layers use the same centring as the mid bars, spaced at, so the middle layer sits at
            ' mid-depth of the part below the floor.
            Dim yj As Decimal = Yo - basement_floor_thick - (h - 100 - basement_floor_thick) / 2 + (count2 - 1) / 2 * at - (j - 1) * at
            ' Each U bar starts SYS_Rebar_Ao_2 left of x1 and spans lx - 2 * SYS_Rebar_Ao + 2 *
            ' SYS_Rebar_Ao_2.
            Add_U_Bar(Xo - lx / 2 + SYS_Rebar_Ao - SYS_Rebar_Ao_2, yj, lx - 2 * SYS_Rebar_Ao + 2 * SYS_Rebar_Ao_2, SYS_Rebar_Doan_Be_Moc_Draw, False)
            For i As Integer = 1 To count1
                Dim xj As Decimal = Xo - (count1 - 1) * at / 2 + (i - 1) * at
                ' Dots for the crossing horizontal bars sit half of SYS_Rebar_Doan_Be_Moc_Draw
                ' plus SYS_Rebar_Ao_2 left of each vertical bar, and SYS_Rebar_Ao_2 above the
                ' layer.
                Add_SNode2(xj - SYS_Rebar_Doan_Be_Moc_Draw / 2 - SYS_Rebar_Ao_2, yj + SYS_Rebar_Ao_2)
            Next
        Next

        'xx theo phuong ngang Moi canh mong
        xT = x1 * 1 / 4 + x2 * 3 / 4 - 375
        ' The sht2 label is placed three quarters of the way across. Its leader runs 375 and then
        ' drops 150, ending on the top layer.
        xT2 = xT + 375
        yT = Yo - basement_floor_thick - (h - 100 - basement_floor_thick) / 2 + (count2 - 1) / 2 * at + 150
        Add_SoThep2(xT - 62.5, yT, sht2)
        Dim tspbt5 As String = "%%c" & ft
        Add_Text_M_SMText2(xT + 175, yT + 20, tspbt5)
        Dim tspbt6 As String = SYS_Rebar_ASymbol & at & "x" & at
        Add_Text_M_SMText2(xT + 175, yT - 90, tspbt6)
        Add_Line2(xT, yT, xT2, yT, "LA.KHAC")
        Add_Line2(xT2, yT, xT2, yT - 150, "LA.KHAC")
        Add_Stick2(xT2, yT - 150)
        ''
        xT = Xo - (count1 - 1) * at / 2 - SYS_Rebar_Doan_Be_Moc_Draw / 2 - SYS_Rebar_Ao_2 - 375
        xT2 = xT + 375
        ' This reduces to the top layer plus 150, since the SYS_Rebar_Ao_2 terms cancel. The
        ' leader ends in a circle at the height and X of the top layer's leftmost dot.
        yT = Yo - basement_floor_thick - (h - 100 - basement_floor_thick) / 2 + (count2 - 1) / 2 * at + SYS_Rebar_Ao_2 + 150 - SYS_Rebar_Ao_2
        Add_SoThep2(xT - 62.5, yT, sht3)
        Dim tspbt7 As String = "%%c" & ft
        Add_Text_M_SMText2(xT + 175, yT + 20, tspbt7)
        Dim tspbt8 As String = SYS_Rebar_ASymbol & at & "x" & at
        Add_Text_M_SMText2(xT + 175, yT - 90, tspbt8)
        Add_Line2(xT, yT, xT2, yT, "LA.KHAC")
        Add_Line2(xT2, yT, xT2, yT - 150 + SYS_Rebar_Ao_2 + 30, "LA.KHAC")
        Add_Circle2c(xT2, yT - 150 + SYS_Rebar_Ao_2, 30, "LA.KHAC")
        ' With a basement floor, L bars start at the inner bar line on each side and run down
        ' total_Ld; Ld is passed with opposite signs on the two sides.
        If is_have_basement_floor Then
            x1 = Xo - lx / 2 + SYS_Rebar_Ao
            If is_have_mid_bar Then x1 += SYS_Rebar_Ao_2
            y1 = Yo - SYS_Rebar_Ao - 2 * SYS_Rebar_Ao_2
            Dim Ld As Integer = SYS_Rebar_Doan_Be_Moc_Draw
            Dim total_Ld As Integer = h - 100 - 2 * SYS_Rebar_Ao - 2 * SYS_Rebar_Ao_2
            Add_L_Bar(x1, y1, Ld, -total_Ld)
            x1 = Xo + lx / 2 - SYS_Rebar_Ao
            If is_have_mid_bar Then x1 = x1 - SYS_Rebar_Ao_2
            Add_L_Bar(x1, y1, -Ld, -total_Ld)


            xT = Xo - lx / 2 - 450
            xT2 = Xo - lx / 2 + SYS_Rebar_Ao
            If is_have_mid_bar Then xT2 = xT2 + SYS_Rebar_Ao_2

            yT = Yo - basement_floor_thick / 2
            Add_SoThep2(xT - 62.5, yT, sht4)
            Dim tspbt As String = "%%c" & ft & SYS_Rebar_ASymbol & axb
            Add_Text_L_SMText2(xT + 25, yT + 20, tspbt)
            ' The spacing text follows the bottom mesh that set the sht4 count; ayb is added in
            ' brackets only when it differs from axb.
            If axb <> ayb Then
                tspbt = "(" & SYS_Rebar_ASymbol & ayb & ")"
                Add_Text_L_SMText2(xT + 25, yT - 95, tspbt)
            End If

            Add_Line2(xT, yT, xT2, yT, "LA.KHAC")
            Add_Stick2(xT2, yT)
        End If


    End Sub

    ''' <summary>
    ''' Draws column bars for each column in the cut through Add_Column_Rebar, which receives the
    ''' column row and the cut direction.
    ''' </summary>
    Public Sub Draw_Section_Column_Rebar_Ex(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        For Each r As Integer In Tap_Hop_Cot_Theo_Mat_Cat(is_X_Section)
            Dim drc As DataRow = Data_Column_Table.Select("id=" & r)(0)
            Add_Column_Rebar(Xo, Yo, drc, is_X_Section)
        Next
    End Sub

    ''' <summary>
    ''' Dimensions the section. A chain below runs through the pile positions, the lean concrete
    ''' overhangs and the overall width, with the title underneath. A vertical chain on the right
    ''' covers the lean concrete, cover and remaining depth, followed by the column bar projections
    ''' above the top and the level mark el.
    ''' </summary>
    Public Sub Draw_Section_DIM(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim h As Integer = Data_Pilecap_Table.Rows(0)("h")
        If is_X_Section = False Then Trao_Doi_Gia_Tri2(lx, ly)

        Dim rs As ArrayList = Tap_Hop_Coc_Theo_Mat_Cat(is_X_Section)
        Dim dx As Decimal = 350
        ' All horizontal dimensions share dy, 350 below the cap bottom.
        Dim dy As Decimal = Yo - h - dx
        ' One pile gives two dimensions, from the pile to each edge. Several piles give edge to
        ' first, each pile to the next, and last to edge; piles at -600 and 600 with lx 2400 give
        ' 600, 1200 and 600. With no piles, no chain is drawn.
        If rs.Count = 1 Then
            Dim myx As Decimal = Xo + rs(0)
            Add_DimX2(myx, Xo - lx / 2, dy, -150)
            Add_DimX2(myx, Xo + lx / 2, dy, -150)
        Else
            For i As Integer = 1 To rs.Count
                If i = 1 Then
                    Dim rs1 As Decimal = Xo + rs(i - 1)
                    Dim rs2 As Decimal = Xo + rs(i)
                    Add_DimX2(Xo - lx / 2, rs1, dy, -150)
                    Add_DimX2(rs1, rs2, dy, -150)
                ElseIf i = rs.Count Then
                    Dim rs1 As Decimal = Xo + rs(i - 1)
                    Add_DimX2(rs1, Xo + lx / 2, dy, -150)
                Else
                    Dim rs1 As Decimal = Xo + rs(i - 1)
                    Dim rs2 As Decimal = Xo + rs(i)
                    Add_DimX2(rs1, rs2, dy, -150)
                End If
            Next
        End If

        ''Diemension Norlazo Mong---------------------------------------------
        Add_DimX2(Xo - lx / 2 - 100, Xo - lx / 2, dy, -150)
        Add_DimX2(Xo + lx / 2, Xo + lx / 2 + 100, dy, -150)
        Add_DimX2(Xo - lx / 2, Xo + lx / 2, dy, -300)
        Dim ts2 As String = "%%u" + "MẶT CẮT 1-1"
        Add_Text_M_BIGText_with_Layer_WFactor2(Xo, dy - 300 - 300, ts2, "LA.TEXT")

        'Diemension B Dai
        Dim dx4 As Decimal = Xo + lx / 2 + 150
        ' The vertical chain covers 100 of lean concrete, 100 to the bottom cover level and h -
        ' 100 to the top, then h overall at the outer offset.
        Add_DimY2(dx4, Yo - h - 100, Yo - h, 150)
        Add_DimY2(dx4, Yo - h, Yo - h + 100, 150)
        Add_DimY2(dx4, Yo - h + 100, Yo, 150)
        Add_DimY2(dx4, Yo - h, Yo, 300)

        'Add Elevation
        Dim rsCot As ArrayList = Tap_Hop_Cot_Theo_Mat_Cat(is_X_Section)
        ' The bar projection is dimensioned for the last column returned for the cut, using the
        ' same ld1/ld2 formulas as the schedule.
        Dim id As Integer = rsCot(rsCot.Count - 1)
        Dim drc As DataRow = Data_Column_Table.Select("id=" & id)(0)
        Dim is_lap_at_bottom As Boolean = Data_Pilecap_Table.Rows(0)("is_lap_at_bottom")
        Dim lap_lenght As Integer = Data_Pilecap_Table.Rows(0)("lap_lenght")
        Dim ht As Integer = Data_Pilecap_Table.Rows(0)("ht")
        Dim el As Decimal = Data_Pilecap_Table.Rows(0)("el")
        Dim is_single As Integer = drc("is_single")
        Dim f1 As Integer = drc("f1")
        Dim sh1 As Integer = drc("sh1")
        Dim f2 As Integer = drc("f2")
        Dim sh2 As Integer = drc("sh2")
        Dim ld1 As Integer = lap_lenght * f1
        Dim ld2 As Integer = 2 * lap_lenght * f1
        If is_lap_at_bottom = False Then
            ld1 = ht / 2 - 5 * f1
            ld2 = ht / 2 + (lap_lenght + 5) * f1
        End If

        ' One bar set gives one dimension at the outer offset. Two sets chain ld1 and ld2 - ld1,
        ' then add the total ld2 outside.
        If is_single = -1 Then
            Add_DimY2(dx4, Yo, Yo + ld1, 300)
        Else
            Add_DimY2(dx4, Yo, Yo + ld1, 150)
            Add_DimY2(dx4, Yo + ld1, Yo + ld2, 150)
            Add_DimY2(dx4, Yo, Yo + ld2, 300)
        End If
        ' The level mark carrying el is placed at the top face, beyond the outer dimension line.
        Add_CosCD2(dx4 + 300 + 50, Yo, el)

    End Sub

    ''' <summary>
    ''' Stacks one section per column in the cut, starting at Yo and moving down by that column's cy
    ''' plus 1200 each time. Numbers start at 2, as the column markers in Draw_Section_Border do, so
    ''' each section matches its marker.
    ''' </summary>
    Public Sub Draw_Column_Section(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)
        Dim rs2 As ArrayList = Tap_Hop_Cot_Theo_Mat_Cat(is_X_Section)
        Dim y As Decimal = Yo
        Dim count As Integer = 1
        For Each r As Integer In rs2
            count += 1
            Dim drc As DataRow = Data_Column_Table.Select("id=" & r)(0)
            Add_Column_Section(Xo, y, drc, count)
            y = y - drc("cy") - 1200
        Next
    End Sub
End Module
