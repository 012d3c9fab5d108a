' Works out building quantities for foundations: excavated and backfilled soil, lean-layer
' formwork and concrete, footing formwork, concrete, steel, sand cushion and piles. Each footing
' class takes its sizes through the constructor, scaled by 0.001, and then a calculation method
' fills paired fields: a Decimal holding the quantity and a String holding the same formula
' written out with the actual numbers. The constructor must run before the calculation method,
' because the formulas read only the scaled fields. Tinh_lv reads dimensions from three ListViews
' and returns one value chosen by LoaiBien. Mong_Bang shown here only declares the strip-footing
' fields in the same quantity/string pattern.
Partial Public Module mdl_class_CauKien
    ''' <summary>
    ''' Each ListView must have numeric text in the columns read, or Double.Parse throws; an empty
    ''' list makes the function exit at once and return zero.
    ''' </summary>
    Public Function Tinh_lv(ByVal LoaiBien As Integer, ByVal Liv_X As ListView, ByVal Liv_Y As ListView, ByVal Liv_H As ListView) As Decimal
        If Liv_X.Items.Count = 0 Then Exit Function
        If Liv_Y.Items.Count = 0 Then Exit Function
        If Liv_H.Items.Count = 0 Then Exit Function

        ' Last row, column 2, of each list gives l2_, b2_ and H2_, which the LoaiBien formulas use
        ' as base dimensions.
        Dim l2_ As Decimal = CDec(Double.Parse(Liv_X.Items(Liv_X.Items.Count - 1).SubItems(2).Text.ToString))
        Dim b2_ As Decimal = CDec(Double.Parse(Liv_Y.Items(Liv_Y.Items.Count - 1).SubItems(2).Text.ToString))
        Dim H2_ As Decimal = CDec(Double.Parse(Liv_H.Items(Liv_H.Items.Count - 1).SubItems(2).Text.ToString))

        Dim l1_ As Decimal = CDec(Double.Parse(Liv_X.Items(0).SubItems(2).Text.ToString))
        Dim b1_ As Decimal = CDec(Double.Parse(Liv_Y.Items(0).SubItems(2).Text.ToString))
        Dim H1_ As Decimal = CDec(Double.Parse(Liv_H.Items(0).SubItems(2).Text.ToString))

        ' The triple loop returns on its very first pass where all three indexes are below their
        ' list's last index, so with at least two rows in every list only k = l = l_H = 0 is ever
        ' reached and row 1 supplies the per-row values. If any list has a single row, no pass
        ' qualifies and the function returns zero.
        For k As Integer = 0 To Liv_X.Items.Count - 1
            For l As Integer = 0 To Liv_Y.Items.Count - 1
                For l_H As Integer = 0 To Liv_H.Items.Count - 1
                    If k < (Liv_X.Items.Count - 1) Then
                        If l < Liv_Y.Items.Count - 1 Then
                            If l_H < Liv_H.Items.Count - 1 Then
                                ' li1, bi1 and Hi1 come from column 0 of each list's last row, not
                                ' from the loop indexes.
                                Dim li1 As Decimal = CDec(Double.Parse(Liv_X.Items(Liv_X.Items.Count - 1).SubItems(0).Text.ToString))
                                Dim bi1 As Decimal = CDec(Double.Parse(Liv_Y.Items(Liv_Y.Items.Count - 1).SubItems(0).Text.ToString))
                                Dim Hi1 As Decimal = CDec(Double.Parse(Liv_H.Items(Liv_H.Items.Count - 1).SubItems(0).Text.ToString))

                                ' These assign cell text straight to Decimal, so the text is
                                ' converted with the current culture and fails on non-numeric
                                ' text.
                                Dim _sS As Decimal = Liv_Y.Items(l + 1).SubItems(4).Text
                                Dim li As Decimal = Liv_Y.Items(l + 1).SubItems(3).Text
                                Dim ls As Decimal = Liv_X.Items(k + 1).SubItems(4).Text

                                Dim bi As Decimal = Liv_X.Items(k + 1).SubItems(3).Text
                                Dim li1_li As String = (li1 - 0) * (Hi1 - 1)

                                ' theta_i comes from the Y list's column 3 and bi from the X
                                ' list's column 3, so types 5, 7, 8 and 9 add a Y-list value to
                                ' l2_ and an X-list value to b2_.
                                Dim theta_i As Decimal = CDec(Liv_Y.Items(l + 1).SubItems(3).Text)
                                Dim bi1_bi As String = (bi1 - 0) * (Hi1 - 1)
                                Dim s_Tb As Decimal
                                ' A LoaiBien outside 1 to 10 matches no branch and the function
                                ' returns zero. Example for type 5: l2_ = 1200, theta_i = 100, b2_
                                ' = 800, bi = 200 gives (1300/1000 × 1000)/1000 = 1.3.
                                If LoaiBien = 1 Then
                                    s_Tb = (bi1 * l2_ + li1 * b2_)
                                ElseIf LoaiBien = 2 Then
                                    s_Tb = (bi1 - 0) * (li1 - 0)
                                ElseIf LoaiBien = 3 Then
                                    s_Tb = (bi1 * l2_ + li1 * b2_)
                                ElseIf LoaiBien = 4 Then
                                    ' Type 4 re-reads the H list's last-row column 2 text, which
                                    ' is the same value as H2_, and subtracts (Hi1 − 1) × _sS.
                                    s_Tb = Double.Parse(Liv_H.Items(Liv_H.Items.Count - 1).SubItems(2).Text.ToString) - (Hi1 - 1) * _sS
                                ElseIf LoaiBien = 5 Then
                                    s_Tb = ((l2_ + theta_i) / 1000 * (b2_ + bi)) / 1000
                                ElseIf LoaiBien = 6 Then
                                    s_Tb = Hi1
                                ElseIf LoaiBien = 7 Then
                                    s_Tb = 2 * ((l2_ + theta_i) / 1000 + (b2_ + bi) / 1000)
                                ElseIf LoaiBien = 8 Then
                                    s_Tb = (((l2_ + theta_i) / 1000) / 0.8) * (b2_ + bi) / 1000
                                ElseIf LoaiBien = 9 Then
                                    s_Tb = ((((l2_ + theta_i) / 1000) / 4) * (b2_ + bi)) / 1000
                                ElseIf LoaiBien = 10 Then
                                    s_Tb = Hi1
                                End If
                                Return s_Tb
                            End If
                        End If
                    End If
                Next
            Next
        Next
    End Function

    ''' <summary>
    ''' A single footing that also carries sand-cushion and pile quantities; the natural ground
    ''' depth CDTN is passed in rather than read elsewhere.
    ''' </summary>
    Public Class Mong_Don_New
        Public TenCK As String

        Public SLMong As Double
        Public LoaiMong As Double
        Public Xm As Double
        Public Ym As Double
        Public Xccot As Double
        Public Yccot As Double
        Public Xc As Double
        Public Yc As Double
        Public Hcom As Double
        Public Hcm As Double
        Public Hdm As Double
        Public Xcc As Double
        Public ycc As Double
        Public X1 As Double
        Public Y1 As Double
        Public CDN As Double
        Public CDTN As Double
        Public Giang As Double
        Public CDG As Double
        Public Hg As Double
        Public btl As Double
        Public bv As Double
        Public HaiLopThep As Double
        Public NoiThepSoLe As Double
        Public NhaCongNghiep As Double
        Public ThepDeCoNeo As Double
        Public ThepDuoiX As Double
        Public bvc As Double
        Public MongCuTram As Double
        Public Lcu As Double
        Public DKcu As Double
        Public MatdoCu As Double
        Public DayDemCat As Double
        Public MongDemCat As Double
        Public SLfaCX As Double
        Public SLfaCY As Double
        Public DKfaC As Double
        Public DKdai As Double
        Public Adai As Double
        Public DKfaX As Double
        Public DKfaY As Double
        Public SLfaX As Double
        Public SLfaY As Double
        Public Thep_ok As Double
        ''' <summary>
        ''' Results filled by KL_MD_NEW; each Decimal has a matching String field below that shows
        ''' how it was computed.
        ''' </summary>
        Public dao_dat_may_md As Decimal
        Public dao_dat_thucong_md As Decimal
        Public dap_dat_md As Decimal
        Public VK_lot_md As Decimal
        Public BT_lot_md As Decimal
        Public VK_md As Decimal
        Public thep_md As Decimal
        Public BT_md As Decimal
        Public DemCat As Decimal
        Public CuTram As Decimal

        Public dao_dat_may_mds As String
        Public dao_dat_thucong_mds As String
        Public dap_dat_mds As String
        Public VK_lot_mds As String
        Public BT_lot_mds As String
        Public VK_mds As String
        Public thep_mds As String
        Public BT_mds As String


        Public DemCats As String
        Public CuTrams As String


        ''' <summary>
        ''' Length inputs are multiplied by 0.001; Xm and Ym are also rounded to two decimals, so
        ''' the quantities and strings use the rounded plan size. Thep_ok, MatdoCu, Lcu, DKcu and
        ''' DayDemCat are stored unscaled and scaled later where needed.
        ''' </summary>
        Public Sub New(ByVal ten_ As String, ByVal sl_ As Decimal, ByVal btl_ As Decimal, ByVal Lx_ As Decimal, ByVal Ly_ As Decimal, ByVal H1_ As Decimal, ByVal H2_ As Decimal, ByVal H3_ As Decimal, ByVal Cx_ As Decimal, ByVal Cy_ As Decimal, ByVal CDTN_ As Decimal, ByVal thep_ As Decimal, ByVal MatdoCu_ As Decimal, ByVal Lcu_ As Decimal, ByVal DKcu_ As Decimal, ByVal DayDemCat_ As Decimal)
            TenCK = ten_

            SLMong = CDbl(sl_)
            btl = CDbl(btl_) * 0.001
            Xm = Math.Round(CDbl(Lx_) * 0.001, 2)
            Ym = Math.Round(CDbl(Ly_) * 0.001, 2)
            Hdm = CDbl(H1_) * 0.001
            Hcm = CDbl(H2_) * 0.001
            Hcom = CDbl(H3_) * 0.001
            Xccot = CDbl(Cx_) * 0.001
            Yccot = CDbl(Cy_) * 0.001
            CDTN = CDbl(CDTN_) * 0.001

            Thep_ok = CDbl(thep_)
            MatdoCu = CDbl(MatdoCu_)
            Lcu = CDbl(Lcu_)
            DKcu = CDbl(DKcu_)
            DayDemCat = CDbl(DayDemCat_)
        End Sub
        Public Sub KL_MD_NEW()
            ' Pit depth is the full footing height plus the lean layer, less the natural ground
            ' depth CDTN; a CDTN larger than that sum makes H_ negative.
            Dim H_ As Double = Hdm + Hcm + Hcom + btl - CDTN
            ' The pit bottom is 0.1 wider than the footing on each side, and each side slopes out
            ' 0.58 per unit of depth, so the top is 2 × 0.58 × H_ wider than the bottom.
            Dim Xb As Double = Xm + 0.2
            Dim Yb As Double = Ym + 0.2
            Dim X As Double = Math.Round(Xb + 2 * H_ * 0.58, 2)
            Dim Y As Double = Math.Round(Yb + 2 * H_ * 0.58, 2)

            ' Pit volume uses the prismoidal rule: H/6 × (bottom area + 4 × mid area + top area),
            ' where (Xb+X)(Yb+Y) equals four times the mid area. Example: Xm = Ym = 1.0, H_ = 1.5
            ' gives Xb = 1.2, X = 2.94, H/6 = 0.25, sum 1.44 + 17.1396 + 8.6436 = 27.2232, so
            ' 6.8058 in all and 5.44464 by machine for one footing.
            dao_dat_may_md = CDec(0.8 * SLMong * (Math.Round(H_ / 6, 2) * (Xb * Yb + (Xb + X) * (Yb + Y) + X * Y)))
            ' The strings show the rounded H_/6, so the printed formula and the stored number
            ' agree; a change to either formula must be copied into its string.
            dao_dat_may_mds = "80%*" & SLMong & "*(" & Math.Round(H_ / 6, 2) & "*(" & Xb & "*" & Yb & "+" & "(" & Xb & "+" & X & ")*(" & Yb & "+" & Y & ")+" & X & "*" & Y & "))"

            dao_dat_thucong_md = CDec(0.2 * SLMong * (Math.Round(H_ / 6, 2) * (Xb * Yb + (Xb + X) * (Yb + Y) + X * Y)))
            dao_dat_thucong_mds = "20%*" & SLMong & "*(" & Math.Round(H_ / 6, 2) & "*(" & Xb & "*" & Yb & "+" & "(" & Xb & "+" & X & ")*(" & Yb & "+" & Y & ")+" & X & "*" & Y & "))"

            ' Backfill is taken as one third of the same pit volume; machine and manual digging
            ' split it 80/20.
            dap_dat_md = CDec(1 / 3 * SLMong * (Math.Round(H_ / 6, 2) * (Xb * Yb + (Xb + X) * (Yb + Y) + X * Y)))
            dap_dat_mds = "1/3*" & SLMong & "*(" & Math.Round(H_ / 6, 2) & "*(" & Xb & "*" & Yb & "+" & "(" & Xb & "+" & X & ")*(" & Yb & "+" & Y & ")+" & X & "*" & Y & "))"
            ' Lean-layer formwork is the perimeter of the 0.2-enlarged base times the layer
            ' thickness btl; the lean concrete below uses the same base area times btl.
            VK_lot_md = CDec(SLMong * 2 * ((Xm + 0.2) + (Ym + 0.2)) * btl)
            VK_lot_mds = SLMong & "*2*(" & (Xm + 0.2) & "+" & (Ym + 0.2) & ")*" & btl

            BT_lot_md = CDec(SLMong * (Xm + 0.2) * (Ym + 0.2) * btl)
            BT_lot_mds = SLMong & "*" & (Xm + 0.2) & "*" & (Ym + 0.2) & "*" & btl

            ' Formwork covers the sides of the base slab (height Hdm) and of the column neck
            ' (height Hcom); the tapered part Hcm gets none.
            VK_md = CDec(SLMong * (2 * (Xm + Ym) * Hdm + 2 * (Yccot + Xccot) * Hcom))
            VK_mds = SLMong & "*(" & 2 & "*(" & Xm & "+" & Ym & ")*" & Hdm & "+" & 2 & "*(" & Yccot & "+" & Xccot & ")*" & Hcom & ")"

            ' Thep_ok is taken as the total steel with no SLMong factor, unlike Mong_Don, which
            ' multiplies by the count.
            thep_md = CDec(Thep_ok)
            thep_mds = "Thép cổ cột và thép đế móng: " & Thep_ok


            ' Concrete is base prism + neck prism + the tapered part between them, again by the
            ' prismoidal rule from Xm × Ym down to the neck enlarged by 0.1 in each direction.
            BT_md = CDec(SLMong * (Xm * Ym * Hdm + Yccot * Xccot * Hcom + (Hcm / 6) * ((Xm * Ym) + ((Xm + (Xccot + 0.1)) * (Ym + (Yccot + 0.1))) + ((Yccot + 0.1) * (Xccot + 0.1)))))
            BT_mds = SLMong & "*(" & Xm & "*" & Ym & "*" & Hdm & "+" & Yccot & "*" & Xccot & "*" & Hcom & "+" & "(" & Hcm & "/" & 6 & ")*(" & Xm & "*" & Ym & "+" & "(" & Xm & "+" & (Xccot + 0.1) & ")*(" & Ym & "+" & (Yccot + 0.1) & ")+" & (Yccot + 0.1) & "*" & (Xccot + 0.1) & "))"

            ' The sand cushion extends btl past the footing on every side; DayDemCat is scaled by
            ' 0.001 here because the constructor left it unscaled.
            DemCat = CDec(SLMong * (Xm + 2 * btl) * (Ym + 2 * btl) * DayDemCat * 0.001)
            DemCats = "Đệm cát " & SLMong & "*" & (Xm + 2 * btl) & "*" & (Ym + 2 * btl) & "*" & (DayDemCat * 0.001)

            ' Pile quantity is cushion area × piles per unit area × pile length, divided by 100;
            ' the string labels length in m and diameter in mm.
            CuTram = CDec(SLMong * ((Xm + 2 * btl) * (Ym + 2 * btl) * MatdoCu * Lcu * 0.001) / 100)
            CuTrams = "Cừ tràm L=" & Lcu * 0.001 & "m, ĐK=" & DKcu & "mm, mật độ " & MatdoCu & "Cây/M2: " & SLMong & "*((" & Xm + 2 * btl & "*" & Ym + 2 * btl & "*" & MatdoCu & ")*" & Lcu * 0.001 & ")/" & 100
        End Sub
    End Class
    ''' <summary>
    ''' The earlier single-footing calculation: same formulas as Mong_Don_New but without sand or
    ''' piles, and with the ground depth read from the registry.
    ''' </summary>
    Public Class Mong_Don
        Public Ten_md As String
        Public slmd As Decimal
        Public btlmd As Decimal
        Public Lx_md As Decimal
        Public Ly_md As Decimal
        Public H1_md As Decimal
        Public H2_md As Decimal
        Public H3_md As Decimal
        Public Cx_md As Decimal
        Public Cy_md As Decimal

        Public thep_md1 As Decimal
        Public dao_dat_may_md As Decimal
        Public dao_dat_thucong_md As Decimal
        Public dap_dat_md As Decimal
        Public VK_lot_md As Decimal
        Public BT_lot_md As Decimal
        Public VK_md As Decimal
        Public thep_md As Decimal
        Public BT_md As Decimal

        Public dao_dat_may_mds As String
        Public dao_dat_thucong_mds As String
        Public dap_dat_mds As String
        Public VK_lot_mds As String
        Public BT_lot_mds As String
        Public VK_mds As String
        Public thep_mds As String
        Public BT_mds As String

        ''' <summary>
        ''' Inputs are scaled by 0.001 through Double and stored back in Decimal fields; unlike
        ''' Mong_Don_New, Lx_ and Ly_ are not rounded.
        ''' </summary>
        Public Sub New(ByVal ten_ As String, ByVal sl_ As Decimal, ByVal btl_ As Decimal, ByVal Lx_ As Decimal, ByVal Ly_ As Decimal, ByVal H1_ As Decimal, ByVal H2_ As Decimal, ByVal H3_ As Decimal, ByVal Cx_ As Decimal, ByVal Cy_ As Decimal, ByVal thep_ As Decimal)
            Ten_md = ten_
            slmd = sl_
            btlmd = CDbl(btl_) * 0.001
            Lx_md = CDbl(Lx_) * 0.001
            Ly_md = CDbl(Ly_) * 0.001
            H1_md = CDbl(H1_) * 0.001
            H2_md = CDbl(H2_) * 0.001
            H3_md = CDbl(H3_) * 0.001
            Cx_md = CDbl(Cx_) * 0.001
            Cy_md = CDbl(Cy_) * 0.001
            thep_md1 = thep_
        End Sub
        Public Sub KL_MD()
            ' The natural ground depth comes from the registry value cao_do_tu_nhien, scaled by
            ' 0.001; any result below 0.01 is replaced by 0.6.
            Dim CDTN_ As Decimal = CDec(My.Computer.Registry.GetValue(mdl_setup_sxcad.REGEDIT_MD, "cao_do_tu_nhien", Nothing) * 0.001)
            If CDTN_ < 0.01 Then
                CDTN_ = CDec(0.6)
            End If

            ' From here the steps match KL_MD_NEW with renamed fields: the pit widens 0.58 per
            ' unit depth on each side from a base 0.2 larger than the footing.
            Dim H_ As Double = H1_md + H2_md + H3_md + btlmd - CDTN_
            Dim Xb As Double = Lx_md + 0.2
            Dim Yb As Double = Ly_md + 0.2
            Dim X As Double = Math.Round(Xb + 2 * H_ * 0.58, 2)
            Dim Y As Double = Math.Round(Yb + 2 * H_ * 0.58, 2)

            ' Here H_/6 is rounded to 2 decimals, as the string shows it.
            dao_dat_may_md = CDec((0.8) * slmd * (Math.Round(H_ / 6, 2) * ((Xb) * (Yb) + (Xb + X) * (Yb + Y) + (X) * (Y))))
            dao_dat_may_mds = "80%*" & slmd & "*(" & Math.Round(H_ / 6, 2) & "*(" & Xb & "*" & Yb & "+" & "(" & Xb & "+" & X & ")*" & "(" & Yb & "+" & Y & ")+" & X & "*" & Y & "))"

            dao_dat_thucong_md = CDec((0.2) * slmd * (Math.Round(H_ / 6, 2) * ((Xb) * (Yb) + (Xb + X) * (Yb + Y) + (X) * (Y))))
            dao_dat_thucong_mds = "20%*" & slmd & "*(" & Math.Round(H_ / 6, 2) & "*(" & Xb & "*" & Yb & "+" & "(" & Xb & "+" & X & ")*" & "(" & Yb & "+" & Y & ")+" & X & "*" & Y & "))"

            dap_dat_md = CDec((1 / 3) * slmd * (Math.Round(H_ / 6, 2) * ((Xb) * (Yb) + (Xb + X) * (Yb + Y) + (X) * (Y))))
            dap_dat_mds = "1/3*" & slmd & "*(" & Math.Round(H_ / 6, 2) & "*(" & Xb & "*" & Yb & "+(" & Xb & "+" & X & ")*(" & Yb & "+" & Y & ")+" & X & "*" & Y & "))"

            VK_lot_md = CDec((slmd * 2) * ((Lx_md + 0.2) + (Ly_md + 0.2)) * btlmd)
            VK_lot_mds = slmd & "*2*(" & Lx_md + 0.2 & "+" & Ly_md + 0.2 & ")*" & btlmd

            BT_lot_md = CDec((slmd) * (Lx_md + 0.2) * (Ly_md + 0.2) * btlmd)
            BT_lot_mds = slmd & "*" & Lx_md + 0.2 & "*" & Ly_md + 0.2 & "*" & btlmd

            VK_md = CDec(slmd * ((2 * (Lx_md + Ly_md) * H1_md) + (2 * (Cx_md + Cy_md) * H3_md)))
            VK_mds = slmd & "*(" & 2 & "*(" & Lx_md & "+" & Ly_md & ")*" & H1_md & "+" & 2 & "*(" & Cx_md & "+" & Cy_md & ")*" & H3_md & ")"

            ' Steel here is the per-footing amount thep_md1 times the count slmd.
            thep_md = CDec(slmd * (thep_md1))
            thep_mds = "Thép cổ cột và thép đế móng: " & slmd & "*" & thep_md1

            ' Concrete is base prism, neck prism and the prismoidal tapered part, as in
            ' Mong_Don_New; BT_mds repeats the same terms with numbers.
            BT_md = CDec((slmd) * ((Lx_md * Ly_md * H1_md) + (Cx_md * Cy_md * H3_md) + (H2_md / (6)) * ((Lx_md * Ly_md) + ((Lx_md + (Cx_md + 0.1)) * (Ly_md + (Cy_md + 0.1))) + ((Cx_md + 0.1) * (Cy_md + 0.1)))))
            BT_mds = slmd & "*(" & Lx_md & "*" & Ly_md & "*" & H1_md & "+" & Cx_md & "*" & Cy_md & "*" & H3_md & "+" & "(" & H2_md & "/" & 6 & ")*(" & Lx_md & "*" & Ly_md & "+" & "(" & Lx_md & "+" & Cx_md + 0.1 & ")*" & "(" & Ly_md & "+" & Cy_md + 0.1 & ")+" & Cx_md + 0.1 & "*" & Cy_md + 0.1 & "))"

        End Sub
    End Class

    Partial Public Class Mong_Bang
        ''' <summary>
        ''' Only fields are declared here, with no logic: sizes, heights, neck size, reinforcement
        ''' groups, then eight Decimal quantities paired with eight String formulas in the same
        ''' order as the single-footing classes.
        ''' </summary>
        Public Ten_mb As String
        Public sl_mb As Decimal
        Public slcc_mb As Decimal
        Public L_mb As Decimal
        Public B1_mb As Decimal
        Public B2_mb As Decimal
        Public h1_mb As Decimal
        Public h2_mb As Decimal
        Public h3_mb As Decimal

        Public Hcm_mb As Decimal
        Public Cx_mb As Decimal
        Public Cy_mb As Decimal

        Public slFA_cc_mb As Decimal
        Public fiFA_cc_mb As Decimal
        Public fidai_cc_mb As Decimal
        Public adaiFA_cc_mb As Decimal

        Public fiFA_de_mb As Decimal
        Public aFA_de_mb As Decimal

        Public slFA_dam_mb As Decimal
        Public fiFA_dam_mb As Decimal
        Public fidaiFA_dam_mb As Decimal
        Public adaiFA_dam_mb As Decimal

        Public dao_dat_may_mb As Decimal
        Public dao_dat_thucong_mb As Decimal
        Public dap_dat_mb As Decimal
        Public VK_lot_mb As Decimal
        Public BT_lot_mb As Decimal
        Public VK_mb As Decimal
        Public thep_mb As Decimal
        Public BT_mb As Decimal

        Public dao_dat_may_mbs As String
        Public dao_dat_thucong_mbs As String
        Public dap_dat_mbs As String
        Public VK_lot_mbs As String
        Public BT_lot_mbs As String
        Public VK_mbs As String
        Public thep_mbs As String
        Public BT_mbs As String
    End Class

End Module
