' Draws a pile-cap detail into the AutoCAD working database from shared tables: the cap and rebar
' settings in row 0 of Data_Pilecap_Table and Data_Rebar_Table, plus every row of
' Data_Column_Table and Data_Pile_Table. Draw_Main drives the run. It first fills the bar schedule
' TK_List2 and writes each bar group's mark number back into the rebar row and the column rows. It
' then draws the schedule table, the plan, the cross-section 1-1 and the column sections. The plan
' and section routines label bars with those stored marks (shxb, shm, sht2, sh1 and the like), so
' the schedule pass must run before them. For a y-direction cut, the section routines pass their
' x/y pairs through Trao_Doi_Gia_Tri2 and use the down and up beams as the left and right ones.
' When TuyenTinh is set and so_canh is 1, 2 or 3, bar lengths and plan bars follow the boundary
' polyline from Get_Pilecap_Boundary instead of the plain lx and ly formulas.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Module HelpPFD
#Region "DRAW_MAIN"
    ''' <summary>
    ''' Builds the whole drawing around plan centre (Xo, Yo) and returns the TK_Infor that
    ''' Draw_Thong_Ke2 filled. The order of calls matters. The schedule pass writes the marks that
    ''' every later labelling call reads back from the data rows. The section origin is derived from
    ''' plan values so that the section and its column bars sit wholly below the plan.
    ''' </summary>
    Public Function Draw_Main(Xo As Decimal, Yo As Decimal) As Mat_Bang_Dam.CauKienInfor
        Dim w As Integer = Data_Pilecap_Table.Rows(0)("lx")
        ' The returned object is discarded; only the side effects are needed. TK_List2 and TK_Num2
        ' are refilled, and the mark columns are written before any drawing routine reads them:
        ' shxb, shyb, shxt, shyt, shm and sht to sht4 in the rebar row, and sh1 to sh3 in each
        ' column row.
        Draw_Tap_Hop_Thong_Ke_Cot_Thep()

        Dim TK_Infor As New Mat_Bang_Dam.CauKienInfor With {.Steels = New List(Of Mat_Bang_Dam.SteelInfor)}
        ' The schedule table is anchored lx + 3000 to the left of the plan centre, at the centre's
        ' height. Example: Xo = 0 and lx = 2400 put it at x = -5400, clear of the cap's left edge
        ' at -1200.
        Draw_Thong_Ke2(New Point3d(Xo - w - 3000, Yo, 0), TK_Infor)

        ' Kiem tra chieu section theo phuong x hay theo phuong y (Ve section theo chieu y nguoc voi chieu x).
        Dim isXsection As Boolean = Data_Pilecap_Table.Rows(0)("is_x_section")
        ' The plan is drawn at the same centre as everything else. isXsection only decides whether
        ' the plan's 1-1 cut markers are placed across x or across y.
        Draw_Plan_Border(Xo, Yo, isXsection)
        Draw_Plan_Pile(Xo, Yo)
        Draw_Plan_Rebar(Xo, Yo)
        Draw_Plan_Column(Xo, Yo)
        Draw_Plan_DIM(Xo, Yo)
        Dim dly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim dh As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim is_lap_at_bottom As Boolean = Data_Pilecap_Table.Rows(0)("is_lap_at_bottom")
        Dim lap_lenght As Integer = Data_Pilecap_Table.Rows(0)("lap_lenght")
        Dim ht As Integer = Data_Pilecap_Table.Rows(0)("ht")
        ' MaxB ends as the tallest column-bar projection among all columns, measured above the
        ' stub. This lets the section below the plan leave room for the highest column wherever it
        ' stands.
        Dim MaxB = 0
        Dim ha_cot As Integer = Data_Pilecap_Table.Rows(0)("h_cocot")
        For Each dong As DataRow In Data_Column_Table.Rows
            Dim is_single As Integer = dong("is_single")
            Dim f1 As Integer = dong("f1")
            Dim f2 As Integer = dong("f2")
            ' When the lap is at the bottom, a single bar group projects one lap length
            ' (lap_lenght * f1) and a double group projects two. Example: lap_lenght = 40 and f1 =
            ' 20 give nt1 = 800 and nt2 = 1600.
            Dim nt1 = lap_lenght * f1
            Dim nt2 = 2 * lap_lenght * f1
            ' Doi voi cot neo trong mong.
            If is_lap_at_bottom = False Then
                ' Anchored bars are measured from mid-height of ht: the first group ends 5
                ' diameters below it and the second ends lap_lenght + 5 diameters above it.
                ' Example: ht = 3000, f1 = 20 and lap_lenght = 40 give nt1 = 1500 - 100 = 1400 and
                ' nt2 = 1500 + 900 = 2400.
                nt1 = ht / 2 - 5 * f1
                nt2 = ht / 2 + (lap_lenght + 5) * f1
            End If
            ' is_single = -1 (the integer form of True) marks a single bar group, so only nt1
            ' counts. Any other value counts the longer second group nt2.
            If is_single = -1 Then
                MaxB = Math.Max(MaxB, nt1)
            Else
                MaxB = Math.Max(MaxB, nt2)
            End If
        Next
        ' Yaxis_Section is the section's cap top. It is set so that the highest column bar, which
        ' ends ha_cot + MaxB above that top, stops 1500 below the plan's lower edge Yo - dly/2.
        ' Example: Yo = 0, dly = 2000, MaxB = 800 and ha_cot = 500 give Yaxis_Section = -3800,
        ' with the bar top at -2500.
        Dim Yaxis_Section As Decimal = Yo - dly / 2 - MaxB - 1500 - ha_cot

        ' All section parts share Yaxis_Section as the cap top. The border comes first, then the
        ' piles under the cap, the cap bars, and the column bars above it.
        Draw_Section_Border(Xo, Yaxis_Section, isXsection)
        Draw_Section_Pile(Xo, Yaxis_Section, isXsection)
        Draw_Section_Rebar(Xo, Yaxis_Section, isXsection)
        Draw_Section_Column_Rebar_Ex(Xo, Yaxis_Section, isXsection)

        ' The column-bar shop drawing is added only in TuyenTinh mode. It uses the same section
        ' origin and cut direction.
        If TuyenTinh Then
            Draw_Column_Rebar_ShopDrawing(Xo, Yaxis_Section, isXsection)
        End If

        ' Dimensions are drawn after the section bodies. This call also places the MẶT CẮT 1-1
        ' title and the level marks beside the section.
        Draw_Section_DIM(Xo, Yaxis_Section, isXsection)

        ' The widest column (largest cx) sets the horizontal gap to the column sections. Select
        ' with an empty filter returns every row sorted by cx descending, so index 0 is the
        ' widest. With no column rows the index throws.
        Dim col_r As DataRow = Data_Column_Table.Select("", "cx DESC")(0)
        If isXsection = False Then
            ' For a y-direction cut, w goes through Trao_Doi_Gia_Tri2 with dly, the same call the
            ' section routines make on lx and ly. The offset below then uses the width the section
            ' was drawn with.
            Trao_Doi_Gia_Tri2(w, dly)
        End If

        ' Column sections start 1750 past the section's right edge, plus half the widest column.
        ' Example: Xo = 0, w = 2400 and cx = 600 give x = 1200 + 1750 + 300 = 3250.
        Draw_Column_Section(Xo + w / 2 + 1750 + col_r("cx") / 2, Yaxis_Section, isXsection)

        Return TK_Infor
    End Function
#End Region

#Region "Draw Plan"
    ''' <summary>
    ''' Fills the bar schedule TK_List2 from row 0 of the rebar and pile-cap tables and from each
    ''' column row. Entry 1 is the cap header. Each later entry is a bar group whose B_Name is
    ''' TK_Num2 - 1, so marks run 1, 2, 3 in the order groups are added. Each mark is written into
    ''' the data-row column that the drawing routines read later. The returned CauKienInfor keeps an
    ''' empty Steels list.
    ''' </summary>
    Public Function Draw_Tap_Hop_Thong_Ke_Cot_Thep() As Mat_Bang_Dam.CauKienInfor
        A1B2C3()
        Dim TK_Infor As New Mat_Bang_Dam.CauKienInfor With {.Steels = New List(Of Mat_Bang_Dam.SteelInfor)}

        Dim row_R As DataRow = Data_Rebar_Table.Rows(0)
        ' A DBNull flag reads as False, so a missing value behaves like an unchecked option.
        ' AndAlso stops the Boolean conversion from running on DBNull.
        Dim dr_is_have_top_bar As Boolean = Not IsDBNull(row_R("is_have_top_bar")) AndAlso row_R("is_have_top_bar")
        Dim dr_is_have_mid_bar As Boolean = Not IsDBNull(row_R("is_have_mid_bar")) AndAlso row_R("is_have_mid_bar")
        Dim dr_is_have_typical_bar As Boolean = Not IsDBNull(row_R("is_have_typical_bar")) AndAlso row_R("is_have_typical_bar")
        Dim dr_is_have_basement_floor As Boolean = Not IsDBNull(row_R("is_have_basement_floor")) AndAlso row_R("is_have_basement_floor")

        ' Phan du lieu dung de ve mong.
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim h As Integer = Data_Pilecap_Table.Rows(0)("h")
        ' basement_floor_thick stays 0 without a basement floor, so the mid and typical bar counts
        ' below then use the full working height h - 100 or h - 200.
        Dim basement_floor_thick As Integer = 0
        If dr_is_have_basement_floor = True Then basement_floor_thick = Data_Rebar_Table.Rows(0)("basement_floor_thick")
        Dim fxb As Integer = row_R("fxb")
        Dim axb As Integer = row_R("axb")
        Dim shxb As Integer = row_R("shxb")
        Dim fyb As Integer = row_R("fyb")
        Dim ayb As Integer = row_R("ayb")
        Dim fxt As Integer = row_R("fxt")
        Dim axt As Integer = row_R("axt")
        Dim fyt As Integer = row_R("fyt")
        Dim ayt As Integer = row_R("ayt")

        Dim fm As Integer = Data_Rebar_Table.Rows(0)("fm")
        Dim am As Integer = Data_Rebar_Table.Rows(0)("am")
        Dim ft As Integer = Data_Rebar_Table.Rows(0)("ft")
        Dim at As Integer = Data_Rebar_Table.Rows(0)("at")
        Dim bend_lenght As Integer = Data_Rebar_Table.Rows(0)("bend_lenght")
        ' A DBNull stub height or cap quantity falls back to 0. The column bar lengths then reduce
        ' to the cap part alone, and the header shows a quantity of 0.
        Dim hcc As Integer = If(IsDBNull(Data_Pilecap_Table.Rows(0)("h_cocot")), 0, Data_Pilecap_Table.Rows(0)("h_cocot"))
        Dim slck_dai_mong As Integer = If(IsDBNull(Data_Pilecap_Table.Rows(0)("slck_dai_mong")), 0, Data_Pilecap_Table.Rows(0)("slck_dai_mong"))

        Dim soluongdai As Decimal = CDec(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxcad_altarix.com", "soluongdai", Nothing))
        ' vunglap is the cover taken off both ends of a bar. Every span below is a cap dimension
        ' minus 2 * bv_thep_mong().
        Dim vunglap As Integer = 2 * bv_thep_mong()
        ' Counting restarts here. Slot 1 becomes the header, holding the cap label and the number
        ' of identical caps in E_SL, and each bar group fills the next slot from 2 onward.
        TK_Num2 = 1
        With TK_List2(TK_Num2)
            .A_Symbol = 1
            .B_Name = Data_Pilecap_Table.Rows(0)("label")
            .E_SL = slck_dai_mong
        End With
        ' Each bar count is the clear span divided by the spacing, rounded up, plus one starting
        ' bar. Example: ly = 2000, bv_thep_mong() = 50 and axb = 200 give ceiling(1900 / 200) + 1
        ' = 11 bars. Bars along x are counted across ly, and bars along y across lx.
        Dim shxb_Acc As Double = Math.Ceiling((ly - 2 * bv_thep_mong()) / axb) + 1
        Dim shyb_Acc As Double = Math.Ceiling((lx - 2 * bv_thep_mong()) / ayb) + 1
        Dim shxt_Acc As Double = Math.Ceiling((ly - 2 * bv_thep_mong()) / axt) + 1
        Dim shyt_Acc As Double = Math.Ceiling((lx - 2 * bv_thep_mong()) / ayt) + 1
        Dim is_cosf As Integer = Data_Pilecap_Table.Rows(0)("so_canh")
        ' Boundary-based mode also covers plain rectangles (so_canh 1), not only the 5- and
        ' 6-sided caps, but only when TuyenTinh is set.
        Dim is_five_edges As Boolean = TuyenTinh AndAlso
            (is_cosf = 1 OrElse is_cosf = 2 OrElse is_cosf = 3)
        Dim _lstPoly = CType(Nothing, Polyline)

        If is_five_edges Then
            Dim ddphuongchinh_lx As Integer = Data_Pilecap_Table.Rows(0)("phuong_ve")
            Dim _ddlx1 As Double = Data_Pilecap_Table.Rows(0)("lx1")
            Dim _ddly1 As Double = Data_Pilecap_Table.Rows(0)("ly1")
            ' The boundary here is built at origin (0, 0) because only bar lengths are taken from
            ' it. Draw_Plan_Rebar builds its own copy at the plan centre for drawing.
            _lstPoly = Get_Pilecap_Boundary(is_cosf, ddphuongchinh_lx, 0, 0, lx, ly, _ddlx1, _ddly1)
        End If

        '+------------------------------------------------------------------------------+
        '| Main bottom (Co 2 phuong, 1 phuong dai 1 phuong chinh)
        '+------------------------------------------------------------------------------+
        Dim ShowDim = Sub(PhuongRai As Integer, F As Integer, A As Integer, defaultLength As Double, defaultBendLength As Double, defaultSL As Double, columnName As String)
                          ' ShowDim adds one bar direction to the schedule and stores its mark in
                          ' row_R(columnName). PhuongRai 1 or 2 picks the direction. In boundary
                          ' mode, Calc_Linear_Rebars returns the bar lengths cut by the outline,
                          ' InsertLinearGroup adds the group, and the stored mark is whatever
                          ' startShm holds after that call. Otherwise a single entry of defaultSL
                          ' bars with straight length defaultLength is added.
                          If is_five_edges Then
                              Dim rebarList As List(Of Double) = Calc_Linear_Rebars(_lstPoly, PhuongRai, A, CDbl(bv_thep_mong()), defaultBendLength)
                              Dim startShm As Integer = 0
                              InsertLinearGroup(TK_Num2, TK_List2, rebarList, F, defaultBendLength, 2, 8, startShm)
                              row_R(columnName) = startShm
                          Else
                              TK_Num2 += 1
                              With TK_List2(TK_Num2)
                                  .A_Symbol = 2
                                  .B_Name = TK_Num2 - 1
                                  ' A positive bend gives type 8 with equal end legs F_L1 and
                                  ' H_L3. A bend of 0 or less gives straight type 1, with no leg
                                  ' fields set.
                                  .C_Type = If(defaultBendLength > 0, 8, 1)
                                  .D_Fi = F
                                  .E_SL = defaultSL
                                  .G_L2 = defaultLength
                                  If defaultBendLength > 0 Then
                                      .F_L1 = defaultBendLength
                                      .H_L3 = defaultBendLength
                                  End If
                                  row_R(columnName) = TK_Num2 - 1
                              End With
                          End If
                      End Sub

        ' The order of calls fixes the marks: bottom x, bottom y, then top x and top y, the top
        ' pair only when top bars exist. The first two branches add the same bottom entries; the
        ' basement flag only changes the typical-bar block further down.
        If dr_is_have_top_bar = False AndAlso dr_is_have_basement_floor = False Then
            ShowDim(1, fxb, axb, lx - vunglap, bend_lenght, shxb_Acc, "shxb")
            ShowDim(2, fyb, ayb, ly - vunglap, bend_lenght, shyb_Acc, "shyb")
        ElseIf dr_is_have_top_bar = False AndAlso dr_is_have_basement_floor Then
            ShowDim(1, fxb, axb, lx - vunglap, bend_lenght, shxb_Acc, "shxb")
            ShowDim(2, fyb, ayb, ly - vunglap, bend_lenght, shyb_Acc, "shyb")
        Else
            ShowDim(1, fxb, axb, lx - vunglap, bend_lenght, shxb_Acc, "shxb")
            ShowDim(2, fyb, ayb, ly - vunglap, bend_lenght, shyb_Acc, "shyb")

            ' Top bars use the same spans as the bottom bars, but their end legs run down the cap:
            ' h - 100 - vunglap. Example: h = 1200 and bv_thep_mong() = 50 give legs of 1000.
            ShowDim(1, fxt, axt, lx - vunglap, h - 100 - vunglap, shxt_Acc, "shxt")
            ShowDim(2, fyt, ayt, ly - vunglap, h - 100 - vunglap, shyt_Acc, "shyt")
        End If

        ' Mid bars are ring bars (type 13) whose sides are the two clear plan sizes. The same
        ' count test keeps a zero or negative layer count out of the schedule and leaves shm
        ' unset.
        If dr_is_have_mid_bar AndAlso Math.Round((h - 100 - basement_floor_thick) / am) - 1 > 0 Then
            TK_Num2 += 1
            With TK_List2(TK_Num2)
                .A_Symbol = 2
                .B_Name = TK_Num2 - 1
                .C_Type = 13
                .D_Fi = fm
                ' Math.Round rounds halves to even. Example: h = 1200, no basement floor and am =
                ' 300 give round(1100 / 300) - 1 = 4 - 1 = 3 layers. When h - 100 -
                ' basement_floor_thick is below 1.5 * am, the count is 0 or less and no entry is added.
                ' Draw_Section_Rebar_Mid_Ex computes the same count and must stay in step.
                .E_SL = Math.Round((h - 100 - basement_floor_thick) / am) - 1
                .F_L1 = lx - vunglap
                .G_L2 = ly - vunglap
                .M_M = Get_M2(fm)
                row_R("shm") = TK_Num2 - 1
            End With
        End If
        If dr_is_have_typical_bar Then
            ' Vertical typical bars form a grid at spacing at over the plan, and each count is
            ' rounded half to even. Example: lx = 2000, ly = 1500 and at = 200 give round(9.5) *
            ' round(7.0) = 10 * 7 = 70 bars.
            Dim shtyb1 As Integer = Math.Round((lx - 100) / at) * Math.Round((ly - 100) / at)
            If shtyb1 > 0 Then
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = ft
                    .E_SL = shtyb1
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Draw
                    ' The straight part of a vertical typical bar is the cap height less 100 and
                    ' four covers, with a hook of SYS_Rebar_Doan_Be_Moc_Draw at each end.
                    .G_L2 = h - 100 - 4 * bv_thep_mong()
                    .H_L3 = SYS_Rebar_Doan_Be_Moc_Draw
                    row_R("sht") = TK_Num2 - 1
                End With
            End If
            ' Horizontal typical bars are counted as height levels over h - 200 less the basement
            ' floor, times rows across ly; these run along x with length lx - vunglap. shtyb3
            ' counts the same way across lx for bars along y. A count of 0 adds no entry and
            ' leaves that mark column unchanged.
            Dim shtyb2 As Integer = Math.Round((h - 200 - basement_floor_thick) / at) * Math.Round((ly - 100) / at)
            If shtyb2 > 0 Then
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = ft
                    .E_SL = shtyb2
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Draw
                    .G_L2 = lx - vunglap
                    .H_L3 = SYS_Rebar_Doan_Be_Moc_Draw
                    row_R("sht2") = TK_Num2 - 1
                End With
            End If
            Dim shtyb3 As Integer = Math.Round((h - 200 - basement_floor_thick) / at) * Math.Round((lx - 100) / at)
            If shtyb3 > 0 Then
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 8
                    .D_Fi = ft
                    .E_SL = shtyb3
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Draw
                    .G_L2 = ly - vunglap
                    .H_L3 = SYS_Rebar_Doan_Be_Moc_Draw
                    row_R("sht3") = TK_Num2 - 1
                End With
            End If

            If dr_is_have_basement_floor Then
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 5
                    .D_Fi = ft
                    ' Basement-floor bars are counted along all four sides, one per bottom-bar
                    ' spacing plus one per side. Example: lx = ly = 2000 and axb = ayb = 200 give
                    ' 2 * (round(9.25) + 1) + 2 * (round(9.25) + 1) = 20 + 20 = 40. Each bar has a
                    ' hook leg and a vertical leg of h - 200.
                    .E_SL = 2 * (Math.Round((ly - 150) / axb) + 1) + 2 * (Math.Round((lx - 150) / ayb) + 1)
                    .F_L1 = SYS_Rebar_Doan_Be_Moc_Draw
                    .G_L2 = h - 200
                    row_R("sht4") = TK_Num2 - 1
                End With
            End If
        End If
        ' Doi voi cot neo trong mong.
        Dim is_lap_at_bottom As Boolean = Not IsDBNull(Data_Pilecap_Table.Rows(0)("is_lap_at_bottom")) AndAlso Data_Pilecap_Table.Rows(0)("is_lap_at_bottom")
        ' A DBNull lap length or ht reads as 0. With the lap at the bottom, a 0 lap length makes
        ' the projection equal to the stub height alone.
        Dim lap_lenght As Integer = If(IsDBNull(Data_Pilecap_Table.Rows(0)("lap_lenght")), 0, Data_Pilecap_Table.Rows(0)("lap_lenght"))
        Dim ht As Integer = If(IsDBNull(Data_Pilecap_Table.Rows(0)("ht")), 0, Data_Pilecap_Table.Rows(0)("ht"))
        ' Each column adds its own starter and tie groups. The marks go into that column's row as
        ' sh1, sh2 and sh3, and Draw_Section_DIM reads sh1 and sh2 from there.
        For Each dong As DataRow In Data_Column_Table.Rows
            Dim cx As Integer = dong("cx")
            Dim cy As Integer = dong("cy")
            Dim x As Integer = dong("x")
            Dim y As Integer = dong("y")
            Dim ncx As Integer = dong("ncx")
            Dim ncy As Integer = dong("ncy")
            Dim is_single As Integer = dong("is_single")
            Dim f1 As Integer = dong("f1")
            Dim f2 As Integer = dong("f2")
            Dim f3 As Integer = dong("f3")
            Dim a3 As Integer = dong("a3")
            ' Unlike in Draw_Main, the projection here includes the stub height hcc. Each bar
            ' therefore reaches the same top that Draw_Section_DIM dimensions above the cap.
            Dim nt1 = lap_lenght * f1 + hcc
            Dim nt2 = 2 * lap_lenght * f1 + hcc
            'Doi voi cot neo trong mong
            If is_lap_at_bottom = False Then
                nt1 = ht / 2 - 5 * f1 + hcc
                nt2 = ht / 2 + (lap_lenght + 5) * f1 + hcc
            End If

            ' This is the perimeter bar count with each corner counted once. Example: ncx = 4 and
            ' ncy = 3 give 8 + 6 - 4 = 10. The value 2 * (ncx + ncy) - 4 is always even, so the
            ' halving below is exact.
            Dim sl_Duoi_H As Integer = (2 * ncx + 2 * ncy) - 4
            If is_single = 0 Then
                ' With is_single = 0 the perimeter bars are split into two groups of equal size.
                sl_Duoi_H = sl_Duoi_H / 2
            End If
            If is_single = -1 Then
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 5
                    .D_Fi = f1
                    .E_SL = sl_Duoi_H
                    .F_L1 = thep_chan_Cot_MD()
                    ' Starter length is the cap height less 150 plus the projection above the cap
                    ' top. The foot leg comes from thep_chan_Cot_MD().
                    .G_L2 = h - 150 + nt1
                    dong("sh1") = TK_Num2 - 1
                End With
            Else
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 5
                    .D_Fi = f1
                    .E_SL = sl_Duoi_H
                    .F_L1 = thep_chan_Cot_MD()
                    .G_L2 = h - 150 + nt1
                    dong("sh1") = TK_Num2 - 1
                End With
                ' The second group uses diameter f2 with the longer projection nt2. nt2 itself is
                ' computed from f1 above.
                TK_Num2 += 1
                With TK_List2(TK_Num2)
                    .A_Symbol = 2
                    .B_Name = TK_Num2 - 1
                    .C_Type = 5
                    .D_Fi = f2
                    .E_SL = sl_Duoi_H
                    .F_L1 = thep_chan_Cot_MD()
                    .G_L2 = h - 150 + nt2
                    dong("sh2") = TK_Num2 - 1
                End With
            End If
            TK_Num2 += 1
            With TK_List2(TK_Num2)
                .A_Symbol = 2
                .B_Name = TK_Num2 - 1
                .C_Type = 13
                .D_Fi = f3
                ' Ties fill the cap height plus the stub, less 200, truncated by Int, plus one.
                ' Example: h = 1200, hcc = 500 and a3 = 200 give Int(7.5) + 1 = 8. The tie sides
                ' are the column sizes less two bv_thep() covers.
                .E_SL = Int((h + hcc - 200) / a3) + 1
                .F_L1 = cy - bv_thep() * 2
                .G_L2 = cx - bv_thep() * 2
                .M_M = Get_M2(f3)
                dong("sh3") = TK_Num2 - 1
            End With
        Next
        ' The schedule itself lives in TK_List2 and TK_Num2. The returned object has no steels
        ' added.
        Return TK_Infor
    End Function
    ''' <summary>
    ''' Draws the cap outline as a 3D block centred on (Xo, Yo), then the edge beams and the 1-1 cut
    ''' markers. uBorder is the lower edge Yo - ly/2 and dBorder the upper one. The block routines
    ''' receive the lower-left corner (lBorder, uBorder).
    ''' </summary>
    Public Sub Draw_Plan_Border(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        Dim so_canh As Integer = Data_Pilecap_Table.Rows(0)("so_canh")
        Dim lx As Decimal = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Decimal = Data_Pilecap_Table.Rows(0)("ly")
        Dim lx1 As Decimal = Data_Pilecap_Table.Rows(0)("lx1")
        Dim ly1 As Decimal = Data_Pilecap_Table.Rows(0)("ly1")
        Dim ddphuongchinh_lx As Integer = Data_Pilecap_Table.Rows(0)("phuong_ve")

        Dim pc As String = Data_Pilecap_Table.Rows(0)("phuong_chinh")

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
        Dim dddh As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim dddslck As Integer = Data_Pilecap_Table.Rows(0)("slck_dai_mong")
        Dim ddlabel As String = Data_Pilecap_Table.Rows(0)("label")

        '' Tao cac diem cua dai mong bang coc.
        Dim lBorder As Decimal = Xo - lx / 2
        Dim rBorder As Decimal = Xo + lx / 2
        Dim uBorder As Decimal = Yo - ly / 2
        Dim dBorder As Decimal = Yo + ly / 2

        ' Each beam's extent along its cap edge is centred at offset beam_x* from the cap centre,
        ' with width beam_b*. Example: Yo = 0, beam_xl = 300 and beam_bl = 400 give 100 to 500.
        ' Without the beam, both ends stay at the centre and are not drawn.
        Dim bl_l As Decimal = Yo
        Dim bl_u As Decimal = Yo
        If is_have_beam_left Then
            bl_l = (Yo + beam_xl) - beam_bl / 2
            bl_u = (Yo + beam_xl) + beam_bl / 2
        End If
        Dim bl_r As Decimal = Yo
        Dim bl_d As Decimal = Yo
        If is_have_beam_right Then
            bl_r = (Yo + beam_xr) - beam_br / 2
            bl_d = (Yo + beam_xr) + beam_br / 2
        End If
        Dim bl_u_l As Decimal = Xo
        Dim bl_u_r As Decimal = Xo
        If is_have_beam_up Then
            bl_u_l = (Xo + beam_xu) - beam_bu / 2
            bl_u_r = (Xo + beam_xu) + beam_bu / 2
        End If
        Dim bl_d_l As Decimal = Xo
        Dim bl_d_r As Decimal = Xo
        If is_have_beam_down Then
            bl_d_l = (Xo + beam_xd) - beam_bd / 2
            bl_d_r = (Xo + beam_xd) + beam_bd / 2
        End If

        ' so_canh selects the outline: 1 rectangle, 2 five-sided, 3 six-sided. Any other value
        ' draws no cap block, but the beams and markers are still added.
        Select Case so_canh
            Case 1 'HCN
                cmd_Khoi3D.HinhHopChuNhat(lBorder, uBorder, "Strings", LA_BT, ly, lx, dddh, "MB", Khoi3dMongCocVuong, 1, dddslck, ddlabel, dddslck)
            Case 2 '5 canh
                ' phuong_ve places the cut corner. Case 2 keeps the generated shape. The other
                ' cases rotate the new entity about the lower-left corner and shift it back into
                ' the lx by ly box.
                Select Case ddphuongchinh_lx
                    Case 1 'Theo phuong dai
                        Dim A1 = cmd_Khoi3D.Hinh5Canh(lBorder, uBorder, "Strings", LA_BT, lx, ly, dddh, lx1, ly1, "MB", Khoi3dMongCoc5Canh, 1, dddslck, ddlabel, dddslck)

                        If (A1.IsNull = False) Then

                            ' The new entity is opened for write in its own transaction, and both
                            ' transforms are applied before Commit. If the id does not open as an
                            ' Entity, nothing moves but the transaction still commits.
                            Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                                Dim Obj = TryCast(acTrans.GetObject(A1, OpenMode.ForWrite), Entity)
                                If Obj IsNot Nothing Then
                                    ' A +90° turn about (lBorder, uBorder) sends a point a right
                                    ' of and b above the corner to b left of and a above it, so
                                    ' the shape ends up left of lBorder. The shift of lx in x
                                    ' brings it back. Example: the point (lBorder, uBorder + lx)
                                    ' goes to (lBorder - lx, uBorder) and then to (lBorder,
                                    ' uBorder).
                                    Dim ang As Double = Math.PI / 2

                                    Dim ptO As New Point3d(lBorder, uBorder, 0)

                                    ' Tạo ma trận xoay quanh ptO. Đối tượng sẽ xoay +90 độ ngược chiều kim đồng hồ
                                    Dim mtxR As Matrix3d = Matrix3d.Rotation(ang, Vector3d.ZAxis, ptO)
                                    Obj.TransformBy(mtxR)

                                    Dim vec As New Vector3d(lx, 0.0, 0.0)
                                    ' Tạo ma trận tịnh tiến
                                    Dim mtxM As Matrix3d = Matrix3d.Displacement(vec)
                                    Obj.TransformBy(mtxM)
                                End If
                                acTrans.Commit()
                            End Using
                        End If
                    Case 2 'Theo phuong Ngang
                        cmd_Khoi3D.Hinh5Canh(lBorder, uBorder, "Strings", LA_BT, ly, lx, dddh, ly1, lx1, "MB", Khoi3dMongCoc5Canh, 1, dddslck, ddlabel, dddslck)
                    Case 4 'Theo phuong Doc
                        Dim A3 = cmd_Khoi3D.Hinh5Canh(lBorder, uBorder, "Strings", LA_BT, lx, ly, dddh, lx1, ly1, "MB", Khoi3dMongCoc5Canh, 1, dddslck, ddlabel, dddslck)
                        If Not A3.IsNull Then
                            Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                                Dim Obj = TryCast(acTrans.GetObject(A3, OpenMode.ForWrite), Entity)
                                If Obj IsNot Nothing Then
                                    ' A -90° turn sends a point at (a, b) from the corner to (b,
                                    ' -a), which drops the shape below uBorder. The shift of ly in
                                    ' y lifts it back into the box.
                                    Dim ang As Double = -Math.PI / 2

                                    Dim ptO As New Point3d(lBorder, uBorder, 0)

                                    ' Tạo ma trận xoay quanh ptO. Đối tượng sẽ xoay 90 độ theo chiều kim đồng hồ
                                    Dim mtxR As Matrix3d = Matrix3d.Rotation(ang, Vector3d.ZAxis, ptO)
                                    Obj.TransformBy(mtxR)

                                    Dim vec As New Vector3d(0.0, ly, 0.0)
                                    ' Tạo ma trận tịnh tiến
                                    Dim mtxM As Matrix3d = Matrix3d.Displacement(vec)
                                    Obj.TransformBy(mtxM)
                                End If
                                acTrans.Commit()
                            End Using
                        End If
                    Case 3 'Lxom 
                        Dim A2 = cmd_Khoi3D.Hinh5Canh(lBorder, uBorder, "Strings", LA_BT, ly, lx, dddh, ly1, lx1, "MB", Khoi3dMongCoc5Canh, 1, dddslck, ddlabel, dddslck)
                        If Not A2.IsNull Then
                            Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                                Dim Obj = TryCast(acTrans.GetObject(A2, OpenMode.ForWrite), Entity)
                                If Obj IsNot Nothing Then
                                    ' A 180° turn sends (a, b) to (-a, -b), so the (lx, ly) shift
                                    ' is needed to put the shape back over the original box.
                                    Dim ang As Double = Math.PI

                                    Dim ptO As New Point3d(lBorder, uBorder, 0)

                                    ' Tạo ma trận xoay quanh ptO. Đối tượng sẽ xoay 180 độ
                                    Dim mtxR As Matrix3d = Matrix3d.Rotation(ang, Vector3d.ZAxis, ptO)
                                    Obj.TransformBy(mtxR)

                                    Dim vec As New Vector3d(lx, ly, 0.0)
                                    ' Tạo ma trận tịnh tiến
                                    Dim mtxM As Matrix3d = Matrix3d.Displacement(vec)
                                    Obj.TransformBy(mtxM)
                                End If
                                acTrans.Commit()
                            End Using
                        End If
                End Select
            Case 3 '6 Canh
                Select Case ddphuongchinh_lx
                    Case 1 'Theo phuong dai
                        ' Six-sided case 1 keeps the generated orientation. The other three cases
                        ' repeat the rotate-and-shift pattern of the five-sided caps; cases 3 and
                        ' 4 pass lx/ly and lx1/ly1 in the other order.
                        cmd_Khoi3D.Hinh6Canh(lBorder, uBorder, "Strings", LA_BT, ly, lx, dddh, ly1, lx1, lx1, ly1, "MB", Khoi3dMongCoc6Canh, 1, dddslck, ddlabel, dddslck)
                    Case 2 'Theo phuong Ngang
                        Dim B1 = cmd_Khoi3D.Hinh6Canh(lBorder, uBorder, "Strings", LA_BT, ly, lx, dddh, ly1, lx1, lx1, ly1, "MB", Khoi3dMongCoc6Canh, 1, dddslck, ddlabel, dddslck)
                        If Not B1.IsNull Then
                            Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                                Dim Obj = TryCast(acTrans.GetObject(B1, OpenMode.ForWrite), Entity)
                                If Obj IsNot Nothing Then
                                    Dim ang As Double = Math.PI

                                    Dim ptO As New Point3d(lBorder, uBorder, 0)

                                    ' Tạo ma trận xoay quanh ptO. Đối tượng sẽ xoay 180 độ
                                    Dim mtxR As Matrix3d = Matrix3d.Rotation(ang, Vector3d.ZAxis, ptO)
                                    Obj.TransformBy(mtxR)

                                    Dim vec As New Vector3d(lx, ly, 0.0)
                                    ' Tạo ma trận tịnh tiến
                                    Dim mtxM As Matrix3d = Matrix3d.Displacement(vec)
                                    Obj.TransformBy(mtxM)
                                End If
                                acTrans.Commit()
                            End Using
                        End If
                    Case 3 'Lxom 
                        Dim B2 = cmd_Khoi3D.Hinh6Canh(lBorder, uBorder, "Strings", LA_BT, lx, ly, dddh, lx1, ly1, ly1, lx1, "MB", Khoi3dMongCoc6Canh, 1, dddslck, ddlabel, dddslck)
                        If Not B2.IsNull Then
                            Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                                Dim Obj = TryCast(acTrans.GetObject(B2, OpenMode.ForWrite), Entity)
                                If Obj IsNot Nothing Then
                                    Dim ang As Double = Math.PI / 2

                                    Dim ptO As New Point3d(lBorder, uBorder, 0)

                                    ' Tạo ma trận xoay quanh ptO. Đối tượng sẽ xoay +90 độ ngược chiều kim đồng hồ
                                    Dim mtxR As Matrix3d = Matrix3d.Rotation(ang, Vector3d.ZAxis, ptO)
                                    Obj.TransformBy(mtxR)

                                    Dim vec As New Vector3d(lx, 0.0, 0.0)
                                    ' Tạo ma trận tịnh tiến
                                    Dim mtxM As Matrix3d = Matrix3d.Displacement(vec)
                                    Obj.TransformBy(mtxM)
                                End If
                                acTrans.Commit()
                            End Using
                        End If
                    Case 4 'Theo phuong Doc
                        Dim B3 = cmd_Khoi3D.Hinh6Canh(lBorder, uBorder, "Strings", LA_BT, lx, ly, dddh, lx1, ly1, ly1, lx1, "MB", Khoi3dMongCoc6Canh, 1, dddslck, ddlabel, dddslck)
                        If Not B3.IsNull Then
                            Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                                Dim Obj = TryCast(acTrans.GetObject(B3, OpenMode.ForWrite), Entity)
                                If Obj IsNot Nothing Then
                                    Dim ang As Double = -Math.PI / 2

                                    Dim ptO As New Point3d(lBorder, uBorder, 0)

                                    ' Tạo ma trận xoay quanh ptO. Đối tượng sẽ xoay 90 độ theo chiều kim đồng hồ
                                    Dim mtxR As Matrix3d = Matrix3d.Rotation(ang, Vector3d.ZAxis, ptO)
                                    Obj.TransformBy(mtxR)

                                    Dim vec As New Vector3d(0.0, ly, 0.0)
                                    ' Tạo ma trận tịnh tiến
                                    Dim mtxM As Matrix3d = Matrix3d.Displacement(vec)
                                    Obj.TransformBy(mtxM)
                                End If
                                acTrans.Commit()
                            End Using
                        End If
                End Select
        End Select
        '' Ve cac dam.
        If is_have_beam_left Then
            ' Each beam is drawn along the edge it touches: left and right beams along y at the
            ' side edges, the up beam along the upper edge dBorder, and the down beam along the
            ' lower edge uBorder. The final flag is set opposite for opposite sides.
            Add_Beam_Y(lBorder, bl_l, bl_u, False)
        End If
        If is_have_beam_up Then
            Add_Beam_X(bl_u_l, bl_u_r, dBorder, True)
        End If
        If is_have_beam_right Then
            Add_Beam_Y(rBorder, bl_r, bl_d, True)
        End If
        If is_have_beam_down Then
            Add_Beam_X(bl_d_l, bl_d_r, uBorder, False)
        End If
        ''' Ve mat cat ngang mat bang de dua cau thep vao.
        If is_X_Section = True Then
            ' The cut markers, labelled 1 to match the MẶT CẮT 1-1 title, sit just outside the
            ' cap. An x cut puts them 200 beyond the left and right edges on the centre line.
            ' Otherwise they go 250 below and 200 above on the vertical centre line. Each gets a
            ' short tick on layer LA_MC in colour 6.
            lBorder = Xo - lx / 2 - 200
            rBorder = Xo + lx / 2 + 200
            Add_Text_M_MIDText2(lBorder, Yo, "1")
            Add_Text_M_MIDText2(rBorder, Yo, "1")

            Add_Line2_with_Layer_Color(lBorder - 50, Yo - 20, lBorder + 50, Yo - 20, LA_MC, 6)
            Add_Line2_with_Layer_Color(rBorder - 50, Yo - 20, rBorder + 50, Yo - 20, LA_MC, 6)
        Else
            uBorder = Yo - ly / 2 - 250
            dBorder = Yo + ly / 2 + 200
            Add_Text_M_MIDText2(Xo, uBorder, "1")
            Add_Text_M_MIDText2(Xo, dBorder, "1")

            Add_Line2_with_Layer_Color(Xo + 50, uBorder - 25, Xo + 50, uBorder + 125, LA_MC, 6)
            Add_Line2_with_Layer_Color(Xo + 50, dBorder - 25, Xo + 50, dBorder + 125, LA_MC, 6)

        End If
    End Sub
    ''' <summary>
    ''' Every pile row is drawn at its (x, y) offset from the cap centre. Size and shape come from
    ''' the cap row, so all piles share them.
    ''' </summary>
    Public Sub Draw_Plan_Pile(Xo As Decimal, Yo As Decimal)
        Dim pDiam As Integer = Data_Pilecap_Table.Rows(0)("pile_size")

        Dim pShape As Integer = Data_Pilecap_Table.Rows(0)("pile_shape")
        For Each dr As DataRow In Data_Pile_Table.Rows
            Dim x = Xo + dr("x")
            Dim y = Yo + dr("y")
            Add_Pile_Plan(x, y, pDiam, pShape)
        Next
    End Sub
    ''' <summary>
    ''' Draws the plan bars labelled with the marks shxb, shyb, shxt and shyt.
    ''' Draw_Tap_Hop_Thong_Ke_Cot_Thep must have written those marks into the rebar row first. The
    ''' top mesh is drawn only when is_have_top_bar is set; otherwise only the bottom mesh appears.
    ''' </summary>
    Public Sub Draw_Plan_Rebar(Xo As Decimal, Yo As Decimal)
        ''' Xet du lieu mong.
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim bend_lenght As Integer = Data_Rebar_Table.Rows(0)("bend_lenght")
        Dim dr_is_have_top_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_top_bar")
        Dim dr_is_have_mid_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_mid_bar")
        Dim dr_is_have_typical_bar As Boolean = Data_Rebar_Table.Rows(0)("is_have_typical_bar")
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
        Dim dddslck As Integer = Data_Pilecap_Table.Rows(0)("slck_dai_mong")
        Dim ddlabel As String = Data_Pilecap_Table.Rows(0)("label")

        Dim dddh As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim ddlq As Integer = Data_Pilecap_Table.Rows(0)("so_canh")
        Dim IsTuyenTinh As Boolean = TuyenTinh AndAlso
            (ddlq = 1 OrElse ddlq = 2 OrElse ddlq = 3)
        Dim _lstPoly As Polyline = Nothing
        If IsTuyenTinh Then
            Dim ddphuongchinh_lx As Integer = Data_Pilecap_Table.Rows(0)("phuong_ve")
            Dim _ddlx1 As Double = Data_Pilecap_Table.Rows(0)("lx1")
            Dim _ddly1 As Double = Data_Pilecap_Table.Rows(0)("ly1")
            ' Unlike the schedule pass, the boundary here is built at the plan centre, so
            ' Draw_Linear_Rebars works in drawing coordinates.
            _lstPoly = Get_Pilecap_Boundary(ddlq, ddphuongchinh_lx,
                                            CDbl(Xo), CDbl(Yo),
                                            lx, ly, _ddlx1, _ddly1)
        End If

        If dr_is_have_top_bar Then
            If IsTuyenTinh Then
                Dim uBorder As Double = _lstPoly.GeometricExtents.MinPoint.Y
                Dim dBorder As Double = _lstPoly.GeometricExtents.MaxPoint.Y
                ' shxb1 counts the top bars across the boundary's height and is used only to size
                ' the offset passed to the bottom-bar call. Example: height 2000, bv_thep_mong() =
                ' 50 and axt = 200 give 11, so denta_x = 33 * caochu_MD() + 6 * caochu_MD() = 39 *
                ' caochu_MD().
                Dim shxb1 As Integer = Math.Ceiling((dBorder - uBorder - 2 * bv_thep_mong()) / axt) + 1
                Dim denta_x = CDbl(shxb1 * 3 * caochu_MD() + 6 * caochu_MD())
                Dim lBorder As Double = _lstPoly.GeometricExtents.MinPoint.X
                Dim rBorder As Double = _lstPoly.GeometricExtents.MaxPoint.X
                Dim shxb2 As Integer = Math.Ceiling((rBorder - lBorder - 2 * bv_thep_mong()) / ayt) + 1
                Dim denta_y = CDbl(shxb2 * 3 * caochu_MD() + 6 * caochu_MD())

                Draw_Linear_Rebars(_lstPoly, 1, axb, bv_thep_mong(), bend_lenght, "T", LA_TC, ddlabel, dddslck, fxb, shxb.ToString, denta_x)
                Draw_Linear_Rebars(_lstPoly, 2, ayb, bv_thep_mong(), bend_lenght, "R", LA_TC, ddlabel, dddslck, fyb, shyb.ToString, denta_y)
                ' Top bars bend down by the cap height less 100 and two covers, with an offset of
                ' 0. The side letters T, R, B, L and the layers LA_TC and LA_TD tell the bottom
                ' pair from the top pair.
                Draw_Linear_Rebars(_lstPoly, 1, axt, bv_thep_mong(), dddh - 100 - 2 * bv_thep_mong(), "B", LA_TD, ddlabel, dddslck, fxt, shxt.ToString, 0)
                Draw_Linear_Rebars(_lstPoly, 2, ayt, bv_thep_mong(), dddh - 100 - 2 * bv_thep_mong(), "L", LA_TD, ddlabel, dddslck, fyt, shyt.ToString, 0)
            Else
                ' A bend length above 49 switches the bottom bars to the bent routines, whose
                ' origins are passed shifted by ly and lx. A bend of 49 or less uses the straight
                ' routines at (Xo, Yo).
                If bend_lenght > 49 Then
                    Add_Rebar_X2b(Xo, Yo - ly, lx, ly, fxb, axb, bend_lenght, shxb, ddlabel, dddslck)
                    Add_Rebar_Y2b(Xo - lx, Yo, lx, ly, fyb, ayb, bend_lenght, shyb, ddlabel, dddslck)
                Else
                    Add_Rebar_X1(Xo, Yo, lx, ly, fxb, axb, shxb, ddlabel, dddslck)
                    Add_Rebar_Y1(Xo, Yo, lx, ly, fyb, ayb, shyb, ddlabel, dddslck)
                End If
                Add_Rebar_X2t(Xo, Yo, lx, ly, fxt, axt, dddh - (100 + 2 * bv_thep_mong()), shxt, ddlabel, dddslck)
                Add_Rebar_Y2t(Xo, Yo, lx, ly, fyt, ayt, dddh - (100 + 2 * bv_thep_mong()), shyt, ddlabel, dddslck)
            End If
        Else
            If IsTuyenTinh Then
                Draw_Linear_Rebars(_lstPoly, 1, axb, bv_thep_mong(), bend_lenght, "T", LA_TC, ddlabel, dddslck, fxb, shxb.ToString, 0)
                Draw_Linear_Rebars(_lstPoly, 2, ayb, bv_thep_mong(), bend_lenght, "R", LA_TC, ddlabel, dddslck, fyb, shyb.ToString, 0)
            Else
                If bend_lenght > 49 Then
                    Add_Rebar_X2b(Xo, Yo - ly, lx, ly, fxb, axb, bend_lenght, shxb, ddlabel, dddslck)
                    Add_Rebar_Y2b(Xo - lx, Yo, lx, ly, fyb, ayb, bend_lenght, shyb, ddlabel, dddslck)
                Else
                    Add_Rebar_X1(Xo, Yo, lx, ly, fxb, axb, shxb, ddlabel, dddslck)
                    Add_Rebar_Y1(Xo, Yo, lx, ly, fyb, ayb, shyb, ddlabel, dddslck)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' A rectangular column (shape 1) becomes a 3D stub block of height h_cocot at its lower-left
    ''' corner, with a hatch and a bar layout drawn by Add_Column_Section_NoText at its top edge.
    ''' Any other shape is drawn as a circle of diameter cx.
    ''' </summary>
    Public Sub Draw_Plan_Column(Xo As Decimal, Yo As Decimal)
        For Each dr As DataRow In Data_Column_Table.Rows
            Dim cx As Integer = dr("cx")
            Dim cy As Integer = dr("cy")
            Dim x As Integer = dr("x")
            Dim y As Integer = dr("y")
            Dim shape As Integer = dr("shape")
            Dim dddslck As Integer = Data_Pilecap_Table.Rows(0)("slck_dai_mong")
            Dim ddlabel As String = Data_Pilecap_Table.Rows(0)("label")
            Dim dddh_c As Integer = Data_Pilecap_Table.Rows(0)("h_cocot")
            If shape = 1 Then
                cmd_Khoi3D.HinhHopChuNhat(Xo + x - cx / 2, Yo + y - cy / 2, "Strings", LA_BT, cy, cx, dddh_c, "MB", Khoi3dCoCot, 1, dddslck, ddlabel, dddslck)
                Add_HATCH_COT(Xo + x - cx / 2, Yo + y - cy / 2, Xo + x + cx / 2, Yo + y + cy / 2)
                Add_Column_Section_NoText(Xo + x, Yo + y + cy / 2, dr, 1)
            Else
                Add_Circle2c(Xo + x, Yo + y, cx / 2, LA_BT)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same as Draw_Plan_Column, except rectangular columns get no bar layout inside.
    ''' </summary>
    Public Sub Draw_Plan_Column1(Xo As Decimal, Yo As Decimal)
        For Each dr As DataRow In Data_Column_Table.Rows
            Dim cx As Integer = dr("cx")
            Dim cy As Integer = dr("cy")
            Dim x As Integer = dr("x")
            Dim y As Integer = dr("y")
            Dim shape As Integer = dr("shape")
            Dim dddslck As Integer = Data_Pilecap_Table.Rows(0)("slck_dai_mong")
            Dim ddlabel As String = Data_Pilecap_Table.Rows(0)("label")
            Dim dddh_c As Integer = Data_Pilecap_Table.Rows(0)("h_cocot")
            If shape = 1 Then
                cmd_Khoi3D.HinhHopChuNhat(Xo + x - cx / 2, Yo + y - cy / 2, "Strings", LA_BT, cy, cx, dddh_c, "MB", Khoi3dCoCot, 1, dddslck, ddlabel, dddslck)
                Add_HATCH_COT(Xo + x - cx / 2, Yo + y - cy / 2, Xo + x + cx / 2, Yo + y + cy / 2)
            Else
                Add_Circle2c(Xo + x, Yo + y, cx / 2, LA_BT)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Two-dimensional variant. Rectangular columns become a closed polyline, with the first corner
    ''' repeated as the fifth point, plus a hatch. There is no 3D block and no cap data is read.
    ''' </summary>
    Public Sub Draw_Plan_Column2(Xo As Decimal, Yo As Decimal)
        For Each dr As DataRow In Data_Column_Table.Rows
            Dim cx As Integer = dr("cx")
            Dim cy As Integer = dr("cy")
            Dim x As Integer = dr("x")
            Dim y As Integer = dr("y")
            Dim shape As Integer = dr("shape")
            If shape = 1 Then
                Dim lst As New ArrayList

                lst.Add(New Point2d(Xo + x - cx / 2, Yo + y - cy / 2))
                lst.Add(New Point2d(Xo + x - cx / 2, Yo + y + cy / 2))
                lst.Add(New Point2d(Xo + x + cx / 2, Yo + y + cy / 2))
                lst.Add(New Point2d(Xo + x + cx / 2, Yo + y - cy / 2))
                lst.Add(New Point2d(Xo + x - cx / 2, Yo + y - cy / 2))
                Add_PLine2c(lst, LA_BT, 3)
                Add_HATCH_COT(Xo + x - cx / 2, Yo + y - cy / 2, Xo + x + cx / 2, Yo + y + cy / 2)

            Else
                Add_Circle2c(Xo + x, Yo + y, cx / 2, LA_BT)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Dimensions the plan. A chain runs along the bottom from the left edge through any cut-corner
    ''' positions to the right edge, a matching chain runs in y along the right side, and the cap
    ''' title goes below.
    ''' </summary>
    Public Sub Draw_Plan_DIM(Xo As Decimal, Yo As Decimal)
        Dim so_canh As Integer = Data_Pilecap_Table.Rows(0)("so_canh")
        Dim lx As Decimal = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Decimal = Data_Pilecap_Table.Rows(0)("ly")

        Dim lx1 As Decimal = Data_Pilecap_Table.Rows(0)("lx1")
        Dim ly1 As Decimal = Data_Pilecap_Table.Rows(0)("ly1")
        Dim ddphuongchinh_lx As Integer = Data_Pilecap_Table.Rows(0)("phuong_ve")

        Dim korec As Decimal = 200
        Dim korece As Decimal = 200
        ' Despite its name, lBorder is the x of the vertical dimension line, 200 right of the cap.
        ' dBorder is the y of the horizontal dimension line, 200 below the cap.
        Dim lBorder As Decimal = Xo + lx / 2 + korec
        Dim dBorder As Decimal = Yo - ly / 2 - korece
        Dim lst As New ArrayList 'Cap tu trai sang phai.
        lst.Add(Xo - lx / 2)
        ' Extra break points sit lx1 in from the left or right edge, depending on phuong_ve.
        ' Example: so_canh = 2, phuong_ve = 1, Xo = 0, lx = 3000 and lx1 = 1000 give -1500, -500
        ' and 1500, dimensioned as 1000 and 2000, with 3000 on the total row.
        Select Case so_canh
            Case 2
                Select Case ddphuongchinh_lx
                    Case 1, 3
                        lst.Add(Xo - lx / 2 + lx1)
                    Case 2, 4
                        lst.Add(Xo + lx / 2 - lx1)
                End Select
            Case 3
                Select Case ddphuongchinh_lx
                    Case 1, 2
                        lst.Add(Xo - lx / 2 + lx1)
                        lst.Add(Xo + lx / 2 - lx1)
                    Case 3
                        lst.Add(Xo - lx / 2 + lx1)
                    Case 4
                        lst.Add(Xo + lx / 2 - lx1)
                End Select
        End Select

        lst.Add(Xo + lx / 2)
        Dim n = lst.Count - 1
        For j = 1 To n
            Dim d1 As Double = lst(j - 1)
            Dim d2 As Double = lst(j)
            Add_DimX2(d1, d2, dBorder, -kc2dim)
        Next
        ' A rectangle's single chain segment already equals the overall size, so the total row is
        ' added only for cut outlines.
        If so_canh <> 1 Then
            Add_DimX2(Xo - lx / 2, Xo + lx / 2, dBorder, -2 * kc2dim)
        End If

        ' %%u is the AutoCAD underline code. The title, ĐÀI plus the cap label, sits 300 below the
        ' total dimension row.
        Dim DTX = "%%u" & "ĐÀI " & Data_Pilecap_Table.Rows(0)("label")
        Add_Text_M_BIGText_with_Layer_WFactor2(Xo, dBorder - 2 * kc2dim - 300, DTX, LA_TEXT, caochu_MD() + 30)

        ''' Ve kich thuoc dung (phuong Y)
        lst = New ArrayList
        ' The y chain works the same way, with ly1 measured down from the top edge or up from the
        ' bottom edge. Six-sided cases 3 and 4 get both points.
        lst.Add(Yo - ly / 2)
        Select Case so_canh
            Case 2
                Select Case ddphuongchinh_lx
                    Case 1, 2
                        lst.Add(Yo + ly / 2 - ly1)
                    Case 3, 4
                        lst.Add(Yo - ly / 2 + ly1)
                End Select
            Case 3
                Select Case ddphuongchinh_lx
                    Case 1
                        lst.Add(Yo + ly / 2 - ly1)
                    Case 2
                        lst.Add(Yo - ly / 2 + ly1)
                    Case 3, 4
                        lst.Add(Yo - ly / 2 + ly1)
                        lst.Add(Yo + ly / 2 - ly1)
                End Select
        End Select
        lst.Add(Yo + ly / 2)
        Dim m = lst.Count - 1
        For j = 1 To m
            Dim d1 As Double = lst(j - 1)
            Dim d2 As Double = lst(j)
            Add_DimY2(lBorder, d1, d2, kc2dim)
        Next
        If so_canh <> 1 Then
            Add_DimY2(lBorder, Yo - ly / 2, Yo + ly / 2, 2 * kc2dim)
        End If
    End Sub
#End Region

#Region "DRAW SECTION"
    ''' <summary>
    ''' Draws section 1-1 with Yo as the cap top. It adds the cap block from Yo - dh to Yo, a
    ''' 100-thick lean-concrete layer under it, the edge beams, and the stubs of the columns in the
    ''' cut with their labels. For a y cut, the sizes are traded and the down and up beams take the
    ''' left and right places.
    ''' </summary>
    Public Sub Draw_Section_Border(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim dh As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim dblt As Boolean = Data_Rebar_Table.Rows(0)("is_have_basement_floor")
        Dim dbltd As Integer = Data_Rebar_Table.Rows(0)("basement_floor_thick")
        Dim so_canh As Integer = Data_Pilecap_Table.Rows(0)("so_canh")
        ''
        Dim lx1 As Decimal = Data_Pilecap_Table.Rows(0)("lx1")
        Dim ly1 As Decimal = Data_Pilecap_Table.Rows(0)("ly1")
        Dim ddphuongchinh_lx As Integer = Data_Pilecap_Table.Rows(0)("phuong_ve")

        Dim pc As String = Data_Pilecap_Table.Rows(0)("phuong_chinh")

        Dim dddslck As Integer = Data_Pilecap_Table.Rows(0)("slck_dai_mong")
        Dim ddlabel As String = Data_Pilecap_Table.Rows(0)("label")
        Dim ddhcc As Integer = Data_Pilecap_Table.Rows(0)("h_cocot")

        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(lx, ly)
        End If
        Dim is_have_beam_left As Boolean = Data_Pilecap_Table.Rows(0)("is_have_beam_left")
        Dim beam_hl As Decimal = Data_Pilecap_Table.Rows(0)("beam_hl")
        Dim is_have_beam_right As Boolean = Data_Pilecap_Table.Rows(0)("is_have_beam_right")
        Dim beam_hr As Decimal = Data_Pilecap_Table.Rows(0)("beam_hr")
        ' Xet chieu section theo phuong x
        If is_X_Section = False Then
            is_have_beam_left = Data_Pilecap_Table.Rows(0)("is_have_beam_down")
            beam_hl = Data_Pilecap_Table.Rows(0)("beam_hd")
            is_have_beam_right = Data_Pilecap_Table.Rows(0)("is_have_beam_up")
            beam_hr = Data_Pilecap_Table.Rows(0)("beam_hu")
        End If


        ' Tao cac diem cua dai mong bang coc.
        Dim lBorder As Decimal = Xo - lx / 2
        Dim rBorder As Decimal = Xo + lx / 2
        ' Ve dam.
        If is_have_beam_left = False Then
        Else
            ' Beam sections hang from the cap top at the cap sides, with depth beam_h* below Yo.
            Add_Beam_Y(Xo - lx / 2, Yo - beam_hl, Yo, False)
            lBorder -= 100
        End If
        If is_have_beam_right = False Then
        Else
            Add_Beam_Y(Xo + lx / 2, Yo - beam_hr, Yo, True)
            rBorder += 100
        End If
        ''' Ve khoi phan canh mong   
        Dim lBorder2 As Double = Xo - lx / 2
        Dim uBorder2 As Double = Yo - dh
        Select Case so_canh
            Case 1
                cmd_Khoi3D.HinhHopChuNhat(lBorder2,
                                            uBorder2, "Strings", LA_BT, ly, lx, dh, "MD", Khoi3dMongCocVuong, 1,
                                            dddslck, ddlabel, dddslck)
            Case 2
                cmd_Khoi3D.Hinh5Canh(lBorder2, uBorder2, "Strings", LA_BT, ly, lx, dh, ly1, lx1, "MD", Khoi3dMongCoc5Canh, 1, dddslck, ddlabel, dddslck)
            Case 3
                cmd_Khoi3D.Hinh6Canh(lBorder2, uBorder2, "Strings", LA_BT, ly, lx, dh, ly1, lx1, lx1, ly1, "MD", Khoi3dMongCoc6Canh, 1, dddslck, ddlabel, dddslck)
        End Select
        ' The hatch offsets are relative to the cap's lower-left corner: from 100 left to 100
        ' right of the cap and 100 deep. The next block is the same layer as a 3D box, lx + 200 by
        ' ly + 200 and 100 high.
        HacthHCN(-100, -100, lx + 100, 0, LA_KHAC, LA_KHAC, "AR-CONC", True, hatch_bt_MD(), lBorder2, uBorder2)
        cmd_Khoi3D.HinhHopChuNhat(lBorder2 - 100, uBorder2 - 100, "Strings", LA_BT, ly + 200, lx + 200, 100, "MD", Khoi3dBeTongLot, 1, dddslck, ddlabel, dddslck)
        ''Khi thu ket cau mong bang coc theo
        Dim I As Integer = 1
        For Each s As Integer In Tap_Hop_Cot_Theo_Mat_Cat(is_X_Section)
            Dim row = Data_Column_Table.Select("id=" & s)(0)
            Dim cx As Integer = row("cx")
            Dim cy As Integer = row("cy")
            Dim x As Integer = row("x")
            Dim y As Integer = row("y")
            If is_X_Section = False Then
                Trao_Doi_Gia_Tri2(cx, cy)
                Trao_Doi_Gia_Tri2(x, y)
            End If

            Dim hcc As Integer = Data_Pilecap_Table.Rows(0)("h_cocot")

            cmd_Khoi3D.HinhHopChuNhat(Xo + x - cx / 2, Yo, "Strings", LA_BT, cy, cx, ddhcc, "MD", Khoi3dCoCot, 1, dddslck, ddlabel, dddslck)
            I += 1
            Dim diemy2 As Decimal = Yo + 50
            Dim diemxT2 As Decimal = Xo + x - cx / 2 - 100
            Dim diemxP2 As Decimal = Xo + x + cx / 2 + 100
            Add_Text_M_MIDText2(diemxT2, diemy2, CStr(I))
            Add_Text_M_MIDText2(diemxP2, diemy2, CStr(I))
            Add_Line2_with_Layer_Color(diemxT2 - 50, diemy2 - 20, diemxT2 + 50, diemy2 - 20, LA_MC, 6)
            Add_Line2_with_Layer_Color(diemxP2 - 50, diemy2 - 20, diemxP2 + 50, diemy2 - 20, LA_MC, 6)
        Next
    End Sub
    ''' <summary>
    ''' Each pile in the cut is drawn under the cap bottom (Yo - dh) at its offset from the centre.
    ''' </summary>
    Public Sub Draw_Section_Pile(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim dh As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim dp As Integer = Data_Pilecap_Table.Rows(0)("pile_size")

        Dim lst = Tap_Hop_Coc_Theo_Mat_Cat(is_X_Section)
        Dim n = lst.Count
        For i = 1 To n
            Add_Pile_Section(Xo + lst(i - 1), Yo - dh, dp)
        Next
    End Sub
    ''' <summary>
    ''' The order is main bottom/top bars, then mid rings, then typical bars. Each reads its own
    ''' marks from the rebar row.
    ''' </summary>
    Public Sub Draw_Section_Rebar(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        Draw_Section_Rebar_Main_Ex(Xo, Yo, is_X_Section)
        Draw_Section_Rebar_Mid_Ex(Xo, Yo, is_X_Section)
        Draw_Section_Rebar_Typical_Ex(Xo, Yo, is_X_Section)

    End Sub

    ''' <summary>
    ''' Draws the bottom mesh in the section, plus the top mesh and basement-floor lines when they
    ''' are flagged, each with labelled leaders. The two bar directions sit on two levels 10 apart
    ''' (expand): one direction is drawn as bars running along the cut, the other as a row of cut
    ''' bars.
    ''' </summary>
    Public Sub Draw_Section_Rebar_Main_Ex(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        Dim bend_lenght As Integer = Data_Rebar_Table.Rows(0)("bend_lenght")
        Dim hcc As Integer = Data_Pilecap_Table.Rows(0)("h_cocot")
        Dim dddslck As Integer = Data_Pilecap_Table.Rows(0)("slck_dai_mong")
        Dim ddlabel As String = Data_Pilecap_Table.Rows(0)("label")
        Dim pc As Integer = Data_Pilecap_Table.Rows(0)("phuong_chinh")
        Dim is_ddx_section As Boolean = Data_Pilecap_Table.Rows(0)("is_x_section")
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim dh As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim basement_floor_thick As Integer = Data_Rebar_Table.Rows(0)("basement_floor_thick")

        Dim dblt As Boolean = Data_Rebar_Table.Rows(0)("is_have_top_bar")
        Dim dblm As Boolean = Data_Rebar_Table.Rows(0)("is_have_mid_bar")
        Dim dblt_th As Boolean = Data_Rebar_Table.Rows(0)("is_have_typical_bar")
        Dim dblt_bt As Boolean = Data_Rebar_Table.Rows(0)("is_have_basement_floor")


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

        ' For a y cut every x/y pair is traded, so the code below can treat the x values as the
        ' direction along the cut.
        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(lx, ly)

            Trao_Doi_Gia_Tri2(fxb, fyb)
            Trao_Doi_Gia_Tri2(axb, ayb)
            Trao_Doi_Gia_Tri2(shxb, shyb)

            Trao_Doi_Gia_Tri2(fxt, fyt)
            Trao_Doi_Gia_Tri2(axt, ayt)
            Trao_Doi_Gia_Tri2(shxt, shyt)

            ' is_ddx_section now picks the lower layer. It becomes False for phuong_chinh 2 on an
            ' x cut or 1 on a y cut, and the cross bars at levelt then sit below the bars along
            ' the cut.
            If pc = 1 Then
                is_ddx_section = False
            Else
                is_ddx_section = True
            End If
        Else
            If (pc = 2) Then
                is_ddx_section = False
            Else
                is_ddx_section = True
            End If
        End If

        Dim expand = 10.0
        ' Ve buoc 1 quet can thep.
        Dim levelb As Decimal
        Dim levelt As Decimal
        If is_ddx_section = True Then
            ' The lowest bar layer sits 100 plus one cover above the cap bottom, and the other
            ' layer sits 10 above it.
            levelb = Yo - dh + 100 + bv_thep_mong()
            levelt = Yo - dh + 100 + bv_thep_mong() + expand
        Else
            levelt = Yo - dh + 100 + bv_thep_mong()
            levelb = Yo - dh + 100 + bv_thep_mong() + expand
        End If
        Dim lBorder As Decimal = Xo - lx / 2 + bv_thep_mong()
        ' A bend above 49 always uses the bent Add_Rebar_Xb1. Straight bars use Add_Rebar_Xb2 when
        ' there are neither top bars nor a basement floor, and Add_Rebar_X1 otherwise.
        If dblt = False And dblt_bt = False Then
            If bend_lenght > 49 Then
                Add_Rebar_Xb1(lBorder, levelb, lx, ly, fxb, axb, bend_lenght, shxb, ddlabel, dddslck)
            Else
                Add_Rebar_Xb2(lBorder, levelb, lx, ly, fxb, axb, shxb, ddlabel, dddslck)
            End If
        Else
            If bend_lenght > 49 Then
                Add_Rebar_Xb1(lBorder, levelb, lx, ly, fxb, axb, bend_lenght, shxb, ddlabel, dddslck)
            Else
                Add_Rebar_X1(lBorder, levelb, lx, ly, fxb, axb, shxb, ddlabel, dddslck)
            End If
        End If
        ' Ve buoc 2 quet can thep.
        AddTH9MC_Ar(lBorder + expand, levelt, bend_lenght, ly - 2 * bv_thep_mong(), bend_lenght, lx - 2 * (bv_thep_mong() + expand), ayb, ddlabel, dddslck, CStr(shyb), fyb, 1, "MIVELIA.MBD.TCT.MC")

        ' Leaders start 400 left of the cap. The first, just under the cap bottom, labels the
        ' cross bars and drops to the first of them. The second, 125 lower, labels the bars along
        ' the cut and ends in a tick half a cross-bar spacing further in. %%c is the AutoCAD
        ' diameter symbol.
        Dim L_L As Double = Xo - lx / 2 - 400
        Dim L_R As Double = lBorder + expand + ayb / 2
        Dim L_U As Double = Yo - dh - 100 - caochu_MD()
        Dim L_U2 As Double = L_U - 125
        Add_SoThep2(L_L - caochu_MD(), L_U, shyb)
        Dim s2 As String = "%%c" & fyb & ky_hieu_rai_thep_MD() & ayb
        Add_Text_L_SMText2(L_L + 25, L_U + 10, s2)
        Add_Line2(L_L, L_U, lBorder + expand, L_U, LA_KHAC)
        Add_Line2(lBorder + expand, L_U, lBorder + expand, levelt, LA_KHAC)
        Add_SoThep2(L_L - caochu_MD(), L_U2, shxb)
        s2 = "%%c" & fxb & ky_hieu_rai_thep_MD() & axb
        Add_Text_L_SMText2(L_L + 25, L_U2 + 10, s2)
        Add_Line2(L_L, L_U2, L_R, L_U2, LA_KHAC)
        Add_Line2(L_R, L_U2, L_R, levelb, LA_KHAC)
        Add_Stick2(L_R, levelb)

        ' The top layer sits one cover below the cap top, with the other layer 10 lower; which
        ' direction is upper flips with is_ddx_section, as it does at the bottom. The bend tc runs
        ' down the cap and is 2 * expand shorter when is_ddx_section is False.
        If dblt = True Then ''' NEU CO THEP LOP TREN
            If is_ddx_section = True Then
                levelb = Yo - bv_thep_mong()
                levelt = Yo - bv_thep_mong() - expand
            Else
                levelt = Yo - bv_thep_mong()
                levelb = Yo - bv_thep_mong() - expand
            End If
            lBorder = Xo - lx / 2 + bv_thep_mong()
            Dim rBorder As Decimal = Xo + lx / 2 - bv_thep_mong()
            Dim tc As Double = dh - 100 - 2 * bv_thep_mong()
            If is_ddx_section = False Then tc = dh - 100 - 2 * bv_thep_mong() - 2 * expand
            Add_Rebar_Xt1(lBorder, levelb, lx, ly, fxt, axt, CInt(tc), shxt, ddlabel, dddslck)
            AddTH9MC_Ar(lBorder + expand, levelt, tc, ly - 2 * bv_thep_mong(), tc, lx - 2 * (bv_thep_mong() + expand), ayt, ddlabel, dddslck, CStr(shyt), fyt, 1, "MIVELIA.MBD.TCT.MC")

            ' The top labels go above the cap top, the second one 125 higher. Each leader ends on
            ' the first cross bar or with a tick half a spacing in.
            L_L = Xo - lx / 2 - 400
            L_U = Yo + caochu_MD()
            L_U2 = L_U + 125
            Add_SoThep2(L_L - caochu_MD(), L_U, shyt)
            s2 = "%%c" & fyt & ky_hieu_rai_thep_MD() & ayt
            Add_Text_L_SMText2(L_L + 25, L_U + 10, s2)
            Add_Line2(L_L, L_U, lBorder + expand, L_U, LA_KHAC)
            Add_Line2(lBorder + expand, L_U, lBorder + expand, levelt, LA_KHAC)
            Add_SoThep2(L_L - caochu_MD(), L_U2, shxt)
            s2 = "%%c" & fxt & ky_hieu_rai_thep_MD() & axt
            Add_Text_L_SMText2(L_L + 25, L_U2 + 10, s2)
            Add_Line2(L_L, L_U2, lBorder + expand + ayt / 2, L_U2, LA_KHAC)
            Add_Line2(lBorder + expand + ayt / 2, L_U2, lBorder + expand + ayt / 2, levelb, LA_KHAC)
            Add_Stick2(lBorder + expand + ayt / 2, levelb)
        End If

        ''' NEU CO SAN TANG HAM
        If dblt_bt = True Then
            ' For a basement floor, one line marks its underside and two more lines sit one cover
            ' inside its top and bottom faces. A leader 125 further left carries ticks at both
            ' layers.
            Dim sLeft As Decimal = Xo - lx / 2
            Dim sRight As Decimal = Xo + lx / 2
            Add_Line2(sLeft, Yo - basement_floor_thick, sRight, Yo - basement_floor_thick, LA_DUT)
            Add_Line2(sLeft, Yo - bv_thep_mong(), sRight, Yo - bv_thep_mong(), LA_TEXT_MC)
            Add_Line2(sLeft, Yo - basement_floor_thick + bv_thep_mong(), sRight, Yo - basement_floor_thick + bv_thep_mong(), LA_TEXT_MC)
            L_L = Xo - lx / 2 - 400 - 125
            L_R = lBorder + expand + ayt / 2
            L_U = Yo + caochu_MD()
            L_U2 = Yo - basement_floor_thick + 30
            s2 = "THÉP SÀN TẦNG HẦM"
            Add_Text_L_SMText2(L_L, L_U + 10, s2)
            Add_Line2(L_L, L_U, L_R, L_U, LA_KHAC)
            Add_Line2(L_R, L_U, L_R, L_U2, LA_KHAC)
            Add_Stick2(L_R, Yo - 30)
            Add_Stick2(L_R, L_U2)
        End If

    End Sub
    ''' <summary>
    ''' Draws the mid-height ring layers. The layer count, round((dh - 100 - basement) / am) - 1,
    ''' must equal the one in the schedule, and nothing is drawn when it is 0 or less.
    ''' </summary>
    Public Sub Draw_Section_Rebar_Mid_Ex(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        Dim bend_lenght As Integer = Data_Rebar_Table.Rows(0)("bend_lenght")
        Dim hcc As Integer = Data_Pilecap_Table.Rows(0)("h_cocot")
        Dim dddslck As Integer = Data_Pilecap_Table.Rows(0)("slck_dai_mong")
        Dim ddlabel As String = Data_Pilecap_Table.Rows(0)("label")
        Dim is_ddx_section As Boolean = Data_Pilecap_Table.Rows(0)("is_x_section")
        Dim pc As Integer = Data_Pilecap_Table.Rows(0)("phuong_chinh")

        Dim dblm As Boolean = Data_Rebar_Table.Rows(0)("is_have_mid_bar")
        If dblm = False Then Exit Sub  ''' DANH DAU SAP DAT THEP.

        Dim dblt_bt As Boolean = Data_Rebar_Table.Rows(0)("is_have_basement_floor")
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim dh As Integer = Data_Pilecap_Table.Rows(0)("h")
        Dim basement_floor_thick As Integer = 0
        If dblt_bt = True Then basement_floor_thick = Data_Rebar_Table.Rows(0)("basement_floor_thick")

        Dim fm As Integer = Data_Rebar_Table.Rows(0)("fm")
        Dim am As Integer = Data_Rebar_Table.Rows(0)("am")
        Dim shm As Integer = Data_Rebar_Table.Rows(0)("shm")
        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(lx, ly)
        End If

        Dim lBorder2 As Double = Xo - lx / 2 + bv_thep_mong()
        Dim rBorder2 As Double = Xo + lx / 2 - bv_thep_mong()
        Dim sl As Double = Math.Round((dh - 100 - basement_floor_thick) / am) - 1
        If sl <= 0 Then Exit Sub

        ' level2 is the highest layer. The layers are centred on the middle of the zone between
        ' the basement-floor underside and the level 100 above the cap bottom, then raised by
        ' baove_2. Example: dh = 1200, no basement, am = 300 and sl = 3 give Yo - 550 + 300 = Yo -
        ' 250, then Yo - 550 and Yo - 850, each plus baove_2.
        Dim level2 As Double = Yo - basement_floor_thick - (dh - 100 - basement_floor_thick) / 2 + (sl - 1) / 2 * am + molSYS_VAR2.baove_2

        For j As Integer = 1 To CInt(sl)
            AddTH14Dai(lBorder2, level2 - (j - 1) * am, 0, 0,
                       lx - 2 * bv_thep_mong(), ly - 2 * bv_thep_mong(),
                       ddlabel, dddslck, CStr(shm), fm, 1, "MIVELIA.MBD.TCT.MC")
        Next

        Dim denta_y As Double = 10
        ' The leader's x uses ayt, held in the variable named shxt, to land half a top-bar spacing
        ' in from the ring's left end.
        Dim shxt As Integer = Data_Rebar_Table.Rows(0)("ayt")
        Dim lBorder As Double = Xo - lx / 2 - 400

        Add_SoThep2(lBorder - caochu_MD(), level2 + 125, shm)
        Dim s2 As String = "%%c" & fm & ky_hieu_rai_thep_MD() & am
        ' With a single layer the spacing is dropped from the label.
        If sl = 1 Then s2 = "%%c" & fm
        Add_Text_L_SMText2(lBorder + 25, level2 + 10 + 125, s2)

        Add_Line2(lBorder, level2 + 125, lBorder2 + denta_y + shxt / 2 - bv_thep_mong(), level2 + 125, LA_KHAC)
        Add_Line2(lBorder2 + denta_y + shxt / 2 - bv_thep_mong(), level2 + 125, lBorder2 + denta_y + shxt / 2 - bv_thep_mong(), level2, LA_KHAC)
        Add_Stick2(lBorder2 + denta_y + shxt / 2 - bv_thep_mong(), level2)
    End Sub
    ''' <summary>
    ''' Draws the typical bar cage in the section: vertical bars across the width, a horizontal U
    ''' bar at each level, a node bar at each crossing, and L bars when a basement floor is flagged.
    ''' For a y cut, sht2 and sht3 are traded along with lx and ly, since the bars that run along
    ''' the cut in one view run across it in the other.
    ''' </summary>
    Public Sub Draw_Section_Rebar_Typical_Ex(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        Dim dddslck As Integer = Data_Pilecap_Table.Rows(0)("slck_dai_mong")
        Dim ddlabel As String = Data_Pilecap_Table.Rows(0)("label")
        Dim pc As Integer = Data_Pilecap_Table.Rows(0)("phuong_chinh")

        Dim dblt_th As Boolean = Data_Rebar_Table.Rows(0)("is_have_typical_bar")
        Dim dblm As Boolean = Data_Rebar_Table.Rows(0)("is_have_mid_bar")
        Dim dblt_bt As Boolean = Data_Rebar_Table.Rows(0)("is_have_basement_floor")

        If dblt_th = False Then Exit Sub  ''' DANH DAU SAP DAT THEP.

        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim dh As Integer = Data_Pilecap_Table.Rows(0)("h")

        Dim basement_floor_thick As Integer = 0
        If dblt_bt Then basement_floor_thick = Data_Rebar_Table.Rows(0)("basement_floor_thick")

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
            Trao_Doi_Gia_Tri2(sht2, sht3)
        End If
        ''' LOP DUOI
        Dim expand = 10.0, leve1 As Double
        Dim lBorder2 As Double = Xo - lx / 2 + bv_thep_mong()
        Dim rBorder2 As Double = Xo + lx / 2 - bv_thep_mong()
        Dim baove_xd As Double = Yo - 2 * bv_thep_mong()
        Dim baove2_xd As Double = Yo - dh + 100 + 2 * bv_thep_mong

        ' The counts round half to even, as in the schedule. rebar_x is the number of vertical
        ' bars over the clear width, and rebar_y the number of levels over the height less 100 and
        ' the basement floor. leve1 is the bar count across the other plan direction, rounded up.
        Dim rebar_x As Double = Math.Round((rBorder2 - lBorder2) / at)
        Dim rebar_y As Double = Math.Round((dh - 100 - basement_floor_thick) / at)
        leve1 = Math.Ceiling((ly - 2 * bv_thep_mong()) / at)

        ' The vertical bars are centred on Xo at spacing at and run from two covers below the top
        ' to 100 plus two covers above the bottom. Example: lx = 2000, bv_thep_mong() = 50 and at
        ' = 200 give rebar_x = round(9.5) = 10 bars, from Xo - 900 to Xo + 900.
        For j As Integer = 1 To CInt(rebar_x)
            Add_Typical_Bar(Xo - (rebar_x - 1) * at / 2 + (j - 1) * at,
                            baove_xd, baove2_xd, ddlabel,
                            dddslck, CStr(sht), ft,
                            leve1, "MIVELIA.MBD.TCT.MB")
        Next
        Dim L_L As Double = Xo - (rebar_x - 1) * at / 2 - SYS_Rebar_Doan_Be_Moc_Draw / 2 - 350
        Dim L_R As Double = L_L + 350
        Dim L_U As Double = baove_xd / 2 + baove2_xd / 2 - 100
        Add_SoThep2(L_L - caochu_MD, L_U, sht)
        Dim s2 As String = "%%c" & ft & ky_hieu_rai_thep_MD() & at
        Add_Text_M_SMText2(L_L + 150, L_U + 10, s2)
        Add_Line2(L_L, L_U, L_R, L_U, LA_KHAC)
        Add_Stick2(L_R, L_U)
        For j As Integer = 1 To CInt(rebar_y)
            ' The levels use the same centring as the mid rings, without the baove_2 lift. At each
            ' level a U bar spans the width and a node bar is added at every vertical-bar
            ' position.
            Dim level3 As Decimal = Yo - basement_floor_thick - (dh - 100 - basement_floor_thick) / 2 + (rebar_y - 1) / 2 * at - (j - 1) * at
            Add_U_Bar(Xo - lx / 2 + bv_thep_mong() - expand,
                      level3,
                      lx - 2 * bv_thep_mong(), SYS_Rebar_Doan_Be_Moc_Draw, False,
                      ddlabel, dddslck, CStr(sht2), ft,
                      leve1, "MIVELIA.MBD.TCT.MB")
            ' Dam node hang.
            For i As Integer = 1 To CInt(rebar_x)
                Dim xNode As Decimal = Xo - (rebar_x - 1) * at / 2 + (i - 1) * at
                Add_SNode2(xNode - SYS_Rebar_Doan_Be_Moc_Draw / 2 - expand,
                           level3 + expand,
                           ly - 2 * bv_thep_mong(),
                           SYS_Rebar_Doan_Be_Moc_Draw,
                           ddlabel, dddslck, CStr(sht3), ft, 1,
                           "MIVELIA.MBD.TCT.MB")
            Next
        Next

        ''' Ghi so the cho rebar_y
        L_L = lBorder2 * 1 / 4 + rBorder2 * 3 / 4 - 350
        ' The sht2 leader sits three quarters of the way across the clear width and drops 150 to
        ' the top level.
        L_R = L_L + 350
        L_U = Yo - basement_floor_thick - (dh - 100 - basement_floor_thick) / 2 + (rebar_y - 1) / 2 * at + 150
        Add_SoThep2(L_L - caochu_MD, L_U, sht2)
        s2 = "%%c" & ft & ky_hieu_rai_thep_MD() & at
        Add_Text_M_SMText2(L_L + 150, L_U + 10, s2)
        Add_Line2(L_L, L_U, L_R, L_U, LA_KHAC)
        Add_Line2(L_R, L_U, L_R, L_U - 150, LA_KHAC)
        Add_Stick2(L_R, L_U - 150)

        ''' Ghi so the cho rebar_y node
        L_L = Xo - (rebar_x - 1) * at / 2 - SYS_Rebar_Doan_Be_Moc_Draw / 2 - baove_2 - 350
        ' The sht3 leader starts left of the first vertical bar and ends in a circle of radius 30
        ' around the top node.
        L_R = L_L + 350
        L_U = (Yo - basement_floor_thick - (dh - 100 - basement_floor_thick) / 2 + (rebar_y - 1) / 2 * at + baove_2 + 150 - baove_2)
        Add_SoThep2(L_L - caochu_MD, L_U, sht3)
        s2 = "%%c" & ft & ky_hieu_rai_thep_MD() & at
        Add_Text_M_SMText2(L_L + 150, L_U + 10, s2)
        Add_Line2(L_L, L_U, L_R, L_U, LA_KHAC)
        Add_Line2(L_R, L_U, L_R, L_U - 150 + baove_2 + 30, LA_KHAC)
        Add_Circle2c(L_R, L_U - 150 + baove_2, 30, LA_KHAC)

        ' THEP SAN TANG HAM
        If dblt_bt = True Then
            ' L bars are drawn at both sides: a leg lr2 long into the floor and a vertical leg tc
            ' down the cap. They are moved in by baove_2 when mid rings exist. The quantity passed
            ' is twice the per-side bottom-bar count, rounded up as in the main mesh.
            lBorder2 = Xo - lx / 2 + bv_thep_mong
            If dblm = True Then lBorder2 = lBorder2 + baove_2
            Dim uBorder2 As Double = Yo - bv_thep_mong - 2 * baove_2
            Dim lr2 As Double = SYS_Rebar_Doan_Be_Moc_Draw
            Dim tc As Double = dh - 100 - 2 * bv_thep_mong
            Dim ndx As Double = Math.Ceiling((lx - 2 * bv_thep_mong) / axb) + 1
            Dim ndy As Double = Math.Ceiling((ly - 2 * bv_thep_mong) / ayb) + 1
            Add_L_Bar(lBorder2, uBorder2, lr2, -tc, ddlabel, dddslck, CStr(sht4), ft, ndx * 2, "MIVELIA.MBD.TCT.MB")

            lBorder2 = Xo + lx / 2 - bv_thep_mong
            If dblm = True Then lBorder2 = lBorder2 - baove_2
            Add_L_Bar(lBorder2, uBorder2, -lr2, -tc, ddlabel, dddslck, CStr(sht4), ft, ndy * 2, "MIVELIA.MBD.TCT.MB")

            L_L = Xo - lx / 2 - 450
            lBorder2 = Xo - lx / 2 + bv_thep_mong
            If dblm = True Then lBorder2 = lBorder2 + baove_2
            Dim uBorder3 As Double = Yo - basement_floor_thick / 2
            Add_SoThep2(L_L - caochu_MD, uBorder3, sht4)
            s2 = "%%c" & ft & ky_hieu_rai_thep_MD() & axb
            Add_Text_L_SMText2(L_L + 25, uBorder3 + 10, s2)
            ' The y spacing is added in brackets only when it differs from the x spacing.
            If axb <> ayb Then
                s2 = "(" & ky_hieu_rai_thep_MD() & ayb & ")"
                Add_Text_L_SMText2(L_L + 25, uBorder3 - 85, s2)
            End If
            Add_Line2(L_L, uBorder3, lBorder2, uBorder3, LA_KHAC)
            Add_Stick2(lBorder2, uBorder3)
        End If
    End Sub
    ''' <summary>
    ''' Draws the bars of each column in the cut with Add_Column_Rebar, using that column's row and
    ''' the cut direction.
    ''' </summary>
    Public Sub Draw_Section_Column_Rebar_Ex(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        Dim ds = Tap_Hop_Cot_Theo_Mat_Cat(is_X_Section)
        For Each s As Integer In ds
            Dim row = Data_Column_Table.Select("id=" & s)(0)
            Add_Column_Rebar(Xo, Yo, row, is_X_Section)
        Next
    End Sub
    ''' <summary>
    ''' Dimensions section 1-1: the pile chain and overall width below the cap, the height chain and
    ''' column-bar projection on the right, the title, and the level marks.
    ''' </summary>
    Public Sub Draw_Section_DIM(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        Dim lx As Integer = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Integer = Data_Pilecap_Table.Rows(0)("ly")
        Dim dh As Integer = Data_Pilecap_Table.Rows(0)("h")
        If is_X_Section = False Then
            Trao_Doi_Gia_Tri2(lx, ly)
        End If
        ' Ve Kich thuoc chieu rong tung loai cot cua mong ta da ga vao.
        Dim l = Tap_Hop_Coc_Theo_Mat_Cat(is_X_Section)
        Dim korece As Decimal = 350
        Dim baoveDuoi As Decimal = Yo - dh - korece
        ' With one pile, both dimensions start at that pile. Otherwise the chain runs from the
        ' left edge through each pile to the right edge: the first pass draws two segments and the
        ' last closes to the edge. Example: piles at -600, 0 and 600 with lx = 2000 and Xo = 0
        ' give 400, 600, 600 and 400. With no piles, only the edge and total rows remain.
        If l.Count = 1 Then
            Dim d As Decimal = Xo + l(0) ' dim thu 2 chinh la vi tri coc so voi tam mong.
            Add_DimX2(d, Xo - lx / 2, baoveDuoi, -kc2dim)
            Add_DimX2(d, Xo + lx / 2, baoveDuoi, -kc2dim)
        Else
            Dim n As Integer = l.Count
            For i = 1 To n
                If i = 1 Then
                    Dim d As Decimal = Xo + l(i - 1) ' dim thu 2 chinh la vi tri coc so voi tam mong.
                    Dim d2 As Decimal = Xo + l(i) ' dim thu 2 chinh la vi tri coc so voi tam mong.
                    Add_DimX2((Xo - lx / 2), d, baoveDuoi, -kc2dim)
                    Add_DimX2(d, d2, baoveDuoi, -kc2dim)
                ElseIf i = l.Count Then
                    Dim d As Decimal = Xo + l(i - 1) ' dim thu 2 chinh la vi tri coc so voi tam mong.
                    Add_DimX2(d, Xo + lx / 2, baoveDuoi, -kc2dim)
                Else
                    Dim d As Decimal = Xo + l(i - 1) ' dim thu 2 chinh la vi tri coc so voi tam mong.
                    Dim d2 As Decimal = Xo + l(i) ' dim thu 2 chinh la vi tri coc so voi tam mong.
                    Add_DimX2(d, d2, baoveDuoi, -kc2dim)
                End If
            Next
        End If

        ' khoang duong thang truoc phai section
        Add_DimX2(Xo - lx / 2 - 100, Xo - lx / 2, baoveDuoi, -kc2dim)
        ' The outer 100 segments on both sides match the lean-concrete overhang drawn by
        ' Draw_Section_Border.
        Add_DimX2(Xo + lx / 2, Xo + lx / 2 + 100, baoveDuoi, -kc2dim)
        ' tinh tong kich thuoc xat
        Add_DimX2((Xo - lx / 2), (Xo + lx / 2), baoveDuoi, -2 * kc2dim)

        'ghi tieu de section

        Dim str3 = "%%u" + "MẶT CẮT 1-1"
        Add_Text_M_BIGText_with_Layer_WFactor2(Xo, baoveDuoi - 2 * kc2dim - 300, str3, LA_TEXT, caochu_MD() + 30)


        ' Ve Kich thuoc chieu cao tung loai cot cua mong ta da ga vao .

        Dim L2st As Decimal = Xo + lx / 2 + 150
        ' The right-side height chain is: 100 of lean concrete below the cap, the first 100 of the
        ' cap, then the rest up to Yo. The total dh sits one row further out.
        Add_DimY2(L2st, Yo - dh + 100 - 2 * 100, Yo - dh + 100 - 100, kc2dim)
        Add_DimY2(L2st, Yo - dh + 100 - 100, Yo - dh + 100, kc2dim)
        Add_DimY2(L2st, Yo - dh + 100, Yo, kc2dim)
        Add_DimY2(L2st, Yo - dh, Yo, 2 * kc2dim)


        Dim lst = Tap_Hop_Cot_Theo_Mat_Cat(is_X_Section)

        '''' xac dinh doan rebar huong len cua cot 
        Dim Int_Ceil As Integer
        ' The projection dimensions use the last column in the cut list. With an empty list,
        ' Int_Ceil stays 0 and row id 0 is looked up.
        If lst.Count > 0 Then
            Int_Ceil = lst(lst.Count - 1)
        End If
        Dim row As DataRow = Data_Column_Table.Select("id=" & Int_Ceil)(0)
        Dim is_lap_at_bottom As Boolean = Data_Pilecap_Table.Rows(0)("is_lap_at_bottom")
        Dim lap_lenght As Integer = Data_Pilecap_Table.Rows(0)("lap_lenght")
        Dim ht As Integer = Data_Pilecap_Table.Rows(0)("ht")
        Dim el As Decimal = Data_Pilecap_Table.Rows(0)("el")
        Dim tCaoDoNen As Decimal = Data_Pilecap_Table.Rows(0)("tCaoDoNen")
        Dim tCaoDoTN As Decimal = Data_Pilecap_Table.Rows(0)("tCaoDoTN")

        Dim is_single As Integer = row("is_single")
        Dim f1 As Integer = row("f1")
        Dim sh1 As Integer = row("sh1")
        Dim f2 As Integer = row("f2")
        Dim sh2 As Integer = row("sh2")
        Dim dhcc As Integer = Data_Pilecap_Table.Rows(0)("h_cocot")
        ' These projections include the stub height, so they reach the same bar tops the schedule
        ' lengths were built from.
        Dim nt1 = lap_lenght * f1 + dhcc
        Dim nt2 = 2 * lap_lenght * f1 + dhcc
        ' Doi voi cot neo trong mong.
        If is_lap_at_bottom = False Then
            nt1 = ht / 2 - 5 * f1 + dhcc
            nt2 = ht / 2 + (lap_lenght + 5) * f1 + dhcc
        End If

        ' A single group shows the stub, the projection above the stub, and the total. A double
        ' group shows the stub, the first group, the second group, and the total.
        If is_single = -1 Then
            Add_DimY2(L2st, Yo, Yo + nt1, 2 * kc2dim)
            Add_DimY2(L2st, Yo, Yo + dhcc, kc2dim)
            Add_DimY2(L2st, Yo + dhcc, Yo + nt1, kc2dim)
        Else
            Add_DimY2(L2st, Yo, Yo + dhcc, kc2dim)
            Add_DimY2(L2st, Yo + dhcc, Yo + nt1, kc2dim)
            Add_DimY2(L2st, Yo + nt1, Yo + nt2, kc2dim)
            Add_DimY2(L2st, Yo, Yo + nt2, 2 * kc2dim)
        End If

        ' Level marks go 2 * kc2dim + 50 right of the dimension line: tCaoDoNen at the stub top,
        ' el at the cap top, and a ground mark |tCaoDoTN| below the stub top.
        ChenCD_R(L2st + 2 * kc2dim + 50, Yo + dhcc, tCaoDoNen, 0, 0)
        ChenCD_R(L2st + 2 * kc2dim + 50, Yo, el, 0, 0)
        cls_mongDonNew.Ve_Dat_R(L2st + 2 * kc2dim + 50, (Yo + dhcc) - Math.Abs(tCaoDoTN), tCaoDoTN, 0, 0, 0)

    End Sub
    ''' <summary>
    ''' Stacks one section per cut column downward from Yo, each next one cy + 1200 lower; for
    ''' example, cy = 600 puts the second at Yo - 1800. Numbering starts at 2 to match the stub
    ''' labels in section 1-1.
    ''' </summary>
    Public Sub Draw_Column_Section(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        Dim l = Tap_Hop_Cot_Theo_Mat_Cat(is_X_Section)
        Dim yy = Yo
        Dim ic As Integer = 1
        For Each i As Integer In l
            ic += 1
            Dim row = Data_Column_Table.Select("id=" & i)(0)
            Add_Column_Section(Xo, yy, row, ic)

            yy = yy - row("cy") - 1200
        Next
    End Sub
#End Region
End Module
