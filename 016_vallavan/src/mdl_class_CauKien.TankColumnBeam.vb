' Works out construction quantities from dimensions held in public fields: box volumes scaled by
' counts, perimeter-times-height areas and cross-section volumes. Each result is stored as a
' Decimal plus a string that spells out the same arithmetic with the actual numbers. Each class is
' filled first (Cot and dam through their constructors, the tank class through its other partial
' parts), then its KL method is called, which overwrites the result fields for callers to read
' afterward. Columns and beams both pass counts, lengths, diameters and spacing to the shared
' TrongLuong_ThepChinh and TrongLuong_ThepDai helpers and add up what they return.
Imports Microsoft.Office.Interop
Partial Public Module mdl_class_CauKien


    Partial Public Class Nuoc_Tuhoai_Ham

        Public Sub KL_NUOC_TUHOAI_HAM()
            ' The 1.3 factor scales the plain box volume sl_n*L_n*B_n*H_n, and the next line takes
            ' a third of that same figure. Example: sl_n=1, L_n=2, B_n=1.5, H_n=1 gives 3.9 and
            ' 1.3.
            Dao_dat_n = 1.3 * sl_n * L_n * B_n * H_n
            Dap_dat_n = 1.3 * sl_n * L_n * B_n * H_n / 3
            ' This is the perimeter of a footprint widened by 0.1 each way, times 0.1. Example:
            ' sl_n=1, L_n=2, B_n=1.5 gives 2*(2.1+1.6)*0.1 = 0.74.
            vk_lot_n = sl_n * 2 * (L_n + 0.1 + (B_n + 0.1)) * 0.1
            bt_lot_n = sl_n * (L_n + 0.1) * (B_n + 0.1) * 0.1
            bt_day_n = sl_n * L_n * B_n * H_btb
            ' Both wall figures start from the plain perimeter 2*(L_n+B_n) times H_n; xay_n
            ' multiplies it by 0.22 and trat_n by 2, so for the same inputs trat_n is always
            ' 2/0.22 times xay_n.
            xay_n = sl_n * 2 * (L_n + B_n) * H_n * 0.22
            trat_n = sl_n * 2 * (L_n + B_n) * H_n * 2
            tam_dan_n = sl_n * L_n * B_n * H_btd
            ' The h set repeats the n formulas with sl_h moved to the front, which gives the same
            ' product.
            Dao_dat_h = sl_h * 1.3 * L_h * B_h * H_h
            Dap_dat_h = sl_h * (1.3 * L_h * B_h * H_h) / 3
            vk_lot_h = sl_h * 2 * (L_h + 0.1 + (B_h + 0.1)) * 0.1
            bt_lot_h = sl_h * (L_h + 0.1) * (B_h + 0.1) * 0.1
            bt_day_h = sl_h * L_h * B_h * H_btb
            ' Unlike the n set, the h walls use 3*(L_h+B_h), and the h formula strings below print
            ' the same 3.
            xay_h = sl_h * 3 * (L_h + B_h) * H_h * 0.22
            trat_h = sl_h * 3 * (L_h + B_h) * H_h * 2
            ' This is multiplied by sl_h, and tam_dan_hs prints sl_h the same way.
            tam_dan_h = sl_h * L_h * B_h * H_btd
            ' These locals share names with fields, so inside this Sub the bare names mean the
            ' locals and Me. is required to write the fields; without Me. the fields would stay
            ' unchanged.
            Dim vk_ham, thep_ham, bt_ham As Decimal
            ' The three locals start at 0 as Decimal defaults, and whatever they hold after this
            ' call is what gets copied to the fields.
            Tinh_VK_THEP_BT_Ham(SoLuongTang_ham, L_ham, B_ham, H_ham, vk_ham, thep_ham, bt_ham)
            Me.vk_ham = vk_ham
            Me.thep_ham = thep_ham
            Me.bt_ham = bt_ham
            ' chong_tham_ham reuses vk_ham unchanged and trat_ham is half of it, so both follow
            ' only the helper's first output.
            chong_tham_ham = vk_ham
            Me.trat_ham = vk_ham / 2

            'Cong thuc tong quat
            'Dao dat
            Dao_dat_ns = 1.3 & "*" & sl_n & "*" & L_n & "*" & B_n & "*" & H_n
            ' VB evaluates arithmetic before &, so 1.3 * sl_n becomes one number in the text. With
            ' sl_n=2 this prints "(2.6*L*B*H)/3", while Dao_dat_ns prints 1.3 and sl_n separately.
            Dap_dat_ns = "(" & 1.3 * sl_n & "*" & L_n & "*" & B_n & "*" & H_n & ")" & "/" & 3
            'vk lot
            vk_lot_ns = sl_n & "*" & "2" & "*" & "(" & L_n + 0.1 & "+" & B_n + 0.1 & ")" & "*" & 0.1
            'bt lot
            bt_lot_ns = sl_n & "*" & L_n + 0.1 & "*" & B_n + 0.1 & "*" & 0.1
            'bt day
            bt_day_ns = sl_n & "*" & L_n & "*" & B_n & "*" & H_btb
            'xay
            xay_ns = sl_n & "*" & 2 & "*" & "(" & L_n & "+" & B_n & ")" & "*" & H_n & "*" & 0.22
            'trat
            trat_ns = sl_n & "*" & 2 & "*" & "(" & L_n & "+" & B_n & ")" & "*" & H_n & "*" & 2
            'tam dan
            tam_dan_ns = sl_n & "*" & L_n & "*" & B_n & "*" & H_btd
            '===============================================================
            'Dao dat
            Dao_dat_hs = sl_h & "*" & 1.3 & "*" & L_h & "*" & B_h & "*" & H_h
            ' Unlike Dap_dat_ns, this text has no parentheses and keeps 1.3 as its own factor;
            ' read left to right, it still evaluates to Dap_dat_h.
            Dap_dat_hs = sl_h & "*" & 1.3 & "*" & L_h & "*" & B_h & "*" & H_h & "/" & 3
            'vk lot
            vk_lot_hs = sl_h & "*" & "2" & "*" & "(" & L_h + 0.1 & "+" & B_h + 0.1 & ")" & "*" & 0.1
            'bt lot
            bt_lot_hs = sl_h & "*" & L_h + 0.1 & "*" & B_h + 0.1 & "*" & 0.1
            'bt day
            bt_day_hs = sl_h & "*" & L_h & "*" & B_h & "*" & H_btb
            'xay
            xay_hs = sl_h & "*" & 3 & "*" & "(" & L_h & "+" & B_h & ")" & "*" & H_h & "*" & 0.22
            'trat
            trat_hs = sl_h & "*" & 3 & "*" & "(" & L_h & "+" & B_h & ")" & "*" & H_h & "*" & 2
            'tam dan
            tam_dan_hs = sl_h & "*" & L_h & "*" & B_h & "*" & H_btd
            'HAM
            vk_hams = vk_ham
            ' These string fields receive the computed numbers converted to text rather than a
            ' formula, so they show results only.
            thep_hams = thep_ham
            bt_hams = bt_ham
            chong_tham_hams = vk_ham
            trat_hams = vk_ham / 2
        End Sub

    End Class
    ''' <summary>
    ''' Column quantities: the constructor stores dimensions and bar data, and a KL_COT overload
    ''' fills the Decimal results and their formula strings.
    ''' </summary>
    Public Class Cot
        Public ten_cot As String, Soluong_cot, H_cot, X_cot, Y_cot As Decimal, SL_Fa_cot, Phi_Fa_cot, phi_Fa_cot1, a_Fa_cot1 As Decimal
        Public Soluong_san, H_san As Decimal
        Public VK_Cot, THEP_Cot, BT_Cot As Decimal
        Public VK_Cots, THEP_Cots, BT_Cots As String


        ''' <summary>
        ''' Only copies arguments into fields; the result fields stay at their defaults until a
        ''' KL_COT overload runs.
        ''' </summary>
        Public Sub New(ten_cot_ As String, Soluong_cot_ As Decimal, H_cot_ As Decimal, X_cot_ As Decimal, Y_cot_ As Decimal, SL_Fa_cot_ As Decimal, Phi_Fa_cot_ As Decimal, phi_Fa_cot1_ As Decimal, a_Fa_cot1_ As Decimal,
        Soluong_san_ As Decimal, H_san_ As Decimal)
            ten_cot = ten_cot_
            Soluong_cot = Soluong_cot_
            H_cot = H_cot_
            X_cot = X_cot_
            Y_cot = Y_cot_
            SL_Fa_cot = SL_Fa_cot_
            Phi_Fa_cot = Phi_Fa_cot_
            phi_Fa_cot1 = phi_Fa_cot1_
            a_Fa_cot1 = a_Fa_cot1_
            Soluong_san = Soluong_san_
            H_san = H_san_
        End Sub
        Public Sub KL_COT()
            Dim thep_chinh As Decimal = TrongLuong_ThepChinh(Soluong_cot, H_cot, SL_Fa_cot, Phi_Fa_cot)
            Dim thep_dai As Decimal = TrongLuong_ThepDai(Soluong_cot, H_cot, X_cot, Y_cot, phi_Fa_cot1, a_Fa_cot1)
            ' Height times section perimeter, less Soluong_san*H_san of that height, all times
            ' Soluong_cot. Example: 2 columns, H_cot=3.6, X=0.3, Y=0.4, Soluong_san=1, H_san=0.1
            ' gives 2*(5.04-0.14) = 9.8.
            VK_Cot = Soluong_cot * ((H_cot * 2 * (X_cot + Y_cot)) - (Soluong_san * H_san * 2 * (X_cot + Y_cot)))
            THEP_Cot = thep_chinh + thep_dai
            ' Here the slab part is multiplied by Soluong_cot, as it is in VK_Cot.
            BT_Cot = Soluong_cot * ((H_cot * X_cot * Y_cot) - (Soluong_san * H_san * X_cot * Y_cot))
            VK_Cots = Soluong_cot & "*" & "(" & H_cot & "*" & 2 & "*" & "(" & X_cot & "+" & Y_cot & ")" & "-" & Soluong_san & "*" & H_san & "*" & 2 & "*" & "(" & X_cot & "+" & Y_cot & ")" & ")"
            THEP_Cots = "Thép chính, thép đai: " & Draws.ToStr(thep_chinh, 2) & "+" & Draws.ToStr(thep_dai, 2)
            ' BT_COTs and BT_Cots are the same field because VB identifiers ignore case. With the
            ' same example this prints the formula for 2*(0.432-0.012) = 0.84.
            BT_COTs = Soluong_cot & "*" & "(" & H_cot & "*" & X_cot & "*" & Y_cot & "-" & Soluong_san & "*" & H_san & "*" & X_cot & "*" & Y_cot & ")"
        End Sub
        ''' <summary>
        ''' Same geometry as the Sub, but LuaChon chooses the steel figure: 1 uses the computed
        ''' weights, 2 takes Trong_luong and 3 takes Ham_luong as given. Any other value leaves
        ''' THEP_Cot and THEP_Cots as they were. Both helpers still run whatever LuaChon is.
        ''' </summary>
        Public Function KL_COT(LuaChon As Integer, Trong_luong As Decimal, Ham_luong As Decimal)
            Dim thep_chinh As Decimal = TrongLuong_ThepChinh(Soluong_cot, H_cot, SL_Fa_cot, Phi_Fa_cot)
            Dim thep_dai As Decimal = TrongLuong_ThepDai(Soluong_cot, H_cot, X_cot, Y_cot, phi_Fa_cot1, a_Fa_cot1)
            VK_Cot = Soluong_cot * ((H_cot * 2 * (X_cot + Y_cot)) - (Soluong_san * H_san * 2 * (X_cot + Y_cot)))
            BT_Cot = Soluong_cot * ((H_cot * X_cot * Y_cot) - (Soluong_san * H_san * X_cot * Y_cot))
            VK_Cots = Soluong_cot & "*" & "(" & H_cot & "*" & 2 & "*" & "(" & X_cot & "+" & Y_cot & ")" & "-" & Soluong_san & "*" & H_san & "*" & 2 & "*" & "(" & X_cot & "+" & Y_cot & ")" & ")"
            BT_COTs = Soluong_cot & "*" & "(" & H_cot & "*" & X_cot & "*" & Y_cot & "-" & Soluong_san & "*" & H_san & "*" & X_cot & "*" & Y_cot & ")"
            If LuaChon = 1 Then
                THEP_Cot = thep_chinh + thep_dai
                THEP_Cots = "Thép chính, thép đai: " & Draws.ToStr(thep_chinh, 2) & "+" & Draws.ToStr(thep_dai, 2)
            ElseIf LuaChon = 2 Then
                THEP_Cot = Trong_luong
                ' Cases 2 and 3 append the raw Decimal, without the Draws.ToStr(…, 2) call that
                ' case 1 uses.
                THEP_Cots = "Thép chính, thép đai: " & Trong_luong
            ElseIf LuaChon = 3 Then
                THEP_Cot = Ham_luong
                THEP_Cots = "Thép chính, thép đai: " & Ham_luong
            End If
        End Function
    End Class

    Partial Public Class dam
        ''' <summary>
        ''' X-beam inputs come first, then the Y-beam inputs, then the column count and section that
        ''' are deducted from the totals.
        ''' </summary>
        Public ten_damX As String, sl_damX, L_dam_x, B_dam_x, H_dam_x, H_dam_x_thep, SL_Fa_X, Phi_Fa_X, phi_Fa_X1, a_Fa_X1 As Decimal
        Public sl_dam_y, L_dam_y, B_dam_y, H_dam_y, H_dam_y_thep, SL_Fa_y, Phi_Fa_y, phi_Fa_y1, a_Fa_y1 As Decimal
        Public Soluong_cot, X_cot, Y_cot As Decimal
        Public VK_damX, THEP_damX, BT_damX As Decimal
        Public VK_damXs, THEP_damXs, BT_damXs As String
        Public Sub New(ten_damX_ As String, sl_damX_ As Decimal, L_dam_x_ As Decimal, B_dam_x_ As Decimal, H_dam_x_ As Decimal, H_dam_x_thep_ As Decimal, SL_Fa_X_ As Decimal,
                       Phi_Fa_X_ As Decimal, phi_Fa_X1_ As Decimal, a_Fa_X1_ As Decimal,
                       sl_dam_y_ As Decimal, L_dam_y_ As Decimal, B_dam_y_ As Decimal, H_dam_y_ As Decimal, H_dam_y_thep_ As Decimal, SL_Fa_y_ As Decimal,
                       Phi_Fa_y_ As Decimal, phi_Fa_y1_ As Decimal, a_Fa_y1_ As Decimal, Soluong_cot_ As Decimal, X_cot_ As Decimal, Y_cot_ As Decimal)
            ten_damX = ten_damX_
            sl_damX = sl_damX_
            L_dam_x = L_dam_x_
            B_dam_x = B_dam_x_
            H_dam_x = H_dam_x_
            H_dam_x_thep = H_dam_x_thep_
            SL_Fa_X = SL_Fa_X_
            Phi_Fa_X = Phi_Fa_X_
            phi_Fa_X1 = phi_Fa_X1_
            a_Fa_X1 = a_Fa_X1_

            sl_dam_y = sl_dam_y_
            L_dam_y = L_dam_y_
            B_dam_y = B_dam_y_
            H_dam_y = H_dam_y_
            H_dam_y_thep = H_dam_y_thep_
            SL_Fa_y = SL_Fa_y_
            Phi_Fa_y = Phi_Fa_y_
            phi_Fa_y1 = phi_Fa_y1_
            a_Fa_y1 = a_Fa_y1_

            Soluong_cot = Soluong_cot_
            X_cot = X_cot_
            Y_cot = Y_cot_
        End Sub
        Public Sub KL_DamXY()
            'TINH DAM NGANG 
            Dim thep_chinh_X As Decimal = TrongLuong_ThepChinh(sl_damX, L_dam_x, SL_Fa_X, Phi_Fa_X)
            ' The stirrup helper gets H_dam_x_thep, while the totals below use H_dam_x, so the two
            ' heights can differ.
            Dim thep_dai_X As Decimal = TrongLuong_ThepDai(sl_damX, L_dam_x, B_dam_x, H_dam_x_thep, phi_Fa_X1, a_Fa_X1)
            'TINH DAM DOC
            Dim thep_chinh_Y As Decimal = TrongLuong_ThepChinh(sl_dam_y, L_dam_y, SL_Fa_y, Phi_Fa_y)
            Dim thep_dai_Y As Decimal = TrongLuong_ThepDai(sl_dam_y, L_dam_y, B_dam_y, H_dam_y_thep, phi_Fa_y1, a_Fa_y1)
            'TONG HOP
            VK_damX = sl_damX * L_dam_x * (B_dam_x + 2 * H_dam_x) + sl_dam_y * L_dam_y * (B_dam_y + 2 * H_dam_y) - Soluong_cot * (H_dam_y * 2 * (X_cot + Y_cot))
            ' The totals for both directions are stored in the X-named fields.
            THEP_damX = thep_chinh_X + thep_dai_X + thep_chinh_Y + thep_dai_Y
            ' The column overlap is deducted once, at H_dam_y depth. Same example: 0.8 + 0.24 -
            ' 0.054 = 0.986.
            BT_damX = sl_damX * L_dam_x * B_dam_x * H_dam_x + sl_dam_y * L_dam_y * B_dam_y * H_dam_y - Soluong_cot * H_dam_y * X_cot * Y_cot
            VK_damXs = sl_damX & "*" & L_dam_x & "*" & "(" & B_dam_x & "+" & 2 & "*" & H_dam_x & ")" & "+" & sl_dam_y & "*" & L_dam_y & "*" & "(" & B_dam_y & "+" & 2 & "*" & H_dam_y & ")" & "-" & Soluong_cot & "*" & "(" & H_dam_y & "*" & 2 & "*" & "(" & X_cot & "+" & Y_cot & ")" & ")"
            ' Unlike Cot, the four weights are printed without Draws.ToStr formatting.
            THEP_damXs = "Thép chính, thép đai: " & thep_chinh_X & "+" & thep_dai_X & "+" & thep_chinh_Y & "+" & thep_dai_Y
            BT_damXs = "((" & sl_damX & "*" & L_dam_x & "*" & B_dam_x & "*" & H_dam_x & ")+(" & sl_dam_y & "*" & L_dam_y & "*" & B_dam_y & "*" & H_dam_y & "))-(" & Soluong_cot & "*" & H_dam_y & "*" & X_cot & "*" & Y_cot & ")"
        End Sub
    End Class
End Module
