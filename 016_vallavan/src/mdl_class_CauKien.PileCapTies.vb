' Computes construction quantities for three element types, each as a numeric value paired with a
' text field that spells out the same arithmetic with the numbers filled in. Mong_Coc.KL_MC reads
' dimensions and counts held on the Mong_Coc instance and writes its results straight back into
' that instance's fields. Giang_mong takes its dimensions through the constructor, rounded to two
' places. KL_GIANG must then be called to fill the result fields, which stay zero or Nothing until
' that call. Nuoc_Tuhoai_Ham only stores its constructor arguments, and its constructor sets none
' of its result fields.
Partial Public Module mdl_class_CauKien
    Partial Public Class Mong_Coc
        Sub KL_MC()
            Dim f As String = "0.00"
            ' H, Bh and It are rounded to two places first, so the numeric results and the text
            ' expressions built from the same variables show identical figures.
            Dim H As Double = Math.Round(H_mc + 0.1 + Hcm_mc, 2)
            Dim Bh As Double = Math.Round(Lx_mc + 0.2, 2)
            Dim It As Double = Math.Round(Ly_mc + 0.2, 2)
            ' Bd and Ld widen the base by H*0.58 on each side. With H_mc=1.0, Hcm_mc=0.5 and
            ' Lx_mc=2, H=1.6 and Bh=2.2, so Bd=2.2+1.856, which rounds to 4.06.
            Dim Bd As Double = Math.Round(Bh + 2 * H * 0.58, 2)
            Dim Ld As Double = Math.Round(It + 2 * H * 0.58, 2)
            ' Prismoidal volume H/6*(bottom area + 4*middle area + top area), where
            ' (Bh+Bd)*(It+Ld) equals four times the middle section. Continuing the example with
            ' Ly_mc=2 and slmc=1 gives 1.6/6*(4.84+39.1876+16.4836)≈16.14. This 80% share is
            ' therefore ≈12.91, the 20% share below ≈3.23 and the one-third share ≈5.38.
            dao_dat_may_mc = 0.8 * slmc * (H / 6 * (Bh * It + (Bh + Bd) * (It + Ld) + Bd * Ld))
            ' Doubles are joined with default string conversion, so only Lx_mc and Ly_mc, passed
            ' through f in the branches below, get a fixed two-decimal format.
            dao_dat_may_mcs = "80%*" & slmc & "*(" & H & "/" & 6 & "*(" & Bh & "*" & It & "+(" & Bh & "+" & Bd & ")*(" & It & "+" & Ld & ")+" & Bd & "*" & Ld & "))"
            dao_dat_thucong_mc = 0.2 * slmc * (H / 6 * (Bh * It + (Bh + Bd) * (It + Ld) + Bd * Ld))
            dao_dat_thucong_mcs = "20%*" & slmc & "*(" & H & "/" & 6 & "*(" & Bh & "*" & It & "+(" & Bh & "+" & Bd & ")*(" & It & "+" & Ld & ")+" & Bd & "*" & Ld & "))"
            dap_dat_mc = 1 / 3 * slmc * (H / 6 * (Bh * It + (Bh + Bd) * (It + Ld) + Bd * Ld))
            dap_dat_mcs = "1/3*" & slmc & "*(" & H & "/" & 6 & "*(" & Bh & "*" & It & "+(" & Bh & "+" & Bd & ")*(" & It & "+" & Ld & ")+" & Bd & "*" & Ld & "))"
            ' Both lean-layer quantities use a footprint 0.1 larger than Lx_mc and Ly_mc, rounded
            ' to two places. The first is that footprint's perimeter times 0.1 and the second its
            ' area times 0.1.
            VK_lot_mc = slmc * 2 * (Math.Round(Lx_mc + 0.1, 2) + Math.Round(Ly_mc + 0.1, 2)) * 0.1
            VK_lot_mcs = slmc & "*2*(" & Math.Round(Lx_mc + 0.1, 2) & "+" & Math.Round(Ly_mc + 0.1, 2) & ")*" & 0.1
            BT_lot_mc = slmc * Math.Round(Lx_mc + 0.1, 2) * Math.Round(Ly_mc + 0.1, 2) * 0.1
            BT_lot_mcs = slmc & "*" & Math.Round(Lx_mc + 0.1, 2) & "*" & Math.Round(Ly_mc + 0.1, 2) & "*" & 0.1
            thep_mc = slmc * thep
            thep_mcs = "Thép cổ cột và thép đế móng: " & slmc & "*" & thep
            ' So_canh selects the plan shape, where 1 is the full Lx_mc by Ly_mc rectangle. Any
            ' value other than 1, 2 or 3 leaves VK_mc, BT_mc and their text fields as they were.
            If So_canh = 1 Then
                VK_mc = slmc * (2 * (Lx_mc + Ly_mc) * H_mc + 2 * (Cx_mc + Cy_mc) * Hcm_mc)
                VK_mcs = slmc & "*(" & 2 & "*(" & Lx_mc.ToString(f) & "+" & Ly_mc.ToString(f) & ")*" & H_mc & "+" & 2 & "*(" & Cx_mc & "+" & Cy_mc & ")*" & Hcm_mc & ")"
                BT_mc = slmc * (Lx_mc * Ly_mc * H_mc + Cx_mc * Cy_mc * Hcm_mc)
                BT_mcs = slmc & "*(" & Lx_mc.ToString(f) & "*" & Ly_mc.ToString(f) & "*" & H_mc & "+" & Cx_mc & "*" & Cy_mc & "*" & Hcm_mc & ")"
            ElseIf So_canh = 2 Then
                ' One corner is cut by a triangle with legs vx and vy, so the perimeter swaps
                ' vx+vy for the hypotenuse and the area loses 0.5*vx*vy. With Lx_mc=2, Ly_mc=1.5,
                ' vx=0.3 and vy=0.4, the perimeter is 2+1.5+1.7+1.1+0.5=6.8 and the area is
                ' 3-0.06=2.94.
                VK_mc = slmc * ((Lx_mc + Ly_mc + Lx_mc - vx + Ly_mc - vy + Math.Round(Math.Sqrt(vx ^ 2 + vy ^ 2), 2)) * H_mc + 2 * (Cx_mc + Cy_mc) * Hcm_mc)
                VK_mcs = slmc & "*((" & Lx_mc.ToString(f) & "+" & Ly_mc.ToString(f) & "+" & Math.Round(Lx_mc - vx, 2) & "+" & Math.Round(Ly_mc - vy, 2) & "+" & Math.Round(Math.Sqrt(vx ^ 2 + vy ^ 2), 2) & ")*" & H_mc & "+" & 2 & "*(" & Cx_mc & "+" & Cy_mc & ")*" & Hcm_mc & ")"
                BT_mc = slmc * ((Lx_mc * Ly_mc - 0.5 * vx * vy) * H_mc + Cx_mc * Cy_mc * Hcm_mc)
                BT_mcs = slmc & "*((" & Lx_mc.ToString(f) & "*" & Ly_mc.ToString(f) & "-" & Math.Round(0.5 * vx * vy, 4) & ")*" & H_mc & "+" & Cx_mc & "*" & Cy_mc & "*" & Hcm_mc & ")"
            ElseIf So_canh = 3 Then
                ' Two such corners are cut, so the leg removal and the hypotenuse are both doubled
                ' and the area loses vx*vy.
                VK_mc = slmc * ((2 * (Lx_mc + Ly_mc) - 2 * (vx + vy) + 2 * Math.Round(Math.Sqrt(vx * vx + vy * vy), 2)) * H_mc + 2 * (Cx_mc + Cy_mc) * Hcm_mc)
                VK_mcs = slmc & "*((" & 2 & "*(" & Lx_mc.ToString(f) & "+" & Ly_mc.ToString(f) & ")-" & 2 & "*(" & vx & "+" & vy & ")+" & 2 & "*" & Math.Round(Math.Sqrt(vx * vx + vy * vy), 2) & ")*" & H_mc & "+" & 2 & "*(" & Cx_mc & "+" & Cy_mc & ")*" & Hcm_mc & ")"
                BT_mc = slmc * ((Lx_mc * Ly_mc - vx * vy) * H_mc + Cx_mc * Cy_mc * Hcm_mc)
                BT_mcs = slmc & "*((" & Lx_mc.ToString(f) & "*" & Ly_mc.ToString(f) & "-" & Math.Round(vx * vy, 4) & ")*" & H_mc & "+" & Cx_mc & "*" & Cy_mc & "*" & Hcm_mc & ")"
            End If
            ' Computed on every call, whatever So_canh holds.
            KL_coc = slmc * so_luong_coc * dai_coc
            KL_cocs = slmc & "*" & so_luong_coc & "*" & dai_coc
        End Sub
    End Class
    ''' <summary>
    ''' Holds one run of members described by a count SL, a length L and section sizes, with results
    ''' produced in two width variants.
    ''' </summary>
    Public Class Giang_mong
        Public Ten As String
        Public SL As Decimal
        Public L As Decimal
        Public H1 As Decimal
        Public B As Decimal
        Public H2 As Decimal
        Public B1 As Decimal
        Public B2 As Decimal
        Public THEP_G As Decimal
        Public LOAI_GIANG As Decimal
        Public GDAO_M As Decimal
        Public GDAO_TC As Decimal
        Public GDAP As Decimal
        Public GVK_LOT As Decimal
        Public GBT_LOT As Decimal
        Public DAO_M As Decimal
        Public DAO_TC As Decimal
        Public DAP As Decimal
        Public VK_LOT As Decimal
        Public BT_LOT As Decimal
        Public XAY As Decimal
        Public VK As Decimal
        Public THEP As Decimal
        Public BETONG As Decimal

        Public GDAO_Ms As String
        Public GDAO_TCs As String
        Public GDAPs As String
        Public GVK_LOTs As String
        Public GBT_LOTs As String
        Public DAO_Ms As String
        Public DAO_TCs As String
        Public DAPs As String
        Public VK_LOTs As String
        Public BT_LOTs As String
        Public XAYs As String
        Public VKs As String
        Public THEPs As String
        Public BETONGs As String
        ''' <summary>
        ''' Every dimension and the steel value are rounded to two places. Math.Round on Decimal
        ''' uses round-half-to-even by default, so 1.125 becomes 1.12. SL and LOAI_GIANG are stored
        ''' as given.
        ''' </summary>
        Sub New(ByVal Ten_ As String, ByVal SL_ As Decimal, ByVal L_ As Decimal, ByVal H1_ As Decimal, ByVal B_ As Decimal, ByVal H2_ As Decimal, ByVal B1_ As Decimal, ByVal B2_ As Decimal, ByVal THEP_G_ As Decimal, ByVal LOAI_GIANG_ As Decimal)
            '1. Tên, 2. SL 3. L 4. H1 5. B 6. H2 7. B1 8. B2
            Ten = Ten_
            SL = SL_
            L = Math.Round(L_, 2)
            H1 = Math.Round(H1_, 2)
            B = Math.Round(B_, 2)
            H2 = Math.Round(H2_, 2)
            B1 = Math.Round(B1_, 2)
            B2 = Math.Round(B2_, 2)
            THEP_G = Math.Round(THEP_G_, 2)
            LOAI_GIANG = LOAI_GIANG_
        End Sub
        Sub KL_GIANG()
            ' Both width variants are computed on each call, and LOAI_GIANG is not read. Depth is
            ' H1+H2+0.1 and the G-prefixed set uses width B+0.2. The dug volumes are scaled by 1.3
            ' and split 80/20, while GDAP is not scaled. Decimal times a Double literal is
            ' evaluated as Double and converted back on assignment. For SL=1, L=5, H1=0.3, H2=0.4
            ' and B=0.2, the result is 0.8*5*0.8*0.4*1.3=1.664.
            GDAO_M = 0.8 * SL * L * (H1 + H2 + 0.1) * (B + 0.2) * 1.3
            GDAO_TC = 0.2 * SL * L * (H1 + H2 + 0.1) * (B + 0.2) * 1.3
            GDAP = SL * L * (H1 + H2 + 0.1) * (B + 0.2)
            GVK_LOT = SL * 2 * (L + (B + 0.2)) * 0.1
            GBT_LOT = SL * L * (B + 0.2) * 0.1
            ' Rounding the sums to two places keeps Double noise, introduced when 0.1 is added to
            ' Decimal values, out of the text.
            GDAO_Ms = "80%*" & SL & "*" & L & "*" & Math.Round(H1 + H2 + 0.1, 2) & "*" & Math.Round(B + 0.2, 2) & "*" & 1.3
            GDAO_TCs = "20%*" & SL & "*" & L & "*" & Math.Round(H1 + H2 + 0.1, 2) & "*" & Math.Round(B + 0.2, 2) & "*" & 1.3
            GDAPs = SL & "*" & L & "*" & Math.Round(H1 + H2 + 0.1, 2) & "*" & Math.Round(B + 0.2, 2)
            GVK_LOTs = SL & "*" & 2 & "*(" & L & "+" & Math.Round(B + 0.2, 2) & ")*" & 0.1
            GBT_LOTs = SL & "*" & L & "*" & Math.Round(B + 0.2, 2) & "*" & 0.1
            ' The unprefixed set widens to B1+B+B2 plus 0.1 on each side. With B=0.2 and
            ' B1=B2=0.11, the width is 0.62.
            DAO_M = 0.8 * SL * L * (H1 + H2 + 0.1) * (0.1 + B1 + B + B2 + 0.1) * 1.3
            DAO_TC = 0.2 * SL * L * (H1 + H2 + 0.1) * (0.1 + B1 + B + B2 + 0.1) * 1.3
            DAP = SL * L * (H1 + H2 + 0.1) * (0.1 + B1 + B + B2 + 0.1)
            VK_LOT = SL * 2 * (L + (0.1 + B1 + B + B2 + 0.1)) * 0.1
            BT_LOT = SL * L * (0.1 + B1 + B + B2 + 0.1) * 0.1
            DAO_Ms = "80%*" & SL & "*" & L & "*" & Math.Round(H1 + H2 + 0.1, 2) & "*" & Math.Round(0.1 + B1 + B + B2 + 0.1, 2) & "*" & 1.3
            DAO_TCs = "20%*" & SL & "*" & L & "*" & Math.Round(H1 + H2 + 0.1, 2) & "*" & Math.Round(0.1 + B1 + B + B2 + 0.1, 2) & "*" & 1.3
            DAPs = SL & "*" & L & "*" & Math.Round(H1 + H2 + 0.1, 2) & "*" & Math.Round(0.1 + B1 + B + B2 + 0.1, 2)
            VK_LOTs = SL & "*" & 2 & "*(" & L & "+" & Math.Round(0.1 + B1 + B + B2 + 0.1, 2) & ")*" & 0.1
            BT_LOTs = SL & "*" & L & "*" & Math.Round(0.1 + B1 + B + B2 + 0.1, 2) & "*" & 0.1
            ' XAY spans the full width B1+B+B2 over height H2, while VK and BETONG use only B and
            ' height H1.
            XAY = SL * L * (B1 + B + B2) * H2
            VK = SL * 2 * (L + B) * H1
            THEP = THEP_G
            BETONG = SL * L * B * H1
            XAYs = SL & "*" & L & "*" & Math.Round(B1 + B + B2, 2) & "*" & H2
            VKs = SL & "*" & 2 & "*(" & L & "+" & B & ")*" & H1
            ' THEPs holds the steel value itself as text rather than an expression.
            THEPs = THEP_G
            BETONGs = SL & "*" & L & "*" & B & "*" & H1
        End Sub
    End Class
    Partial Public Class Nuoc_Tuhoai_Ham
        ''' <summary>
        ''' Inputs fall into three groups by suffix, _n, _h and _ham, each with a count and sizes.
        ''' The result fields below repeat that grouping, with a string twin for each value.
        ''' </summary>
        Public sl_n As Decimal
        Public L_n As Decimal
        Public B_n As Decimal
        Public H_n As Decimal
        Public H_btb As Decimal
        Public H_btd As Decimal
        Public sl_h As Decimal
        Public L_h As Decimal
        Public B_h As Decimal
        Public H_h As Decimal
        Public SoLuongTang_ham As Decimal
        Public L_ham As Decimal
        Public B_ham As Decimal
        Public H_ham As Decimal
        Public Dao_dat_n As Decimal
        Public Dap_dat_n As Decimal
        Public vk_lot_n As Decimal
        Public bt_lot_n As Decimal
        Public bt_day_n As Decimal
        Public xay_n As Decimal
        Public trat_n As Decimal
        Public tam_dan_n As Decimal
        Public Dao_dat_h As Decimal
        Public Dap_dat_h As Decimal
        Public vk_lot_h As Decimal
        Public bt_lot_h As Decimal
        Public bt_day_h As Decimal
        Public xay_h As Decimal
        Public trat_h As Decimal
        Public tam_dan_h As Decimal
        Public vk_ham As Decimal
        Public thep_ham As Decimal
        Public bt_ham As Decimal
        Public chong_tham_ham As Decimal
        Public trat_ham As Decimal
        Public Dao_dat_ns As String
        Public Dap_dat_ns As String
        Public vk_lot_ns As String
        Public bt_lot_ns As String
        Public bt_day_ns As String
        Public xay_ns As String
        Public trat_ns As String
        Public tam_dan_ns As String
        Public Dao_dat_hs As String
        Public Dap_dat_hs As String
        Public vk_lot_hs As String
        Public bt_lot_hs As String
        Public bt_day_hs As String
        Public xay_hs As String
        Public trat_hs As String
        Public tam_dan_hs As String
        Public vk_hams As String
        Public thep_hams As String
        Public bt_hams As String
        Public chong_tham_hams As String
        Public trat_hams As String
        ''' <summary>
        ''' Arguments are stored unrounded, unlike in Giang_mong, and no result field is filled
        ''' here.
        ''' </summary>
        Sub New(ByVal sl_n_ As Decimal, ByVal L_n_ As Decimal, ByVal B_n_ As Decimal, ByVal H_n_ As Decimal, ByVal H_btb_ As Decimal, ByVal H_btd_ As Decimal, ByVal sl_h_ As Decimal, ByVal L_h_ As Decimal, ByVal B_h_ As Decimal, ByVal H_h_ As Decimal,
                    ByVal SoLuongTang_ham_ As Decimal, ByVal L_ham_ As Decimal, ByVal B_ham_ As Decimal, ByVal H_ham_ As Decimal)
            sl_n = sl_n_
            L_n = L_n_
            B_n = B_n_
            H_n = H_n_
            H_btb = H_btb_
            H_btd = H_btd_
            sl_h = sl_h_
            L_h = L_h_
            B_h = B_h_
            H_h = H_h_
            SoLuongTang_ham = SoLuongTang_ham_
            L_ham = L_ham_
            B_ham = B_ham_
            H_ham = H_ham_
        End Sub
    End Class

End Module
