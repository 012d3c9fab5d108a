' Reads the form's text boxes and combo boxes as Decimal values, asks for an insertion point, and
' draws a section into the current drawing: outline polylines, bar lines, hatched dots and hooked
' links, numbered bar labels, dimensions, two "NGAN.NUOC" blocks, a title block and schedule rows.
' Every section coordinate is built in local units, multiplied by ty_le_ban and handed to the
' helpers with pt.X and pt.Y, so pt is the origin the whole section hangs from. The combo text
' "Vách giữa" selects a 16-point outline stepped on both faces. Any other value selects a 13-point
' outline shifted right by Hc_TAI_DAY, with fewer corner bars, labels and schedule rows.
Imports Autodesk.AutoCAD.Geometry

Partial Public Class main_Vach_Be
    Inherits Form

    ''' <summary>
    ''' Order matters here. The point pick must finish before any geometry, because every helper
    ''' call is offset by pt. The dimension style is created before any dimension names it. The
    ''' schedule rows come after the title block because they share its origin PX1, PY1.
    ''' </summary>
    Sub VE_VACH_BE()
        ' Any statement that throws stops the drawing. The message is shown and the form is
        ' shown again so the input can be corrected.
        On Error GoTo LoiNhap
        ' On success the form stays hidden. Only the cancel path and the error handler call
        ' Me.Show again.
        Me.Hide()
        ' pt is handed to the pick and afterwards serves as the base point for every section
        ' helper call below.
        Call ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt...")
        ' When SYS_GET_OUT2 is True after the pick, nothing is parsed or drawn and the form comes
        ' back.
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If
        'Xử lý dữ liệu nhập vào
        Dim STen_Vach As String = txt_Ten_V.Text
        ' Each assignment converts the box text to Decimal implicitly, which needs Option Strict
        ' off. Empty or non-numeric text raises a conversion error that jumps to LoiNhap before
        ' any geometry is drawn.
        Dim V_L As Decimal = txt_L_V.Text
        Dim SL As Decimal = txt_SL_V.Text
        Dim CDN_V As Decimal = txt_CDN_V.Text
        Dim CDD_V As Decimal = txt_CDD_V.Text
        Dim H_NAP As Decimal = txt_H_NAP_V.Text
        Dim H_DAY As Decimal = txt_H_DAY_V.Text
        Dim B_Thanh As Decimal = txt_B_THANH_V.Text
        Dim V_NAP_TRONG As Decimal = txt_V_NAP_TRONG.Text
        Dim V_NAP_NGOAI As Decimal = txt_V_NAP_NGOAI.Text
        Dim Hd_Mach_Ngung_tren As Decimal = txt_Mach_Ngung_tren.Text
        Dim V_DAY_TRONG As Decimal = txt_V_DAY_TRONG.Text
        Dim V_DAY_NGOAI As Decimal = txt_V_DAY_NGOAI.Text
        Dim Hc_TAI_DAY As Decimal = txt_TAI_DAY.Text
        Dim Hc_Mach_Ngung_duoi As Decimal = txt_Mach_Ngung_duoi.Text
        Dim NorlazoVe_Thep_V As Decimal = txt_Norlazo_Ve_V.Text
        ' ty_le_ban scales every section coordinate and text height. With ty_le_ban = 2, a B_Thanh
        ' of 300 is drawn 600 units wide. The title block and schedule offsets further down are
        ' not multiplied by it.
        Dim ty_le_ban As Decimal = txt_TY_LE_HINH.Text

        ' In each pair, the first value follows the diameter sign in the labels and the second is
        ' a spacing that later divides a length. A 0 spacing on the path taken raises a division
        ' error, which LoiNhap catches.
        Dim FA1_va_V As Decimal = cob_FA1_V.Text
        Dim FA1_va_Va As Decimal = cob_FA1_V_a.Text
        Dim FA2_va_V As Decimal = cob_FA2_V.Text
        Dim FA2_va_Va As Decimal = cob_FA2_V_a.Text
        Dim FA3_va_V As Decimal = cob_FA3_V.Text
        Dim FA3_va_Va As Decimal = cob_FA3_V_a.Text
        Dim FA4_va_V As Decimal = cob_FA4_V.Text
        Dim FA4_va_Va As Decimal = cob_FA4_V_a.Text

        ' In the "Vách giữa" outline the wall body spans X = EPSR to EPSR + B_Thanh, which leaves
        ' EPSR (700 before scaling) on each side.
        Dim EPSR As Decimal = 700
        'tạo dimstyle theo tỉ lệ
        Call Create_Dim_Style_Scale(ty_le_ban)
        'Tạo điểm tăng
        If cob_LOAI_VACH.Text = "Vách giữa" Then
            'Tạo điểm chèn PL
            Dim X(16) As Decimal
            Dim Y(16) As Decimal
            ' Y runs from 0 up to H_DAY + CDD_V + H_NAP at Y(9). Example at scale 1 with B_Thanh
            ' 300, H_DAY 500, CDD_V 3000 and H_NAP 500: X(2) = 1700, Y(3) = 500 and Y(9) = 4000.
            X(1) = 0 * ty_le_ban : Y(1) = ty_le_ban * 0
            X(2) = (2 * EPSR + B_Thanh) * ty_le_ban : Y(2) = ty_le_ban * 0
            X(3) = X(2) : Y(3) = ty_le_ban * H_DAY
            X(4) = (EPSR + B_Thanh + V_DAY_TRONG) * ty_le_ban : Y(4) = Y(3)
            X(5) = (EPSR + B_Thanh) * ty_le_ban : Y(5) = ty_le_ban * (H_DAY + V_DAY_TRONG)
            ' Y(6) reduces to H_DAY + CDD_V − V_NAP_TRONG. Points 4–5 and 6–7 are therefore 45°
            ' corner cuts of sizes V_DAY_TRONG and V_NAP_TRONG on the face X = EPSR + B_Thanh.
            X(6) = X(5) : Y(6) = ty_le_ban * (H_DAY + V_DAY_TRONG + CDD_V - V_DAY_TRONG - V_NAP_TRONG)
            X(7) = (EPSR + B_Thanh + V_NAP_TRONG) * ty_le_ban : Y(7) = ty_le_ban * (H_DAY + CDD_V)
            X(8) = X(2) : Y(8) = Y(7)
            X(9) = X(2) : Y(9) = ty_le_ban * (H_DAY + CDD_V + H_NAP)
            X(10) = 0
            Y(10) = Y(9)
            X(11) = X(10) : Y(11) = Y(8)
            ' Points 12–15 give the face X = EPSR the same treatment: a 45° cut of V_NAP_NGOAI at
            ' the top and one of V_DAY_NGOAI at the bottom.
            X(12) = (EPSR - V_NAP_NGOAI) * ty_le_ban : Y(12) = Y(11)
            X(13) = (EPSR) * ty_le_ban : Y(13) = ty_le_ban * (H_DAY + CDD_V - V_NAP_NGOAI)
            X(14) = EPSR * ty_le_ban : Y(14) = ty_le_ban * (H_DAY + V_DAY_NGOAI)
            X(15) = (EPSR - V_DAY_NGOAI) * ty_le_ban : Y(15) = Y(4)
            X(16) = X(1) : Y(16) = Y(3)

            ' The outline is built from two six-point polylines, one per face, and two plain lines
            ' across the bottom (points 1–2) and top (points 9–10). The four vertical gaps this
            ' leaves (16–1, 11–10, 8–9 and 2–3) are exactly the ones passed to NetCatY below.
            AddPL6(X(11), Y(11), X(12), Y(12), X(13), Y(13), X(14), Y(14), X(15), Y(15), X(16), Y(16), LA_BT, 2, False, pt.X, pt.Y)
            AddPL6(X(3), Y(3), X(4), Y(4), X(5), Y(5), X(6), Y(6), X(7), Y(7), X(8), Y(8), LA_BT, 2, False, pt.X, pt.Y)
            Addline1(X(1), Y(1), X(2), Y(2), LA_BT, pt.X, pt.Y)
            Addline1(X(9), Y(9), X(10), Y(10), LA_BT, pt.X, pt.Y)
            'tạo net càt dài
            NetCatY(X(1), Y(1), X(16), Y(16), LA_KHAC, 30 * ty_le_ban, pt.X, pt.Y)
            NetCatY(X(11), Y(11), X(10), Y(10), LA_KHAC, 30 * ty_le_ban, pt.X, pt.Y)
            NetCatY(X(8), Y(8), X(9), Y(9), LA_KHAC, 30 * ty_le_ban, pt.X, pt.Y)
            NetCatY(X(2), Y(2), X(3), Y(3), LA_KHAC, 30 * ty_le_ban, pt.X, pt.Y)
            'Thép cản mưa: 
            Dim XT(4), YT(4) As Decimal
            ' This bar line is a U open towards the face X = EPSR. It starts at X(13) one cover
            ' below the top, crosses to one cover inside the opposite face, drops to one cover
            ' above the base, and ends back at X(14).
            XT(1) = X(13)
            YT(1) = Y(9) - NorlazoVe_Thep_V * ty_le_ban
            XT(2) = X(6) - NorlazoVe_Thep_V * ty_le_ban
            YT(2) = YT(1)
            XT(3) = XT(2)
            YT(3) = Y(2) + NorlazoVe_Thep_V * ty_le_ban
            XT(4) = X(14)
            YT(4) = Y(2) + NorlazoVe_Thep_V * ty_le_ban
            AddPL4(XT(1), YT(1), XT(2), YT(2), XT(3), YT(3), XT(4), YT(4), LA_TC, 2, False, pt.X, pt.Y)
            'TH2:
            Dim XTA(4), YTA(4) As Decimal
            ' This is the mirror U: its vertical leg sits one cover inside X = EPSR and its ends
            ' reach the opposite face at X(6) and X(5). AddPL4 receives the points in the order 2,
            ' 1, 4, 3, so this polyline starts at the X(6) end.
            XTA(1) = X(13) + NorlazoVe_Thep_V * ty_le_ban
            YTA(1) = Y(9) - NorlazoVe_Thep_V * ty_le_ban
            XTA(2) = X(6)
            YTA(2) = YTA(1)
            XTA(3) = X(5)
            YTA(3) = Y(2) + NorlazoVe_Thep_V * ty_le_ban
            XTA(4) = XTA(1)
            YTA(4) = Y(2) + NorlazoVe_Thep_V * ty_le_ban
            AddPL4(XTA(2), YTA(2), XTA(1), YTA(1), XTA(4), YTA(4), XTA(3), YTA(3), LA_TC, 2, False, pt.X, pt.Y)
            'Vẽ đai
            Dim FA_dai As Decimal = cob_FA2_V_a.Text
            ' Math.Round on a Decimal uses banker's rounding by default. CDD_V 3000 at spacing 200
            ' gives 15, and at 240 it gives 12.5, which rounds to 12. A ratio below 0.5 gives 0,
            ' and the next line then divides by zero and lands in LoiNhap.
            Dim N_FA2 As Decimal = Math.Round(CDD_V / FA_dai, 0)
            ' ChiaNho is the spacing after rounding, scaled. For example 3000 / 12 = 250 instead
            ' of the 240 typed, so the dots always span CDD_V exactly.
            Dim ChiaNho As Decimal = CDD_V / N_FA2 * ty_le_ban
            Dim Lech_Dai_mep As Decimal = 15 * ty_le_ban
            ' The two dot columns sit one cover plus Lech_Dai_mep inside each face. The same
            ' 15·scale value is also passed to Ve_hatch_tron.
            Dim X_Dai_1 As Decimal = X(14) + NorlazoVe_Thep_V * ty_le_ban + Lech_Dai_mep
            Dim Y_Dai_1 As Decimal = Y(16)
            Dim X_Dai_2 As Decimal = X(5) - NorlazoVe_Thep_V * ty_le_ban - Lech_Dai_mep
            Dim Y_Dai_2 As Decimal = Y(16)
            Dim X_Dai_3 As Decimal = X(14)
            Dim Y_Dai_3 As Decimal = Y(16)
            Dim X_Dai_4 As Decimal = X(5)
            Dim Y_Dai_4 As Decimal = Y(16)
            've anh dai
            For k_Hatch As Decimal = 0 To N_FA2
                ' k_Hatch runs from 0 to N_FA2 inclusive, giving N_FA2 + 1 dots per column. For
                ' N_FA2 = 12 that is 13 dots, from Y(16) up to Y(16) + CDD_V·scale.
                Ve_hatch_tron(X_Dai_1, Y_Dai_1 + (k_Hatch * ChiaNho), Lech_Dai_mep, LA_TC(), LA_TD(), pt.X, pt.Y)
                Ve_hatch_tron(X_Dai_2, Y_Dai_2 + (k_Hatch * ChiaNho), Lech_Dai_mep, LA_TC(), LA_TD(), pt.X, pt.Y)
            Next
            ' Links are drawn only at odd multiples of ChiaNho, each lifted by 66·scale. With
            ' N_FA2 = 12 that makes six links, at k = 1, 3, … 11.
            For k_Dai As Decimal = 1 To N_FA2 Step 2
                VeDaiMOCTL(X_Dai_3, ((66 * ty_le_ban) + Y_Dai_3 + (k_Dai * ChiaNho)), X_Dai_4, ((66 * ty_le_ban) + Y_Dai_4 + (k_Dai * ChiaNho)), LA_TD, 2, NorlazoVe_Thep_V * ty_le_ban, ty_le_ban, pt.X, pt.Y)
            Next
            'Thép chữ c phun nước mái đáy
            Dim XC(4), YC(4) As Decimal
            ' CDT is the diagonal of a square whose side is the cover, scaled; a cover of 30 gives
            ' about 42.43. It pulls the ends of the corner bars' middle segment back along the 45°
            ' direction.
            Dim CDT As Decimal = Math.Sqrt((NorlazoVe_Thep_V ^ 2) + (NorlazoVe_Thep_V ^ 2)) * ty_le_ban
            Dim CD1 = (H_NAP - NorlazoVe_Thep_V) * ty_le_ban
            Dim CD2 = (B_Thanh - NorlazoVe_Thep_V) * ty_le_ban
            ' This corner bar has a 400·scale vertical leg (points 1–2), a middle segment (2–3)
            ' and a 400·scale horizontal leg (3–4). Point 2 lies one cover inside X = EPSR, and
            ' point 3 lies one cover below the top.
            XC(2) = X(13) + NorlazoVe_Thep_V * ty_le_ban
            YC(2) = Y(6) - CD2 + CDT
            YC(3) = Y(9) - NorlazoVe_Thep_V * ty_le_ban
            XC(3) = X(7) + CD1 - CDT
            XC(1) = XC(2)
            YC(1) = YC(2) - 400 * ty_le_ban
            XC(4) = XC(3) + 400 * ty_le_ban
            YC(4) = YC(3)
            ' The corner bars are drawn only while chb_THEP_VAT_GOC is checked. Their points are
            ' computed either way, and the labels and schedule rows read them only under the same
            ' check.
            If chb_THEP_VAT_GOC.Checked = True Then
                AddPL44(XC(1), YC(1), XC(2), YC(2), XC(3), YC(3), XC(4), YC(4), LA_TD, 6, 2, False, pt.X, pt.Y)
            End If
            'Thép chữ c phun nước đỉnh dưới
            Dim XCA(4), YCA(4) As Decimal
            Dim CD1A = (H_NAP - NorlazoVe_Thep_V) * ty_le_ban
            Dim CD2A = (B_Thanh - NorlazoVe_Thep_V) * ty_le_ban
            ' This bar mirrors XC: point 2 sits one cover inside X(6), and the horizontal leg runs
            ' left (−400·scale) from point 3.
            XCA(2) = X(6) - NorlazoVe_Thep_V * ty_le_ban
            YCA(2) = Y(13) - CD2A + CDT
            YCA(3) = Y(9) - NorlazoVe_Thep_V * ty_le_ban
            XCA(3) = X(12) - CD1A + CDT
            XCA(1) = XCA(2)
            YCA(1) = YCA(2) - 400 * ty_le_ban
            XCA(4) = XCA(3) - 400 * ty_le_ban
            YCA(4) = YCA(3)
            If chb_THEP_VAT_GOC.Checked = True Then
                AddPL44(XCA(1), YCA(1), XCA(2), YCA(2), XCA(3), YCA(3), XCA(4), YCA(4), LA_TD, 6, 2, False, pt.X, pt.Y)
            End If
            'Thép chữ c phun nước đỉnh trên
            Dim XB(4), YB(4) As Decimal
            Dim CDB1 = (H_DAY - NorlazoVe_Thep_V) * ty_le_ban
            Dim CDB2 = (B_Thanh - NorlazoVe_Thep_V) * ty_le_ban
            ' The bottom corner bars point their legs upward (+400·scale), and point 3 sits one
            ' cover above the base. CDB1 uses H_DAY where the top bars use H_NAP.
            XB(2) = X(14) + NorlazoVe_Thep_V * ty_le_ban
            YB(2) = Y(5) + CDB2 - CDT
            YB(3) = Y(2) + NorlazoVe_Thep_V * ty_le_ban
            XB(3) = X(4) + CDB1 - CDT
            XB(1) = XB(2)
            YB(1) = YB(2) + 400 * ty_le_ban
            XB(4) = XB(3) + 400 * ty_le_ban
            YB(4) = YB(3)
            If chb_THEP_VAT_GOC.Checked = True Then
                AddPL44(XB(1), YB(1), XB(2), YB(2), XB(3), YB(3), XB(4), YB(4), LA_TD, 6, 2, False, pt.X, pt.Y)
            End If
            'Thép chữ c phun nước mái trên
            Dim XA(4), YA(4) As Decimal
            Dim CDA1 = (H_DAY - NorlazoVe_Thep_V) * ty_le_ban
            Dim CDA2 = (B_Thanh - NorlazoVe_Thep_V) * ty_le_ban
            ' This bar mirrors XB: point 2 sits one cover inside X(5), and the horizontal leg runs
            ' left from point 3.
            XA(2) = X(5) - NorlazoVe_Thep_V * ty_le_ban
            YA(2) = Y(14) + CDA2 - CDT
            YA(3) = Y(1) + NorlazoVe_Thep_V * ty_le_ban
            XA(3) = X(15) - CDA1 + CDT
            XA(1) = XA(2)
            YA(1) = YA(2) + 400 * ty_le_ban
            XA(4) = XA(3) - 400 * ty_le_ban
            YA(4) = YA(3)
            If chb_THEP_VAT_GOC.Checked = True Then
                AddPL44(XA(1), YA(1), XA(2), YA(2), XA(3), YA(3), XA(4), YA(4), LA_TD, 6, 2, False, pt.X, pt.Y)
            End If
            'Ghi ký hiệu
            Dim Text_FA1 As String = "%%c" & cob_FA1_V.Text & "a" & cob_FA1_V_a.Text

            ' Each label is "%%c" (AutoCAD's diameter-sign code), then the diameter, "a" and the
            ' spacing; 12 at 200 displays as ⌀12a200. Labels stack at 3.5, 6 and 7 times ChiaNho
            ' above Y(15) = H_DAY·scale. Each mark string "1"–"9" pairs with the schedule row of
            ' the same number and bar group.
            KHP_1(X(6) - NorlazoVe_Thep_V * ty_le_ban, ((Y(15)) + (3.5 * ChiaNho)), LA_KHAC, LA_TEXT, Text_FA1, "1", ty_le_ban, pt.X, pt.Y)
            Dim Text_FA1N As String = "%%c" & cob_FA1_V.Text & "a" & cob_FA1_V_a.Text
            KHT_1(X(13) + NorlazoVe_Thep_V * ty_le_ban, ((Y(15)) + (3.5 * ChiaNho)), LA_KHAC, LA_TEXT, Text_FA1N, "2", ty_le_ban, pt.X, pt.Y)

            Dim TextFA2_2 As String = "%%c" & cob_FA2_V.Text & "a" & cob_FA2_V_a.Text
            KHP_2(X(6) - NorlazoVe_Thep_V * ty_le_ban, ((Y(15)) + (6 * ChiaNho)), LA_KHAC, LA_TEXT, TextFA2_2, "3", ty_le_ban, pt.X, pt.Y)

            Dim TextFA2_2N As String = "%%c" & cob_FA2_V.Text & "a" & cob_FA2_V_a.Text
            KHT_2(X(13) + NorlazoVe_Thep_V * ty_le_ban, ((Y(15)) + (6 * ChiaNho)), LA_KHAC, LA_TEXT, TextFA2_2N, "4", ty_le_ban, pt.X, pt.Y)

            Dim TextFA3_2T As String = "%%c" & cob_FA3_V.Text & "a" & cob_FA3_V_a.Text
            KHT_3(X(13) + NorlazoVe_Thep_V * ty_le_ban, ((Y(15)) + (7 * ChiaNho)), LA_KHAC, LA_TEXT, TextFA3_2T, "5", ty_le_ban, pt.X, pt.Y)

            If chb_THEP_VAT_GOC.Checked = True Then
                Dim Text_FA4 As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
                ' Corner-bar labels anchor at point 3 of each bar. Marks 6–9 go to XA, XB, XCA and
                ' XC in that order, matching schedule rows 6–9.
                KHT_6(XA(3), YA(3), LA_KHAC, LA_TEXT, Text_FA4, "6", ty_le_ban, pt.X, pt.Y)

                Dim Text_FA4N As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
                KHT_7(XB(3), YB(3), LA_KHAC, LA_TEXT, Text_FA4N, "7", ty_le_ban, pt.X, pt.Y)

                Dim Text_FA4T As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
                KHT_8(XCA(3), YCA(3), LA_KHAC, LA_TEXT, Text_FA4T, "8", ty_le_ban, pt.X, pt.Y)

                Dim Text_FA4TN As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
                KHT_9(XC(3), YC(3), LA_KHAC, LA_TEXT, Text_FA4TN, "9", ty_le_ban, pt.X, pt.Y)
            End If
            'VẼ DIM 
            DIM_Y_SCALE(X(1), Y(1), X(16), Y(16), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            ' Together with the call above, this builds a chain along X(1) from Y(1) through
            ' Y(16), Y(14), Y(13) and Y(12) to Y(10), 250·scale out. Each style name is
            ' SYS_DIMSTYLE_SXC followed by the scale value.
            DIM_Y_SCALE(X(1), Y(16), X(1), Y(14), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            DIM_Y_SCALE(X(1), Y(14), X(1), Y(13), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            DIM_Y_SCALE(X(1), Y(13), X(1), Y(12), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            DIM_Y_SCALE(X(1), Y(12), X(1), Y(10), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)

            ' The overall height sits at −500·scale so it clears the −250·scale chain.
            DIM_Y_SCALE(X(1), Y(1), X(1), Y(10), -500 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            'X
            DIM_X_SCALE(X(15), Y(1), X(14), Y(1), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            ' Together with the call above, the base chain measures V_DAY_NGOAI (X(15)–X(14)),
            ' B_Thanh (X(14)–X(5)) and V_DAY_TRONG (X(5)–X(4)).
            DIM_X_SCALE(X(14), Y(1), X(5), Y(1), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            DIM_X_SCALE(X(5), Y(1), X(4), Y(1), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            ' The title is anchored to the end of XCA's horizontal leg, whose point is computed
            ' even when corner bars are off. "%%U" is AutoCAD's underline code.
            AddTextSXC(XCA(3) - 165 * ty_le_ban, YCA(3) + 650 * ty_le_ban, "%%UMẶT CẮT VÁCH " & STen_Vach, 120 * ty_le_ban, LA_TEXT, 0.7, 0, pt.X, pt.Y)
            AddTextSXC(XCA(3), YCA(3) + 400 * ty_le_ban, "(SL:" & SL & " L= " & V_L & " mm)", 100 * ty_le_ban, LA_TEXT, 0.7, 0, pt.X, pt.Y)
            'Thêm PL150
            Insert_Block_scale(X(14) + (B_Thanh / 2) * ty_le_ban, Y(5) + (Hc_Mach_Ngung_duoi * ty_le_ban), "NGAN.NUOC", ty_le_ban, pt.X, pt.Y)
            ' The block centre is at mid-thickness, X(14) + B_Thanh/2, and Hc_Mach_Ngung_duoi
            ' above Y(5). With EPSR 700 and B_Thanh 300 that gives X = 850·scale. A line across
            ' the full thickness marks the same level.
            Addline1(X(14), Y(5) + (Hc_Mach_Ngung_duoi * ty_le_ban), X(5), Y(5) + (Hc_Mach_Ngung_duoi * ty_le_ban), LA_KHAC, pt.X, pt.Y)
            'Ngắn nước trên: 
            Insert_Block_scale(X(14) + (B_Thanh / 2) * ty_le_ban, Y(7) - (Hd_Mach_Ngung_tren * ty_le_ban), "NGAN.NUOC", ty_le_ban, pt.X, pt.Y)
            ' The upper block is measured Hd_Mach_Ngung_tren down from Y(7). X(13) and X(6) are
            ' the same two faces as X(14) and X(5).
            Addline1(X(13), Y(7) - (Hd_Mach_Ngung_tren * ty_le_ban), X(6), Y(7) - (Hd_Mach_Ngung_tren * ty_le_ban), LA_KHAC, pt.X, pt.Y)
            'Vẽ khung tên
            Dim PX1 As Decimal = pt.X + (3000 * ty_le_ban)
            Dim PY1 As Decimal = pt.Y + (720 * ty_le_ban)
            Insert_Block1(-150, 440, "TIEUDE.BTKD", PX1, PY1)
            ' SG is the number of 90-unit bands: nine here, from y = 90 down to −90·(SG − 1) =
            ' −720. Schedule rows 1–9 sit at PY1 down to PY1 − 720.
            Dim SG As Decimal = 9
            ' These ten vertical column lines, at fixed x positions, span the full height of the
            ' table.
            Addline1(-150, 90, -150, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(0, 90, 0, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(100, 90, 100, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(705, 90, 705, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(830, 90, 830, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(1050, 90, 1050, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(1175, 90, 1175, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(1300, 90, 1300, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(1520, 90, 1520, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(1740, 90, 1740, -90 * (SG - 1), LA_BT, PX1, PY1)
            ' ii runs from 0 to SG − 2, so row separators fall at 0, −90, … −630. They are drawn
            ' only in columns 0–100 and 705–1740, so the −150–0 and 100–705 spans stay undivided.
            For ii = 0 To SG - 2
                Addline1(0, -90 * ii, 100, -90 * ii, LA_BT, PX1, PY1)
                Addline1(705, -90 * ii, 1740, -90 * ii, LA_BT, PX1, PY1)
            Next
            Addline1(-150, -90 * (SG - 1), 1740, -90 * (SG - 1), LA_BT, PX1, PY1)

            ' The caption is rotated 90° to run down the −150–0 column.
            AddTextSXC(-60, -210, "VÁCH " & STen_Vach & " (SL:  " & SL & ")", 25, LA_TEXT, 0.7, 90, PX1, PY1)
            'vẽ bảng thống kê kiểu 8
            Dim FA_dai1 As Decimal = FA1_va_V
            ' CD_DAI_TONG is an Integer, so the Decimal sum is rounded on assignment. For example,
            ' 3000 + 500 + 500 − 2·30 = 3940.
            Dim CD_DAI_TONG As Integer = CDD_V + H_DAY + H_NAP - (NorlazoVe_Thep_V * 2)
            Dim D_TL8_1 As Decimal = B_Thanh - (NorlazoVe_Thep_V * 2)
            ' The count is round(V_L / spacing) + 1; V_L 6000 at 200 gives 31. Rows 1 and 2
            ' receive identical values, one per U-shaped mark.
            Dim SThanh As Decimal = Math.Round(V_L / FA1_va_Va, 0) + 1
            Add_TK_Type8_Ex_MD(PX1, PY1, 1, D_TL8_1, CD_DAI_TONG, D_TL8_1, FA_dai1, SThanh, SL)
            Add_TK_Type8_Ex_MD(PX1, PY1 - 90, 2, D_TL8_1, CD_DAI_TONG, D_TL8_1, FA_dai1, SThanh, SL)
            'thong ke dai
            Dim FA_dai2 As Decimal = FA2_va_V
            Dim SThanhb As Integer
            Dim D_TL8_2 As Integer
            ' D_TL8_2 is V_L − 2·cover in either case, rounded into an Integer; for example 6000 −
            ' 60 = 5940.
            If V_L > 11700 Then
                Dim int_L = Math.Round(V_L / 11700, 0)
                SThanhb = int_L
                D_TL8_2 = V_L - (NorlazoVe_Thep_V * 2)
            Else
                D_TL8_2 = V_L - (NorlazoVe_Thep_V * 2)
            End If
            Dim D_TL8_3 As Decimal = B_Thanh - (NorlazoVe_Thep_V * 2)
            ' Rows 3 and 4 count over CDD_V with the FA2 spacing: 3000 at 200 gives 16.
            Dim SThanh2 As Decimal = Math.Round(CDD_V / FA2_va_Va, 0) + 1
            Add_TK_Type8_Ex_MD(PX1, PY1 - 180, 3, D_TL8_3, D_TL8_2, D_TL8_3, FA_dai2, SThanh2, SL)
            Add_TK_Type8_Ex_MD(PX1, PY1 - 270, 4, D_TL8_3, D_TL8_2, D_TL8_3, FA_dai2, SThanh2, SL)
            'thong ke thep c A:
            Dim BVS As Decimal = B_Thanh - (2 * NorlazoVe_Thep_V)
            Dim BBVS As Decimal = 60
            Dim FA_dai5 As Decimal = FA3_va_V
            ' Row 5 multiplies the count over the height by the count along V_L. At spacing 400,
            ' 3000/400 = 7.5 rounds to 8 and 6000/400 = 15, so (8+1)·(15+1) = 144. BVS is the
            ' thickness inside cover.
            Dim SThanh5 As Decimal = (Math.Round(CDD_V / FA3_va_Va, 0) + 1) * (Math.Round(V_L / FA3_va_Va, 0) + 1)
            Add_TK_Type3_Ex_MB(PX1, PY1 - 360, 5, BVS, BBVS, FA_dai5, SThanh5, SL)
            'Thống kê thép chữ c
            If chb_THEP_VAT_GOC.Checked = True Then
                ' Each corner bar's middle length comes from its drawn points. Dividing by
                ' ty_le_ban returns to unscaled units, and √(dx² + dx²) = |dx|·√2 is the length of
                ' a 45° segment with run dx, so dx 200 gives 283. The two 400 values match the
                ' drawn 400·scale legs. The outer Math.Round leaves the whole-number count
                ' unchanged.
                Add_TK_Type_39(PX1, PY1 - 450, 6, 400, 400D, CDec(Math.Round(Math.Sqrt(((XA(2) / ty_le_ban) - (XA(3) / ty_le_ban)) ^ 2 + ((XA(2) / ty_le_ban) - (XA(3) / ty_le_ban)) ^ 2), 0)), FA4_va_V, Math.Round(Math.Round(V_L / FA4_va_Va, 0) + 1, 0), SL)
                'C2
                Add_TK_Type_39(PX1, PY1 - 540, 7, 400, 400D, CDec(Math.Round(Math.Sqrt(((XB(3) / ty_le_ban) - (XB(2) / ty_le_ban)) ^ 2 + ((XB(3) / ty_le_ban) - (XB(2) / ty_le_ban)) ^ 2), 0)), FA4_va_V, Math.Round(Math.Round(V_L / FA4_va_Va, 0) + 1, 0), SL)
                'C3
                Add_TK_Type_39(PX1, PY1 - 630, 8, 400, 400D, CDec(Math.Round(Math.Sqrt(((XCA(2) / ty_le_ban) - (XCA(3) / ty_le_ban)) ^ 2 + ((XCA(2) / ty_le_ban) - (XCA(3) / ty_le_ban)) ^ 2), 0)), FA4_va_V, Math.Round(Math.Round(V_L / FA4_va_Va, 0) + 1, 0), SL)
                'C4
                Add_TK_Type_39(PX1, PY1 - 720, 9, 400, 400D, CDec(Math.Round(Math.Sqrt(((XC(3) / ty_le_ban) - (XC(2) / ty_le_ban)) ^ 2 + ((XC(3) / ty_le_ban) - (XC(2) / ty_le_ban)) ^ 2), 0)), FA4_va_V, Math.Round(Math.Round(V_L / FA4_va_Va, 0) + 1, 0), SL)
            End If
        Else
            'Tạo điểm tăng
            'Tạo điểm chèn PL
            Dim X(13) As Decimal
            Dim Y(13) As Decimal
            ' Here Hc_TAI_DAY replaces the left EPSR, so the body spans X = Hc_TAI_DAY to
            ' Hc_TAI_DAY + B_Thanh. At scale 1 with Hc_TAI_DAY 1000 and B_Thanh 300, X(10) = 1000
            ' and X(2) = 2000.
            X(1) = 0 * ty_le_ban : Y(1) = ty_le_ban * 0
            X(2) = (Hc_TAI_DAY + B_Thanh + EPSR) * ty_le_ban : Y(2) = ty_le_ban * 0
            X(3) = X(2) : Y(3) = ty_le_ban * H_DAY
            X(4) = (Hc_TAI_DAY + B_Thanh + V_DAY_TRONG) * ty_le_ban : Y(4) = Y(3)
            X(5) = (Hc_TAI_DAY + B_Thanh) * ty_le_ban : Y(5) = ty_le_ban * (H_DAY + V_DAY_TRONG)
            X(6) = X(5) : Y(6) = ty_le_ban * (H_DAY + V_DAY_TRONG + CDD_V - V_DAY_TRONG - V_NAP_TRONG)
            X(7) = (Hc_TAI_DAY + B_Thanh + V_NAP_TRONG) * ty_le_ban : Y(7) = ty_le_ban * (H_DAY + CDD_V)
            X(8) = X(2) : Y(8) = Y(7)
            X(9) = X(8) : Y(9) = ty_le_ban * (H_DAY + CDD_V + H_NAP)
            X(10) = Hc_TAI_DAY * ty_le_ban : Y(10) = Y(9)
            X(11) = Hc_TAI_DAY * ty_le_ban : Y(11) = ty_le_ban * (H_DAY + V_DAY_NGOAI)
            ' The left face has only one cut, V_DAY_NGOAI at the bottom, below which the base part
            ' reaches out to X = 0 at height H_DAY.
            X(12) = (Hc_TAI_DAY - V_DAY_NGOAI) * ty_le_ban : Y(12) = ty_le_ban * (H_DAY)
            X(13) = 0 : Y(13) = ty_le_ban * (H_DAY)
            AddPL6(X(3), Y(3), X(4), Y(4), X(5), Y(5), X(6), Y(6), X(7), Y(7), X(8), Y(8), LA_BT, 2, False, pt.X, pt.Y)
            ' AddPL7 traces from X(2) along the base to the origin, up to H_DAY, along the left
            ' face to the top, and across to X(9). Only the right-hand gaps 8–9 and 2–3 are left
            ' for NetCatY.
            AddPL7(X(2), Y(2), X(1), Y(1), X(13), Y(13), X(12), Y(12), X(11), Y(11), X(10), Y(10), X(9), Y(9), LA_BT, 2, False, pt.X, pt.Y)
            Addline1(X(9), Y(9), X(10), Y(10), LA_BT, pt.X, pt.Y)
            'tạo net càt dài
            NetCatY(X(8), Y(8), X(9), Y(9), LA_KHAC, 30 * ty_le_ban, pt.X, pt.Y)
            NetCatY(X(2), Y(2), X(3), Y(3), LA_KHAC, 30 * ty_le_ban, pt.X, pt.Y)
            'Thép cản mưa: 
            Dim XT(4), YT(4) As Decimal
            ' These are the same U shapes as in the other branch, with X(10) and X(11) on the face
            ' X = Hc_TAI_DAY replacing X(13) and X(14).
            XT(1) = X(10)
            YT(1) = Y(9) - NorlazoVe_Thep_V * ty_le_ban
            XT(2) = X(6) - NorlazoVe_Thep_V * ty_le_ban
            YT(2) = YT(1)
            XT(3) = XT(2)
            YT(3) = Y(2) + NorlazoVe_Thep_V * ty_le_ban
            XT(4) = X(11)
            YT(4) = Y(2) + NorlazoVe_Thep_V * ty_le_ban
            AddPL4(XT(1), YT(1), XT(2), YT(2), XT(3), YT(3), XT(4), YT(4), LA_TC, 2, False, pt.X, pt.Y)
            'TH2:
            Dim XTA(4), YTA(4) As Decimal
            XTA(1) = X(10) + NorlazoVe_Thep_V * ty_le_ban
            YTA(1) = Y(9) - NorlazoVe_Thep_V * ty_le_ban
            XTA(2) = X(6)
            YTA(2) = YTA(1)
            XTA(3) = X(5)
            YTA(3) = Y(2) + NorlazoVe_Thep_V * ty_le_ban
            XTA(4) = XTA(1)
            YTA(4) = Y(2) + NorlazoVe_Thep_V * ty_le_ban
            AddPL4(XTA(2), YTA(2), XTA(1), YTA(1), XTA(4), YTA(4), XTA(3), YTA(3), LA_TC, 2, False, pt.X, pt.Y)

            'Vẽ đai
            Dim FA_dai As Decimal = cob_FA2_V_a.Text
            ' The stirrups use the same rounding and zero-count behaviour as above. The dots start
            ' at Y(13) = H_DAY·scale.
            Dim N_FA2 As Decimal = Math.Round(CDD_V / FA_dai, 0)
            Dim ChiaNho As Decimal = CDD_V / N_FA2 * ty_le_ban
            Dim Lech_Dai_mep As Decimal = 15 * ty_le_ban
            Dim X_Dai_1 As Decimal = X(11) + NorlazoVe_Thep_V * ty_le_ban + Lech_Dai_mep
            Dim Y_Dai_1 As Decimal = Y(13)
            Dim X_Dai_2 As Decimal = X(5) - NorlazoVe_Thep_V * ty_le_ban - Lech_Dai_mep
            Dim Y_Dai_2 As Decimal = Y(13)
            Dim X_Dai_3 As Decimal = X(11)
            Dim Y_Dai_3 As Decimal = Y(13)
            Dim X_Dai_4 As Decimal = X(5)
            Dim Y_Dai_4 As Decimal = Y(13)
            've anh dai
            For k_Hatch As Decimal = 0 To N_FA2
                Ve_hatch_tron(X_Dai_1, Y_Dai_1 + (k_Hatch * ChiaNho), Lech_Dai_mep, LA_TC(), LA_TD(), pt.X, pt.Y)
                Ve_hatch_tron(X_Dai_2, Y_Dai_2 + (k_Hatch * ChiaNho), Lech_Dai_mep, LA_TC(), LA_TD(), pt.X, pt.Y)
            Next
            For k_Dai As Decimal = 1 To N_FA2 Step 2
                VeDaiMOCTL(X_Dai_3, ((66 * ty_le_ban) + Y_Dai_3 + (k_Dai * ChiaNho)), X_Dai_4, ((66 * ty_le_ban) + Y_Dai_4 + (k_Dai * ChiaNho)), LA_TD, 2, NorlazoVe_Thep_V * ty_le_ban, ty_le_ban, pt.X, pt.Y)
            Next
            'Thép chữ c phun nước mái đáy
            Dim XC(4), YC(4) As Decimal
            Dim CDT As Decimal = Math.Sqrt((NorlazoVe_Thep_V ^ 2) + (NorlazoVe_Thep_V ^ 2)) * ty_le_ban
            Dim CD1 = (H_NAP - NorlazoVe_Thep_V) * ty_le_ban
            Dim CD2 = (B_Thanh - NorlazoVe_Thep_V) * ty_le_ban
            ' Only two corner bars are drawn here, XC at the top and XB at the bottom, both one
            ' cover inside the face X = Hc_TAI_DAY.
            XC(2) = X(10) + NorlazoVe_Thep_V * ty_le_ban
            YC(2) = Y(6) - CD2 + CDT
            YC(3) = Y(9) - NorlazoVe_Thep_V * ty_le_ban
            XC(3) = X(7) + CD1 - CDT
            XC(1) = XC(2)
            YC(1) = YC(2) - 400 * ty_le_ban
            XC(4) = XC(3) + 400 * ty_le_ban
            YC(4) = YC(3)
            If chb_THEP_VAT_GOC.Checked = True Then
                AddPL44(XC(1), YC(1), XC(2), YC(2), XC(3), YC(3), XC(4), YC(4), LA_TD, 6, 2, False, pt.X, pt.Y)
            End If
            'Thép chữ c phun nước đỉnh trên
            Dim XB(4), YB(4) As Decimal
            Dim CDB1 = (H_DAY - NorlazoVe_Thep_V) * ty_le_ban
            Dim CDB2 = (B_Thanh - NorlazoVe_Thep_V) * ty_le_ban
            XB(2) = X(11) + NorlazoVe_Thep_V * ty_le_ban
            YB(2) = Y(5) + CDB2 - CDT
            YB(3) = Y(2) + NorlazoVe_Thep_V * ty_le_ban
            XB(3) = X(4) + CDB1 - CDT
            XB(1) = XB(2)
            YB(1) = YB(2) + 400 * ty_le_ban
            XB(4) = XB(3) + 400 * ty_le_ban
            YB(4) = YB(3)
            If chb_THEP_VAT_GOC.Checked = True Then
                AddPL44(XB(1), YB(1), XB(2), YB(2), XB(3), YB(3), XB(4), YB(4), LA_TD, 6, 2, False, pt.X, pt.Y)
            End If

            'Ghi ký hiệu
            Dim Text_FA1 As String = "%%c" & cob_FA1_V.Text & "a" & cob_FA1_V_a.Text

            ' Labels stack from Y(12) = H_DAY·scale. Marks 6 and 7 go to XB and XC through KHT_7
            ' and KHT_9.
            KHP_1(X(6) - NorlazoVe_Thep_V * ty_le_ban, Y(12) + (3.5 * ChiaNho), LA_KHAC, LA_TEXT, Text_FA1, "1", ty_le_ban, pt.X, pt.Y)
            Dim Text_FA1N As String = "%%c" & cob_FA1_V.Text & "a" & cob_FA1_V_a.Text
            KHT_1(X(10) + NorlazoVe_Thep_V * ty_le_ban, Y(12) + (3.5 * ChiaNho), LA_KHAC, LA_TEXT, Text_FA1N, "2", ty_le_ban, pt.X, pt.Y)

            Dim TextFA2_2 As String = "%%c" & cob_FA2_V.Text & "a" & cob_FA2_V_a.Text
            KHP_2(X(6) - NorlazoVe_Thep_V * ty_le_ban, Y(12) + (6 * ChiaNho), LA_KHAC, LA_TEXT, TextFA2_2, "3", ty_le_ban, pt.X, pt.Y)

            Dim TextFA2_2N As String = "%%c" & cob_FA2_V.Text & "a" & cob_FA2_V_a.Text
            KHT_2(X(10) + NorlazoVe_Thep_V * ty_le_ban, Y(12) + (6 * ChiaNho), LA_KHAC, LA_TEXT, TextFA2_2N, "4", ty_le_ban, pt.X, pt.Y)

            Dim TextFA3_2T As String = "%%c" & cob_FA3_V.Text & "a" & cob_FA3_V_a.Text
            KHT_3(X(10) + NorlazoVe_Thep_V * ty_le_ban, Y(12) + (7 * ChiaNho), LA_KHAC, LA_TEXT, TextFA3_2T, "5", ty_le_ban, pt.X, pt.Y)

            If chb_THEP_VAT_GOC.Checked = True Then
                Dim Text_FA4 As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
                KHT_7(XB(3), YB(3), LA_KHAC, LA_TEXT, Text_FA4, "6", ty_le_ban, pt.X, pt.Y)

                Dim Text_FA4N As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
                KHT_9(XC(3), YC(3), LA_KHAC, LA_TEXT, Text_FA4N, "7", ty_le_ban, pt.X, pt.Y)

            End If
            'VẼ DIM 
            DIM_Y_SCALE(X(1), Y(1), X(1), Y(13), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            ' Together with the call above, this builds a vertical chain through Y(13), Y(11),
            ' Y(6) and Y(7) up to Y(10).
            DIM_Y_SCALE(X(1), Y(13), X(1), Y(11), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            DIM_Y_SCALE(X(1), Y(11), X(1), Y(6), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            DIM_Y_SCALE(X(1), Y(6), X(1), Y(7), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            DIM_Y_SCALE(X(1), Y(7), X(1), Y(10), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)

            DIM_Y_SCALE(X(1), Y(1), X(1), Y(10), -500 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            'X
            DIM_X_SCALE(X(13), Y(1), X(12), Y(1), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            ' Together with the call above, the base chain measures Hc_TAI_DAY − V_DAY_NGOAI,
            ' V_DAY_NGOAI, B_Thanh and V_DAY_TRONG.
            DIM_X_SCALE(X(12), Y(1), X(11), Y(1), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            DIM_X_SCALE(X(11), Y(1), X(5), Y(1), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            DIM_X_SCALE(X(5), Y(1), X(4), Y(1), -250 * ty_le_ban, SYS_DIMSTYLE_SXC & ty_le_ban, -350 * ty_le_ban, pt.X, pt.Y)
            ' The title is anchored above X(10), Y(10), the top of the face X = Hc_TAI_DAY.
            AddTextSXC(X(10) - 165 * ty_le_ban, Y(10) + 650 * ty_le_ban, "%%UMẶT CẮT VÁCH " & STen_Vach, 120 * ty_le_ban, LA_TEXT, 0.7, 0, pt.X, pt.Y)
            AddTextSXC(X(10), Y(10) + 400 * ty_le_ban, "(SL:" & SL & " L= " & V_L & " mm)", 100 * ty_le_ban, LA_TEXT, 0.7, 0, pt.X, pt.Y)
            'Thêm PL150
            Insert_Block_scale(X(11) + (B_Thanh / 2) * ty_le_ban, Y(5) + (Hc_Mach_Ngung_duoi * ty_le_ban), "NGAN.NUOC", ty_le_ban, pt.X, pt.Y)
            ' The water-stop block again sits at mid-thickness, at Hc_TAI_DAY + B_Thanh/2.
            Addline1(X(11), Y(5) + (Hc_Mach_Ngung_duoi * ty_le_ban), X(5), Y(5) + (Hc_Mach_Ngung_duoi * ty_le_ban), LA_KHAC, pt.X, pt.Y)
            'Ngắn nước trên: 
            Insert_Block_scale(X(11) + (B_Thanh / 2) * ty_le_ban, Y(7) - (Hd_Mach_Ngung_tren * ty_le_ban), "NGAN.NUOC", ty_le_ban, pt.X, pt.Y)
            Addline1(X(11), Y(7) - (Hd_Mach_Ngung_tren * ty_le_ban), X(6), Y(7) - (Hd_Mach_Ngung_tren * ty_le_ban), LA_KHAC, pt.X, pt.Y)
            'Vẽ khung tên
            Dim PX1 As Decimal = pt.X + (3000 * ty_le_ban)
            Dim PY1 As Decimal = pt.Y + (720 * ty_le_ban)
            Insert_Block1(-150, 440, "TIEUDE.BTKD", PX1, PY1)
            ' SG = 7 gives seven bands, from y = 90 down to −540, matching schedule rows 1–7.
            Dim SG As Decimal = 7
            Addline1(-150, 90, -150, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(0, 90, 0, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(100, 90, 100, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(705, 90, 705, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(830, 90, 830, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(1050, 90, 1050, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(1175, 90, 1175, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(1300, 90, 1300, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(1520, 90, 1520, -90 * (SG - 1), LA_BT, PX1, PY1)
            Addline1(1740, 90, 1740, -90 * (SG - 1), LA_BT, PX1, PY1)
            For ii = 0 To SG - 2
                Addline1(0, -90 * ii, 100, -90 * ii, LA_BT, PX1, PY1)
                Addline1(705, -90 * ii, 1740, -90 * ii, LA_BT, PX1, PY1)
            Next
            Addline1(-150, -90 * (SG - 1), 1740, -90 * (SG - 1), LA_BT, PX1, PY1)

            AddTextSXC(-60, -210, "VÁCH " & STen_Vach & " (SL:  " & SL & ")", 25, LA_TEXT, 0.7, 90, PX1, PY1)
            'vẽ bảng thống kê kiểu 8
            Dim FA_dai1 As Decimal = FA1_va_V
            ' Rows 1–5 are computed exactly as in the "Vách giữa" branch.
            Dim CD_DAI_TONG As Integer = CDD_V + H_DAY + H_NAP - (NorlazoVe_Thep_V * 2)
            Dim D_TL8_1 As Decimal = B_Thanh - (NorlazoVe_Thep_V * 2)
            Dim SThanh As Decimal = Math.Round(V_L / FA1_va_Va, 0) + 1
            Add_TK_Type8_Ex_MD(PX1, PY1, 1, D_TL8_1, CD_DAI_TONG, D_TL8_1, FA_dai1, SThanh, SL)
            Add_TK_Type8_Ex_MD(PX1, PY1 - 90, 2, D_TL8_1, CD_DAI_TONG, D_TL8_1, FA_dai1, SThanh, SL)
            'thong ke dai
            Dim FA_dai2 As Decimal = FA2_va_V
            Dim SThanhb As Integer
            Dim D_TL8_2 As Integer
            If V_L > 11700 Then
                Dim int_L = Math.Round(V_L / 11700, 0)
                SThanhb = int_L
                D_TL8_2 = V_L - (NorlazoVe_Thep_V * 2)
            Else
                D_TL8_2 = V_L - (NorlazoVe_Thep_V * 2)
            End If
            Dim D_TL8_3 As Decimal = B_Thanh - (NorlazoVe_Thep_V * 2)
            Dim SThanh2 As Decimal = Math.Round(CDD_V / FA2_va_Va, 0) + 1
            Add_TK_Type8_Ex_MD(PX1, PY1 - 180, 3, D_TL8_3, D_TL8_2, D_TL8_3, FA_dai2, SThanh2, SL)
            Add_TK_Type8_Ex_MD(PX1, PY1 - 270, 4, D_TL8_3, D_TL8_2, D_TL8_3, FA_dai2, SThanh2, SL)
            'thong ke thep c A:
            Dim BVS As Decimal = B_Thanh - (2 * NorlazoVe_Thep_V)
            Dim BBVS As Decimal = 60
            Dim FA_dai5 As Decimal = FA3_va_V
            Dim SThanh5 As Decimal = (Math.Round(CDD_V / FA3_va_Va, 0) + 1) * (Math.Round(V_L / FA3_va_Va, 0) + 1)
            Add_TK_Type3_Ex_MB(PX1, PY1 - 360, 5, BVS, BBVS, FA_dai5, SThanh5, SL)
            'Thống kê thép chữ c
            If chb_THEP_VAT_GOC.Checked = True Then
                ' Rows 6 and 7 use XB and XC, in the order of marks 6 and 7.
                Add_TK_Type_39(PX1, PY1 - 450, 6, 400, 400D, CDec(Math.Round(Math.Sqrt(((XB(3) / ty_le_ban) - (XB(2) / ty_le_ban)) ^ 2 + ((XB(3) / ty_le_ban) - (XB(2) / ty_le_ban)) ^ 2), 0)), FA4_va_V, Math.Round(Math.Round(V_L / FA4_va_Va, 0) + 1, 0), SL)
                'C2
                Add_TK_Type_39(PX1, PY1 - 540, 7, 400, 400D, CDec(Math.Round(Math.Sqrt(((XC(3) / ty_le_ban) - (XC(2) / ty_le_ban)) ^ 2 + ((XC(3) / ty_le_ban) - (XC(2) / ty_le_ban)) ^ 2), 0)), FA4_va_V, Math.Round(Math.Round(V_L / FA4_va_Va, 0) + 1, 0), SL)
            End If
        End If
        ' Normal completion skips the handler, so the form stays hidden.
        Exit Sub
LoiNhap:
        ' Err.Description carries conversion errors from the boxes and division errors from a zero
        ' spacing or a zero N_FA2.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        Me.Show()
    End Sub
End Class
