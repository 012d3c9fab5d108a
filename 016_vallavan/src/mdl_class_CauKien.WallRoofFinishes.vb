' Computes construction quantities for several building elements from stored dimensions, as sums
' and products of those dimensions. Each class takes its inputs through a constructor and then
' fills its result fields when its calculation method is called. Beside each numeric result it
' stores a text field that spells out the same expression with "*", "+" and parentheses, so the
' formula can be shown next to the number. No method returns a value, and the classes share no
' state. Result fields keep their defaults (0 or Nothing) until the calculation method runs, so
' callers must call it before reading them.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports sxCAD_NET10.ToaDo_Database
Imports GlobalUtility.Utils
Imports GlobalUtility.CADObject
Imports GlobalUtility.OBJECT_TRANS
Imports sxCAD_NET10.SharedAppContext
Imports sxCAD_NET10.SharedProjectInfo
Partial Public Module mdl_class_CauKien

    Partial Public Class Thang_Bo
        ''' <summary>
        ''' Builds three variants (1, 2 and 4). Each has a VK sum, a BT value equal to that same sum
        ''' times Hb, and thep copied unchanged into thep1, thep2 and thep4 and into their text
        ''' fields.
        ''' </summary>
        Public Sub KL_THANG()
            ' Math.Sqrt(L2²+H1²) is the sloped length from a run L2 and a rise H1. For example,
            ' L2=3 and H1=4 give 5, so with B1=1.2 that term adds 6.
            VK1 = Math.Sqrt((L2 * L2) + (H1 * H1)) * B1 + Math.Sqrt((L22 * L22) + (H2 * H2)) * B3 + (B1 + B2 + B3) * L3
            ' BT1 repeats the whole VK1 expression instead of reusing VK1, so any change to one
            ' formula must be copied into the other.
            BT1 = (Math.Sqrt((L2 * L2) + (H1 * H1)) * B1 + Math.Sqrt((L22 * L22) + (H2 * H2)) * B3 + (B1 + B2 + B3) * L3) * Hb
            thep1 = thep
            ' The text rounds each square root to 2 decimals while VK1 uses the full value. For
            ' example, sqrt(13)=3.6056 shows as 3.61, so recomputing from the text can differ
            ' slightly from VK1.
            VK1s = Math.Round(Math.Sqrt((L2 * L2) + (H1 * H1)), 2) & "*" & B1 & "+" & Math.Round(Math.Sqrt((L22 * L22) + (H2 * H2)), 2) & "*" & B3 & "+" & (B1 + B2 + B3) & "*" & L3
            BT1s = "(" & Math.Round(Math.Sqrt((L2 * L2) + (H1 * H1)), 2) & "*" & B1 & "+" & Math.Round(Math.Sqrt((L22 * L22) + (H2 * H2)), 2) & "*" & B3 & "+" & (B1 + B2 + B3) & "*" & L3 & ")*" & Hb
            thep1s = thep
            'tiết diện thang lồi
            VK2 = Math.Sqrt((L2 * L2) + (H1 * H1)) * B1 + Math.Sqrt((L22 * L22) + (H2 * H2)) * B3 + (B1 + Math.Sqrt((B2 * B2) + (H2 * H2)) + B3) * L3
            ' VK2 and BT2 replace the flat B2 in the L3 term with Math.Sqrt(B2²+H2²). For example,
            ' B2=0.3 and H2=0.4 give 0.5, so the multiplier of L3 becomes B1+0.5+B3.
            BT2 = (Math.Sqrt((L2 * L2) + (H1 * H1)) * B1 + Math.Sqrt((L22 * L22) + (H2 * H2)) * B3 + (B1 + Math.Sqrt((B2 * B2) + (H2 * H2)) + B3) * L3) * Hb
            thep2 = thep
            ' Unlike the first variant, the square roots here are not rounded, so the text carries
            ' every digit of the Double.
            VK2s = Math.Sqrt((L2 * L2) + (H1 * H1)) & "*" & B1 & "+" & Math.Sqrt((L22 * L22) + (H2 * H2)) & "*" & B3 & "+" & (B1 + Math.Sqrt((B2 * B2) + (H2 * H2)) + B3) & "*" & L3
            BT2s = "(" & Math.Sqrt((L2 * L2) + (H1 * H1)) & "*" & B1 & "+" & Math.Sqrt((L22 * L22) + (H2 * H2)) & "*" & B3 & "+" & (B1 + Math.Sqrt((B2 * B2) + (H2 * H2)) + B3) & "*" & L3 & ")*" & Hb
            thep2s = thep
            ' tiet dien phu
            VK4 = Math.Sqrt((L2 * L2) + (H1 * H1)) * (B1) + (B1 + Math.Sqrt((B2 * B2) + (H2 * H2)) + B3) * L3
            ' Variant 4 drops the L22/H2 sloped term times B3 and keeps only the first sloped term
            ' plus the same L3 term as variant 2.
            BT4 = (Math.Sqrt((L2 * L2) + (H1 * H1)) * (B1) + (B1 + Math.Sqrt((B2 * B2) + (H2 * H2)) + B3) * L3) * Hb
            thep4 = thep
            VK4s = Math.Sqrt((L2 * L2) + (H1 * H1)) & "*" & B1 & "+" & (B1 + Math.Sqrt((B2 * B2) + (H2 * H2)) + B3) & "*" & L3
            BT4s = "(" & Math.Sqrt((L2 * L2) + (H1 * H1)) & "*" & B1 & "+" & (B1 + Math.Sqrt((B2 * B2) + (H2 * H2)) + B3) & "*" & L3 & ")*" & Hb
            thep4s = thep
        End Sub
    End Class
    Public Class Tuong


        Public Ten_Tuong As String
        Public Soluong_tuong As Decimal
        Public L_Tuong As Decimal
        Public H_Tuong As Decimal
        Public B_Tuong As Decimal
        Public KL_Xay_Tuong As Decimal
        Public KL_Trat_Tuong As Decimal
        Public KL_Xay_Tuongs As String
        Public KL_Trat_Tuongs As String
        ''' <summary>
        ''' Stores the inputs exactly as given, with no 0.001 scaling as in LanhTo and Be_Phot.
        ''' </summary>
        Public Sub New(Ten_Tuong_ As String, Soluong_tuong_ As Decimal, L_Tuong_ As Decimal, H_Tuong_ As Decimal, B_Tuong_ As Decimal)
            Ten_Tuong = Ten_Tuong_
            Soluong_tuong = Soluong_tuong_
            L_Tuong = L_Tuong_
            H_Tuong = H_Tuong_
            B_Tuong = B_Tuong_
        End Sub
        Public Sub KL_TUONG()
            ' Example: 2 × 5 × 3 × 0.2 = 6.
            KL_Xay_Tuong = Soluong_tuong * L_Tuong * H_Tuong * B_Tuong
            ' Same product with the constant 2 in place of B_Tuong, so the example above gives 2 ×
            ' 5 × 3 × 2 = 60.
            KL_Trat_Tuong = Soluong_tuong * L_Tuong * H_Tuong * 2
            KL_Xay_Tuongs = Soluong_tuong & "*" & L_Tuong & "*" & H_Tuong & "*" & B_Tuong
            KL_Trat_Tuongs = Soluong_tuong & "*" & L_Tuong & "*" & H_Tuong & "*" & 2
        End Sub

    End Class
    ''' <summary>
    ''' Holds one area's inputs and scales per-unit results from the Tinh_S_* helpers by
    ''' Soluong_khu_vuc.
    ''' </summary>
    Public Class op_lat

        Public Ten_khu_vuc As String
        Public Soluong_khu_vuc As Decimal
        Public So_phong_wc As Decimal
        Public So_san_wc As Decimal
        Public Dien_tich_san As Decimal
        Public selected_Loai_cong_trinh As String

        Public KL_latwcsan As Decimal
        Public KL_opwcsan As Decimal
        Public KL_latsan As Decimal

        Public KL_latwcsans As String
        Public KL_opwcsans As String
        Public KL_latsans As String


        Public Sub New(Ten_khu_vuc_ As String, Soluong_khu_vuc_ As Decimal, So_phong_wc_ As Decimal, So_san_wc_ As Decimal, Dien_tich_san_ As Decimal, selected_Loai_cong_trinh_ As String)
            Ten_khu_vuc = Ten_khu_vuc_
            Soluong_khu_vuc = Soluong_khu_vuc_
            So_phong_wc = So_phong_wc_
            So_san_wc = So_san_wc_
            Dien_tich_san = Dien_tich_san_
            selected_Loai_cong_trinh = selected_Loai_cong_trinh_
        End Sub
        Public Sub KL_OP_LAT()

            KL_latwcsan = Soluong_khu_vuc * Tinh_S_latwc_san(So_phong_wc, selected_Loai_cong_trinh)
            KL_opwcsan = Soluong_khu_vuc * Tinh_S_opwc_san(So_phong_wc, selected_Loai_cong_trinh)
            ' Example: with Soluong_khu_vuc=2, So_san_wc=3, Tinh_S_lat_san=40 and
            ' Tinh_S_latwc_san=10, the result is 2 × (3 × 40 − 10) = 220.
            KL_latsan = Soluong_khu_vuc * (So_san_wc * Tinh_S_lat_san(Dien_tich_san, selected_Loai_cong_trinh) - Tinh_S_latwc_san(So_phong_wc, selected_Loai_cong_trinh))


            ' The helpers are called again to build the text, so the text matches the numbers only
            ' if they return the same result for the same arguments.
            KL_latwcsans = Soluong_khu_vuc & "*" & Tinh_S_latwc_san(So_phong_wc, selected_Loai_cong_trinh)
            KL_opwcsans = Soluong_khu_vuc & "*" & Tinh_S_opwc_san(So_phong_wc, selected_Loai_cong_trinh)
            KL_latsans = Soluong_khu_vuc & "*" & "((" & So_san_wc & "*" & Tinh_S_lat_san(Dien_tich_san, selected_Loai_cong_trinh) & ")-" & Tinh_S_latwc_san(So_phong_wc, selected_Loai_cong_trinh) & ")"

        End Sub
    End Class
    Public Class mai



        Public Ten_mai As String
        Public L_XungQuanh_mai As Decimal
        Public S_mai As Decimal
        Public L_xago_mai As Decimal
        ''' <summary>
        ''' This field is a String but is multiplied in KL_MAI, so the conversion happens at run
        ''' time, and text that isn't a number makes KL_MAI throw.
        ''' </summary>
        Public L_thuhoi_mai As String

        Public KL_xay_norlazo_seno As Decimal
        Public KL_trat_seno As Decimal
        Public KL_lang As Decimal
        Public KL_xay_thu_hoi As Decimal
        Public KL_trat_thu_hoi As Decimal
        Public KL_VK_Mai_thai As Decimal
        Public KL_BT_Mai_thai As Decimal

        Public KL_xay_norlazo_senos As String
        Public KL_trat_senos As String
        Public KL_langs As String
        Public KL_xay_thu_hois As String
        Public KL_trat_thu_hois As String
        Public KL_VK_Mai_thais As String
        Public KL_BT_Mai_thais As String


        Public Sub New(Ten_mai_ As String, L_XungQuanh_mai_ As Decimal, S_mai_ As Decimal, L_xago_mai_ As Decimal, L_thuhoi_mai_ As String)
            Ten_mai = Ten_mai_
            L_XungQuanh_mai = L_XungQuanh_mai_
            S_mai = S_mai_
            L_xago_mai = L_xago_mai_
            L_thuhoi_mai = L_thuhoi_mai_
        End Sub

        Public Sub KL_MAI()
            ' Example: L_XungQuanh_mai=10 gives 10 × 0.22 × 0.9 = 1.98.
            KL_xay_norlazo_seno = L_XungQuanh_mai * 0.22 * 0.9
            KL_trat_seno = 2 * L_XungQuanh_mai * 1.0
            KL_lang = S_mai
            ' L_thuhoi_mai is converted from String to a number here and in the next line. For
            ' example, "5" gives 5 × 1.2 × 0.22 = 1.32 and 5 × 1.2 × 2 = 12.
            KL_xay_thu_hoi = L_thuhoi_mai * 1.2 * 0.22
            KL_trat_thu_hoi = L_thuhoi_mai * 1.2 * 2
            ' Example: S_mai=50 gives 65 here and 65 × 0.1 = 6.5 on the next line.
            KL_VK_Mai_thai = S_mai * 1.3
            KL_BT_Mai_thai = S_mai * 1.3 * 0.1

            ' Numbers concatenated with & are formatted with the current culture, so the decimal
            ' separator in the text can differ from a dot.
            KL_xay_norlazo_senos = L_XungQuanh_mai & "*" & 0.22 & "*" & 0.9
            ' The Double literal 1.0 is converted to text as "1", so the text reads, for example,
            ' "2*10*1".
            KL_trat_senos = 2 & "*" & L_XungQuanh_mai & "*" & 1.0
            ' Stores only the value of S_mai as text, with no formula.
            KL_langs = S_mai

            KL_xay_thu_hois = L_thuhoi_mai & "*" & 1.2 & "*" & 0.22
            KL_trat_thu_hois = L_thuhoi_mai & "*" & 1.2 & "*" & 2
            KL_VK_Mai_thais = S_mai & "*" & 1.3
            KL_BT_Mai_thais = S_mai & "*" & 1.3 & "*" & 0.1

        End Sub

    End Class
    ''' <summary>
    ''' Has the same fields and constructor as mai, and KL_NOITHAT computes exactly the same
    ''' quantities with the same constants as KL_MAI.
    ''' </summary>
    Public Class noithat
        Public Ten_mai As String
        Public L_XungQuanh_mai As Decimal
        Public S_mai As Decimal
        Public L_xago_mai As Decimal
        Public L_thuhoi_mai As String

        Public KL_xay_norlazo_seno As Decimal
        Public KL_trat_seno As Decimal
        Public KL_lang As Decimal
        Public KL_xay_thu_hoi As Decimal
        Public KL_trat_thu_hoi As Decimal
        Public KL_VK_Mai_thai As Decimal
        Public KL_BT_Mai_thai As Decimal

        Public KL_xay_norlazo_senos As String
        Public KL_trat_senos As String
        Public KL_langs As String
        Public KL_xay_thu_hois As String
        Public KL_trat_thu_hois As String
        Public KL_VK_Mai_thais As String
        Public KL_BT_Mai_thais As String


        Public Sub New(Ten_mai_ As String, L_XungQuanh_mai_ As Decimal, S_mai_ As Decimal, L_xago_mai_ As Decimal, L_thuhoi_mai_ As String)
            Ten_mai = Ten_mai_
            L_XungQuanh_mai = L_XungQuanh_mai_
            S_mai = S_mai_
            L_xago_mai = L_xago_mai_
            L_thuhoi_mai = L_thuhoi_mai_
        End Sub

        Public Sub KL_NOITHAT()
            KL_xay_norlazo_seno = L_XungQuanh_mai * 0.22 * 0.9
            KL_trat_seno = 2 * L_XungQuanh_mai * 1.0
            KL_lang = S_mai
            KL_xay_thu_hoi = L_thuhoi_mai * 1.2 * 0.22
            KL_trat_thu_hoi = L_thuhoi_mai * 1.2 * 2
            KL_VK_Mai_thai = S_mai * 1.3
            KL_BT_Mai_thai = S_mai * 1.3 * 0.1



            KL_xay_norlazo_senos = L_XungQuanh_mai & "*" & 0.22 & "*" & 0.9
            KL_trat_senos = 2 & "*" & L_XungQuanh_mai & "*" & 1.0
            KL_langs = S_mai

            KL_xay_thu_hois = L_thuhoi_mai & "*" & 1.2 & "*" & 0.22
            KL_trat_thu_hois = L_thuhoi_mai & "*" & 1.2 & "*" & 2
            KL_VK_Mai_thais = S_mai & "*" & 1.3
            KL_BT_Mai_thais = S_mai & "*" & 1.3 & "*" & 0.1
        End Sub

    End Class
    ''' <summary>
    ''' Another copy of mai's fields and arithmetic, with KL_CODIEN matching KL_MAI line for line.
    ''' </summary>
    Public Class codien
        Public Ten_mai As String
        Public L_XungQuanh_mai As Decimal
        Public S_mai As Decimal
        Public L_xago_mai As Decimal
        Public L_thuhoi_mai As String

        Public KL_xay_norlazo_seno As Decimal
        Public KL_trat_seno As Decimal
        Public KL_lang As Decimal
        Public KL_xay_thu_hoi As Decimal
        Public KL_trat_thu_hoi As Decimal
        Public KL_VK_Mai_thai As Decimal
        Public KL_BT_Mai_thai As Decimal

        Public KL_xay_norlazo_senos As String
        Public KL_trat_senos As String
        Public KL_langs As String
        Public KL_xay_thu_hois As String
        Public KL_trat_thu_hois As String
        Public KL_VK_Mai_thais As String
        Public KL_BT_Mai_thais As String

        Public Sub New(Ten_mai_ As String, L_XungQuanh_mai_ As Decimal, S_mai_ As Decimal, L_xago_mai_ As Decimal, L_thuhoi_mai_ As String)
            Ten_mai = Ten_mai_
            L_XungQuanh_mai = L_XungQuanh_mai_
            S_mai = S_mai_
            L_xago_mai = L_xago_mai_
            L_thuhoi_mai = L_thuhoi_mai_
        End Sub

        Public Sub KL_CODIEN()
            KL_xay_norlazo_seno = L_XungQuanh_mai * 0.22 * 0.9
            KL_trat_seno = 2 * L_XungQuanh_mai * 1.0
            KL_lang = S_mai
            KL_xay_thu_hoi = L_thuhoi_mai * 1.2 * 0.22
            KL_trat_thu_hoi = L_thuhoi_mai * 1.2 * 2
            KL_VK_Mai_thai = S_mai * 1.3
            KL_BT_Mai_thai = S_mai * 1.3 * 0.1



            KL_xay_norlazo_senos = L_XungQuanh_mai & "*" & 0.22 & "*" & 0.9
            KL_trat_senos = 2 & "*" & L_XungQuanh_mai & "*" & 1.0
            KL_langs = S_mai

            KL_xay_thu_hois = L_thuhoi_mai & "*" & 1.2 & "*" & 0.22
            KL_trat_thu_hois = L_thuhoi_mai & "*" & 1.2 & "*" & 2
            KL_VK_Mai_thais = S_mai & "*" & 1.3
            KL_BT_Mai_thais = S_mai & "*" & 1.3 & "*" & 0.1
        End Sub

    End Class
    Public Class LanhTo
        Public Ten As String
        ''' <summary>
        ''' Loai_LT chooses the formula in KL_LANHTO. The VK2/thep2/BT2 fields and their text fields
        ''' are not written by the methods in this class.
        ''' </summary>
        Public sl, L, NgamTuong, B1, B2, H1, H2, thep, Loai_LT As Double
        Public VK1, thep1, BT1, VK2, thep2, BT2 As Double
        Public VK1s, thep1s, BT1s, VK2s, thep2s, BT2s As String
        Public Sub New(ten_ As String, sl_ As Double, L_ As Double, NgamTuong_ As Double, B1_ As Double, B2_ As Double, H1_ As Double, H2_ As Double, thep_ As Double, Loai_LT_ As Double)
            Ten = ten_
            sl = sl_
            ' Dimensions are scaled by 0.001, and L is also rounded to 2 decimals. For example,
            ' 2456 becomes 2.46, while the other dimensions keep their full scaled value.
            L = Math.Round(L_ * 0.001, 2)
            NgamTuong = NgamTuong_ * 0.001
            B1 = B1_ * 0.001
            B2 = B2_ * 0.001
            H1 = H1_ * 0.001
            H2 = H2_ * 0.001
            thep = thep_
            Loai_LT = Loai_LT_
        End Sub
        Public Sub KL_LANHTO()
            ' Only a value of exactly 3 takes this branch; every other value, including 0, uses
            ' the single-section formula below.
            If Loai_LT = 3 Then
                ' The +H2 and −H2 terms cancel, so this equals sl × L × (B1 + B2 + 2 × H1). The
                ' text still shows all six terms.
                VK1 = sl * (L * (B1 + B2 + H1 + H2 + H1 - H2))
                VK1s = sl & "*" & "(" & L & "*" & "(" & B1 & "+" & B2 & "+" & H1 & "+" & H2 & "+" & H1 & "-" & H2 & "))"
                ' Adds two rectangles, B1×H1 and B2×H2. Example: sl=2, L=3, B1=0.2, H1=0.3,
                ' B2=0.1, H2=0.1 gives 2 × 3 × (0.06 + 0.01) = 0.42.
                BT1 = sl * (L * (B1 * H1 + B2 * H2))
                BT1s = sl & "*" & "(" & L & "*" & "(" & B1 & "*" & H1 & "+" & B2 & "*" & H2 & "))"
                thep1 = sl * thep
                thep1s = sl & "*" & thep

            Else
                ' Example: sl=2, L=3, B1=0.2, H1=0.3 gives 2 × 3 × (0.2 + 0.6) = 4.8.
                VK1 = sl * (L * (B1 + 2 * H1))
                VK1s = sl & "*" & "(" & L & "*" & "(" & B1 & "+" & 2 & "*" & H1 & "))"
                BT1 = sl * (L * B1 * H1)
                BT1s = sl & "*" & "(" & L & "*" & B1 & "*" & H1 & ")"
                thep1 = sl * thep
                thep1s = sl & "*" & thep
            End If
        End Sub


    End Class

    Partial Public Class Be_Phot
        Public Ten_be As String
        Public sl_be, L1, L2, B, H1, H2, H3, H4, LoaiBe, tong_kl_thep As Double
        Public Dao_dat, Dap_dat, vk_lot, bt_lot, bt_day As Decimal
        Public xay, trat, Be_tong_nap, Thep_be As Decimal
        Public Dao_dats, Dap_dats, vk_lots, bt_lots, bt_days As String
        Public xays, trats, Be_tong_naps, Thep_bes As String
        ''' <summary>
        ''' Scales every length and height by 0.001 and keeps the count, LoaiBe and tong_kl_thep
        ''' unscaled. The Decimal and String result fields stay at 0 and Nothing after construction.
        ''' </summary>
        Public Sub New(ten_ As String, sl_ As Double, L1_ As Double, L2_ As Double, B_ As Double, H1_ As Double, H2_ As Double, H3_ As Double, H4_ As Double, LoaiBe_ As Double, tong_kl_thep_ As Double)
            Ten_be = ten_
            sl_be = sl_
            L1 = L1_ * 0.001
            L2 = L2_ * 0.001
            B = B_ * 0.001
            H1 = H1_ * 0.001
            H2 = H2_ * 0.001
            H3 = H3_ * 0.001
            H4 = H4_ * 0.001
            LoaiBe = LoaiBe_
            tong_kl_thep = tong_kl_thep_
        End Sub

    End Class


End Module
