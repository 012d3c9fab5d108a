' Computes quantity take-offs for a footing type: excavation split between machine and hand work,
' backfill, lean-concrete formwork and volume, footing formwork, reinforcement weight and concrete
' volume. A Mong_Bang object is built with its dimensions and bar data, then either KL_MB overload
' fills its result fields. Each result is paired with a string field that spells out the same
' formula with the numbers filled in, for display. The two overloads differ only in how the steel
' total is chosen. Mong_Coc only stores its inputs, scaling lengths by 0.001 on construction, next
' to numeric and string result fields.
Partial Public Module mdl_class_CauKien
    Partial Public Class Mong_Bang

        ''' <summary>
        ''' Stores every argument in its matching _mb field unchanged, with no scaling or checks.
        ''' Dimensions must therefore already be in the unit that fits the fixed 0.1 and 0.2 offsets
        ''' KL_MB adds to them.
        ''' </summary>
        Public Sub New(ten_ As String, sl_ As Decimal, slcc_ As Decimal, L_ As Decimal, B1_ As Decimal, B2_ As Decimal, h1_ As Decimal, h2_ As Decimal, h3_ As Decimal, Hcm_ As Decimal, Cx_ As Decimal, Cy_ As Decimal,
                       slFA_cc_ As Decimal, fiFA_cc_ As Decimal, fidai_cc_ As Decimal, adaiFA_cc_ As Decimal, fiFA_de_ As Decimal, aFA_de_ As Decimal, slFA_dam_ As Decimal, fiFA_dam_ As Decimal, fidaiFA_dam_ As Decimal, adaiFA_dam_ As Decimal)
            Ten_mb = ten_
            sl_mb = sl_
            slcc_mb = slcc_
            L_mb = L_
            B1_mb = B1_
            B2_mb = B2_
            h1_mb = h1_
            h2_mb = h2_
            h3_mb = h3_
            Hcm_mb = Hcm_
            Cx_mb = Cx_
            Cy_mb = Cy_
            slFA_cc_mb = slFA_cc_
            fiFA_cc_mb = fiFA_cc_
            fidai_cc_mb = fidai_cc_
            adaiFA_cc_mb = adaiFA_cc_
            fiFA_de_mb = fiFA_de_
            aFA_de_mb = aFA_de_
            slFA_dam_mb = slFA_dam_
            fiFA_dam_mb = fiFA_dam_
            fidaiFA_dam_mb = fidaiFA_dam_
            adaiFA_dam_mb = adaiFA_dam_
        End Sub
        Public Sub KL_MB()
            ' Excavation depth is all the stacked heights plus 0.1, the same thickness used for
            ' the lean concrete. For example, h1=0.3, h2=0.2, h3=0 and Hcm=0.5 give 1.1.
            Dim H_mb As Double = h1_mb + h2_mb + h3_mb + Hcm_mb + 0.1
            Dim dai_day, rong_day, dai_mieng, rong_mieng As Double
            ' The pit bottom is the base plus 0.2 in each direction, so L=2 and B1=1 give a 2.2 by
            ' 1.2 bottom.
            dai_day = L_mb + 0.2
            rong_day = B1_mb + 0.2
            ' Each side slopes out 0.58 per unit of depth, and the result is rounded to two
            ' decimals. With H=1.1 this adds 1.276, giving a 3.48 by 2.48 top.
            dai_mieng = Math.Round(dai_day + 2 * H_mb * 0.58, 2)
            rong_mieng = Math.Round(rong_day + 2 * H_mb * 0.58, 2)
            ' Pit volume is the prismoidal formula H/6*(bottom area + (sum of lengths)*(sum of
            ' widths) + top area), times the footing count. 80% of it is booked as machine digging
            ' and the other 20% below as hand digging, so the two add up to the whole pit.
            dao_dat_may_mb = 0.8 * sl_mb * (H_mb / 6 * (dai_day * rong_day + (dai_day + dai_mieng) * (rong_day + rong_mieng) + dai_mieng * rong_mieng))
            ' Each ...s string repeats the formula with the current numbers so the total can be
            ' checked by eye. It must be kept in step with the numeric line above it.
            dao_dat_may_mbs = "80%*" & sl_mb & "*(" & H_mb / 6 & "*(" & dai_day & "*" & rong_day & "+(" & dai_day & "+" & dai_mieng & ")*(" & rong_day & "+" & rong_mieng & ")+" & dai_mieng & "*" & rong_mieng & "))"
            dao_dat_thucong_mb = 0.2 * sl_mb * (H_mb / 6 * (dai_day * rong_day + (dai_day + dai_mieng) * (rong_day + rong_mieng) + dai_mieng * rong_mieng))
            dao_dat_thucong_mbs = "20%*" & sl_mb & "*(" & H_mb / 6 & "*(" & dai_day & "*" & rong_day & "+(" & dai_day & "+" & dai_mieng & ")*(" & rong_day & "+" & rong_mieng & ")+" & dai_mieng & "*" & rong_mieng & "))"
            'đắp đất
            dap_dat_mb = 1 / 3 * sl_mb * (H_mb / 6 * (dai_day * rong_day + (dai_day + dai_mieng) * (rong_day + rong_mieng) + dai_mieng * rong_mieng))
            ' Backfill is taken as one third of the same pit volume, not as the pit volume minus
            ' the concrete.
            dap_dat_mbs = "1/3*" & sl_mb & "*(" & H_mb / 6 & "*(" & dai_day & "*" & rong_day & "+(" & dai_day & "+" & dai_mieng & ")*(" & rong_day & "+" & rong_mieng & ")+" & dai_mieng & "*" & rong_mieng & "))"
            'Vk lót móng
            VK_lot_mb = sl_mb * 2 * (L_mb + 0.1 + (B1_mb + 0.1)) * 0.1
            ' Lean-concrete formwork is the perimeter of an (L+0.1) by (B1+0.1) outline times a
            ' height of 0.1. For L=2 and B1=1 that is 2*(2.1+1.1)*0.1 = 0.64 per footing.
            VK_lot_mbs = sl_mb & "*2*(" & (L_mb + 0.1) & "+" & (B1_mb + 0.1) & ")*" & 0.1
            'BT lót móng
            BT_lot_mb = sl_mb * (L_mb + 0.1) * (B1_mb + 0.1) * 0.1
            ' Lean concrete uses the same outline and 0.1 thickness: 2.1*1.1*0.1 = 0.231 per
            ' footing.
            BT_lot_mbs = sl_mb & "*" & (L_mb + 0.1) & "*" & (B1_mb + 0.1) & "*" & 0.1
            'Vk móng
            VK_mb = (sl_mb * 2 * (L_mb + B1_mb)) * h1_mb + (slcc_mb * sl_mb * 2 * (Cx_mb + Cy_mb)) * Hcm_mb
            VK_mbs = (sl_mb * 2) & "*(" & L_mb & "+" & B1_mb & ")*" & h1_mb & "+" & slcc_mb * sl_mb & "*" & 2 & "*(" & Cx_mb & "+" & Cy_mb & ")*" & Hcm_mb
            'Thép
            Dim thep_mb1, thep_mb2, thep_mb3, thep_mb4, thep_mb5 As Decimal
            ' Neck bars are counted once per neck (sl_mb*slcc_mb), with a length of all the
            ' heights plus 0.3 plus 0.3*fiFA_cc_mb. The base-mesh call passes the same diameter
            ' and spacing for both directions.
            thep_mb1 = TrongLuong_ThepChinh(sl_mb * slcc_mb, 0.3 + h1_mb + h2_mb + h3_mb + Hcm_mb + 0.3 * fiFA_cc_mb, slFA_cc_mb, fiFA_cc_mb) 'thep coc
            thep_mb2 = TrongLuong_ThepDai(sl_mb * slcc_mb, Hcm_mb, Cx_mb, Cy_mb, fidai_cc_mb, adaiFA_cc_mb) 'thep cot
            thep_mb3 = TrongLuong_ThepLuoi(sl_mb, L_mb, B1_mb, fiFA_de_mb, fiFA_de_mb, aFA_de_mb, aFA_de_mb) 'thep de
            ' The last two calls use L_mb as the length of the slFA_dam_mb bars and as the run for
            ' ties sized B2_mb by h1+h2+h3.
            thep_mb4 = TrongLuong_ThepChinh(sl_mb, L_mb, slFA_dam_mb, fiFA_dam_mb)
            thep_mb5 = TrongLuong_ThepDai(sl_mb, L_mb, B2_mb, h1_mb + h2_mb + h3_mb, fidaiFA_dam_mb, adaiFA_dam_mb)
            ' The steel total is the plain sum of the five parts, and the string lists the parts
            ' in the same order.
            thep_mb = thep_mb1 + thep_mb2 + thep_mb3 + thep_mb4 + thep_mb5
            thep_mbs = "Thép cổ cột và thép đế móng: " & thep_mb1 & "+" & thep_mb2 & "+" & thep_mb3 & "+" & thep_mb4 & "+" & thep_mb5
            'BT móng
            BT_mb = (sl_mb * L_mb * B1_mb * h1_mb + sl_mb * slcc_mb * Cx_mb * Cy_mb * Hcm_mb) + sl_mb * (h2_mb / 6 * (L_mb * B1_mb + (L_mb + (Cx_mb + 0.1)) * (B1_mb + (Cy_mb + 0.1)) + (Cx_mb + 0.1) * (Cy_mb + 0.1)))
            ' Concrete is the base slab L*B1*h1, plus every neck Cx*Cy*Hcm, plus a prismoidal
            ' frustum of height h2 rising from L by B1 to a (Cx+0.1) by (Cy+0.1) top. h3 adds no
            ' concrete.
            BT_mbs = sl_mb & "*" & L_mb & "*" & B1_mb & "*" & h1_mb & "+" & sl_mb * slcc_mb & "*" & Cx_mb & "*" & Cy_mb & "*" & Hcm_mb & "+" & sl_mb & "*((" & h2_mb & "/" & 6 & ")*(" & L_mb & "*" & B1_mb & "+(" & L_mb & "+" & Cx_mb + 0.1 & ")*(" & B1_mb & "+" & Cy_mb + 0.1 & ")+" & Cx_mb + 0.1 & "*" & Cy_mb + 0.1 & "))"
        End Sub

        ''' <summary>
        ''' Repeats the parameterless KL_MB step for step, except that LuaChon decides where thep_mb
        ''' comes from. All five steel parts are still computed even when they are not used.
        ''' </summary>
        Public Function KL_MB(LuaChon As Integer, Trong_luong As Decimal, Ham_luong As Decimal)
            Dim H_mb As Double = h1_mb + h2_mb + h3_mb + Hcm_mb + 0.1
            Dim dai_day, rong_day, dai_mieng, rong_mieng As Double
            dai_day = L_mb + 0.2
            rong_day = B1_mb + 0.2
            dai_mieng = Math.Round(dai_day + 2 * H_mb * 0.58, 2)
            rong_mieng = Math.Round(rong_day + 2 * H_mb * 0.58, 2)
            dao_dat_may_mb = 0.8 * sl_mb * (H_mb / 6 * (dai_day * rong_day + (dai_day + dai_mieng) * (rong_day + rong_mieng) + dai_mieng * rong_mieng))
            dao_dat_may_mbs = "80%*" & sl_mb & "*(" & H_mb / 6 & "*(" & dai_day & "*" & rong_day & "+(" & dai_day & "+" & dai_mieng & ")*(" & rong_day & "+" & rong_mieng & ")+" & dai_mieng & "*" & rong_mieng & "))"
            dao_dat_thucong_mb = 0.2 * sl_mb * (H_mb / 6 * (dai_day * rong_day + (dai_day + dai_mieng) * (rong_day + rong_mieng) + dai_mieng * rong_mieng))
            dao_dat_thucong_mbs = "20%*" & sl_mb & "*(" & H_mb / 6 & "*(" & dai_day & "*" & rong_day & "+(" & dai_day & "+" & dai_mieng & ")*(" & rong_day & "+" & rong_mieng & ")+" & dai_mieng & "*" & rong_mieng & "))"
            'đắp đất
            dap_dat_mb = 1 / 3 * sl_mb * (H_mb / 6 * (dai_day * rong_day + (dai_day + dai_mieng) * (rong_day + rong_mieng) + dai_mieng * rong_mieng))
            dap_dat_mbs = "1/3*" & sl_mb & "*(" & H_mb / 6 & "*(" & dai_day & "*" & rong_day & "+(" & dai_day & "+" & dai_mieng & ")*(" & rong_day & "+" & rong_mieng & ")+" & dai_mieng & "*" & rong_mieng & "))"
            'Vk lót móng
            VK_lot_mb = sl_mb * 2 * (L_mb + 0.1 + (B1_mb + 0.1)) * 0.1
            VK_lot_mbs = sl_mb & "*2*(" & (L_mb + 0.1) & "+" & (B1_mb + 0.1) & ")*" & 0.1
            'BT lót móng
            BT_lot_mb = sl_mb * (L_mb + 0.1) * (B1_mb + 0.1) * 0.1
            BT_lot_mbs = sl_mb & "*" & (L_mb + 0.1) & "*" & (B1_mb + 0.1) & "*" & 0.1
            'Vk móng
            VK_mb = (sl_mb * 2 * (L_mb + B1_mb)) * h1_mb + (slcc_mb * sl_mb * 2 * (Cx_mb + Cy_mb)) * Hcm_mb
            VK_mbs = (sl_mb * 2) & "*(" & L_mb & "+" & B1_mb & ")*" & h1_mb & "+" & slcc_mb * sl_mb & "*" & 2 & "*(" & Cx_mb & "+" & Cy_mb & ")*" & Hcm_mb
            'Thép
            Dim thep_mb1, thep_mb2, thep_mb3, thep_mb4, thep_mb5 As Decimal
            thep_mb1 = TrongLuong_ThepChinh(sl_mb * slcc_mb, 0.3 + h1_mb + h2_mb + h3_mb + Hcm_mb + 0.3 * fiFA_cc_mb, slFA_cc_mb, fiFA_cc_mb) 'thep coc
            thep_mb2 = TrongLuong_ThepDai(sl_mb * slcc_mb, Hcm_mb, Cx_mb, Cy_mb, fidai_cc_mb, adaiFA_cc_mb) 'thep cot
            thep_mb3 = TrongLuong_ThepLuoi(sl_mb, L_mb, B1_mb, fiFA_de_mb, fiFA_de_mb, aFA_de_mb, aFA_de_mb) 'thep de
            thep_mb4 = TrongLuong_ThepChinh(sl_mb, L_mb, slFA_dam_mb, fiFA_dam_mb)
            thep_mb5 = TrongLuong_ThepDai(sl_mb, L_mb, B2_mb, h1_mb + h2_mb + h3_mb, fidaiFA_dam_mb, adaiFA_dam_mb)
            ' A value of 1 sums the computed parts, 2 takes Trong_luong as the total and 3 takes
            ' Ham_luong. Any other value leaves thep_mb and thep_mbs holding what they held before
            ' the call.
            If LuaChon = 1 Then
                thep_mb = thep_mb1 + thep_mb2 + thep_mb3 + thep_mb4 + thep_mb5
                thep_mbs = "Thép cổ cột và thép đế móng: " & thep_mb1 & "+" & thep_mb2 & "+" & thep_mb3 & "+" & thep_mb4 & "+" & thep_mb5
            ElseIf LuaChon = 2 Then
                thep_mb = Trong_luong
                thep_mbs = "Thép cổ cột và thép đế móng: " & Trong_luong
            ElseIf LuaChon = 3 Then
                thep_mb = Ham_luong
                thep_mbs = "Thép cổ cột và thép đế móng: " & Ham_luong
            End If
            'BT móng
            BT_mb = (sl_mb * L_mb * B1_mb * h1_mb + sl_mb * slcc_mb * Cx_mb * Cy_mb * Hcm_mb) + sl_mb * (h2_mb / 6 * (L_mb * B1_mb + (L_mb + (Cx_mb + 0.1)) * (B1_mb + (Cy_mb + 0.1)) + (Cx_mb + 0.1) * (Cy_mb + 0.1)))
            BT_mbs = sl_mb & "*" & L_mb & "*" & B1_mb & "*" & h1_mb & "+" & sl_mb * slcc_mb & "*" & Cx_mb & "*" & Cy_mb & "*" & Hcm_mb & "+" & sl_mb & "*((" & h2_mb & "/" & 6 & ")*(" & L_mb & "*" & B1_mb & "+(" & L_mb & "+" & Cx_mb + 0.1 & ")*(" & B1_mb & "+" & Cy_mb + 0.1 & ")+" & Cx_mb + 0.1 & "*" & Cy_mb + 0.1 & "))"
        End Function

    End Class

    Partial Public Class Mong_Coc
        ''' <summary>
        ''' These are the inputs of the second footing kind. Lengths are stored after scaling by
        ''' 0.001, while slmc, so_luong_coc, thep and So_canh are kept as given.
        ''' </summary>
        Public Ten_mc As String, slmc As Double, so_luong_coc As Double, dai_coc As Double, Lx_mc As Double, Ly_mc As Double, H_mc As Double, Hcm_mc As Double, Cx_mc As Double, Cy_mc As Double, thep As Double, So_canh As Double, vx As Double, vy As Double
        ''' <summary>
        ''' These are the numeric results, each paired by name with a string field on the next line
        ''' meant to hold its written formula.
        ''' </summary>
        Public dao_dat_may_mc As Double, dao_dat_thucong_mc As Double, dap_dat_mc As Double, VK_lot_mc As Double, BT_lot_mc As Double, VK_mc As Double, thep_mc As Double, BT_mc As Double, KL_coc As Double
        Public dao_dat_may_mcs As String, dao_dat_thucong_mcs As String, dap_dat_mcs As String, VK_lot_mcs As String, BT_lot_mcs As String, VK_mcs As String, thep_mcs As String, BT_mcs As String, KL_cocs As String

        Public Sub New(ten_ As String, sl_ As Double, so_luong_ As Double, dai_ As Double, Lx_ As Double, Ly_ As Double, H_ As Double, Hcm_ As Double, Cx_ As Double, Cy_ As Double, thep_ As Double, So_canh_ As Double, vx_ As Double, vy_ As Double)
            Ten_mc = ten_
            slmc = sl_
            so_luong_coc = so_luong_
            ' Each length is multiplied by 0.001 and rounded to two decimals, so 1234 is stored as
            ' 1.23. Lx, Ly, H, Hcm, Cx, Cy, vx and vy are treated the same way.
            dai_coc = Math.Round(dai_ * 0.001, 2)
            Lx_mc = Math.Round(Lx_ * 0.001, 2)
            Ly_mc = Math.Round(Ly_ * 0.001, 2)
            H_mc = Math.Round(H_ * 0.001, 2)
            Hcm_mc = Math.Round(Hcm_ * 0.001, 2)
            Cx_mc = Math.Round(Cx_ * 0.001, 2)
            Cy_mc = Math.Round(Cy_ * 0.001, 2)
            thep = thep_
            So_canh = So_canh_
            vx = Math.Round(vx_ * 0.001, 2)
            vy = Math.Round(vy_ * 0.001, 2)
        End Sub
    End Class
End Module
