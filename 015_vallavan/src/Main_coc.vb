' Turns the sizes typed into the form into a pile drawing: once the user picks a point, it draws a
' body segment elevation (only when cCococThan is checked), a tip segment elevation with its
' point, a detail sheet and a steel schedule. VE_COC reads every text box into Decimal locals.
' From them it works out outline corners, stirrup zone counts and spacings, and label strings. It
' then passes local coordinates plus an insertion point to drawing helpers such as Addline1,
' AddPL22, Ve_Line_Ar_x, AddDimSXC and the schedule writers. Each part gets its own origin,
' derived in turn from the picked point pt. The pick must come first, since pt and SYS_GET_OUT2
' are read right after ChonDiemChen returns, and the mark numbers on the labels have to stay in
' step with the schedule rows written at the end.
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Main_coc
    Inherits Form

    ''' <summary>
    ''' Draws the body segment at the picked point when cCococThan is checked, the tip segment 1500
    ''' below it, and the detail sheet 1600 below that. The steel table goes to the right of the
    ''' detail sheet. All sizes are read from the form's text boxes in drawing units.
    ''' </summary>
    Public Sub VE_COC()
        ' The form is hidden so the user can pick in the drawing.
        Me.Hide()

        ' Chọn vị trí đặt bản vẽ
        ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt bản vẽ cọc..."})
        ' When SYS_GET_OUT2 is set after the pick, the form comes back and nothing is drawn.
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        ' ban_thep is taken off the pile height throughout: Hc - 2 * ban_thep is the stirrup and
        ' mesh size, and Hc / 2 - ban_thep is the height where most leaders and labels sit.
        ' Because it is a Double, it turns any Decimal expression it joins into a Double.
        Dim ban_thep As Double = bv_thep()
        ' CDec parses with the current culture and throws on blank or non-numeric text. At this
        ' point the form is already hidden and nothing has been drawn.
        Dim sl_coc_than As Decimal = CDec(txt_sl_coc_than.Text)
        Dim sl_coc_mui As Decimal = CDec(txt_sl_coc_mui.Text)
        Dim Lc_than As Decimal = CDec(txt_Lc_than.Text)
        Dim Lc_mui As Decimal = CDec(txt_Lc_mui.Text)
        Dim Hc_than As Decimal = CDec(txt_Hc_than.Text)
        Dim Hc_mui As Decimal = CDec(txt_Hc_mui.Text)
        Dim FA_than As Decimal = CDec(txt_FA_than.Text)
        Dim FA_mui As Decimal = CDec(txt_FA_mui.Text)
        Dim SL_FA_than As Decimal = CDec(txt_SL_FA_than.Text)
        Dim SL_FA_mui As Decimal = CDec(txt_SL_FA_mui.Text)
        Dim FA_dai_than As Decimal = CDec(txt_FA_dai_than.Text)
        Dim FA_dai_mui As Decimal = CDec(txt_FA_dai_mui.Text)
        ' Thép đai sơ dọc
        Dim L1 As Decimal = CDec(txt_L1.Text)
        Dim A1 As Decimal = CDec(txt_A1.Text)
        Dim L2 As Decimal = CDec(txt_L2.Text)
        Dim A2 As Decimal = CDec(txt_A2.Text)
        Dim L3 As Decimal = CDec(txt_L3.Text)
        Dim A3 As Decimal = CDec(txt_A3.Text)
        ' In the outline, cao_ma is the end plate's height and rong_ma its length along the pile.
        ' day_ma only reaches the plate size strings, which read "-rong_ma x cao_ma x day_ma".
        Dim cao_ma As Decimal = CDec(txt_cao_ma.Text)
        Dim rong_ma As Decimal = CDec(txt_rong_ma.Text)
        Dim day_ma As Decimal = CDec(txt_day_ma.Text)
        ' dkm feeds both the tip label with mark 5 and schedule row 5.
        Dim dkm As Decimal = CDec(txt_dkm.Text)
        ' dai_thep_mui is the length of the tip bar line and of schedule row 5. dai_mui_coc is how
        ' far the point reaches left of the tip concrete at x = 0, and it also sets the spiral
        ' length in row 6.
        Dim dai_thep_mui As Decimal = CDec(txt_dai_thep_mui.Text)
        Dim dai_mui_coc As Decimal = CDec(txt_dai_mui_coc.Text)
        ' dkmc is the hook bar diameter used for both schedule rows 4 and 11.
        Dim dkmc As Decimal = CDec(txt_dkmc.Text)
        ' so_luoi_thep is the number of meshes at a plated end. Drawing uses a rounded copy, while
        ' the schedule rows use the typed value.
        Dim so_luoi_thep As Decimal = CDec(txt_so_luoi_thep.Text)

        'Khai báo
        Dim ban_mui As String
        Dim ban_than As String
        Dim dai_than As String
        Dim dai_than_A2 As String
        Dim dai_than_A3 As String
        Dim dai_mui_A1 As String
        Dim dai_mui_A2 As String
        Dim dai_mui_A3 As String

        ' ban_mui holds the body's bar count and diameter and ban_than holds the tip's, and labels
        ' 8 and 1 use them that way. %%c is the AutoCAD code for the diameter sign, so 4 bars of
        ' 16 give "4%%c16", shown as 4Ø16.
        ban_mui = SL_FA_than & "%%c" & FA_than
        ban_than = SL_FA_mui & "%%c" & FA_mui

        ' Stirrup labels give the diameter and then the pitch, so FA_dai_than = 6 and A1 = 50 give
        ' "%%c6a50".
        dai_than = "%%c" & FA_dai_than & "a" & A1
        dai_than_A2 = "%%c" & FA_dai_than & "a" & A2
        dai_than_A3 = "%%c" & FA_dai_than & "a" & A3
        dai_mui_A1 = "%%c" & FA_dai_mui & "a" & A1
        dai_mui_A2 = "%%c" & FA_dai_mui & "a" & A2
        dai_mui_A3 = "%%c" & FA_dai_mui & "a" & A3

        'Vẽ Cọc thân
        Dim A As Decimal = (Hc_than - cao_ma) / 2
        Dim B As Decimal = (Hc_mui - cao_ma) / 2

        ' The twelve body corners trace one closed outline, starting at the origin. The path goes
        ' along the left plate's bottom to rong_ma, down to -A, along the concrete to Lc_than -
        ' rong_ma, and back up to the right plate. It then rises to cao_ma, returns to the
        ' concrete, climbs to cao_ma + A, crosses to rong_ma, and drops back into the left plate.
        ' Each plate is a rong_ma by cao_ma rectangle.
        Dim x1_than As Decimal = 0
        Dim y1_than As Decimal = 0
        Dim x2_than As Decimal = rong_ma
        Dim y2_than As Decimal = 0
        Dim x3_than As Decimal = rong_ma
        Dim y3_than As Decimal = -A
        Dim x4_than As Decimal = Lc_than - rong_ma
        Dim y4_than As Decimal = y3_than
        Dim x5_than As Decimal = Lc_than - rong_ma
        Dim y5_than As Decimal = 0
        Dim x6_than As Decimal = Lc_than
        Dim y6_than As Decimal = 0
        Dim x7_than As Decimal = x6_than
        Dim y7_than As Decimal = cao_ma
        Dim x8_than As Decimal = x4_than
        Dim y8_than As Decimal = y7_than
        Dim x9_than As Decimal = x4_than
        Dim y9_than As Decimal = cao_ma + A
        Dim x10_than As Decimal = x2_than
        Dim y10_than As Decimal = y9_than
        Dim x11_than As Decimal = x10_than
        Dim y11_than As Decimal = y8_than
        Dim x12_than As Decimal = x1_than
        Dim y12_than As Decimal = y11_than
        ' Hooks sit 0.207 * Lc_than from each end, rounded to a whole unit, so Lc_than = 6000
        ' gives x = 1242 and 4758. Decimal times 0.207 is a Double, and Math.Round on a Double
        ' rounds halves to even.
        Dim x_moc1_than As Decimal = CDec(Math.Round(Lc_than * 0.207, 0))
        Dim y_moc1_than As Decimal = y1_than
        Dim x_moc2_than As Decimal = CDec(Lc_than - Math.Round(Lc_than * 0.207, 0))
        Dim y_moc2_than As Decimal = y1_than

        'Vẽ Cọc mũi
        Dim x1_mui As Decimal = -dai_mui_coc
        ' ban_thep is a Double, so any expression that includes it is Double and needs CDec to
        ' return to Decimal. The 50-unit square at the tip end, from y1 to y13, is centred on
        ' Hc_mui / 2 - ban_thep, the same line all tip labels sit on.
        Dim y1_mui As Decimal = CDec(Hc_mui / 2 - 25 - ban_thep)
        Dim x2_mui As Decimal = -dai_mui_coc - 50
        Dim y2_mui As Decimal = CDec(Hc_mui / 2 - 25 - ban_thep)
        Dim x3_mui As Decimal = 0
        Dim y3_mui As Decimal = 0
        Dim x4_mui As Decimal = 0
        ' B is the tip's counterpart of A, so Hc_mui = 300 and cao_ma = 200 again give 50 above
        ' and below the plate.
        Dim y4_mui As Decimal = -B
        ' The tip segment has a plate only at its far end. At x = 0 the outline narrows into the
        ' point drawn to the left.
        Dim x5_mui As Decimal = Lc_mui - rong_ma
        Dim y5_mui As Decimal = y4_mui
        Dim x6_mui As Decimal = Lc_mui - rong_ma
        Dim y6_mui As Decimal = 0
        Dim x7_mui As Decimal = Lc_mui
        Dim y7_mui As Decimal = 0
        Dim x8_mui As Decimal = x7_mui
        Dim y8_mui As Decimal = cao_ma
        Dim x9_mui As Decimal = x5_mui
        Dim y9_mui As Decimal = y8_mui
        Dim x10_mui As Decimal = x5_mui
        Dim y10_mui As Decimal = cao_ma + B
        Dim x11_mui As Decimal = x3_mui
        Dim y11_mui As Decimal = y10_mui
        Dim x12_mui As Decimal = x11_mui
        Dim y12_mui As Decimal = y9_mui
        Dim x13_mui As Decimal = -dai_mui_coc
        Dim y13_mui As Decimal = CDec(Hc_mui / 2 - 25 - ban_thep + 50)
        Dim x14_mui As Decimal = -dai_mui_coc - 50
        Dim y14_mui As Decimal = CDec(Hc_mui / 2 - 25 - ban_thep + 50)
        ' Tip hooks use the same 0.207 rule on Lc_mui, so Lc_mui = 4000 gives x = 828 and 3172.
        Dim x_moc1_mui As Decimal = CDec(Math.Round(Lc_mui * 0.207, 0))
        Dim y_moc1_mui As Decimal = y3_mui
        Dim x_moc2_mui As Decimal = CDec(Lc_mui - Math.Round(Lc_mui * 0.207, 0))
        Dim y_moc2_mui As Decimal = y3_mui

        ' CInt rounds to the nearest integer, with halves going to even. A zero A1, A2 or A3
        ' throws DivideByZeroException here, and a count that rounds to 0 makes the spacing
        ' division below throw. Example: L1 = 1000, rong_ma = 100 and A1 = 50 give 18 lines.
        Dim sl_lines_tdsd_L1 As Integer = CInt((L1 - rong_ma) / A1)
        ' Unlike the first zone, the L2 and L3 zones take nothing off for the plate. L2 = 1000 and
        ' A2 = 100 give 10 lines, and L3 = 1000 and A3 = 150 give 6.67, which rounds to 7.
        Dim sl_lines_tdsd_L2 As Integer = CInt(L2 / A2)
        Dim sl_lines_tdsd_L3 As Integer = CInt(L3 / A3)
        ' n_luoi is the rounded copy that drives the hatch count and the mesh spans.
        Dim n_luoi As Integer = CInt(so_luoi_thep)
        Dim n_hatch As Integer = 5
        ' The offset is negative, so hatch rows step downward by the inner height less 15: Hc_mui
        ' = 300 and ban_thep = 30 give -225. It is taken from the tip height and is also used for
        ' the body hatch.
        Dim kc_luoi As Decimal = CDec(-(Hc_mui - 2 * ban_thep - 15))

        ' Leaving this unchecked skips the whole body drawing and rows 8 to 12 of the table; the
        ' tip, the detail sheet and rows 1 to 7 are always drawn.
        If cCococThan.Checked Then
            ' The outline is drawn as twelve separate lines on LA_BT, and the last one returns to
            ' the first corner. All of them are offset by the picked point.
            Addline1(x1_than, y1_than, x2_than, y2_than, LA_BT, pt.X, pt.Y)
            Addline1(x2_than, y2_than, x3_than, y3_than, LA_BT, pt.X, pt.Y)
            Addline1(x3_than, y3_than, x4_than, y4_than, LA_BT, pt.X, pt.Y)
            Addline1(x4_than, y4_than, x5_than, y5_than, LA_BT, pt.X, pt.Y)
            Addline1(x5_than, y5_than, x6_than, y6_than, LA_BT, pt.X, pt.Y)
            Addline1(x6_than, y6_than, x7_than, y7_than, LA_BT, pt.X, pt.Y)
            Addline1(x7_than, y7_than, x8_than, y8_than, LA_BT, pt.X, pt.Y)
            Addline1(x8_than, y8_than, x9_than, y9_than, LA_BT, pt.X, pt.Y)
            Addline1(x9_than, y9_than, x10_than, y10_than, LA_BT, pt.X, pt.Y)
            Addline1(x10_than, y10_than, x11_than, y11_than, LA_BT, pt.X, pt.Y)
            Addline1(x11_than, y11_than, x12_than, y12_than, LA_BT, pt.X, pt.Y)
            Addline1(x12_than, y12_than, x1_than, y1_than, LA_BT, pt.X, pt.Y)
            ' AddPL22 and Ve_Line_Ar_x take Integers, so coordinates and the insertion point are
            ' rounded with CInt, halves to even. Addline1 keeps the Decimal values.
            AddPL22(CInt(x12_than), CInt(y12_than), CInt(x7_than), CInt(y7_than), LA_TC, 2, CInt(pt.X), CInt(pt.Y))
            AddPL22(CInt(x1_than), CInt(y1_than), CInt(x6_than), CInt(y6_than), LA_TC, 2, CInt(pt.X), CInt(pt.Y))

            ' vẽ thép đai sơ dọc
            Dim kc_tdsd_L1 As Integer = CInt((L1 - rong_ma) / sl_lines_tdsd_L1)
            ' The template line is the vertical at the left plate face, x = rong_ma, from y =
            ' cao_ma down to y = 0. The count and spacing follow it, and later zones start at the
            ' running sum of the earlier zone lengths.
            Ve_Line_Ar_x(CInt(x11_than), CInt(y11_than), CInt(x2_than), CInt(y2_than), LA_TD, 0, 0, sl_lines_tdsd_L1, kc_tdsd_L1, CInt(pt.X), CInt(pt.Y))
            Dim kc_tdsd_L2 As Integer = CInt(L2 / sl_lines_tdsd_L2)
            ' Body stirrup zones run end to end from the plate face at x = rong_ma: L1 - rong_ma,
            ' L2, L3, L3, L2, then L1 - rong_ma again. They are not scaled to Lc_than. They meet
            ' the far plate face only when Lc_than = 2 * (L1 + L2 + L3), for example 1000 + 1000 +
            ' 1000 for a 6000 body.
            Ve_Line_Ar_x(CInt(x11_than + L1 - rong_ma), CInt(y11_than), CInt(x2_than + L1 - rong_ma), CInt(y2_than), LA_TD, 0, 0, sl_lines_tdsd_L2, kc_tdsd_L2, CInt(pt.X), CInt(pt.Y))
            Dim kc_tdsd_L3 As Integer = CInt(L3 / sl_lines_tdsd_L3)
            Ve_Line_Ar_x(CInt(x11_than + L1 - rong_ma + L2), CInt(y11_than), CInt(x2_than + L1 - rong_ma + L2), CInt(y2_than), LA_TD, 0, 0, sl_lines_tdsd_L3, kc_tdsd_L3, CInt(pt.X), CInt(pt.Y))
            ' The mirrored zones recompute the same counts and spacings from L3, L2 and L1 under
            ' new names. Each of them therefore matches its partner in the first half: with the
            ' numbers above, 7 at 143, 10 at 100, and 18 at 50.
            Dim x_tdsd_L3 As Integer = CInt(L3 / A3)
            Dim x_tdsd_L3b As Integer = CInt(L3 / x_tdsd_L3)
            Ve_Line_Ar_x(CInt(x11_than + L1 - rong_ma + L2 + L3), CInt(y11_than), CInt(x2_than + L1 - rong_ma + L2 + L3), CInt(y2_than), LA_TD, 0, 0, x_tdsd_L3, x_tdsd_L3b, CInt(pt.X), CInt(pt.Y))
            Dim x_tdsd_L2 As Integer = CInt(L2 / A2)
            Dim x_tdsd_L2b As Integer = CInt(L2 / x_tdsd_L2)
            Ve_Line_Ar_x(CInt(x11_than + L1 - rong_ma + L2 + L3 + L3), CInt(y11_than), CInt(x2_than + L1 - rong_ma + L2 + L3 + L3), CInt(y2_than), LA_TD, 0, 0, x_tdsd_L2, x_tdsd_L2b, CInt(pt.X), CInt(pt.Y))
            Dim x_tdsd_L1 As Integer = CInt((L1 - rong_ma) / A1)
            Dim x_tdsd_L1b As Integer = CInt((L1 - rong_ma) / x_tdsd_L1)
            ' This last zone gets one more line than the matching first zone.
            Ve_Line_Ar_x(CInt(x11_than + L1 - rong_ma + L2 + L3 + L3 + L2), CInt(y11_than), CInt(x2_than + L1 - rong_ma + L2 + L3 + L3 + L2), CInt(y2_than), LA_TD, 0, 0, x_tdsd_L1 + 1, x_tdsd_L1b, CInt(pt.X), CInt(pt.Y))

            ' Hatch lưới thép
            Dim L_tmp As Decimal = kc_tdsd_L1 * (n_luoi - 1)
            ' Meshes are hatched at both body ends. The first starts 7.5 inside the left plate
            ' face and runs +L_tmp, and the second starts 7.5 inside the right plate face x8 and
            ' runs -L_tmp. Both start 7.5 below y = cao_ma, so rong_ma = 100 and cao_ma = 200 put
            ' the first at (107.5, 192.5).
            Hacth_Array2(x11_than + 7.5, y11_than - 7.5, 7.5, LA_TD, LA_TC, n_luoi, n_hatch, L_tmp, kc_luoi, pt.X, pt.Y)
            Hacth_Array2(x8_than - 7.5, y8_than - 7.5, 7.5, LA_TD, LA_TC, n_luoi, n_hatch, -L_tmp, kc_luoi, pt.X, pt.Y)
            ' The mesh leader goes on LA_KHAC at the label height, and its label is placed 1.5
            ' spacings in from the plate face.
            Addline1(x2_than, Hc_than / 2 - ban_thep, x2_than + L_tmp, Hc_than / 2 - ban_thep, LA_KHAC, pt.X, pt.Y)
            ' The mark passed with each label ("10" here) is the row number of the same item in
            ' the steel table below. For the body these are 7 plate, 8 main bars, 9 stirrups, 10
            ' mesh and 11 hooks; the tip uses 1 to 6. Renumber labels and table rows together.
            KHT_tren_phai_tuybien0(CInt(x2_than + kc_tdsd_L1 * 1.5), CInt(Hc_than / 2 - ban_thep), 0, LA_DIM, caochu_MD, "Lưới thép", "10", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_than / 2 - ban_thep), 300, CInt(pt.X), CInt(pt.Y))

            ' Móc cẩu
            KHT_tren_phai_tuybien0(CInt(x_moc1_than), CInt(Hc_than - ban_thep + 50), 0, LA_DIM, caochu_MD, "Móc cẩu", "11", caochu_MD, 0.7, LA_TEXT, 75, 300, CInt(pt.X), CInt(pt.Y))

            'Ve duong thep dai
            Addline1(Lc_than / 2 - kc_tdsd_L3, Hc_than / 2 - ban_thep, Lc_than / 2 + 2 * kc_tdsd_L3, Hc_than / 2 - ban_thep, LA_KHAC, pt.X, pt.Y)
            KHT_tren_trai_tuybien0(CInt(Lc_than / 2 + kc_tdsd_L3 * 0.5), CInt(Hc_than / 2 - ban_thep), 0, LA_DIM, caochu_MD, dai_than_A3, "9", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_than / 2 - ban_thep), 300, CInt(pt.X), CInt(pt.Y))

            ' The last zone starts at L1 + 2 * L2 + 2 * L3. With 1000 each that is 5000, so a
            ' spacing of 50 gives a leader from 5000 to 5300 and a label at 5175.
            Addline1(x11_than + L1 - rong_ma + L2 + L3 + L3 + L2, Hc_than / 2 - ban_thep, x11_than + L1 - rong_ma + L2 + L3 + L3 + L2 + 6 * x_tdsd_L1b, Hc_than / 2 - ban_thep, LA_KHAC, pt.X, pt.Y)
            KHT_tren_trai_tuybien0(CInt(x11_than + L1 - rong_ma + L2 + L3 + L3 + L2 + x_tdsd_L1b * 3.5), CInt(Hc_than / 2 - ban_thep), 0, LA_DIM, caochu_MD, dai_than, "9", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_than / 2 - ban_thep), 300, CInt(pt.X), CInt(pt.Y))

            ' Ve ban ma
            KHT_duoi_phai_0(CInt(x1_than + 0.5 * rong_ma), CInt(Hc_than / 2 - ban_thep), 0, LA_DIM, caochu_MD, "Bản mã", "7", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_than / 2), 300, CInt(pt.X), CInt(pt.Y))
            ' Ve thep chu
            KHT_duoi_phai_0(CInt(x11_than + L1 - rong_ma + L2 + 0.5 * kc_tdsd_L3), 0, 0, LA_DIM, caochu_MD, ban_mui, "8", caochu_MD, 0.7, LA_TEXT, CInt(150 + ban_thep), 250, CInt(pt.X), CInt(pt.Y))
            ' This second callout marks the opposite bar face and carries no text or mark.
            KHT_duoi_phai_0(CInt(x11_than + L1 - rong_ma + L2 + 0.5 * kc_tdsd_L3), CInt(Hc_than - 2 * ban_thep), 0, LA_DIM, caochu_MD, "", "", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_than - ban_thep), 250, CInt(pt.X), CInt(pt.Y))

            ' The mirrored L2 zone starts at L1 + L2 + 2 * L3 = 4000. Its leader covers the first
            ' to the fourth spacing (4100 to 4400), and the label sits at 2.5 spacings (4250).
            Addline1(x11_than + L1 - rong_ma + L2 + L3 + L3 + x_tdsd_L2b, Hc_than / 2 - ban_thep, x11_than + L1 - rong_ma + L2 + L3 + L3 + 4 * x_tdsd_L2b, Hc_than / 2 - ban_thep, LA_KHAC, pt.X, pt.Y)
            KHT_duoi_phai_0(CInt(x11_than + L1 - rong_ma + L2 + L3 + L3 + x_tdsd_L2b * 2.5), CInt(Hc_than / 2 - ban_thep), 0, LA_DIM, caochu_MD, dai_than_A2, "9", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_than / 2), 300, CInt(pt.X), CInt(pt.Y))

            ' Chèn khối móc cẩu
            If Hc_than <= 200 Then
                Insert_Block1(x_moc1_than, y_moc1_than, "moccau200", pt.X, pt.Y)
                Insert_Block1(x_moc2_than, y_moc2_than, "moccau200", pt.X, pt.Y)
            ElseIf Hc_than <= 250 Then
                Insert_Block1(x_moc1_than, y_moc1_than, "moccau250", pt.X, pt.Y)
                Insert_Block1(x_moc2_than, y_moc2_than, "moccau250", pt.X, pt.Y)
            ElseIf Hc_than <= 300 Then
                Insert_Block1(x_moc1_than, y_moc1_than, "moccau300", pt.X, pt.Y)
                Insert_Block1(x_moc2_than, y_moc2_than, "moccau300", pt.X, pt.Y)
            ElseIf Hc_than <= 350 Then
                Insert_Block1(x_moc1_than, y_moc1_than, "moccau350", pt.X, pt.Y)
                Insert_Block1(x_moc2_than, y_moc2_than, "moccau350", pt.X, pt.Y)
            ElseIf Hc_than <= 400 Then
                Insert_Block1(x_moc1_than, y_moc1_than, "moccau400", pt.X, pt.Y)
                Insert_Block1(x_moc2_than, y_moc2_than, "moccau400", pt.X, pt.Y)
            End If

            ' Dimension rows hang off these two levels. Hc_than = 300 and ban_thep = 30 put the
            ' top chain's points at 420 with its line at 570. The bottom chain's points sit at
            ' -205 with lines at -355, and the overall line sits at -505.
            Dim H_1 As Decimal = CDec(Hc_than - ban_thep)
            Dim H_1tt As Decimal = CDec(-ban_thep)
            'Dim than coc
            AddDimSXC(x1_than, H_1 + 150, x_moc1_than, H_1 + 150, 0, H_1 + 150 + 150, 0, pt.X, pt.Y, 0)
            AddDimSXC(x_moc1_than, H_1 + 150, x_moc2_than, H_1 + 150, 0, H_1 + 150 + 150, 0, pt.X, pt.Y, 0)
            AddDimSXC(x_moc2_than, H_1 + 150, x7_than, H_1 + 150, 0, H_1 + 150 + 150, 0, pt.X, pt.Y, 0)
            ' The bottom chain gives the left plate, the concrete between the plates and the right
            ' plate, and a second row below gives the whole length.
            AddDimSXC(x1_than, H_1tt - 175, x2_than, H_1tt - 175, 0, H_1tt - 175 - 150, 0, pt.X, pt.Y, 0)
            AddDimSXC(x2_than, H_1tt - 175, x5_than, H_1tt - 175, 0, H_1tt - 175 - 150, 0, pt.X, pt.Y, 0)
            AddDimSXC(x5_than, H_1tt - 175, x6_than, H_1tt - 175, 0, H_1tt - 175 - 150, 0, pt.X, pt.Y, 0)
            AddDimSXC(x1_than, H_1tt - 175, x6_than, H_1tt - 175, 0, H_1tt - 175 - 150 - 150, 0, pt.X, pt.Y, 0)
            ' The left dimension spans the full concrete height from -A to cao_ma + A, 50 outside
            ' the pile end. The right one gives only the plate height from 0 to cao_ma.
            AddDimSXC(x1_than - 50, y3_than, x1_than - 50, y10_than, x1_than - 50 - 150, 0, 90, pt.X, pt.Y, 0)
            AddDimSXC(x6_than + 50, y6_than, x7_than + 50, y7_than, x6_than + 50 + 150, 0, 90, pt.X, pt.Y, 0)

            ' %%u turns on underlining in AutoCAD text. The title is placed 700 below the pile and
            ' 300 left of mid-length, at 1.5 times the normal text height.
            AddTextSXC(x1_than + Lc_than / 2 - 300, y1_than - 700, "%%uĐOẠN CỌC THÂN", 1.5 * caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
            ' Section mark "2" is placed above and below the body at mid-length; the tip uses "1".
            AddPL22(CInt(Lc_than / 2), CInt(y10_than + 25), CInt(Lc_than / 2), CInt(y10_than + 100), LA_MC, 5, CInt(pt.X), CInt(pt.Y))
            AddTextSXC(Lc_than / 2 + 15, y10_than + 25, "2", caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
            AddPL22(CInt(Lc_than / 2), CInt(y3_than - 50), CInt(Lc_than / 2), CInt(y3_than - 125), LA_MC, 5, CInt(pt.X), CInt(pt.Y))
            AddTextSXC(Lc_than / 2 + 15, y3_than - 125, "2", caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
        End If

        ' Cọc mũi, phía dưới
        Dim x0_mui As Decimal = CDec(pt.X)
        Dim y0_mui As Decimal = CDec(pt.Y - 1500)

        ' The tip outline is one closed loop. Two sloped edges join the concrete corners at x = 0
        ' to the square, and the last three lines close the square's top, left and right sides.
        Addline1(x2_mui, y2_mui, x1_mui, y1_mui, LA_BT, x0_mui, y0_mui)
        Addline1(x1_mui, y1_mui, x4_mui, y4_mui, LA_BT, x0_mui, y0_mui)
        Addline1(x4_mui, y4_mui, x5_mui, y5_mui, LA_BT, x0_mui, y0_mui)
        Addline1(x5_mui, y5_mui, x6_mui, y6_mui, LA_BT, x0_mui, y0_mui)
        Addline1(x6_mui, y6_mui, x7_mui, y7_mui, LA_BT, x0_mui, y0_mui)
        Addline1(x7_mui, y7_mui, x8_mui, y8_mui, LA_BT, x0_mui, y0_mui)
        Addline1(x8_mui, y8_mui, x9_mui, y9_mui, LA_BT, x0_mui, y0_mui)
        Addline1(x9_mui, y9_mui, x10_mui, y10_mui, LA_BT, x0_mui, y0_mui)
        Addline1(x10_mui, y10_mui, x11_mui, y11_mui, LA_BT, x0_mui, y0_mui)
        Addline1(x11_mui, y11_mui, x13_mui, y13_mui, LA_BT, x0_mui, y0_mui)
        Addline1(x13_mui, y13_mui, x14_mui, y14_mui, LA_BT, x0_mui, y0_mui)
        Addline1(x2_mui, y2_mui, x14_mui, y14_mui, LA_BT, x0_mui, y0_mui)
        Addline1(x1_mui, y1_mui, x13_mui, y13_mui, LA_BT, x0_mui, y0_mui)

        ' At the tip square the bars move 20 inward, so the top and bottom bars run inside the
        ' square.
        AddPL22(CInt(x14_mui), CInt(y14_mui - 20), CInt(x13_mui), CInt(y13_mui - 20), LA_TC, 2, CInt(x0_mui), CInt(y0_mui))
        AddPL22(CInt(x13_mui), CInt(y13_mui - 20), CInt(x12_mui), CInt(y12_mui), LA_TC, 2, CInt(x0_mui), CInt(y0_mui))
        AddPL22(CInt(x12_mui), CInt(y12_mui), CInt(x8_mui), CInt(y8_mui), LA_TC, 2, CInt(x0_mui), CInt(y0_mui))
        AddPL22(CInt(x2_mui), CInt(y2_mui + 20), CInt(x1_mui), CInt(y1_mui + 20), LA_TC, 2, CInt(x0_mui), CInt(y0_mui))
        AddPL22(CInt(x1_mui), CInt(y1_mui + 20), CInt(x3_mui), CInt(y3_mui), LA_TC, 2, CInt(x0_mui), CInt(y0_mui))
        AddPL22(CInt(x3_mui), CInt(y3_mui), CInt(x7_mui), CInt(y7_mui), LA_TC, 2, CInt(x0_mui), CInt(y0_mui))

        ' This width-5 line on LA_MC runs along the square's centre, starting 50 left of the
        ' square and dai_thep_mui long. Schedule row 5 lists a bar of the same length with
        ' diameter dkm.
        AddPL22(CInt(x2_mui - 50), CInt(y2_mui + 25), CInt(x2_mui - 50 + dai_thep_mui), CInt(y2_mui + 25), LA_MC, 5, CInt(x0_mui), CInt(y0_mui))

        ' Thép đai cọc mũi
        Dim FA1_m As Decimal = Lc_mui / 6
        Dim FA2_m As Decimal = Lc_mui / 6
        Dim FA3_m As Decimal = Lc_mui / 6

        ' Count, then spacing from the rounded count, as for the body: 1000 / 50 gives 20 lines at
        ' 50, and 1000 / 150 gives 7 lines at 143.
        Dim SL1_m As Integer = CInt(FA1_m / A1)
        ' A count that rounds to 0 makes this division throw.
        Dim SL1b_m As Integer = CInt(FA1_m / SL1_m)
        ' The template line is the vertical at x = 0 from y = cao_ma to 0. Each later zone starts
        ' at the running sum of the zone lengths before it.
        Ve_Line_Ar_x(CInt(x12_mui), CInt(y12_mui), CInt(x3_mui), CInt(y3_mui), LA_TD, 0, 0, SL1_m, SL1b_m, CInt(x0_mui), CInt(y0_mui))
        Dim SL2_m As Integer = CInt(FA2_m / A2)
        Dim SL2b_m As Integer = CInt(FA2_m / SL2_m)
        Ve_Line_Ar_x(CInt(x12_mui + FA1_m), CInt(y12_mui), CInt(x3_mui + FA1_m), CInt(y3_mui), LA_TD, 0, 0, SL2_m, SL2b_m, CInt(x0_mui), CInt(y0_mui))
        Dim SL3_m As Integer = CInt(FA3_m / A3)
        Dim SL3b_m As Integer = CInt(FA3_m / SL3_m)
        Ve_Line_Ar_x(CInt(x12_mui + FA1_m + FA2_m), CInt(y12_mui), CInt(x3_mui + FA1_m + FA2_m), CInt(y3_mui), LA_TD, 0, 0, SL3_m, SL3b_m, CInt(x0_mui), CInt(y0_mui))
        Dim SL4_m As Integer = CInt(FA3_m / A3)
        Dim SL4b_m As Integer = CInt(FA3_m / SL4_m)
        Ve_Line_Ar_x(CInt(x12_mui + FA1_m + FA2_m + FA3_m), CInt(y12_mui), CInt(x3_mui + FA1_m + FA2_m + FA3_m), CInt(y3_mui), LA_TD, 0, 0, SL4_m, SL4b_m, CInt(x0_mui), CInt(y0_mui))
        Dim SL5_m As Integer = CInt(FA2_m / A2)
        Dim SL5b_m As Integer = CInt(FA2_m / SL5_m)
        Ve_Line_Ar_x(CInt(x12_mui + FA1_m + FA2_m + FA3_m + FA3_m), CInt(y12_mui), CInt(x3_mui + FA1_m + FA2_m + FA3_m + FA3_m), CInt(y3_mui), LA_TD, 0, 0, SL5_m, SL5b_m, CInt(x0_mui), CInt(y0_mui))
        ' The last tip zone is shortened by rong_ma for the plate and gets one extra line.
        Dim SL6_m As Integer = CInt((FA1_m - rong_ma) / A1)
        ' Lc_mui = 6000, rong_ma = 100 and A1 = 50 give SL6_m = 18, a spacing of 50, and 19 lines.
        Dim SL6b_m As Integer = CInt((FA1_m - rong_ma) / SL6_m)
        Ve_Line_Ar_x(CInt(x12_mui + FA1_m + FA2_m + FA3_m + FA3_m + FA2_m), CInt(y12_mui), CInt(x3_mui + FA1_m + FA2_m + FA3_m + FA3_m + FA2_m), CInt(y3_mui), LA_TD, 0, 0, SL6_m + 1, SL6b_m, CInt(x0_mui), CInt(y0_mui))

        ' Ve duong Hatch
        Dim dai_tmui As Decimal = SL1b_m * (n_luoi - 1)
        ' The tip has a plate only at its far end, so only one mesh hatch is drawn there. It
        ' starts 7.5 inside the plate face x9 and runs back toward the point, for example from
        ' (5892.5, 192.5) when Lc_mui = 6000.
        Hacth_Array2(x9_mui - 7.5, y9_mui - 7.5, 7.5, LA_TD, LA_TC, n_luoi, n_hatch, -dai_tmui, kc_luoi, x0_mui, y0_mui)
        ' The spiral label points at the middle of the point, halfway between x = 0 and x1_mui,
        ' with a 600 leader size.
        KHT_tren_phai_tuybien0(CInt(x3_mui - dai_mui_coc / 2), CInt(Hc_mui / 2 - ban_thep), 0, LA_DIM, caochu_MD, "Thép xoắn đầu cọc", "6", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_mui / 2 - ban_thep), 600, CInt(x0_mui), CInt(y0_mui))
        ' The tip mesh leader runs n_luoi spacings back from the plate face, with the label at its
        ' midpoint. Five meshes at 50 with the face at 5900 give 5650 to 5900 and a label at 5775.
        Addline1(x6_mui - n_luoi * SL1b_m, Hc_mui / 2 - ban_thep, x6_mui, Hc_mui / 2 - ban_thep, LA_KHAC, x0_mui, y0_mui)
        KHT_tren_phai_tuybien0(CInt(x6_mui - SL1b_m * n_luoi / 2), CInt(Hc_mui / 2 - ban_thep), 0, LA_DIM, caochu_MD, "Lưới thép", "3", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_mui / 2 - ban_thep), 300, CInt(x0_mui), CInt(y0_mui))

        'Ve hop moc cau
        KHT_tren_phai_tuybien0(CInt(x_moc1_mui), CInt(Hc_mui - ban_thep + 50), 0, LA_DIM, caochu_MD, "Móc cẩu", "4", caochu_MD, 0.7, LA_TEXT, 75, 300, CInt(x0_mui), CInt(y0_mui))

        'Ve duong thep dai mui
        Addline1(Lc_mui / 2 - SL3b_m, Hc_mui / 2 - ban_thep, Lc_mui / 2 + 2 * SL3b_m, Hc_mui / 2 - ban_thep, LA_KHAC, x0_mui, y0_mui)
        KHT_tren_trai_tuybien0(CInt(Lc_mui / 2 + SL3b_m * 0.5), CInt(Hc_mui / 2 - ban_thep), 0, LA_DIM, caochu_MD, dai_mui_A3, "2", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_mui / 2 - ban_thep), 300, CInt(x0_mui), CInt(y0_mui))

        ' The last tip zone starts at five sixths of Lc_mui, so 5000 for 6000. Six spacings of 50
        ' give a leader to 5300 and a label at 5175.
        Addline1(x12_mui + FA1_m + FA2_m + FA3_m + FA3_m + FA2_m, Hc_mui / 2 - ban_thep, x12_mui + FA1_m + FA2_m + FA3_m + FA3_m + FA2_m + 6 * SL6b_m, Hc_mui / 2 - ban_thep, LA_KHAC, x0_mui, y0_mui)
        KHT_tren_trai_tuybien0(CInt(x12_mui + FA1_m + FA2_m + FA3_m + FA3_m + FA2_m + SL6b_m * 3.5), CInt(Hc_mui / 2 - ban_thep), 0, LA_DIM, caochu_MD, dai_mui_A1, "2", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_mui / 2 - ban_thep), 300, CInt(x0_mui), CInt(y0_mui))

        ' The point label carries the tip bar diameter dkm and mark 5.
        KHT_duoi_phai_0(CInt(x1_mui + 0.5 * rong_ma), CInt(Hc_mui / 2 - ban_thep), 0, LA_DIM, caochu_MD, "Mũi cọc %%c" & dkm, "5", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_mui / 2), 400, CInt(x0_mui), CInt(y0_mui))

        'Ve thep chu mui
        KHT_duoi_phai_0(CInt(x12_mui + FA1_m + FA2_m + 0.5 * SL3b_m), 0, 0, LA_DIM, caochu_MD, ban_than, "1", caochu_MD, 0.7, LA_TEXT, CInt(150 + ban_thep), 250, CInt(x0_mui), CInt(y0_mui))
        KHT_duoi_phai_0(CInt(x12_mui + FA1_m + FA2_m + 0.5 * SL3b_m), CInt(Hc_mui - 2 * ban_thep), 0, LA_DIM, caochu_MD, "", "", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_mui - ban_thep), 250, CInt(x0_mui), CInt(y0_mui))

        ' The fifth tip zone starts at 4000 for Lc_mui = 6000. Its leader covers the first to the
        ' fourth spacing, and the label sits at 2.5 spacings.
        Addline1(x12_mui + FA1_m + FA2_m + FA3_m + FA3_m + SL5b_m, Hc_mui / 2 - ban_thep, x12_mui + FA1_m + FA2_m + FA3_m + FA3_m + 4 * SL5b_m, Hc_mui / 2 - ban_thep, LA_KHAC, x0_mui, y0_mui)
        KHT_duoi_phai_0(CInt(x12_mui + FA1_m + FA2_m + FA3_m + FA3_m + SL5b_m * 2.5), CInt(Hc_mui / 2 - ban_thep), 0, LA_DIM, caochu_MD, dai_mui_A2, "2", caochu_MD, 0.7, LA_TEXT, CInt(150 + Hc_mui / 2), 300, CInt(x0_mui), CInt(y0_mui))

        ' Chèn khối móc cẩu
        If Hc_mui <= 200 Then
            Insert_Block1(x_moc1_mui, y_moc1_mui, "moccau200", x0_mui, y0_mui)
            Insert_Block1(x_moc2_mui, y_moc2_mui, "moccau200", x0_mui, y0_mui)
        ElseIf Hc_mui <= 250 Then
            Insert_Block1(x_moc1_mui, y_moc1_mui, "moccau250", x0_mui, y0_mui)
            Insert_Block1(x_moc2_mui, y_moc2_mui, "moccau250", x0_mui, y0_mui)
        ElseIf Hc_mui <= 300 Then
            Insert_Block1(x_moc1_mui, y_moc1_mui, "moccau300", x0_mui, y0_mui)
            Insert_Block1(x_moc2_mui, y_moc2_mui, "moccau300", x0_mui, y0_mui)
        ElseIf Hc_mui <= 350 Then
            Insert_Block1(x_moc1_mui, y_moc1_mui, "moccau350", x0_mui, y0_mui)
            Insert_Block1(x_moc2_mui, y_moc2_mui, "moccau350", x0_mui, y0_mui)
        ElseIf Hc_mui <= 400 Then
            Insert_Block1(x_moc1_mui, y_moc1_mui, "moccau400", x0_mui, y0_mui)
            Insert_Block1(x_moc2_mui, y_moc2_mui, "moccau400", x0_mui, y0_mui)
        End If

        ' The tip dimensions sit at the same offsets as the body's, measured from Hc_mui and
        ' ban_thep.
        Dim H_2 As Decimal = CDec(Hc_mui - ban_thep)
        Dim H_2tt As Decimal = CDec(-ban_thep)
        'Dim mui coc
        AddDimSXC(x3_mui, H_2 + 150, x_moc1_mui, H_2 + 150, 0, H_2 + 150 + 150, 0, x0_mui, y0_mui, 0)
        AddDimSXC(x_moc1_mui, H_2 + 150, x_moc2_mui, H_2 + 150, 0, H_2 + 150 + 150, 0, x0_mui, y0_mui, 0)
        AddDimSXC(x_moc2_mui, H_2 + 150, x8_mui, H_2 + 150, 0, H_2 + 150 + 150, 0, x0_mui, y0_mui, 0)
        ' The bottom chain gives the point length dai_mui_coc, the concrete up to the plate and
        ' the plate itself. The overall row starts at x = 0, so it leaves out the point.
        AddDimSXC(x1_mui, H_2tt - 175, x3_mui, H_2tt - 175, 0, H_2tt - 175 - 150, 0, x0_mui, y0_mui, 0)
        AddDimSXC(x3_mui, H_2tt - 175, x6_mui, H_2tt - 175, 0, H_2tt - 175 - 150, 0, x0_mui, y0_mui, 0)
        AddDimSXC(x6_mui, H_2tt - 175, x7_mui, H_2tt - 175, 0, H_2tt - 175 - 150, 0, x0_mui, y0_mui, 0)
        AddDimSXC(x3_mui, H_2tt - 175, x7_mui, H_2tt - 175, 0, H_2tt - 175 - 150 - 150, 0, x0_mui, y0_mui, 0)
        ' The left dimension stands 50 left of the point tip, not 50 left of the concrete end, and
        ' spans the full tip height from -B to cao_ma + B.
        AddDimSXC(x1_mui - 50, y4_mui, x1_mui - 50, y11_mui, x1_mui - 50 - 150, 0, 90, x0_mui, y0_mui, 0)
        AddDimSXC(x7_mui + 50, y7_mui, x8_mui + 50, y8_mui, x7_mui + 50 + 150, 0, 90, x0_mui, y0_mui, 0)

        ' The tip title and the section marks mirror the body's, with section number 1.
        AddTextSXC(x3_mui + Lc_mui / 2 - 300, y3_mui - 700, "%%uĐOẠN CỌC MŨI", 1.5 * caochu_MD, LA_TEXT, 0.7, 0, x0_mui, y0_mui, False)
        AddPL22(CInt(Lc_mui / 2), CInt(y11_mui + 25), CInt(Lc_mui / 2), CInt(y11_mui + 100), LA_MC, 5, CInt(x0_mui), CInt(y0_mui))
        AddTextSXC(Lc_mui / 2 + 15, y11_mui + 25, "1", caochu_MD, LA_TEXT, 0.7, 0, x0_mui, y0_mui, False)
        AddPL22(CInt(Lc_mui / 2), CInt(y4_mui - 50), CInt(Lc_mui / 2), CInt(y4_mui - 125), LA_MC, 5, CInt(x0_mui), CInt(y0_mui))
        AddTextSXC(Lc_mui / 2 + 15, y4_mui - 125, "1", caochu_MD, LA_TEXT, 0.7, 0, x0_mui, y0_mui, False)

        ' Bảng chi tiết
        Dim x_ct As Decimal = x0_mui
        Dim y_ct As Decimal = y0_mui - 1600

        ' All 58 point pairs are fixed offsets from x_ct and y_ct, the point where the
        ' CHI_TIET_COC block is inserted. None of them depends on the typed sizes, so texts and
        ' dimensions keep the same places whatever is entered.
        Dim x_ct1 As Decimal = -230
        Dim y_ct1 As Decimal = 170
        Dim x_ct2 As Decimal = -230
        Dim y_ct2 As Decimal = -280
        Dim x_ct3 As Decimal = 0
        Dim y_ct3 As Decimal = -700
        Dim x_ct4 As Decimal = 600
        Dim y_ct4 As Decimal = -700
        Dim x_ct5 As Decimal = 700
        Dim y_ct5 As Decimal = -600
        Dim x_ct6 As Decimal = 700
        Dim y_ct6 As Decimal = 0
        Dim x_ct7 As Decimal = 1370
        Dim y_ct7 As Decimal = 170
        Dim x_ct8 As Decimal = 1370
        Dim y_ct8 As Decimal = -280
        Dim x_ct9 As Decimal = 1600
        Dim y_ct9 As Decimal = -700
        Dim x_ct10 As Decimal = 2200
        Dim y_ct10 As Decimal = -700
        Dim x_ct11 As Decimal = 2300
        Dim y_ct11 As Decimal = -600
        Dim x_ct12 As Decimal = 2300
        Dim y_ct12 As Decimal = 0
        Dim x_ct13 As Decimal = 2740
        Dim y_ct13 As Decimal = -75
        Dim x_ct14 As Decimal = 2740
        Dim y_ct14 As Decimal = -720
        Dim x_ct15 As Decimal = 3280
        Dim y_ct15 As Decimal = -545
        Dim x_ct16 As Decimal = 3720
        Dim y_ct16 As Decimal = -545
        Dim x_ct17 As Decimal = 3200
        Dim y_ct17 As Decimal = -900
        Dim x_ct18 As Decimal = 3800
        Dim y_ct18 As Decimal = -900
        Dim x_ct19 As Decimal = 3980
        Dim y_ct19 As Decimal = -460
        Dim x_ct20 As Decimal = 3980
        Dim y_ct20 As Decimal = -300
        Dim x_ct21 As Decimal = 3980
        Dim y_ct21 As Decimal = -140
        Dim x_ct22 As Decimal = 3980
        Dim y_ct22 As Decimal = -100
        Dim x_ct23 As Decimal = 3980
        Dim y_ct23 As Decimal = -500
        Dim x_ct24 As Decimal = 4669
        Dim y_ct24 As Decimal = 155
        Dim x_ct25 As Decimal = 4669
        Dim y_ct25 As Decimal = -260
        Dim x_ct26 As Decimal = 4669
        Dim y_ct26 As Decimal = -720
        Dim x_ct27 As Decimal = 5147
        Dim y_ct27 As Decimal = -705
        Dim x_ct28 As Decimal = 5527
        Dim y_ct28 As Decimal = -705
        Dim x_ct29 As Decimal = 5087
        Dim y_ct29 As Decimal = -705
        Dim x_ct30 As Decimal = 5605
        Dim y_ct30 As Decimal = -705
        Dim x_ct31 As Decimal = 5733
        Dim y_ct31 As Decimal = -119
        Dim x_ct32 As Decimal = 5733
        Dim y_ct32 As Decimal = -499
        Dim x_ct33 As Decimal = 5733
        Dim y_ct33 As Decimal = -559
        Dim x_ct34 As Decimal = 5733
        Dim y_ct34 As Decimal = -59
        Dim x_ct35 As Decimal = -300
        Dim y_ct35 As Decimal = -1873
        Dim x_ct36 As Decimal = -300
        Dim y_ct36 As Decimal = -2009
        Dim x_ct37 As Decimal = 0
        Dim y_ct37 As Decimal = -2273
        Dim x_ct38 As Decimal = 120
        Dim y_ct38 As Decimal = -2273
        Dim x_ct39 As Decimal = 240
        Dim y_ct39 As Decimal = -2273
        Dim x_ct40 As Decimal = 360
        Dim y_ct40 As Decimal = -2273
        Dim x_ct41 As Decimal = 480
        Dim y_ct41 As Decimal = -2273
        Dim x_ct42 As Decimal = -10
        Dim y_ct42 As Decimal = -2273
        Dim x_ct43 As Decimal = 490
        Dim y_ct43 As Decimal = -2273
        Dim x_ct44 As Decimal = 550
        Dim y_ct44 As Decimal = -2203
        Dim x_ct45 As Decimal = 550
        Dim y_ct45 As Decimal = -2083
        Dim x_ct46 As Decimal = 550
        Dim y_ct46 As Decimal = -1963
        Dim x_ct47 As Decimal = 550
        Dim y_ct47 As Decimal = -1843
        Dim x_ct48 As Decimal = 550
        Dim y_ct48 As Decimal = -1723
        Dim x_ct49 As Decimal = 550
        Dim y_ct49 As Decimal = -1713
        Dim x_ct50 As Decimal = 550
        Dim y_ct50 As Decimal = -2213
        Dim x_ct51 As Decimal = 1497
        Dim y_ct51 As Decimal = -1578
        Dim x_ct52 As Decimal = 1472
        Dim y_ct52 As Decimal = -2323
        Dim x_ct53 As Decimal = 2156
        Dim y_ct53 As Decimal = -2395
        Dim x_ct54 As Decimal = 2756
        Dim y_ct54 As Decimal = -2395
        Dim x_ct55 As Decimal = 1436
        Dim y_ct55 As Decimal = -2395
        Dim x_ct56 As Decimal = 2956
        Dim y_ct56 As Decimal = -2395
        Dim x_ct57 As Decimal = 2311
        Dim y_ct57 As Decimal = -1571
        Dim x_ct58 As Decimal = 1436
        Dim y_ct58 As Decimal = -2395

        ' The block goes in at the detail origin, and the texts beside it are the bar and stirrup
        ' strings built earlier: body strings at points 1 and 2, tip strings at points 7 and 8.
        Insert_Block1(0, 0, "CHI_TIET_COC", x_ct, y_ct)
        AddTextSXC(x_ct1, y_ct1, ban_mui, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        AddTextSXC(x_ct2, y_ct2, dai_than_A3, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        ' Each dimension here is given text built from the typed sizes. Its points come from the
        ' fixed offsets, so the shown number and the drawn distance can differ.
        AddDim_edit_text(CInt(x_ct3), CInt(y_ct3), CInt(x_ct4), CInt(y_ct4), 0, CInt(y_ct3 - 150), 0, CInt(x_ct), CInt(y_ct), CStr(Hc_than))
        AddDim_edit_text(CInt(x_ct5), CInt(y_ct5), CInt(x_ct6), CInt(y_ct6), CInt(x_ct6 + 150), 0, 90, CInt(x_ct), CInt(y_ct), CStr(Hc_than))
        AddTextSXC(x_ct7, y_ct7, ban_than, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        AddTextSXC(x_ct8, y_ct8, dai_mui_A3, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        AddDim_edit_text(CInt(x_ct9), CInt(y_ct9), CInt(x_ct10), CInt(y_ct10), 0, CInt(y_ct9 - 150), 0, CInt(x_ct), CInt(y_ct), CStr(Hc_mui))
        AddDim_edit_text(CInt(x_ct11), CInt(y_ct11), CInt(x_ct12), CInt(y_ct12), CInt(x_ct11 + 150), 0, 90, CInt(x_ct), CInt(y_ct), CStr(Hc_mui))

        ' Bản mã
        Dim ch_cl_tdsd As String = "-" & CStr(2 * (rong_ma - 20)) & "x" & CStr(cao_ma - 40) & "x" & CStr(day_ma)
        AddTextSXC(x_ct13, y_ct13, ch_cl_tdsd, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        ' The same inputs give "-100x200x10", the plate size also used in schedule rows 7 and 12.
        Dim ch_cl_c3 As String = "-" & rong_ma & "x" & cao_ma & "x" & day_ma
        AddTextSXC(x_ct14, y_ct14, ch_cl_c3, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        AddDim_edit_text(CInt(x_ct15), CInt(y_ct15), CInt(x_ct16), CInt(y_ct16), 0, CInt(y_ct15 - 150), 0, CInt(x_ct), CInt(y_ct), CStr(cao_ma - 40))
        AddDim_edit_text(CInt(x_ct17), CInt(y_ct17), CInt(x_ct18), CInt(y_ct18), 0, CInt(y_ct17 - 150), 0, CInt(x_ct), CInt(y_ct), CStr(Hc_than))
        AddDim_edit_text(CInt(x_ct19), CInt(y_ct19), CInt(x_ct20), CInt(y_ct20), CInt(x_ct19 + 150), 0, 90, CInt(x_ct), CInt(y_ct), CStr(rong_ma - 20))
        AddDim_edit_text(CInt(x_ct20), CInt(y_ct20), CInt(x_ct21), CInt(y_ct21), CInt(x_ct20 + 150), 0, 90, CInt(x_ct), CInt(y_ct), CStr(rong_ma - 20))
        AddDim_edit_text(CInt(x_ct22), CInt(y_ct22), CInt(x_ct23), CInt(y_ct23), CInt(x_ct22 + 300), 0, 90, CInt(x_ct), CInt(y_ct), CStr(rong_ma * 2))
        AddTextSXC(x_ct24, y_ct24, ban_mui, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        AddTextSXC(x_ct25, y_ct25, ch_cl_tdsd, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        AddTextSXC(x_ct26, y_ct26, ch_cl_c3, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        AddDim_edit_text(CInt(x_ct27), CInt(y_ct27), CInt(x_ct28), CInt(y_ct28), 0, CInt(y_ct27 - 150), 0, CInt(x_ct), CInt(y_ct), CStr(cao_ma - 40))
        AddDim_edit_text(CInt(x_ct29), CInt(y_ct29), CInt(x_ct30), CInt(y_ct30), 0, CInt(y_ct29 - 300), 0, CInt(x_ct), CInt(y_ct), CStr(cao_ma))
        AddDim_edit_text(CInt(x_ct31), CInt(y_ct31), CInt(x_ct32), CInt(y_ct32), CInt(x_ct32 + 150), 0, 90, CInt(x_ct), CInt(y_ct), CStr(cao_ma - 40))
        AddDim_edit_text(CInt(x_ct33), CInt(y_ct33), CInt(x_ct34), CInt(y_ct34), CInt(x_ct33 + 300), 0, 90, CInt(x_ct), CInt(y_ct), CStr(cao_ma))

        ' Lưới thép
        AddTextSXC(x_ct35, y_ct35, "Lưới %%c" & FA_dai_than, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        ' Mesh cell size over four cells: Hc_than = 300 and ban_thep = 30 give (300 - 60 - 10) / 4
        ' = 57.5, which Math.Round takes to the even value 58.
        Dim kc_o_luoi As Decimal = CDec(Math.Round((Hc_than - 2 * ban_thep - 10) / 4, 0))
        AddTextSXC(x_ct36, y_ct36, kc_o_luoi & "x" & kc_o_luoi, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        AddDim_edit_text(CInt(x_ct37), CInt(y_ct37), CInt(x_ct38), CInt(y_ct38), 0, CInt(y_ct37 - 150), 0, CInt(x_ct), CInt(y_ct), CStr(kc_o_luoi))
        AddDim_edit_text(CInt(x_ct38), CInt(y_ct38), CInt(x_ct39), CInt(y_ct39), 0, CInt(y_ct38 - 150), 0, CInt(x_ct), CInt(y_ct), CStr(kc_o_luoi))
        AddDim_edit_text(CInt(x_ct39), CInt(y_ct39), CInt(x_ct40), CInt(y_ct40), 0, CInt(y_ct38 - 150), 0, CInt(x_ct), CInt(y_ct), CStr(kc_o_luoi))
        AddDim_edit_text(CInt(x_ct40), CInt(y_ct40), CInt(x_ct41), CInt(y_ct41), 0, CInt(y_ct40 - 150), 0, CInt(x_ct), CInt(y_ct), CStr(kc_o_luoi))
        ' The overall mesh dimension shows Hc_than - 2 * ban_thep, which is 240 for the example
        ' above.
        AddDim_edit_text(CInt(x_ct42), CInt(y_ct42), CInt(x_ct43), CInt(y_ct43), 0, CInt(y_ct42 - 300), 0, CInt(x_ct), CInt(y_ct), CStr(Hc_than - 2 * ban_thep))
        AddDim_edit_text(CInt(x_ct44), CInt(y_ct44), CInt(x_ct45), CInt(y_ct45), CInt(x_ct44 + 150), 0, 90, CInt(x_ct), CInt(y_ct), CStr(kc_o_luoi))
        AddDim_edit_text(CInt(x_ct45), CInt(y_ct45), CInt(x_ct46), CInt(y_ct46), CInt(x_ct45 + 150), 0, 90, CInt(x_ct), CInt(y_ct), CStr(kc_o_luoi))
        AddDim_edit_text(CInt(x_ct46), CInt(y_ct46), CInt(x_ct47), CInt(y_ct47), CInt(x_ct46 + 150), 0, 90, CInt(x_ct), CInt(y_ct), CStr(kc_o_luoi))
        AddDim_edit_text(CInt(x_ct47), CInt(y_ct47), CInt(x_ct48), CInt(y_ct48), CInt(x_ct47 + 150), 0, 90, CInt(x_ct), CInt(y_ct), CStr(kc_o_luoi))
        AddDim_edit_text(CInt(x_ct49), CInt(y_ct49), CInt(x_ct50), CInt(y_ct50), CInt(x_ct49 + 300), 0, 90, CInt(x_ct), CInt(y_ct), CStr(Hc_than - 2 * ban_thep))

        ' Mũi cọc, đai xoắn
        AddTextSXC(x_ct51, y_ct51, "Mũi cọc %%c" & dkm, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        AddTextSXC(x_ct52, y_ct52, ban_than, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        AddTextSXC(x_ct57, y_ct57, "Đai xoắn %%c" & FA_dai_mui, caochu_MD, LA_TEXT, 0.7, 0, x_ct, y_ct, False)
        AddDim_edit_text(CInt(x_ct58), CInt(y_ct58), CInt(x_ct53), CInt(y_ct53), 0, CInt(y_ct58 - 150), 0, CInt(x_ct), CInt(y_ct), " ")
        ' These dimensions print the typed point length and tip bar length, whatever the fixed gap
        ' between their points.
        AddDim_edit_text(CInt(x_ct53), CInt(y_ct53), CInt(x_ct54), CInt(y_ct54), 0, CInt(y_ct53 - 150), 0, CInt(x_ct), CInt(y_ct), CStr(dai_mui_coc))
        AddDim_edit_text(CInt(x_ct55), CInt(y_ct55), CInt(x_ct56), CInt(y_ct56), 0, CInt(y_ct53 - 300), 0, CInt(x_ct), CInt(y_ct), CStr(dai_thep_mui))

        Dim x_ct59 As Decimal = 6670
        Dim y_ct59 As Decimal = -600
        Dim x_ct60 As Decimal = 6670
        Dim y_ct60 As Decimal = -50
        ' One more height dimension is placed at a fixed x of 6670 in the detail sheet.
        AddDim_edit_text(CInt(x_ct59), CInt(y_ct59), CInt(x_ct60), CInt(y_ct60), CInt(x_ct59 - 150), 0, 90, CInt(x_ct), CInt(y_ct), CStr(Hc_than))

        ' Bảng thống kê thép
        Dim ct_4_mac As Decimal = x_ct + 3800 + 150
        Dim ct_4_mr As Decimal = y_ct - 1713
        Insert_Block1(-150, 440, "TIEUDE.BTKD", ct_4_mac, ct_4_mr)

        ' Table rows are 90 high, and row k sits at -90 * (k - 1). With the body, 12 rows end at
        ' -990; for the tip only, 7 rows end at -540. Both match the last row written below.
        Dim so_phien_thep As Decimal = 12
        If Not cCococThan.Checked Then
            so_phien_thep = 7
        Else
            so_phien_thep = 12
        End If

        ' Ten vertical rules run from 90 down to the last row, 90 * so_phien_thep long in all:
        ' 1080 for 12 rows and 630 for 7.
        Addline1(-150, 90, -150, -90 * (so_phien_thep - 1), LA_BT, ct_4_mac, ct_4_mr)
        Addline1(0, 90, 0, -90 * (so_phien_thep - 1), LA_BT, ct_4_mac, ct_4_mr)
        Addline1(100, 90, 100, -90 * (so_phien_thep - 1), LA_BT, ct_4_mac, ct_4_mr)
        Addline1(705, 90, 705, -90 * (so_phien_thep - 1), LA_BT, ct_4_mac, ct_4_mr)
        Addline1(830, 90, 830, -90 * (so_phien_thep - 1), LA_BT, ct_4_mac, ct_4_mr)
        Addline1(1050, 90, 1050, -90 * (so_phien_thep - 1), LA_BT, ct_4_mac, ct_4_mr)
        Addline1(1175, 90, 1175, -90 * (so_phien_thep - 1), LA_BT, ct_4_mac, ct_4_mr)
        Addline1(1300, 90, 1300, -90 * (so_phien_thep - 1), LA_BT, ct_4_mac, ct_4_mr)
        Addline1(1520, 90, 1520, -90 * (so_phien_thep - 1), LA_BT, ct_4_mac, ct_4_mr)
        Addline1(1740, 90, 1740, -90 * (so_phien_thep - 1), LA_BT, ct_4_mac, ct_4_mr)

        ' Row separators skip the column from -150 to 0, which holds the rotated "CỌC BTCT" label,
        ' and also the span from 100 to 705.
        For i As Decimal = 0 To so_phien_thep - 2
            Addline1(0, -90 * i, 100, -90 * i, LA_BT, ct_4_mac, ct_4_mr)
            Addline1(705, -90 * i, 1740, -90 * i, LA_BT, ct_4_mac, ct_4_mr)
        Next
        ' The bottom rule alone spans the full width, closing the label column on the left as
        ' well.
        Addline1(-150, -90 * (so_phien_thep - 1), 1740, -90 * (so_phien_thep - 1), LA_BT, ct_4_mac, ct_4_mr)

        Dim sl_tk_than As Decimal = sl_coc_than
        Dim sl_tk_mui As Decimal = sl_coc_mui
        Dim kl_rieng As Decimal = 0.00000616537558266997D

        ' The section label is written at height 25, rotated 90, inside the column from -150 to 0.
        AddTextSXC(-60, -210, "CỌC BTCT", 25, LA_TEXT, 0.7, 90, ct_4_mac, ct_4_mr, False)

        ' Cọc mũi
        Dim dai_tk1 As Decimal = Lc_mui + dai_mui_coc + 50
        Dim dk_tk1 As Decimal = FA_mui
        Dim sl_tk1 As Decimal = SL_FA_mui
        ' Row 1 is written at the table origin and each later row 90 lower. Tip rows are
        ' multiplied by the tip pile count sl_tk_mui.
        TK_THEPMUI_COC(ct_4_mac, ct_4_mr, 1, dai_tk1, dk_tk1, sl_tk1, sl_tk_mui)

        ' The stirrup is a square of the inner height on each side, 240 for Hc_mui = 300 and
        ' ban_thep = 30, with a fixed step of 60.
        Dim dai_tk2 As Decimal = CDec(Hc_mui - 2 * ban_thep)
        Dim rong_tk2 As Decimal = CDec(Hc_mui - 2 * ban_thep)
        Dim buoc_tk2 As Decimal = 60
        Dim dk_tk2 As Decimal = FA_dai_mui
        ' The tip stirrup count is the number of lines drawn in the six tip zones, less
        ' so_luoi_thep for the single mesh at the plate end. The body row below subtracts
        ' so_luoi_thep for each of its two ends.
        Dim sl_tk2 As Decimal = Math.Round(SL1_m + SL2_m + SL3_m + SL4_m + SL5_m + SL6_m + 1 - so_luoi_thep, 0)
        Add_TK_Type13_Ex_MD(ct_4_mac, ct_4_mr - 90, 2, dai_tk2, rong_tk2, buoc_tk2, dk_tk2, sl_tk2, sl_tk_mui)

        ' Mesh bars are at 60 pitch in both directions. Hc_mui = 300 and ban_thep = 30 give 240 /
        ' 60 + 1 = 5 bars and a total length of 240 * 5 * 2 = 2400.
        Dim so_phien_tk3 As Decimal = CDec(Math.Round((Hc_mui - 2 * ban_thep) / 60 + 1, 0))
        Dim tong_dai_tk3 As Decimal = CDec((Hc_mui - 2 * ban_thep) * so_phien_tk3 * 2)
        Dim dk_tk3 As Decimal = FA_dai_mui
        ' The tip lists one mesh set per pile, and the body row lists two, one for each plated
        ' end.
        Dim sl_tk3 As Decimal = so_luoi_thep * 1
        Add_TK_LUOI_COC(ct_4_mac, ct_4_mr - 180, 3, tong_dai_tk3, dk_tk3, sl_tk3, sl_tk_mui)

        ' Hook bar length: Hc_mui = 300 gives 2 * 300 + 200 + 120 = 920.
        Dim dai_tk4 As Decimal = 2 * Hc_mui + 200 + 120
        Dim dk_tk4 As Decimal = dkmc
        Dim sl_tk4 As Decimal = 2
        Add_TK_MOCCAU_COC(ct_4_mac, ct_4_mr - 270, 4, dai_tk4, dk_tk4, sl_tk4, sl_tk_mui)

        ' One tip bar per pile, with the typed length and diameter dkm.
        Dim dai_tk5 As Decimal = dai_thep_mui
        Dim dk_tk5 As Decimal = dkm
        Dim sl_tk5 As Decimal = 1
        Add_TK_Type1_Ex_MD(ct_4_mac, ct_4_mr - 360, 5, dai_tk5, dk_tk5, sl_tk5, sl_tk_mui)

        ' Spiral length: dai_mui_coc = 300 and Hc_mui = 300 give 300 / 60 * 900 = 4500.
        Dim dai_tk6 As Decimal = Math.Round(dai_mui_coc / 60 * (Hc_mui * 3), 0)
        Dim dk_tk6 As Decimal = FA_dai_mui
        Dim sl_tk6 As Decimal = 1
        TK_XOAN_COC(ct_4_mac, ct_4_mr - 450, 6, dai_tk6, dk_tk6, sl_tk6, sl_tk_mui)

        ' The plate row passes a length of 0 and the same size string as the detail sheet.
        Dim quy_cach_tk7 As String = "-" & rong_ma & "x" & cao_ma & "x" & day_ma
        Dim dai_tk7 As Decimal = 0
        ' Three plates per tip pile when the body is drawn, otherwise one.
        Dim sl_tk7 As Integer = If(cCococThan.Checked, 3, 1)
        Add_TK_BANMA_COC(ct_4_mac, ct_4_mr - 540, 7, quy_cach_tk7, dai_tk7, sl_tk7, sl_tk_mui)

        ' Cọc thân
        If cCococThan.Checked Then
            ' Body rows 8 to 12 continue 90 apart below row 7 and use the body pile count
            ' sl_tk_than. The main bars run the full Lc_than.
            Dim dai_tk8 As Decimal = Lc_than
            Dim dk_tk8 As Decimal = FA_than
            Dim sl_tk8 As Decimal = SL_FA_than
            Add_TK_Type1_Ex_MD(ct_4_mac, ct_4_mr - 630, 8, dai_tk8, dk_tk8, sl_tk8, sl_tk_than)

            Dim dai_tk9 As Decimal = CDec(Hc_than - 2 * ban_thep)
            Dim rong_tk9 As Decimal = CDec(Hc_than - 2 * ban_thep)
            Dim buoc_tk9 As Decimal = 60
            Dim dk_tk9 As Decimal = FA_dai_than
            ' Only the first three zone counts are added, then doubled for the mirrored half. 18 +
            ' 10 + 7 less 5 meshes gives 30, then 60.
            Dim sl_tk9 As Decimal = Math.Round((sl_lines_tdsd_L1 + sl_lines_tdsd_L2 + sl_lines_tdsd_L3 - so_luoi_thep) * 2, 0)
            Add_TK_Type13_Ex_MD(ct_4_mac, ct_4_mr - 720, 9, dai_tk9, rong_tk9, buoc_tk9, dk_tk9, sl_tk9, sl_tk_than)

            Dim so_phien_tk10 As Decimal = CDec(Math.Round((Hc_than - 2 * ban_thep) / 60 + 1, 0))
            Dim tong_dai_tk10 As Decimal = CDec((Hc_than - 2 * ban_thep) * so_phien_tk10 * 2)
            Dim dk_tk10 As Decimal = FA_dai_than
            ' Two mesh sets per body pile, one for each end.
            Dim sl_tk10 As Decimal = so_luoi_thep * 2
            Add_TK_LUOI_COC(ct_4_mac, ct_4_mr - 810, 10, tong_dai_tk10, dk_tk10, sl_tk10, sl_tk_than)

            ' Same hook bar rule as the tip: Hc_than = 300 gives 920.
            Dim dai_tk11 As Decimal = 2 * Hc_than + 200 + 120
            Dim dk_tk11 As Decimal = dkmc
            Dim sl_tk11 As Decimal = 2
            Add_TK_MOCCAU_COC(ct_4_mac, ct_4_mr - 900, 11, dai_tk11, dk_tk11, sl_tk11, sl_tk_than)

            ' Joint plates are counted per body pile.
            Dim sl_tk12_coc As Decimal = sl_tk_than
            Dim quy_cach_tk12 As String = "-" & rong_ma & "x" & cao_ma & "x" & day_ma
            Dim dai_tk12 As Decimal = 0
            ' Four joint plates per body pile, with the same size string as the end plate.
            Dim sl_tk12 As Decimal = 4
            TK_BANNOI_COC(ct_4_mac, ct_4_mr - 990, 12, quy_cach_tk12, dai_tk12, sl_tk12, sl_tk12_coc)
        End If

        Lc_than = CDec(txt_Lc_than.Text)
        Lc_mui = CDec(txt_Lc_mui.Text)
        Hc_than = CDec(txt_Hc_than.Text)
        Hc_mui = CDec(txt_Hc_mui.Text)
        FA_than = CDec(txt_FA_than.Text)
        FA_mui = CDec(txt_FA_mui.Text)
        SL_FA_than = CDec(txt_SL_FA_than.Text)
        SL_FA_mui = CDec(txt_SL_FA_mui.Text)
        FA_dai_than = CDec(txt_FA_dai_than.Text)
        FA_dai_mui = CDec(txt_FA_dai_mui.Text)
        L1 = CDec(txt_L1.Text)
        A1 = CDec(txt_A1.Text)
        L2 = CDec(txt_L2.Text)
        A2 = CDec(txt_A2.Text)
        L3 = CDec(txt_L3.Text)
        A3 = CDec(txt_A3.Text)
        cao_ma = CDec(txt_cao_ma.Text)
        rong_ma = CDec(txt_rong_ma.Text)
        day_ma = CDec(txt_day_ma.Text)
        dkm = CDec(txt_dkm.Text)
        dai_thep_mui = CDec(txt_dai_thep_mui.Text)
        dai_mui_coc = CDec(txt_dai_mui_coc.Text)
        dkmc = CDec(txt_dkmc.Text)
        so_luoi_thep = CDec(txt_so_luoi_thep.Text)

        ban_mui = SL_FA_than & "%%c" & FA_than
        ban_than = SL_FA_mui & "%%c" & FA_mui

        dai_than = "%%c" & FA_dai_than & "a" & A1
        dai_than_A2 = "%%c" & FA_dai_than & "a" & A2
        dai_than_A3 = "%%c" & FA_dai_than & "a" & A3
        dai_mui_A1 = "%%c" & FA_dai_mui & "a" & A1
        dai_mui_A2 = "%%c" & FA_dai_mui & "a" & A2
        dai_mui_A3 = "%%c" & FA_dai_mui & "a" & A3

        A = (Hc_than - cao_ma) / 2
        B = (Hc_mui - cao_ma) / 2
    End Sub

End Class
