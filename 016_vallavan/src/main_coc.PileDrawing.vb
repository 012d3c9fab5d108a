' Draws a pile-segment sheet in AutoCAD from the values typed into the form. The sheet has an
' optional body segment, the tip segment, a fixed detail block annotated with the typed sizes, and
' a quantity table. VE_COC hides the form, waits for a picked point and parses every field to
' Decimal. It then works out outline points and stirrup group counts and spacings that the
' drawing, label and table calls all share. Each part is built in local coordinates, and its
' origin is passed separately: the body at pt, the tip 1500 below it, the details 1600 below the
' tip and the table to the right of the details. After a complete run the form stays hidden.
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Main_coc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only InvalidCastException from parsing is caught. A zero spacing, or a group count that
    ''' rounds to zero, makes a later Decimal division raise DivideByZeroException, which leaves
    ''' this method with the form still hidden.
    ''' </summary>
    Sub VE_COC()
        ' The form stays hidden while a point is picked in the drawing. Show is called again
        ' when SYS_GET_OUT2 is set or when an input field cannot be read.
        Call Hide()
        Call ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt bản vẽ cọc...")

        If SYS_GET_OUT2 = True Then
            Call Me.Show()
            Exit Sub
        End If

        Dim t_cao_thep As Double
        ' t_cao_thep is a Double, so any expression that mixes it with the Decimal inputs is
        ' evaluated in Double. That includes every label height, the mesh cell size and the table
        ' lengths below.
        t_cao_thep = bv_thep()
        Dim f_sl_coc_than As Decimal
        Dim f_sl_coc_mui As Decimal
        Dim f_Lc_than As Decimal
        Dim f_Lc_mui As Decimal
        Dim f_Hc_than As Decimal
        Dim f_Hc_mui As Decimal
        Dim f_FA_than As Decimal
        Dim f_FA_mui As Decimal
        Dim f_SL_FA_than As Decimal
        Dim f_SL_FA_mui As Decimal
        Dim f_FA_dai_than As Decimal
        Dim f_FA_dai_mui As Decimal
        Dim f_L1 As Decimal
        Dim f_A1 As Decimal
        Dim f_L2 As Decimal
        Dim f_A2 As Decimal
        Dim f_L3 As Decimal
        Dim f_A3 As Decimal
        Dim f_cao_ma As Decimal
        Dim f_rong_ma As Decimal
        Dim f_day_ma As Decimal
        Dim f_dkm As Decimal
        Dim f_dai_thep_mui As Decimal
        Dim f_dai_mui_coc As Decimal
        Dim f_dkmc As Decimal
        Dim f_so_luoi_thep As Decimal

        Dim f_text_than_1 As String
        Dim f_text_mui_1 As String
        Dim f_doan_thep_xon_1 As String
        Dim f_doan_thep_xon_2 As String
        Dim f_doan_thep_xon_3 As String
        Dim f_dai_xon_1 As String
        Dim f_dai_xon_2 As String
        Dim f_dai_xon_3 As String
        ' CDec parses with the current culture. An empty or non-numeric field throws
        ' InvalidCastException before anything is drawn; the form is then shown again and
        ' nothing is drawn. Decimal keeps the typed scale, so "16.0" appears as 16.0 in the labels.
        Try
            f_sl_coc_than = CDec(txt_sl_coc_than.Text)
            f_sl_coc_mui = CDec(txt_sl_coc_mui.Text)
            f_Lc_than = CDec(txt_Lc_than.Text)
            f_Lc_mui = CDec(txt_Lc_mui.Text)
            f_Hc_than = CDec(txt_Hc_than.Text)
            f_Hc_mui = CDec(txt_Hc_mui.Text)
            f_FA_than = CDec(txt_FA_than.Text)
            f_FA_mui = CDec(txt_FA_mui.Text)
            f_SL_FA_than = CDec(txt_SL_FA_than.Text)
            f_SL_FA_mui = CDec(txt_SL_FA_mui.Text)
            f_FA_dai_than = CDec(txt_FA_dai_than.Text)
            f_FA_dai_mui = CDec(txt_FA_dai_mui.Text)
            f_L1 = CDec(txt_L1.Text)
            f_A1 = CDec(txt_A1.Text)
            f_L2 = CDec(txt_L2.Text)
            f_A2 = CDec(txt_A2.Text)
            f_L3 = CDec(txt_L3.Text)
            f_A3 = CDec(txt_A3.Text)
            f_cao_ma = CDec(txt_cao_ma.Text)
            f_rong_ma = CDec(txt_rong_ma.Text)
            f_day_ma = CDec(txt_day_ma.Text)
            f_dkm = CDec(txt_dkm.Text)
            f_dai_thep_mui = CDec(txt_dai_thep_mui.Text)
            f_dai_mui_coc = CDec(txt_dai_mui_coc.Text)
            f_dkmc = CDec(txt_dkmc.Text)
            f_so_luoi_thep = CDec(txt_so_luoi_thep.Text)
        Catch ex As InvalidCastException
            Call Me.Show()
            Exit Sub
        End Try

        ' Bar labels use %%c, the AutoCAD text code for the diameter sign, so 4 bars of 16 become
        ' 4%%c16. Spacing labels join diameter and spacing with "a", so diameter 8 at 150 becomes
        ' %%c8a150. Body labels use the body stirrup diameter and tip labels use the tip one, each
        ' with the same A1, A2 and A3.
        f_text_than_1 = f_SL_FA_than & "%%c" & f_FA_than
        f_text_mui_1 = f_SL_FA_mui & "%%c" & f_FA_mui
        f_doan_thep_xon_1 = "%%c" & f_FA_dai_than & "a" & f_A1
        f_doan_thep_xon_2 = "%%c" & f_FA_dai_than & "a" & f_A2
        f_doan_thep_xon_3 = "%%c" & f_FA_dai_than & "a" & f_A3
        f_dai_xon_1 = "%%c" & f_FA_dai_mui & "a" & f_A1
        f_dai_xon_2 = "%%c" & f_FA_dai_mui & "a" & f_A2
        f_dai_xon_3 = "%%c" & f_FA_dai_mui & "a" & f_A3

        Dim t_pt_than_1 As Decimal
        Dim t_pt_than_2 As Decimal
        ' Half the gap between section height and plate height. The body outline reaches this far
        ' below y = 0 and above the plate top, so the section is Hc tall with the plate centred in
        ' it. Hc_than 300 and cao_ma 200 give 50, so the body runs from y = -50 to 250.
        t_pt_than_1 = (f_Hc_than - f_cao_ma) / 2
        t_pt_than_2 = (f_Hc_mui - f_cao_ma) / 2

        've coc than
        Dim pt_than_1_x As Decimal = 0
        Dim pt_than_1_y As Decimal = 0
        Dim pt_than_2_x As Decimal = f_rong_ma
        Dim pt_than_2_y As Decimal = 0
        Dim pt_than_3_x As Decimal = f_rong_ma
        Dim pt_than_3_y As Decimal = -t_pt_than_1
        Dim pt_than_4_x As Decimal = f_Lc_than - f_rong_ma
        Dim pt_than_4_y As Decimal = pt_than_3_y
        Dim pt_than_5_x As Decimal = f_Lc_than - f_rong_ma
        Dim pt_than_5_y As Decimal = 0
        Dim pt_than_6_x As Decimal = f_Lc_than
        Dim pt_than_6_y As Decimal = 0
        Dim pt_than_7_x As Decimal = pt_than_6_x
        Dim pt_than_7_y As Decimal = f_cao_ma
        Dim pt_than_8_x As Decimal = pt_than_4_x
        Dim pt_than_8_y As Decimal = pt_than_7_y
        Dim pt_than_9_x As Decimal = pt_than_4_x
        Dim pt_than_9_y As Decimal = f_cao_ma + t_pt_than_1
        Dim pt_than_10_x As Decimal = pt_than_2_x
        Dim pt_than_10_y As Decimal = pt_than_9_y
        Dim pt_than_11_x As Decimal = pt_than_10_x
        Dim pt_than_11_y As Decimal = pt_than_8_y
        Dim pt_than_12_x As Decimal = pt_than_1_x
        Dim pt_than_12_y As Decimal = pt_than_11_y
        ' Hook positions lie 0.207 of the length in from each end. Decimal times a Double literal
        ' gives a Double, and Math.Round rounds it half to even. Lc_than 6000 puts the hooks at
        ' 1242 and 4758.
        Dim pt_than_13_x As Decimal = Math.Round(f_Lc_than * 0.207, 0)
        Dim pt_than_13_y As Decimal = pt_than_1_y
        Dim pt_than_14_x As Decimal = f_Lc_than - Math.Round(f_Lc_than * 0.207, 0)
        Dim pt_than_14_y As Decimal = pt_than_1_y

        've coc mui
        Dim pt_mui_1_x As Decimal = -f_dai_mui_coc
        Dim pt_mui_1_y As Decimal = f_Hc_mui / 2 - 25 - t_cao_thep
        Dim pt_mui_2_x As Decimal = -f_dai_mui_coc - 50
        Dim pt_mui_2_y As Decimal = f_Hc_mui / 2 - 25 - t_cao_thep
        Dim pt_mui_3_x As Decimal = 0
        Dim pt_mui_3_y As Decimal = 0
        Dim pt_mui_4_x As Decimal = 0
        Dim pt_mui_4_y As Decimal = -t_pt_than_2
        Dim pt_mui_5_x As Decimal = f_Lc_mui - f_rong_ma
        Dim pt_mui_5_y As Decimal = pt_mui_4_y
        Dim pt_mui_6_x As Decimal = f_Lc_mui - f_rong_ma
        Dim pt_mui_6_y As Decimal = 0
        Dim pt_mui_7_x As Decimal = f_Lc_mui
        Dim pt_mui_7_y As Decimal = 0
        Dim pt_mui_8_x As Decimal = pt_mui_7_x
        Dim pt_mui_8_y As Decimal = f_cao_ma
        Dim pt_mui_9_x As Decimal = pt_mui_5_x
        Dim pt_mui_9_y As Decimal = pt_mui_8_y
        Dim pt_mui_10_x As Decimal = pt_mui_5_x
        Dim pt_mui_10_y As Decimal = f_cao_ma + t_pt_than_2
        Dim pt_mui_11_x As Decimal = pt_mui_3_x
        Dim pt_mui_11_y As Decimal = pt_mui_10_y
        Dim pt_mui_12_x As Decimal = pt_mui_11_x
        Dim pt_mui_12_y As Decimal = pt_mui_9_y
        Dim pt_mui_13_x As Decimal = -f_dai_mui_coc
        Dim pt_mui_13_y As Decimal = f_Hc_mui / 2 - 25 - t_cao_thep + 50
        Dim pt_mui_14_x As Decimal = -f_dai_mui_coc - 50
        Dim pt_mui_14_y As Decimal = f_Hc_mui / 2 - 25 - t_cao_thep + 50
        ' Same hook rule as the body, using the tip length.
        Dim pt_mui_15_x As Decimal = Math.Round(f_Lc_mui * 0.207, 0)
        Dim pt_mui_15_y As Decimal = pt_mui_3_y
        Dim pt_mui_16_x As Decimal = f_Lc_mui - Math.Round(f_Lc_mui * 0.207, 0)
        Dim pt_mui_16_y As Decimal = pt_mui_3_y

        Dim n_luoi_t1 As Integer
        Dim n_luoi_t2 As Integer
        Dim n_luoi_t3 As Integer
        ' A Decimal stored in an Integer is rounded half to even, as CInt does, so 1000 / 150 =
        ' 6.67 gives 7. Only the first and last groups are floored at 1. Every other count needs
        ' its length to be at least half its spacing, or the spacing divisions below divide by
        ' zero.
        n_luoi_t1 = Math.Max(1, CInt((f_L1 - f_rong_ma) / f_A1))
        n_luoi_t2 = f_L2 / f_A2
        n_luoi_t3 = f_L3 / f_A3
        Dim sll_luoi_t As Integer
        Dim d_luoi_t As Integer
        ' The sheet count is rounded to an Integer the same way, so a typed 2.5 becomes 2. It
        ' drives the mesh hatch arrays, their leader length and none of the table rows, which use
        ' the unrounded f_so_luoi_thep.
        sll_luoi_t = f_so_luoi_thep
        d_luoi_t = 5
        'thep doc
        Dim t_thep_doc As Decimal
        ' A negative offset handed to the two body hatch arrays and the one tip hatch array. It
        ' depends only on Hc_mui and t_cao_thep. Hc_mui 300 and t_cao_thep 30 give -(300 - 60 -
        ' 15) = -225.
        t_thep_doc = -(f_Hc_mui - 2 * t_cao_thep - 15)

        ' The body is drawn only when this box is ticked. The tip is always drawn, and table rows
        ' 8 to 12 and the longer grid follow the same check.
        If cCococThan.Checked = True Then
            've than coc
            Call Addline1(pt_than_1_x, pt_than_1_y, pt_than_2_x, pt_than_2_y, LA_BT, pt.X, pt.Y, Nothing)
            Call Addline1(pt_than_2_x, pt_than_2_y, pt_than_3_x, pt_than_3_y, LA_BT, pt.X, pt.Y, Nothing)
            Call Addline1(pt_than_3_x, pt_than_3_y, pt_than_4_x, pt_than_4_y, LA_BT, pt.X, pt.Y, Nothing)
            Call Addline1(pt_than_4_x, pt_than_4_y, pt_than_5_x, pt_than_5_y, LA_BT, pt.X, pt.Y, Nothing)
            Call Addline1(pt_than_5_x, pt_than_5_y, pt_than_6_x, pt_than_6_y, LA_BT, pt.X, pt.Y, Nothing)
            Call Addline1(pt_than_6_x, pt_than_6_y, pt_than_7_x, pt_than_7_y, LA_BT, pt.X, pt.Y, Nothing)
            Call Addline1(pt_than_7_x, pt_than_7_y, pt_than_8_x, pt_than_8_y, LA_BT, pt.X, pt.Y, Nothing)
            Call Addline1(pt_than_8_x, pt_than_8_y, pt_than_9_x, pt_than_9_y, LA_BT, pt.X, pt.Y, Nothing)
            Call Addline1(pt_than_9_x, pt_than_9_y, pt_than_10_x, pt_than_10_y, LA_BT, pt.X, pt.Y, Nothing)
            Call Addline1(pt_than_10_x, pt_than_10_y, pt_than_11_x, pt_than_11_y, LA_BT, pt.X, pt.Y, Nothing)
            Call Addline1(pt_than_11_x, pt_than_11_y, pt_than_12_x, pt_than_12_y, LA_BT, pt.X, pt.Y, Nothing)
            Call Addline1(pt_than_12_x, pt_than_12_y, pt_than_1_x, pt_than_1_y, LA_BT, pt.X, pt.Y, Nothing)
            ' Longitudinal bars along the plate edges at y = cao_ma and y = 0, over the full
            ' length Lc_than. Table row 8 lists the same length.
            Call AddPL22(pt_than_12_x, pt_than_12_y, pt_than_7_x, pt_than_7_y, LA_TC, 2, pt.X, pt.Y)
            Call AddPL22(pt_than_1_x, pt_than_1_y, pt_than_6_x, pt_than_6_y, LA_TC, 2, pt.X, pt.Y)

            Dim kc_luoi_doc_than As Integer
            ' The spacing drawn is the group length spread evenly over the rounded count, not
            ' A1 itself. With 900 and a count of 4, lines fall every 225. A count that rounds
            ' to 0 (a group shorter than half of A1) is taken as 1.
            kc_luoi_doc_than = (f_L1 - f_rong_ma) / n_luoi_t1
            ' First stirrup group: the segment from point 11 down to point 2, on the near plate's
            ' inner face, is arrayed with this count and spacing. Groups follow end to end as L1 -
            ' rong_ma, L2, L3, L3, L2, L1 - rong_ma from x = rong_ma. The last one therefore ends
            ' at 2 * (L1 + L2 + L3) - rong_ma, which is the far plate face only when Lc_than
            ' equals 2 * (L1 + L2 + L3).
            Call Ve_Line_Ar_x(pt_than_11_x, pt_than_11_y, pt_than_2_x, pt_than_2_y, LA_TD, 0, 0, n_luoi_t1, kc_luoi_doc_than, pt.X, pt.Y)
            Dim kc_luoi_doc_than_1 As Integer
            ' The spacing is the group length over its count, stored as an Integer. 1000 / 7 =
            ' 142.86 becomes 143, so 7 spaces cover 1001 rather than 1000.
            kc_luoi_doc_than_1 = f_L2 / n_luoi_t2
            ' Group 2 starts where group 1 ends, at rong_ma + (L1 - rong_ma) = L1.
            Call Ve_Line_Ar_x(pt_than_11_x + f_L1 - f_rong_ma, pt_than_11_y, pt_than_2_x + f_L1 - f_rong_ma, pt_than_2_y, LA_TD, 0, 0, n_luoi_t2, kc_luoi_doc_than_1, pt.X, pt.Y)
            Dim kc_luoi_doc_than_2 As Integer
            kc_luoi_doc_than_2 = f_L3 / n_luoi_t3
            Call Ve_Line_Ar_x(pt_than_11_x + f_L1 - f_rong_ma + f_L2, pt_than_11_y, pt_than_2_x + f_L1 - f_rong_ma + f_L2, pt_than_2_y, LA_TD, 0, 0, n_luoi_t3, kc_luoi_doc_than_2, pt.X, pt.Y)
            Dim n_luoi_t4 As Integer
            Dim kc_luoi_doc_than_3 As Integer
            ' Groups 4, 5 and 6 mirror groups 3, 2 and 1. Their counts and spacings are recomputed
            ' with the same formulas, so they equal those of the mirrored group.
            n_luoi_t4 = f_L3 / f_A3
            kc_luoi_doc_than_3 = f_L3 / n_luoi_t4
            Call Ve_Line_Ar_x(pt_than_11_x + f_L1 - f_rong_ma + f_L2 + f_L3, pt_than_11_y, pt_than_2_x + f_L1 - f_rong_ma + f_L2 + f_L3, pt_than_2_y, LA_TD, 0, 0, n_luoi_t4, kc_luoi_doc_than_3, pt.X, pt.Y)
            Dim n_luoi_t5 As Integer
            Dim kc_luoi_doc_than_4 As Integer
            n_luoi_t5 = f_L2 / f_A2
            kc_luoi_doc_than_4 = f_L2 / n_luoi_t5
            Call Ve_Line_Ar_x(pt_than_11_x + f_L1 - f_rong_ma + f_L2 + f_L3 + f_L3, pt_than_11_y, pt_than_2_x + f_L1 - f_rong_ma + f_L2 + f_L3 + f_L3, pt_than_2_y, LA_TD, 0, 0, n_luoi_t5, kc_luoi_doc_than_4, pt.X, pt.Y)
            Dim n_luoi_t6 As Integer
            Dim kc_luoi_doc_than_5 As Integer
            n_luoi_t6 = Math.Max(1, CInt((f_L1 - f_rong_ma) / f_A1))
            kc_luoi_doc_than_5 = (f_L1 - f_rong_ma) / n_luoi_t6
            ' The last group is given one more than its computed count, unlike the mirrored first
            ' group, so its array carries one extra line toward the far plate.
            Call Ve_Line_Ar_x(pt_than_11_x + f_L1 - f_rong_ma + f_L2 + f_L3 + f_L3 + f_L2, pt_than_11_y, pt_than_2_x + f_L1 - f_rong_ma + f_L2 + f_L3 + f_L3 + f_L2, pt_than_2_y, LA_TD, 0, 0, n_luoi_t6 + 1, kc_luoi_doc_than_5, pt.X, pt.Y)

            Dim dai_hatch_than As Decimal
            ' Span from the first to the last mesh sheet at the group 1 spacing: spacing 225 and 4
            ' sheets give 225 * 3 = 675. The leader under the mesh label uses the same length.
            dai_hatch_than = kc_luoi_doc_than * (sll_luoi_t - 1)
            ' One mesh hatch array starts 7.5 inside the near plate's top inner corner and runs
            ' +dai_hatch_than. The other starts 7.5 inside the far plate's corner and runs
            ' -dai_hatch_than, so the two mirror each other toward the middle.
            Call Hacth_Array2(pt_than_11_x + 7.5, pt_than_11_y - 7.5, 7.5, LA_TD, LA_TC, sll_luoi_t, d_luoi_t, dai_hatch_than, t_thep_doc, pt.X, pt.Y)
            Call Hacth_Array2(pt_than_8_x - 7.5, pt_than_8_y - 7.5, 7.5, LA_TD, LA_TC, sll_luoi_t, d_luoi_t, -dai_hatch_than, t_thep_doc, pt.X, pt.Y)
            Call Addline1(pt_than_2_x, f_Hc_than / 2 - t_cao_thep, pt_than_2_x + dai_hatch_than, f_Hc_than / 2 - t_cao_thep, LA_KHAC, pt.X, pt.Y, Nothing)
            ' The mark strings on the body leaders ("10" mesh, "11" hooks, "9" stirrups, "7"
            ' plate, "8" bars) equal the row numbers passed to the table routines at the end.
            ' Renumbering a table row means changing the matching mark here.
            Call KHT_tren_phai_tuybien0(pt_than_2_x + kc_luoi_doc_than * 1.5, f_Hc_than / 2 - t_cao_thep, 0, LA_DIM, caochu_MD, "Lưới thép", "10", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_than / 2 - t_cao_thep, 300, pt.X, pt.Y)
            Call KHT_tren_phai_tuybien0(pt_than_13_x, f_Hc_than - t_cao_thep + 50, 0, LA_DIM, caochu_MD, "Móc cẩu", "11", caochu_MD, 0.7, LA_TEXT, 75, 300, pt.X, pt.Y)
            ' Leader at mid-length running from one group 3 spacing left of the centre to two
            ' spacings right of it. It is labelled with the A3 spacing text half a spacing right
            ' of the centre.
            Call Addline1(f_Lc_than / 2 - kc_luoi_doc_than_2, f_Hc_than / 2 - t_cao_thep, f_Lc_than / 2 + 2 * kc_luoi_doc_than_2, f_Hc_than / 2 - t_cao_thep, LA_KHAC, pt.X, pt.Y, Nothing)
            Call KHT_tren_trai_tuybien0(f_Lc_than / 2 + kc_luoi_doc_than_2 * 0.5, f_Hc_than / 2 - t_cao_thep, 0, LA_DIM, caochu_MD, f_doan_thep_xon_3, "9", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_than / 2 - t_cao_thep, 300, pt.X, pt.Y)
            ' Leader over the last group, six of its spacings long, labelled with the A1 spacing
            ' text 3.5 spacings in.
            Call Addline1(pt_than_11_x + f_L1 - f_rong_ma + f_L2 + f_L3 + f_L3 + f_L2, f_Hc_than / 2 - t_cao_thep, pt_than_11_x + f_L1 - f_rong_ma + f_L2 + f_L3 + f_L3 + f_L2 + 6 * kc_luoi_doc_than_5, f_Hc_than / 2 - t_cao_thep, LA_KHAC, pt.X, pt.Y, Nothing)
            Call KHT_tren_trai_tuybien0(pt_than_11_x + f_L1 - f_rong_ma + f_L2 + f_L3 + f_L3 + f_L2 + kc_luoi_doc_than_5 * 3.5, f_Hc_than / 2 - t_cao_thep, 0, LA_DIM, caochu_MD, f_doan_thep_xon_1, "9", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_than / 2 - t_cao_thep, 300, pt.X, pt.Y)
            Call KHT_duoi_phai_0(pt_than_1_x + 0.5 * f_rong_ma, f_Hc_than / 2 - t_cao_thep, 0, LA_DIM, caochu_MD, "Bản mã", "7", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_than / 2, 300, pt.X, pt.Y)
            ' Two mark-8 leaders at the same x, half a group 3 spacing into that group. The one to
            ' the bottom bar at y = 0 carries the bar text, and the one to the top carries empty
            ' text and an empty mark.
            Call KHT_duoi_phai_0(pt_than_11_x + f_L1 - f_rong_ma + f_L2 + 0.5 * kc_luoi_doc_than_2, 0, 0, LA_DIM, caochu_MD, f_text_than_1, "8", caochu_MD, 0.7, LA_TEXT, 150 + t_cao_thep, 250, pt.X, pt.Y)
            Call KHT_duoi_phai_0(pt_than_11_x + f_L1 - f_rong_ma + f_L2 + 0.5 * kc_luoi_doc_than_2, f_Hc_than - 2 * t_cao_thep, 0, LA_DIM, caochu_MD, "", "", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_than - t_cao_thep, 250, pt.X, pt.Y)
            ' Leader over group 5 from one to four of its spacings in, labelled with the A2
            ' spacing text at 2.5 spacings.
            Call Addline1(pt_than_11_x + f_L1 - f_rong_ma + f_L2 + f_L3 + f_L3 + kc_luoi_doc_than_4, f_Hc_than / 2 - t_cao_thep, pt_than_11_x + f_L1 - f_rong_ma + f_L2 + f_L3 + f_L3 + 4 * kc_luoi_doc_than_4, f_Hc_than / 2 - t_cao_thep, LA_KHAC, pt.X, pt.Y, Nothing)
            Call KHT_duoi_phai_0(pt_than_11_x + f_L1 - f_rong_ma + f_L2 + f_L3 + f_L3 + kc_luoi_doc_than_4 * 2.5, f_Hc_than / 2 - t_cao_thep, 0, LA_DIM, caochu_MD, f_doan_thep_xon_2, "9", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_than / 2, 300, pt.X, pt.Y)

            ' The hook block is the first size step at or above the body height: 275 selects
            ' moccau300, and exactly 250 selects moccau250. Above 400 no hook block is inserted,
            ' but the hook dimensions below are still drawn.
            If f_Hc_than <= 200 Then
                Call Insert_Block1(pt_than_13_x, pt_than_13_y, "moccau200", pt.X, pt.Y)
                Call Insert_Block1(pt_than_14_x, pt_than_14_y, "moccau200", pt.X, pt.Y)
            ElseIf f_Hc_than <= 250 Then
                Call Insert_Block1(pt_than_13_x, pt_than_13_y, "moccau250", pt.X, pt.Y)
                Call Insert_Block1(pt_than_14_x, pt_than_14_y, "moccau250", pt.X, pt.Y)
            ElseIf f_Hc_than <= 300 Then
                Call Insert_Block1(pt_than_13_x, pt_than_13_y, "moccau300", pt.X, pt.Y)
                Call Insert_Block1(pt_than_14_x, pt_than_14_y, "moccau300", pt.X, pt.Y)
            ElseIf f_Hc_than <= 350 Then
                Call Insert_Block1(pt_than_13_x, pt_than_13_y, "moccau350", pt.X, pt.Y)
                Call Insert_Block1(pt_than_14_x, pt_than_14_y, "moccau350", pt.X, pt.Y)
            ElseIf f_Hc_than <= 400 Then
                Call Insert_Block1(pt_than_13_x, pt_than_13_y, "moccau400", pt.X, pt.Y)
                Call Insert_Block1(pt_than_14_x, pt_than_14_y, "moccau400", pt.X, pt.Y)
            End If
            ' Reference heights for the dimension rows: t_df_than above the section and t_ds_than
            ' below it. The rows sit 150 above and 175 below these.
            Dim t_df_than As Decimal
            Dim t_ds_than As Decimal
            t_df_than = f_Hc_than - t_cao_thep
            t_ds_than = -t_cao_thep
            Call AddDimSXC(pt_than_1_x, t_df_than + 150, pt_than_13_x, t_df_than + 150, 0, t_df_than + 150 + 150, 0, pt.X, pt.Y, 0)
            Call AddDimSXC(pt_than_13_x, t_df_than + 150, pt_than_14_x, t_df_than + 150, 0, t_df_than + 150 + 150, 0, pt.X, pt.Y, 0)
            Call AddDimSXC(pt_than_14_x, t_df_than + 150, pt_than_7_x, t_df_than + 150, 0, t_df_than + 150 + 150, 0, pt.X, pt.Y, 0)
            ' Bottom chain: plate, body between the plates and plate, dimensioned 150 below the
            ' points. The overall length follows one row lower, 300 below.
            Call AddDimSXC(pt_than_1_x, t_ds_than - 175, pt_than_2_x, t_ds_than - 175, 0, t_ds_than - 175 - 150, 0, pt.X, pt.Y, 0)
            Call AddDimSXC(pt_than_2_x, t_ds_than - 175, pt_than_5_x, t_ds_than - 175, 0, t_ds_than - 175 - 150, 0, pt.X, pt.Y, 0)
            Call AddDimSXC(pt_than_5_x, t_ds_than - 175, pt_than_6_x, t_ds_than - 175, 0, t_ds_than - 175 - 150, 0, pt.X, pt.Y, 0)
            Call AddDimSXC(pt_than_1_x, t_ds_than - 175, pt_than_6_x, t_ds_than - 175, 0, t_ds_than - 175 - 150 - 150, 0, pt.X, pt.Y, 0)
            ' Vertical dimensions, each 50 outside the outline. On the left is the full section
            ' height from the lower face to the upper face, and on the right is the plate height
            ' at the far end.
            Call AddDimSXC(pt_than_1_x - 50, pt_than_3_y, pt_than_1_x - 50, pt_than_10_y, pt_than_1_x - 50 - 150, 0, 90, pt.X, pt.Y, 0)
            Call AddDimSXC(pt_than_6_x + 50, pt_than_6_y, pt_than_7_x + 50, pt_than_7_y, pt_than_6_x + 50 + 150, 0, 90, pt.X, pt.Y, 0)

            ' %%u is the AutoCAD text code that underlines the rest of the string. The title
            ' starts 300 left of mid-length and 700 below the origin.
            Call AddTextSXC(pt_than_1_x + f_Lc_than / 2 - 300, pt_than_1_y - 700, "%%uĐOẠN CỌC THÂN", 1.5 * caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)

            ' Short marks above and below the body at mid-length, each labelled "2". The tip uses
            ' "1" in the same places.
            Call AddPL22(f_Lc_than / 2, pt_than_10_y + 25, f_Lc_than / 2, pt_than_10_y + 100, LA_MC, 5, pt.X, pt.Y)
            Call AddTextSXC(f_Lc_than / 2 + 15, pt_than_10_y + 25, "2", caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
            Call AddPL22(f_Lc_than / 2, pt_than_3_y - 50, f_Lc_than / 2, pt_than_3_y - 125, LA_MC, 5, pt.X, pt.Y)
            Call AddTextSXC(f_Lc_than / 2 + 15, pt_than_3_y - 125, "2", caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
        End If

        've coc mui
        Dim goc_mui_x As Decimal = pt.X
        ' The tip has its own origin, 1500 below the picked point, whether or not the body is
        ' drawn.
        Dim goc_mui_y As Decimal = pt.Y - 1500
        ' The outline runs from the point square down to body corner 4, along the lower face and
        ' around the far plate. It comes back along the upper face to corner 11 and up to the
        ' square, and the square's remaining sides close it.
        Call Addline1(pt_mui_2_x, pt_mui_2_y, pt_mui_1_x, pt_mui_1_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        Call Addline1(pt_mui_1_x, pt_mui_1_y, pt_mui_4_x, pt_mui_4_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        Call Addline1(pt_mui_4_x, pt_mui_4_y, pt_mui_5_x, pt_mui_5_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        Call Addline1(pt_mui_5_x, pt_mui_5_y, pt_mui_6_x, pt_mui_6_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        Call Addline1(pt_mui_6_x, pt_mui_6_y, pt_mui_7_x, pt_mui_7_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        Call Addline1(pt_mui_7_x, pt_mui_7_y, pt_mui_8_x, pt_mui_8_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        Call Addline1(pt_mui_8_x, pt_mui_8_y, pt_mui_9_x, pt_mui_9_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        Call Addline1(pt_mui_9_x, pt_mui_9_y, pt_mui_10_x, pt_mui_10_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        Call Addline1(pt_mui_10_x, pt_mui_10_y, pt_mui_11_x, pt_mui_11_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        Call Addline1(pt_mui_11_x, pt_mui_11_y, pt_mui_13_x, pt_mui_13_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        Call Addline1(pt_mui_13_x, pt_mui_13_y, pt_mui_14_x, pt_mui_14_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        Call Addline1(pt_mui_2_x, pt_mui_2_y, pt_mui_14_x, pt_mui_14_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        Call Addline1(pt_mui_1_x, pt_mui_1_y, pt_mui_13_x, pt_mui_13_y, LA_BT, goc_mui_x, goc_mui_y, Nothing)
        ' Bars enter the point square 20 in from its lower and upper edges, so their ends lie 10
        ' apart. From there they run to corners 3 and 12 and on along y = 0 and y = cao_ma to the
        ' far end.
        Call AddPL22(pt_mui_14_x, pt_mui_14_y - 20, pt_mui_13_x, pt_mui_13_y - 20, LA_TC, 2, goc_mui_x, goc_mui_y)
        Call AddPL22(pt_mui_13_x, pt_mui_13_y - 20, pt_mui_12_x, pt_mui_12_y, LA_TC, 2, goc_mui_x, goc_mui_y)
        Call AddPL22(pt_mui_12_x, pt_mui_12_y, pt_mui_8_x, pt_mui_8_y, LA_TC, 2, goc_mui_x, goc_mui_y)
        Call AddPL22(pt_mui_2_x, pt_mui_2_y + 20, pt_mui_1_x, pt_mui_1_y + 20, LA_TC, 2, goc_mui_x, goc_mui_y)
        Call AddPL22(pt_mui_1_x, pt_mui_1_y + 20, pt_mui_3_x, pt_mui_3_y, LA_TC, 2, goc_mui_x, goc_mui_y)
        Call AddPL22(pt_mui_3_x, pt_mui_3_y, pt_mui_7_x, pt_mui_7_y, LA_TC, 2, goc_mui_x, goc_mui_y)
        ' Central tip rod through the middle of the square, 25 up from its lower edge. It starts
        ' 50 beyond the square and runs dai_thep_mui to the right; row 5 lists the same length.
        Call AddPL22(pt_mui_2_x - 50, pt_mui_2_y + 25, pt_mui_2_x - 50 + f_dai_thep_mui, pt_mui_2_y + 25, LA_MC, 5, goc_mui_x, goc_mui_y)

        ' The six tip groups are each one sixth of Lc_mui, spaced A1, A2, A3, A3, A2, A1 from x =
        ' 0. The last is shortened by rong_ma, so the run ends exactly at the far plate's inner
        ' face. With Lc_mui 6000, each group is 1000 long.
        Dim l_doan_mui_1 As Decimal = f_Lc_mui / 6
        Dim l_doan_mui_2 As Decimal = f_Lc_mui / 6
        Dim l_doan_mui_3 As Decimal = f_Lc_mui / 6
        Dim n_luoi_m1 As Integer
        Dim kc_luoi_m1 As Integer
        ' Counts round half to even into Integer and, unlike n_luoi_m6, are not floored at 1. With
        ' A1 at 150, a 1000 group gets 7 lines at a spacing of 143.
        n_luoi_m1 = l_doan_mui_1 / f_A1
        kc_luoi_m1 = l_doan_mui_1 / n_luoi_m1
        Call Ve_Line_Ar_x(pt_mui_12_x, pt_mui_12_y, pt_mui_3_x, pt_mui_3_y, LA_TD, 0, 0, n_luoi_m1, kc_luoi_m1, goc_mui_x, goc_mui_y)
        Dim n_luoi_m2 As Integer
        Dim kc_luoi_m2 As Integer
        n_luoi_m2 = l_doan_mui_2 / f_A2
        kc_luoi_m2 = l_doan_mui_2 / n_luoi_m2
        Call Ve_Line_Ar_x(pt_mui_12_x + l_doan_mui_1, pt_mui_12_y, pt_mui_3_x + l_doan_mui_1, pt_mui_3_y, LA_TD, 0, 0, n_luoi_m2, kc_luoi_m2, goc_mui_x, goc_mui_y)
        Dim n_luoi_m3 As Integer
        Dim kc_luoi_m3 As Integer
        n_luoi_m3 = l_doan_mui_3 / f_A3
        kc_luoi_m3 = l_doan_mui_3 / n_luoi_m3
        Call Ve_Line_Ar_x(pt_mui_12_x + l_doan_mui_1 + l_doan_mui_2, pt_mui_12_y, pt_mui_3_x + l_doan_mui_1 + l_doan_mui_2, pt_mui_3_y, LA_TD, 0, 0, n_luoi_m3, kc_luoi_m3, goc_mui_x, goc_mui_y)
        Dim n_luoi_m4 As Integer
        Dim kc_luoi_m4 As Integer
        n_luoi_m4 = l_doan_mui_3 / f_A3
        kc_luoi_m4 = l_doan_mui_3 / n_luoi_m4
        Call Ve_Line_Ar_x(pt_mui_12_x + l_doan_mui_1 + l_doan_mui_2 + l_doan_mui_3, pt_mui_12_y, pt_mui_3_x + l_doan_mui_1 + l_doan_mui_2 + l_doan_mui_3, pt_mui_3_y, LA_TD, 0, 0, n_luoi_m4, kc_luoi_m4, goc_mui_x, goc_mui_y)
        Dim n_luoi_m5 As Integer
        Dim kc_luoi_m5 As Integer
        n_luoi_m5 = l_doan_mui_2 / f_A2
        kc_luoi_m5 = l_doan_mui_2 / n_luoi_m5
        Call Ve_Line_Ar_x(pt_mui_12_x + l_doan_mui_1 + l_doan_mui_2 + l_doan_mui_3 + l_doan_mui_3, pt_mui_12_y, pt_mui_3_x + l_doan_mui_1 + l_doan_mui_2 + l_doan_mui_3 + l_doan_mui_3, pt_mui_3_y, LA_TD, 0, 0, n_luoi_m5, kc_luoi_m5, goc_mui_x, goc_mui_y)
        Dim n_luoi_m6 As Integer
        Dim kc_luoi_m6 As Integer
        ' Last tip group: its length less the plate width, floored at 1, and passed with one extra
        ' line like the body's last group.
        n_luoi_m6 = Math.Max(1, CInt((l_doan_mui_1 - f_rong_ma) / f_A1))
        kc_luoi_m6 = (l_doan_mui_1 - f_rong_ma) / n_luoi_m6
        Call Ve_Line_Ar_x(pt_mui_12_x + l_doan_mui_1 + l_doan_mui_2 + l_doan_mui_3 + l_doan_mui_3 + l_doan_mui_2, pt_mui_12_y, pt_mui_3_x + l_doan_mui_1 + l_doan_mui_2 + l_doan_mui_3 + l_doan_mui_3 + l_doan_mui_2, pt_mui_3_y, LA_TD, 0, 0, n_luoi_m6 + 1, kc_luoi_m6, goc_mui_x, goc_mui_y)

        Dim dai_hatch_mui As Decimal
        ' Only the far end has a plate, so a single mesh hatch array runs back from the plate's
        ' inner top corner. Its length is the group 1 spacing times one less than the sheet count.
        dai_hatch_mui = kc_luoi_m1 * (sll_luoi_t - 1)
        Call Hacth_Array2(pt_mui_9_x - 7.5, pt_mui_9_y - 7.5, 7.5, LA_TD, LA_TC, sll_luoi_t, d_luoi_t, -dai_hatch_mui, t_thep_doc, goc_mui_x, goc_mui_y)
        ' The tip marks "6", "3", "4", "2", "5" and "1" match table rows 6, 3, 4, 2, 5 and 1. The
        ' label for the wound steel sits halfway along the tapered point.
        Call KHT_tren_phai_tuybien0(pt_mui_3_x - f_dai_mui_coc / 2, f_Hc_mui / 2 - t_cao_thep, 0, LA_DIM, caochu_MD, "Thép xoắn đầu cọc", "6", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_mui / 2 - t_cao_thep, 600, goc_mui_x, goc_mui_y)
        ' Leader ending at the plate face and reaching back sll_luoi_t group 1 spacings, one
        ' spacing longer than the hatch run.
        Call Addline1(pt_mui_6_x - sll_luoi_t * kc_luoi_m1, f_Hc_mui / 2 - t_cao_thep, pt_mui_6_x, f_Hc_mui / 2 - t_cao_thep, LA_KHAC, goc_mui_x, goc_mui_y, Nothing)
        Call KHT_tren_phai_tuybien0(pt_mui_6_x - kc_luoi_m1 * sll_luoi_t / 2, f_Hc_mui / 2 - t_cao_thep, 0, LA_DIM, caochu_MD, "Lưới thép", "3", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_mui / 2 - t_cao_thep, 300, goc_mui_x, goc_mui_y)
        Call KHT_tren_phai_tuybien0(pt_mui_15_x, f_Hc_mui - t_cao_thep + 50, 0, LA_DIM, caochu_MD, "Móc cẩu", "4", caochu_MD, 0.7, LA_TEXT, 75, 300, goc_mui_x, goc_mui_y)
        Call Addline1(f_Lc_mui / 2 - kc_luoi_m3, f_Hc_mui / 2 - t_cao_thep, f_Lc_mui / 2 + 2 * kc_luoi_m3, f_Hc_mui / 2 - t_cao_thep, LA_KHAC, goc_mui_x, goc_mui_y, Nothing)
        Call KHT_tren_trai_tuybien0(f_Lc_mui / 2 + kc_luoi_m3 * 0.5, f_Hc_mui / 2 - t_cao_thep, 0, LA_DIM, caochu_MD, f_dai_xon_3, "2", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_mui / 2 - t_cao_thep, 300, goc_mui_x, goc_mui_y)
        Call Addline1(pt_mui_12_x + l_doan_mui_1 + l_doan_mui_2 + l_doan_mui_3 + l_doan_mui_3 + l_doan_mui_2, f_Hc_mui / 2 - t_cao_thep, pt_mui_12_x + l_doan_mui_1 + l_doan_mui_2 + l_doan_mui_3 + l_doan_mui_3 + l_doan_mui_2 + 6 * kc_luoi_m6, f_Hc_mui / 2 - t_cao_thep, LA_KHAC, goc_mui_x, goc_mui_y, Nothing)
        Call KHT_tren_trai_tuybien0(pt_mui_12_x + l_doan_mui_1 + l_doan_mui_2 + l_doan_mui_3 + l_doan_mui_3 + l_doan_mui_2 + kc_luoi_m6 * 3.5, f_Hc_mui / 2 - t_cao_thep, 0, LA_DIM, caochu_MD, f_dai_xon_1, "2", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_mui / 2 - t_cao_thep, 300, goc_mui_x, goc_mui_y)
        ' Tip rod label: the diameter dkm after the AutoCAD diameter code, placed half a plate
        ' width right of the point square.
        Call KHT_duoi_phai_0(pt_mui_1_x + 0.5 * f_rong_ma, f_Hc_mui / 2 - t_cao_thep, 0, LA_DIM, caochu_MD, "Mũi cọc %%c" & f_dkm, "5", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_mui / 2, 400, goc_mui_x, goc_mui_y)
        ' As on the body, two leaders share one x in group 3, to the bottom and top bars, and only
        ' the first carries text.
        Call KHT_duoi_phai_0(pt_mui_12_x + l_doan_mui_1 + l_doan_mui_2 + 0.5 * kc_luoi_m3, 0, 0, LA_DIM, caochu_MD, f_text_mui_1, "1", caochu_MD, 0.7, LA_TEXT, 150 + t_cao_thep, 250, goc_mui_x, goc_mui_y)
        Call KHT_duoi_phai_0(pt_mui_12_x + l_doan_mui_1 + l_doan_mui_2 + 0.5 * kc_luoi_m3, f_Hc_mui - 2 * t_cao_thep, 0, LA_DIM, caochu_MD, "", "", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_mui - t_cao_thep, 250, goc_mui_x, goc_mui_y)
        Call Addline1(pt_mui_12_x + l_doan_mui_1 + l_doan_mui_2 + l_doan_mui_3 + l_doan_mui_3 + kc_luoi_m5, f_Hc_mui / 2 - t_cao_thep, pt_mui_12_x + l_doan_mui_1 + l_doan_mui_2 + l_doan_mui_3 + l_doan_mui_3 + 4 * kc_luoi_m5, f_Hc_mui / 2 - t_cao_thep, LA_KHAC, goc_mui_x, goc_mui_y, Nothing)
        Call KHT_duoi_phai_0(pt_mui_12_x + l_doan_mui_1 + l_doan_mui_2 + l_doan_mui_3 + l_doan_mui_3 + kc_luoi_m5 * 2.5, f_Hc_mui / 2 - t_cao_thep, 0, LA_DIM, caochu_MD, f_dai_xon_2, "2", caochu_MD, 0.7, LA_TEXT, 150 + f_Hc_mui / 2, 300, goc_mui_x, goc_mui_y)

        ' Same hook block choice as the body, keyed on the tip height.
        If f_Hc_mui <= 200 Then
            Call Insert_Block1(pt_mui_15_x, pt_mui_15_y, "moccau200", goc_mui_x, goc_mui_y)
            Call Insert_Block1(pt_mui_16_x, pt_mui_16_y, "moccau200", goc_mui_x, goc_mui_y)
        ElseIf f_Hc_mui <= 250 Then
            Call Insert_Block1(pt_mui_15_x, pt_mui_15_y, "moccau250", goc_mui_x, goc_mui_y)
            Call Insert_Block1(pt_mui_16_x, pt_mui_16_y, "moccau250", goc_mui_x, goc_mui_y)
        ElseIf f_Hc_mui <= 300 Then
            Call Insert_Block1(pt_mui_15_x, pt_mui_15_y, "moccau300", goc_mui_x, goc_mui_y)
            Call Insert_Block1(pt_mui_16_x, pt_mui_16_y, "moccau300", goc_mui_x, goc_mui_y)
        ElseIf f_Hc_mui <= 350 Then
            Call Insert_Block1(pt_mui_15_x, pt_mui_15_y, "moccau350", goc_mui_x, goc_mui_y)
            Call Insert_Block1(pt_mui_16_x, pt_mui_16_y, "moccau350", goc_mui_x, goc_mui_y)
        ElseIf f_Hc_mui <= 400 Then
            Call Insert_Block1(pt_mui_15_x, pt_mui_15_y, "moccau400", goc_mui_x, goc_mui_y)
            Call Insert_Block1(pt_mui_16_x, pt_mui_16_y, "moccau400", goc_mui_x, goc_mui_y)
        End If
        Dim t_df_mui As Decimal
        Dim t_ds_mui As Decimal
        t_df_mui = f_Hc_mui - t_cao_thep
        t_ds_mui = -t_cao_thep
        ' The tip dimension rows follow the body's. The difference is that the bottom chain starts
        ' at the point square, measuring dai_mui_coc, and the overall length covers only the
        ' straight part from x = 0 to Lc_mui.
        Call AddDimSXC(pt_mui_3_x, t_df_mui + 150, pt_mui_15_x, t_df_mui + 150, 0, t_df_mui + 150 + 150, 0, goc_mui_x, goc_mui_y, 0)
        Call AddDimSXC(pt_mui_15_x, t_df_mui + 150, pt_mui_16_x, t_df_mui + 150, 0, t_df_mui + 150 + 150, 0, goc_mui_x, goc_mui_y, 0)
        Call AddDimSXC(pt_mui_16_x, t_df_mui + 150, pt_mui_8_x, t_df_mui + 150, 0, t_df_mui + 150 + 150, 0, goc_mui_x, goc_mui_y, 0)
        Call AddDimSXC(pt_mui_1_x, t_ds_mui - 175, pt_mui_3_x, t_ds_mui - 175, 0, t_ds_mui - 175 - 150, 0, goc_mui_x, goc_mui_y, 0)
        Call AddDimSXC(pt_mui_3_x, t_ds_mui - 175, pt_mui_6_x, t_ds_mui - 175, 0, t_ds_mui - 175 - 150, 0, goc_mui_x, goc_mui_y, 0)
        Call AddDimSXC(pt_mui_6_x, t_ds_mui - 175, pt_mui_7_x, t_ds_mui - 175, 0, t_ds_mui - 175 - 150, 0, goc_mui_x, goc_mui_y, 0)
        Call AddDimSXC(pt_mui_3_x, t_ds_mui - 175, pt_mui_7_x, t_ds_mui - 175, 0, t_ds_mui - 175 - 150 - 150, 0, goc_mui_x, goc_mui_y, 0)
        ' The left vertical dimension stands 50 left of the point and measures the full section
        ' height from corner 4 to corner 11.
        Call AddDimSXC(pt_mui_1_x - 50, pt_mui_4_y, pt_mui_1_x - 50, pt_mui_11_y, pt_mui_1_x - 50 - 150, 0, 90, goc_mui_x, goc_mui_y, 0)
        Call AddDimSXC(pt_mui_7_x + 50, pt_mui_7_y, pt_mui_8_x + 50, pt_mui_8_y, pt_mui_7_x + 50 + 150, 0, 90, goc_mui_x, goc_mui_y, 0)

        Call AddTextSXC(pt_mui_3_x + f_Lc_mui / 2 - 300, pt_mui_3_y - 700, "%%uĐOẠN CỌC MŨI", 1.5 * caochu_MD, LA_TEXT, 0.7, 0, goc_mui_x, goc_mui_y, False)

        Call AddPL22(f_Lc_mui / 2, pt_mui_11_y + 25, f_Lc_mui / 2, pt_mui_11_y + 100, LA_MC, 5, goc_mui_x, goc_mui_y)
        Call AddTextSXC(f_Lc_mui / 2 + 15, pt_mui_11_y + 25, "1", caochu_MD, LA_TEXT, 0.7, 0, goc_mui_x, goc_mui_y, False)
        Call AddPL22(f_Lc_mui / 2, pt_mui_4_y - 50, f_Lc_mui / 2, pt_mui_4_y - 125, LA_MC, 5, goc_mui_x, goc_mui_y)
        Call AddTextSXC(f_Lc_mui / 2 + 15, pt_mui_4_y - 125, "1", caochu_MD, LA_TEXT, 0.7, 0, goc_mui_x, goc_mui_y, False)

        'chi tiet coc
        Dim goc_ct_x As Decimal = goc_mui_x
        ' Origin of the detail area, 1600 below the tip origin.
        Dim goc_ct_y As Decimal = goc_mui_y - 1600
        ' Fixed local positions that place texts and dimensions onto the CHI_TIET_COC block. None
        ' depend on the inputs, so only the texts and the values passed last to AddDim_edit_text
        ' change from one pile to the next.
        Dim pt_ct_1_x As Decimal = -230
        Dim pt_ct_1_y As Decimal = 170
        Dim pt_ct_2_x As Decimal = -230
        Dim pt_ct_2_y As Decimal = -280
        Dim pt_ct_3_x As Decimal = 0
        Dim pt_ct_3_y As Decimal = -700
        Dim pt_ct_4_x As Decimal = 600
        Dim pt_ct_4_y As Decimal = -700
        Dim pt_ct_5_x As Decimal = 700
        Dim pt_ct_5_y As Decimal = -600
        Dim pt_ct_6_x As Decimal = 700
        Dim pt_ct_6_y As Decimal = 0
        Dim pt_ct_7_x As Decimal = 1370
        Dim pt_ct_7_y As Decimal = 170
        Dim pt_ct_8_x As Decimal = 1370
        Dim pt_ct_8_y As Decimal = -280
        Dim pt_ct_9_x As Decimal = 1600
        Dim pt_ct_9_y As Decimal = -700
        Dim pt_ct_10_x As Decimal = 2200
        Dim pt_ct_10_y As Decimal = -700
        Dim pt_ct_11_x As Decimal = 2300
        Dim pt_ct_11_y As Decimal = -600
        Dim pt_ct_12_x As Decimal = 2300
        Dim pt_ct_12_y As Decimal = 0
        Dim pt_ct_13_x As Decimal = 2740
        Dim pt_ct_13_y As Decimal = -75
        Dim pt_ct_14_x As Decimal = 2740
        Dim pt_ct_14_y As Decimal = -720
        Dim pt_ct_15_x As Decimal = 3280
        Dim pt_ct_15_y As Decimal = -545
        Dim pt_ct_16_x As Decimal = 3720
        Dim pt_ct_16_y As Decimal = -545
        Dim pt_ct_17_x As Decimal = 3200
        Dim pt_ct_17_y As Decimal = -900
        Dim pt_ct_18_x As Decimal = 3800
        Dim pt_ct_18_y As Decimal = -900
        Dim pt_ct_19_x As Decimal = 3980
        Dim pt_ct_19_y As Decimal = -460
        Dim pt_ct_20_x As Decimal = 3980
        Dim pt_ct_20_y As Decimal = -300
        Dim pt_ct_21_x As Decimal = 3980
        Dim pt_ct_21_y As Decimal = -140
        Dim pt_ct_22_x As Decimal = 3980
        Dim pt_ct_22_y As Decimal = -100
        Dim pt_ct_23_x As Decimal = 3980
        Dim pt_ct_23_y As Decimal = -500
        Dim pt_ct_24_x As Decimal = 4669
        Dim pt_ct_24_y As Decimal = 155
        Dim pt_ct_25_x As Decimal = 4669
        Dim pt_ct_25_y As Decimal = -260
        Dim pt_ct_26_x As Decimal = 4669
        Dim pt_ct_26_y As Decimal = -720
        Dim pt_ct_27_x As Decimal = 5147
        Dim pt_ct_27_y As Decimal = -705
        Dim pt_ct_28_x As Decimal = 5527
        Dim pt_ct_28_y As Decimal = -705
        Dim pt_ct_29_x As Decimal = 5087
        Dim pt_ct_29_y As Decimal = -705
        Dim pt_ct_30_x As Decimal = 5605
        Dim pt_ct_30_y As Decimal = -705
        Dim pt_ct_31_x As Decimal = 5733
        Dim pt_ct_31_y As Decimal = -119
        Dim pt_ct_32_x As Decimal = 5733
        Dim pt_ct_32_y As Decimal = -499
        Dim pt_ct_33_x As Decimal = 5733
        Dim pt_ct_33_y As Decimal = -559
        Dim pt_ct_34_x As Decimal = 5733
        Dim pt_ct_34_y As Decimal = -59
        Dim pt_ct_35_x As Decimal = -300
        Dim pt_ct_35_y As Decimal = -1873
        Dim pt_ct_36_x As Decimal = -300
        Dim pt_ct_36_y As Decimal = -2009
        Dim pt_ct_37_x As Decimal = 0
        Dim pt_ct_37_y As Decimal = -2273
        Dim pt_ct_38_x As Decimal = 120
        Dim pt_ct_38_y As Decimal = -2273
        Dim pt_ct_39_x As Decimal = 240
        Dim pt_ct_39_y As Decimal = -2273
        Dim pt_ct_40_x As Decimal = 360
        Dim pt_ct_40_y As Decimal = -2273
        Dim pt_ct_41_x As Decimal = 480
        Dim pt_ct_41_y As Decimal = -2273
        Dim pt_ct_42_x As Decimal = -10
        Dim pt_ct_42_y As Decimal = -2273
        Dim pt_ct_43_x As Decimal = 490
        Dim pt_ct_43_y As Decimal = -2273
        Dim pt_ct_44_x As Decimal = 550
        Dim pt_ct_44_y As Decimal = -2203
        Dim pt_ct_45_x As Decimal = 550
        Dim pt_ct_45_y As Decimal = -2083
        Dim pt_ct_46_x As Decimal = 550
        Dim pt_ct_46_y As Decimal = -1963
        Dim pt_ct_47_x As Decimal = 550
        Dim pt_ct_47_y As Decimal = -1843
        Dim pt_ct_48_x As Decimal = 550
        Dim pt_ct_48_y As Decimal = -1723
        Dim pt_ct_49_x As Decimal = 550
        Dim pt_ct_49_y As Decimal = -1713
        Dim pt_ct_50_x As Decimal = 550
        Dim pt_ct_50_y As Decimal = -2213
        Dim pt_ct_51_x As Decimal = 1497
        Dim pt_ct_51_y As Decimal = -1578
        Dim pt_ct_52_x As Decimal = 1472
        Dim pt_ct_52_y As Decimal = -2323
        Dim pt_ct_53_x As Decimal = 2156
        Dim pt_ct_53_y As Decimal = -2395
        Dim pt_ct_54_x As Decimal = 2756
        Dim pt_ct_54_y As Decimal = -2395
        Dim pt_ct_55_x As Decimal = 1436
        Dim pt_ct_55_y As Decimal = -2395
        Dim pt_ct_56_x As Decimal = 2956
        Dim pt_ct_56_y As Decimal = -2395
        Dim pt_ct_57_x As Decimal = 2311
        Dim pt_ct_57_y As Decimal = -1571
        Dim pt_ct_58_x As Decimal = 1436
        Dim pt_ct_58_y As Decimal = -2395

        'tbv
        Call Insert_Block1(0, 0, "CHI_TIET_COC", goc_ct_x, goc_ct_y)
        Call AddTextSXC(pt_ct_1_x, pt_ct_1_y, f_text_than_1, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Call AddTextSXC(pt_ct_2_x, pt_ct_2_y, f_doan_thep_xon_3, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        ' Each of these dimensions has fixed end points and is handed the typed size as its last
        ' argument. Here that is the body section height, on both sides of the section.
        Call AddDim_edit_text(pt_ct_3_x, pt_ct_3_y, pt_ct_4_x, pt_ct_4_y, 0, pt_ct_3_y - 150, 0, goc_ct_x, goc_ct_y, f_Hc_than)
        Call AddDim_edit_text(pt_ct_5_x, pt_ct_5_y, pt_ct_6_x, pt_ct_6_y, pt_ct_6_x + 150, 0, 90, goc_ct_x, goc_ct_y, f_Hc_than)

        ' The tip section gets the same texts and dimensions, from the tip bar text, tip stirrup
        ' text and Hc_mui.
        Call AddTextSXC(pt_ct_7_x, pt_ct_7_y, f_text_mui_1, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Call AddTextSXC(pt_ct_8_x, pt_ct_8_y, f_dai_xon_3, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Call AddDim_edit_text(pt_ct_9_x, pt_ct_9_y, pt_ct_10_x, pt_ct_10_y, 0, pt_ct_9_y - 150, 0, goc_ct_x, goc_ct_y, f_Hc_mui)
        Call AddDim_edit_text(pt_ct_11_x, pt_ct_11_y, pt_ct_12_x, pt_ct_12_y, pt_ct_11_x + 150, 0, 90, goc_ct_x, goc_ct_y, f_Hc_mui)

        Dim text_ha_co_ma As String
        ' Reduced plate text of the form -AxBxC. Arithmetic binds tighter than &, so each
        ' subtraction happens before concatenation. rong_ma 100, cao_ma 200 and day_ma 10 give
        ' -160x160x10.
        text_ha_co_ma = "-" & 2 * (f_rong_ma - 20) & "x" & f_cao_ma - 40 & "x" & f_day_ma
        Call AddTextSXC(pt_ct_13_x, pt_ct_13_y, text_ha_co_ma, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Dim text_ha_co_ma_1 As String
        ' Full plate text; the same inputs give -100x200x10.
        text_ha_co_ma_1 = "-" & f_rong_ma & "x" & f_cao_ma & "x" & f_day_ma
        Call AddTextSXC(pt_ct_14_x, pt_ct_14_y, text_ha_co_ma_1, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Call AddDim_edit_text(pt_ct_15_x, pt_ct_15_y, pt_ct_16_x, pt_ct_16_y, 0, pt_ct_15_y - 150, 0, goc_ct_x, goc_ct_y, f_cao_ma - 40)
        Call AddDim_edit_text(pt_ct_17_x, pt_ct_17_y, pt_ct_18_x, pt_ct_18_y, 0, pt_ct_17_y - 150, 0, goc_ct_x, goc_ct_y, f_Hc_than)
        ' Two stacked dimensions each show rong_ma - 20, and a wider one outside them shows 2 *
        ' rong_ma.
        Call AddDim_edit_text(pt_ct_19_x, pt_ct_19_y, pt_ct_20_x, pt_ct_20_y, pt_ct_19_x + 150, 0, 90, goc_ct_x, goc_ct_y, f_rong_ma - 20)
        Call AddDim_edit_text(pt_ct_20_x, pt_ct_20_y, pt_ct_21_x, pt_ct_21_y, pt_ct_20_x + 150, 0, 90, goc_ct_x, goc_ct_y, f_rong_ma - 20)
        Call AddDim_edit_text(pt_ct_22_x, pt_ct_22_y, pt_ct_23_x, pt_ct_23_y, pt_ct_22_x + 300, 0, 90, goc_ct_x, goc_ct_y, f_rong_ma * 2)

        Call AddTextSXC(pt_ct_24_x, pt_ct_24_y, f_text_than_1, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Call AddTextSXC(pt_ct_25_x, pt_ct_25_y, text_ha_co_ma, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Call AddTextSXC(pt_ct_26_x, pt_ct_26_y, text_ha_co_ma_1, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Call AddDim_edit_text(pt_ct_27_x, pt_ct_27_y, pt_ct_28_x, pt_ct_28_y, 0, pt_ct_27_y - 150, 0, goc_ct_x, goc_ct_y, f_cao_ma - 40)
        ' Inner and outer dimensions pair the reduced plate height cao_ma - 40 with the full
        ' cao_ma.
        Call AddDim_edit_text(pt_ct_29_x, pt_ct_29_y, pt_ct_30_x, pt_ct_30_y, 0, pt_ct_29_y - 300, 0, goc_ct_x, goc_ct_y, f_cao_ma)
        Call AddDim_edit_text(pt_ct_31_x, pt_ct_31_y, pt_ct_32_x, pt_ct_32_y, pt_ct_32_x + 150, 0, 90, goc_ct_x, goc_ct_y, f_cao_ma - 40)
        Call AddDim_edit_text(pt_ct_33_x, pt_ct_33_y, pt_ct_34_x, pt_ct_34_y, pt_ct_33_x + 300, 0, 90, goc_ct_x, goc_ct_y, f_cao_ma)

        Call AddTextSXC(pt_ct_35_x, pt_ct_35_y, "Lưới %%c" & f_FA_dai_than, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Dim ektay As Decimal
        ' Mesh cell size: section height less twice t_cao_thep less 10, split into 4 and rounded
        ' half to even. Hc_than 300 and t_cao_thep 25 give 240 / 4 = 60, shown as 60x60 and on
        ' four cell dimensions each way.
        ektay = Math.Round((f_Hc_than - 2 * t_cao_thep - 10) / 4, 0)
        Call AddTextSXC(pt_ct_36_x, pt_ct_36_y, ektay & "x" & ektay, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Call AddDim_edit_text(pt_ct_37_x, pt_ct_37_y, pt_ct_38_x, pt_ct_38_y, 0, pt_ct_37_y - 150, 0, goc_ct_x, goc_ct_y, ektay)
        Call AddDim_edit_text(pt_ct_38_x, pt_ct_38_y, pt_ct_39_x, pt_ct_39_y, 0, pt_ct_38_y - 150, 0, goc_ct_x, goc_ct_y, ektay)
        Call AddDim_edit_text(pt_ct_39_x, pt_ct_39_y, pt_ct_40_x, pt_ct_40_y, 0, pt_ct_38_y - 150, 0, goc_ct_x, goc_ct_y, ektay)
        Call AddDim_edit_text(pt_ct_40_x, pt_ct_40_y, pt_ct_41_x, pt_ct_41_y, 0, pt_ct_40_y - 150, 0, goc_ct_x, goc_ct_y, ektay)
        ' The overall mesh dimensions show Hc_than - 2 * t_cao_thep, which is 250 in the same
        ' example.
        Call AddDim_edit_text(pt_ct_42_x, pt_ct_42_y, pt_ct_43_x, pt_ct_43_y, 0, pt_ct_42_y - 300, 0, goc_ct_x, goc_ct_y, f_Hc_than - 2 * t_cao_thep)
        Call AddDim_edit_text(pt_ct_44_x, pt_ct_44_y, pt_ct_45_x, pt_ct_45_y, pt_ct_44_x + 150, 0, 90, goc_ct_x, goc_ct_y, ektay)
        Call AddDim_edit_text(pt_ct_45_x, pt_ct_45_y, pt_ct_46_x, pt_ct_46_y, pt_ct_45_x + 150, 0, 90, goc_ct_x, goc_ct_y, ektay)
        Call AddDim_edit_text(pt_ct_46_x, pt_ct_46_y, pt_ct_47_x, pt_ct_47_y, pt_ct_46_x + 150, 0, 90, goc_ct_x, goc_ct_y, ektay)
        Call AddDim_edit_text(pt_ct_47_x, pt_ct_47_y, pt_ct_48_x, pt_ct_48_y, pt_ct_47_x + 150, 0, 90, goc_ct_x, goc_ct_y, ektay)
        Call AddDim_edit_text(pt_ct_49_x, pt_ct_49_y, pt_ct_50_x, pt_ct_50_y, pt_ct_49_x + 300, 0, 90, goc_ct_x, goc_ct_y, f_Hc_than - 2 * t_cao_thep)

        Call AddTextSXC(pt_ct_51_x, pt_ct_51_y, "Mũi cọc %%c" & f_dkm, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Call AddTextSXC(pt_ct_52_x, pt_ct_52_y, f_text_mui_1, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Call AddTextSXC(pt_ct_57_x, pt_ct_57_y, "Đai xoắn %%c" & f_FA_dai_mui, caochu_MD, LA_TEXT, 0.7, 0, goc_ct_x, goc_ct_y, False)
        Call AddDim_edit_text(pt_ct_58_x, pt_ct_58_y, pt_ct_53_x, pt_ct_53_y, 0, pt_ct_58_y - 150, 0, goc_ct_x, goc_ct_y, " ")
        ' Point length dai_mui_coc and, one row lower, the rod length dai_thep_mui.
        Call AddDim_edit_text(pt_ct_53_x, pt_ct_53_y, pt_ct_54_x, pt_ct_54_y, 0, pt_ct_53_y - 150, 0, goc_ct_x, goc_ct_y, f_dai_mui_coc)
        Call AddDim_edit_text(pt_ct_55_x, pt_ct_55_y, pt_ct_56_x, pt_ct_56_y, 0, pt_ct_53_y - 300, 0, goc_ct_x, goc_ct_y, f_dai_thep_mui)

        Dim pt_k_tt_1_x As Decimal = 6670
        Dim pt_k_tt_1_y As Decimal = -600
        Dim pt_k_tt_2_x As Decimal = 6670
        Dim pt_k_tt_2_y As Decimal = -50
        ' A single vertical dimension at a fixed spot showing the body height.
        Call AddDim_edit_text(pt_k_tt_1_x, pt_k_tt_1_y, pt_k_tt_2_x, pt_k_tt_2_y, pt_k_tt_1_x - 150, 0, 90, goc_ct_x, goc_ct_y, f_Hc_than)

        'tieu de
        Dim tieude_x As Decimal = goc_ct_x + 3800 + 150
        Dim tieude_y As Decimal = goc_ct_y - 1713
        Call Insert_Block1(-150, 440, "TIEUDE.BTKD", tieude_x, tieude_y)

        ' Number of table rows: 7 for the tip alone, 12 when body rows 8 to 12 are added. The grid
        ' lines are sized from it, so it has to equal the highest row number used.
        Dim line_text As Decimal = 12
        If Not cCococThan.Checked Then
            line_text = 7
        Else
            line_text = 12
        End If
        ' Column dividers run from y = 90 down to the lower edge of the last row, which is -540
        ' for 7 rows and -990 for 12.
        Call Addline1(-150, 90, -150, -90 * (line_text - 1), LA_BT, tieude_x, tieude_y, Nothing)
        Call Addline1(0, 90, 0, -90 * (line_text - 1), LA_BT, tieude_x, tieude_y, Nothing)
        Call Addline1(100, 90, 100, -90 * (line_text - 1), LA_BT, tieude_x, tieude_y, Nothing)
        Call Addline1(705, 90, 705, -90 * (line_text - 1), LA_BT, tieude_x, tieude_y, Nothing)
        Call Addline1(830, 90, 830, -90 * (line_text - 1), LA_BT, tieude_x, tieude_y, Nothing)
        Call Addline1(1050, 90, 1050, -90 * (line_text - 1), LA_BT, tieude_x, tieude_y, Nothing)
        Call Addline1(1175, 90, 1175, -90 * (line_text - 1), LA_BT, tieude_x, tieude_y, Nothing)
        Call Addline1(1300, 90, 1300, -90 * (line_text - 1), LA_BT, tieude_x, tieude_y, Nothing)
        Call Addline1(1520, 90, 1520, -90 * (line_text - 1), LA_BT, tieude_x, tieude_y, Nothing)
        Call Addline1(1740, 90, 1740, -90 * (line_text - 1), LA_BT, tieude_x, tieude_y, Nothing)
        ' Row separators at y = 0, -90 and so on, down to the second-to-last row boundary. They
        ' are drawn only across columns 0 to 100 and 705 to 1740, so the spans from -150 to 0 and
        ' from 100 to 705 get none.
        For i As Decimal = 0 To line_text - 2
            Call Addline1(0, -90 * i, 100, -90 * i, LA_BT, tieude_x, tieude_y, Nothing)
            Call Addline1(705, -90 * i, 1740, -90 * i, LA_BT, tieude_x, tieude_y, Nothing)
        Next
        ' Closing bottom line across the whole table width.
        Call Addline1(-150, -90 * (line_text - 1), 1740, -90 * (line_text - 1), LA_BT, tieude_x, tieude_y, Nothing)

        ' Rows 1 to 7 are multiplied by the tip pile count and rows 8 to 12 by the body pile
        ' count.
        Dim tong_sl_coc_than As Decimal = f_sl_coc_than
        Dim tong_sl_coc_mui As Decimal = f_sl_coc_mui
        ' Heading text rotated 90 degrees in the leftmost column.
        Call AddTextSXC(-60, -210, "CỌC BTCT", 25, LA_TEXT, 0.7, 90, tieude_x, tieude_y, False)

        ' Tip bar length equals its drawn horizontal run, from the square's far edge at x =
        ' -dai_mui_coc - 50 to Lc_mui: 6000 + 500 + 50 = 6550.
        Dim tong_L_thep_cot_mui As Decimal = f_Lc_mui + f_dai_mui_coc + 50
        Dim fa_thep_mui As Decimal = f_FA_mui
        Dim sl_thep_mui As Decimal = f_SL_FA_mui
        Call TK_THEPMUI_COC(tieude_x, tieude_y, 1, tong_L_thep_cot_mui, fa_thep_mui, sl_thep_mui, tong_sl_coc_mui)

        ' Row 2 lists square stirrups whose side is Hc_mui - 2 * t_cao_thep, with the fixed 60
        ' passed as s_luoi_c.
        Dim l_luoi_c As Decimal = f_Hc_mui - 2 * t_cao_thep
        Dim with_luoi_c As Decimal = f_Hc_mui - 2 * t_cao_thep
        Dim s_luoi_c As Decimal = 60
        Dim fa_luoi_c As Decimal = f_FA_dai_mui
        ' The tip stirrup count is the number of lines drawn in the six tip groups, less the
        ' sheet count for the single mesh at the plate end. Row 9 below subtracts the sheet
        ' count for each of the body's two ends.
        Dim tong_L_luoi_c As Decimal = Math.Round(n_luoi_m1 + n_luoi_m2 + n_luoi_m3 + n_luoi_m4 + n_luoi_m5 + n_luoi_m6 + 1 - f_so_luoi_thep, 0)
        Call Add_TK_Type13_Ex_MD(tieude_x, tieude_y - 90, 2, l_luoi_c, with_luoi_c, s_luoi_c, fa_luoi_c, tong_L_luoi_c, tong_sl_coc_mui)

        ' Bars per direction are the inner size over 60 plus one, rounded half to even, and each
        ' bar is the inner size long, times two directions. Hc_mui 300 and t_cao_thep 30 give 240
        ' / 60 + 1 = 5 bars and 240 * 5 * 2 = 2400. The tip lists the sheet count once per pile.
        Dim tong_m_luoi_c_mui As Decimal = Math.Round((f_Hc_mui - 2 * t_cao_thep) / 60 + 1, 0)
        Dim tong_L_luoi_c_mui As Decimal = (f_Hc_mui - 2 * t_cao_thep) * tong_m_luoi_c_mui * 2
        Dim fa_luoi_c_mui As Decimal = f_FA_dai_mui
        Dim sl_luoi_c_mui As Decimal = f_so_luoi_thep * 1
        Call Add_TK_LUOI_COC(tieude_x, tieude_y - 180, 3, tong_L_luoi_c_mui, fa_luoi_c_mui, sl_luoi_c_mui, tong_sl_coc_mui)

        ' The hook bar is twice the section height plus 320, so Hc_mui 300 gives 920, with two per
        ' pile.
        Dim L_mc As Decimal = 2 * f_Hc_mui + 200 + 120
        Dim fa_mc As Decimal = f_dkmc
        Dim m_mc As Decimal = 2
        Call Add_TK_MOCCAU_COC(tieude_x, tieude_y - 270, 4, L_mc, fa_mc, m_mc, tong_sl_coc_mui)

        ' Row 5 lists one central rod per tip pile, with the drawn length dai_thep_mui and
        ' diameter dkm.
        Dim l_thep_dk_mui As Decimal = f_dai_thep_mui
        Dim fa_thep_dk_mui As Decimal = f_dkm
        Dim sl_thep_dk_mui As Decimal = 1
        Call Add_TK_Type1_Ex_MD(tieude_x, tieude_y - 360, 5, l_thep_dk_mui, fa_thep_dk_mui, sl_thep_dk_mui, tong_sl_coc_mui)

        ' Length of the wound steel: dai_mui_coc / 60 turns times 3 * Hc_mui per turn, rounded
        ' half to even. 500 and 300 give 500 / 60 * 900 = 7500.
        Dim tong_L_xoan As Decimal = Math.Round(f_dai_mui_coc / 60 * (f_Hc_mui * 3), 0)
        Dim fa_xoan As Decimal = f_FA_dai_mui
        Dim sl_xoan As Decimal = 1
        Call TK_XOAN_COC(tieude_x, tieude_y - 450, 6, tong_L_xoan, fa_xoan, sl_xoan, tong_sl_coc_mui)

        ' Row 7 plates use the full plate text and a length of 0. Each tip pile counts three when
        ' the body is drawn and one otherwise.
        Dim text_ban_ma As String = "-" & f_rong_ma & "x" & f_cao_ma & "x" & f_day_ma
        Dim l_ban_ma As Decimal = 0
        Dim sl_ban_ma As Integer = If(cCococThan.Checked, 3, 1)
        Call Add_TK_BANMA_COC(tieude_x, tieude_y - 540, 7, text_ban_ma, l_ban_ma, sl_ban_ma, tong_sl_coc_mui)

        ' Body rows 8 to 12 are added only with the body drawing, matching the 12-row grid above.
        If cCococThan.Checked = True Then
            Dim l_thep_than As Decimal = f_Lc_than
            Dim fa_thep_than As Decimal = f_FA_than
            Dim sl_thep_than As Decimal = f_SL_FA_than
            Call Add_TK_Type1_Ex_MD(tieude_x, tieude_y - 630, 8, l_thep_than, fa_thep_than, sl_thep_than, tong_sl_coc_than)

            ' Row 9 uses the same square stirrup rule as row 2, from the body height and the body
            ' stirrup diameter.
            Dim l_luoi_than As Decimal = f_Hc_than - 2 * t_cao_thep
            Dim with_luoi_than As Decimal = f_Hc_than - 2 * t_cao_thep
            Dim s_luoi_than As Decimal = 60
            Dim fa_luoi_than As Decimal = f_FA_dai_than
            ' The three body group counts less the sheet count, doubled for the two halves.
            ' Counts of 4, 5 and 6 with 4 sheets give (15 - 4) * 2 = 22.
            Dim tong_L_luoi_than As Decimal = Math.Round((n_luoi_t1 + n_luoi_t2 + n_luoi_t3 - f_so_luoi_thep) * 2, 0)
            Call Add_TK_Type13_Ex_MD(tieude_x, tieude_y - 720, 9, l_luoi_than, with_luoi_than, s_luoi_than, fa_luoi_than, tong_L_luoi_than, tong_sl_coc_than)

            ' Same mesh rule as row 3, from the body height, with the sheet count doubled for the
            ' body's two plate ends.
            Dim tong_m_luoi_than As Decimal = Math.Round((f_Hc_than - 2 * t_cao_thep) / 60 + 1, 0)
            Dim tong_L_luoi_c_than As Decimal = (f_Hc_than - 2 * t_cao_thep) * tong_m_luoi_than * 2
            Dim fa_luoi_c_than As Decimal = f_FA_dai_than
            Dim sl_luoi_c_than As Decimal = f_so_luoi_thep * 2
            Call Add_TK_LUOI_COC(tieude_x, tieude_y - 810, 10, tong_L_luoi_c_than, fa_luoi_c_than, sl_luoi_c_than, tong_sl_coc_than)

            ' Same hook rule as row 4, from the body height and the same hook diameter dkmc.
            Dim L_mc_than As Decimal = 2 * f_Hc_than + 200 + 120
            Dim fa_mc_than As Decimal = f_dkmc
            Dim m_mc_than As Decimal = 2
            Call Add_TK_MOCCAU_COC(tieude_x, tieude_y - 900, 11, L_mc_than, fa_mc_than, m_mc_than, tong_sl_coc_than)

            ' Joint plates are counted per body pile.
            Dim sl_ban_noi As Decimal = tong_sl_coc_than
            Dim text_ban_noi As String = "-" & f_rong_ma & "x" & f_cao_ma & "x" & f_day_ma
            Dim l_ban_noi As Decimal
            l_ban_noi = 0
            Dim m_ban_noi As Decimal = 4
            Call TK_BANNOI_COC(tieude_x, tieude_y - 990, 12, text_ban_noi, l_ban_noi, m_ban_noi, sl_ban_noi)
        End If
    End Sub

End Class
