' Asks for an insertion point in AutoCAD, reads the wall section sizes and bar sizes from the
' form, and draws a scaled cross-section with its slab ends, bars, labels, dimensions and
' waterstop blocks, followed by a title block and steel schedule placed up and to the right. Every
' section coordinate is computed in unscaled units, multiplied by TY_LE_HINH, and handed to the
' drawing helpers together with pt.X and pt.Y, so the geometry is local to the picked point. The
' text of cob_LOAI_VACH chooses one of two layouts. The first has slab strips on both sides of the
' wall at top and bottom, up to four corner bars and a nine-row schedule. The second has a top
' slab only on the right and a bottom slab that also projects TAI_DAY to the left, with two corner
' bars and seven rows. Both follow the same order: outline, stirrups, bar dots and ties, corner
' bars, labels, dimensions, caption and waterstops, then the frame and schedule rows, whose
' indexes match the marks written beside the bars.
Imports Autodesk.AutoCAD.Geometry

Partial Class main_Vach_Be
    Inherits Form

    Sub VE_VACH_BE()
        ' A failing step stops the drawing: the error is shown, the form comes back, and anything
        ' already drawn stays.
        On Error GoTo LOI
        ' The form is hidden first so the user can click in the drawing window during the pick.
        Me.Hide()
        ' After the pick, pt is the point that every later drawing call adds to its local
        ' coordinates through pt.X and pt.Y.
        ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt..."})
        ' When SYS_GET_OUT2 is set after the pick, the routine shows the form again and leaves
        ' before reading any field, so nothing is drawn.
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        'CAP NHAT DU LIEU
        Dim Loai_Vach As String = txt_Ten_V.Text
        ' All numeric fields are converted with CDec before anything is added to the drawing, so
        ' an empty or non-numeric box sends control to LOI with nothing drawn; CDec follows the
        ' current culture's decimal separator. These lengths are unscaled and get multiplied by
        ' TY_LE_HINH later.
        Dim L_V As Decimal = CDec(txt_L_V.Text)
        Dim SL_V As Decimal = CDec(txt_SL_V.Text)
        Dim CDN_V As Decimal = CDec(txt_CDN_V.Text)
        Dim CDD_V As Decimal = CDec(txt_CDD_V.Text)
        Dim H_NAP_V As Decimal = CDec(txt_H_NAP_V.Text)
        Dim H_DAY_V As Decimal = CDec(txt_H_DAY_V.Text)
        Dim B_THANH_V As Decimal = CDec(txt_B_THANH_V.Text)
        Dim V_NAP_TRONG As Decimal = CDec(txt_V_NAP_TRONG.Text)
        Dim V_NAP_NGOAI As Decimal = CDec(txt_V_NAP_NGOAI.Text)
        Dim Mach_Ngung_tren As Decimal = CDec(txt_Mach_Ngung_tren.Text)
        Dim V_DAY_TRONG As Decimal = CDec(txt_V_DAY_TRONG.Text)
        Dim V_DAY_NGOAI As Decimal = CDec(txt_V_DAY_NGOAI.Text)
        Dim TAI_DAY As Decimal = CDec(txt_TAI_DAY.Text)
        Dim Mach_Ngung_duoi As Decimal = CDec(txt_Mach_Ngung_duoi.Text)
        Dim Norlazo_Ve_V As Decimal = CDec(txt_Norlazo_Ve_V.Text)
        Dim TY_LE_HINH As Decimal = CDec(txt_TY_LE_HINH.Text)
        ' Bar sizes and spacings are parsed from the combo boxes even when corner bars are
        ' switched off, so the FA4 boxes must hold numbers in either layout; the labels later
        ' print the raw combo text, not these values.
        Dim FA1_V As Decimal = CDec(cob_FA1_V.Text)
        Dim FA1_V_a As Decimal = CDec(cob_FA1_V_a.Text)
        Dim FA2_V As Decimal = CDec(cob_FA2_V.Text)
        Dim FA2_V_a As Decimal = CDec(cob_FA2_V_a.Text)
        Dim FA3_V As Decimal = CDec(cob_FA3_V.Text)
        Dim FA3_V_a As Decimal = CDec(cob_FA3_V_a.Text)

        Dim FA4_V As Decimal = CDec(cob_FA4_V.Text)
        Dim FA4_V_a As Decimal = CDec(cob_FA4_V_a.Text)


        ' BW is a fixed 700-unit horizontal run of slab drawn beside the wall: on both sides in
        ' the first layout, only on the right in the second.
        Dim BW As Decimal = 700
        ' The dimension style is set up for this scale before any dimension is placed; the
        ' dimension calls below name their style by appending TY_LE_HINH to SYS_DIMSTYLE_SXC.
        Create_Dim_Style_Scale(TY_LE_HINH)

        ' Only the exact text "Vách giữa" selects the two-sided layout; any other text in
        ' cob_LOAI_VACH, an empty box included, falls through to the Else layout.
        If cob_LOAI_VACH.Text = "Vách giữa" Then
            ' Points use indexes 1 to 16 as in the sketch below, with slot 0 unused. Worked
            ' example at scale 1 with BW 700 and B_THANH_V 300: the bottom edge runs from X(1) 0
            ' to X(2) 1700, and the wall faces sit at X(14) 700 and X(5) 1000.
            Dim X(16), Y(16) As Decimal


            ' -----DKLX-----
            ' |-14-|    |-12-|
            ' 15   |__11__|   13
            '   | 10     9 |
            '   |_5______6_|
            '       3  4
            '_1________2_____16
            ' L3 -----DKLX---- 

            '1
            X(1) = TY_LE_HINH * 0
            Y(1) = TY_LE_HINH * (0)
            '2
            X(2) = TY_LE_HINH * (2 * BW + B_THANH_V)
            Y(2) = TY_LE_HINH * (0)
            '3
            X(3) = X(2)
            Y(3) = TY_LE_HINH * H_DAY_V
            '4
            X(4) = TY_LE_HINH * (BW + B_THANH_V + V_DAY_TRONG)
            Y(4) = Y(3)
            '5
            X(5) = TY_LE_HINH * (BW + B_THANH_V)
            ' Points 3, 4 and 5 form the lower right haunch: 4 lies V_DAY_TRONG right of the wall
            ' face on top of the bottom slab, and 5 lies V_DAY_TRONG above the slab on the face.
            Y(5) = TY_LE_HINH * (H_DAY_V + V_DAY_TRONG)
            '6
            X(6) = X(5)
            ' The sum collapses to H_DAY_V + CDD_V − V_NAP_TRONG, the foot of the upper right
            ' haunch. With H_DAY_V 500, CDD_V 3000 and V_NAP_TRONG 200 it is 3300, while point 7
            ' sits at 3500.
            Y(6) = TY_LE_HINH * (H_DAY_V + V_DAY_TRONG + CDD_V - V_DAY_TRONG - V_NAP_TRONG)
            '7
            X(7) = TY_LE_HINH * (BW + B_THANH_V + V_NAP_TRONG)
            Y(7) = TY_LE_HINH * (H_DAY_V + CDD_V)
            '8
            X(8) = X(2)
            Y(8) = Y(7)
            '9
            X(9) = X(2)
            Y(9) = TY_LE_HINH * (H_DAY_V + CDD_V + H_NAP_V)
            '10
            X(10) = 0
            Y(10) = Y(9)
            '11
            X(11) = X(10)
            Y(11) = Y(8)
            '12
            X(12) = TY_LE_HINH * (BW - V_NAP_NGOAI)
            Y(12) = Y(11)
            '13
            X(13) = TY_LE_HINH * (BW)
            ' Points 12 to 15 mirror the haunches on the left face at X(13) = X(14) = BW, using
            ' the V_..._NGOAI sizes in place of the V_..._TRONG ones.
            Y(13) = TY_LE_HINH * (H_DAY_V + CDD_V - V_NAP_NGOAI)
            '14
            X(14) = TY_LE_HINH * (BW)
            Y(14) = TY_LE_HINH * (H_DAY_V + V_DAY_NGOAI)
            '15
            X(15) = TY_LE_HINH * (BW - V_DAY_NGOAI)
            Y(15) = Y(4)
            '16
            X(16) = X(1)
            Y(16) = Y(3)


            ' The left outline runs from 11 to 16: underside of the top slab, upper haunch, left
            ' wall face, lower haunch, then top of the bottom slab. The next call draws 3 to 8 the
            ' same way on the right, so the wall faces and inner slab edges come only from these
            ' two polylines.
            AddPL6(X(11), Y(11), X(12), Y(12), X(13), Y(13),
               X(14), Y(14), X(15), Y(15), X(16), Y(16), LA_BT(), 2, False, pt.X, pt.Y)
            AddPL6(X(3), Y(3), X(4), Y(4), X(5), Y(5),
               X(6), Y(6), X(7), Y(7), X(8), Y(8), LA_BT(), 2, False, pt.X, pt.Y)
            ' Separate lines draw the slab bottom (1–2) and the slab top (9–10), which neither
            ' polyline covers.
            Addline1(X(1), Y(1), X(2), Y(2), LA_BT(), pt.X, pt.Y)
            Addline1(X(9), Y(9), X(10), Y(10), LA_BT(), pt.X, pt.Y)
            ' NetCatY is called on each of the four open vertical ends of the slab strips, left
            ' and right of the bottom slab and of the top slab, with a size of 30 scaled units.
            NetCatY(X(1), Y(1), X(16), Y(16), LA_KHAC(), TY_LE_HINH * 30, pt.X, pt.Y)
            NetCatY(X(11), Y(11), X(10), Y(10), LA_KHAC(), TY_LE_HINH * 30, pt.X, pt.Y)
            NetCatY(X(8), Y(8), X(9), Y(9), LA_KHAC(), TY_LE_HINH * 30, pt.X, pt.Y)
            NetCatY(X(2), Y(2), X(3), Y(3), LA_KHAC(), TY_LE_HINH * 30, pt.X, pt.Y)

            '----ve hinh thep goc o 4 goc vach----
            '_8 __7___
            '1_|__6_| 5
            ''   | 3
            '|_2_|
            Dim A(4), B(4) As Decimal
            '1
            A(1) = X(13)
            ' The first stirrup polyline is a U inset by the cover Norlazo_Ve_V from the slab top
            ' (B(1)) and the slab bottom (B(3)). It is closed on the right at X(6) minus cover,
            ' and its open ends stop at the left wall face X(14).
            B(1) = Y(9) - (TY_LE_HINH * Norlazo_Ve_V)
            '2
            A(2) = X(6) - (TY_LE_HINH * Norlazo_Ve_V)
            B(2) = B(1)
            '3
            A(3) = A(2)
            B(3) = Y(2) + TY_LE_HINH * Norlazo_Ve_V
            '4
            A(4) = X(14)
            B(4) = Y(2) + TY_LE_HINH * Norlazo_Ve_V

            AddPL4(A(1), B(1), A(2), B(2), A(3), B(3), A(4), B(4), LA_TC(), 2, False, pt.X, pt.Y)

            Dim H(4), K(4) As Decimal
            '1
            H(1) = X(13) + (TY_LE_HINH * Norlazo_Ve_V)
            K(1) = Y(9) - (TY_LE_HINH * Norlazo_Ve_V)
            '2
            H(2) = X(6)
            K(2) = K(1)
            '3
            H(3) = X(5)
            K(3) = Y(2) + TY_LE_HINH * Norlazo_Ve_V
            '4
            H(4) = H(1)
            K(4) = Y(2) + TY_LE_HINH * Norlazo_Ve_V

            ' H mirrors A, closed on the left at X(13) plus cover and open toward the right face.
            ' The points go in the order 2, 1, 4, 3, so the polyline starts on the right face at
            ' the top.
            AddPL4(H(2), K(2), H(1), K(1), H(4), K(4), H(3), K(3), LA_TC(), 2, False, pt.X, pt.Y)

            '----khai thac khoang cach thep----
            Dim FA_V As Decimal = CDec(cob_FA2_V_a.Text)
            ' Math.Round on a Decimal rounds halves to even, so CDD_V 3000 at spacing 240 gives
            ' 12.5, which becomes 12 intervals. If the quotient rounds to 0, the division in the
            ' next step fails and drawing stops with a message.
            Dim quoteo As Decimal = Math.Round(CDD_V / FA_V, 0)
            ' KhoangCachJ is the actual pitch after spreading CDD_V evenly over quoteo intervals.
            ' CDD_V 3000 at spacing 200 gives 15 intervals and a pitch of 200 × TY_LE_HINH; at
            ' spacing 240 the 12 intervals give 250.
            Dim KhoangCachJ As Decimal = (CDD_V / quoteo * TY_LE_HINH)
            ' So4Kichthuoc is both the size handed to Ve_hatch_tron and an extra inset of each dot
            ' column beyond the cover line on its face.
            Dim So4Kichthuoc As Decimal = TY_LE_HINH * 15
            Dim X1_VeThep1 As Decimal = X(14) + (Norlazo_Ve_V * TY_LE_HINH) + So4Kichthuoc
            Dim Y1_VeThep1 As Decimal = Y(16)
            Dim X1_VeThep2 As Decimal = X(5) - (Norlazo_Ve_V * TY_LE_HINH) - So4Kichthuoc
            Dim Y1_VeThep2 As Decimal = Y(16)
            'VE DAI MOC THEP VA KHOANG CACH THEP

            Dim X1_VeDM1 As Decimal = X(14)
            Dim Y1_VeDM1 As Decimal = Y(16)
            Dim X2_VeDM1 As Decimal = X(5)
            Dim Y2_VeDM1 As Decimal = Y(16)

            ' J1 runs from 0 to quoteo inclusive, so each face gets quoteo + 1 dots, starting at
            ' the top of the bottom slab Y(16); 15 intervals give 16 dots per side.
            For J1 = 0 To quoteo
                Ve_hatch_tron(X1_VeThep1, Y1_VeThep1 + J1 * KhoangCachJ, So4Kichthuoc, LA_TC, LA_TD, pt.X, pt.Y)
                Ve_hatch_tron(X1_VeThep2, Y1_VeThep2 + J1 * KhoangCachJ, So4Kichthuoc, LA_TC, LA_TD, pt.X, pt.Y)
            Next
            ' Ties go only at odd multiples of the pitch, lifted by 66 scaled units. For quoteo 15
            ' that is I = 1, 3, …, 15, which makes eight ties spanning X(14) to X(5).
            For I = 1 To quoteo Step 2
                VeDaiMOCTL(X1_VeDM1, Y1_VeDM1 + TY_LE_HINH * 66 + I * KhoangCachJ, X2_VeDM1, Y2_VeDM1 + TY_LE_HINH * 66 + I * KhoangCachJ, LA_TD, 2, TY_LE_HINH * Norlazo_Ve_V, TY_LE_HINH, pt.X, pt.Y)
            Next
            '------------------------------


            '----khai thac gop thep 4 goc-----
            Dim AA(4), BB(4) As Decimal
            ' RsqrtVAT_GOC is the cover times √2 in scaled units; a cover of 30 gives about 42.43
            ' before scaling. It shifts each diagonal end point of the corner bars below.
            Dim RsqrtVAT_GOC As Decimal = (Math.Sqrt(Norlazo_Ve_V ^ 2 + Norlazo_Ve_V ^ 2)) * TY_LE_HINH
            ' HVAT_GOC uses the top slab thickness and DVAT_GOC the wall thickness, each less the
            ' cover. Together they set how far the upper right corner bar's diagonal, across the
            ' haunch at points 6 and 7, reaches into the slab and down the wall.
            Dim HVAT_GOC = (H_NAP_V - Norlazo_Ve_V) * TY_LE_HINH
            Dim DVAT_GOC = (B_THANH_V - Norlazo_Ve_V) * TY_LE_HINH
            '3
            AA(2) = X(13) + (TY_LE_HINH * Norlazo_Ve_V)
            BB(2) = Y(6) - DVAT_GOC + RsqrtVAT_GOC
            '4
            BB(3) = Y(9) - (TY_LE_HINH * Norlazo_Ve_V)
            AA(3) = X(7) + HVAT_GOC - RsqrtVAT_GOC
            '1
            AA(1) = AA(2)
            ' Point 1 adds a straight 400-unit leg below point 2, and point 4 adds a 400-unit leg
            ' right of point 3, so each corner bar is leg, diagonal, leg. The schedule lists the
            ' same 400 for both legs.
            BB(1) = BB(2) - (400 * TY_LE_HINH)
            '2
            AA(4) = AA(3) + (400 * TY_LE_HINH)
            BB(4) = BB(3)
            ' The corner bar points are computed whether or not chb_THEP_VAT_GOC is ticked, and
            ' EE(3), FF(3) also place the section caption further down. Only the drawing and
            ' labelling of these bars depend on the box.
            If chb_THEP_VAT_GOC.Checked = True Then AddPL44(AA(1), BB(1), AA(2), BB(2), AA(3), BB(3), AA(4), BB(4), LA_TD, 6, 2, False, pt.X, pt.Y)

            Dim EE(4), FF(4) As Decimal
            Dim HeVAT_GOC = (H_NAP_V - Norlazo_Ve_V) * TY_LE_HINH
            Dim DeVAT_GOC = (B_THANH_V - Norlazo_Ve_V) * TY_LE_HINH
            '1
            EE(2) = X(6) - (TY_LE_HINH * Norlazo_Ve_V)
            FF(2) = Y(13) - DeVAT_GOC + RsqrtVAT_GOC
            '2
            FF(3) = Y(9) - (TY_LE_HINH * Norlazo_Ve_V)
            EE(3) = X(12) - HeVAT_GOC + RsqrtVAT_GOC
            '1
            EE(1) = EE(2)
            FF(1) = FF(2) - (400 * TY_LE_HINH)
            '2
            EE(4) = EE(3) - (400 * TY_LE_HINH)
            FF(4) = FF(3)
            ' EE mirrors AA about the wall for the upper left corner at points 12 and 13, with its
            ' horizontal leg pointing left from EE(3).
            If chb_THEP_VAT_GOC.Checked = True Then AddPL44(EE(1), FF(1), EE(2), FF(2), EE(3), FF(3), EE(4), FF(4), LA_TD, 6, 2, False, pt.X, pt.Y)

            Dim I2(4), J2(4) As Decimal
            Dim HiVAT_GOC = (H_DAY_V - Norlazo_Ve_V) * TY_LE_HINH
            Dim DiVAT_GOC = (B_THANH_V - Norlazo_Ve_V) * TY_LE_HINH
            '4
            I2(2) = X(14) + (TY_LE_HINH * Norlazo_Ve_V)
            J2(2) = Y(5) + DiVAT_GOC - RsqrtVAT_GOC
            '3
            J2(3) = Y(2) + TY_LE_HINH * Norlazo_Ve_V
            I2(3) = X(4) + HiVAT_GOC - RsqrtVAT_GOC
            '1
            I2(1) = I2(2)
            J2(1) = J2(2) + (400 * TY_LE_HINH)
            '2
            I2(4) = I2(3) + (400 * TY_LE_HINH)
            J2(4) = J2(3)
            ' I2 covers the lower right corner: its straight leg rises from point 2 inside the
            ' wall, and its horizontal leg runs right along the bottom cover line Y(2) + cover.
            If chb_THEP_VAT_GOC.Checked = True Then AddPL44(I2(1), J2(1), I2(2), J2(2), I2(3), J2(3), I2(4), J2(4), LA_TD, 6, 2, False, pt.X, pt.Y)

            Dim M2(4), N2(4) As Decimal
            Dim HmVAT_GOC = (H_DAY_V - Norlazo_Ve_V) * TY_LE_HINH
            Dim DmVAT_GOC = (B_THANH_V - Norlazo_Ve_V) * TY_LE_HINH
            '4
            M2(2) = X(5) - (TY_LE_HINH * Norlazo_Ve_V)
            N2(2) = Y(14) + DmVAT_GOC - RsqrtVAT_GOC
            '3
            N2(3) = Y(1) + TY_LE_HINH * Norlazo_Ve_V
            M2(3) = X(15) - HmVAT_GOC + RsqrtVAT_GOC
            '1
            M2(1) = M2(2)
            N2(1) = N2(2) + (400 * TY_LE_HINH)
            '2
            M2(4) = M2(3) - (400 * TY_LE_HINH)
            N2(4) = N2(3)
            ' M2 completes the set at the lower left corner, mirroring I2 to the left of the wall.
            If chb_THEP_VAT_GOC.Checked = True Then AddPL44(M2(1), N2(1), M2(2), N2(2), M2(3), N2(3), M2(4), N2(4), LA_TD, 6, 2, False, pt.X, pt.Y)

            '-----HIEN THI DUONG DANH KICH THUOC THEP 2 BEN
            Dim ChuFA1Far As String = "%%c" & cob_FA1_V.Text & "a" & cob_FA1_V_a.Text
            ' Each label is "%%c", then the diameter text, "a" and the spacing text. AutoCAD shows
            ' %%c as the diameter sign, so 12 at 200 prints as ⌀12a200. The trailing mark ("1" to
            ' "9") matches the index passed to that bar's schedule row.
            KHP_1(X(6) - (Norlazo_Ve_V * TY_LE_HINH), Y(15) + CDbl(3.5 * KhoangCachJ), LA_KHAC, LA_TEXT, ChuFA1Far, "1", TY_LE_HINH, pt.X, pt.Y)
            Dim ChuFA1Farr As String = "%%c" & cob_FA1_V.Text & "a" & cob_FA1_V_a.Text
            KHT_1(X(13) + (Norlazo_Ve_V * TY_LE_HINH), Y(15) + CDbl(3.5 * KhoangCachJ), LA_KHAC, LA_TEXT, ChuFA1Farr, "2", TY_LE_HINH, pt.X, pt.Y)

            Dim ChuFA2Far As String = "%%c" & cob_FA2_V.Text & "a" & cob_FA2_V_a.Text
            ' Labels 1 and 2 sit 3.5 pitches above Y(15), the top of the bottom slab, labels 3 and
            ' 4 sit 6 pitches up, and label 5 sits 7 pitches up. With a 200 pitch these are 700,
            ' 1200 and 1400 units before scaling.
            KHP_2(X(6) - (Norlazo_Ve_V * TY_LE_HINH), Y(15) + (6 * KhoangCachJ), LA_KHAC, LA_TEXT, ChuFA2Far, "3", TY_LE_HINH, pt.X, pt.Y)
            Dim ChuFA2Farr As String = "%%c" & cob_FA2_V.Text & "a" & cob_FA2_V_a.Text
            KHT_2(X(13) + (Norlazo_Ve_V * TY_LE_HINH), Y(15) + (6 * KhoangCachJ), LA_KHAC, LA_TEXT, ChuFA2Farr, "4", TY_LE_HINH, pt.X, pt.Y)

            Dim ChuFA3Farr As String = "%%c" & cob_FA3_V.Text & "a" & cob_FA3_V_a.Text
            KHT_3(X(13) + (Norlazo_Ve_V * TY_LE_HINH), Y(15) + (7 * KhoangCachJ), LA_KHAC, LA_TEXT, ChuFA3Farr, "5", TY_LE_HINH, pt.X, pt.Y)

            '----HIEN THI DUONG DANH KICH THUOC THEP GOC----
            If chb_THEP_VAT_GOC.Checked = True Then
                Dim ChuFA4Farr As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
                ' Each corner bar label anchors at the end of its horizontal leg (point 3); the
                ' marks 6 to 9 follow the schedule order M2, I2, EE, AA.
                KHT_6(M2(3), N2(3), LA_KHAC, LA_TEXT, ChuFA4Farr, "6", TY_LE_HINH, pt.X, pt.Y)
                Dim ChuFA5Farr As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
                KHT_7(I2(3), J2(3), LA_KHAC, LA_TEXT, ChuFA5Farr, "7", TY_LE_HINH, pt.X, pt.Y)
                Dim ChuFA6Farr As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
                KHT_8(EE(3), FF(3), LA_KHAC, LA_TEXT, ChuFA6Farr, "8", TY_LE_HINH, pt.X, pt.Y)
                Dim ChuFA7Farr As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
                KHT_9(AA(3), BB(3), LA_KHAC, LA_TEXT, ChuFA7Farr, "9", TY_LE_HINH, pt.X, pt.Y)
            End If

            've kich thuoc vach
            DIM_Y_SCALE(X(1), Y(1), X(16), Y(16), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            '------------------------------

            '------------------------------
            DIM_Y_SCALE(X(1), Y(16), X(1), Y(14), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            ' The left chain measures the height in pieces: bottom slab, lower haunch, straight
            ' wall, upper haunch, top slab. With 500, 200, 2600, 200 and 300 these add up to the
            ' 3800 of the overall dimension.
            DIM_Y_SCALE(X(1), Y(14), X(1), Y(13), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            DIM_Y_SCALE(X(1), Y(13), X(1), Y(12), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            DIM_Y_SCALE(X(1), Y(12), X(1), Y(10), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            ' Offset −500 places the overall height outside the −250 chain so the two rows do not
            ' overlap.
            DIM_Y_SCALE(X(1), Y(1), X(1), Y(10), TY_LE_HINH * -500, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            '------------------------------

            '------------------------------
            DIM_X_SCALE(X(15), Y(1), X(14), Y(1), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            ' Along the bottom, the three pieces are the left haunch width, the wall thickness and
            ' the right haunch width, from X(15) to X(4).
            DIM_X_SCALE(X(14), Y(1), X(5), Y(1), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            DIM_X_SCALE(X(5), Y(1), X(4), Y(1), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            '------------------------------

            '----CAT THEO CHIEU NGANG BEN TRAI----
            '  __|___     _|__
            ' 1__  2 L 3___  4
            '   |___     ___|
            AddTextSXC(EE(3) - (165 * TY_LE_HINH), FF(3) + (650 * TY_LE_HINH), "%%UMẶT CẮT VÁCH " & Loai_Vach, TY_LE_HINH * 120, LA_TEXT, 0.7, 0, pt.X, pt.Y)
            ' The caption anchors on the upper left corner bar end EE(3), FF(3), moved 165 scaled
            ' units left and 650 up. The second line prints quantity and length as typed, e.g.
            ' (SL:2 L= 6000 mm).
            AddTextSXC(EE(3), FF(3) + (400 * TY_LE_HINH), "(SL:" & SL_V & " L= " & L_V & " mm)", TY_LE_HINH * 100, LA_TEXT, 0.7, 0, pt.X, pt.Y)
            ' Waterstop blocks go on the wall centreline, X(14) plus half the thickness, at
            ' Mach_Ngung_duoi above Y(5) and at Mach_Ngung_tren below Y(7). A line across the full
            ' thickness marks each level.
            Insert_Block_scale(X(14) + (B_THANH_V / 2 * TY_LE_HINH), Y(5) + (Mach_Ngung_duoi * TY_LE_HINH), "NGAN.NUOC", TY_LE_HINH, pt.X, pt.Y)
            Addline1(X(14), Y(5) + (Mach_Ngung_duoi * TY_LE_HINH), X(5), Y(5) + (Mach_Ngung_duoi * TY_LE_HINH), LA_KHAC, pt.X, pt.Y)

            Insert_Block_scale(X(14) + (B_THANH_V / 2 * TY_LE_HINH), Y(7) - (Mach_Ngung_tren * TY_LE_HINH), "NGAN.NUOC", TY_LE_HINH, pt.X, pt.Y)
            Addline1(X(13), Y(7) - (Mach_Ngung_tren * TY_LE_HINH), X(6), Y(7) - (Mach_Ngung_tren * TY_LE_HINH), LA_KHAC, pt.X, pt.Y)

            '----KHUNG TEN VA TIEU DE----
            Dim Sx As Decimal = pt.X + CDbl(3000 * TY_LE_HINH)
            ' The schedule origin sits 3000 scaled units right of the picked point and 720 up. The
            ' frame and table coordinates below are not multiplied by TY_LE_HINH, so the table
            ' keeps one size at every scale while its position moves with it.
            Dim Sy As Decimal = pt.Y + CDbl(720 * TY_LE_HINH)
            Insert_Block1(-150, 440, "TIEUDE.BTKD", Sx, Sy)
            '----KHUNG----
            Dim DongMax As Decimal = 9
            ' Vertical rules run from y 90 down to −90 × (DongMax − 1). With DongMax 9 they end at
            ' −720, the bottom of the ninth 90-unit row, which starts at Sy − 720.
            Addline1(-150, 90, -150, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(0, 90, 0, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(100, 90, 100, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(705, 90, 705, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(830, 90, 830, -90 * (DongMax - 1), LA_BT, Sx, Sy)

            Addline1(1050, 90, 1050, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(1175, 90, 1175, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(1300, 90, 1300, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(1520, 90, 1520, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(1740, 90, 1740, -90 * (DongMax - 1), LA_BT, Sx, Sy)

            ' This loop draws row dividers at 0, −90, …, −90 × (DongMax − 2), only across the
            ' spans 0–100 and 705–1740. It leaves −150 to 0 and 100 to 705 without dividers, and
            ' the closing line below spans the full width.
            For V91 = 0 To DongMax - 2
                Addline1(0, -90 * V91, 100, -90 * V91, LA_BT, Sx, Sy)
                Addline1(705, -90 * V91, 1740, -90 * V91, LA_BT, Sx, Sy)
            Next
            Addline1(-150, -90 * (DongMax - 1), 1740, -90 * (DongMax - 1), LA_BT, Sx, Sy)

            '----VIET "MAT CAT KI HIEU"----
            Dim KhoangCach As Decimal = 0.00000616537558266997D
            ' The left column holds the wall name and quantity, written at angle 90 and centred
            ' near x −60, y −210 in table units.
            AddTextSXC(-60, -210, "VÁCH " & Loai_Vach & " (SL:  " & SL_V & ")", 25, LA_TEXT, 0.7, 90, Sx, Sy)

            '----BANG THEP DAI ----
            Dim ThepD1 = FA1_V
            ' Assigning to an Integer rounds the Decimal to a whole number, halves to even. CDD_V
            ' + H_DAY_V + H_NAP_V − 2 × cover equals the distance between B(1) and B(3) in the
            ' drawing: with 3000, 500, 300 and cover 30 it is 3740.
            Dim ThepD1Aa As Integer = CDD_V + H_DAY_V + H_NAP_V - (2 * Norlazo_Ve_V)
            Dim ThepD1ChieuDaiDaMau As Decimal = B_THANH_V - (2 * Norlazo_Ve_V)
            ' The count along the wall length is intervals plus one, so L_V 6000 at spacing 200
            ' gives 31. The same count and lengths fill rows 1 and 2, which match labels 1 and 2
            ' on the right and left faces.
            Dim SoDoanMau As Decimal = Math.Round(L_V / FA1_V_a, 0) + 1
            Add_TK_Type8_Ex_MD(Sx, Sy, 1, ThepD1ChieuDaiDaMau, ThepD1Aa, ThepD1ChieuDaiDaMau, ThepD1, SoDoanMau, SL_V)
            Add_TK_Type8_Ex_MD(Sx, Sy - 90, 2, ThepD1ChieuDaiDaMau, ThepD1Aa, ThepD1ChieuDaiDaMau, ThepD1, SoDoanMau, SL_V)


            '----BANG THEP NGON----
            Dim ThepN2 = FA2_V
            Dim ThepN1ChieuDaiToTal As Integer
            If (L_V > 11700) Then
                Dim BoiSoN1 As Integer = Math.Round(L_V / 11700, 0)
                ThepN1ChieuDaiToTal = L_V - (2 * Norlazo_Ve_V)
            Else
                ThepN1ChieuDaiToTal = L_V - (2 * Norlazo_Ve_V)
            End If
            Dim ThepN1ChieuDaiMau = B_THANH_V - (2 * Norlazo_Ve_V)
            ' Bars 3 and 4 are counted over the straight wall height, so CDD_V 3000 at spacing 200
            ' gives 16. Their length is L_V less two covers in both arms of the If above.
            Dim SoDoanThepNgang2 As Decimal = Math.Round(CDD_V / FA2_V_a, 0) + 1
            Add_TK_Type8_Ex_MD(Sx, Sy - 180, 3, ThepN1ChieuDaiMau, ThepN1ChieuDaiToTal, ThepN1ChieuDaiMau, ThepN2, SoDoanThepNgang2, SL_V)
            Add_TK_Type8_Ex_MD(Sx, Sy - 270, 4, ThepN1ChieuDaiMau, ThepN1ChieuDaiToTal, ThepN1ChieuDaiMau, ThepN2, SoDoanThepNgang2, SL_V)

            '----BANG THEP DAY----
            Dim ThepD1ChieuDaiMau = B_THANH_V - (2 * Norlazo_Ve_V)
            Dim ThepD2 As Decimal = 60
            Dim ThepD = FA3_V
            ' Row 5 counts a grid: bars along the height times bars along the length. CDD_V 3000
            ' and L_V 6000 at spacing 400 give (8 + 1) × (15 + 1) = 144, because 7.5 rounds to the
            ' even 8.
            Dim SoDoanThepNgang As Decimal = (Math.Round(CDD_V / FA3_V_a, 0) + 1) * (Math.Round(L_V / FA3_V_a, 0) + 1)
            ' Row 5 passes B_THANH_V less two covers with a fixed 60 as its second length.
            Add_TK_Type3_Ex_MB(Sx, Sy - 360, 5, ThepD1ChieuDaiMau, ThepD2, ThepD, SoDoanThepNgang, SL_V)

            '----BANG THEP THEP GOC----
            If chb_THEP_VAT_GOC.Checked = True Then
                Dim GocL1 = FA4_V
                Dim GocMinH1 = 400
                ' The diagonal length comes from the horizontal run between points 2 and 3 after
                ' dividing out the scale. Squaring that run twice under the root gives run × √2
                ' whatever its sign, so a run of 300 gives 424.26, rounded to 424.
                Dim GocMaxH1 = CDec(Math.Round(Math.Sqrt((CDec(M2(2) / TY_LE_HINH) - CDec(M2(3) / TY_LE_HINH)) ^ 2 + (CDec(M2(2) / TY_LE_HINH) - CDec(M2(3) / TY_LE_HINH)) ^ 2), 0))
                Dim GocL2 As Decimal = 400
                ' The outer Math.Round changes nothing after the inner one, so the count is
                ' round(L_V / spacing) + 1; L_V 6000 at 150 gives 41.
                Dim GocN1 = Math.Round(Math.Round(CDec(L_V / FA4_V_a), 0) + 1, 0)
                ' Rows 6 to 9 are written only when the box is ticked, while the frame above
                ' always draws nine rows.
                Add_TK_Type_39(Sx, Sy - 450, 6, GocMinH1, GocL2, GocMaxH1, GocL1, GocN1, SL_V)

                Dim GocL3 = FA4_V
                Dim GocMinH2 = 400
                Dim GocMaxH2 = CDec(Math.Round(Math.Sqrt((CDec(I2(3) / TY_LE_HINH) - CDec(I2(2) / TY_LE_HINH)) ^ 2 + (CDec(I2(3) / TY_LE_HINH) - CDec(I2(2) / TY_LE_HINH)) ^ 2), 0))
                Dim GocL4 As Decimal = 400
                Dim GocN2 = Math.Round(Math.Round(CDec(L_V / FA4_V_a), 0) + 1, 0)
                Add_TK_Type_39(Sx, Sy - 540, 7, GocMinH2, GocL4, GocMaxH2, GocL3, GocN2, SL_V)

                Dim GocL5 = FA4_V
                Dim GocMinH3 = 400
                Dim GocMaxH3 = CDec(Math.Round(Math.Sqrt((CDec(EE(2) / TY_LE_HINH) - CDec(EE(3) / TY_LE_HINH)) ^ 2 + (CDec(EE(2) / TY_LE_HINH) - CDec(EE(3) / TY_LE_HINH)) ^ 2), 0))
                Dim GocL6 As Decimal = 400
                Dim GocN3 = Math.Round(Math.Round(CDec(L_V / FA4_V_a), 0) + 1, 0)
                Add_TK_Type_39(Sx, Sy - 630, 8, GocMinH3, GocL6, GocMaxH3, GocL5, GocN3, SL_V)

                Dim GocL7 = FA4_V
                Dim GocMinH4 = 400
                Dim GocMaxH4 = CDec(Math.Round(Math.Sqrt((CDec(AA(3) / TY_LE_HINH) - CDec(AA(2) / TY_LE_HINH)) ^ 2 + (CDec(AA(3) / TY_LE_HINH) - CDec(AA(2) / TY_LE_HINH)) ^ 2), 0))
                Dim GocL8 As Decimal = 400
                Dim GocN4 = Math.Round(Math.Round(CDec(L_V / FA4_V_a), 0) + 1, 0)
                Add_TK_Type_39(Sx, Sy - 720, 9, GocMinH4, GocL8, GocMaxH4, GocL7, GocN4, SL_V)
            End If

        Else
            ' -----DKLX-----
            ' |---12---|
            ' 13   11   8
            '  |10____9|  
            '    |_______|
            '     3____4__7
            '1____2___5___6
            Dim X(13), Y(13) As Decimal
            '1
            X(1) = TY_LE_HINH * (0)
            ' The second layout has 13 points. The top slab starts at the wall's left face X(10) =
            ' TAI_DAY, while the bottom slab runs from 0 to X(2), TAI_DAY left of the wall and BW
            ' right of it. With TAI_DAY 500, B_THANH_V 300 and BW 700, X(2) is 1500.
            Y(1) = TY_LE_HINH * (0)
            '2
            X(2) = TY_LE_HINH * (TAI_DAY + B_THANH_V + BW)
            Y(2) = TY_LE_HINH * (0)
            '3
            X(3) = X(2)
            Y(3) = TY_LE_HINH * (H_DAY_V)
            '4
            X(4) = TY_LE_HINH * (TAI_DAY + B_THANH_V + V_DAY_TRONG)
            Y(4) = Y(3)
            '5
            X(5) = TY_LE_HINH * (TAI_DAY + B_THANH_V)
            Y(5) = TY_LE_HINH * (H_DAY_V + V_DAY_TRONG)
            '6
            X(6) = X(5)
            ' As in the first layout, this reduces to H_DAY_V + CDD_V − V_NAP_TRONG.
            Y(6) = TY_LE_HINH * (H_DAY_V + V_DAY_TRONG + CDD_V - V_DAY_TRONG - V_NAP_TRONG)
            '7
            X(7) = TY_LE_HINH * (TAI_DAY + B_THANH_V + V_NAP_TRONG)
            Y(7) = TY_LE_HINH * (H_DAY_V + CDD_V)
            '8
            X(8) = X(2)
            Y(8) = Y(7)
            '9
            X(9) = X(8)
            Y(9) = TY_LE_HINH * (H_DAY_V + CDD_V + H_NAP_V)
            '10
            X(10) = TY_LE_HINH * (TAI_DAY)
            Y(10) = Y(9)
            '11
            X(11) = TY_LE_HINH * (TAI_DAY)
            Y(11) = TY_LE_HINH * (H_DAY_V + V_DAY_NGOAI)
            '12
            X(12) = TY_LE_HINH * (TAI_DAY - V_DAY_NGOAI)
            ' On the left only the lower corner has a haunch: 12 lies V_DAY_NGOAI left of the face
            ' on top of the bottom slab, and 11 lies V_DAY_NGOAI above the slab on the face.
            Y(12) = TY_LE_HINH * (H_DAY_V)
            '13
            X(13) = 0
            Y(13) = TY_LE_HINH * (H_DAY_V)

            AddPL6(X(3), Y(3), X(4), Y(4), X(5), Y(5),
               X(6), Y(6), X(7), Y(7), X(8), Y(8), LA_BT, 2, False, pt.X, pt.Y)
            ' AddPL7 traces the outer outline 2 → 1 → 13 → 12 → 11 → 10 → 9 as one polyline, so
            ' only the right-hand ends 8–9 and 2–3 get NetCatY.
            AddPL7(X(2), Y(2), X(1), Y(1), X(13), Y(13), X(12), Y(12),
               X(11), Y(11), X(10), Y(10), X(9), Y(9), LA_BT, 2, False, pt.X, pt.Y)
            Addline1(X(9), Y(9), X(10), Y(10), LA_BT, pt.X, pt.Y)
            NetCatY(X(8), Y(8), X(9), Y(9), LA_KHAC, TY_LE_HINH * 30, pt.X, pt.Y)
            NetCatY(X(2), Y(2), X(3), Y(3), LA_KHAC, TY_LE_HINH * 30, pt.X, pt.Y)

            '----ve hinh thep goc o 4 goc vach----
            Dim A(4), B(4) As Decimal
            '1
            A(1) = X(10)
            B(1) = Y(9) - (TY_LE_HINH * Norlazo_Ve_V)
            '2
            A(2) = X(6) - (TY_LE_HINH * Norlazo_Ve_V)
            B(2) = B(1)
            '3
            A(3) = A(2)
            B(3) = Y(2) + TY_LE_HINH * Norlazo_Ve_V
            '4
            A(4) = X(11)
            B(4) = Y(2) + TY_LE_HINH * Norlazo_Ve_V

            ' The stirrup U shapes use the left face X(10) and X(11) where the first layout uses
            ' X(13) and X(14); apart from that they are built the same way.
            AddPL4(A(1), B(1), A(2), B(2), A(3), B(3), A(4), B(4), LA_TC, 2, False, pt.X, pt.Y)

            Dim H(4), K(4) As Decimal
            '1
            H(1) = X(10) + (TY_LE_HINH * Norlazo_Ve_V)
            K(1) = Y(9) - (TY_LE_HINH * Norlazo_Ve_V)
            '2
            H(2) = X(6)
            K(2) = K(1)
            '3
            H(3) = X(5)
            K(3) = Y(2) + TY_LE_HINH * Norlazo_Ve_V
            '4
            H(4) = H(1)
            K(4) = Y(2) + TY_LE_HINH * Norlazo_Ve_V

            AddPL4(H(2), K(2), H(1), K(1), H(4), K(4), H(3), K(3), LA_TC, 2, False, pt.X, pt.Y)


            '----khai thac khoang cach thep----
            Dim FA_V As Decimal = CDec(cob_FA2_V_a.Text)
            ' Rounding follows the same rule as in the first layout, and a quotient that rounds to
            ' 0 stops the drawing at the division below.
            Dim quoteo As Decimal = Math.Round(CDD_V / FA_V, 0)
            Dim KhoangCachJ As Decimal = (CDD_V / quoteo * TY_LE_HINH)
            Dim So4Kichthuoc As Decimal = TY_LE_HINH * 15
            Dim X1_VeThep1 As Decimal = X(11) + (Norlazo_Ve_V * TY_LE_HINH) + So4Kichthuoc
            Dim Y1_VeThep1 As Decimal = Y(13)
            Dim X1_VeThep2 As Decimal = X(5) - (Norlazo_Ve_V * TY_LE_HINH) - So4Kichthuoc
            Dim Y1_VeThep2 As Decimal = Y(13)

            'VE DAI MOC THEP VA KHOANG CACH THEP

            Dim X1_VeDM1 As Decimal = X(11)
            Dim Y1_VeDM1 As Decimal = Y(13)
            Dim X2_VeDM1 As Decimal = X(5)
            Dim Y2_VeDM1 As Decimal = Y(13)

            ' Dots and ties follow the same counts as in the first layout, starting from the top
            ' of the bottom slab Y(13).
            For J1 = 0 To quoteo
                Ve_hatch_tron(X1_VeThep1, Y1_VeThep1 + J1 * KhoangCachJ, So4Kichthuoc, LA_TC, LA_TD, pt.X, pt.Y)
                Ve_hatch_tron(X1_VeThep2, Y1_VeThep2 + J1 * KhoangCachJ, So4Kichthuoc, LA_TC, LA_TD, pt.X, pt.Y)
            Next

            For I = 1 To quoteo Step 2
                VeDaiMOCTL(X1_VeDM1, Y1_VeDM1 + TY_LE_HINH * 66 + I * KhoangCachJ, X2_VeDM1, Y2_VeDM1 + TY_LE_HINH * 66 + I * KhoangCachJ, LA_TD, 2, TY_LE_HINH * Norlazo_Ve_V, TY_LE_HINH, pt.X, pt.Y)
            Next
            '------------------------------


            '----khai thac gop thep 4 goc-----
            Dim AA(4), BB(4) As Decimal
            Dim RsqrtVAT_GOC As Decimal = (Math.Sqrt(Norlazo_Ve_V ^ 2 + Norlazo_Ve_V ^ 2)) * TY_LE_HINH
            Dim HVAT_GOC = (H_NAP_V - Norlazo_Ve_V) * TY_LE_HINH
            Dim DVAT_GOC = (B_THANH_V - Norlazo_Ve_V) * TY_LE_HINH
            '3
            AA(2) = X(10) + (TY_LE_HINH * Norlazo_Ve_V)
            BB(2) = Y(6) - DVAT_GOC + RsqrtVAT_GOC
            '4
            BB(3) = Y(9) - (TY_LE_HINH * Norlazo_Ve_V)
            AA(3) = X(7) + HVAT_GOC - RsqrtVAT_GOC
            '1
            AA(1) = AA(2)
            BB(1) = BB(2) - (400 * TY_LE_HINH)
            '2
            AA(4) = AA(3) + (400 * TY_LE_HINH)
            BB(4) = BB(3)
            ' Only AA at the upper right and I2 at the lower right are built here; no corner bar
            ' is drawn at the lower left haunch.
            If chb_THEP_VAT_GOC.Checked = True Then AddPL44(AA(1), BB(1), AA(2), BB(2), AA(3), BB(3), AA(4), BB(4), LA_TD, 6, 2, False, pt.X, pt.Y)


            Dim I2(4), J2(4) As Decimal
            Dim HiVAT_GOC = (H_DAY_V - Norlazo_Ve_V) * TY_LE_HINH
            Dim DiVAT_GOC = (B_THANH_V - Norlazo_Ve_V) * TY_LE_HINH
            '4
            I2(2) = X(11) + (TY_LE_HINH * Norlazo_Ve_V)
            J2(2) = Y(5) + DiVAT_GOC - RsqrtVAT_GOC
            '3
            J2(3) = Y(2) + TY_LE_HINH * Norlazo_Ve_V
            I2(3) = X(4) + HiVAT_GOC - RsqrtVAT_GOC
            '1
            I2(1) = I2(2)
            J2(1) = J2(2) + (400 * TY_LE_HINH)
            '2
            I2(4) = I2(3) + (400 * TY_LE_HINH)
            J2(4) = J2(3)
            If chb_THEP_VAT_GOC.Checked = True Then AddPL44(I2(1), J2(1), I2(2), J2(2), I2(3), J2(3), I2(4), J2(4), LA_TD, 6, 2, False, pt.X, pt.Y)

            '-----HIEN THI DUONG DANH KICH THUOC THEP 2 BEN
            Dim ChuFA1Far As String = "%%c" & cob_FA1_V.Text & "a" & cob_FA1_V_a.Text
            ' Labels stack above Y(12), the top of the bottom slab, at the same 3.5, 6 and 7
            ' pitches as in the first layout.
            KHP_1(X(6) - (Norlazo_Ve_V * TY_LE_HINH), Y(12) + CDbl(3.5 * KhoangCachJ), LA_KHAC, LA_TEXT, ChuFA1Far, "1", TY_LE_HINH, pt.X, pt.Y)
            Dim ChuFA1Farr As String = "%%c" & cob_FA1_V.Text & "a" & cob_FA1_V_a.Text
            KHT_1(X(10) + (Norlazo_Ve_V * TY_LE_HINH), Y(12) + CDbl(3.5 * KhoangCachJ), LA_KHAC, LA_TEXT, ChuFA1Farr, "2", TY_LE_HINH, pt.X, pt.Y)

            Dim ChuFA2Far As String = "%%c" & cob_FA2_V.Text & "a" & cob_FA2_V_a.Text
            KHP_2(X(6) - (Norlazo_Ve_V * TY_LE_HINH), Y(12) + (6 * KhoangCachJ), LA_KHAC, LA_TEXT, ChuFA2Far, "3", TY_LE_HINH, pt.X, pt.Y)
            Dim ChuFA2Farr As String = "%%c" & cob_FA2_V.Text & "a" & cob_FA2_V_a.Text
            KHT_2(X(10) + (Norlazo_Ve_V * TY_LE_HINH), Y(12) + (6 * KhoangCachJ), LA_KHAC, LA_TEXT, ChuFA2Farr, "4", TY_LE_HINH, pt.X, pt.Y)

            Dim ChuFA3Farr As String = "%%c" & cob_FA3_V.Text & "a" & cob_FA3_V_a.Text
            KHT_3(X(10) + (Norlazo_Ve_V * TY_LE_HINH), Y(12) + (7 * KhoangCachJ), LA_KHAC, LA_TEXT, ChuFA3Farr, "5", TY_LE_HINH, pt.X, pt.Y)

            '----HIEN THI DUONG DANH KICH THUOC THEP GOC----
            If chb_THEP_VAT_GOC.Checked = True Then
                Dim ChuFA4Farr As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
                ' The two corner labels carry marks 6 and 7 for I2 and AA, matching rows 6 and 7
                ' of this layout's schedule.
                KHT_7(I2(3), J2(3), LA_KHAC, LA_TEXT, ChuFA4Farr, "6", TY_LE_HINH, pt.X, pt.Y)
                Dim ChuFA5Farr As String = "%%c" & cob_FA4_V.Text & "a" & cob_FA4_V_a.Text
                KHT_9(AA(3), BB(3), LA_KHAC, LA_TEXT, ChuFA5Farr, "7", TY_LE_HINH, pt.X, pt.Y)
            End If

            've kich thuoc vach
            DIM_Y_SCALE(X(1), Y(1), X(1), Y(13), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            ' The chain pieces are bottom slab, lower left haunch, wall up to the upper right
            ' haunch foot Y(6), that haunch from Y(6) to Y(7), and top slab. The middle piece here
            ' is CDD_V − V_DAY_NGOAI − V_NAP_TRONG.
            DIM_Y_SCALE(X(1), Y(13), X(1), Y(11), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            DIM_Y_SCALE(X(1), Y(11), X(1), Y(6), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            DIM_Y_SCALE(X(1), Y(6), X(1), Y(7), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            DIM_Y_SCALE(X(1), Y(7), X(1), Y(10), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            DIM_Y_SCALE(X(1), Y(1), X(1), Y(10), TY_LE_HINH * -500, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)

            ' The bottom pieces run from the left end to the haunch, then the haunch width, the
            ' wall thickness and the right haunch. With TAI_DAY 500 and V_DAY_NGOAI 200 the first
            ' two are 300 and 200.
            DIM_X_SCALE(X(13), Y(1), X(12), Y(1), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            DIM_X_SCALE(X(12), Y(1), X(11), Y(1), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            DIM_X_SCALE(X(11), Y(1), X(5), Y(1), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)
            DIM_X_SCALE(X(5), Y(1), X(4), Y(1), TY_LE_HINH * -250, SYS_DIMSTYLE_SXC & TY_LE_HINH, TY_LE_HINH * -350, pt.X, pt.Y)

            '----CAT THEO CHIEU NGANG BEN TRAI----
            '  _|___ L _|__
            ' 1     2___3 4
            '   |___  ___|
            AddTextSXC(X(10) - (165 * TY_LE_HINH), Y(10) + (650 * TY_LE_HINH), "%%UMẶT CẮT VÁCH " & Loai_Vach, TY_LE_HINH * 120, LA_TEXT, 0.7, 0, pt.X, pt.Y)
            ' The caption anchors on point 10, the left end of the top slab, in place of a corner
            ' bar point.
            AddTextSXC(X(10), Y(10) + (400 * TY_LE_HINH), "(SL:" & SL_V & " L= " & L_V & " mm)", TY_LE_HINH * 100, LA_TEXT, 0.7, 0, pt.X, pt.Y)
            Insert_Block_scale(X(11) + (B_THANH_V / 2 * TY_LE_HINH), Y(5) + (Mach_Ngung_duoi * TY_LE_HINH), "NGAN.NUOC", TY_LE_HINH, pt.X, pt.Y)
            Addline1(X(11), Y(5) + (Mach_Ngung_duoi * TY_LE_HINH), X(5), Y(5) + (Mach_Ngung_duoi * TY_LE_HINH), LA_KHAC, pt.X, pt.Y)

            Insert_Block_scale(X(11) + (B_THANH_V / 2 * TY_LE_HINH), Y(7) - (Mach_Ngung_tren * TY_LE_HINH), "NGAN.NUOC", TY_LE_HINH, pt.X, pt.Y)
            Addline1(X(11), Y(7) - (Mach_Ngung_tren * TY_LE_HINH), X(6), Y(7) - (Mach_Ngung_tren * TY_LE_HINH), LA_KHAC, pt.X, pt.Y)

            '----KHUNG TEN VA TIEU DE----
            Dim Sx As Decimal = pt.X + CDbl(3000 * TY_LE_HINH)
            Dim Sy As Decimal = pt.Y + CDbl(720 * TY_LE_HINH)
            Insert_Block1(-150, 440, "TIEUDE.BTKD", Sx, Sy)
            '----KHUNG----
            Dim DongMax As Decimal = 7
            Addline1(-150, 90, -150, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(0, 90, 0, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(100, 90, 100, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(705, 90, 705, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(830, 90, 830, -90 * (DongMax - 1), LA_BT, Sx, Sy)

            Addline1(1050, 90, 1050, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(1175, 90, 1175, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(1300, 90, 1300, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(1520, 90, 1520, -90 * (DongMax - 1), LA_BT, Sx, Sy)
            Addline1(1740, 90, 1740, -90 * (DongMax - 1), LA_BT, Sx, Sy)


            For V91 = 0 To DongMax - 2
                Addline1(0, -90 * V91, 100, -90 * V91, LA_BT, Sx, Sy)
                Addline1(705, -90 * V91, 1740, -90 * V91, LA_BT, Sx, Sy)
            Next
            Addline1(-150, -90 * (DongMax - 1), 1740, -90 * (DongMax - 1), LA_BT, Sx, Sy)

            '----VIET "MAT CAT KI HIEU"----

            Dim KhoangCach As Decimal = 0.00000616537558266997D
            AddTextSXC(-60, -210, "VÁCH " & Loai_Vach & " (SL:  " & SL_V & ")", 25, LA_TEXT, 0.7, 90, Sx, Sy)

            Dim ThepD1 = FA1_V
            Dim ThepD1Aa As Integer = CDD_V + H_DAY_V + H_NAP_V - (2 * Norlazo_Ve_V)
            Dim ThepD1ChieuDaiDaMau As Decimal = B_THANH_V - (2 * Norlazo_Ve_V)
            Dim SoDoanMau As Decimal = Math.Round(L_V / FA1_V_a, 0) + 1
            ' Schedule rows 1 to 5 use the same formulas as in the first layout.
            Add_TK_Type8_Ex_MD(Sx, Sy, 1, ThepD1ChieuDaiDaMau, ThepD1Aa, ThepD1ChieuDaiDaMau, ThepD1, SoDoanMau, SL_V)
            Add_TK_Type8_Ex_MD(Sx, Sy - 90, 2, ThepD1ChieuDaiDaMau, ThepD1Aa, ThepD1ChieuDaiDaMau, ThepD1, SoDoanMau, SL_V)

            Dim ThepN2 = FA2_V
            Dim ThepN1ChieuDaiToTal As Integer
            If (L_V > 11700) Then
                Dim BoiSoN1 As Integer = Math.Round(L_V / 11700, 0)
                ThepN1ChieuDaiToTal = L_V - (2 * Norlazo_Ve_V)
            Else
                ThepN1ChieuDaiToTal = L_V - (2 * Norlazo_Ve_V)
            End If
            Dim ThepN1ChieuDaiMau = B_THANH_V - (2 * Norlazo_Ve_V)
            Dim SoDoanThepNgang2 As Decimal = Math.Round(CDD_V / FA2_V_a, 0) + 1
            Add_TK_Type8_Ex_MD(Sx, Sy - 180, 3, ThepN1ChieuDaiMau, ThepN1ChieuDaiToTal, ThepN1ChieuDaiMau, ThepN2, SoDoanThepNgang2, SL_V)
            Add_TK_Type8_Ex_MD(Sx, Sy - 270, 4, ThepN1ChieuDaiMau, ThepN1ChieuDaiToTal, ThepN1ChieuDaiMau, ThepN2, SoDoanThepNgang2, SL_V)

            '----BANG THEP DAY----
            Dim ThepD1ChieuDaiMau = B_THANH_V - (2 * Norlazo_Ve_V)
            Dim ThepD2 As Decimal = 60
            Dim ThepD = FA3_V
            Dim SoDoanThepNgang As Decimal = (Math.Round(CDD_V / FA3_V_a, 0) + 1) * (Math.Round(L_V / FA3_V_a, 0) + 1)
            Add_TK_Type3_Ex_MB(Sx, Sy - 360, 5, ThepD1ChieuDaiMau, ThepD2, ThepD, SoDoanThepNgang, SL_V)

            '----BANG THEP THEP GOC----
            If chb_THEP_VAT_GOC.Checked = True Then
                Dim GocL1 = FA4_V
                Dim GocMinH1 = 400
                ' Row 6 uses I2 and row 7 uses AA. Each length is the horizontal run of that bar's
                ' diagonal × √2, rounded.
                Dim GocMaxH1 = CDec(Math.Round(Math.Sqrt((CDec(I2(3) / TY_LE_HINH) - CDec(I2(2) / TY_LE_HINH)) ^ 2 + (CDec(I2(3) / TY_LE_HINH) - CDec(I2(2) / TY_LE_HINH)) ^ 2), 0))
                Dim GocL2 As Decimal = 400
                Dim GocN1 = Math.Round(Math.Round(CDec(L_V / FA4_V_a), 0) + 1, 0)
                Add_TK_Type_39(Sx, Sy - 450, 6, GocMinH1, GocL2, GocMaxH1, GocL1, GocN1, SL_V)

                Dim GocL3 = FA4_V
                Dim GocMinH2 = 400
                Dim GocMaxH2 = CDec(Math.Round(Math.Sqrt((CDec(AA(3) / TY_LE_HINH) - CDec(AA(2) / TY_LE_HINH)) ^ 2 + (CDec(AA(3) / TY_LE_HINH) - CDec(AA(2) / TY_LE_HINH)) ^ 2), 0))
                Dim GocL4 As Decimal = 400
                Dim GocN2 = Math.Round(Math.Round(CDec(L_V / FA4_V_a), 0) + 1, 0)
                Add_TK_Type_39(Sx, Sy - 540, 7, GocMinH2, GocL4, GocMaxH2, GocL3, GocN2, SL_V)
            End If
        End If
        ' On success the form stays hidden. This Exit Sub keeps the normal path from reaching the
        ' message box and Me.Show below.
        Exit Sub
LOI:
        MsgBox(Err.Description)
        Me.Show()
    End Sub

End Class
