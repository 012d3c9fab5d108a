' Draws a complete bored-pile detail sheet in AutoCAD from the values typed into the form, then
' builds the pile's steel schedule and leaves a marker entity that carries its data. Ve_coc_kn
' reads the text boxes and splits the cage length into segments of 11100 plus a shorter last one.
' It then computes every drawing point as a local (A, B) pair measured from an origin, and each
' drawing helper receives that pair together with the picked pt.X and pt.Y. The elevation view
' draws each cage segment at a fixed drawn height of 3000 and shifts each one down by 3000 minus
' the lap length; three cross-sections and a details column follow. The bar lengths and counts
' then feed five SteelInfor records that TongHopBlockSteels.DrawTable turns into a table, and the
' total weight and main inputs are stored as Xdata on a short polyline at the picked point.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Imports vallavan.Mat_Bang_Dam
Partial Public Class main_coc_khoan_nhoi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All coordinates are computed before the form is hidden, and the drawing starts only after a
    ''' point is picked. The schedule and the Xdata marker come after all the drawing, so a
    ''' cancelled pick leaves both untouched.
    ''' </summary>
    Public Sub Ve_coc_kn()
        ' Each text box is converted to Double implicitly, so a box holding text that is not a
        ' number raises an exception here, before the On Error handler further down is active.
        ' Both lap-length variables read txt_noi_thep_coc, so they always hold the same value and
        ' the code uses them interchangeably.
        Dim ten_CAU_KIEN As String = Me.txt_ten.Text, so_luong_CAU_KIEN As Double = txt_sl.Text, DK_COC_KHOAN_NHOI As Double = txt_dk_coc.Text, cot_thep_ngam_Coc_KN As Double = txt_ctn.Text,
            cao_do_dau_coc_khoan_nhoi As Double = txt_cdd.Text, cao_do_chan_Coc_KN As Double = txt_cdc.Text, chieu_dai_doan_Coc_khoan_nhoi_ngam_dai As Double = txt_ngam_coc_dai.Text,
            chieu_dai_noi_long_thep_coc_Noi_Long_thép_Coc_Khoan_Nhoi_nho_hon_11m7 As Double = txt_noi_thep_coc.Text,
            chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7 As Double = txt_noi_thep_coc.Text, norlazo_ve_cot_thep_Coc_KN As Double = txt_bv.Text, do_vuon_con_ke_khoan_nhoi As Double = txt_a_con_ke.Text,
            duong_kinh_dai_xoan_cot_Đai_xoắn As Double = txt_dk_dai_xoan.Text, buoc_dai_xoan_cot_Đai_xoắn As Double = txt_a_dai_xoan.Text, do_vuon_noi_chong_dai_xoan_Đai_xoắn As Double = txt_a_xoan_noi.Text,
            duong_kinh_tron As Double = txt_dk_dai_tron.Text, buoc_dai_tron As Double = txt_a_dai_tron.Text
        ' Bars 1, 2 and 3 each take their count and diameter from separate boxes. The d_/day_
        ' pairs are used only in the "3 ỐNG D" and "1 ỐNG D" labels and in the Xdata.
        Dim sl_thep_11 As Double = txt_sl_thep_11.Text, sl_thep_22 As Double = txt_sl_thep_22.Text, sl_thep_33 As Double = txt_sl_thep_33.Text,
            dk_thep_11 As Double = txt_dk_thep_11.Text, dk_thep_22 As Double = txt_dk_thep_22.Text, dk_thep_33 As Double = txt_dk_thep_33.Text, d_sieu_am As Double = txt_D_sieu_am.Text,
            day_sieu_am As Double = txt_day_sieu_am.Text, d_lay_loi As Double = txt_D_lay_loi.Text, day_lay_loi As Double = txt_day_lay_loi.Text

        ' The values are joined with default Double formatting, so 60 and 2 give "60x2", which is
        ' shown after "ỐNG D" in the tube labels.
        Dim d_su As String = d_sieu_am & "x" & day_sieu_am
        Dim d_ll As String = d_lay_loi & "x" & day_lay_loi

        Dim n_thep_phu_ As Double
        ' This counts the full 11100 segments in the length from the toe to the embedment top,
        ' less 100. With head level -2000, toe level -35000 and embedment 200: -35000 + 2000 - 200
        ' + 100 = -33100, and -33100 \ 11100 = -2, so n_thep_phu is 2. Math.Abs removes the sign,
        ' which is negative whenever the toe lies below the head.
        Dim n_thep_phu As Double = Math.Abs((cao_do_chan_Coc_KN - cao_do_dau_coc_khoan_nhoi - chieu_dai_doan_Coc_khoan_nhoi_ngam_dai + 100) \ 11100)
        ' This is the length left after the full segments: -33100 Mod 11100 = -10900, which
        ' Math.Abs makes 10900.
        Dim r_thep_phu As Double = Math.Abs((cao_do_chan_Coc_KN - cao_do_dau_coc_khoan_nhoi - chieu_dai_doan_Coc_khoan_nhoi_ngam_dai + 100) Mod 11100)

        Dim L_thep_chinh_thang_AA, L_thep_chinh_thang_A_bien_phot As Double

        ' An exact multiple uses only full segments, each 11100 in the length count and 11700 as a
        ' bar. Otherwise one extra, shorter segment is added at the bottom.
        If r_thep_phu = 0 Then
            n_thep_phu_ = n_thep_phu
            L_thep_chinh_thang_AA = 11100
            L_thep_chinh_thang_A_bien_phot = 11700
        Else
            n_thep_phu_ = n_thep_phu + 1
            ' The last segment takes whatever length is left. With the numbers above, n_thep_phu_
            ' = 3 and 35000 - 2000 + 200 - (11100 * 2 + 100) = 10900, equal to the remainder; the
            ' bar length on the next line adds 600, giving 11500.
            L_thep_chinh_thang_AA = -cao_do_chan_Coc_KN + cao_do_dau_coc_khoan_nhoi + chieu_dai_doan_Coc_khoan_nhoi_ngam_dai - (11100 * (n_thep_phu_ - 1) + 100)
            L_thep_chinh_thang_A_bien_phot = -cao_do_chan_Coc_KN + cao_do_dau_coc_khoan_nhoi + chieu_dai_doan_Coc_khoan_nhoi_ngam_dai - (11100 * (n_thep_phu_ - 1) + 100) + 600
        End If

        ' Every cage segment is drawn 3000 tall whatever its real length, so the elevation is
        ' schematic and the dimension texts carry the real lengths.
        Dim chieu_dai_doan_nho_nhat_la_3m As Double = 3000

        ' This is half of the drawn segment height; it places the spacer line and the spiral start
        ' at mid-segment.
        Dim b_goc As Double = chieu_dai_doan_nho_nhat_la_3m / 2
        ' This is the local origin. Every A (X) and B (Y) value below is measured from it and
        ' lands on the drawing once the picked pt is added.
        Dim A0 As Double = 0

        Dim B0 As Double = 0

        ' A1 to A5 and A92 are the table's vertical lines from left to right. Their gaps grow with
        ' the pile diameter, so a wider pile widens the shape, section and details columns.
        Dim A1 As Double = -1700
        Dim B1 As Double = 1000

        Dim A2 As Double = -1100
        Dim B2 As Double = B1

        Dim A3 As Double = DK_COC_KHOAN_NHOI + 1100
        Dim B3 As Double = B1

        Dim A4 As Double = DK_COC_KHOAN_NHOI + 1100 + 1900
        Dim B4 As Double = B1

        Dim A5 As Double = DK_COC_KHOAN_NHOI + 1100 + 1900 + 1800 + DK_COC_KHOAN_NHOI
        Dim B5 As Double = B1

        ' This is the Y of the line under the column headings; B1 is the top of the table.
        Dim B6 As Double = 700

        Dim A7 As Double = A5
        Dim B7 As Double

        ' B7 is overwritten on every pass, so only the value for i = n_thep_phu_ - 1 survives: the
        ' bottom of the last drawn segment less 400, which becomes the table's bottom edge. When
        ' n_thep_phu_ is 0 the loop does not run and B7 stays 0.
        For i As Integer = 0 To n_thep_phu_ - 1
            B7 = cao_do_dau_coc_khoan_nhoi - cot_thep_ngam_Coc_KN + chieu_dai_doan_Coc_khoan_nhoi_ngam_dai + chieu_dai_noi_long_thep_coc_Noi_Long_thép_Coc_Khoan_Nhoi_nho_hon_11m7 - chieu_dai_doan_nho_nhat_la_3m - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i - 400
        Next

        Dim A8 As Double = A4
        Dim B8 As Double = B7
        Dim A9 As Double = A3
        Dim B9 As Double = B7
        Dim A10 As Double = A2
        Dim B10 As Double = B7
        Dim A11 As Double = A1
        Dim B11 As Double = B7
        Dim A12 As Double = A1
        ' The toe level mark sits 300 above the table bottom, which is 100 below the last drawn
        ' segment.
        Dim B12 As Double = B7 + 300
        Dim A13 As Double = A1
        ' The origin line is labelled with cot_thep_ngam_Coc_KN, so the pile head and every level
        ' below it are drawn relative to that value.
        Dim B13 As Double = cao_do_dau_coc_khoan_nhoi - cot_thep_ngam_Coc_KN
        Dim A14 As Double = A1
        Dim B14 As Double = 0
        Dim A15 As Double = A1
        Dim B15 As Double = B6
        Dim A16 As Double = A0
        Dim B16 As Double = -100
        Dim A17 As Double = A0
        Dim B17 As Double = cao_do_dau_coc_khoan_nhoi - cot_thep_ngam_Coc_KN + 1000
        Dim A18 As Double = -600
        Dim B18 As Double = B17
        Dim A19 As Double = A0
        ' B19 is the top of the cage: the embedment top B20 plus one lap length. The drawn
        ' segments hang down from here.
        Dim B19 As Double = cao_do_dau_coc_khoan_nhoi - cot_thep_ngam_Coc_KN + chieu_dai_doan_Coc_khoan_nhoi_ngam_dai + chieu_dai_noi_long_thep_coc_Noi_Long_thép_Coc_Khoan_Nhoi_nho_hon_11m7
        Dim A20 As Double = A0
        Dim B20 As Double = cao_do_dau_coc_khoan_nhoi - cot_thep_ngam_Coc_KN + chieu_dai_doan_Coc_khoan_nhoi_ngam_dai
        Dim A21 As Double = A0
        Dim B21 As Double = cao_do_dau_coc_khoan_nhoi - cot_thep_ngam_Coc_KN
        Dim A22 As Double = A18
        Dim B22 As Double = B21
        Dim A23 As Double = A0
        Dim B23 As Double = cao_do_dau_coc_khoan_nhoi - cot_thep_ngam_Coc_KN - 100
        Dim A24 As Double = A18
        Dim B24 As Double = B23
        Dim A25 As Double = A0
        Dim B25 As Double = B12
        Dim A27 As Double = DK_COC_KHOAN_NHOI
        Dim B27 As Double = B12
        Dim A28 As Double = A27
        Dim B28 As Double = B23
        Dim A29 As Double = DK_COC_KHOAN_NHOI + 600
        Dim B29 As Double = B28
        Dim A30 As Double = A27
        Dim B30 As Double = B21
        Dim A31 As Double = A29
        Dim B31 As Double = B30
        Dim A32 As Double = A27
        Dim B32 As Double = B20
        Dim A33 As Double = A27
        Dim B33 As Double = B19
        Dim A34 As Double = A27
        Dim B34 As Double = B17
        Dim A35 As Double = A29
        Dim B35 As Double = B34
        Dim A36 As Double = A27
        Dim B36 As Double = B16
        Dim A37 As Double = A27
        Dim B37 As Double = B0
        Dim A38 As Double = DK_COC_KHOAN_NHOI + 1100
        Dim B38 As Double = B0
        Dim A39 As Double = norlazo_ve_cot_thep_Coc_KN
        Dim B39 As Double = 20
        Dim A40 As Double = A39
        Dim B40 As Double = B20
        Dim A41 As Double = A39
        Dim B41 As Double = B19
        Dim A42 As Double = A39
        ' This is the bottom of the first drawn segment, exactly 3000 below the cage top.
        Dim B42 As Double = B41 - chieu_dai_doan_nho_nhat_la_3m
        Dim A43 As Double = DK_COC_KHOAN_NHOI - norlazo_ve_cot_thep_Coc_KN
        Dim B43 As Double = B39
        Dim A44 As Double = A43
        Dim B44 As Double = B40
        Dim A45 As Double = A43
        Dim B45 As Double = B41
        Dim A46 As Double = A43
        Dim B46 As Double = B42
        Dim A47 As Double = A43
        ' This is the mid-height of a drawn segment, where the spacer line, the spacer blocks and
        ' the spiral start go.
        Dim B47 As Double = B46 + b_goc
        Dim A48 As Double = A43
        ' This is the middle of the lap zone. The overlap with the next segment starts at B42 and,
        ' because the next segment is drawn 3000 - lap lower, it ends at B42 + lap.
        Dim B48 As Double = B46 + chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7 / 2
        Dim A49 As Double = A40
        Dim B49 As Double = B47
        Dim A50 As Double = DK_COC_KHOAN_NHOI / 2
        Dim B50 As Double = -50
        Dim A51 As Double = A50
        Dim B51 As Double = -350
        Dim A52 As Double = A50
        Dim B52 As Double = B19 - 250
        Dim A54 As Double = A40
        Dim B54 As Double = B49 - 680
        Dim A55 As Double = A40
        Dim B55 As Double = B34 + 100
        Dim A56 As Double = A47
        Dim B56 As Double = B47 + buoc_dai_xoan_cot_Đai_xoắn
        Dim A57 As Double = DK_COC_KHOAN_NHOI / 2
        Dim B57 As Double = B49
        Dim A58 As Double = A49
        ' The lap-spiral note is anchored one and a half lap pitches above the middle of the lap
        ' zone.
        Dim B58 As Double = B48 + 1.5 * do_vuon_noi_chong_dai_xoan_Đai_xoắn
        Dim A59 As Double = DK_COC_KHOAN_NHOI + 700
        Dim B59 As Double = B0
        Dim A60 As Double = A59
        Dim B60 As Double = B16
        Dim A61 As Double = A59
        Dim B61 As Double = B19
        Dim A62 As Double = A59
        Dim B62 As Double = B20
        Dim A63 As Double = A59
        Dim B63 As Double = B21
        Dim A64 As Double = A59
        Dim B64 As Double = B23
        Dim A65 As Double = A59
        ' This is the top of a segment's lap zone, so B65 to B66 spans exactly one lap length.
        Dim B65 As Double = B42 + chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7
        Dim A66 As Double = A59
        Dim B66 As Double = B42
        Dim A67 As Double = A59
        Dim B67 As Double = B25
        ' In the bar column, bar 1 and odd segments use A3 + 886 and even segments use A3 + 686,
        ' with their dimensions 400 to the right. This keeps overlapping bars of neighbouring
        ' segments on separate lines.
        Dim A68 As Double = A3 + 886
        Dim B68 As Double = B39
        Dim A69 As Double = A68
        Dim B69 As Double = B40
        Dim A70 As Double = A3 + 686
        Dim B70 As Double = B41
        Dim A71 As Double = A70
        Dim B71 As Double = B42
        Dim A72 As Double = A68 + 400
        Dim B72 As Double = B68
        Dim A73 As Double = A72
        Dim B73 As Double = B69
        Dim A74 As Double = A70 + 400
        Dim B74 As Double = B70
        Dim A75 As Double = A74
        Dim B75 As Double = B71
        ' This is the centre of section 1-1, in the section column, one diameter plus 200 below
        ' the origin line. The later views reuse these local points with a different base X or Y.
        Dim A76 As Double = A4 + 800 + DK_COC_KHOAN_NHOI / 2
        Dim B76 As Double = B14 - DK_COC_KHOAN_NHOI - 200
        ' A77 to A80 lie 100 left of the circle at its top edge, inner top, inner bottom and
        ' bottom edge. A81 to A84 lie 100 below it at the left edge, left cover, right cover and
        ' right edge, and both sets feed the dimension chains.
        Dim A77 As Double = A76 - DK_COC_KHOAN_NHOI / 2 - 100
        Dim B77 As Double = B76 + DK_COC_KHOAN_NHOI / 2
        Dim A78 As Double = A77
        Dim B78 As Double = B77 - norlazo_ve_cot_thep_Coc_KN
        Dim A79 As Double = A77
        Dim B79 As Double = B76 - DK_COC_KHOAN_NHOI / 2 + norlazo_ve_cot_thep_Coc_KN
        Dim A80 As Double = A77
        Dim B80 As Double = B76 - DK_COC_KHOAN_NHOI / 2
        Dim A81 As Double = A76 - DK_COC_KHOAN_NHOI / 2
        Dim B81 As Double = B76 - DK_COC_KHOAN_NHOI / 2 - 100
        Dim A82 As Double = A81 + norlazo_ve_cot_thep_Coc_KN
        Dim B82 As Double = B81
        Dim A83 As Double = A76 + DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN
        Dim B83 As Double = B81
        Dim A84 As Double = A76 + DK_COC_KHOAN_NHOI / 2
        Dim B84 As Double = B81
        Dim A85 As Double = A76 + DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN - 15
        Dim B85 As Double = B76
        Dim A86 As Double = A76
        Dim B86 As Double = B76 + DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN

        ' This radius equals the innermost LA_TC circle in each section. A87, B87 sits on it at 45
        ' degrees (0.785… radians) and anchors the ring label.
        Dim r1 As Double = DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN - 30
        Dim A87 As Double = A76 + r1 * Math.Cos(0.7853981633974483)
        Dim B87 As Double = B76 + r1 * Math.Sin(0.7853981633974483)

        ' The tube centres are inset from that circle by 22.5 and 30. Together with the outer
        ' radii 22 and 30 passed to Duong_tron_ckn, each tube stays inside the circle and the
        ' larger one touches it.
        Dim r2 As Double = DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN - 30 - 22.5
        Dim r3 As Double = DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN - 30 - 30

        ' The angles are in radians. 105°, 195° and 285° place the three smaller tubes 90° apart,
        ' and 15° places the larger tube between the last and the first of them.
        Dim A88 As Double = A76 + r2 * Math.Cos(1.8325957145940461)
        Dim B88 As Double = B76 + r2 * Math.Sin(1.8325957145940461)
        Dim A89 As Double = A76 + r2 * Math.Cos(3.4033920413889427)
        Dim B89 As Double = B76 + r2 * Math.Sin(3.4033920413889427)
        Dim A90 As Double = A76 + r2 * Math.Cos(4.974188368183839)
        Dim B90 As Double = B76 + r2 * Math.Sin(4.974188368183839)
        Dim A91 As Double = A76 + r3 * Math.Cos(0.2617993877991494)
        Dim B91 As Double = B76 + r3 * Math.Sin(0.2617993877991494)

        ' This is the right edge of the table, which makes the details column one diameter plus
        ' 2500 wide.
        Dim A92 As Double = A5 + DK_COC_KHOAN_NHOI + 2500
        Dim B92 As Double = B5
        Dim A93 As Double = A92
        Dim B93 As Double = B6
        Dim A94 As Double = A92
        Dim B94 As Double = B7
        Dim A95 As Double = A76
        ' The detail blocks stack downward under the tube view: the first 2200 below the section
        ' bottom, then 2500, 1400 and 1000 apart.
        Dim B95 As Double = B76 - DK_COC_KHOAN_NHOI / 2 - 2200
        Dim A96 As Double = A95
        Dim B96 As Double = B95 - 2500
        Dim A97 As Double = A96
        Dim B97 As Double = B96 - 1400
        Dim A98 As Double = A97
        Dim B98 As Double = B97 - 1000

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        On Error Resume Next
        ' Under the On Error Resume Next above, any call that throws is skipped and execution
        ' continues, so a failing helper drops only its own part of the sheet.
        Me.Hide()
        ' pt receives the picked point. Every later call adds pt.X and pt.Y, or the shifted bases
        ' y, O and z, to its local coordinates.
        ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt bản vẽ cọc khoan nhồi...")
        ' When SYS_GET_OUT2 is set after the pick, the form is shown again and nothing is drawn,
        ' scheduled or tagged.
        If SYS_GET_OUT2 = True Then Me.Show() : Exit Sub
        ' These calls draw the table frame: top, header and bottom lines, the five column
        ' verticals and the right edge.
        Addline1(A1, B1, A92, B92, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A15, B15, A93, B93, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A11, B11, A94, B94, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A1, B1, A11, B11, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A2, B2, A10, B10, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A3, B3, A9, B9, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A4, B4, A8, B8, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A5, B5, A7, B7, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A92, B92, A94, B94, LA_KHAC, pt.X, pt.Y, Nothing)

        Addline2(A14, B14, A38, B38, LA_BT, 6, pt.X, pt.Y)

        ' These draw the pile outline: the left side from the origin down to the toe mark, the
        ' bottom, and the right side back up.
        Addline1(A0, B0, A25, B25, LA_BT, pt.X, pt.Y, Nothing)
        Addline1(A25, B25, A27, B27, LA_BT, pt.X, pt.Y, Nothing)
        Addline1(A27, B27, A37, B37, LA_BT, pt.X, pt.Y, Nothing)

        ' These are horizontal lines across the pile at 100 below the origin, at the cage top and
        ' at the embedment top.
        Addline2(A16, B16, A36, B36, LA_BT, 6, pt.X, pt.Y)
        Addline2(A19, B19, A33, B33, LA_BT, 6, pt.X, pt.Y)
        Addline2(A20, B20, A32, B32, LA_BT, 6, pt.X, pt.Y)

        ' These are ticks reaching 600 beyond each side of the pile at B17, B21 and B23. NetCatY
        ' then joins the B23 and B17 ends on each side with break symbols.
        Addline1(A17, B17, A18, B18, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A21, B21, A22, B22, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A23, B23, A24, B24, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A34, B34, A35, B35, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A30, B30, A31, B31, LA_KHAC, pt.X, pt.Y, Nothing)
        Addline1(A28, B28, A29, B29, LA_KHAC, pt.X, pt.Y, Nothing)

        Addline2(A13, B13, A2, B13, LA_BT, 6, pt.X, pt.Y)
        Addline2(A13, B13, A2, B13, LA_BT, 6, pt.X, pt.Y)
        Addline2(A12, B12, A2, B12, LA_BT, 6, pt.X, pt.Y)

        NetCatY(A24, B24, A18, B18, LA_KHAC, 50, pt.X, pt.Y)
        NetCatY(A29, B29, A35, B35, LA_KHAC, 50, pt.X, pt.Y)

        ' The hatches fill a sand strip in the top 100 of the pile, concrete from the cage top up
        ' to it at double scale, concrete between embedment top and cage top, and 600-wide
        ' concrete side bands from B23 to B21.
        HacthHCN(A16, B16, A37, B37, LA_KHAC, LA_KHAC, "AR-SAND", True, hatch_bt_MD, pt.X, pt.Y)
        HacthHCN(A19, B19, A36, B36, LA_KHAC, LA_KHAC, "AR-CONC", True, 2 * hatch_bt_MD, pt.X, pt.Y)
        HacthHCN(A20, B20, A33, B33, LA_KHAC, LA_KHAC, "AR-CONC", True, hatch_bt_MD, pt.X, pt.Y)
        HacthHCN(A24, B24, A21, B21, LA_KHAC, LA_KHAC, "AR-CONC", True, hatch_bt_MD, pt.X, pt.Y)
        HacthHCN(A28, B28, A31, B31, LA_KHAC, LA_KHAC, "AR-CONC", True, hatch_bt_MD, pt.X, pt.Y)

        AddTextSXC(A15 + 120, B15 + 105, "CAO ĐỘ", caochu_MD + 30, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
        AddTextSXC(A2 + (DK_COC_KHOAN_NHOI + 1500) / 2, B15 + 105, "HÌNH DÁNG - KÍCH THƯỚC CỌC", caochu_MD + 30, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
        AddTextSXC(A3 + 715, B15 + 105, "CỐT THÉP", caochu_MD + 30, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)

        AddTextSXC(A4 + (DK_COC_KHOAN_NHOI + 1800) / 2 - 140, B15 + 105, "MẶT CẮT", caochu_MD + 30, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
        AddTextSXC(A5 + (DK_COC_KHOAN_NHOI + 1800) / 2 - 140, B15 + 105, "CHI TIẾT KHÁC", caochu_MD + 30, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)

        Insert_Block1(A14, B14, "CAODO_SXC", pt.X, pt.Y)
        ' Each level mark shows its value divided by 1000. The origin shows cot_thep_ngam_Coc_KN,
        ' and the next two show the pile-head and toe levels.
        AddTextSXC(A14 + 107, B14 + 62, cot_thep_ngam_Coc_KN / 1000, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
        AddTextSXC(A14 + 100, B14 - 100, "COS TỰ NHIÊN", caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)

        Insert_Block1(A13, B13, "CAODO_SXC", pt.X, pt.Y)
        AddTextSXC(A13 + 107, B13 + 62, cao_do_dau_coc_khoan_nhoi / 1000, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
        AddTextSXC(A13 + 100, B13 - 100, "COS ĐÁY ĐÀI", caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)

        Insert_Block1(A12, B12, "CAODO_SXC", pt.X, pt.Y)
        AddTextSXC(A12 + 107, B12 + 62, cao_do_chan_Coc_KN / 1000, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
        AddTextSXC(A12 + 100, B12 - 100, "COS CHÂN CỌC", caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)

        ' Bar 1 is drawn as an L on both cage sides and once more in the bar column. The
        ' right-hand call passes the hook values negated.
        Ve_Thep_L(A39, B39, A40, B40, LA_TC, 0, 200, 30, pt.X, pt.Y)
        Ve_Thep_L(A43, B43, A44, B44, LA_TC, 0, -200, -30, pt.X, pt.Y)
        Ve_Thep_L(A68, B68, A69, B69, LA_TC, 0, 200, 30, pt.X, pt.Y)

        KHT_coc_khoan_nhoi(A68, (B68 + B69) / 2, caochu_MD, sl_thep_11 & "%%c" & dk_thep_11, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

        ' There is one pass per cage segment, and each call shifts its base Y down by (3000 - lap)
        ' * i. With a lap of 1200, a segment drawn from B41 down to B41 - 3000 is followed by one
        ' starting 1800 lower, so consecutive segments overlap by exactly the lap length.
        For i As Integer = 0 To n_thep_phu_ - 1

            Ve_Thep_Thang(A41, B41, A42, B42, LA_TC, 0, 30, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)

            Ve_Thep_Thang(A45, B45, A46, B46, LA_TC, 0, -30, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)

            ' The spiral spans the cage width, which is the diameter less both covers, at the
            ' spiral pitch, starting at mid-segment.
            Thep_dai_xoan(A47, B47, DK_COC_KHOAN_NHOI - 2 * norlazo_ve_cot_thep_Coc_KN, buoc_dai_xoan_cot_Đai_xoắn, LA_TD, 0, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)

            ' The last segment's bar dimension shows its computed bar length, and every other
            ' segment shows 11700. Even and odd segments place the dimension at different X
            ' values, following the alternating bar positions.
            If i = n_thep_phu_ - 1 Then

                If i Mod 2 = 0 Then
                    AddDimSXC_TEXT(A74, B74, A75, B75, A74 + kc2dim, 0, 90, L_thep_chinh_thang_A_bien_phot, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                Else
                    AddDimSXC_TEXT(A72, B74, A72, B75, A72 + kc2dim, 0, 90, L_thep_chinh_thang_A_bien_phot, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                End If
            Else
                If i Mod 2 = 0 Then
                    AddDimSXC_TEXT(A74, B74, A75, B75, A74 + kc2dim, 0, 90, 11700, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                Else
                    AddDimSXC_TEXT(A72, B74, A72, B75, A72 + kc2dim, 0, 90, 11700, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                End If

            End If

            If i Mod 2 = 0 Then
                Ve_Thep_Thang(A70, B70, A71, B71, LA_TC, 0, 30, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                ' The first (top) segment is marked bar 2 and every later one bar 3. This matches
                ' the schedule, where bar 2 is a single 11700 bar and bar 3 covers the rest.
                If i = 0 Then
                    KHT_coc_khoan_nhoi(A70, (B70 + B71) / 2, caochu_MD, sl_thep_22 & "%%c" & dk_thep_22, "2", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                Else
                    KHT_coc_khoan_nhoi(A70, (B70 + B71) / 2, caochu_MD, sl_thep_33 & "%%c" & dk_thep_33, "3", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                End If
            Else

                Ve_Thep_Thang(A68, B70, A69, B71, LA_TC, 0, 30, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                If i = 0 Then
                    KHT_coc_khoan_nhoi(A68, (B70 + B71) / 2, caochu_MD, sl_thep_22 & "%%c" & dk_thep_22, "2", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                Else
                    KHT_coc_khoan_nhoi(A68, (B70 + B71) / 2, caochu_MD, sl_thep_33 & "%%c" & dk_thep_33, "3", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                End If
            End If

            ' These draw a line joining the two main bars at the segment bottom and the spacer
            ' line at mid-height, with spacer blocks at both ends of each.
            Addline1(A42, B42, A46, B46, LA_TC, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i, Nothing)
            Addline1(A47, B47, A49, B49, LA_TC, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i, Nothing)
            Insert_Block1(A47, B47, "CON_KE_SXCAD", pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
            Insert_Block1(A49, B49, "CON_KE_SXCAD", pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
            Insert_Block1(A42, B42, "CON_KE_SXCAD", pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
            Insert_Block1(A46, B46, "CON_KE_SXCAD", pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)

            If i = 0 Then
                KHT_phai(A54, B54, DK_COC_KHOAN_NHOI - 2 * norlazo_ve_cot_thep_Coc_KN + 330, LA_DIM, caochu_MD, sl_thep_22 & "%%c" & dk_thep_22, "2", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
            Else
                KHT_phai(A54, B54, DK_COC_KHOAN_NHOI - 2 * norlazo_ve_cot_thep_Coc_KN + 330, LA_DIM, caochu_MD, sl_thep_33 & "%%c" & dk_thep_33, "3", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
            End If

            Note_tren(A56, B56, A56 + norlazo_ve_cot_thep_Coc_KN, B56, 570, LA_DIM, "Đai xoắn %%c" & duong_kinh_dai_xoan_cot_Đai_xoắn & "a" & buoc_dai_xoan_cot_Đai_xoắn, "", "PHAI", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)

            Note_tren(A57, B57, A57 + DK_COC_KHOAN_NHOI / 2, B57 - 300, 570, LA_DIM, "Đai tròn %%c" & duong_kinh_tron & "a" & buoc_dai_tron, "", "PHAI", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)

            Note_tren(A49, B49, A49, B49, 700, LA_DIM, "Con kê bê tông a" & do_vuon_con_ke_khoan_nhoi, "", "TRAI", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)

        Next

        ' This second pass adds the lap zones and length dimensions. The last segment has no
        ' segment below it, so it gets no lap spiral and a single dimension with its remaining
        ' length.
        For i As Integer = 0 To n_thep_phu_ - 1
            If i = n_thep_phu_ - 1 Then
                ' This dimension spans from the embedment top B20 to the segment bottom, which is
                ' drawn 3000 - lap tall, but its text is L_thep_chinh_thang_AA.
                AddDimSXC_TEXT(A62, B62, A66, B66, A64 + kc2dim, 0, 90, L_thep_chinh_thang_AA, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
            Else

                Thep_dai_xoan(A48, B48, DK_COC_KHOAN_NHOI - 2 * norlazo_ve_cot_thep_Coc_KN, do_vuon_noi_chong_dai_xoan_Đai_xoắn, LA_TD, 0, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                Note_tren(A58, B58, A58, B58, 700, LA_DIM, "Đai tròn %%c" & duong_kinh_dai_xoan_cot_Đai_xoắn & "a" & do_vuon_noi_chong_dai_xoan_Đai_xoắn, "(đoạn nối chồng)", "TRAI", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                ' For every segment but the last, this dimensions from B20 to the top of the lap
                ' zone. It is drawn 3000 - 2 * lap tall (600 for a 1200 lap) and labelled with the
                ' real length 11700 - 2 * lap (9300).
                AddDimSXC_TEXT(A62, B62, A65, B65, A64 + kc2dim, 0, 90, 11700 - 2 * chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i)
                ' The lap zone itself is dimensioned with its drawn height, which equals the lap
                ' length.
                AddDimSXC(A65, B65, A66, B66, A65 + kc2dim, 0, 90, pt.X, pt.Y - (chieu_dai_doan_nho_nhat_la_3m - chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7) * i, 0)
            End If
        Next

        Insert_Block1(A40, B40, "CON_KE_SXCAD", pt.X, pt.Y)

        Insert_Block1(A44, B44, "CON_KE_SXCAD", pt.X, pt.Y)
        Note_tren(A50, B50, A50 - 150, B50 + 250, 1200, LA_DIM, "LẤP ĐẦU CỌC BẰNG BÊ TÔNG NGHÈO", "", "TRAI", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

        Note_tren(A51, B51, A51 + 350, B51 + 650, 1000, LA_DIM, "BÊ TÔNG BẨN LẪN BENTONITE", "     SẼ ĐƯỢC ĐỤC BỎ", "PHAI", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

        Note_tren(A52, B52, A52 - 350, B52 + 540, 1000, LA_DIM, "BÊ TÔNG CỌC ĐƯỢC ĐỤC BỎ", "    KHI THI CÔNG ĐÀI", "TRAI", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

        KHT_phai(A55, B55, DK_COC_KHOAN_NHOI - 2 * norlazo_ve_cot_thep_Coc_KN + 330, LA_DIM, caochu_MD, sl_thep_11 & "%%c" & dk_thep_11, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

        ' This fixed dimension chain runs beside the pile top; the last two dimensions are shifted
        ' 250 left.
        AddDimSXC(A59, B59, A60, B60, A59 + kc2dim, 0, 90, pt.X, pt.Y, 0)
        AddDimSXC(A60, B60, A61, B61, A59 + kc2dim, 0, 90, pt.X, pt.Y, 0)
        AddDimSXC(A61, B61, A62, B62, A59 + kc2dim, 0, 90, pt.X, pt.Y, 0)
        AddDimSXC(A62 - 250, B62, A63 - 250, B63, A62 - 250 + kc2dim, 0, 90, pt.X, pt.Y, 0)
        AddDimSXC(A63 - 250, B63, A64 - 250, B64, A63 - 250 + kc2dim, 0, 90, pt.X, pt.Y, 0)

        AddDimSXC(A67, B67 + 100, A67, B67, A67 + kc2dim, 0, 90, pt.X, pt.Y, 0)
        AddDimSXC(A72, B72, A73, B73, A72 + kc2dim, 0, 90, pt.X, pt.Y, 0)

        ' Section 1-1 draws the pile outline, the cover circle on LA_TD and the main-bar circle 30
        ' further in. Thep_tron then places sl_thep_11 bars using the cover radius.
        VeCotMatCat.Thep_DAI_tron(A76, B76, DK_COC_KHOAN_NHOI / 2, LA_BT, pt.X, pt.Y)
        VeCotMatCat.Thep_DAI_tron(A76, B76, DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN, LA_TD, pt.X, pt.Y)
        VeCotMatCat.Thep_DAI_tron(A76, B76, DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN - 30, LA_TC, pt.X, pt.Y)

        Thep_tron(A76, B76, sl_thep_11, 15, DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN, LA_TC, pt.X, pt.Y)

        ' The vertical chain gives cover, inner width and cover, with the overall diameter one
        ' offset further out. The horizontal chain below follows the same pattern.
        AddDimSXC(A77, B77, A78, B78, A77 - kc2dim, 0, 90, pt.X, pt.Y, 0)
        AddDimSXC(A78, B78, A79, B79, A78 - kc2dim, 0, 90, pt.X, pt.Y, 0)
        AddDimSXC(A79, B79, A80, B80, A79 - kc2dim, 0, 90, pt.X, pt.Y, 0)
        AddDimSXC(A77, B77, A80, B80, A77 - 2 * kc2dim, 0, 90, pt.X, pt.Y, 0)

        AddDimSXC(A81, B81, A82, B82, 0, B81 - kc2dim, 180, pt.X, pt.Y, 0)
        AddDimSXC(A82, B82, A83, B83, 0, B82 - kc2dim, 180, pt.X, pt.Y, 0)
        AddDimSXC(A83, B83, A84, B84, 0, B83 - kc2dim, 180, pt.X, pt.Y, 0)
        AddDimSXC(A81, B81, A84, B84, 0, B81 - 2 * kc2dim, 180, pt.X, pt.Y, 0)

        AddTextSXC(A76 - 300, B81 - 500, "%%uMẶT CẮT 1-1", caochu_MD + 30, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)

        KH_phai(A85, B85, 120, -130, 330, LA_DIM, caochu_MD, sl_thep_11 & "%%c" & dk_thep_11, "1", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        KH_phai(A86, B86, 168, 230, 330, LA_DIM, caochu_MD, "%%c" & duong_kinh_dai_xoan_cot_Đai_xoắn & "a" & buoc_dai_xoan_cot_Đai_xoắn, "4", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        KH_phai(A87, B87, 120, 120, 430, LA_DIM, caochu_MD, "%%c" & duong_kinh_tron & "a" & buoc_dai_tron, "5", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        Duong_tron_ckn(A88, B88, 20, 22, LA_TC, pt.X, pt.Y)
        Duong_tron_ckn(A89, B89, 20, 22, LA_TC, pt.X, pt.Y)
        Duong_tron_ckn(A90, B90, 20, 22, LA_TC, pt.X, pt.Y)
        Duong_tron_ckn(A91, B91, 28, 30, LA_TC, pt.X, pt.Y)

        ' Leaders run from each tube to one common point below and right of the section. Only the
        ' first carries the three-tube text; the other two pass empty text and add leaders only.
        KH_phai_2P(A88, B88, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 - DK_COC_KHOAN_NHOI / 2 - 35, 630, LA_DIM, caochu_MD, "3 ỐNG D" & d_su, "6", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        KH_phai_2P(A89, B89, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 - DK_COC_KHOAN_NHOI / 2 - 35, 630, LA_DIM, caochu_MD, "", "", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        KH_phai_2P(A90, B90, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 - DK_COC_KHOAN_NHOI / 2 - 35, 630, LA_DIM, caochu_MD, "", "", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)
        KH_phai_2P(A91, B91, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 + 76, 630, LA_DIM, caochu_MD, "1 ỐNG D" & d_ll, "7", caochu_MD, 0.7, LA_TEXT, pt.X, pt.Y)

        DrawGrids2.AddlineDut_ckn(A76 - DK_COC_KHOAN_NHOI / 2 - 100, B76, A76 + DK_COC_KHOAN_NHOI / 2 + 100, B76, LA_TRUC, 50, pt.X, pt.Y)
        DrawGrids2.AddlineDut_ckn(A76, B76 + DK_COC_KHOAN_NHOI / 2 + 100, A76, B76 - DK_COC_KHOAN_NHOI / 2 - 100, LA_TRUC, 50, pt.X, pt.Y)

        ' Section 2-2 repeats 1-1 with the same local points and a base Y lowered by one diameter
        ' plus 1250, showing bar 2's count. O lowers section 3-3 once more for bar 3.
        Dim y As Decimal = pt.Y - DK_COC_KHOAN_NHOI - 1250

        VeCotMatCat.Thep_DAI_tron(A76, B76, DK_COC_KHOAN_NHOI / 2, LA_BT, pt.X, y)
        VeCotMatCat.Thep_DAI_tron(A76, B76, DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN, LA_TD, pt.X, y)
        VeCotMatCat.Thep_DAI_tron(A76, B76, DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN - 30, LA_TC, pt.X, y)

        Thep_tron(A76, B76, sl_thep_22, 15, DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN, LA_TC, pt.X, y)

        AddDimSXC(A77, B77, A78, B78, A77 - kc2dim, 0, 90, pt.X, y, 0)
        AddDimSXC(A78, B78, A79, B79, A78 - kc2dim, 0, 90, pt.X, y, 0)
        AddDimSXC(A79, B79, A80, B80, A79 - kc2dim, 0, 90, pt.X, y, 0)
        AddDimSXC(A77, B77, A80, B80, A77 - 2 * kc2dim, 0, 90, pt.X, y, 0)

        AddDimSXC(A81, B81, A82, B82, 0, B81 - kc2dim, 180, pt.X, y, 0)
        AddDimSXC(A82, B82, A83, B83, 0, B82 - kc2dim, 180, pt.X, y, 0)
        AddDimSXC(A83, B83, A84, B84, 0, B83 - kc2dim, 180, pt.X, y, 0)
        AddDimSXC(A81, B81, A84, B84, 0, B81 - 2 * kc2dim, 180, pt.X, y, 0)

        AddTextSXC(A76 - 300, B81 - 500, "%%uMẶT CẮT 2-2", caochu_MD + 30, LA_TEXT, 0.7, 0, pt.X, y, False)

        KH_phai(A85, B85, 120, -130, 330, LA_DIM, caochu_MD, sl_thep_22 & "%%c" & dk_thep_22, "2", caochu_MD, 0.7, LA_TEXT, pt.X, y)
        KH_phai(A86, B86, 168, 230, 330, LA_DIM, caochu_MD, "%%c" & duong_kinh_dai_xoan_cot_Đai_xoắn & "a" & buoc_dai_xoan_cot_Đai_xoắn, "4", caochu_MD, 0.7, LA_TEXT, pt.X, y)
        KH_phai(A87, B87, 120, 120, 430, LA_DIM, caochu_MD, "%%c" & duong_kinh_tron & "a" & buoc_dai_tron, "5", caochu_MD, 0.7, LA_TEXT, pt.X, y)
        Duong_tron_ckn(A88, B88, 20, 22, LA_TC, pt.X, y)
        Duong_tron_ckn(A89, B89, 20, 22, LA_TC, pt.X, y)
        Duong_tron_ckn(A90, B90, 20, 22, LA_TC, pt.X, y)
        Duong_tron_ckn(A91, B91, 28, 30, LA_TC, pt.X, y)

        KH_phai_2P(A88, B88, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 - DK_COC_KHOAN_NHOI / 2 - 35, 630, LA_DIM, caochu_MD, "3 ỐNG D" & d_su, "6", caochu_MD, 0.7, LA_TEXT, pt.X, y)
        KH_phai_2P(A89, B89, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 - DK_COC_KHOAN_NHOI / 2 - 35, 630, LA_DIM, caochu_MD, "", "", caochu_MD, 0.7, LA_TEXT, pt.X, y)
        KH_phai_2P(A90, B90, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 - DK_COC_KHOAN_NHOI / 2 - 35, 630, LA_DIM, caochu_MD, "", "", caochu_MD, 0.7, LA_TEXT, pt.X, y)
        KH_phai_2P(A91, B91, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 + 76, 630, LA_DIM, caochu_MD, "1 ỐNG D" & d_ll, "7", caochu_MD, 0.7, LA_TEXT, pt.X, y)

        DrawGrids2.AddlineDut_ckn(A76 - DK_COC_KHOAN_NHOI / 2 - 100, B76, A76 + DK_COC_KHOAN_NHOI / 2 + 100, B76, LA_TRUC, 50, pt.X, y)
        DrawGrids2.AddlineDut_ckn(A76, B76 + DK_COC_KHOAN_NHOI / 2 + 100, A76, B76 - DK_COC_KHOAN_NHOI / 2 - 100, LA_TRUC, 50, pt.X, y)

        Dim O As Decimal = y - DK_COC_KHOAN_NHOI - 1250

        VeCotMatCat.Thep_DAI_tron(A76, B76, DK_COC_KHOAN_NHOI / 2, LA_BT, pt.X, O)
        VeCotMatCat.Thep_DAI_tron(A76, B76, DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN, LA_TD, pt.X, O)
        VeCotMatCat.Thep_DAI_tron(A76, B76, DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN - 30, LA_TC, pt.X, O)

        Thep_tron(A76, B76, sl_thep_33, 15, DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN, LA_TC, pt.X, O)

        AddDimSXC(A77, B77, A78, B78, A77 - kc2dim, 0, 90, pt.X, O, 0)
        AddDimSXC(A78, B78, A79, B79, A78 - kc2dim, 0, 90, pt.X, O, 0)
        AddDimSXC(A79, B79, A80, B80, A79 - kc2dim, 0, 90, pt.X, O, 0)
        AddDimSXC(A77, B77, A80, B80, A77 - 2 * kc2dim, 0, 90, pt.X, O, 0)

        AddDimSXC(A81, B81, A82, B82, 0, B81 - kc2dim, 180, pt.X, O, 0)
        AddDimSXC(A82, B82, A83, B83, 0, B82 - kc2dim, 180, pt.X, O, 0)
        AddDimSXC(A83, B83, A84, B84, 0, B83 - kc2dim, 180, pt.X, O, 0)
        AddDimSXC(A81, B81, A84, B84, 0, B81 - 2 * kc2dim, 180, pt.X, O, 0)

        AddTextSXC(A76 - 300, B81 - 500, "%%uMẶT CẮT 3-3", caochu_MD + 30, LA_TEXT, 0.7, 0, pt.X, O, False)

        KH_phai(A85, B85, 120, -130, 330, LA_DIM, caochu_MD, sl_thep_33 & "%%c" & dk_thep_33, "3", caochu_MD, 0.7, LA_TEXT, pt.X, O)
        KH_phai(A86, B86, 168, 230, 330, LA_DIM, caochu_MD, "%%c" & duong_kinh_dai_xoan_cot_Đai_xoắn & "a" & buoc_dai_xoan_cot_Đai_xoắn, "4", caochu_MD, 0.7, LA_TEXT, pt.X, O)
        KH_phai(A87, B87, 120, 120, 430, LA_DIM, caochu_MD, "%%c" & duong_kinh_tron & "a" & buoc_dai_tron, "5", caochu_MD, 0.7, LA_TEXT, pt.X, O)
        Duong_tron_ckn(A88, B88, 20, 22, LA_TC, pt.X, O)
        Duong_tron_ckn(A89, B89, 20, 22, LA_TC, pt.X, O)
        Duong_tron_ckn(A90, B90, 20, 22, LA_TC, pt.X, O)
        Duong_tron_ckn(A91, B91, 28, 30, LA_TC, pt.X, O)

        KH_phai_2P(A88, B88, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 - DK_COC_KHOAN_NHOI / 2 - 35, 630, LA_DIM, caochu_MD, "3 ỐNG D" & d_su, "6", caochu_MD, 0.7, LA_TEXT, pt.X, O)
        KH_phai_2P(A89, B89, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 - DK_COC_KHOAN_NHOI / 2 - 35, 630, LA_DIM, caochu_MD, "", "", caochu_MD, 0.7, LA_TEXT, pt.X, O)
        KH_phai_2P(A90, B90, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 - DK_COC_KHOAN_NHOI / 2 - 35, 630, LA_DIM, caochu_MD, "", "", caochu_MD, 0.7, LA_TEXT, pt.X, O)
        KH_phai_2P(A91, B91, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 + 76, 630, LA_DIM, caochu_MD, "1 ỐNG D" & d_ll, "7", caochu_MD, 0.7, LA_TEXT, pt.X, O)

        DrawGrids2.AddlineDut_ckn(A76 - DK_COC_KHOAN_NHOI / 2 - 100, B76, A76 + DK_COC_KHOAN_NHOI / 2 + 100, B76, LA_TRUC, 50, pt.X, O)
        DrawGrids2.AddlineDut_ckn(A76, B76 + DK_COC_KHOAN_NHOI / 2 + 100, A76, B76 - DK_COC_KHOAN_NHOI / 2 - 100, LA_TRUC, 50, pt.X, O)

        ' This shifts the base X by D + 1800, exactly the distance from A4 to A5, so the same
        ' section points land in the details column.
        Dim z As Decimal = pt.X + DK_COC_KHOAN_NHOI + 1800
        VeCotMatCat.Thep_DAI_tron(A76, B76, DK_COC_KHOAN_NHOI / 2, LA_BT, z, pt.Y)
        VeCotMatCat.Thep_DAI_tron(A76, B76, DK_COC_KHOAN_NHOI / 2 - norlazo_ve_cot_thep_Coc_KN - 30, LA_TC, z, pt.Y)

        AddDimSXC(A77, B77, A80, B80, A77 - kc2dim, 0, 90, z, pt.Y, 0)
        AddDimSXC(A81, B81, A84, B84, 0, B81 - kc2dim, 180, z, pt.Y, 0)

        AddTextSXC(A76 - 580, B81 - 500, "%%uĐỊNH VỊ ỐNG THÍ NGHIỆM", caochu_MD + 30, LA_TEXT, 0.7, 0, z, pt.Y, False)

        KH_phai(A87, B87, 120, 120, 430, LA_DIM, caochu_MD, "%%c" & duong_kinh_tron & "a" & buoc_dai_tron, "5", caochu_MD, 0.7, LA_TEXT, z, pt.Y)
        Duong_tron_ckn(A88, B88, 20, 22, LA_TC, z, pt.Y)
        Duong_tron_ckn(A89, B89, 20, 22, LA_TC, z, pt.Y)
        Duong_tron_ckn(A90, B90, 20, 22, LA_TC, z, pt.Y)
        Duong_tron_ckn(A91, B91, 28, 30, LA_TC, z, pt.Y)

        KH_phai_2P(A88, B88, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 - DK_COC_KHOAN_NHOI / 2 - 35, 630, LA_DIM, caochu_MD, "3 ỐNG D" & d_su, "6", caochu_MD, 0.7, LA_TEXT, z, pt.Y)
        KH_phai_2P(A89, B89, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 - DK_COC_KHOAN_NHOI / 2 - 35, 630, LA_DIM, caochu_MD, "", "", caochu_MD, 0.7, LA_TEXT, z, pt.Y)
        KH_phai_2P(A90, B90, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 - DK_COC_KHOAN_NHOI / 2 - 35, 630, LA_DIM, caochu_MD, "", "", caochu_MD, 0.7, LA_TEXT, z, pt.Y)
        KH_phai_2P(A91, B91, A76 + DK_COC_KHOAN_NHOI / 2 + 35, B76 + 76, 630, LA_DIM, caochu_MD, "1 ỐNG D" & d_ll, "7", caochu_MD, 0.7, LA_TEXT, z, pt.Y)

        DrawGrids2.AddlineDut_ckn(A76 - DK_COC_KHOAN_NHOI / 2 - 100, B76, A76 + DK_COC_KHOAN_NHOI / 2 + 100, B76, LA_TRUC, 50, z, pt.Y)
        DrawGrids2.AddlineDut_ckn(A76, B76 + DK_COC_KHOAN_NHOI / 2 + 100, A76, B76 - DK_COC_KHOAN_NHOI / 2 - 100, LA_TRUC, 50, z, pt.Y)

        ' These place blocks at the four tube positions, followed by the detail blocks and their
        ' titles stacked below.
        Insert_Block1(A88, B88, "DAI_HAN1", z, pt.Y)
        Insert_Block1(A89, B89, "DAI_HAN2", z, pt.Y)
        Insert_Block1(A90, B90, "DAI_HAN3", z, pt.Y)
        Insert_Block1(A91, B91, "DAI_HAN4", z, pt.Y)

        Insert_Block1(A95, B95, "ONG_THEP_DAY_CKN", z, pt.Y)
        AddTextSXC(A95 - 580, B95 - 500, "%%uỐNG THÉP TẠI ĐÁY CỌC", caochu_MD + 30, LA_TEXT, 0.7, 0, z, pt.Y, False)

        Insert_Block1(A96, B96, "NOI_2_LONG_THEP", z, pt.Y)

        AddTextSXC(A96 - 310, B96 - 500, "%%uCHI TIẾT NỐI 2 LỒNG THÉP", caochu_MD + 30, LA_TEXT, 0.7, 0, z, pt.Y, False)

        Insert_Block1(A97, B97, "CHI_TIET_CON_KE", z, pt.Y)

        AddTextSXC(A97 - 310, B97 - 500, "%%uCHI TIẾT CON KÊ BÊ TÔNG", caochu_MD + 30, LA_TEXT, 0.7, 0, z, pt.Y, False)

        Insert_Block1(A98, B98, "GHI_CHU_CKN", z, pt.Y)


        ' 1. Lưu tên cấu kiện vào Dictionary
        Dim cauKien = New CauKienInfor() With {
        .TenCK = ten_CAU_KIEN,
    .SoluongCK = so_luong_CAU_KIEN,
            .Steels = New List(Of SteelInfor)
    }
        ' The schedule rows collect here and are attached to cauKien only after their lengths are
        ' adjusted.
        Dim Steels_ = New List(Of SteelInfor)

        ' Each TrongLuong below is total length × he_so × diameter², rounded to 2 decimals.
        Dim he_so As Decimal = 0.00000616537558266997D

        Dim tt11, tt22, tt33, tt4, tt5 As Decimal

        ' Thu thập thông tin cốt thép
        Using tr = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            '///////////
            Dim h As Decimal = 200
            ' This is bar 1's leg as drawn, B39 - B40 = 20 - B20. With B20 = -1800 it is 1820, and
            ' adding the 200 hook gives D = 2020 per bar.
            Dim h_ As Decimal = -(B69 - B68)
            Dim D As Decimal = h + h_
            ' Bar 1's total length is the per-bar length × member count × bars per member.
            Dim T0 As Decimal = D * so_luong_CAU_KIEN * sl_thep_11
            Steels_.Add(New SteelInfor() With {
                .Block = "TH.6",
                    .SH = "1",
    .DK = dk_thep_11,
    .L1 = h,
    .L2 = h_,
    .SL1 = sl_thep_11,
                       .SLA = so_luong_CAU_KIEN * sl_thep_11,
                    .DAI = D,
    .TongChieuDai = T0,
    .TrongLuong = Math.Round((T0 * he_so) * dk_thep_11 ^ 2, 2),
    .TL = Math.Round((T0 * he_so) * dk_thep_11 ^ 2, 2)
            })
            '///////////
            Dim L As Decimal = 11700
            ' Bar 2 is counted as one full 11700 bar per position, whatever the pile length.
            Dim SH_ As Decimal = L
            Dim T__ As Decimal = SH_ * so_luong_CAU_KIEN * sl_thep_22
            Steels_.Add(New SteelInfor() With {
                .Block = "TH.2",
                    .SH = "2",
    .DK = dk_thep_22,
    .L2 = L,
    .SL1 = sl_thep_22,
                       .SLA = so_luong_CAU_KIEN * sl_thep_22,
                    .DAI = SH_,
    .TongChieuDai = T__,
    .TrongLuong = Math.Round((T__ * he_so) * dk_thep_22 ^ 2, 2),
    .TL = Math.Round((T__ * he_so) * dk_thep_22 ^ 2, 2)
            })
            '///////////
            Dim L3 As Decimal = Math.Max(0, (n_thep_phu_ - 2) * 11700 + L_thep_chinh_thang_A_bien_phot)
            ' L3 is bar 3's length per position: all middle segments at 11700 plus the last bar.
            ' For n_thep_phu_ = 3 and a last bar of 11500 it is 23200, and for 2 it is just the
            ' last bar. For 1 the sum is negative and Math.Max clamps it to 0.
            Dim SH__ As Decimal = L3
            Dim T As Decimal = SH__ * so_luong_CAU_KIEN * sl_thep_33
            Steels_.Add(New SteelInfor() With {
                .Block = "TH.2",
                    .SH = "3",
    .DK = dk_thep_33,
    .L2 = L3,
    .SL1 = sl_thep_33,
                       .SLA = so_luong_CAU_KIEN * sl_thep_33,
                    .DAI = SH__,
    .TongChieuDai = T,
    .TrongLuong = Math.Round((T * he_so) * dk_thep_33 ^ 2, 2),
    .TL = Math.Round((T * he_so) * dk_thep_33 ^ 2, 2)
            })
            '///////////
            Dim C As Decimal = n_thep_phu_ * chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7
            ' The spiral turn count adds the lap zones at the lap pitch to the rest at the spiral
            ' pitch. C counts one lap per segment, so 3 segments with a 1200 lap give C = 3600,
            ' and a lap pitch of 100 gives u = 36.
            Dim u As Decimal = Math.Round(C / do_vuon_noi_chong_dai_xoan_Đai_xoắn, 0)
            ' With the earlier levels, 35000 - 2000 + 1200 + 200 - 3600 = 30800. A pitch of 200
            ' then gives 154 turns, so SV = 190.
            Dim v_ As Decimal = -cao_do_chan_Coc_KN + cao_do_dau_coc_khoan_nhoi + chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7 + chieu_dai_doan_Coc_khoan_nhoi_ngam_dai - C
            ' Math.Round with 0 digits rounds a midpoint to the even neighbour, so 154.5 becomes
            ' 154.
            Dim D_ As Decimal = Math.Round(v_ / buoc_dai_xoan_cot_Đai_xoắn, 0)
            Dim SV As Double = u + D_
            Dim DK_ As Decimal = DK_COC_KHOAN_NHOI - 2 * norlazo_ve_cot_thep_Coc_KN
            ' One turn is the circumference at the cage width, rounded to whole units. A 1000 pile
            ' with a cover of 75 gives a width of 850 and a turn of 2670.
            Dim D0 As Decimal = Math.Round(2 * Math.PI * (DK_ / 2), 0)
            Dim SLA As Decimal = D0 * SV * so_luong_CAU_KIEN
            Steels_.Add(New SteelInfor() With {
                .Block = "TH.67",
                    .SH = "4",
    .DK = duong_kinh_dai_xoan_cot_Đai_xoắn,
    .D = DK_,
                .SV = SV,
                    .Buoc = buoc_dai_xoan_cot_Đai_xoắn,
                      .SL1 = SV,
                    .SLA = so_luong_CAU_KIEN * SV,
                    .DAI = D0,
    .TongChieuDai = SLA,
    .TrongLuong = Math.Round((SLA * he_so) * duong_kinh_dai_xoan_cot_Đai_xoắn ^ 2, 2),
    .TL = Math.Round((SLA * he_so) * duong_kinh_dai_xoan_cot_Đai_xoắn ^ 2, 2)
            })
            '///////////
            Dim w_ As Decimal = Math.Round((-cao_do_chan_Coc_KN + cao_do_dau_coc_khoan_nhoi + chieu_dai_noi_long_thep_coc_Khoan_Nhoi_dai_hon_11m7 + chieu_dai_doan_Coc_khoan_nhoi_ngam_dai) / buoc_dai_tron, 0)
            ' The ring count w_ above is taken over the full cage length at the ring step. The
            ' ring diameter is the cage width less two bar-2 diameters, for example 1000 - 150 -
            ' 50 = 800, giving round(2513.27) = 2513.
            Dim L_ As Decimal = DK_COC_KHOAN_NHOI - 2 * norlazo_ve_cot_thep_Coc_KN - 2 * dk_thep_22
            Dim D0__ As Decimal = Math.Round(2 * Math.PI * (L_ / 2), 0)
            Dim SLA_ As Decimal = D0__ * w_ * so_luong_CAU_KIEN
            Steels_.Add(New SteelInfor() With {
                .Block = "TH.16",
                    .SH = "5",
    .DK = duong_kinh_tron,
    .D = L_,
                .M = 100,
                    .SL1 = w_,
                     .SLA = so_luong_CAU_KIEN * w_,
                    .DAI = D0__,
    .TongChieuDai = SLA_,
    .TrongLuong = Math.Round((SLA_ * he_so) * duong_kinh_tron ^ 2, 2),
    .TL = Math.Round((SLA_ * he_so) * duong_kinh_tron ^ 2, 2)
            })


            ' For bars 1 to 3 the bar count is already in T0, T__ and T, which hold the length of
            ' one bar times the bar count and the member count. For bars 4 and 5 the count is
            ' already in SLA and SLA_.
            tt11 = Math.Round(T0 * he_so * dk_thep_11 ^ 2, 2)
            tt22 = Math.Round(T__ * he_so * dk_thep_22 ^ 2, 2)
            tt33 = Math.Round(T * he_so * dk_thep_33 ^ 2, 2)
            tt4 = Math.Round((SLA * he_so) * duong_kinh_dai_xoan_cot_Đai_xoắn ^ 2, 2)
            tt5 = Math.Round((SLA_ * he_so) * duong_kinh_tron ^ 2, 2)

            tr.Dispose()
        End Using

        ' Hiệu chỉnh độ dài thép
        For Each steel In Steels_
            ' Each record is adjusted by Hieu_Chinh_Chieu_Dai before the table is drawn. tt11 to
            ' tt5 are local values taken earlier, so this call does not change them.
            steel.Hieu_Chinh_Chieu_Dai()
        Next
        ' Xuất ra bảng
        cauKien.Steels = Steels_
        Dim CauKienInfor_ = New List(Of CauKienInfor)
        Using lock = EDs.DOC.LockDocument
            ' The member is added only when it has at least one steel record, and DrawTable runs
            ' only with a non-empty list.
            If cauKien IsNot Nothing AndAlso cauKien.Steels.Any Then CauKienInfor_.Add(cauKien)
        End Using
        If CauKienInfor_.Any Then
            TongHopBlockSteels.DrawTable(CauKienInfor_)
        End If

        ' A separate transaction adds a polyline 1 unit long at the picked point, on layer LA_BT()
        ' in colour 7, to carry the pile's data as Xdata.
        Dim db = HostApplicationServices.WorkingDatabase
        Using tr = db.TransactionManager.StartTransaction()
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            Dim pl As New Polyline

            pl.AddVertexAt(0, New Point2d(0 + pt.X, 0 + pt.Y), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(1 + pt.X, 0 + pt.Y), 0, 0, 0)
            pl.Layer = LA_BT()
            pl.ColorIndex = 7

            btr.AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)

            ' This is the total of the five schedule weights, as computed before the length
            ' adjustment.
            Dim tt = Decimal.Add(Decimal.Add(Decimal.Add(Decimal.Add(tt11, tt22), tt33), tt4), tt5)
            ' The values are stored under the application name KL_CKN_VALLAVAN in this fixed order. A
            ' reader picking them by position depends on this order.
            Xdatas.AddXdata(pl, APP_XDATA_KL_CKN_VALLAVAN, DK_COC_KHOAN_NHOI, cot_thep_ngam_Coc_KN, cao_do_dau_coc_khoan_nhoi, cao_do_chan_Coc_KN, norlazo_ve_cot_thep_Coc_KN, do_vuon_con_ke_khoan_nhoi, d_sieu_am, day_sieu_am, d_lay_loi, day_lay_loi, tt, so_luong_CAU_KIEN)

            tr.Commit()
        End Using
    End Sub

End Class
