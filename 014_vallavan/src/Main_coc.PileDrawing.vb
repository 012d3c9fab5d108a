' Draws a precast pile drawing into AutoCAD from the form's text boxes. It produces a body segment
' elevation at the picked point, a tip segment elevation 1500 below it, a detail sheet 1600 below
' that, and a twelve-row steel schedule beside the details. Every input is read once with CDec and
' turned into local outline points. Each shape is then handed to a drawing helper together with a
' base point: pt for the body, (pt.X, pt.Y - 1500) for the tip, bvx1/bvy1 for the details and
' kc1/kc2 for the table. The numbers written on the leaders match the row numbers passed to the
' schedule calls, so table row n describes the part tagged n in the elevations.
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Main_coc
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Runs as a single pass. The form is hidden while the user picks in the drawing, and it is shown
  ''' again only on the cancel path just below.
  ''' </summary>
  Public Sub VE_COC()
    ' With On Error Resume Next, any statement that throws is skipped and the method carries on
    ' with whatever values the variables already hold. This covers, for example, CDec on an empty
    ' or non-numeric box, or a division by a zero count.
    On Error Resume Next
    Me.Hide()
    'T1
    'TAO DIEM CHEN
    ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt bản vẽ cọc..."})
    ' When SYS_GET_OUT2 is True after the pick, the form is shown again and nothing is drawn;
    ' every base point later in the method derives from pt.
    If SYS_GET_OUT2 = True Then
      MyBase.Show()
      Exit Sub
    End If

    Dim tieu_chuan_cau_cong_than As Decimal = 150
    ' Everywhere in this method, both segments use this value (25). It gives the section insets of
    ' 2 × 25 = 50, the dimension lines at height minus 25, and the nose height of the tip.
    Dim tieu_chuan_cau_cong_mui As Decimal = 25

    ' CDec parses with the current culture, so the decimal separator typed in each box must match
    ' the user's regional settings.
    Dim sl_coc_than As Decimal = CDec(txt_sl_coc_than.Text)
    Dim sl_coc_mui As Decimal = CDec(txt_sl_coc_mui.Text)
    Dim Lc_than As Decimal = CDec(txt_Lc_than.Text)
    Dim Lc_mui As Decimal = CDec(txt_Lc_mui.Text)
    Dim hc_than As Decimal = CDec(txt_Hc_than.Text)
    Dim hc_mui As Decimal = CDec(txt_Hc_mui.Text)
    Dim dk_fe_than As Decimal = CDec(txt_FA_than.Text)
    Dim dk_fe_mui As Decimal = CDec(txt_FA_mui.Text)
    Dim sl_FA_than As Decimal = CDec(txt_SL_FA_than.Text)
    Dim sl_FA_mui As Decimal = CDec(txt_SL_FA_mui.Text)

    Dim dai_fe_than As Decimal = CDec(txt_FA_dai_than.Text)
    Dim dai_fe_mui As Decimal = CDec(txt_FA_dai_mui.Text)

    ' The zone lengths L1 to L3 and spacings a1 to a3 drive the stirrup layout of the body. The
    ' same spacings are reused for the tip, whose zone lengths are derived separately.
    Dim L1 As Decimal = CDec(txt_L1.Text)
    Dim a1 As Decimal = CDec(txt_A1.Text)
    Dim L2 As Decimal = CDec(txt_L2.Text)
    Dim a2 As Decimal = CDec(txt_A2.Text)
    Dim L3 As Decimal = CDec(txt_L3.Text)
    Dim a3 As Decimal = CDec(txt_A3.Text)

    Dim cao_ma As Decimal = CDec(txt_cao_ma.Text)
    Dim rong_ma As Decimal = CDec(txt_rong_ma.Text)
    Dim day_ma As Decimal = CDec(txt_day_ma.Text)

    Dim dkm As Decimal = CDec(txt_dkm.Text)
    Dim dai_thep_mui As Decimal = CDec(txt_dai_thep_mui.Text)
    Dim dai_mui_coc As Decimal = CDec(txt_dai_mui_coc.Text)
    Dim dkmc As Decimal = CDec(txt_dkmc.Text)
    Dim sl_luoi_thep As Decimal = CDec(txt_so_luoi_thep.Text)

    ' Labels use the AutoCAD %%c code for the diameter sign. Four bars of 20 give "4%%c20", and
    ' stirrups of 8 at spacing 150 give "%%c8a150". The churethep strings use the tip stirrup
    ' diameter instead.
    Dim churefe1 As String = sl_FA_than & "%%c" & dk_fe_than
    Dim churefe2 As String = sl_FA_mui & "%%c" & dk_fe_mui
    Dim churefe3 As String = "%%c" & dai_fe_than & "a" & a1
    Dim churefe4 As String = "%%c" & dai_fe_than & "a" & a2
    Dim churefe5 As String = "%%c" & dai_fe_than & "a" & a3

    Dim churethep1 As String = "%%c" & dai_fe_mui & "a" & a1
    Dim churethep2 As String = "%%c" & dai_fe_mui & "a" & a2
    Dim churethep3 As String = "%%c" & dai_fe_mui & "a" & a3

    ' The concrete section extends this far past the end plate on each side. With hc_than 300 and
    ' cao_ma 200 it is 50, so the body outline runs from y = -50 to y = 250, a total height of
    ' hc_than.
    Dim delta_z As Decimal = (hc_than - cao_ma) / 2
    Dim delta_z2 As Decimal = (hc_mui - cao_ma) / 2

    '@bản vẽ cọc
    Dim x1 As Decimal = 0
    ' Points 1 to 12 trace one closed profile from the origin. An end plate of width rong_ma at
    ' each end spans y 0 to cao_ma, and the concrete between the plates spans -delta_z to cao_ma +
    ' delta_z. Points 13 and 14 are the two hook positions.
    Dim y1 As Decimal = 0
    Dim x2 As Decimal = rong_ma
    Dim y2 As Decimal = 0
    Dim x3 As Decimal = rong_ma
    Dim y3 As Decimal = -delta_z
    Dim x4 As Decimal = Lc_than - rong_ma
    Dim y4 As Decimal = y3
    Dim x5 As Decimal = Lc_than - rong_ma
    Dim y5 As Decimal = 0
    Dim x6 As Decimal = Lc_than
    Dim y6 As Decimal = 0
    Dim x7 As Decimal = x6
    Dim y7 As Decimal = cao_ma
    Dim x8 As Decimal = x4
    Dim y8 As Decimal = y7
    Dim x9 As Decimal = x4
    Dim y9 As Decimal = cao_ma + delta_z
    Dim x10 As Decimal = x2
    Dim y10 As Decimal = y9
    Dim x11 As Decimal = x10
    Dim y11 As Decimal = y8
    Dim x12 As Decimal = x1
    Dim y12 As Decimal = y11
    ' The hooks sit 0.207 of the length from each end, rounded to a whole unit: Lc_than 6000 gives
    ' x13 = 1242 and x14 = 4758. Math.Round on a Double rounds exact halves to even.
    Dim x13 As Decimal = Math.Round(Convert.ToDouble(Lc_than) * 0.207, 0)
    Dim y13 As Decimal = y1
    Dim x14 As Decimal = Convert.ToDouble(Lc_than) - Math.Round(Convert.ToDouble(Lc_than) * 0.207, 0)
    Dim y14 As Decimal = y1

    ' In the tip, xm1/xm2 and xm13/xm14 form a 50 by 50 nose ahead of the segment at x =
    ' -dai_mui_coc, with its lower edge at hc_mui / 2 - 50; hc_mui 300 puts the nose between y 100
    ' and 150. Points xm3 to xm12 repeat the body profile, but with a plate only at the far end
    ' (xm5 to xm7).
    Dim xm1 As Decimal = -dai_mui_coc
    Dim ym1 As Decimal = hc_mui / 2 - 25 - tieu_chuan_cau_cong_mui
    Dim xm2 As Decimal = -dai_mui_coc - 50
    Dim ym2 As Decimal = hc_mui / 2 - 25 - tieu_chuan_cau_cong_mui
    Dim xm3 As Decimal = 0
    Dim ym3 As Decimal = 0
    Dim xm4 As Decimal = 0
    Dim ym4 As Decimal = -delta_z2
    Dim xm5 As Decimal = Lc_mui - rong_ma
    Dim ym5 As Decimal = ym4
    Dim xm6 As Decimal = Lc_mui - rong_ma
    Dim ym6 As Decimal = 0
    Dim xm7 As Decimal = Lc_mui
    Dim ym7 As Decimal = 0
    Dim xm8 As Decimal = xm7
    Dim ym8 As Decimal = cao_ma
    Dim xm9 As Decimal = xm5
    Dim ym9 As Decimal = ym8
    Dim xm10 As Decimal = xm5
    Dim ym10 As Decimal = cao_ma + delta_z2
    Dim xm11 As Decimal = xm3
    Dim ym11 As Decimal = ym10
    Dim xm12 As Decimal = xm11
    Dim ym12 As Decimal = ym9
    Dim xm13 As Decimal = -dai_mui_coc
    Dim ym13 As Decimal = hc_mui / 2 - 25 - tieu_chuan_cau_cong_mui + 50
    Dim xm14 As Decimal = -dai_mui_coc - 50
    Dim ym14 As Decimal = hc_mui / 2 - 25 - tieu_chuan_cau_cong_mui + 50
    Dim xm15 As Decimal = Math.Round(Convert.ToDouble(Lc_mui) * 0.207, 0)
    Dim ym15 As Decimal = ym3
    Dim xm16 As Decimal = Convert.ToDouble(Lc_mui) - Math.Round(Convert.ToDouble(Lc_mui) * 0.207, 0)
    Dim ym16 As Decimal = ym3

    ' The twelve segments close the body profile back to (x1, y1). Each call takes local
    ' coordinates plus pt as the base point.
    Addline1(x1, y1, x2, y2, "LA.BT", pt.X, pt.Y)
    Addline1(x2, y2, x3, y3, "LA.BT", pt.X, pt.Y)
    Addline1(x3, y3, x4, y4, "LA.BT", pt.X, pt.Y)
    Addline1(x4, y4, x5, y5, "LA.BT", pt.X, pt.Y)
    Addline1(x5, y5, x6, y6, "LA.BT", pt.X, pt.Y)
    Addline1(x6, y6, x7, y7, "LA.BT", pt.X, pt.Y)
    Addline1(x7, y7, x8, y8, "LA.BT", pt.X, pt.Y)
    Addline1(x8, y8, x9, y9, "LA.BT", pt.X, pt.Y)
    Addline1(x9, y9, x10, y10, "LA.BT", pt.X, pt.Y)
    Addline1(x10, y10, x11, y11, "LA.BT", pt.X, pt.Y)
    Addline1(x11, y11, x12, y12, "LA.BT", pt.X, pt.Y)
    Addline1(x12, y12, x1, y1, "LA.BT", pt.X, pt.Y)

    ' The two LA.TC polylines are the longitudinal bars at plate-edge level, y = cao_ma and y = 0,
    ' over the full length Lc_than.
    AddPL22(x12, y12, x7, y7, "LA.TC", 2, pt.X, pt.Y)
    AddPL22(x1, y1, x6, y6, "LA.TC", 2, pt.X, pt.Y)

    ' Stirrups are laid out in six zones mirrored about mid-length: L1 minus the plate width, L2,
    ' L3, L3, L2, and L1 minus the plate width, at spacings a1, a2, a3, a3, a2, a1. Each count is
    ' zone length / spacing converted to Integer, rounding halves to even. The pitch actually used
    ' is zone length / count, so the pitch fits the zone: 900 / 70 = 12.86 gives 13 stirrups, and
    ' 900 / 13 = 69.2 gives a pitch of 69.
    Dim soledai As Integer = (L1 - rong_ma) / a1
    ' The spacing must be positive and no larger than the zone length. Otherwise the count is 0
    ' and this division throws, which On Error Resume Next skips, leaving the pitch at 0.
    Dim dai1 As Integer = (L1 - rong_ma) / soledai

    ' Each zone starts where the previous one ended (x11 + L1 - rong_ma, then + L2, and so on).
    ' The last zone therefore ends at x5 only when 2 × (L1 + L2 + L3) equals Lc_than.
    Ve_Line_Ar_x(x11, y11, x2, y2, "LA.TD", 0, 0, soledai, dai1, pt.X, pt.Y)

    Dim soledai2 As Integer = L2 / a2
    Dim dai2 As Integer = L2 / soledai2

    Ve_Line_Ar_x(x11 + L1 - rong_ma, y11, x2 + L1 - rong_ma, y2, "LA.TD", 0, 0, soledai2, dai2, pt.X, pt.Y)

    Dim soledai3 As Integer = L3 / a3
    Dim dai3 As Integer = L3 / soledai3

    Ve_Line_Ar_x(x11 + L1 - rong_ma + L2, y11, x2 + L1 - rong_ma + L2, y2, "LA.TD", 0, 0, soledai3, dai3, pt.X, pt.Y)

    Dim soledai4 As Integer = L3 / a3
    Dim dai4 As Integer = L3 / soledai4

    Ve_Line_Ar_x(x11 + L1 - rong_ma + L2 + L3, y11, x2 + L1 - rong_ma + L2 + L3, y2, "LA.TD", 0, 0, soledai4, dai4, pt.X, pt.Y)

    Dim soledai5 As Integer = L2 / a2
    Dim dai5 As Integer = L2 / soledai5

    Ve_Line_Ar_x(x11 + L1 - rong_ma + L2 + L3 + L3, y11, x2 + L1 - rong_ma + L2 + L3 + L3, y2, "LA.TD", 0, 0, soledai5, dai5, pt.X, pt.Y)

    Dim soledai6 As Integer = (L1 - rong_ma) / a1
    Dim dai6 As Integer = (L1 - rong_ma) / soledai6

    ' This last zone receives its count plus one; it is the only body zone that does, and the tip
    ' repeats the pattern on its own last zone.
    Ve_Line_Ar_x(x11 + L1 - rong_ma + L2 + L3 + L3 + L2, y11, x2 + L1 - rong_ma + L2 + L3 + L3 + L2, y2, "LA.TD", 0, 0, soledai6 + 1, dai6, pt.X, pt.Y)

    Dim noinh As Decimal = 5
    ' The mesh count is sl_luoi_thep. A mesh group spans kc_day3 = pitch × (count - 1), so pitch
    ' 50 and 3 meshes give 100.
    Dim thuochuyen As Decimal = sl_luoi_thep

    Dim kc_day3 As Decimal = dai1 * (thuochuyen - 1)
    ' This is the downward extent handed to the mesh hatch arrays: hc_mui 300 gives -((300 - 50) -
    ' 15) = -235. It is taken from the tip height and shared by the body and tip calls.
    Dim truc_ma_tren_deu_nhau2 As Decimal = -((hc_mui - 2 * tieu_chuan_cau_cong_mui) - 15.0)
    ' Mesh marks start 7.5 inside the top-left plate corner going right, and inside the top-right
    ' corner with a negative span going left, so each end of the body gets a mesh group.
    Hacth_Array2(x11 + 7.5, y11 - 7.5, 8, "LA.TD", "LA.TC", thuochuyen, noinh, kc_day3, truc_ma_tren_deu_nhau2, pt.X, pt.Y)
    Hacth_Array2(x8 - 7.5, y8 - 7.5, 8, "LA.TD", "LA.TC", thuochuyen, noinh, -kc_day3, truc_ma_tren_deu_nhau2, pt.X, pt.Y)

    'Vẽ đường norlazo lưới thép
    Addline1(x2, hc_than / 2 - tieu_chuan_cau_cong_mui, x2 + kc_day3, hc_than / 2 - tieu_chuan_cau_cong_mui, "LA.KHAC", pt.X, pt.Y)

    ' The leader numbers on the body are "3" mesh, "4" hook, "2" stirrups, "5" plate and "1" main
    ' bars, matching schedule rows 1 to 5 built at the end.
    KHT_tren_phai_tuybien0(x2 + dai1 * 1.5, hc_than / 2 - tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, "Lưới thép", "3", 62.5, 0.7, "LA.TEXT", 150 + hc_than / 2 - tieu_chuan_cau_cong_mui, 300, pt.X, pt.Y)
    KHT_tren_phai_tuybien0(x13, hc_than - tieu_chuan_cau_cong_mui + 50, 0, "LA.DIM", 62, "Móc cẩu", "4", 62.5, 0.7, "LA.TEXT", 75, 300, pt.X, pt.Y)

    ' Short LA.KHAC lines mark which stirrups a leader refers to. Here the line runs from one
    ' pitch before mid-length to two pitches after it, and the leader sits half a pitch past the
    ' middle.
    Addline1(Lc_than / 2 - dai3, hc_than / 2 - tieu_chuan_cau_cong_mui, Lc_than / 2 + 2 * dai3, hc_than / 2 - tieu_chuan_cau_cong_mui, "LA.KHAC", pt.X, pt.Y)
    KHT_tren_trai_tuybien0(Lc_than / 2 + dai3 * 0.5, hc_than / 2 - tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, churefe5, "2", 62.5, 0.7, "LA.TEXT", 150 + hc_than / 2 - tieu_chuan_cau_cong_mui, 300, pt.X, pt.Y)

    Addline1(x11 + L1 - rong_ma + L2 + L3 + L3 + L2, hc_than / 2 - tieu_chuan_cau_cong_mui, x11 + L1 - rong_ma + L2 + L3 + L3 + L2 + 6 * dai6, hc_than / 2 - tieu_chuan_cau_cong_mui, "LA.KHAC", pt.X, pt.Y)
    KHT_tren_trai_tuybien0(x11 + L1 - rong_ma + L2 + L3 + L3 + L2 + dai6 * 3.5, hc_than / 2 - tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, churefe3, "2", 62.5, 0.7, "LA.TEXT", 150 + hc_than / 2 - tieu_chuan_cau_cong_mui, 300, pt.X, pt.Y)
    'ban ma
    KHT_duoi_phai_0(x1 + 0.5 * rong_ma, hc_than / 2 - tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, "Bản mã", "5", 62.5, 0.7, "LA.TEXT", 150 + hc_than / 2, 300, pt.X, pt.Y)
    KHT_duoi_phai_0(x11 + L1 - rong_ma + L2 + 0.5 * dai3, 0, 0, "LA.DIM", 62, churefe1, "1", 62.5, 0.7, "LA.TEXT", 150 + tieu_chuan_cau_cong_mui, 250, pt.X, pt.Y)
    ' This second leader has empty text and points at the upper bar level, hc_than - 50, so both
    ' rows of main bars share label "1".
    KHT_duoi_phai_0(x11 + L1 - rong_ma + L2 + 0.5 * dai3, hc_than - 2 * tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, "", "", 62.5, 0.7, "LA.TEXT", 150 + hc_than - tieu_chuan_cau_cong_mui, 250, pt.X, pt.Y)

    Addline1(x11 + L1 - rong_ma + L2 + L3 + L3 + dai5, hc_than / 2 - tieu_chuan_cau_cong_mui, x11 + L1 - rong_ma + L2 + L3 + L3 + 4 * dai5, hc_than / 2 - tieu_chuan_cau_cong_mui, "LA.KHAC", pt.X, pt.Y)
    KHT_duoi_phai_0(x11 + L1 - rong_ma + L2 + L3 + L3 + dai5 * 2.5, hc_than / 2 - tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, churefe4, "2", 62.5, 0.7, "LA.TEXT", 150 + hc_than / 2, 300, pt.X, pt.Y)

    ' The hook block size steps with section height: 280 selects moccau300 and exactly 400 selects
    ' moccau400, while above 400 no hook is inserted. The same block name goes to NewProject with
    ' the template path before Insert_Block1 places it at both hook points.
    If hc_than <= 200 Then
      NewProject("moccau200", "Data\Template.dwg")
      Insert_Block1(x13, y13, "moccau200", pt.X, pt.Y)
      Insert_Block1(x14, y14, "moccau200", pt.X, pt.Y)
    ElseIf hc_than <= 250 Then
      NewProject("moccau250", "Data\Template.dwg")
      Insert_Block1(x13, y13, "moccau250", pt.X, pt.Y)
      Insert_Block1(x14, y14, "moccau250", pt.X, pt.Y)
    ElseIf hc_than <= 300 Then
      NewProject("moccau300", "Data\Template.dwg")
      Insert_Block1(x13, y13, "moccau300", pt.X, pt.Y)
      Insert_Block1(x14, y14, "moccau300", pt.X, pt.Y)
    ElseIf hc_than <= 350 Then
      NewProject("moccau350", "Data\Template.dwg")
      Insert_Block1(x13, y13, "moccau350", pt.X, pt.Y)
      Insert_Block1(x14, y14, "moccau350", pt.X, pt.Y)
    ElseIf hc_than <= 400 Then
      NewProject("moccau400", "Data\Template.dwg")
      Insert_Block1(x13, y13, "moccau400", pt.X, pt.Y)
      Insert_Block1(x14, y14, "moccau400", pt.X, pt.Y)
    End If

    ' The top dimension chain (plate end to hook, hook to hook, hook to end) sits at hc_than - 25
    ' + 150, with its text 150 higher. The bottom chain sits at -200 with text at -350, and the
    ' overall length goes one row further down at -500.
    Dim dim1 As Decimal = hc_than - tieu_chuan_cau_cong_mui
    Dim dim2 As Decimal = -tieu_chuan_cau_cong_mui

    AddDimok(x1, dim1 + 150, x13, dim1 + 150, 0, dim1 + 150 + 150, 0, pt.X, pt.Y)
    AddDimok(x13, dim1 + 150, x14, dim1 + 150, 0, dim1 + 150 + 150, 0, pt.X, pt.Y)
    AddDimok(x14, dim1 + 150, x7, dim1 + 150, 0, dim1 + 150 + 150, 0, pt.X, pt.Y)

    AddDimok(x1, dim2 - 175, x2, dim2 - 175, 0, dim2 - 175 - 150, 0, pt.X, pt.Y)
    AddDimok(x2, dim2 - 175, x5, dim2 - 175, 0, dim2 - 175 - 150, 0, pt.X, pt.Y)
    AddDimok(x5, dim2 - 175, x6, dim2 - 175, 0, dim2 - 175 - 150, 0, pt.X, pt.Y)
    AddDimok(x1, dim2 - 175, x6, dim2 - 175, 0, dim2 - 175 - 150 - 150, 0, pt.X, pt.Y)

    ' The left vertical dimension spans y3 to y10, which is the full concrete height hc_than. The
    ' right one spans only the plate height cao_ma.
    AddDimok(x1 - 50, y3, x1 - 50, y10, x1 - 50 - 150, 0, 90, pt.X, pt.Y)
    AddDimok(x6 + 50, y6, x7 + 50, y7, x6 + 50 + 150, 0, 90, pt.X, pt.Y)
    ' %%u turns on underlining for the title, which starts 300 left of mid-length and 700 below
    ' the baseline.
    AddTextok(x1 + (Lc_than / 2) - 300, y1 - 700, "%%uĐOẠN CỌC THÂN", 62, "LA.TEXT", 0.7, 0, pt.X, pt.Y)

    ' Section mark "1" is placed above and below mid-length of the body; the tip uses "2" at its
    ' own mid-length.
    AddPL22(Lc_than / 2, y10 + 25, Lc_than / 2, y10 + 100, "LA.MC", 5, pt.X, pt.Y)
    AddTextok(Lc_than / 2 + 15, y10 + 25, "1", 70, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
    AddPL22(Lc_than / 2, y3 - 50, Lc_than / 2, y3 - 125, "LA.MC", 5, pt.X, pt.Y)
    AddTextok(Lc_than / 2 + 15, y3 - 125, "1", 70, "LA.TEXT", 0.7, 0, pt.X, pt.Y)

    ' The tip elevation uses the same local scheme, based 1500 below the pick point.
    Dim _pt1 As Decimal = pt.X
    Dim _pt2 As Decimal = pt.Y - 1500
    ' The nose is drawn as two converging lines from the segment corners (xm4 and xm11) to its
    ' rear corners, plus its four edges: xm2–xm1 bottom, xm14–xm13 top, xm2–xm14 front and
    ' xm1–xm13 back.
    Addline1(xm2, ym2, xm1, ym1, "LA.BT", _pt1, _pt2)
    Addline1(xm1, ym1, xm4, ym4, "LA.BT", _pt1, _pt2)
    Addline1(xm4, ym4, xm5, ym5, "LA.BT", _pt1, _pt2)
    Addline1(xm5, ym5, xm6, ym6, "LA.BT", _pt1, _pt2)
    Addline1(xm6, ym6, xm7, ym7, "LA.BT", _pt1, _pt2)
    Addline1(xm7, ym7, xm8, ym8, "LA.BT", _pt1, _pt2)
    Addline1(xm8, ym8, xm9, ym9, "LA.BT", _pt1, _pt2)
    Addline1(xm9, ym9, xm10, ym10, "LA.BT", _pt1, _pt2)
    Addline1(xm10, ym10, xm11, ym11, "LA.BT", _pt1, _pt2)
    Addline1(xm11, ym11, xm13, ym13, "LA.BT", _pt1, _pt2)
    Addline1(xm13, ym13, xm14, ym14, "LA.BT", _pt1, _pt2)
    Addline1(xm2, ym2, xm14, ym14, "LA.BT", _pt1, _pt2)
    Addline1(xm1, ym1, xm13, ym13, "LA.BT", _pt1, _pt2)

    ' Each tip main bar starts at the nose, 20 inside its top or bottom edge, runs diagonally to
    ' the section edge at x = 0, then runs straight to the far end.
    AddPL22(xm14, ym14 - 20, xm13, ym13 - 20, "LA.TC", 2, _pt1, _pt2)
    AddPL22(xm13, ym13 - 20, xm12, ym12, "LA.TC", 2, _pt1, _pt2)
    AddPL22(xm12, ym12, xm8, ym8, "LA.TC", 2, _pt1, _pt2)
    AddPL22(xm2, ym2 + 20, xm1, ym1 + 20, "LA.TC", 2, _pt1, _pt2)
    AddPL22(xm1, ym1 + 20, xm3, ym3, "LA.TC", 2, _pt1, _pt2)
    AddPL22(xm3, ym3, xm7, ym7, "LA.TC", 2, _pt1, _pt2)

    ' The LA.MC line of length dai_thep_mui starts 50 ahead of the nose at its mid-height, ym2 +
    ' 25.
    AddPL22(xm2 - 50, ym2 + 25, xm2 - 50 + dai_thep_mui, ym2 + 25, "LA.MC", 5, _pt1, _pt2)

    ' The tip length is split into six equal zones of Lc_mui / 6, so 6000 gives 1000 each, at
    ' spacings a1, a2, a3, a3, a2, a1. Unlike the body, the first zone is not shortened by a
    ' plate; only the last one, which ends at the plate, is.
    Dim truc_thep As Decimal = Lc_mui / 6
    Dim truc_luoi As Decimal = Lc_mui / 6
    Dim truc_mc As Decimal = Lc_mui / 6
    Dim soledai7 As Integer = truc_thep / a1
    Dim dai7 As Integer = truc_thep / soledai7

    Ve_Line_Ar_x(xm12, ym12, xm3, ym3, "LA.TD", 0, 0, soledai7, dai7, _pt1, _pt2)

    Dim soledai8 As Integer = truc_luoi / a2
    Dim dai8 As Integer = truc_luoi / soledai8

    Ve_Line_Ar_x(xm12 + truc_thep, ym12, xm3 + truc_thep, ym3, "LA.TD", 0, 0, soledai8, dai8, _pt1, _pt2)

    Dim soledai9 As Integer = truc_mc / a3
    Dim dai9 As Integer = truc_mc / soledai9

    Ve_Line_Ar_x(xm12 + truc_thep + truc_luoi, ym12, xm3 + truc_thep + truc_luoi, ym3, "LA.TD", 0, 0, soledai9, dai9, _pt1, _pt2)

    Dim soledai10 As Integer = truc_mc / a3
    Dim dai10 As Integer = truc_mc / soledai10

    Ve_Line_Ar_x(xm12 + truc_thep + truc_luoi + truc_mc, ym12, xm3 + truc_thep + truc_luoi + truc_mc, ym3, "LA.TD", 0, 0, soledai10, dai10, _pt1, _pt2)

    Dim soledai11 As Integer = truc_luoi / a2
    Dim dai11 As Integer = truc_luoi / soledai11

    Ve_Line_Ar_x(xm12 + truc_thep + truc_luoi + truc_mc + truc_mc, ym12, xm3 + truc_thep + truc_luoi + truc_mc + truc_mc, ym3, "LA.TD", 0, 0, soledai11, dai11, _pt1, _pt2)

    Dim soledai12 As Integer = (truc_thep - rong_ma) / a1
    Dim dai12 As Integer = (truc_thep - rong_ma) / soledai12

    ' The last tip zone, ending at the plate, again receives its count plus one.
    Ve_Line_Ar_x(xm12 + truc_thep + truc_luoi + truc_mc + truc_mc + truc_luoi, ym12, xm3 + truc_thep + truc_luoi + truc_mc + truc_mc + truc_luoi, ym3, "LA.TD", 0, 0, soledai12 + 1, dai12, _pt1, _pt2)

    ' The tip has a single mesh group, at the plated far end. It spans pitch × (count - 1)
    ' leftward from the top-right plate corner.
    Dim kc_nguyennhung As Decimal = dai7 * (thuochuyen - 1)
    Hacth_Array2(xm9 - 7.5, ym9 - 7.5, 8, "LA.TD", "LA.TC", thuochuyen, noinh, -kc_nguyennhung, truc_ma_tren_deu_nhau2, _pt1, _pt2)

    ' The tip leaders are numbered 6 to 11, matching schedule rows 6 to 11.
    KHT_tren_phai_tuybien0(xm3 - dai_mui_coc / 2, hc_mui / 2 - tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, "Thép xoắn đầu cọc", "11", 62.5, 0.7, "LA.TEXT", 150 + hc_mui / 2 - tieu_chuan_cau_cong_mui, 600, _pt1, _pt2)

    Addline1(xm6 - thuochuyen * dai7, hc_mui / 2 - tieu_chuan_cau_cong_mui, xm6, hc_mui / 2 - tieu_chuan_cau_cong_mui, "LA.KHAC", _pt1, _pt2)

    KHT_tren_phai_tuybien0(xm6 - (dai7 * thuochuyen) / 2, hc_mui / 2 - tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, "Lưới thép", "8", 62.5, 0.7, "LA.TEXT", 150 + hc_mui / 2 - tieu_chuan_cau_cong_mui, 300, _pt1, _pt2)

    KHT_tren_phai_tuybien0(xm15, hc_mui - tieu_chuan_cau_cong_mui + 50, 0, "LA.DIM", 62, "Móc cẩu", "9", 62.5, 0.7, "LA.TEXT", 75, 300, _pt1, _pt2)

    Addline1(Lc_mui / 2 - dai9, hc_mui / 2 - tieu_chuan_cau_cong_mui, Lc_mui / 2 + 2 * dai9, hc_mui / 2 - tieu_chuan_cau_cong_mui, "LA.KHAC", _pt1, _pt2)

    KHT_tren_trai_tuybien0(Lc_mui / 2 + dai9 * 0.5, hc_mui / 2 - tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, churethep3, "7", 62.5, 0.7, "LA.TEXT", 150 + hc_mui / 2 - tieu_chuan_cau_cong_mui, 300, _pt1, _pt2)

    Addline1(xm12 + truc_thep + truc_luoi + truc_mc + truc_mc + truc_luoi, hc_mui / 2 - tieu_chuan_cau_cong_mui, xm12 + truc_thep + truc_luoi + truc_mc + truc_mc + truc_luoi + 6 * dai12, hc_mui / 2 - tieu_chuan_cau_cong_mui, "LA.KHAC", _pt1, _pt2)

    KHT_tren_trai_tuybien0(xm12 + truc_thep + truc_luoi + truc_mc + truc_mc + truc_luoi + dai12 * 3.5, hc_mui / 2 - tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, churethep1, "7", 62.5, 0.7, "LA.TEXT", 150 + hc_mui / 2 - tieu_chuan_cau_cong_mui, 300, _pt1, _pt2)

    ' Label "10" is the nose bar of diameter dkm.
    KHT_duoi_phai_0(xm1 + 0.5 * rong_ma, hc_mui / 2 - tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, "Mũi cọc " & "%%c" & dkm, "10", 62.5, 0.7, "LA.TEXT", 150 + hc_mui / 2, 400, _pt1, _pt2)

    KHT_duoi_phai_0(xm12 + truc_thep + truc_luoi + 0.5 * dai9, 0, 0, "LA.DIM", 62, churefe2, "6", 62.5, 0.7, "LA.TEXT", 150 + tieu_chuan_cau_cong_mui, 250, _pt1, _pt2)
    KHT_duoi_phai_0(xm12 + truc_thep + truc_luoi + 0.5 * dai9, hc_mui - 2 * tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, "", "", 62.5, 0.7, "LA.TEXT", 150 + hc_mui - tieu_chuan_cau_cong_mui, 250, _pt1, _pt2)

    Addline1(xm12 + truc_thep + truc_luoi + truc_mc + truc_mc + dai11, hc_mui / 2 - tieu_chuan_cau_cong_mui, xm12 + truc_thep + truc_luoi + truc_mc + truc_mc + 4 * dai11, hc_mui / 2 - tieu_chuan_cau_cong_mui, "LA.KHAC", _pt1, _pt2)

    KHT_duoi_phai_0(xm12 + truc_thep + truc_luoi + truc_mc + truc_mc + dai11 * 2.5, hc_mui / 2 - tieu_chuan_cau_cong_mui, 0, "LA.DIM", 62, churethep2, "7", 62.5, 0.7, "LA.TEXT", 150 + hc_mui / 2, 300, _pt1, _pt2)

    ' The hook block is selected as for the body, but by hc_mui.
    If hc_mui <= 200 Then
      NewProject("moccau200", "Data\Template.dwg")
      Insert_Block1(xm15, ym15, "moccau200", _pt1, _pt2)
      Insert_Block1(xm16, ym16, "moccau200", _pt1, _pt2)
    ElseIf hc_mui <= 250 Then
      NewProject("moccau250", "Data\Template.dwg")
      Insert_Block1(xm15, ym15, "moccau250", _pt1, _pt2)
      Insert_Block1(xm16, ym16, "moccau250", _pt1, _pt2)
    ElseIf hc_mui <= 300 Then
      NewProject("moccau300", "Data\Template.dwg")
      Insert_Block1(xm15, ym15, "moccau300", _pt1, _pt2)
      Insert_Block1(xm16, ym16, "moccau300", _pt1, _pt2)
    ElseIf hc_mui <= 350 Then
      NewProject("moccau350", "Data\Template.dwg")
      Insert_Block1(xm15, ym15, "moccau350", _pt1, _pt2)
      Insert_Block1(xm16, ym16, "moccau350", _pt1, _pt2)
    ElseIf hc_mui <= 400 Then
      NewProject("moccau400", "Data\Template.dwg")
      Insert_Block1(xm15, ym15, "moccau400", _pt1, _pt2)
      Insert_Block1(xm16, ym16, "moccau400", _pt1, _pt2)
    End If

    ' The tip dimension chains mirror the body's. The bottom chain, however, starts at the nose
    ' tip xm1, so the nose length dai_mui_coc gets its own dimension; the overall dimension still
    ' spans only xm3 to xm7.
    Dim dim3 As Decimal = hc_mui - tieu_chuan_cau_cong_mui
    Dim dim4 As Decimal = -tieu_chuan_cau_cong_mui
    AddDimok(xm3, dim3 + 150, xm15, dim3 + 150, 0, dim3 + 150 + 150, 0, _pt1, _pt2)
    AddDimok(xm15, dim3 + 150, xm16, dim3 + 150, 0, dim3 + 150 + 150, 0, _pt1, _pt2)
    AddDimok(xm16, dim3 + 150, xm8, dim3 + 150, 0, dim3 + 150 + 150, 0, _pt1, _pt2)

    AddDimok(xm1, dim4 - 175, xm3, dim4 - 175, 0, dim4 - 175 - 150, 0, _pt1, _pt2)
    AddDimok(xm3, dim4 - 175, xm6, dim4 - 175, 0, dim4 - 175 - 150, 0, _pt1, _pt2)
    AddDimok(xm6, dim4 - 175, xm7, dim4 - 175, 0, dim4 - 175 - 150, 0, _pt1, _pt2)

    AddDimok(xm3, dim4 - 175, xm7, dim4 - 175, 0, dim4 - 175 - 150 - 150, 0, _pt1, _pt2)

    AddDimok(xm1 - 50, ym4, xm1 - 50, ym11, xm1 - 50 - 150, 0, 90, _pt1, _pt2)
    AddDimok(xm7 + 50, ym7, xm8 + 50, ym8, xm7 + 50 + 150, 0, 90, _pt1, _pt2)

    AddTextok(xm3 + (Lc_mui / 2) - 300, ym3 - 700, "%%uĐOẠN CỌC MŨI", 62, "LA.TEXT", 0.7, 0, _pt1, _pt2)

    '6.3 vẽ móc cẩu: mũi cọc.
    AddPL22(Lc_mui / 2, ym11 + 25, Lc_mui / 2, ym11 + 100, "LA.MC", 5, _pt1, _pt2)
    AddTextok(Lc_mui / 2 + 15, ym11 + 25, "2", 70, "LA.TEXT", 0.7, 0, _pt1, _pt2)
    AddPL22(Lc_mui / 2, ym4 - 50, Lc_mui / 2, ym4 - 125, "LA.MC", 5, _pt1, _pt2)
    AddTextok(Lc_mui / 2 + 15, ym4 - 125, "2", 70, "LA.TEXT", 0.7, 0, _pt1, _pt2)

    'T3
    'Tạo điểm chèn bảng thống kê
    Dim bvx1 As Decimal = _pt1
    ' The detail sheet base sits 1600 below the tip base, which is 3100 below the pick point.
    Dim bvy1 As Decimal = _pt2 - 1600

    ' The ctx/cty pairs are fixed offsets from the insertion point of the CHI_TIET_COC block,
    ' which is placed at (0, 0) from bvx1/bvy1. They position the texts and dimensions over that
    ' block and do not scale with any input.
    Dim ctx1 As Decimal = -230
    Dim cty1 As Decimal = 170
    Dim ctx2 As Decimal = -230
    Dim cty2 As Decimal = -280
    Dim ctx3 As Decimal = 0
    Dim cty3 As Decimal = -700
    Dim ctx4 As Decimal = 600
    Dim cty4 As Decimal = -700
    Dim ctx5 As Decimal = 700
    Dim cty5 As Decimal = -600
    Dim ctx6 As Decimal = 700
    Dim cty6 As Decimal = 0
    Dim ctx7 As Decimal = 1370
    Dim cty7 As Decimal = 170
    Dim ctx8 As Decimal = 1370
    Dim cty8 As Decimal = -280
    Dim ctx9 As Decimal = 1600
    Dim cty9 As Decimal = -700
    Dim ctx10 As Decimal = 2200
    Dim cty10 As Decimal = -700
    Dim ctx11 As Decimal = 2300
    Dim cty11 As Decimal = -600
    Dim ctx12 As Decimal = 2300
    Dim cty12 As Decimal = 0
    Dim ctx13 As Decimal = 2740
    Dim cty13 As Decimal = -75
    Dim ctx14 As Decimal = 2740
    Dim cty14 As Decimal = -720
    Dim ctx15 As Decimal = 3280
    Dim cty15 As Decimal = -545
    Dim ctx16 As Decimal = 3720
    Dim cty16 As Decimal = -545
    Dim ctx17 As Decimal = 3200
    Dim cty17 As Decimal = -900
    Dim ctx18 As Decimal = 3800
    Dim cty18 As Decimal = -900
    Dim ctx19 As Decimal = 3980
    Dim cty19 As Decimal = -460
    Dim ctx20 As Decimal = 3980
    Dim cty20 As Decimal = -300
    Dim ctx21 As Decimal = 3980
    Dim cty21 As Decimal = -140
    Dim ctx22 As Decimal = 3980
    Dim cty22 As Decimal = -100
    Dim ctx23 As Decimal = 3980
    Dim cty23 As Decimal = -500
    Dim ctx24 As Decimal = 4669
    Dim cty24 As Decimal = 155
    Dim ctx25 As Decimal = 4669
    Dim cty25 As Decimal = -260
    Dim ctx26 As Decimal = 4669
    Dim cty26 As Decimal = -720
    Dim ctx27 As Decimal = 5147
    Dim cty27 As Decimal = -705
    Dim ctx28 As Decimal = 5527
    Dim cty28 As Decimal = -705
    Dim ctx29 As Decimal = 5087
    Dim cty29 As Decimal = -705
    Dim ctx30 As Decimal = 5605
    Dim cty30 As Decimal = -705
    Dim ctx31 As Decimal = 5733
    Dim cty31 As Decimal = -119
    Dim ctx32 As Decimal = 5733
    Dim cty32 As Decimal = -499
    Dim ctx33 As Decimal = 5733
    Dim cty33 As Decimal = -559
    Dim ctx34 As Decimal = 5733
    Dim cty34 As Decimal = -59
    Dim ctx35 As Decimal = -300
    Dim cty35 As Decimal = -1873
    Dim ctx36 As Decimal = -300
    Dim cty36 As Decimal = -2009
    Dim ctx37 As Decimal = 0
    Dim cty37 As Decimal = -2273
    Dim ctx38 As Decimal = 120
    Dim cty38 As Decimal = -2273
    Dim ctx39 As Decimal = 240
    Dim cty39 As Decimal = -2273
    Dim ctx40 As Decimal = 360
    Dim cty40 As Decimal = -2273
    Dim ctx41 As Decimal = 480
    Dim cty41 As Decimal = -2273
    Dim ctx42 As Decimal = -10
    Dim cty42 As Decimal = -2273
    Dim ctx43 As Decimal = 490
    Dim cty43 As Decimal = -2273
    Dim ctx44 As Decimal = 550
    Dim cty44 As Decimal = -2203
    Dim ctx45 As Decimal = 550
    Dim cty45 As Decimal = -2083
    Dim ctx46 As Decimal = 550
    Dim cty46 As Decimal = -1963
    Dim ctx47 As Decimal = 550
    Dim cty47 As Decimal = -1843
    Dim ctx48 As Decimal = 550
    Dim cty48 As Decimal = -1723
    Dim ctx49 As Decimal = 550
    Dim cty49 As Decimal = -1713
    Dim ctx50 As Decimal = 550
    Dim cty50 As Decimal = -2213
    Dim ctx51 As Decimal = 1497
    Dim cty51 As Decimal = -1578
    Dim ctx52 As Decimal = 1472
    Dim cty52 As Decimal = -2323
    Dim ctx53 As Decimal = 2156
    Dim cty53 As Decimal = -2395
    Dim ctx54 As Decimal = 2756
    Dim cty54 As Decimal = -2395
    Dim ctx55 As Decimal = 1436
    Dim cty55 As Decimal = -2395
    Dim ctx56 As Decimal = 2956
    Dim cty56 As Decimal = -2395
    Dim ctx57 As Decimal = 2311
    Dim cty57 As Decimal = -1571
    Dim ctx58 As Decimal = 1436
    Dim cty58 As Decimal = -2395
    ' The block is inserted before the texts and dimensions that are positioned by the offsets
    ' over it.
    NewProject("CHI_TIET_COC", "Data\Template.dwg")
    Insert_Block1(0, 0, "CHI_TIET_COC", bvx1, bvy1)

    AddTextok(ctx1, cty1, churefe1, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)
    AddTextok(ctx2, cty2, churefe5, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)

    ' The measured points here are fixed, 600 apart, while the real value hc_than is passed as the
    ' last argument. Every AddDim_edit_text call below follows this pattern.
    AddDim_edit_text(ctx3, cty3, ctx4, cty4, 0, cty3 - 150, 0, bvx1, bvy1, hc_than)
    AddDim_edit_text(ctx5, cty5, ctx6, cty6, ctx6 + 150, 0, 90, bvx1, bvy1, hc_than)

    AddTextok(ctx7, cty7, churefe2, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)
    AddTextok(ctx8, cty8, churethep3, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)
    AddDim_edit_text(ctx9, cty9, ctx10, cty10, 0, cty9 - 150, 0, bvx1, bvy1, hc_mui)
    AddDim_edit_text(ctx11, cty11, ctx12, cty12, ctx11 + 150, 0, 90, bvx1, bvy1, hc_mui)

    ' For the plate size strings, rong_ma 100, cao_ma 200 and day_ma 10 give tralai "-160x160x10"
    ' and tralai2 "-100x200x10".
    Dim tralai As String = "-" & 2 * (rong_ma - 20) & "x" & (cao_ma - 40) & "x" & day_ma
    AddTextok(ctx13, cty13, tralai, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)
    Dim tralai2 As String = "-" & rong_ma & "x" & cao_ma & "x" & day_ma
    AddTextok(ctx14, cty14, tralai2, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)

    AddDim_edit_text(ctx15, cty15, ctx16, cty16, 0, cty15 - 150, 0, bvx1, bvy1, cao_ma - 40)
    AddDim_edit_text(ctx17, cty17, ctx18, cty18, 0, cty17 - 150, 0, bvx1, bvy1, hc_than)
    AddDim_edit_text(ctx19, cty19, ctx20, cty20, ctx19 + 150, 0, 90, bvx1, bvy1, rong_ma - 20)
    AddDim_edit_text(ctx20, cty20, ctx21, cty21, ctx20 + 150, 0, 90, bvx1, bvy1, rong_ma - 20)
    AddDim_edit_text(ctx22, cty22, ctx23, cty23, ctx22 + 300, 0, 90, bvx1, bvy1, rong_ma * 2)
    AddTextok(ctx24, cty24, churefe1, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)
    AddTextok(ctx25, cty25, tralai, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)
    AddTextok(ctx26, cty26, tralai2, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)
    AddDim_edit_text(ctx27, cty27, ctx28, cty28, 0, cty27 - 150, 0, bvx1, bvy1, cao_ma - 40)
    AddDim_edit_text(ctx29, cty29, ctx30, cty30, 0, cty29 - 300, 0, bvx1, bvy1, cao_ma)
    AddDim_edit_text(ctx31, cty31, ctx32, cty32, ctx32 + 150, 0, 90, bvx1, bvy1, cao_ma - 40)
    AddDim_edit_text(ctx33, cty33, ctx34, cty34, ctx33 + 300, 0, 90, bvx1, bvy1, cao_ma)

    ' The mesh label uses the diameter of the body stirrups.
    AddTextok(ctx35, cty35, "Lưới %%c" & dai_fe_than, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)

    ' The mesh cell size is (hc_than - 50 - 10) / 4, rounded. hc_than 300 gives 60, shown as
    ' "60x60", with four cell dimensions and an overall value of 250 in each direction.
    Dim dk_coc As Decimal = (hc_than - 2 * tieu_chuan_cau_cong_mui - 10) / 4
    dk_coc = Math.Round(dk_coc, 0)
    AddTextok(ctx36, cty36, dk_coc & "x" & dk_coc, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)

    AddDim_edit_text(ctx37, cty37, ctx38, cty38, 0, cty37 - 150, 0, bvx1, bvy1, dk_coc)
    AddDim_edit_text(ctx38, cty38, ctx39, cty39, 0, cty38 - 150, 0, bvx1, bvy1, dk_coc)
    AddDim_edit_text(ctx39, cty39, ctx40, cty40, 0, cty38 - 150, 0, bvx1, bvy1, dk_coc)
    AddDim_edit_text(ctx40, cty40, ctx41, cty41, 0, cty40 - 150, 0, bvx1, bvy1, dk_coc)
    AddDim_edit_text(ctx42, cty42, ctx43, cty43, 0, cty42 - 300, 0, bvx1, bvy1, hc_than - 2 * tieu_chuan_cau_cong_mui)
    AddDim_edit_text(ctx44, cty44, ctx45, cty45, ctx44 + 150, 0, 90, bvx1, bvy1, dk_coc)
    AddDim_edit_text(ctx45, cty45, ctx46, cty46, ctx45 + 150, 0, 90, bvx1, bvy1, dk_coc)
    AddDim_edit_text(ctx46, cty46, ctx47, cty47, ctx46 + 150, 0, 90, bvx1, bvy1, dk_coc)
    AddDim_edit_text(ctx47, cty47, ctx48, cty48, ctx47 + 150, 0, 90, bvx1, bvy1, dk_coc)
    AddDim_edit_text(ctx49, cty49, ctx50, cty50, ctx49 + 300, 0, 90, bvx1, bvy1, hc_than - 2 * tieu_chuan_cau_cong_mui)

    ' The nose bar and tip main bar texts reuse the same strings as leaders 10 and 6.
    AddTextok(ctx51, cty51, "Mũi cọc %%c" & dkm, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)
    AddTextok(ctx52, cty52, churefe2, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)

    AddTextok(ctx57, cty57, "Đai xoắn %%c" & dai_fe_mui, 62, "LA.TEXT", 0.7, 0, bvx1, bvy1)
    AddDim_edit_text(ctx58, cty58, ctx53, cty53, 0, cty58 - 150, 0, bvx1, bvy1, " ")
    AddDim_edit_text(ctx53, cty53, ctx54, cty54, 0, cty53 - 150, 0, bvx1, bvy1, dai_mui_coc)
    AddDim_edit_text(ctx55, cty55, ctx56, cty56, 0, cty53 - 300, 0, bvx1, bvy1, dai_thep_mui)

    Dim ctx59 As Decimal = 6670
    Dim cty59 As Decimal = -600
    Dim ctx60 As Decimal = 6670
    Dim cty60 As Decimal = -50

    AddDim_edit_text(ctx59, cty59, ctx60, cty60, ctx59 - 150, 0, 90, bvx1, bvy1, hc_than)

    ' The schedule sits 3950 to the right of and 1713 below the detail base, and its header block
    ' is placed at (-150, 440) relative to that origin.
    Dim kc1 As Decimal = bvx1 + 3800 + 150
    Dim kc2 As Decimal = bvy1 - 1713
    NewProject("TIEUDE.BTKD", "Data\Template.dwg")
    Insert_Block1(-150, 440, "TIEUDE.BTKD", kc1, kc2)

    ' The table has 12 rows, one for each part number, and each row is 90 tall, so the vertical
    ' lines run from 90 down to -90 × 11 = -990.
    Dim ts3 As Decimal = 12

    Addline1(-150, 90, -150, (-90) * (ts3 - 1), "LA.BT", kc1, kc2)
    Addline1(0, 90, 0, (-90) * (ts3 - 1), "LA.BT", kc1, kc2)
    Addline1(100, 90, 100, (-90) * (ts3 - 1), "LA.BT", kc1, kc2)
    Addline1(705, 90, 705, (-90) * (ts3 - 1), "LA.BT", kc1, kc2)
    Addline1(830, 90, 830, (-90) * (ts3 - 1), "LA.BT", kc1, kc2)
    Addline1(1050, 90, 1050, (-90) * (ts3 - 1), "LA.BT", kc1, kc2)
    Addline1(1175, 90, 1175, (-90) * (ts3 - 1), "LA.BT", kc1, kc2)
    Addline1(1300, 90, 1300, (-90) * (ts3 - 1), "LA.BT", kc1, kc2)
    Addline1(1520, 90, 1520, (-90) * (ts3 - 1), "LA.BT", kc1, kc2)
    Addline1(1740, 90, 1740, (-90) * (ts3 - 1), "LA.BT", kc1, kc2)

    ' Row separators at 0, -90, …, -900 are drawn in two pieces, leaving the columns from -150 to
    ' 0 and from 100 to 705 without separators. The closing line at -990 spans the full width.
    For dong As Decimal = 0 To ts3 - 2
      Addline1(0, (-90) * dong, 100, (-90) * dong, "LA.BT", kc1, kc2)
      Addline1(705, (-90) * dong, 1740, (-90) * dong, "LA.BT", kc1, kc2)
    Next
    Addline1(-150, (-90) * (ts3 - 1), 1740, (-90) * (ts3 - 1), "LA.BT", kc1, kc2)

    Dim so_coc1 As Decimal = sl_coc_than
    Dim so_coc2 As Decimal = sl_coc_mui
    ' Each row's mass (the KL_ values) is total length × he_so_kl × diameter², rounded to 2
    ' places, where total length = piece length × pieces per pile × pile count.
    Dim he_so_kl As Decimal = 0.00000616537558266997D
    ' All six schedule blocks are requested from the template before any row is written.
    NewProject("TK_LUOI_COC", "Data\Template.dwg")
    NewProject("TK_MOCCAU_COC", "Data\Template.dwg")
    NewProject("TK_BANMA_COC", "Data\Template.dwg")
    NewProject("TK_THEPMUI_COC", "Data\Template.dwg")
    NewProject("TK_BANNOI_COC", "Data\Template.dwg")
    NewProject("TK_XOAN_COC", "Data\Template.dwg")

    ' Row 1 is the body main bars: pieces of length Lc_than, sl_FA_than per pile, over sl_coc_than
    ' piles. For example, 4 bars on 10 piles give 40 bars.
    Dim dai_Th As Decimal = Lc_than
    Dim D_than As Decimal = dk_fe_than
    Dim dai_than1 As Decimal = dai_Th
    Dim truke As Decimal = sl_FA_than
    Dim tong_than As Decimal = truke * so_coc1
    Dim dai_than2 As Decimal = dai_than1 * tong_than
    Dim KL_than As Decimal = Math.Round(dai_than2 * he_so_kl * D_than ^ 2, 2)
    Add_TK_Type1_Ex_MD(kc1, kc2, 1, dai_Th, D_than, truke, so_coc1)

    ' Row 2 is the body stirrups: a square of side hc_than - 50 plus two hooks of 60, so hc_than
    ' 300 gives 2 × (250 + 250) + 120 = 1120. The count per pile doubles the three half-length
    ' zones and subtracts the meshes: 18 + 20 + 10 with 3 meshes gives (48 - 3) × 2 = 90.
    Dim dai_ts As Decimal = hc_than - 2 * tieu_chuan_cau_cong_mui
    Dim rong_ts As Decimal = hc_than - 2 * tieu_chuan_cau_cong_mui
    Dim DK As Decimal = 60
    Dim D_thai1 As Decimal = dai_fe_than
    Dim chu_vi_thai1 As Decimal = ((dai_ts + rong_ts) * 2) + (2 * DK)
    Dim dai_theo_m As Decimal = Math.Round(((soledai + soledai2 + soledai3) - sl_luoi_thep) * 2, 0)
    Dim dai_theo_m1 As Decimal = dai_theo_m * so_coc1
    Dim dai_theo_m2 As Decimal = chu_vi_thai1 * dai_theo_m1
    Dim KL_than1 As Decimal = Math.Round(dai_theo_m2 * he_so_kl * D_thai1 ^ 2, 2)
    Add_TK_Type13_Ex_MD(kc1, kc2 - 90, 2, dai_ts, rong_ts, DK, D_thai1, dai_theo_m, so_coc1)

    ' Row 3 is the body meshes. There are about 60 between bars, giving round(250 / 60 + 1) = 5
    ' bars per direction, each 250 long in two directions, so 2500 per mesh. There are
    ' sl_luoi_thep × 2 meshes per pile, one group at each end.
    Dim so_duc1 As Decimal = Math.Round(((hc_than - 2 * tieu_chuan_cau_cong_mui) / 60) + 1, 0)
    Dim dai_duc1 As Decimal = (hc_than - 2 * tieu_chuan_cau_cong_mui) * so_duc1 * 2
    Dim D_duc1 As Decimal = dai_fe_than
    Dim dai_duc2 As Decimal = dai_duc1
    Dim soluong_duc1 As Decimal = sl_luoi_thep * 2
    Dim soluong_duc2 As Decimal = soluong_duc1 * so_coc1
    Dim dai_duc3 As Decimal = dai_duc2 * soluong_duc2
    Dim KL_than2 As Decimal = Math.Round(dai_duc3 * he_so_kl * D_duc1 ^ 2, 2)
    Add_TK_LUOI_COC(kc1, kc2 - 180, 3, dai_duc1, D_duc1, soluong_duc1, so_coc1)

    ' Row 4 is the hook bars: 2 × hc_than + 320 long (920 for a height of 300), two per pile, with
    ' diameter dkmc.
    Dim dai_ts2 As Decimal = 2 * hc_than + 200 + 120
    Dim D_than2 As Decimal = dkmc
    Dim dai_than3 As Decimal = dai_ts2
    Dim soluong_than3 As Decimal = 2
    Dim soluong_than4 As Decimal = soluong_than3 * so_coc1
    Dim dai_than4 As Decimal = dai_than3 * soluong_than4
    Dim KL_than3 As Decimal = Math.Round(dai_than4 * he_so_kl * D_than2 ^ 2, 2)
    Add_TK_MOCCAU_COC(kc1, kc2 - 270, 4, dai_ts2, D_than2, soluong_than3, so_coc1)

    ' Row 5 is the plates. The count passed is (2 × body piles + tip piles) / body piles, together
    ' with the body pile count, so 10 body and 10 tip piles give 3 per pile.
    Dim duong_kinh_coc1 As String = "-" & rong_ma & "x" & cao_ma & "x" & day_ma
    Dim Ma2 As Decimal = ""
    Dim Ma3 As Decimal = ""
    Dim dai_ban_the4 As Decimal = ((2 * so_coc1) + (1 * so_coc2)) / so_coc1
    Dim dai_ban_the5 As Decimal = (2 * so_coc1) + (1 * so_coc2)
    Dim Ma6 As Decimal = ""
    Dim Ma7 As Decimal = ""
    Add_TK_BANMA_COC(kc1, kc2 - 360, 5, duong_kinh_coc1, Ma2, dai_ban_the4, so_coc1)

    ' Row 6 mirrors row 1 for the tip: Lc_mui bars, sl_FA_mui per pile, over sl_coc_mui piles.
    Dim dai_Mu As Decimal = Lc_mui
    Dim D_mui1 As Decimal = dk_fe_mui
    Dim dai_mui1 As Decimal = dai_Mu
    Dim truke_mui As Decimal = sl_FA_mui
    Dim tong_mui As Decimal = truke_mui * so_coc2
    Dim dai_mui2 As Decimal = dai_mui1 * tong_mui
    Dim KL_mui As Decimal = Math.Round(dai_mui2 * he_so_kl * D_mui1 ^ 2, 2)
    TK_THEPMUI_COC(kc1, kc2 - 450, 6, dai_Mu, D_mui1, truke_mui, so_coc2)

    ' Row 7 mirrors row 2, using hc_mui for the stirrup square.
    Dim dai_ts3 As Decimal = hc_mui - 2 * tieu_chuan_cau_cong_mui
    Dim rong_ts3 As Decimal = hc_mui - 2 * tieu_chuan_cau_cong_mui
    Dim DK2 As Decimal = 60
    Dim D_thai2 As Decimal = dai_fe_mui
    Dim chu_vi_thai2 As Decimal = ((dai_ts3 + rong_ts3) * 2) + (2 * DK2)
    ' The tip stirrup count is built from the tip zone counts soledai7 to soledai9, halving the
    ' mesh count because the tip has meshes at one end only.
    Dim dai_theo_m3 As Decimal = Math.Round(((soledai7 + soledai8 + soledai9) - sl_luoi_thep / 2) * 2, 0)
    Dim dai_theo_m4 As Decimal = dai_theo_m3 * so_coc2
    Dim dai_theo_m5 As Decimal = chu_vi_thai2 * dai_theo_m4
    Dim KL_mui1 As Decimal = Math.Round(dai_theo_m5 * he_so_kl * D_thai2 ^ 2, 2)
    Add_TK_Type13_Ex_MD(kc1, kc2 - 540, 7, dai_ts3, rong_ts3, DK2, D_thai2, dai_theo_m3, so_coc2)

    ' Tip mesh length uses the bar count per direction at roughly 60 spacing, as for the body.
    ' For example 250 * 5 * 2 = 2500.
    Dim dai_luoi_mui As Decimal = (hc_mui - 2 * tieu_chuan_cau_cong_mui) * Math.Round(((hc_mui - 2 * tieu_chuan_cau_cong_mui) / 60) + 1, 0) * 2
    Dim D_luoi_mui As Decimal = dai_fe_mui
    Dim dai_luoi_mui2 As Decimal = dai_luoi_mui
    ' The tip has one mesh group per pile, so its count is sl_luoi_thep × 1, against × 2 for the
    ' body.
    Dim soluong_luoi_mui As Decimal = sl_luoi_thep * 1
    Dim soluong_luoi_mui2 As Decimal = soluong_luoi_mui * so_coc2
    Dim dai_luoi_mui3 As Decimal = dai_luoi_mui2 * soluong_luoi_mui2
    Dim KL_mui2 As Decimal = Math.Round(dai_luoi_mui3 * he_so_kl * D_luoi_mui ^ 2, 2)
    Add_TK_LUOI_COC(kc1, kc2 - 630, 8, dai_luoi_mui, D_luoi_mui, soluong_luoi_mui, so_coc2)

    ' Row 9 mirrors row 4 using hc_mui: a height of 300 again gives 920, two per tip pile.
    Dim dai_mui As Decimal = 2 * hc_mui + 200 + 120
    Dim D_mui As Decimal = dkmc
    Dim dai_mui3 As Decimal = dai_mui
    Dim soluong_mui2 As Decimal = 2
    Dim soluong_mui3 As Decimal = soluong_mui2 * so_coc2
    Dim dai_mui4 As Decimal = dai_mui3 * soluong_mui3
    Dim KL_mui3 As Decimal = Math.Round(dai_mui4 * he_so_kl * D_mui ^ 2, 2)
    Add_TK_MOCCAU_COC(kc1, kc2 - 720, 9, dai_mui, D_mui, soluong_mui2, so_coc2)

    ' Row 10 is the nose bar: one per tip pile, of length dai_thep_mui and diameter dkm.
    Dim Dai_thep_xoan_1 As Decimal = dai_thep_mui
    Dim D_bai_xoan_1 As Decimal = dkm
    Dim dai_xoan_2 As Decimal = Dai_thep_xoan_1
    Dim sl_xoan_1 As Decimal = 1
    Dim sl_xoan_2 As Decimal = sl_xoan_1 * so_coc2
    Dim dai_xoan_3 As Decimal = dai_xoan_2 * sl_xoan_2
    Dim KL_day_xoan_1 As Decimal = Math.Round(dai_xoan_3 * he_so_kl * D_bai_xoan_1 ^ 2, 2)
    Add_TK_Type1_Ex_MD(kc1, kc2 - 810, 10, Dai_thep_xoan_1, D_bai_xoan_1, sl_xoan_1, so_coc2)

    ' Row 11 is the spiral. Its length scales with the nose length as (dai_mui_coc / 60) × 900, so
    ' 300 gives 4500, and it uses the tip stirrup diameter.
    Dim Dai_thep_xoan_2 As Decimal = (dai_mui_coc / 60) * 900
    Dim D_bai_xoan_2 As Decimal = dai_fe_mui
    Dim dai_xoan_4 As Decimal = Dai_thep_xoan_2
    Dim sl_xoan_3 As Decimal = 1
    Dim sl_xoan_4 As Decimal = sl_xoan_3 * so_coc2
    Dim dai_xoan_5 As Decimal = dai_xoan_4 * sl_xoan_4
    Dim KL_day_xoan_2 As Decimal = Math.Round(dai_xoan_5 * he_so_kl * D_bai_xoan_2 ^ 2, 2)
    TK_XOAN_COC(kc1, kc2 - 900, 11, Dai_thep_xoan_2, D_bai_xoan_2, sl_xoan_3, so_coc2)

    Dim ty_le_coc As Decimal = so_coc1 / so_coc2
    Dim duong_kinh_coc0 As String = "-" & rong_ma & "x" & cao_ma & "x" & day_ma
    Dim Ma8 As Decimal = ""
    Dim Ma9 As Decimal = ""
    Dim sl_ban_noi As Decimal = 4
    Dim sl_ban_noi2 As Decimal = sl_ban_noi * ty_le_coc
    Dim Ma10 As Decimal = ""
    Dim Ma11 As Decimal = ""
    ' Like the rows above, joint plates are counted over all piles: 4 for each body pile's joint.
    TK_BANNOI_COC(kc1, kc2 - 990, 12, duong_kinh_coc0, Ma8, sl_ban_noi, so_coc1)

    Lc_than = CDec(txt_Lc_than.Text)
    Lc_mui = CDec(txt_Lc_mui.Text)
    hc_than = CDec(txt_Hc_than.Text)
    hc_mui = CDec(txt_Hc_mui.Text)
    dk_fe_than = CDec(txt_FA_than.Text)
    dk_fe_mui = CDec(txt_FA_mui.Text)
    sl_FA_than = CDec(txt_SL_FA_than.Text)
    sl_FA_mui = CDec(txt_SL_FA_mui.Text)

    dai_fe_than = CDec(txt_FA_dai_than.Text)
    dai_fe_mui = CDec(txt_FA_dai_mui.Text)

    L1 = CDec(txt_L1.Text)
    a1 = CDec(txt_A1.Text)
    L2 = CDec(txt_L2.Text)
    a2 = CDec(txt_A2.Text)
    L3 = CDec(txt_L3.Text)
    a3 = CDec(txt_A3.Text)

    cao_ma = CDec(txt_cao_ma.Text)
    rong_ma = CDec(txt_rong_ma.Text)
    day_ma = CDec(txt_day_ma.Text)

    dkm = CDec(txt_dkm.Text)
    dai_thep_mui = CDec(txt_dai_thep_mui.Text)
    dai_mui_coc = CDec(txt_dai_mui_coc.Text)
    dkmc = CDec(txt_dkmc.Text)
    sl_luoi_thep = CDec(txt_so_luoi_thep.Text)

    churefe1 = sl_FA_than & "%%c" & dk_fe_than
    churefe2 = sl_FA_mui & "%%c" & dk_fe_mui
    churefe3 = "%%c" & dai_fe_than & "a" & a1
    churefe4 = "%%c" & dai_fe_than & "a" & a2
    churefe5 = "%%c" & dai_fe_than & "a" & a3

    churethep1 = "%%c" & dai_fe_mui & "a" & a1
    churethep2 = "%%c" & dai_fe_mui & "a" & a2
    churethep3 = "%%c" & dai_fe_mui & "a" & a3

    delta_z = (hc_than - cao_ma) / 2
    delta_z2 = (hc_mui - cao_ma) / 2
  End Sub
End Class
