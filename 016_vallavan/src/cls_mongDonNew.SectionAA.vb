' Draws cross-section A-A of a single footing into the active drawing. A '$'-separated parameter
' string is parsed into numbers first. From those numbers the code places, in this order: the
' footing body, the lean concrete and its hatch, soil and slope marks, the base mesh bars, the
' column starter bars and stirrups, an optional bar schedule, the dimensions, optional sand and
' pile layers, and a title. Geometry is given to the drawing helpers as offsets from (x0, y0).
' That origin is the left face of the footing at its base. Shared module values set text height,
' dimension spacing, layers and hatch scale.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports CAD = Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface

Imports HH = System.Runtime.InteropServices.Marshal
Partial Public Class cls_mongDonNew
    ''' <summary>
    ''' The whole drawing runs inside a document lock. Quantities go to the solid helpers as SL, and
    ''' as SLA multiplied by SL.
    ''' </summary>
    Public Shared Function VeMongMDDon(x0 As Double, y0 As Double, Strings As String, B1 As Double, B2 As Double, B3 As Double, L1 As Double, L2 As Double, L3 As Double, H1 As Double, H2 As Double, H3 As Double, V1 As Double, V2 As Double, V3 As Double, V4 As Double, SH As String, SL As Double, SLA As Double, TenCK As String, SLCauKien As Double) As ObjectId
        Dim id As ObjectId = ObjectId.Null
        Using EDs.DOC.LockDocument()
            ' Fields 1 to 46 are read by index, so a string with fewer than 47 fields throws
            ' IndexOutOfRangeException. Fields 0, 2 to 5 and 8 to 10 are not read here.
            Dim Str() As String = Strings.Split("$"c)
            Dim c1 As Double, c2 As Double, c3 As Double, c4 As Double, c5 As Double, c6 As Double, c7 As Double, c8 As Double, c9 As Double, c10 As Double, c11 As Double, c12 As Double, c13 As Double, c14 As Double, c15 As Double, c16 As Double, c17 As Double
            Dim k1 As Double, k2 As Double, k3 As Double, k4 As Double, k5 As Double, k6 As Double, k7 As Double, k8 As Double, k9 As Double, k10 As Double, k11 As Double, k12 As Double, k13 As Double, k14 As Double, k15 As Double, k16 As Double, k17 As Double
            Dim k18 As Double, k19 As Double, k20 As Double, k21 As Double, k22 As Double, k23 As Double, k24 As Double, k25 As Double, k26 As Double, k27 As Double, k28 As Double
            Dim d1 As Double, d2 As Double, d3 As Double, d4 As Double
            Dim g1 As Double, g2 As Double, g3 As Double, g4 As Double, g5 As Double, g6 As Double
            Dim r1 As Double, r2 As Double, r3 As Double, r4 As Double, r5 As Double, r6 As Double
            Dim ktra_chieu_dai As Double
            ' TryParse leaves its target at 0 when a field is empty or not a number, so a missing
            ' value simply switches off the features tested with "> 0" further on.
            Double.TryParse(Str(1), c1)
            Double.TryParse(Str(6), c2) : Double.TryParse(Str(7), c3)

            Double.TryParse(Str(11), k1) : Double.TryParse(Str(12), k2) : Double.TryParse(Str(13), k3) : Double.TryParse(Str(14), k4) : Double.TryParse(Str(15), k5)
            Double.TryParse(Str(16), k6) : Double.TryParse(Str(17), d1) : Double.TryParse(Str(18), d2) : Double.TryParse(Str(19), k7) : Double.TryParse(Str(20), k8)
            Double.TryParse(Str(21), k9) : Double.TryParse(Str(22), k10) : Double.TryParse(Str(23), k11) : Double.TryParse(Str(24), k12) : Double.TryParse(Str(25), k13)
            Double.TryParse(Str(26), k14) : Double.TryParse(Str(27), k15) : Double.TryParse(Str(28), k16) : Double.TryParse(Str(29), k17) : Double.TryParse(Str(30), k18)
            Double.TryParse(Str(31), d3) : Double.TryParse(Str(32), d4)
            Double.TryParse(Str(33), c8) : Double.TryParse(Str(34), c6) : Double.TryParse(Str(35), c9) : Double.TryParse(Str(36), c10)
            Double.TryParse(Str(37), k19) : Double.TryParse(Str(38), k20) : Double.TryParse(Str(39), k21) : Double.TryParse(Str(40), k22)

            Double.TryParse(Str(41), k23) : Double.TryParse(Str(42), k24) : Double.TryParse(Str(43), k25) : Double.TryParse(Str(44), k26) : Double.TryParse(Str(45), k27) : Double.TryParse(Str(46), k28)

            cmd_Khoi3D.HinhMongDon(x0, y0, Strings, LA_BT, B1, B2, B3, L1, L2, L3, H1, H2, H3, V1, V2, V3, V4, "MD", Khoi3dMongDon, SL, SLA * SL, TenCK, SLCauKien)
            ' The lean concrete box starts d3 to the left of the origin and k8 below it. It is
            ' c8+B1+B2+B3+c6 wide across the footing and d3+L1+L2+L3+d4 long.
            cmd_Khoi3D.HinhHopChuNhat(x0 - d3, y0 - k8, Strings, LA_KHAC, c8 + B1 + B2 + B3 + c6, d3 + L1 + L2 + L3 + d4, k8, "MD", Khoi3dBeTongLot, SL, SLA * SL, TenCK, SLCauKien)
            ' The hatch uses origin-relative corners (-d3, -k8) and (L1+L2+L3+d4, 0), which is the
            ' section outline of the box drawn just before.
            HacthHCN(-d3, -k8, L1 + L2 + L3 + d4, 0, LA_KHAC, LA_KHAC, "AR-CONC", True, hatch_bt_MD, x0, y0)
            KyHieuFaR(L1 + L2 + L3, -k8 / 2, 0, 150, "LỚP BÊ TÔNG LÓT MÓNG", "", x0, y0, -1)
            Dim Chieu_cao_cu_ke As Double = 4 * caochu_MD
            Dim caybap_capphoi_cu_ke As Double = 686
            ' ktra_chieu_dai is the depth below the origin where the axis line and the horizontal
            ' dimensions begin. When either sand layer (k23 or k28) is drawn, 686 is added so the
            ' dimensions clear the layer. Example: caochu_MD = 250 gives 1000, or 1686 with a sand
            ' layer.
            If k23 > 0 OrElse k28 > 0 Then
                ktra_chieu_dai = 4 * caochu_MD + caybap_capphoi_cu_ke
            Else
                ktra_chieu_dai = 4 * caochu_MD
            End If

            ' The axis at x = k1 runs from the dimension baseline up to the footing top plus the
            ' anchorage length Neo_thep_MD() * k12.
            Addline3(k1, -ktra_chieu_dai, k1, H1 + H2 + H3 + Neo_thep_MD() * k12, LA_TRUC, "ByLayer", 5, x0, y0)
            ' A slope mark needs both d1 > 0 and a positive lean-concrete overhang on that side.
            ' The soil marks below depend only on the overhang.
            If d1 > 0 AndAlso d3 > 0 Then Ve_Giang_L(L1, H1 + H2 + H3 - d2, k7, L1, x0, y0)
            If d1 > 0 AndAlso d4 > 0 Then Ve_Giang_R(L1 + L2, H1 + H2 + H3 - d2, k7, d2, L3, x0, y0)
            If d3 > 0 Then Ve_Dat_L(L1, H1 + H2 + H3 - k6, L1, x0, y0)
            If d4 > 0 Then Ve_Dat_R(L1 + L2, H1 + H2 + H3 - k6, k6, L3, x0, y0)
            ChenCD_R(L1 + L2, H1 + H2 + H3, k5, x0, y0)
            ' The second level mark sits at the right edge of the base and carries the value
            ' H1+H2+H3-k5.
            ChenCD_R(L1 + L2 + L3, 0, H1 + H2 + H3 - k5, x0, y0)
            ' The column stub is drawn only when k19 = 0. It is centred in the middle span: its
            ' left face is at L1 + (L2 - c2) / 2.
            If k19 = 0 Then Ve_Cot_T1(L1 + (L2 - c2) / 2, H1 + H2 + H3, c2, 100, x0, y0)
            ' Bar count is spans plus one. Example: B1+B2+B3 = 1200, c9 = 50, k17 = 200 gives
            ' Ceiling(1100 / 200) + 1 = 7.
            Dim soluong_rai_bem As Double = Ceiling((B1 + B2 + B3 - 2 * c9) / k17) + 1
            Dim soluong_rai_daybe As Double = Ceiling((L1 + L2 + L3 - 2 * c9) / k18) + 1
            ' The two directions of the base mesh are stacked: one layer lies at cover c9 and the
            ' other at c9 + 2 * 10 = c9 + 20. Mark 2 bars also stop 25 beyond the cover at each
            ' end.
            Dim Khoangcach_truc_rai_daybe_theo_chieu_rong As Double = 10
            Dim Khoangcach_mep_Dam_dat_luoi_be_yeu_cau As Double = 25
            Dim rBeDayTren As Double, rBeDayDuoi As Double
            ' rBeDayTren is the height of the mark 1 bars above the base. rBeDayDuoi is the
            ' distance of the mark 1a bars below H1. k21 > 0 puts mark 1 on the outer layer;
            ' otherwise mark 1a gets the outer layer.
            If k21 > 0 Then
                rBeDayTren = c9
                rBeDayDuoi = c9 + 2 * Khoangcach_truc_rai_daybe_theo_chieu_rong
            Else
                rBeDayTren = c9 + 2 * Khoangcach_truc_rai_daybe_theo_chieu_rong
                rBeDayDuoi = c9
            End If
            ' k20 and k9 select the bar set. With k9 > 0, a top layer (marks 1a and 2a) is added
            ' to the bottom layer (marks 1 and 2). With k20 > 0 and k9 = 0, mark 1 becomes a
            ' single U-shaped bar. k20 > 0 also changes the helper used for mark 1 and its leader.
            If k20 > 0 Then
                If k9 > 0 Then
                    Dim rBeNgang As ObjectId = ObjectId.Null
                    ' rBeNgang starts as Null and is handed to AddTH22, then passed to the mark 1
                    ' leader.
                    AddTH22(x0, y0, c9, rBeDayTren, L1 + L2 + L3 - c9, rBeDayTren, "B", TenCK, SLA, "1", k15, soluong_rai_bem, rBeNgang, "MIVELIA.MBD.TCT.MB")
                    ' Example: L1+L2+L3 = 2000 and c9 = 50 give a mark 2 run that starts 75 from
                    ' the left face and is 1850 long.
                    AddTH2MC_Ar(x0 + Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9, y0 + c9 + Khoangcach_truc_rai_daybe_theo_chieu_rong, B1 + B2 + B3 - 2 * c9, L1 + L2 + L3 - 2 * (Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9), k18, TenCK, SLA, "2", k16, 1, "MIVELIA.MBD.TCT.MC")
                    ' The four points go up the left side, across at H1 - rBeDayDuoi, and down the
                    ' right side, giving an inverted U that ends at cover c9.
                    AddTH9(x0, y0, c9, c9, c9, H1 - rBeDayDuoi, L1 + L2 + L3 - c9, H1 - rBeDayDuoi, L1 + L2 + L3 - c9, c9, TenCK, SLA, "1a", k15, soluong_rai_bem, "MIVELIA.MBD.TCT.MB")
                    AddTH9MC_Ar(x0 + Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9, y0 + H1 - c9 - Khoangcach_truc_rai_daybe_theo_chieu_rong, H1 - 2 * c9, B1 + B2 + B3 - 2 * c9, H1 - 2 * c9, L1 + L2 + L3 - 2 * (Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9), k18, TenCK, SLA, "2a", k16, 1, "MIVELIA.MBD.TCT.MC")
                    KyHieuFaR(Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9, c9 + Khoangcach_truc_rai_daybe_theo_chieu_rong, -300, 50, "%%c" & k16 & ky_hieu_rai_thep_MD() & k18, "2", x0, y0, -1)
                    KyHieuFaLL(L1 + L2 + L3 - 150, rBeDayTren, -300, 50, "%%c" & k15 & ky_hieu_rai_thep_MD() & k17, "1", x0, y0, rBeNgang)
                    KyHieuFaR(Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9, H1 - c9 - Khoangcach_truc_rai_daybe_theo_chieu_rong, 200, 50, "%%c" & k16 & ky_hieu_rai_thep_MD() & k18, "2a", x0, y0, -1)
                    KyHieuFaL(L1 + L2 + L3 - 150, H1 - rBeDayDuoi, 200, 50, "%%c" & k15 & ky_hieu_rai_thep_MD() & k17, "1a", x0, y0, -1)

                Else
                    ' The points run down the left side, across at rBeDayTren, and back up the
                    ' right side, giving a U open at the top.
                    AddTH9T(x0, y0, c9, H1 - rBeDayTren, c9, rBeDayTren, L1 + L2 + L3 - c9, rBeDayTren, L1 + L2 + L3 - c9, H1 - rBeDayTren, TenCK, SLA, "1", k15, soluong_rai_bem, "MIVELIA.MBD.TCT.MB")
                    AddTH9MC_Ar(x0 + Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9, y0 + c9 + Khoangcach_truc_rai_daybe_theo_chieu_rong, H1 - 2 * c9, B1 + B2 + B3 - 2 * c9, H1 - 2 * c9, L1 + L2 + L3 - 2 * (Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9), k18, TenCK, SLA, "2", k16, 1, "MIVELIA.MBD.TCT.MC")
                    KyHieuFaR(Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9, c9 + Khoangcach_truc_rai_daybe_theo_chieu_rong, -300, 50, "%%c" & k16 & ky_hieu_rai_thep_MD() & k18, "2", x0, y0, -1)
                    KyHieuFaL(L1 + L2 + L3 - 150, rBeDayTren, 200, 50, "%%c" & k15 & ky_hieu_rai_thep_MD() & k17, "1", x0, y0, -1)
                End If
            Else
                If k9 > 0 Then
                    AddTH2(x0, y0, c9, rBeDayTren, L1 + L2 + L3 - c9, rBeDayTren, "B", TenCK, SLA, "1", k15, soluong_rai_bem, "MIVELIA.MBD.TCT.MB")
                    AddTH2MC_Ar(x0 + Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9, y0 + c9 + Khoangcach_truc_rai_daybe_theo_chieu_rong, B1 + B2 + B3 - 2 * c9, L1 + L2 + L3 - 2 * (Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9), k18, TenCK, SLA, "2", k16, 1, "MIVELIA.MBD.TCT.MC")
                    AddTH9(x0, y0, c9, c9, c9, H1 - rBeDayDuoi, L1 + L2 + L3 - c9, H1 - rBeDayDuoi, L1 + L2 + L3 - c9, c9, TenCK, SLA, "1a", k15, soluong_rai_bem, "MIVELIA.MBD.TCT.MB")
                    AddTH9MC_Ar(x0 + Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9, y0 + H1 - c9 - Khoangcach_truc_rai_daybe_theo_chieu_rong, H1 - 2 * c9, B1 + B2 + B3 - 2 * c9, H1 - 2 * c9, L1 + L2 + L3 - 2 * (Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9), k18, TenCK, SLA, "2a", k16, 1, "MIVELIA.MBD.TCT.MC")
                    KyHieuFaR(Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9, c9 + Khoangcach_truc_rai_daybe_theo_chieu_rong, -300, 50, "%%c" & k16 & ky_hieu_rai_thep_MD() & k18, "2", x0, y0, -1)
                    KyHieuFaL(L1 + L2 + L3 - 150, rBeDayTren, -300, 50, "%%c" & k15 & ky_hieu_rai_thep_MD() & k17, "1", x0, y0, -1)
                    KyHieuFaR(Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9, H1 - c9 - Khoangcach_truc_rai_daybe_theo_chieu_rong, 200, 50, "%%c" & k16 & ky_hieu_rai_thep_MD() & k18, "2a", x0, y0, -1)
                    KyHieuFaL(L1 + L2 + L3 - 150, H1 - rBeDayDuoi, 200, 50, "%%c" & k15 & ky_hieu_rai_thep_MD() & k17, "1a", x0, y0, -1)
                Else
                    AddTH2(x0, y0, c9, rBeDayTren, L1 + L2 + L3 - c9, rBeDayTren, "B", TenCK, SLA, "1", k15, soluong_rai_bem, "MIVELIA.MBD.TCT.MB")
                    AddTH2MC_Ar(x0 + Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9, y0 + c9 + Khoangcach_truc_rai_daybe_theo_chieu_rong, B1 + B2 + B3 - 2 * c9, L1 + L2 + L3 - 2 * (Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9), k18, TenCK, SLA, "2", k16, 1, "MIVELIA.MBD.TCT.MC")
                    KyHieuFaR(Khoangcach_mep_Dam_dat_luoi_be_yeu_cau + c9, c9 + Khoangcach_truc_rai_daybe_theo_chieu_rong, -300, 50, "%%c" & k16 & ky_hieu_rai_thep_MD() & k18, "2", x0, y0, -1)
                    KyHieuFaL(L1 + L2 + L3 - 150, rBeDayTren, 200, 50, "%%c" & k15 & ky_hieu_rai_thep_MD() & k17, "1", x0, y0, -1)
                End If
            End If
            ' twidth and twidth_RIGHT are the left and right starter-bar lines inside the column,
            ' each k22 in from a face. Example: L1 = 500, L2 = 1000, c2 = 300, k22 = 25 gives 875
            ' and 1125, which are c2 - 2*k22 = 250 apart.
            Dim twidth As Double = L1 + (L2 - c2) / 2 + k22
            Dim twidth_RIGHT As Double = L1 + L2 - (L2 - c2) / 2 - k22

            Dim ChenhCotLap54 As Double
            ' The sign of each offset chooses which way the bar foot runs from the bar line. The
            ' left foot turns negative when L1 is larger than thep_chan_Cot_MD(); the right foot
            ' turns negative when L3 is smaller.
            If L1 > thep_chan_Cot_MD() Then
                ChenhCotLap54 = -thep_chan_Cot_MD()
            Else : ChenhCotLap54 = thep_chan_Cot_MD()
            End If
            Dim ChenhCotLap54B As Double
            If L3 < thep_chan_Cot_MD() Then
                ChenhCotLap54B = -thep_chan_Cot_MD()
            Else : ChenhCotLap54B = thep_chan_Cot_MD()
            End If
            Dim chieucao As Double
            Dim chieu_cao_2 As Double
            Dim n_stringType As String
            ' With k19 = 1 the bars stop at the footing top. Otherwise the rounded anchorage is
            ' added. With c10 = 1 the middle and right bars get twice the anchorage and the mark
            ' "3a", so their ends are staggered from the left bar.
            If k19 = 1 Then
                chieucao = H1 + H2 + H3
                chieu_cao_2 = chieucao
                n_stringType = "3"
            Else
                If c10 = 1 Then
                    chieucao = H1 + H2 + H3 + Math.Round(Neo_thep_MD() * k12, 0)
                    chieu_cao_2 = H1 + H2 + H3 + 2 * Math.Round(Neo_thep_MD() * k12, 0)
                    n_stringType = "3a"

                Else
                    chieucao = H1 + H2 + H3 + Math.Round(Neo_thep_MD() * k12, 0)
                    chieu_cao_2 = chieucao
                    n_stringType = "3"

                End If
            End If
            ' The left corner bar has a foot from twidth + ChenhCotLap54 to twidth at height c9 +
            ' 20, then rises to chieucao. Its count is (k11 + 4) / 2.
            AddTH6CC(x0, y0, twidth + ChenhCotLap54, c9 + 2 * Khoangcach_truc_rai_daybe_theo_chieu_rong, twidth, c9 + 2 * Khoangcach_truc_rai_daybe_theo_chieu_rong, twidth, chieucao, "L", TenCK, SLA, "3", k12, (k11 + 4) / 2, "MIVELIA.MBD.TCT.MB")

            Dim n_soluong_thep_giang_1 As Double
            Dim n_khoangcach_thep_giang_1 As Double

            ' Half of k10 goes along this face. Example: k10 = 8 gives 4 bars spaced (300 - 50) /
            ' 3 = 83.33. The loop places only the two inner bars, at 83.33 and 166.67, because the
            ' corner bars come from the separate left and right calls. k10 = 2 makes the divisor
            ' zero, and the loop then runs no times.
            n_soluong_thep_giang_1 = (k10 - 0) / 2 ' so luong 
            n_khoangcach_thep_giang_1 = (c2 - 2 * k22) / (n_soluong_thep_giang_1 - 1)
            For i As Integer = 1 To n_soluong_thep_giang_1 - 2
                Dim start_x_2 As Double = i * n_khoangcach_thep_giang_1
                AddTH6CC(x0 + start_x_2, y0, twidth + ChenhCotLap54, c9 + 2 * Khoangcach_truc_rai_daybe_theo_chieu_rong, twidth, c9 + 2 * Khoangcach_truc_rai_daybe_theo_chieu_rong, twidth, chieu_cao_2, "L", TenCK, SLA, n_stringType, k12, 2, "MIVELIA.MBD.TCT.MB")
            Next

            ' The right corner bar uses the raised height and n_stringType, so it is marked "3a"
            ' when c10 = 1, unlike the left bar.
            AddTH6CC(x0, y0, twidth_RIGHT + ChenhCotLap54B, c9 + 2 * Khoangcach_truc_rai_daybe_theo_chieu_rong, twidth_RIGHT, c9 + 2 * Khoangcach_truc_rai_daybe_theo_chieu_rong, twidth_RIGHT, If(c10 = 1, chieu_cao_2, chieucao), "R", TenCK, SLA, n_stringType, k12, (k11 + 4) / 2, "MIVELIA.MBD.TCT.MB")
            Dim soluong_Dai_14 As Double
            ' The stirrup zone is H1+H2+H3-k22-150 tall when k19 = 1, and H1+H2+H3-100 otherwise.
            ' The spacing variable is reused: it now holds the zone height divided by (count - 1).
            ' A count of 1 divides by zero.
            If k19 = 1 Then
                soluong_Dai_14 = Ceiling((H1 + H2 + H3 - k22 - 150) / k14)
                n_khoangcach_thep_giang_1 = (H1 + H2 + H3 - k22 - 150) / (soluong_Dai_14 - 1)
            Else
                soluong_Dai_14 = Ceiling((H1 + H2 + H3 + 50 - 150) / k14)
                n_khoangcach_thep_giang_1 = (H1 + H2 + H3 + 50 - 150) / (soluong_Dai_14 - 1)
            End If
            Dim Ke_dai_tren_tra4dai As Double
            Dim Ke_dai_duoi_m4dai As Double
            ' Example: zone 800 and k14 = 200 give 4 stirrups at 0, 266.67, 533.33 and 800.
            ' Ke_dai_tren_tra4dai and Ke_dai_duoi_m4dai record the heights of the fifth and sixth
            ' stirrups; with fewer stirrups they stay 0, and the leaders then sit at the base.
            For i As Integer = 0 To soluong_Dai_14 - 1
                Dim khoangcachThep14Dai As Double = i * n_khoangcach_thep_giang_1
                AddTH14Dai(x0, y0 + khoangcachThep14Dai, twidth, 150, c2 - 2 * k22, c3 - 2 * k22, TenCK, SLA, "4", k13, 1, "MIVELIA.MBD.TCT.MC")
                If i = 4 Then Ke_dai_tren_tra4dai = khoangcachThep14Dai
                If i = 5 Then Ke_dai_duoi_m4dai = khoangcachThep14Dai
            Next

            ' The stirrup leader starts midway across the inner width c2 - 2*k22.
            KyHieuFaR(twidth + (c2 - 2 * k22) / 2, Ke_dai_tren_tra4dai, 100, L2 / 2, "%%c" & k13 & ky_hieu_rai_thep_MD() & k14, "4", x0, y0, -1)
            ' Because + binds tighter than &, k10 + k11 is added as numbers before joining the
            ' text. Example: k10 = 8, k11 = 4, k12 = 16 gives "12%%c16", where %%c is the AutoCAD
            ' diameter symbol.
            KyHieuFaL(twidth, Ke_dai_duoi_m4dai + 50, 0, L2 / 2, k10 + k11 & "%%c" & k12, "3", x0, y0, -1)


            ' The schedule is laid out leftward from x0 - 1000, one column every 3 * caochu_MD.
            ' Both vertical bars start at the mesh height c9 + 20. With c10 = 1 the first bar
            ' shows the staggered height as "3a".
            If molSYS_VAR2.TuyenTinh Then
                Dim Chieucaochu As Double = caochu_MD
                Dim Makauxychu As Double
                Makauxychu = 3 * Chieucaochu

                Dim Vitribatdau_toado_x As Double = x0 - 1000
                Dim Vitribatdau_toado_y As Double = y0 + c9 + 2 * Khoangcach_truc_rai_daybe_theo_chieu_rong
                Dim n_so1 As Integer = 0
                Dim thep_ngang_6 As Double = (k11 + 4) / 2
                If c10 = 1 Then

                    HelpPFD_TuyenTinh.AddLBarY_TuyenTinh(Vitribatdau_toado_x - n_so1 * Makauxychu, y0 + chieu_cao_2, Vitribatdau_toado_y, False, TenCK, SLA, "3a", k12, thep_ngang_6, "MIVELIA.MBD.TCT.MB")
                    n_so1 += 1
                    HelpPFD_TuyenTinh.AddLBarY_TuyenTinh(Vitribatdau_toado_x - n_so1 * Makauxychu, y0 + chieucao, Vitribatdau_toado_y, True, TenCK, SLA, "3", k12, thep_ngang_6, "MIVELIA.MBD.TCT.MB")
                    n_so1 += 1
                Else
                    HelpPFD_TuyenTinh.AddLBarY_TuyenTinh(Vitribatdau_toado_x - n_so1 * Makauxychu, y0 + chieucao, Vitribatdau_toado_y, False, TenCK, SLA, "3", k12, thep_ngang_6, "MIVELIA.MBD.TCT.MB")
                    n_so1 += 1
                    HelpPFD_TuyenTinh.AddLBarY_TuyenTinh(Vitribatdau_toado_x - n_so1 * Makauxychu, y0 + chieucao, Vitribatdau_toado_y, True, TenCK, SLA, "3", k12, thep_ngang_6, "MIVELIA.MBD.TCT.MB")
                    n_so1 += 1
                End If

                ' Two extra column steps leave a gap, so the stirrup shape lands at x0 - 1000 - 12
                ' * caochu_MD.
                n_so1 += 2
                Dim Vitribatdau_toado_x_thep4 As Double = Vitribatdau_toado_x - n_so1 * Makauxychu
                Dim cd4d As Double = c2 - 2 * k22
                Dim cr4d As Double = c3 - 2 * k22
                HelpPFD_TuyenTinh.AddTH14_TuyenTinh(Vitribatdau_toado_x_thep4, y0, 0, 0, cd4d, cr4d, 0, TenCK, SLA, "4", k13, soluong_Dai_14, "MIVELIA.MBD.TCT.MB")
            End If

            'Ve Truc, kich thuoc
            If d3 > 0 Then AddDimSXC(-d3, -ktra_chieu_dai, 0, -ktra_chieu_dai, 0, -ktra_chieu_dai - kc2dim, 0, x0, y0, 0)
            ' The first row of horizontal dimensions chains the left overhang, origin to axis,
            ' axis to right face, and right overhang. It sits kc2dim below the baseline, and the
            ' overall length sits 2 * kc2dim below.
            If k1 > 0 Then AddDimSXC(0, -ktra_chieu_dai, k1, -ktra_chieu_dai, 0, -ktra_chieu_dai - kc2dim, 0, x0, y0, 0)
            If k1 < L1 + L2 + L3 Then AddDimSXC(k1, -ktra_chieu_dai, L1 + L2 + L3, -ktra_chieu_dai, 0, -ktra_chieu_dai - kc2dim, 0, x0, y0, 0)
            If d4 > 0 Then AddDimSXC(L1 + L2 + L3, -ktra_chieu_dai, L1 + L2 + L3 + d4, -ktra_chieu_dai, 0, -ktra_chieu_dai - kc2dim, 0, x0, y0, 0)
            AddDimSXC(0, -ktra_chieu_dai, L1 + L2 + L3, -ktra_chieu_dai, 0, -ktra_chieu_dai - 2 * kc2dim, 0, x0, y0, 0)
            ' Vertical dimensions stand at x = -4 * caochu_MD: lean concrete, H1, H2 (only when
            ' non-zero), H3, and the anchorage when k19 = 0. The total sits one more kc2dim out.
            AddDimSXC(-Chieu_cao_cu_ke, -k8, -Chieu_cao_cu_ke, 0, -Chieu_cao_cu_ke - kc2dim, 0, 90, x0, y0, 0)
            AddDimSXC(-Chieu_cao_cu_ke, 0, -Chieu_cao_cu_ke, H1, -Chieu_cao_cu_ke - kc2dim, 0, 90, x0, y0, 0)
            If H2 > 0 Then AddDimSXC(-Chieu_cao_cu_ke, H1, -Chieu_cao_cu_ke, H1 + H2, -Chieu_cao_cu_ke - kc2dim, 0, 90, x0, y0, 0)
            AddDimSXC(-Chieu_cao_cu_ke, H1 + H2, -Chieu_cao_cu_ke, H1 + H2 + H3, -Chieu_cao_cu_ke - kc2dim, 0, 90, x0, y0, 0)

            If k19 = 0 Then AddDimSXC(-Chieu_cao_cu_ke, H1 + H2 + H3, -Chieu_cao_cu_ke, H1 + H2 + H3 + Neo_thep_MD() * k12, -Chieu_cao_cu_ke - kc2dim, 0, 90, x0, y0, 0)
            AddDimSXC(-Chieu_cao_cu_ke, 0, -Chieu_cao_cu_ke, H1 + H2 + H3, -Chieu_cao_cu_ke - 2 * kc2dim, 0, 90, x0, y0, 0)

            ' This dimensions the middle span L1 to L1+L2 just below the footing top.
            AddDimSXC(L1, H1 + H2 + H3 - Chieu_cao_cu_ke, L1 + L2, H1 + H2 + H3 - Chieu_cao_cu_ke, 0, H1 + H2 + H3 - Chieu_cao_cu_ke - kc2dim, 0, x0, y0, 0)
            ' The sand layer is k27 thick under the lean concrete.
            If k23 > 0 Then
                HacthHCN(-d3, -k8 - k27, L1 + L2 + L3 + d4, -k8, LA_KHAC, LA_KHAC, "AR-SAND", False, hatch_bt_MD, x0, y0)
                ' Ten pile hatches are spaced by a tenth of d3+L1+L2+L3+2*k8+k25. Example:
                ' 100+2000+200+100 = 2400 gives steps of 240, starting at -d3. Each hatch is k25
                ' wide and runs from -686 up to -k8.
                Dim Tu_so_nho_de_chia_khoang_cach_rai_cu_tram As Double = (d3 + L1 + L2 + L3 + 2 * k8 + k25) / 10
                Dim Khoang_cach_ban_dau As Double = 0
                For i As Integer = 1 To 10
                    If k23 > 0 Then HacthCuTram(-d3 + Khoang_cach_ban_dau, -caybap_capphoi_cu_ke, -d3 + Khoang_cach_ban_dau + k25, -k8, LA_KHAC, LA_KHAC, "ANSI34", False, hatch_bt_MD() * 3, x0, y0)
                    Khoang_cach_ban_dau += Tu_so_nho_de_chia_khoang_cach_rai_cu_tram

                Next
                KyHieuFaR(L1 + L2 + L3, -k8 - k27 / 2, 0, 150, "LỚP CÁT ĐỆM ĐẦU CỪ", "", x0, y0, -1)
                ' k24 is divided by 1000 so the label shows metres, while k25 is shown as
                ' millimetres.
                KyHieuFaR(L1 + L2 + L3 + k25, -k8 - k27 - 100, 0, 150, "CỪ TRÀM L=" & k24 / 1000 & "M, ĐK=" & k25 & "MM, MẬT ĐỘ " & k26 & "CÂY/M2", "", x0, y0, -1)


            End If
            ' This sand layer has the fixed thickness 686, the same value added to ktra_chieu_dai.
            If k28 > 0 Then
                HacthHCN(-d3, -k8 - caybap_capphoi_cu_ke, L1 + L2 + L3 + d4, -k8, LA_KHAC, LA_KHAC, "AR-SAND", False, hatch_bt_MD, x0, y0)
                KyHieuFaR(L1 + L2 + L3, -k8 - caybap_capphoi_cu_ke / 2, 0, 150, "LỚP CÁT ĐỆM ĐÁY MÓNG", "", x0, y0, -1)
            End If
            ' The title is placed under the outer dimension row, a further 5 * Neo_thep_MD below
            ' it, and is shifted 310 left of mid-length.
            AddTextSXC((L1 + L2 + L3) / 2 - 310, -ktra_chieu_dai - 2 * kc2dim - 5 * Neo_thep_MD, "%%uMẶT CẮT A-A", caochu_MD * 1.5, LA_TEXT, 0.7, 0, x0, y0, False)
        End Using
        Return id
    End Function

End Class
