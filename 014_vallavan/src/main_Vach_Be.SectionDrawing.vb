' Draws a wall section into the active AutoCAD drawing from the values typed into this form, then
' draws a bar schedule table beside it. VE_VACH_BE hides the form, has ChonDiemChen store a picked
' base point in the field pt, parses every box with CDec, and picks one of two layouts from
' cob_LOAI_VACH. Each layout builds 1-based point arrays in millimetres times TY_LE_HINH_VE and
' passes them with pt.X, pt.Y to the drawing helpers. The dot rows, bent bars, labels and
' dimensions are all derived from those same points. The schedule comes last, one fixed-size
' 90-unit row per bar mark, with counts and lengths recomputed from the raw millimetre values; any
' runtime error jumps to LOI.
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports System.Math
Partial Public Class main_Vach_Be
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs everything in one pass, in a fixed order: the pick, the parsing, the section geometry,
    ''' the annotation, and then the schedule.
    ''' </summary>
    Sub VE_VACH_BE()
        ' A statement that throws stops the drawing: the error is shown, the form comes back, and
        ' anything already drawn stays.
        On Error GoTo LOI
        ' The form is hidden before the pick so the drawing area can be clicked. Only the cancel
        ' path and the error handler show it again; a successful run leaves it hidden.
        Me.Hide()
        ' The picked point is stored in the field pt. Every drawing call below receives pt.X and
        ' pt.Y, and every coordinate computed in this method is an offset that travels with it.
        ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt...")
        ' When molSYS_VAR2.SYS_GET_OUT2 is True after the pick, the form is shown again and
        ' nothing is parsed or drawn.
        If molSYS_VAR2.SYS_GET_OUT2 = True Then Me.Show() : Exit Sub

        Dim Ten_Vach_Be As String = txt_Ten_V.Text
        ' Every numeric box is parsed before anything is drawn. A blank or non-numeric box makes
        ' CDec throw, using the current culture's decimal separator, and the handler reports it
        ' with the drawing untouched. Values are real-world millimetres; only coordinates are
        ' multiplied by TY_LE_HINH_VE.
        Dim CHIEU_DAI As Decimal = CDec(txt_L_V.Text)
        Dim SO_NGAN As Decimal = CDec(txt_SL_V.Text)
        Dim CAO_DAO_NEN As Decimal = CDec(txt_CDN_V.Text)
        Dim CAO_DO_SAN As Decimal = CDec(txt_CDD_V.Text)
        Dim CHIEU_CAO_NAP As Decimal = CDec(txt_H_NAP_V.Text)
        Dim CHIEU_CAO_DAY As Decimal = CDec(txt_H_DAY_V.Text)
        Dim BE_RONG_THANH As Decimal = CDec(txt_B_THANH_V.Text)
        Dim VAT_LIEU_NAP_TRONG As Decimal = CDec(txt_V_NAP_TRONG.Text)
        Dim VAT_LIEU_NAP_NGOAI As Decimal = CDec(txt_V_NAP_NGOAI.Text)
        Dim MACH_GIOT_NUOC_TREN As Decimal = CDec(txt_Mach_Ngung_tren.Text)
        Dim VAT_LIEU_DAY_TRONG As Decimal = CDec(txt_V_DAY_TRONG.Text)
        Dim VAT_LIEU_DAY_NGOAI As Decimal = CDec(txt_V_DAY_NGOAI.Text)
        Dim TAI_DAY_BAN_TREN As Decimal = CDec(txt_TAI_DAY.Text)
        Dim MACH_GIOT_NUOC_DUOI As Decimal = CDec(txt_Mach_Ngung_duoi.Text)
        Dim NORLAZO_VE_THANH As Decimal = CDec(txt_Norlazo_Ve_V.Text)
        Dim TY_LE_HINH_VE As Decimal = CDec(txt_TY_LE_HINH.Text)

        ' The four diameter/spacing pairs also build the label strings. Pair 1 labels marks 1–2,
        ' pair 2 labels marks 3–4, pair 3 labels mark 5, and pair 4 labels the bent bars. Pair 2's
        ' spacing also sets the dot rows.
        Dim DUONG_KINH_THEP1 As Decimal = CDec(cob_FA1_V.Text)
        Dim KHOANG_CACH_THEP1 As Decimal = CDec(cob_FA1_V_a.Text)
        Dim DUONG_KINH_THEP2 As Decimal = CDec(cob_FA2_V.Text)
        Dim KHOANG_CACH_THEP2 As Decimal = CDec(cob_FA2_V_a.Text)
        Dim DUONG_KINH_THEP3 As Decimal = CDec(cob_FA3_V.Text)
        Dim KHOANG_CACH_THEP3 As Decimal = CDec(cob_FA3_V_a.Text)
        Dim DUONG_KINH_THEP4 As Decimal = CDec(cob_FA4_V.Text)
        Dim KHOANG_CACH_THEP4 As Decimal = CDec(cob_FA4_V_a.Text)
        ' This fixed 700 mm is the length of each slab stub drawn beside the wall. The "Vách giữa"
        ' layout draws a stub on both sides; the other layout draws stubs only on the right.
        Dim DINH_VI_LO_PHAI_CAN As Decimal = CDec(700)

        ' Runs before every DIM_X_SCALE and DIM_Y_SCALE call. Those calls name their style
        ' "DIM.V." & TY_LE_HINH_VE.
        Create_Dim_Style_Scale(Convert.ToInt32(TY_LE_HINH_VE))

        ' The comparison is an exact string match. Any other text in cob_LOAI_VACH, including an
        ' empty box, takes the Else layout, where the wall stands at the left end instead of
        ' between two stubs.
        If cob_LOAI_VACH.Text = "Vách giữa" Then

            ' Index 0 is unused, and points 1–16 run counter-clockwise around the outline. Example
            ' at scale 1 with BE_RONG_THANH 300, CHIEU_CAO_DAY 300, CAO_DO_SAN 3000 and
            ' CHIEU_CAO_NAP 300: X2 = 1700, the wall faces are at x = 700 (points 13, 14) and x =
            ' 1000 (points 5, 6), and the top is at y = 3600.
            Dim TOA_DO_X(16) As Decimal
            Dim TOA_DO_Y(16) As Decimal
            TOA_DO_X(1) = 0 * TY_LE_HINH_VE : TOA_DO_Y(1) = 0 * TY_LE_HINH_VE
            TOA_DO_X(2) = (2 * DINH_VI_LO_PHAI_CAN + BE_RONG_THANH) * TY_LE_HINH_VE : TOA_DO_Y(2) = 0 * TY_LE_HINH_VE
            TOA_DO_X(3) = TOA_DO_X(2) : TOA_DO_Y(3) = CHIEU_CAO_DAY * TY_LE_HINH_VE
            ' Points 4–5 form a chamfer whose x and y legs both equal VAT_LIEU_DAY_TRONG. Points
            ' 6–7 (VAT_LIEU_NAP_TRONG), 12–13 (VAT_LIEU_NAP_NGOAI) and 14–15 (VAT_LIEU_DAY_NGOAI)
            ' do the same at the other three corners where the wall meets a slab.
            TOA_DO_X(4) = (DINH_VI_LO_PHAI_CAN + BE_RONG_THANH + VAT_LIEU_DAY_TRONG) * TY_LE_HINH_VE : TOA_DO_Y(4) = TOA_DO_Y(3)
            TOA_DO_X(5) = (DINH_VI_LO_PHAI_CAN + BE_RONG_THANH) * TY_LE_HINH_VE : TOA_DO_Y(5) = (CHIEU_CAO_DAY + VAT_LIEU_DAY_TRONG) * TY_LE_HINH_VE
            ' The two VAT_LIEU_DAY_TRONG terms cancel, so Y6 = CHIEU_CAO_DAY + CAO_DO_SAN −
            ' VAT_LIEU_NAP_TRONG. For example, 300 + 3000 − 100 = 3200, which is 100 below Y7.
            TOA_DO_X(6) = TOA_DO_X(5) : TOA_DO_Y(6) = (CHIEU_CAO_DAY + VAT_LIEU_DAY_TRONG + CAO_DO_SAN - VAT_LIEU_DAY_TRONG - VAT_LIEU_NAP_TRONG) * TY_LE_HINH_VE
            TOA_DO_X(7) = (DINH_VI_LO_PHAI_CAN + BE_RONG_THANH + VAT_LIEU_NAP_TRONG) * TY_LE_HINH_VE : TOA_DO_Y(7) = (CHIEU_CAO_DAY + CAO_DO_SAN) * TY_LE_HINH_VE
            TOA_DO_X(8) = TOA_DO_X(2) : TOA_DO_Y(8) = TOA_DO_Y(7)
            TOA_DO_X(9) = TOA_DO_X(2) : TOA_DO_Y(9) = (CHIEU_CAO_DAY + CAO_DO_SAN + CHIEU_CAO_NAP) * TY_LE_HINH_VE
            TOA_DO_X(10) = 0 : TOA_DO_Y(10) = TOA_DO_Y(9)
            TOA_DO_X(11) = TOA_DO_X(10) : TOA_DO_Y(11) = TOA_DO_Y(8)
            TOA_DO_X(12) = (DINH_VI_LO_PHAI_CAN - VAT_LIEU_NAP_NGOAI) * TY_LE_HINH_VE : TOA_DO_Y(12) = TOA_DO_Y(11)
            TOA_DO_X(13) = DINH_VI_LO_PHAI_CAN * TY_LE_HINH_VE : TOA_DO_Y(13) = (CHIEU_CAO_DAY + CAO_DO_SAN - VAT_LIEU_NAP_NGOAI) * TY_LE_HINH_VE
            TOA_DO_X(14) = DINH_VI_LO_PHAI_CAN * TY_LE_HINH_VE : TOA_DO_Y(14) = (CHIEU_CAO_DAY + VAT_LIEU_DAY_NGOAI) * TY_LE_HINH_VE
            TOA_DO_X(15) = (DINH_VI_LO_PHAI_CAN - VAT_LIEU_DAY_NGOAI) * TY_LE_HINH_VE : TOA_DO_Y(15) = TOA_DO_Y(4)
            TOA_DO_X(16) = TOA_DO_X(1) : TOA_DO_Y(16) = TOA_DO_Y(3)

            ' This call traces the left boundary from the top stub's end at x = 0, along its
            ' underside and through both chamfers, down the wall's left face to the bottom stub at
            ' x = 0. The next call traces the right face from point 3 to point 8 in the same way.
            AddPL6(TOA_DO_X(11), TOA_DO_Y(11), TOA_DO_X(12), TOA_DO_Y(12), TOA_DO_X(13), TOA_DO_Y(13), TOA_DO_X(14), TOA_DO_Y(14), TOA_DO_X(15), TOA_DO_Y(15), TOA_DO_X(16), TOA_DO_Y(16), "LA.BT", 2, False, pt.X, pt.Y)
            AddPL6(TOA_DO_X(3), TOA_DO_Y(3), TOA_DO_X(4), TOA_DO_Y(4), TOA_DO_X(5), TOA_DO_Y(5), TOA_DO_X(6), TOA_DO_Y(6), TOA_DO_X(7), TOA_DO_Y(7), TOA_DO_X(8), TOA_DO_Y(8), "LA.BT", 2, False, pt.X, pt.Y)
            ' The flat bottom edge and the flat top edge are drawn as separate lines, so the
            ' outline is assembled from pieces rather than one boundary.
            Addline1(TOA_DO_X(1), TOA_DO_Y(1), TOA_DO_X(2), TOA_DO_Y(2), "LA.BT", pt.X, pt.Y)
            Addline1(TOA_DO_X(9), TOA_DO_Y(9), TOA_DO_X(10), TOA_DO_Y(10), "LA.BT", pt.X, pt.Y)
            ' NetCatY receives the four vertical stub ends at x = 0 and x = X2, each with
            ' 30*TY_LE_HINH_VE.
            NetCatY(TOA_DO_X(1), TOA_DO_Y(1), TOA_DO_X(16), TOA_DO_Y(16), "LA.KHAC", 30 * TY_LE_HINH_VE, pt.X, pt.Y)
            NetCatY(TOA_DO_X(11), TOA_DO_Y(11), TOA_DO_X(10), TOA_DO_Y(10), "LA.KHAC", 30 * TY_LE_HINH_VE, pt.X, pt.Y)
            NetCatY(TOA_DO_X(8), TOA_DO_Y(8), TOA_DO_X(9), TOA_DO_Y(9), "LA.KHAC", 30 * TY_LE_HINH_VE, pt.X, pt.Y)
            NetCatY(TOA_DO_X(2), TOA_DO_Y(2), TOA_DO_X(3), TOA_DO_Y(3), "LA.KHAC", 30 * TY_LE_HINH_VE, pt.X, pt.Y)
            'TAO DIEM HATCH THEM VAT LIEU
            Dim HX(4) As Decimal
            Dim HY(4) As Decimal
            ' Builds a rectangle inset by NORLAZO_VE_THANH from the section's top and bottom and
            ' from the right face, but flush with the left face (X13 = X14). With cover 30 at
            ' scale 1 it spans x 700..970 and y 30..3570.
            HX(1) = TOA_DO_X(13) : HY(1) = TOA_DO_Y(9) - NORLAZO_VE_THANH * TY_LE_HINH_VE
            HX(2) = TOA_DO_X(6) - NORLAZO_VE_THANH * TY_LE_HINH_VE : HY(2) = HY(1)
            HX(3) = HX(2) : HY(3) = TOA_DO_Y(2) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            HX(4) = TOA_DO_X(14) : HY(4) = TOA_DO_Y(2) + NORLAZO_VE_THANH * TY_LE_HINH_VE

            'Ve hatch than vach
            AddPL4(HX(1), HY(1), HX(2), HY(2), HX(3), HY(3), HX(4), HY(4), "LA.TC", 2, False, pt.X, pt.Y)
            'Ve hatch them vat lieu
            Dim HX1(4) As Decimal
            Dim HY1(4) As Decimal
            ' Mirrors the previous rectangle: inset by NORLAZO_VE_THANH on the left and flush with
            ' the right face X6 = X5, so the two overlap over the central strip. The vertices are
            ' passed in the order 2, 1, 4, 3.
            HX1(1) = TOA_DO_X(13) + NORLAZO_VE_THANH * TY_LE_HINH_VE : HY1(1) = TOA_DO_Y(9) - NORLAZO_VE_THANH * TY_LE_HINH_VE
            HX1(2) = TOA_DO_X(6) : HY1(2) = HY1(1)
            HX1(3) = TOA_DO_X(5) : HY1(3) = TOA_DO_Y(2) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            HX1(4) = HX1(1) : HY1(4) = TOA_DO_Y(2) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            AddPL4(HX1(2), HY1(2), HX1(1), HY1(1), HX1(4), HY1(4), HX1(3), HY1(3), "LA.TC", 2, False, pt.X, pt.Y)

            'Duong moc toan phuong
            Dim KC As Decimal = CDec(cob_FA2_V_a.Text)
            ' This is the number of spaces, not bars, and Math.Round on a Decimal rounds halves to
            ' even. E.g. CAO_DO_SAN 3000 at spacing 220 gives 13.64 → 14 spaces, and the next line
            ' respreads them to 214.29 each so the last dot lands exactly on the top slab's
            ' underside. If this rounds to 0, the division below throws and drawing stops with
            ' a message.
            Dim KHOANG_CACH_THEO_TL As Decimal = Round(CAO_DO_SAN / KC, 0)
            Dim VUNG_HATCH_DM As Decimal = CAO_DO_SAN / KHOANG_CACH_THEO_TL * TY_LE_HINH_VE
            ' The dot centres sit 15*TY_LE_HINH_VE inside the cover line on each face, and the
            ' same value goes to Ve_hatch_tron as its third argument. At scale 1 with cover 30
            ' this gives x = 700 + 30 + 15 = 745 and x = 1000 − 30 − 15 = 955.
            Dim X_DUONG_MOC As Decimal = 15 * TY_LE_HINH_VE
            Dim TOA_DO2_X As Decimal = TOA_DO_X(14) + NORLAZO_VE_THANH * TY_LE_HINH_VE + X_DUONG_MOC
            Dim TOA_DO2_Y As Decimal = TOA_DO_Y(16)
            Dim TOA_DO1_X As Decimal = TOA_DO_X(5) - NORLAZO_VE_THANH * TY_LE_HINH_VE - X_DUONG_MOC
            Dim TOA_DO1_Y As Decimal = TOA_DO_Y(16)

            Dim TOA_DO3_X As Decimal = TOA_DO_X(14)
            Dim TOA_DO3_Y As Decimal = TOA_DO_Y(16)
            Dim TOA_DO4_X As Decimal = TOA_DO_X(5)
            Dim TOA_DO4_Y As Decimal = TOA_DO_Y(16)

            ' Draws KHOANG_CACH_THEO_TL + 1 dots per face, starting at y = CHIEU_CAO_DAY. For
            ' example, 14 spaces give 15 dots on each side, which is 30 calls.
            For i = 0 To KHOANG_CACH_THEO_TL
                Ve_hatch_tron(TOA_DO2_X, TOA_DO2_Y + i * VUNG_HATCH_DM, X_DUONG_MOC, "LA.TC", "LA.TD", pt.X, pt.Y)
                Ve_hatch_tron(TOA_DO1_X, TOA_DO1_Y + i * VUNG_HATCH_DM, X_DUONG_MOC, "LA.TC", "LA.TD", pt.X, pt.Y)
            Next
            ' Only odd i is used. With 14 spaces, i = 1, 3, …, 13 gives 7 calls, each spanning X14
            ' to X5 at 66*TY_LE_HINH_VE above dot row i.
            For i = 1 To KHOANG_CACH_THEO_TL Step 2
                VeDaiMOCTL(TOA_DO3_X, 66 * TY_LE_HINH_VE + TOA_DO3_Y + i * VUNG_HATCH_DM, TOA_DO4_X, 66 * TY_LE_HINH_VE + TOA_DO4_Y + i * VUNG_HATCH_DM, "LA.TD", 2, NORLAZO_VE_THANH * TY_LE_HINH_VE, TY_LE_HINH_VE, pt.X, pt.Y)
            Next


            'Ve cot dung 1
            Dim K9x(4) As Decimal
            Dim K9y(4) As Decimal
            ' D9 is NORLAZO_VE_THANH·√2, scaled; for example, 30 → 42.43. In each bent bar below,
            ' point 2 and point 3 lie on different cover lines, and the leg between them is at
            ' 45°. For this bar, Δx and Δy both reduce to BE_RONG_THANH + VAT_LIEU_NAP_TRONG +
            ' CHIEU_CAO_NAP − 2·NORLAZO_VE_THANH − D9, e.g. 300 + 100 + 300 − 60 − 42.43 = 597.57.
            Dim D9 As Decimal = Sqrt((NORLAZO_VE_THANH ^ 2) + (NORLAZO_VE_THANH ^ 2)) * TY_LE_HINH_VE
            Dim H_THEP9 As Decimal = (CHIEU_CAO_NAP - NORLAZO_VE_THANH) * TY_LE_HINH_VE
            Dim R_THEP9 As Decimal = (BE_RONG_THANH - NORLAZO_VE_THANH) * TY_LE_HINH_VE
            K9x(2) = TOA_DO_X(13) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            K9y(2) = TOA_DO_Y(6) - R_THEP9 + D9

            K9y(3) = TOA_DO_Y(9) - NORLAZO_VE_THANH * TY_LE_HINH_VE
            K9x(3) = TOA_DO_X(7) + H_THEP9 - D9
            ' Points 1 and 4 add straight 400*TY_LE_HINH_VE legs, downward from point 2 and
            ' rightward from point 3. With the example values, point 2 is (730, 2972.43) and point
            ' 3 is (1327.57, 3570), past the right face and inside the top-right stub.
            K9x(1) = K9x(2) : K9y(1) = K9y(2) - 400 * TY_LE_HINH_VE
            K9x(4) = K9x(3) + 400 * TY_LE_HINH_VE : K9y(4) = K9y(3)
            AddPL44(K9x(1), K9y(1), K9x(2), K9y(2), K9x(3), K9y(3), K9x(4), K9y(4), "LA.TD", 6, 2, False, pt.X, pt.Y)
            'Ve cot ngang 4

            Dim K1x(4) As Decimal
            Dim K1y(4) As Decimal
            ' Mirrors the first bar: it starts on the right face's cover line (X6 − cover), climbs
            ' up-left into the top-left stub, and ends with its 400 leg pointing left. With the
            ' example values, point 3 is at x = 372.43.
            Dim H_THEP1 As Decimal = (CHIEU_CAO_NAP - NORLAZO_VE_THANH) * TY_LE_HINH_VE
            Dim R_THEP1 As Decimal = (BE_RONG_THANH - NORLAZO_VE_THANH) * TY_LE_HINH_VE
            K1x(2) = TOA_DO_X(6) - NORLAZO_VE_THANH * TY_LE_HINH_VE
            K1y(2) = TOA_DO_Y(13) - R_THEP1 + D9
            K1y(3) = TOA_DO_Y(9) - NORLAZO_VE_THANH * TY_LE_HINH_VE
            K1x(3) = TOA_DO_X(12) - H_THEP1 + D9
            K1x(1) = K1x(2) : K1y(1) = K1y(2) - 400 * TY_LE_HINH_VE
            K1x(4) = K1x(3) - 400 * TY_LE_HINH_VE : K1y(4) = K1y(3)
            AddPL44(K1x(1), K1y(1), K1x(2), K1y(2), K1x(3), K1y(3), K1x(4), K1y(4), "LA.TD", 6, 2, False, pt.X, pt.Y)

            'Ve cot ngang 2

            Dim K2x(4) As Decimal
            Dim K2y(4) As Decimal
            ' The bottom pair of bars uses CHIEU_CAO_DAY in place of CHIEU_CAO_NAP. Point 3 lies
            ' on the cover line above y = 0, and the 400 legs point up from point 2 and outward
            ' along the bottom. This bar runs from the left face into the bottom-right stub.
            Dim H_THEP2 As Decimal = (CHIEU_CAO_DAY - NORLAZO_VE_THANH) * TY_LE_HINH_VE
            Dim R_THEP2 As Decimal = (BE_RONG_THANH - NORLAZO_VE_THANH) * TY_LE_HINH_VE
            K2x(2) = TOA_DO_X(14) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            K2y(2) = TOA_DO_Y(5) + R_THEP2 - D9
            K2y(3) = TOA_DO_Y(2) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            K2x(3) = TOA_DO_X(4) + H_THEP2 - D9
            K2x(1) = K2x(2) : K2y(1) = K2y(2) + 400 * TY_LE_HINH_VE
            K2x(4) = K2x(3) + 400 * TY_LE_HINH_VE : K2y(4) = K2y(3)
            AddPL44(K2x(1), K2y(1), K2x(2), K2y(2), K2x(3), K2y(3), K2x(4), K2y(4), "LA.TD", 6, 2, False, pt.X, pt.Y)

            'Ve cot ngang 3

            Dim K3x(4) As Decimal
            Dim K3y(4) As Decimal
            ' Mirrors the previous bar, running from the right face's cover line into the
            ' bottom-left stub.
            Dim H_THEP3 As Decimal = (CHIEU_CAO_DAY - NORLAZO_VE_THANH) * TY_LE_HINH_VE
            Dim R_THEP3 As Decimal = (BE_RONG_THANH - NORLAZO_VE_THANH) * TY_LE_HINH_VE
            K3x(2) = TOA_DO_X(5) - NORLAZO_VE_THANH * TY_LE_HINH_VE
            K3y(2) = TOA_DO_Y(14) + R_THEP3 - D9
            K3y(3) = TOA_DO_Y(1) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            K3x(3) = TOA_DO_X(15) - H_THEP3 + D9
            K3x(1) = K3x(2) : K3y(1) = K3y(2) + 400 * TY_LE_HINH_VE
            K3x(4) = K3x(3) - 400 * TY_LE_HINH_VE : K3y(4) = K3y(3)
            AddPL44(K3x(1), K3y(1), K3x(2), K3y(2), K3x(3), K3y(3), K3x(4), K3y(4), "LA.TD", 6, 2, False, pt.X, pt.Y)


            'Tao chu khung vien
            Dim CHUS9 As String = "%%c" & cob_FA1_V.Text & "a" & cob_FA1_V_a.Text
            ' Label heights are counted in dot spaces above Y15 (= CHIEU_CAO_DAY): 3.5 spaces for
            ' marks 1–2, 6 for marks 3–4, and 7 for mark 5. Marks 6–9 are anchored at point 3 of
            ' their bent bars instead.
            KHP_1(TOA_DO_X(6) - NORLAZO_VE_THANH * TY_LE_HINH_VE, TOA_DO_Y(15) + 3.5 * VUNG_HATCH_DM, "LA.KHAC", "LA.TEXT", CHUS9, "1", TY_LE_HINH_VE, pt.X, pt.Y) 'Khung 1 phai can
            Dim CHUS9t As String = "%%c" & cob_FA1_V.Text & "a" & cob_FA1_V_a.Text
            KHT_1(TOA_DO_X(13) + NORLAZO_VE_THANH * TY_LE_HINH_VE, TOA_DO_Y(15) + 3.5 * VUNG_HATCH_DM, "LA.KHAC", "LA.TEXT", CHUS9t, "2", TY_LE_HINH_VE, pt.X, pt.Y)
            Dim CHUS9b As String = "%%c" & cob_FA2_V.Text & "a" & cob_FA2_V_a.Text
            KHP_2(TOA_DO_X(6) - NORLAZO_VE_THANH * TY_LE_HINH_VE, TOA_DO_Y(15) + 6 * VUNG_HATCH_DM, "LA.KHAC", "LA.TEXT", CHUS9b, "3", TY_LE_HINH_VE, pt.X, pt.Y)
            Dim CHUS9bt As String = "%%c" & cob_FA2_V.Text & "a" & cob_FA2_V_a.Text
            KHT_2(TOA_DO_X(13) + NORLAZO_VE_THANH * TY_LE_HINH_VE, TOA_DO_Y(15) + 6 * VUNG_HATCH_DM, "LA.KHAC", "LA.TEXT", CHUS9bt, "4", TY_LE_HINH_VE, pt.X, pt.Y)
            Dim CHUS9t1 As String = "%%c" & cob_FA3_V.Text & "a" & cob_FA3_V_a.Text
            KHT_3(TOA_DO_X(13) + NORLAZO_VE_THANH * TY_LE_HINH_VE, TOA_DO_Y(15) + 7 * VUNG_HATCH_DM, "LA.KHAC", "LA.TEXT", CHUS9t1, "5", TY_LE_HINH_VE, pt.X, pt.Y)
            Dim CHUS9TR As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
            KHT_6(K3x(3), K3y(3), "LA.KHAC", "LA.TEXT", CHUS9TR, "6", TY_LE_HINH_VE, pt.X, pt.Y)
            Dim CHUS1TR As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
            KHT_7(K2x(3), K2y(3), "LA.KHAC", "LA.TEXT", CHUS1TR, "7", TY_LE_HINH_VE, pt.X, pt.Y)
            Dim CHUS2TR As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
            KHT_8(K1x(3), K1y(3), "LA.KHAC", "LA.TEXT", CHUS2TR, "8", TY_LE_HINH_VE, pt.X, pt.Y)
            Dim CHUS9PN As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
            KHT_9(K9x(3), K9y(3), "LA.KHAC", "LA.TEXT", CHUS9PN, "9", TY_LE_HINH_VE, pt.X, pt.Y)
            'VE DAI KICH THUOC
            DIM_Y_SCALE(TOA_DO_X(1), TOA_DO_Y(1), TOA_DO_X(16), TOA_DO_Y(16), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_Y_SCALE(TOA_DO_X(1), TOA_DO_Y(16), TOA_DO_X(1), TOA_DO_Y(14), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_Y_SCALE(TOA_DO_X(1), TOA_DO_Y(14), TOA_DO_X(1), TOA_DO_Y(13), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_Y_SCALE(TOA_DO_X(1), TOA_DO_Y(13), TOA_DO_X(1), TOA_DO_Y(12), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_Y_SCALE(TOA_DO_X(1), TOA_DO_Y(12), TOA_DO_X(1), TOA_DO_Y(10), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_Y_SCALE(TOA_DO_X(1), TOA_DO_Y(1), TOA_DO_X(1), TOA_DO_Y(10), -500 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            ' Draws a horizontal chain along y = 0: the VAT_LIEU_DAY_NGOAI chamfer, the wall width
            ' BE_RONG_THANH, and the VAT_LIEU_DAY_TRONG chamfer.
            DIM_X_SCALE(TOA_DO_X(15), TOA_DO_Y(1), TOA_DO_X(14), TOA_DO_Y(1), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_X_SCALE(TOA_DO_X(14), TOA_DO_Y(1), TOA_DO_X(5), TOA_DO_Y(1), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_X_SCALE(TOA_DO_X(5), TOA_DO_Y(1), TOA_DO_X(4), TOA_DO_Y(1), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)

            ' Both title lines are placed from point 3 of the top-left bar, 650 and 400 scaled
            ' units above it. "%%U" is AutoCAD's underline code.
            AddTextok(K1x(3) - 165 * TY_LE_HINH_VE, K1y(3) + 650 * TY_LE_HINH_VE, "%%UMẶT CẮT VÁCH " & Ten_Vach_Be, 120 * TY_LE_HINH_VE, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
            AddTextok(K1x(3), K1y(3) + 400 * TY_LE_HINH_VE, "(SL:" & SO_NGAN & " L= " & CHIEU_DAI & " mm)", 100 * TY_LE_HINH_VE, "LA.TEXT", 0.7, 0, pt.X, pt.Y)

            ' Places the block at mid-wall (X14 + BE_RONG_THANH/2), MACH_GIOT_NUOC_DUOI above
            ' point 5, with a line across the wall at the same height. The following pair repeats
            ' this MACH_GIOT_NUOC_TREN below point 7.
            Insert_Block_scale(TOA_DO_X(14) + (BE_RONG_THANH / 2) * TY_LE_HINH_VE, TOA_DO_Y(5) + MACH_GIOT_NUOC_DUOI * TY_LE_HINH_VE, "Data\Template.dwg", "NGAN.NUOC", TY_LE_HINH_VE, pt.X, pt.Y)
            Addline1(TOA_DO_X(14), TOA_DO_Y(5) + MACH_GIOT_NUOC_DUOI * TY_LE_HINH_VE, TOA_DO_X(5), TOA_DO_Y(5) + MACH_GIOT_NUOC_DUOI * TY_LE_HINH_VE, "LA.KHAC", pt.X, pt.Y)
            'Tuong tu cho nguong tren
            Insert_Block_scale(TOA_DO_X(14) + (BE_RONG_THANH / 2) * TY_LE_HINH_VE, TOA_DO_Y(7) - MACH_GIOT_NUOC_TREN * TY_LE_HINH_VE, "Data\Template.dwg", "NGAN.NUOC", TY_LE_HINH_VE, pt.X, pt.Y)
            Addline1(TOA_DO_X(13), TOA_DO_Y(7) - MACH_GIOT_NUOC_TREN * TY_LE_HINH_VE, TOA_DO_X(6), TOA_DO_Y(7) - MACH_GIOT_NUOC_TREN * TY_LE_HINH_VE, "LA.KHAC", pt.X, pt.Y)

            ' The schedule origin sits 3000 and 720 scaled units from pt. The table's own
            ' coordinates below are fixed drawing units and are not multiplied by the scale, so
            ' only its position follows TY_LE_HINH_VE.
            Dim TD_X As Decimal = pt.X + 3000 * TY_LE_HINH_VE
            Dim TD_Y As Decimal = pt.Y + 720 * TY_LE_HINH_VE
            ' NewProject receives the block name and template before Insert_Block1 places
            ' TIEUDE.BTKD at (−150, 440) relative to TD_X, TD_Y.
            NewProject("TIEUDE.BTKD", "Data\Template.dwg")
            Insert_Block1(-150, 440, "TIEUDE.BTKD", TD_X, TD_Y)

            'Ve khung bang thep-------------------------------------------------------
            Dim SO_BANG_THEP As Decimal = 9
            Addline1(-150, 90, -150, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(0, 90, 0, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(100, 90, 100, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(705, 90, 705, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(830, 90, 830, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(1050, 90, 1050, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(1175, 90, 1175, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(1300, 90, 1300, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(1520, 90, 1520, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(1740, 90, 1740, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)

            ' The row separators cover only x 0..100 and 705..1740. The −150..0 column carries the
            ' wall name rotated 90° at x = −60.
            For i = 0 To (SO_BANG_THEP - 2)
                Addline1(0, -90 * i, 100, -90 * i, "LA.BT", TD_X, TD_Y)
                Addline1(705, -90 * i, 1740, -90 * i, "LA.BT", TD_X, TD_Y)
            Next
            Addline1(-150, -90 * (SO_BANG_THEP - 1), 1740, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)


            AddTextok(-60, -210, "VÁCH " & Ten_Vach_Be & " (" & "SL:  " & SO_NGAN & ")", 25, "LA.TEXT", 0.7, 90, TD_X, TD_Y)

            Dim DUONG_KINH_THEP As Decimal = DUONG_KINH_THEP1
            ' Assigning to an Integer rounds fractional millimetres to the nearest whole number,
            ' with halves going to even. For example, 3000 + 300 + 300 − 2·30 = 3540.
            Dim CAO_BANG_THEP As Integer = (CAO_DO_SAN + CHIEU_CAO_DAY + CHIEU_CAO_NAP) - 2 * NORLAZO_VE_THANH
            Dim CHIEU_DAI_BANG_THEP As Decimal = (BE_RONG_THANH - 2 * NORLAZO_VE_THANH)
            ' Counts bars along the wall length as Round(CHIEU_DAI / spacing) + 1. For example,
            ' 6000 / 200 → 30 + 1 = 31.
            Dim SB_THEP_NGAM As Decimal = Round(CHIEU_DAI / KHOANG_CACH_THEP1, 0) + 1
            ' Marks 1 and 2 receive identical arguments one row apart. Their length is
            ' BE_RONG_THANH − 2·NORLAZO_VE_THANH, e.g. 240.
            Add_TK_Type8_Ex_MD(TD_X, TD_Y, 1, CHIEU_DAI_BANG_THEP, CAO_BANG_THEP, CHIEU_DAI_BANG_THEP, DUONG_KINH_THEP, SB_THEP_NGAM, SO_NGAN)
            Add_TK_Type8_Ex_MD(TD_X, TD_Y - 90, 2, CHIEU_DAI_BANG_THEP, CAO_BANG_THEP, CHIEU_DAI_BANG_THEP, DUONG_KINH_THEP, SB_THEP_NGAM, SO_NGAN)


            Dim DUONG_KINH_THEP_NGANG As Decimal = DUONG_KINH_THEP1
            Dim slpdn As Integer
            Dim CHIEU_DAI_BANG_THEP2 As Integer
            ' slpdn gets Round(CHIEU_DAI / 11700) only when CHIEU_DAI is above 11700, e.g. 20000 →
            ' 1.71 → 2; otherwise it keeps its default 0. In both cases CHIEU_DAI_BANG_THEP2 is
            ' CHIEU_DAI − 2·NORLAZO_VE_THANH, e.g. 6000 − 60 = 5940.
            If CHIEU_DAI > 11700 Then
                slpdn = Round(CHIEU_DAI / 11700, 0)
                CHIEU_DAI_BANG_THEP2 = CHIEU_DAI - 2 * NORLAZO_VE_THANH
            Else
                CHIEU_DAI_BANG_THEP2 = CHIEU_DAI - 2 * NORLAZO_VE_THANH
            End If


            Dim CAO_BANG_THEP2 As Decimal = (BE_RONG_THANH - 2 * NORLAZO_VE_THANH)
            ' Counts over CAO_DO_SAN at spacing 2. For example, 3000 / 250 = 12 → 13.
            Dim SB_BANG_THEP_RONG As Decimal = Round(CAO_DO_SAN / KHOANG_CACH_THEP2, 0) + 1
            Add_TK_Type8_Ex_MD(TD_X, TD_Y - 90 * 2, 3, CAO_BANG_THEP2, CHIEU_DAI_BANG_THEP2, CAO_BANG_THEP2, DUONG_KINH_THEP_NGANG, SB_BANG_THEP_RONG, SO_NGAN)
            ' Shows a modal message with the values just computed. Drawing pauses here, between
            ' marks 3 and 4, until the message is dismissed.
            MsgBox("Số đoạn nối:" & slpdn & "Sau cộng nối:" & CHIEU_DAI_BANG_THEP2 & "L tru norlazo ve:" & CHIEU_DAI - 2 * NORLAZO_VE_THANH)
            Add_TK_Type8_Ex_MD(TD_X, TD_Y - 90 * 3, 4, CAO_BANG_THEP2, CHIEU_DAI_BANG_THEP2, CAO_BANG_THEP2, DUONG_KINH_THEP_NGANG, SB_BANG_THEP_RONG, SO_NGAN)

            Dim CHIEU_DAI_CO_DINH As Decimal = (BE_RONG_THANH - 2 * NORLAZO_VE_THANH)
            Dim CHIEU_RONG_BANG_THEP As Decimal = 60
            Dim DUONG_KINH_CO_DINH As Decimal = DUONG_KINH_THEP3
            ' Multiplies the counts in both directions at spacing 3, each computed as Round + 1
            ' with halves going to even. For example, 3000/400 = 7.5 → 8 → 9 and 6000/400 = 15 →
            ' 16, giving 144.
            Dim SB_SO_NGAM As Decimal = (Round(CAO_DO_SAN / KHOANG_CACH_THEP3, 0) + 1) * (Round(CHIEU_DAI / KHOANG_CACH_THEP3, 0) + 1)
            Add_TK_Type3333_Ex(TD_X, TD_Y - 90 * 4, 5, CHIEU_DAI_CO_DINH, CHIEU_RONG_BANG_THEP, DUONG_KINH_CO_DINH, SB_SO_NGAM, SO_NGAN)
            '----------------------------------------------------------------
            Dim DUONG_KINH_VONG_THEP6 As Decimal = DUONG_KINH_THEP4
            ' This 400 matches the straight legs added at each end of the bent bars, which are 400
            ' scaled units in the section.
            Dim CHIEU_DAI_VONG_512 As Integer = 400
            ' Dividing by TY_LE_HINH_VE converts back to millimetres. Because the leg between
            ' points 2 and 3 is at 45°, |Δx|·√2 is its length, rounded to whole millimetres.
            Dim CHIEU_RONG_VONG_THEP6 As Decimal = Round(Sqrt((K3x(2) / TY_LE_HINH_VE - K3x(3) / TY_LE_HINH_VE) ^ 2 + (K3x(2) / TY_LE_HINH_VE - K3x(3) / TY_LE_HINH_VE) ^ 2), 0)
            Dim BUOC_THEP_VONG_512 As Decimal = 400
            ' Counts Round(CHIEU_DAI / spacing 4) + 1, e.g. 6000 / 250 → 24 + 1 = 25. Every
            ' bent-bar row uses this same count.
            Dim SOBANG_THEP_VONG_512 As Decimal = Round(Round(CHIEU_DAI / KHOANG_CACH_THEP4, 0) + 1, 0)
            Add_TK_Type_39(TD_X, TD_Y - 90 * 5, 6, CHIEU_DAI_VONG_512, BUOC_THEP_VONG_512, CHIEU_RONG_VONG_THEP6, DUONG_KINH_VONG_THEP6, SOBANG_THEP_VONG_512, SO_NGAN)

            Dim DUONG_KINH_VONG_THEP8 As Decimal = DUONG_KINH_THEP4
            Dim CHIEU_DAI_VONG_516 As Integer = 400
            Dim CHIEU_RONG_VONG_THEP08 As Decimal = Round(Sqrt((K2x(3) / TY_LE_HINH_VE - K2x(2) / TY_LE_HINH_VE) ^ 2 + (K2x(3) / TY_LE_HINH_VE - K2x(2) / TY_LE_HINH_VE) ^ 2), 0)
            Dim BUOC_THEP_VONG_516 As Decimal = 400
            Dim SOBANG_THEP_VONG_516 As Decimal = Round(Round(CHIEU_DAI / KHOANG_CACH_THEP4, 0) + 1, 0)
            Add_TK_Type_39(TD_X, TD_Y - 90 * 6, 7, CHIEU_DAI_VONG_516, BUOC_THEP_VONG_516, CHIEU_RONG_VONG_THEP08, DUONG_KINH_VONG_THEP8, SOBANG_THEP_VONG_516, SO_NGAN)

            Dim DUONG_KINH_VONG_THEP7 As Decimal = DUONG_KINH_THEP4
            Dim CHIEU_DAI_VONG_518 As Integer = 400
            Dim CHIEU_RONG_VONG_THEP07 As Decimal = Round(Sqrt((K1x(2) / TY_LE_HINH_VE - K1x(3) / TY_LE_HINH_VE) ^ 2 + (K1x(2) / TY_LE_HINH_VE - K1x(3) / TY_LE_HINH_VE) ^ 2), 0)
            Dim BUOC_THEP_VONG_518 As Decimal = 400
            Dim SOBANG_THEP_VONG_518 As Decimal = Round(Round(CHIEU_DAI / KHOANG_CACH_THEP4, 0) + 1, 0)
            Add_TK_Type_39(TD_X, TD_Y - 90 * 7, 8, CHIEU_DAI_VONG_518, BUOC_THEP_VONG_518, CHIEU_RONG_VONG_THEP07, DUONG_KINH_VONG_THEP7, SOBANG_THEP_VONG_518, SO_NGAN)

            Dim DUONG_KINH_VONG_THEP9 As Decimal = DUONG_KINH_THEP4
            Dim CHIEU_DAI_VONG_591 As Integer = 400
            ' With the example values, |Δx| = 597.57 and 597.57 · 1.4142 → 845.
            Dim CHIEU_RONG_VONG_THEP09 As Decimal = Round(Sqrt((K9x(3) / TY_LE_HINH_VE - K9x(2) / TY_LE_HINH_VE) ^ 2 + (K9x(3) / TY_LE_HINH_VE - K9x(2) / TY_LE_HINH_VE) ^ 2), 0)
            Dim BUOC_THEP_VONG_591 As Decimal = 400
            Dim SOBANG_THEP_VONG_591 As Decimal = Round(Round(CHIEU_DAI / KHOANG_CACH_THEP4, 0) + 1, 0)
            Add_TK_Type_39(TD_X, TD_Y - 90 * 8, 9, CHIEU_DAI_VONG_591, BUOC_THEP_VONG_591, CHIEU_RONG_VONG_THEP09, DUONG_KINH_VONG_THEP9, SOBANG_THEP_VONG_591, SO_NGAN)

            '-----------------------------------------------------------------------------------------------------------------
        Else

            'CAC DIEM
            Dim TOA_DO_X(13) As Decimal
            Dim TOA_DO_Y(13) As Decimal
            TOA_DO_X(1) = 0 * TY_LE_HINH_VE : TOA_DO_Y(1) = 0 * TY_LE_HINH_VE
            TOA_DO_X(2) = (TAI_DAY_BAN_TREN + BE_RONG_THANH + DINH_VI_LO_PHAI_CAN) * TY_LE_HINH_VE : TOA_DO_Y(2) = 0 * TY_LE_HINH_VE
            TOA_DO_X(3) = TOA_DO_X(2) : TOA_DO_Y(3) = CHIEU_CAO_DAY * TY_LE_HINH_VE
            TOA_DO_X(4) = (TAI_DAY_BAN_TREN + BE_RONG_THANH + VAT_LIEU_DAY_TRONG) * TY_LE_HINH_VE : TOA_DO_Y(4) = TOA_DO_Y(3)
            TOA_DO_X(5) = (TAI_DAY_BAN_TREN + BE_RONG_THANH) * TY_LE_HINH_VE : TOA_DO_Y(5) = (CHIEU_CAO_DAY + VAT_LIEU_DAY_TRONG) * TY_LE_HINH_VE
            TOA_DO_X(6) = TOA_DO_X(5) : TOA_DO_Y(6) = (CHIEU_CAO_DAY + VAT_LIEU_DAY_TRONG + CAO_DO_SAN - VAT_LIEU_DAY_TRONG - VAT_LIEU_NAP_TRONG) * TY_LE_HINH_VE
            TOA_DO_X(7) = (TAI_DAY_BAN_TREN + BE_RONG_THANH + VAT_LIEU_NAP_TRONG) * TY_LE_HINH_VE : TOA_DO_Y(7) = (CHIEU_CAO_DAY + CAO_DO_SAN) * TY_LE_HINH_VE
            TOA_DO_X(8) = TOA_DO_X(2) : TOA_DO_Y(8) = TOA_DO_Y(7)
            TOA_DO_X(9) = TOA_DO_X(8) : TOA_DO_Y(9) = (CHIEU_CAO_DAY + CAO_DO_SAN + CHIEU_CAO_NAP) * TY_LE_HINH_VE
            TOA_DO_X(10) = TAI_DAY_BAN_TREN * TY_LE_HINH_VE : TOA_DO_Y(10) = TOA_DO_Y(9)
            TOA_DO_X(11) = TAI_DAY_BAN_TREN * TY_LE_HINH_VE : TOA_DO_Y(11) = (CHIEU_CAO_DAY + VAT_LIEU_DAY_NGOAI) * TY_LE_HINH_VE
            TOA_DO_X(12) = (TAI_DAY_BAN_TREN - VAT_LIEU_DAY_NGOAI) * TY_LE_HINH_VE : TOA_DO_Y(12) = CHIEU_CAO_DAY * TY_LE_HINH_VE
            TOA_DO_X(13) = 0 : TOA_DO_Y(13) = CHIEU_CAO_DAY * TY_LE_HINH_VE

            AddPL6(TOA_DO_X(3), TOA_DO_Y(3), TOA_DO_X(4), TOA_DO_Y(4), TOA_DO_X(5), TOA_DO_Y(5), TOA_DO_X(6), TOA_DO_Y(6), TOA_DO_X(7), TOA_DO_Y(7), TOA_DO_X(8), TOA_DO_Y(8), "LA.BT", 2, False, pt.X, pt.Y)
            ' This seven-vertex boundary runs from point 2 along the bottom, up the left end,
            ' across the projection, through chamfer 12–11, and up the outer face, ending at point
            ' 9. Together with the six-vertex right boundary it closes the outline.
            AddPL7(TOA_DO_X(2), TOA_DO_Y(2), TOA_DO_X(1), TOA_DO_Y(1), TOA_DO_X(13), TOA_DO_Y(13), TOA_DO_X(12), TOA_DO_Y(12), TOA_DO_X(11), TOA_DO_Y(11), TOA_DO_X(10), TOA_DO_Y(10), TOA_DO_X(9), TOA_DO_Y(9), "LA.BT", 2, False, pt.X, pt.Y)

            Addline1(TOA_DO_X(9), TOA_DO_Y(9), TOA_DO_X(10), TOA_DO_Y(10), "LA.BT", pt.X, pt.Y)
            ' Only the right stub ends get NetCatY, because the left end at x = 0 is part of the
            ' seven-vertex boundary.
            NetCatY(TOA_DO_X(8), TOA_DO_Y(8), TOA_DO_X(9), TOA_DO_Y(9), "LA.KHAC", 30 * TY_LE_HINH_VE, pt.X, pt.Y)
            NetCatY(TOA_DO_X(2), TOA_DO_Y(2), TOA_DO_X(3), TOA_DO_Y(3), "LA.KHAC", 30 * TY_LE_HINH_VE, pt.X, pt.Y)


            'TAO DIEM HATCH THEM VAT LIEU
            Dim HX(4) As Decimal
            Dim HY(4) As Decimal
            ' Builds the same two overlapping rectangles as the other layout, measured from the
            ' outer face X10 = X11 instead of X13/X14.
            HX(1) = TOA_DO_X(10) : HY(1) = TOA_DO_Y(9) - NORLAZO_VE_THANH * TY_LE_HINH_VE
            HX(2) = TOA_DO_X(6) - NORLAZO_VE_THANH * TY_LE_HINH_VE : HY(2) = HY(1)
            HX(3) = HX(2) : HY(3) = TOA_DO_Y(2) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            HX(4) = TOA_DO_X(11) : HY(4) = TOA_DO_Y(2) + NORLAZO_VE_THANH * TY_LE_HINH_VE

            'Ve hatch than vach
            AddPL4(HX(1), HY(1), HX(2), HY(2), HX(3), HY(3), HX(4), HY(4), "LA.TC", 2, False, pt.X, pt.Y)
            'Ve hatch them vat lieu
            Dim HX1(4) As Decimal
            Dim HY1(4) As Decimal
            HX1(1) = TOA_DO_X(10) + NORLAZO_VE_THANH * TY_LE_HINH_VE : HY1(1) = TOA_DO_Y(9) - NORLAZO_VE_THANH * TY_LE_HINH_VE
            HX1(2) = TOA_DO_X(6) : HY1(2) = HY1(1)
            HX1(3) = TOA_DO_X(5) : HY1(3) = TOA_DO_Y(2) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            HX1(4) = HX1(1) : HY1(4) = TOA_DO_Y(2) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            AddPL4(HX1(2), HY1(2), HX1(1), HY1(1), HX1(4), HY1(4), HX1(3), HY1(3), "LA.TC", 2, False, pt.X, pt.Y)

            'Duong moc toan phuong
            Dim KC As Decimal = CDec(cob_FA2_V_a.Text)
            Dim KHOANG_CACH_THEO_TL As Decimal = Round(CAO_DO_SAN / KC, 0)
            Dim VUNG_HATCH_DM As Decimal = CAO_DO_SAN / KHOANG_CACH_THEO_TL * TY_LE_HINH_VE
            Dim X_DUONG_MOC As Decimal = 15 * TY_LE_HINH_VE
            Dim TOA_DO2_X As Decimal = TOA_DO_X(11) + NORLAZO_VE_THANH * TY_LE_HINH_VE + X_DUONG_MOC
            ' Uses the same spacing rule as the other layout, with dot rows starting at Y13 =
            ' CHIEU_CAO_DAY.
            Dim TOA_DO2_Y As Decimal = TOA_DO_Y(13)
            Dim TOA_DO1_X As Decimal = TOA_DO_X(5) - NORLAZO_VE_THANH * TY_LE_HINH_VE - X_DUONG_MOC
            Dim TOA_DO1_Y As Decimal = TOA_DO_Y(13)

            Dim TOA_DO3_X As Decimal = TOA_DO_X(11)
            Dim TOA_DO3_Y As Decimal = TOA_DO_Y(13)
            Dim TOA_DO4_X As Decimal = TOA_DO_X(5)
            Dim TOA_DO4_Y As Decimal = TOA_DO_Y(13)

            For i = 0 To KHOANG_CACH_THEO_TL
                Ve_hatch_tron(TOA_DO2_X, TOA_DO2_Y + i * VUNG_HATCH_DM, X_DUONG_MOC, "LA.TC", "LA.TD", pt.X, pt.Y)
                Ve_hatch_tron(TOA_DO1_X, TOA_DO1_Y + i * VUNG_HATCH_DM, X_DUONG_MOC, "LA.TC", "LA.TD", pt.X, pt.Y)
            Next
            For i = 1 To KHOANG_CACH_THEO_TL Step 2
                VeDaiMOCTL(TOA_DO3_X, 66 * TY_LE_HINH_VE + TOA_DO3_Y + i * VUNG_HATCH_DM, TOA_DO4_X, 66 * TY_LE_HINH_VE + TOA_DO4_Y + i * VUNG_HATCH_DM, "LA.TD", 2, NORLAZO_VE_THANH * TY_LE_HINH_VE, TY_LE_HINH_VE, pt.X, pt.Y)
            Next

            'Ve thanh cot

            'Ve cot dung 1
            Dim K9x(4) As Decimal
            Dim K9y(4) As Decimal
            Dim D9 As Decimal = Sqrt((NORLAZO_VE_THANH ^ 2) + (NORLAZO_VE_THANH ^ 2)) * TY_LE_HINH_VE
            Dim H_THEP9 As Decimal = (CHIEU_CAO_NAP - NORLAZO_VE_THANH) * TY_LE_HINH_VE
            Dim R_THEP9 As Decimal = (BE_RONG_THANH - NORLAZO_VE_THANH) * TY_LE_HINH_VE
            K9x(2) = TOA_DO_X(10) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            K9y(2) = TOA_DO_Y(6) - R_THEP9 + D9

            K9y(3) = TOA_DO_Y(9) - NORLAZO_VE_THANH * TY_LE_HINH_VE
            K9x(3) = TOA_DO_X(7) + H_THEP9 - D9
            K9x(1) = K9x(2) : K9y(1) = K9y(2) - 400 * TY_LE_HINH_VE
            K9x(4) = K9x(3) + 400 * TY_LE_HINH_VE : K9y(4) = K9y(3)
            AddPL44(K9x(1), K9y(1), K9x(2), K9y(2), K9x(3), K9y(3), K9x(4), K9y(4), "LA.TD", 6, 2, False, pt.X, pt.Y)
            'Ve cot ngang 4

            Dim K1x(4) As Decimal
            Dim K1y(4) As Decimal
            ' This layout keeps two bent bars. K9 runs from the outer face into the top-right
            ' stub. This one runs from the outer face into the bottom-right stub, using
            ' CHIEU_CAO_DAY like the other layout's bottom pair.
            Dim H_THEP1 As Decimal = (CHIEU_CAO_DAY - NORLAZO_VE_THANH) * TY_LE_HINH_VE
            Dim R_THEP1 As Decimal = (BE_RONG_THANH - NORLAZO_VE_THANH) * TY_LE_HINH_VE
            K1x(2) = TOA_DO_X(11) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            K1y(2) = TOA_DO_Y(5) + R_THEP1 - D9
            K1y(3) = TOA_DO_Y(2) + NORLAZO_VE_THANH * TY_LE_HINH_VE
            K1x(3) = TOA_DO_X(4) + H_THEP1 - D9
            K1x(1) = K1x(2) : K1y(1) = K1y(2) + 400 * TY_LE_HINH_VE
            K1x(4) = K1x(3) + 400 * TY_LE_HINH_VE : K1y(4) = K1y(3)
            AddPL44(K1x(1), K1y(1), K1x(2), K1y(2), K1x(3), K1y(3), K1x(4), K1y(4), "LA.TD", 6, 2, False, pt.X, pt.Y)


            'Tao chu khung vien
            Dim CHUS9 As String = "%%c" & cob_FA1_V.Text & "a" & cob_FA1_V_a.Text
            ' Labels are measured from Y12 = CHIEU_CAO_DAY with the same 3.5, 6 and 7 dot spaces.
            ' Here KHT_7 carries mark "6" and KHT_9 carries mark "7", matching schedule rows 6 and
            ' 7.
            KHP_1(TOA_DO_X(6) - NORLAZO_VE_THANH * TY_LE_HINH_VE, TOA_DO_Y(12) + 3.5 * VUNG_HATCH_DM, "LA.KHAC", "LA.TEXT", CHUS9, "1", TY_LE_HINH_VE, pt.X, pt.Y) 'Khung 1 phai can
            Dim CHUS9t As String = "%%c" & cob_FA1_V.Text & "a" & cob_FA1_V_a.Text
            KHT_1(TOA_DO_X(10) + NORLAZO_VE_THANH * TY_LE_HINH_VE, TOA_DO_Y(12) + 3.5 * VUNG_HATCH_DM, "LA.KHAC", "LA.TEXT", CHUS9t, "2", TY_LE_HINH_VE, pt.X, pt.Y)
            Dim CHUS9b As String = "%%c" & cob_FA2_V.Text & "a" & cob_FA2_V_a.Text
            KHP_2(TOA_DO_X(6) - NORLAZO_VE_THANH * TY_LE_HINH_VE, TOA_DO_Y(12) + 6 * VUNG_HATCH_DM, "LA.KHAC", "LA.TEXT", CHUS9b, "3", TY_LE_HINH_VE, pt.X, pt.Y)
            Dim CHUS9bt As String = "%%c" & cob_FA2_V.Text & "a" & cob_FA2_V_a.Text
            KHT_2(TOA_DO_X(10) + NORLAZO_VE_THANH * TY_LE_HINH_VE, TOA_DO_Y(12) + 6 * VUNG_HATCH_DM, "LA.KHAC", "LA.TEXT", CHUS9bt, "4", TY_LE_HINH_VE, pt.X, pt.Y)
            Dim CHUS9t1 As String = "%%c" & cob_FA3_V.Text & "a" & cob_FA3_V_a.Text
            KHT_3(TOA_DO_X(10) + NORLAZO_VE_THANH * TY_LE_HINH_VE, TOA_DO_Y(12) + 7 * VUNG_HATCH_DM, "LA.KHAC", "LA.TEXT", CHUS9t1, "5", TY_LE_HINH_VE, pt.X, pt.Y)
            Dim CHUS9TR As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
            KHT_7(K1x(3), K1y(3), "LA.KHAC", "LA.TEXT", CHUS9TR, "6", TY_LE_HINH_VE, pt.X, pt.Y)
            Dim CHUS2TR As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
            KHT_9(K9x(3), K9y(3), "LA.KHAC", "LA.TEXT", CHUS2TR, "7", TY_LE_HINH_VE, pt.X, pt.Y)


            'VE DAI KICH THUOC
            DIM_Y_SCALE(TOA_DO_X(1), TOA_DO_Y(1), TOA_DO_X(1), TOA_DO_Y(13), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_Y_SCALE(TOA_DO_X(1), TOA_DO_Y(13), TOA_DO_X(1), TOA_DO_Y(11), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_Y_SCALE(TOA_DO_X(1), TOA_DO_Y(11), TOA_DO_X(1), TOA_DO_Y(6), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_Y_SCALE(TOA_DO_X(1), TOA_DO_Y(6), TOA_DO_X(1), TOA_DO_Y(7), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_Y_SCALE(TOA_DO_X(1), TOA_DO_Y(7), TOA_DO_X(1), TOA_DO_Y(10), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_Y_SCALE(TOA_DO_X(1), TOA_DO_Y(1), TOA_DO_X(1), TOA_DO_Y(10), -500 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            ' Draws a horizontal chain: the projection up to the chamfer, the VAT_LIEU_DAY_NGOAI
            ' chamfer, the wall width, and the VAT_LIEU_DAY_TRONG chamfer.
            DIM_X_SCALE(TOA_DO_X(13), TOA_DO_Y(1), TOA_DO_X(12), TOA_DO_Y(1), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_X_SCALE(TOA_DO_X(12), TOA_DO_Y(1), TOA_DO_X(11), TOA_DO_Y(1), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_X_SCALE(TOA_DO_X(11), TOA_DO_Y(1), TOA_DO_X(5), TOA_DO_Y(1), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)
            DIM_X_SCALE(TOA_DO_X(5), TOA_DO_Y(1), TOA_DO_X(4), TOA_DO_Y(1), -250 * TY_LE_HINH_VE, "DIM.V." & TY_LE_HINH_VE, -350 * TY_LE_HINH_VE, pt.X, pt.Y)

            'Ghi ten mat cat
            AddTextok(TOA_DO_X(10) - 165 * TY_LE_HINH_VE, TOA_DO_Y(10) + 650 * TY_LE_HINH_VE, "%%UMẶT CẮT VÁCH " & Ten_Vach_Be, 120 * TY_LE_HINH_VE, "LA.TEXT", 0.7, 0, pt.X, pt.Y)
            AddTextok(TOA_DO_X(10), TOA_DO_Y(10) + 400 * TY_LE_HINH_VE, "(SL:" & SO_NGAN & " L= " & CHIEU_DAI & " mm)", 100 * TY_LE_HINH_VE, "LA.TEXT", 0.7, 0, pt.X, pt.Y)

            ' Places the same block-and-line pairs as the other layout, positioned from the outer
            ' face X11.
            Insert_Block_scale(TOA_DO_X(11) + (BE_RONG_THANH / 2) * TY_LE_HINH_VE, TOA_DO_Y(5) + MACH_GIOT_NUOC_DUOI * TY_LE_HINH_VE, "Data\Template.dwg", "NGAN.NUOC", TY_LE_HINH_VE, pt.X, pt.Y)
            Addline1(TOA_DO_X(11), TOA_DO_Y(5) + MACH_GIOT_NUOC_DUOI * TY_LE_HINH_VE, TOA_DO_X(5), TOA_DO_Y(5) + MACH_GIOT_NUOC_DUOI * TY_LE_HINH_VE, "LA.KHAC", pt.X, pt.Y)
            'Tuong tu cho nguong tren
            Insert_Block_scale(TOA_DO_X(11) + (BE_RONG_THANH / 2) * TY_LE_HINH_VE, TOA_DO_Y(7) - MACH_GIOT_NUOC_TREN * TY_LE_HINH_VE, "Data\Template.dwg", "NGAN.NUOC", TY_LE_HINH_VE, pt.X, pt.Y)
            Addline1(TOA_DO_X(11), TOA_DO_Y(7) - MACH_GIOT_NUOC_TREN * TY_LE_HINH_VE, TOA_DO_X(6), TOA_DO_Y(7) - MACH_GIOT_NUOC_TREN * TY_LE_HINH_VE, "LA.KHAC", pt.X, pt.Y)

            Dim TD_X As Decimal = pt.X + 3000 * TY_LE_HINH_VE
            Dim TD_Y As Decimal = pt.Y + 720 * TY_LE_HINH_VE
            NewProject("TIEUDE.BTKD", "Data\Template.dwg")
            Insert_Block1(-150, 440, "TIEUDE.BTKD", TD_X, TD_Y)

            'Ve khung bang thep-------------------------------------------------------
            Dim SO_BANG_THEP As Decimal = 7
            Addline1(-150, 90, -150, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(0, 90, 0, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(100, 90, 100, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(705, 90, 705, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(830, 90, 830, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(1050, 90, 1050, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(1175, 90, 1175, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(1300, 90, 1300, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(1520, 90, 1520, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)
            Addline1(1740, 90, 1740, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)

            For i = 0 To (SO_BANG_THEP - 2)
                Addline1(0, -90 * i, 100, -90 * i, "LA.BT", TD_X, TD_Y)
                Addline1(705, -90 * i, 1740, -90 * i, "LA.BT", TD_X, TD_Y)
            Next
            Addline1(-150, -90 * (SO_BANG_THEP - 1), 1740, -90 * (SO_BANG_THEP - 1), "LA.BT", TD_X, TD_Y)


            AddTextok(-60, -210, "VÁCH " & Ten_Vach_Be & " (" & "SL:  " & SO_NGAN & ")", 25, "LA.TEXT", 0.7, 90, TD_X, TD_Y)

            ' From here through mark 5, the schedule values are computed exactly as in the other
            ' layout; only rows 6 and 7 differ.
            Dim DUONG_KINH_THEP As Decimal = DUONG_KINH_THEP1
            Dim CAO_BANG_THEP As Integer = (CAO_DO_SAN + CHIEU_CAO_DAY + CHIEU_CAO_NAP) - 2 * NORLAZO_VE_THANH
            Dim CHIEU_DAI_BANG_THEP As Decimal = (BE_RONG_THANH - 2 * NORLAZO_VE_THANH)
            Dim SB_THEP_NGAM As Decimal = Round(CHIEU_DAI / KHOANG_CACH_THEP1, 0) + 1
            Add_TK_Type8_Ex_MD(TD_X, TD_Y, 1, CHIEU_DAI_BANG_THEP, CAO_BANG_THEP, CHIEU_DAI_BANG_THEP, DUONG_KINH_THEP, SB_THEP_NGAM, SO_NGAN)
            Add_TK_Type8_Ex_MD(TD_X, TD_Y - 90, 2, CHIEU_DAI_BANG_THEP, CAO_BANG_THEP, CHIEU_DAI_BANG_THEP, DUONG_KINH_THEP, SB_THEP_NGAM, SO_NGAN)


            Dim DUONG_KINH_THEP_NGANG As Decimal = DUONG_KINH_THEP1
            Dim slpdn As Integer
            Dim CHIEU_DAI_BANG_THEP2 As Integer
            If CHIEU_DAI > 11700 Then
                slpdn = Round(CHIEU_DAI / 11700, 0)
                CHIEU_DAI_BANG_THEP2 = CHIEU_DAI - 2 * NORLAZO_VE_THANH
            Else
                CHIEU_DAI_BANG_THEP2 = CHIEU_DAI - 2 * NORLAZO_VE_THANH
            End If


            Dim CAO_BANG_THEP2 As Decimal = (BE_RONG_THANH - 2 * NORLAZO_VE_THANH)
            Dim SB_BANG_THEP_RONG As Decimal = Round(CAO_DO_SAN / KHOANG_CACH_THEP2, 0) + 1
            Add_TK_Type8_Ex_MD(TD_X, TD_Y - 90 * 2, 3, CAO_BANG_THEP2, CHIEU_DAI_BANG_THEP2, CAO_BANG_THEP2, DUONG_KINH_THEP_NGANG, SB_BANG_THEP_RONG, SO_NGAN)
            Add_TK_Type8_Ex_MD(TD_X, TD_Y - 90 * 3, 4, CAO_BANG_THEP2, CHIEU_DAI_BANG_THEP2, CAO_BANG_THEP2, DUONG_KINH_THEP_NGANG, SB_BANG_THEP_RONG, SO_NGAN)

            Dim CHIEU_DAI_CO_DINH As Decimal = (BE_RONG_THANH - 2 * NORLAZO_VE_THANH)
            Dim CHIEU_RONG_BANG_THEP As Decimal = 60
            Dim DUONG_KINH_CO_DINH As Decimal = DUONG_KINH_THEP3
            Dim SB_SO_NGAM As Decimal = (Round(CAO_DO_SAN / KHOANG_CACH_THEP3, 0) + 1) * (Round(CHIEU_DAI / KHOANG_CACH_THEP3, 0) + 1)
            Add_TK_Type3333_Ex(TD_X, TD_Y - 90 * 4, 5, CHIEU_DAI_CO_DINH, CHIEU_RONG_BANG_THEP, DUONG_KINH_CO_DINH, SB_SO_NGAM, SO_NGAN)
            '----------------------------------------------------------------
            Dim DUONG_KINH_VONG_THEP6 As Decimal = DUONG_KINH_THEP4
            Dim CHIEU_DAI_VONG_512 As Integer = 400
            ' Mark 6 takes its length from the bottom bar K1 and mark 7 from the top bar K9. In
            ' both cases the length is |Δx|·√2 of the 45° leg.
            Dim CHIEU_RONG_VONG_THEP6 As Decimal = Round(Sqrt((K1x(3) / TY_LE_HINH_VE - K1x(2) / TY_LE_HINH_VE) ^ 2 + (K1x(3) / TY_LE_HINH_VE - K1x(2) / TY_LE_HINH_VE) ^ 2), 0)
            Dim BUOC_THEP_VONG_512 As Decimal = 400
            Dim SOBANG_THEP_VONG_512 As Decimal = Round(Round(CHIEU_DAI / KHOANG_CACH_THEP4, 0) + 1, 0)
            Add_TK_Type_39(TD_X, TD_Y - 90 * 5, 6, CHIEU_DAI_VONG_512, BUOC_THEP_VONG_512, CHIEU_RONG_VONG_THEP6, DUONG_KINH_VONG_THEP6, SOBANG_THEP_VONG_512, SO_NGAN)

            Dim DUONG_KINH_VONG_THEP7 As Decimal = DUONG_KINH_THEP4
            Dim CHIEU_DAI_VONG_516 As Integer = 400
            Dim CHIEU_RONG_VONG_THEP07 As Decimal = Round(Sqrt((K9x(3) / TY_LE_HINH_VE - K9x(2) / TY_LE_HINH_VE) ^ 2 + (K9x(3) / TY_LE_HINH_VE - K9x(2) / TY_LE_HINH_VE) ^ 2), 0)
            Dim BUOC_THEP_VONG_516 As Decimal = 400
            Dim SOBANG_THEP_VONG_516 As Decimal = Round(Round(CHIEU_DAI / KHOANG_CACH_THEP4, 0) + 1, 0)
            Add_TK_Type_39(TD_X, TD_Y - 90 * 6, 7, CHIEU_DAI_VONG_516, BUOC_THEP_VONG_516, CHIEU_RONG_VONG_THEP07, DUONG_KINH_VONG_THEP7, SOBANG_THEP_VONG_516, SO_NGAN)
        End If
        ' A normal finish leaves the method here without reaching LOI, so the form stays hidden.
        Exit Sub
LOI:
        ' Shows Err.Description for whichever statement failed. The form then reappears with its
        ' boxes unchanged by this method, so values can be corrected and the command run again.
        MsgBox(Err.Description)
        Me.Show()
    End Sub
End Class
