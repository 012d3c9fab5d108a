' Quantity takeoffs for two kinds of structure follow one pattern: a method reads the object's
' dimension fields, computes each numeric quantity, then builds a matching string that spells out
' the same product with its operands, so a figure can be shown beside its working.
' Be_Phot.KL_BEPHOT shares one set of plan and height dimensions across every quantity and
' branches on LoaiBe only for xay and trat. Coc_khoan_nhoi scales and sign-flips its raw inputs in
' the constructor, and KL_CKN must run after construction to fill its Decimal results and string
' fields.
Partial Public Module mdl_class_CauKien
    Partial Public Class Be_Phot

        Public Sub KL_BEPHOT()
            ' The plan is widened by H4 on every side and the depth is H1+H2+H3+H4, times 1.3;
            ' e.g. sl_be=1, L1=2, L2=1, H4=0.1, depth 2 gives 1.3*2.2*1.2*2 = 6.864.
            Dao_dat = 1.3 * sl_be * (L1 + 2 * H4) * (L2 + 2 * H4) * (H1 + H2 + H3 + H4)
            ' Same product as Dao_dat divided by 3, so it is always one third of Dao_dat.
            Dap_dat = 1.3 * sl_be * (L1 + 2 * H4) * (L2 + 2 * H4) * (H1 + H2 + H3 + H4) / 3
            ' Perimeter of the widened plan times the height H4.
            vk_lot = sl_be * 2 * ((L1 + 2 * H4) + (L2 + 2 * H4)) * H4
            bt_lot = sl_be * ((L1 + 2 * H4) * (L2 + 2 * H4)) * H4
            bt_day = sl_be * (L1) * (L2) * H3
            Be_tong_nap = sl_be * (L1) * (L2) * H2
            Thep_be = tong_kl_thep

            ' The strings round the widened sides and the depth sum to 2 decimals while the
            ' numbers above use unrounded values, so re-evaluating a string can differ slightly
            ' from its figure.
            Dao_dats = 1.3 & "*" & sl_be & "*" & Math.Round(L1 + 2 * H4, 2) & "*" & Math.Round(L2 + 2 * H4, 2) & "*" & Math.Round((H1 + H2 + H3 + H4), 2)
            Dap_dats = "(" & 1.3 & "*" & sl_be & "*" & Math.Round(L1 + 2 * H4, 2) & "*" & Math.Round(L2 + 2 * H4, 2) & "*" & Math.Round((H1 + H2 + H3 + H4), 2) & ")/" & 3
            ' H4 is concatenated unrounded, unlike the widened sides.
            vk_lots = sl_be & "*" & 2 & "*(" & Math.Round(L1 + 2 * H4, 2) & "+" & Math.Round((L2 + 2 * H4), 2) & ")*" & H4
            bt_lots = sl_be & "*(" & Math.Round(L1 + 2 * H4, 2) & "*" & Math.Round((L2 + 2 * H4), 2) & ")*" & H4
            bt_days = sl_be & "*" & L1 & "*" & L2 & "*" & H3
            Be_tong_naps = sl_be & "*" & L1 & "*" & L2 & "*" & H2
            Thep_bes = tong_kl_thep


            ' A LoaiBe outside 1 to 4 leaves xay, trat, xays and trats unchanged.
            If LoaiBe = 1 Then
                ' Wall length 2*((L1-B)+(L2-B)) times H1, times thickness B for xay and times 2
                ' for trat; e.g. L1=2, L2=1, B=0.2, H1=1, sl_be=1 gives length 5.2, xay=1.04,
                ' trat=10.4.
                xay = sl_be * 2 * ((L1 - B) + (L2 - B)) * H1 * B
                trat = sl_be * 2 * ((L1 - B) + (L2 - B)) * H1 * 2
                ' Here L1-B and L2-B are evaluated before concatenation, while types 2 to 4 write
                ' the subtraction out as text.
                xays = sl_be & "*" & 2 & "*(" & L1 - B & "+" & L2 - B & ")*" & H1 & "*" & B
                trats = sl_be & "*" & 2 & "*(" & L1 - B & "+" & L2 - B & ")*" & H1 & "*" & 2
            ElseIf LoaiBe = 2 Then
                ' Adds one extra run of length L2-2*B to the type 1 length.
                xay = sl_be * (2 * ((L1 - B) + (L2 - B)) + (L2 - 2 * B)) * H1 * B
                trat = sl_be * (2 * ((L1 - B) + (L2 - B)) + (L2 - 2 * B)) * H1 * 2
                xays = sl_be & "*(" & 2 & "*(" & L1 & "-" & B & "+" & L2 & "-" & B & ")+" & L2 & "-" & 2 & "*" & B & ")*" & H1 & "*" & B
                trats = sl_be & "*(" & 2 & "*(" & L1 & "-" & B & "+" & L2 & "-" & B & ")+" & L2 & "-" & 2 & "*" & B & ")*" & H1 & "*" & 2
            ElseIf LoaiBe = 3 Then
                ' Adds runs of L2-2*B and L1/2-B to the type 1 length.
                xay = sl_be * (2 * ((L1 - B) + (L2 - B)) + (L2 - 2 * B) + (L1 / 2 - B)) * H1 * B
                trat = sl_be * (2 * ((L1 - B) + (L2 - B)) + (L2 - 2 * B) + (L1 / 2 - B)) * H1 * 2
                xays = sl_be & "*(" & 2 & "*(" & L1 & "-" & B & "+" & L2 & "-" & B & ")+" & L2 & "-" & 2 & "*" & B & "+" & L1 & "/" & 2 & "-" & B & ")*" & H1 & "*" & B
                trats = sl_be & "*(" & 2 & "*(" & L1 & "-" & B & "+" & L2 & "-" & B & ")+" & L2 & "-" & 2 & "*" & B & "+" & L1 & "/" & 2 & "-" & B & ")*" & H1 & "*" & 2
            ElseIf LoaiBe = 4 Then
                ' The extra L2-2*B run sits inside the doubled bracket, so it counts twice.
                xay = sl_be * 2 * ((L1 - B) + (L2 - B) + (L2 - 2 * B)) * H1 * B
                trat = sl_be * 2 * ((L1 - B) + (L2 - B) + (L2 - 2 * B)) * H1 * 2
                xays = sl_be & "*" & 2 & "*(" & L1 & "-" & B & "+" & L2 & "-" & B & "+" & L2 & "-" & 2 & "*" & B & ")*" & H1 & "*" & B
                trats = sl_be & "*" & 2 & "*(" & L1 & "-" & B & "+" & L2 & "-" & B & "+" & L2 & "-" & 2 & "*" & B & ")*" & H1 & "*" & 2
            End If
        End Sub
    End Class

    Public Class Coc_khoan_nhoi
        Public ten As String
        Public sl As Double
        Public dk_coc As Double
        Public ctn As Double
        Public cdd As Double
        Public cdc As Double
        Public bv As Double
        Public a_con_ke As Double
        Public D_sieu_am As Double
        Public day_sieu_am As Double
        Public D_lay_loi As Double
        Public day_lay_loi As Double
        Public tong_kl_thep As Double
        Public Tong_SL As Double

        Public L_khoan As Decimal
        Public Xuc_dat As Decimal
        Public Bom_dd As Decimal
        Public ong_casing As Decimal
        Public Thep As Decimal
        Public Coc_noi As Decimal
        Public Be_tong As Decimal
        Public Con_ke As Decimal
        Public Ong_Thep As Decimal
        Public Dap_dau_coc As Decimal

        Public L_khoans As String
        Public Xuc_dats As String
        Public Bom_dds As String
        Public ong_casings As String
        Public Theps As String
        Public Coc_nois As String
        Public Be_tongs As String
        Public Con_kes As String
        Public Ong_Theps As String
        Public Dap_dau_cocs As String

        Public Sub New(ten_ As String, sl_ As Double, dk_coc_ As Double,
                       ctn_ As Double, cdd_ As Double, cdc_ As Double,
                       bv_ As Double, a_con_ke_ As Double, D_sieu_am_ As Double,
                       day_sieu_am_ As Double, D_lay_loi_ As Double, day_lay_loi_ As Double, tong_kl_thep_ As Double,
                       tong_SL_ As Double)
            ten = ten_
            sl = sl_
            dk_coc = dk_coc_ * 0.001
            ' The three level inputs are negated, so cdc-ctn equals (ctn_-cdc_)*0.001 and is
            ' positive only when ctn_ exceeds cdc_.
            ctn = -ctn_ * 0.001
            cdd = -cdd_ * 0.001
            cdc = -cdc_ * 0.001
            bv = bv_ * 0.001
            a_con_ke = a_con_ke_ * 0.001
            D_sieu_am = D_sieu_am_ * 0.001
            day_sieu_am = day_sieu_am_ * 0.001
            D_lay_loi = D_lay_loi_ * 0.001
            day_lay_loi = day_lay_loi_ * 0.001
            ' tong_kl_thep and Tong_SL are stored without scaling.
            tong_kl_thep = tong_kl_thep_
            Tong_SL = tong_SL_
        End Sub

        Public Sub KL_CKN()
            '2. Bảng khối lượng:
            L_khoan = sl * Tong_SL * (cdc - ctn)
            ' Equals Bom_dd divided by 100, using 3.14 for pi; e.g. sl=1, Tong_SL=2, length 20,
            ' dk_coc=0.8 gives Bom_dd=20.096 and Xuc_dat=0.20096.
            Xuc_dat = sl * Tong_SL * (cdc - ctn) * 3.14 * (dk_coc / 2) * (dk_coc / 2) / 100
            Bom_dd = sl * Tong_SL * (cdc - ctn) * 3.14 * (dk_coc / 2) * (dk_coc / 2)
            ong_casing = sl * Tong_SL * 11.7 / 1000
            Thep = sl * tong_kl_thep / 1000
            ' Math.Round defaults to round-half-to-even, so a length of 5.55 gives 0.5, which
            ' rounds to 0; a length of 33.3 gives 3, so sl=1, Tong_SL=2 yields 2.4.
            Coc_noi = sl * Tong_SL * 0.05 * 8 * Math.Round((cdc - ctn) / 11.1, 0)
            Be_tong = sl * Tong_SL * (cdc - ctn) * 3.14 * (dk_coc / 2) * (dk_coc / 2)
            ' Half the length is rounded the same way before multiplying by 4.
            Con_ke = sl * Tong_SL * 4 * Math.Round((cdc - ctn) / 2, 0)
            Ong_Thep = sl * Tong_SL * (cdc - ctn) * 4
            ' Uses a fixed length of 0.6 instead of cdc-ctn.
            Dap_dau_coc = sl * Tong_SL * 0.6 * 3.14 * (dk_coc / 2) * (dk_coc / 2)


            L_khoans = Tong_SL * sl & "*" & cdc - ctn
            Xuc_dats = "(" & Tong_SL * sl & "*" & cdc - ctn & "*" & 3.14 & "*" & dk_coc / 2 & "*" & dk_coc / 2 & ")/" & 100
            Bom_dds = Tong_SL * sl & "*" & cdc - ctn & "*" & 3.14 & "*" & dk_coc / 2 & "*" & dk_coc / 2
            ' Holds a label plus the computed value, not a formula.
            ong_casings = "Tạm tính = " & sl * Tong_SL * 11.7 / 1000
            Theps = sl & "*" & tong_kl_thep & "/" & 1000
            ' The 0.05 factor is shown as the text 5%.
            Coc_nois = sl * Tong_SL & "*" & "5%" & "*" & 8 & "*" & Math.Round((cdc - ctn) / 11.1, 0)
            Be_tongs = Tong_SL * sl & "*" & cdc - ctn & "*" & 3.14 & "*" & dk_coc / 2 & "*" & dk_coc / 2
            Con_kes = sl * Tong_SL & "*" & 4 & "*" & Math.Round((cdc - ctn) / 2, 0)
            Ong_Theps = Tong_SL * sl & "*" & cdc - ctn & "*" & 4
            ' The last term multiplies the two radii into one number, unlike the other strings,
            ' which list them separately.
            Dap_dau_cocs = Tong_SL * sl & "*" & 0.6 & "*" & 3.14 & "*" & dk_coc / 2 * (dk_coc / 2)
        End Sub

    End Class
End Module
