' Computes areas, volumes and a bar total for a footing design and draws leader notes in the
' active AutoCAD drawing. VMDNew holds the inputs, mostly in millimetres. Its KL_VMD_new turns
' them into metres and fills Decimal results, each with a matching formula string. TongHopDuLieu
' flattens the inputs into one '$'-separated string. Callers must run KL_VMD_new after
' construction, because until then the Decimal results stay zero and their strings stay Nothing.
' The KyHieuFa* routines each add a leader, an optional circle and two texts in one model-space
' transaction, and Eq compares strings without regard to case.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module mdl_MongDonNew
    ''' <summary>
    ''' Serializable, and built only from public Double, Decimal and String fields, so a whole
    ''' instance can go through .NET serialization; the fields up to SLfaY are inputs set by the
    ''' constructor, the rest are outputs of KL_VMD_new.
    ''' </summary>
    <Serializable>
    Public Class VMDNew
        Public TenCK As String
        ''' <summary>
        ''' Every result in KL_VMD_new is multiplied by SLMong, so zero gives all-zero quantities
        ''' while the formula strings are still built.
        ''' </summary>
        Public SLMong As Double
        Public LoaiMong As Double
        ''' <summary>
        ''' Xm and Ym are taken as millimetres: KL_VMD_new scales them by 0.001 for the volume and
        ''' area sums but uses them raw, minus 50, as bar lengths.
        ''' </summary>
        Public Xm As Double '"Cạnh móng X (mm)"
        Public Ym As Double '"Cạnh móng Y (mm)"
        ''' <summary>
        ''' Xccot and Yccot become Bcot and Bccot in metres, the plan of the stub over Hcom and,
        ''' plus 0.1 m, the top of the tapered part over Hcm.
        ''' </summary>
        Public Xccot As Double '"Cạnh Cổ Cột A (mm)"
        Public Yccot As Double '"Cạnh Cổ Cột B (mm)"
        ''' <summary>
        ''' Xc and Yc, less twice bvc on each side, give the closed loop length of each bar counted
        ''' in the fourth rebar term.
        ''' </summary>
        Public Xc As Double
        Public Yc As Double
        ''' <summary>
        ''' Hcom, Hcm and Hdm are summed for the pit depth, the vertical bar length and the count of
        ''' loop bars, so all three must share one unit.
        ''' </summary>
        Public Hcom As Double '"Chiều cao cổ móng (mm)"
        Public Hcm As Double '"Chiều cao cánh móng (mm)"
        Public Hdm As Double '"Chiều cao đế móng (mm)"
        Public Xcc As Double '"Chiều rộng Cột theo X"
        Public ycc As Double '"Chiều rộng mặt cắt cột theo Y (mm)
        Public X1 As Double '"Chiều rộng Thép D1 theo X (mm)"
        Public Y1 As Double '"Chiều rộng Thép D2 theo Y (mm)"
        Public CDN As Double '"Chiều dài neo thép như theo bảng 23, hoặc đồ án thiết kế (m)"
        ''' <summary>
        ''' CDTN is subtracted from the pit depth, so a value larger than the summed heights plus
        ''' btl gives a negative depth and negative pit volumes.
        ''' </summary>
        Public CDTN As Double '"Chiều dài thép neo vào kết cấu trên hoặc đồ án thiết kế (mm)"
        Public Giang As Double '"Chiều dài giằng móng mm"
        Public CDG As Double '"Chiều dài giằng móng mm"
        Public Hg As Double '"Chiều dài giằng móng mm"
        ''' <summary>
        ''' btl is both the thickness of the layer under the footing and, doubled, the extra plan
        ''' width used for DemCat and CuTram.
        ''' </summary>
        Public btl As Double '"Bề dày lớp bê tông (mm) "
        Public HaiLopThep As Double
        Public NoiThepSoLe As Double
        Public bv As Double '"Chiều dày bê tông lót đá 4x6 (mm)"
        Public NhaCongNghiep As Double
        Public ThepDeCoNeo As Double
        Public ThepDuoiX As Double
        Public bvc As Double '"Chiều dày bảo vệ thép cổ cột (mm)"
        Public MongCuTram As Double
        Public Lcu As Double '"Chiều dài cừ tràm (mm)"
        Public DKcu As Double '"Đường kính ngọn cừ (mm)"
        ''' <summary>
        ''' MatdoCu and Lcu enter only the CuTram sum; DKcu appears only in its formula text.
        ''' </summary>
        Public MatdoCu As Double '"Mật độ cừ (cây/m2)"
        Public DayDemCat As Double '"Chiều dày đệm cát (mm)"
        Public MongDemCat As Double
        ''' <summary>
        ''' SLfaCX plus SLfaCY is the number of vertical bars priced in the third rebar term.
        ''' </summary>
        Public SLfaCX As Double '"Số lượng thép đai theo X "
        Public SLfaCY As Double '"Số lượng thép đai theo Y"
        Public DKfaC As Double '"Đường kính thép đế móng (mm)"
        Public DKdai As Double '"Đường kính thép đai leo cổ cột (mm)"
        ''' <summary>
        ''' Adai divides the summed heights to count loop bars; zero makes NL_thep infinite and the
        ''' Decimal assignment of thep_md throws an OverflowException.
        ''' </summary>
        Public Adai As Double '"Khoảng cách thép đai leo cổ cột (mm)"
        Public DKfaX As Double  '"Đường kính thép theo X (mm)"
        Public DKfaY As Double  '"Đường kính thép theo Y (mm)"
        ''' <summary>
        ''' SLfaX and SLfaY divide a length in mm to count bars, so they act as spacings; zero leads
        ''' to the same overflow as Adai.
        ''' </summary>
        Public SLfaX As Double  '"Số lượng thép theo X "
        Public SLfaY As Double '"Số lượng thép theo Y"

        ''' <summary>
        ''' Results are Decimal while KL_VMD_new works in Double, so each assignment converts
        ''' implicitly, and a NaN or infinite value throws there.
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

        ''' <summary>
        ''' Each string repeats the numbers of its Decimal twin as readable arithmetic; Doubles are
        ''' turned into text by the current culture, so the decimal separator follows system
        ''' settings.
        ''' </summary>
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
        ''' Copies the 44 inputs without any check, in the same order that TongHopDuLieu writes
        ''' them; the result fields keep their defaults until KL_VMD_new runs.
        ''' </summary>
        Public Sub New(TenCK_ As String, SLMong_ As Double, LoaiMong_ As Double, Xm_ As Double, Ym_ As Double, Xccot_ As Double, Yccot_ As Double, Xc_ As Double, Yc_ As Double, Hcom_ As Double, Hcm_ As Double, Hdm_ As Double, Xcc_ As Double, ycc_ As Double, X1_ As Double, Y1_ As Double, CDN_ As Double, CDTN_ As Double, Giang_ As Double, CDG_ As Double, Hg_ As Double, btl_ As Double, HaiLopThep_ As Double, NoiThepSoLe_ As Double, bv_ As Double, NhaCongNghiep_ As Double, ThepDeCoNeo_ As Double, ThepDuoiX_ As Double, bvc_ As Double, MongCuTram_ As Double, Lcu_ As Double, DKcu_ As Double, MatdoCu_ As Double, DayDemCat_ As Double, MongDemCat_ As Double, SLfaCX_ As Double, SLfaCY_ As Double, DKfaC_ As Double, DKdai_ As Double, Adai_ As Double, DKfaX_ As Double, DKfaY_ As Double, SLfaX_ As Double, SLfaY_ As Double)
            TenCK = TenCK_
            SLMong = SLMong_
            LoaiMong = LoaiMong_
            Xm = Xm_
            Ym = Ym_
            Xccot = Xccot_
            Yccot = Yccot_
            Xc = Xc_
            Yc = Yc_
            Hcom = Hcom_
            Hcm = Hcm_
            Hdm = Hdm_
            Xcc = Xcc_
            ycc = ycc_
            X1 = X1_
            Y1 = Y1_
            CDN = CDN_
            CDTN = CDTN_
            Giang = Giang_
            CDG = CDG_
            Hg = Hg_
            btl = btl_
            HaiLopThep = HaiLopThep_
            NoiThepSoLe = NoiThepSoLe_
            bv = bv_
            NhaCongNghiep = NhaCongNghiep_
            ThepDeCoNeo = ThepDeCoNeo_
            ThepDuoiX = ThepDuoiX_
            bvc = bvc_
            MongCuTram = MongCuTram_
            Lcu = Lcu_
            DKcu = DKcu_
            MatdoCu = MatdoCu_
            DayDemCat = DayDemCat_
            MongDemCat = MongDemCat_
            SLfaCX = SLfaCX_
            SLfaCY = SLfaCY_
            DKfaC = DKfaC_
            DKdai = DKdai_
            Adai = Adai_
            DKfaX = DKfaX_
            DKfaY = DKfaY_
            SLfaX = SLfaX_
            SLfaY = SLfaY_
        End Sub
        ''' <summary>
        ''' Fills every result field from the current inputs and can be re-run after inputs change;
        ''' each result is a per-item amount times SLMong.
        ''' </summary>
        Public Sub KL_VMD_new()
            Dim Lop_btl As Double = btl * 0.001
            Dim Xm_m As Double = Xm * 0.001
            Dim Ym_m As Double = Ym * 0.001
            Dim Hdm_m As Double = Hdm * 0.001
            Dim Hcm_m As Double = Hcm * 0.001
            Dim Hcom_m As Double = Hcom * 0.001
            Dim Bcot As Double = Xccot * 0.001
            Dim Bccot As Double = Yccot * 0.001
            Dim CDTN_m As Double = CDTN * 0.001
            ' Depth in metres. Example: Hdm 300, Hcm 200, Hcom 500, btl 100 and CDTN 0 give 0.3 +
            ' 0.2 + 0.5 + 0.1 = 1.1.
            Dim H_dao As Double = Hdm_m + Hcm_m + Hcom_m + Lop_btl - CDTN_m
            ' The bottom of the pit is the plan plus 0.2 m on each axis; Xm = 1500 gives An_Me =
            ' 1.7.
            Dim An_Me As Double = Xm_m + 0.2
            Dim Bn_Me As Double = Ym_m + 0.2
            ' Each top side widens by twice the depth times 0.58, rounded to two decimals: 1.7 + 2
            ' * 1.1 * 0.58 = 2.976 becomes 2.98.
            Dim a_me As Double = Math.Round(An_Me + 2 * H_dao * 0.58, 2)
            Dim b_me As Double = Math.Round(Bn_Me + 2 * H_dao * 0.58, 2)
            ' The prismoidal volume h/6 * (bottom + (sum of lengths) * (sum of widths) + top) of a
            ' pit with rectangular ends. With the numbers above: 1.1/6 * (2.89 + 4.68 * 4.68 +
            ' 8.8804) = 6.173, and 80% of it gives 4.939 for SLMong = 1.
            dao_dat_may_md = 0.8 * SLMong * (H_dao / 6 * (An_Me * Bn_Me + (An_Me + a_me) * (Bn_Me + b_me) + a_me * b_me))
            ' The text shows H_dao/6 rounded to two decimals, 0.18 in the example, while the
            ' number above uses the unrounded 0.18333.
            dao_dat_may_mds = "80%*" & SLMong & "*(" & Math.Round(H_dao / 6, 2) & "*(" & An_Me & "*" & Bn_Me & "+(" & An_Me & "+" & a_me & ")*" & "(" & Bn_Me & "+" & b_me & ")+" & a_me & "*" & b_me & "))"
            ' The same volume at 20%, so this and dao_dat_may_md always add up to the full pit
            ' volume.
            dao_dat_thucong_md = 0.2 * SLMong * (H_dao / 6 * (An_Me * Bn_Me + (An_Me + a_me) * (Bn_Me + b_me) + a_me * b_me))
            dao_dat_thucong_mds = "20%*" & SLMong & "*(" & Math.Round(H_dao / 6, 2) & "*(" & An_Me & "*" & Bn_Me & "+(" & An_Me & "+" & a_me & ")*" & "(" & Bn_Me & "+" & b_me & ")+" & a_me & "*" & b_me & "))"
            ' One third of the same pit volume, 2.058 in the example.
            dap_dat_md = 1 / 3 * SLMong * (H_dao / 6 * (An_Me * Bn_Me + (An_Me + a_me) * (Bn_Me + b_me) + a_me * b_me))
            dap_dat_mds = "1/3*" & SLMong & "*(" & Math.Round(H_dao / 6, 2) & "*(" & An_Me & "*" & Bn_Me & "+(" & An_Me & "+" & a_me & ")*" & "(" & Bn_Me & "+" & b_me & ")+" & a_me & "*" & b_me & "))"
            ' Perimeter of the enlarged plan times the layer thickness: 2 * (1.7 + 1.7) * 0.1 =
            ' 0.68 for a 1500 mm square plan.
            VK_lot_md = SLMong * 2 * (Xm_m + 0.2 + (Ym_m + 0.2)) * Lop_btl
            VK_lot_mds = SLMong & "*2*(" & Xm_m + 0.2 & "+" & Ym_m + 0.2 & ")*" & Lop_btl
            ' Enlarged plan area times the same thickness: 1.7 * 1.7 * 0.1 = 0.289.
            BT_lot_md = SLMong * (Xm_m + 0.2) * (Ym_m + 0.2) * Lop_btl
            BT_lot_mds = SLMong & "*" & Xm_m + 0.2 & "*" & Ym_m + 0.2 & "*" & Lop_btl
            ' Counts only the vertical faces of the pad over Hdm and of the stub over Hcom; the
            ' tapered part over Hcm adds no area. Example: 2 * 3.0 * 0.3 + 2 * 0.6 * 0.5 = 2.4.
            VK_md = SLMong * (2 * (Xm_m + Ym_m) * Hdm_m + 2 * (Bccot + Bcot) * Hcom_m)
            VK_mds = SLMong & "*(" & 2 & "*(" & Xm_m & "+" & Ym_m & ")*" & Hdm_m & "+" & 2 & "*(" & Bccot & "+" & Bcot & ")*" & Hcom_m & ")"
            ' NL_thep starts at zero and collects one item's bar total from four terms; each term
            ' rounds the per-bar amount to two decimals and then multiplies it by an unrounded
            ' count.
            Dim NL_thep As Double
            ' Every rebar term multiplies this factor by a length in mm and a diameter squared in
            ' mm.
            Dim KL_rieng_thep_D10 As Double = 0.000006165375582669968
            ' Bars along X: per-bar amount from Xm - 50, count from (Ym - 50) / SLfaX + 1. With Xm
            ' = Ym = 1500, DKfaX = 12 and SLfaX = 200 that is 1.29 * 8.25 = 10.64; counts are not
            ' rounded to whole bars.
            NL_thep = NL_thep + Math.Round((Xm - 50) * KL_rieng_thep_D10 * DKfaX ^ 2, 2) * ((Ym - 50) / SLfaX + 1)
            ' Mirror of the X term, with the roles of Xm and Ym swapped and DKfaY and SLfaY in
            ' place of the X values.
            NL_thep = NL_thep + Math.Round((Ym - 50) * KL_rieng_thep_D10 * DKfaY ^ 2, 2) * ((Xm - 50) / SLfaY + 1)
            ' Vertical bars: length is thep_chan_Cot_MD() plus the three heights plus
            ' Neo_thep_MD() times DKfaC rounded to whole mm, priced at DKfaC and counted SLfaCX +
            ' SLfaCY times.
            NL_thep = NL_thep + Math.Round((thep_chan_Cot_MD() + Hdm + Hcm + Hcom + Math.Round(Neo_thep_MD() * DKfaC, 0)) * KL_rieng_thep_D10 * DKfaC ^ 2, 2) * (SLfaCX + SLfaCY)
            ' Loop bars: 2 * (Xc - 2bvc + Yc - 2bvc + 50) mm each. Xc = Yc = 300 and bvc = 25 give
            ' 1100 mm; with DKdai 6, Adai 150 and heights summing to 1000 that is 0.24 * 7.67 =
            ' 1.84.
            NL_thep = NL_thep + Math.Round((Xc - 2 * bvc + (Yc - 2 * bvc) + 50) * 2 * KL_rieng_thep_D10 * DKdai ^ 2, 2) * ((Hdm + Hcm + Hcom) / Adai + 1)
            thep_md = SLMong * NL_thep
            ' The text gives only SLMong times the rounded NL_thep, not the four terms behind it.
            thep_mds = "Thép cổ cột và thép đế móng: " & SLMong & "*" & Math.Round(NL_thep, 2)
            ' Pad prism plus stub prism plus a prismoidal taper over Hcm from the pad plan up to
            ' (Bcot + 0.1) by (Bccot + 0.1). Example: 0.675 + 0.045 + 0.2/6 * (2.25 + 1.9 * 1.9 +
            ' 0.16) = 0.921.
            BT_md = SLMong * (Xm_m * Ym_m * Hdm_m + Bccot * Bcot * Hcom_m + Hcm_m / 6 * (Xm_m * Ym_m + (Xm_m + (Bcot + 0.1)) * (Ym_m + (Bccot + 0.1)) + (Bccot + 0.1) * (Bcot + 0.1)))
            BT_mds = SLMong & "*(" & Xm_m & "*" & Ym_m & "*" & Hdm_m & "+" & Bccot & "*" & Bcot & "*" & Hcom_m & "+(" & Hcm_m & "/" & 6 & ")*(" & Xm_m & "*" & Ym_m & "+(" & Xm_m & "+" & Bcot + 0.1 & ")*(" & Ym_m & "+" & Bccot + 0.1 & ")+" & Bccot + 0.1 & "*" & Bcot + 0.1 & "))"
            ' Plan widened by twice btl on each axis, times DayDemCat converted to metres: 1.7 *
            ' 1.7 * 0.2 = 0.578 for DayDemCat 200.
            DemCat = SLMong * (Xm_m + 2 * Lop_btl) * (Ym_m + 2 * Lop_btl) * DayDemCat * 0.001
            DemCats = "Đệm cát " & SLMong & "*" & Xm_m + 2 * Lop_btl & "*" & Ym_m + 2 * Lop_btl & "*" & DayDemCat * 0.001
            ' The plan area is multiplied by MatdoCu, multiplied by the length in m, then divided
            ' by 100. Example: 1.6 x 1.6 m, MatdoCu = 25 and Lcu = 4000 give 2.56 * 25 * 4 / 100
            ' = 2.56 per footing.
            CuTram = SLMong * ((Xm_m + 2 * Lop_btl) * (Ym_m + 2 * Lop_btl) * MatdoCu * Lcu * 0.001) / 100
            ' Mirrors the CuTram sum as text, with Lcu shown in metres.
            CuTrams = "Cừ tràm L=" & Lcu * 0.001 & "m, ĐK=" & DKcu & "mm, mật độ " & MatdoCu & "Cây/M2: " & SLMong & "*" & "((" & Xm_m + 2 * Lop_btl & "*" & Ym_m + 2 * Lop_btl & "*" & MatdoCu & ")*" & Lcu * 0.001 & ")/" & 100
        End Sub
        ''' <summary>
        ''' Writes only the 44 inputs, each followed by '$', so the string ends with '$'; computed
        ''' results are not included. TenCK is written as is, so a '$' inside it adds an extra field
        ''' for any reader that splits on '$'.
        ''' </summary>
        Public Function TongHopDuLieu() As String
            Dim strKQ As String = ""
            strKQ = strKQ & TenCK & "$"
            strKQ = strKQ & SLMong & "$"
            strKQ = strKQ & LoaiMong & "$"
            strKQ = strKQ & Xm & "$"
            strKQ = strKQ & Ym & "$"
            strKQ = strKQ & Xccot & "$"
            strKQ = strKQ & Yccot & "$"
            strKQ = strKQ & Xc & "$"
            strKQ = strKQ & Yc & "$"
            strKQ = strKQ & Hcom & "$"
            strKQ = strKQ & Hcm & "$"
            strKQ = strKQ & Hdm & "$"
            strKQ = strKQ & Xcc & "$"
            strKQ = strKQ & ycc & "$"
            strKQ = strKQ & X1 & "$"
            strKQ = strKQ & Y1 & "$"
            strKQ = strKQ & CDN & "$"
            strKQ = strKQ & CDTN & "$"
            strKQ = strKQ & Giang & "$"
            strKQ = strKQ & CDG & "$"
            strKQ = strKQ & Hg & "$"
            strKQ = strKQ & btl & "$"
            strKQ = strKQ & HaiLopThep & "$"
            strKQ = strKQ & NoiThepSoLe & "$"
            strKQ = strKQ & bv & "$"
            strKQ = strKQ & NhaCongNghiep & "$"
            strKQ = strKQ & ThepDeCoNeo & "$"
            strKQ = strKQ & ThepDuoiX & "$"
            strKQ = strKQ & bvc & "$"
            strKQ = strKQ & MongCuTram & "$"
            strKQ = strKQ & Lcu & "$"
            strKQ = strKQ & DKcu & "$"
            strKQ = strKQ & MatdoCu & "$"
            strKQ = strKQ & DayDemCat & "$"
            strKQ = strKQ & MongDemCat & "$"
            strKQ = strKQ & SLfaCX & "$"
            strKQ = strKQ & SLfaCY & "$"
            strKQ = strKQ & DKfaC & "$"
            strKQ = strKQ & DKdai & "$"
            strKQ = strKQ & Adai & "$"
            strKQ = strKQ & DKfaX & "$"
            strKQ = strKQ & DKfaY & "$"
            strKQ = strKQ & SLfaX & "$"
            strKQ = strKQ & SLfaY & "$"
            Return strKQ
        End Function
    End Class

    ''' <summary>
    ''' Declared without New, so it stays Nothing until some caller assigns a list.
    ''' </summary>
    Public SYS_LIST_VMD_new As List(Of VMDNew)
    ''' <summary>
    ''' Created when the module is first initialised and shared by every user of the module.
    ''' </summary>
    Public sys_MongDonNew As New cls_SYS_MongDonNew_info
    ''' <summary>
    ''' Two Nothing values count as equal, one Nothing as unequal, and otherwise the strings are
    ''' compared after upper-casing both.
    ''' </summary>
    Public Function Eq(ByVal str1 As String, ByVal str2 As String) As Boolean
        If str1 Is Nothing AndAlso str2 Is Nothing Then
            Return True
        End If
        If str1 Is Nothing OrElse str2 Is Nothing Then
            Return False
        End If
        ' ToUpper uses the current culture, so the comparison follows that culture's case rules.
        Return str1.ToUpper() = str2.ToUpper()
    End Function
    ''' <summary>
    ''' Draws a right-hand note: the arrow at (x1, y1), a rise of H, then a shelf of L + 2.5 text
    ''' heights, with every point shifted by (x0, y0). If caochu_MD() returns 2.5, with x1 = 0, H =
    ''' 10 and L = 30, the shelf ends at 36.25 and the content text starts at 30, raised 0.56.
    ''' </summary>
    Sub KyHieuFaR1(x1 As Double, y1 As Double, H As Double, L As Double, TextNoiDung As String, TextKyHieu As String, x0 As Double, y0 As Double)
        Dim Xf = x1
        Dim Yf = y1 + H
        ' X2 is the shelf end, and the circle and symbol text are placed from it, so changing this
        ' moves the whole label.
        Dim X2 As Double = Xf + L + 2.5 * caochu_MD()
        Dim Y2 = Yf
        Try
            ' Always draws into the active document, not into a database passed in, so it must run
            ' while a drawing is active.
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' Mở BlockTable và BlockTableRecord
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                ' Model space is opened for write because every entity below is appended to it.
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Tạo một đối tượng Leader
                Dim leader As New Leader
                leader.SetDatabaseDefaults()
                ' Three vertices in order: arrow tip, top of the vertical rise, shelf end.
                leader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                leader.AppendVertex(New Point3d(Xf + x0, Yf + y0, 0))
                leader.AppendVertex(New Point3d(X2 + x0, Y2 + y0, 0))
                Dim acDimStyleTbl As DimStyleTable
                acDimStyleTbl = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                ' Takes the dimension style by name from the table; a drawing without "SDIM25"
                ' makes this lookup throw, which jumps to the Catch before Commit, so nothing is
                ' kept.
                leader.DimensionStyle = acDimStyleTbl("SDIM25")
                leader.HasArrowHead = True
                leader.Layer = LA_KHAC()
                ' Thêm đối tượng Leader vào ModelSpace
                btr.AppendEntity(leader)
                ' Each appended entity must also be registered with the transaction, or it is not
                ' managed by it when the transaction commits.
                tr.AddNewlyCreatedDBObject(leader, True)
                ' tạo text
                If TextKyHieu = "" Then
                Else
                    ' The circle is drawn only when TextKyHieu is not empty. It is centred one
                    ' text height past the shelf end with radius of one text height, so its left
                    ' edge touches the shelf end.
                    Dim MyCircleCT As New Circle
                    MyCircleCT.SetDatabaseDefaults()
                    MyCircleCT.Center = New Point3d(X2 + caochu_MD() + x0, Y2 + y0, 0)
                    MyCircleCT.Radius = caochu_MD()
                    MyCircleCT.Layer = LA_KHAC()
                    btr.AppendEntity(MyCircleCT)
                    tr.AddNewlyCreatedDBObject(MyCircleCT, True)
                End If
                ' The symbol text is created whether or not the circle was drawn, centred on the
                ' circle's centre point.
                Dim ACLAYOUT_CT As New DBText
                ACLAYOUT_CT.SetDatabaseDefaults()
                Dim acTextStyleTbl As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                SET_TEXT_STYLE(ACLAYOUT_CT, acTextStyleTbl("STEXT"))
                ACLAYOUT_CT.HorizontalMode = TextHorizontalMode.TextCenter
                ACLAYOUT_CT.VerticalMode = TextVerticalMode.TextVerticalMid
                ' With centre and middle justification, AlignmentPoint rather than Position fixes
                ' where the text sits.
                ACLAYOUT_CT.AlignmentPoint = New Point3d(X2 + caochu_MD() + x0, Y2 + y0, 0)

                ACLAYOUT_CT.Height = caochu_MD()
                ACLAYOUT_CT.TextString = TextKyHieu
                ACLAYOUT_CT.Layer = LA_TEXT()
                ACLAYOUT_CT.WidthFactor = 0.7
                btr.AppendEntity(ACLAYOUT_CT)
                tr.AddNewlyCreatedDBObject(ACLAYOUT_CT, True)
                Dim ACLAYOUT_NOIDUNG As New DBText
                ACLAYOUT_NOIDUNG.SetDatabaseDefaults()
                ' The content text keeps the default left-baseline justification, so Position is
                ' its start: L along the shelf from the rise and a quarter of a text height above
                ' it.
                ACLAYOUT_NOIDUNG.Position = New Point3d(X2 - 2.5 * caochu_MD() + x0, Y2 + caochu_MD() / 4.5 + y0, 0)
                SET_TEXT_STYLE(ACLAYOUT_NOIDUNG, acTextStyleTbl("STEXT"))
                ACLAYOUT_NOIDUNG.Height = caochu_MD()
                ACLAYOUT_NOIDUNG.TextString = TextNoiDung
                ACLAYOUT_NOIDUNG.Layer = LA_TEXT()
                ACLAYOUT_NOIDUNG.WidthFactor = 0.7
                btr.AppendEntity(ACLAYOUT_NOIDUNG)
                tr.AddNewlyCreatedDBObject(ACLAYOUT_NOIDUNG, True)
                ' Commit is the last step; an exception earlier leaves the transaction
                ' uncommitted, and disposing it discards the leader, circle and texts together.
                tr.Commit()
            End Using
        Catch ex As Exception
            ' The exception details are dropped, so the user sees only this fixed message.
            MsgBox("Text ghi chú thép", MsgBoxStyle.Exclamation, "Err Leader")
        End Try
    End Sub
    ''' <summary>
    ''' Left-hand mirror of KyHieuFaR1: the shelf runs to the left, and the circle is drawn even
    ''' when TextKyHieu is empty.
    ''' </summary>
    Sub KyHieuFaL1(x1 As Double, y1 As Double, H As Double, L As Double, TextNoiDung As String, TextKyHieu As String, x0 As Double, y0 As Double)
        Dim Xf = x1
        Dim Yf = y1 + H
        ' With caochu_MD() = 2.5, x1 = 100 and L = 30, the shelf ends at X2 = 63.75.
        Dim X2 As Double = Xf - L - 2.5 * caochu_MD()
        Dim Y2 = Yf
        Try
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' Mở BlockTable và BlockTableRecord
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Tạo một đối tượng Leader
                Dim leader As New Leader
                leader.SetDatabaseDefaults()
                leader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                leader.AppendVertex(New Point3d(Xf + x0, Yf + y0, 0))
                leader.AppendVertex(New Point3d(X2 + x0, Y2 + y0, 0))
                Dim acDimStyleTbl As DimStyleTable
                acDimStyleTbl = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                leader.DimensionStyle = acDimStyleTbl("SDIM25")
                leader.HasArrowHead = True
                leader.Layer = LA_KHAC()
                ' Thêm đối tượng Leader vào ModelSpace
                btr.AppendEntity(leader)
                tr.AddNewlyCreatedDBObject(leader, True)
                ' tạo text
                Dim MyCircleCT As New Circle
                MyCircleCT.SetDatabaseDefaults()
                ' Centred one text height left of the shelf end, so the circle's right edge
                ' touches the shelf end.
                MyCircleCT.Center = New Point3d(X2 - caochu_MD() + x0, Y2 + y0, 0)
                MyCircleCT.Radius = caochu_MD()
                MyCircleCT.Layer = LA_KHAC()
                btr.AppendEntity(MyCircleCT)
                tr.AddNewlyCreatedDBObject(MyCircleCT, True)
                Dim ACLAYOUT_CT As New DBText
                ACLAYOUT_CT.SetDatabaseDefaults()
                Dim acTextStyleTbl As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                SET_TEXT_STYLE(ACLAYOUT_CT, acTextStyleTbl("STEXT"))
                ACLAYOUT_CT.HorizontalMode = TextHorizontalMode.TextCenter
                ACLAYOUT_CT.VerticalMode = TextVerticalMode.TextVerticalMid
                ACLAYOUT_CT.AlignmentPoint = New Point3d(X2 - caochu_MD() + x0, Y2 + y0, 0)
                ACLAYOUT_CT.Height = caochu_MD()
                ACLAYOUT_CT.TextString = TextKyHieu
                ACLAYOUT_CT.Layer = LA_TEXT()
                ACLAYOUT_CT.WidthFactor = 0.7
                btr.AppendEntity(ACLAYOUT_CT)
                tr.AddNewlyCreatedDBObject(ACLAYOUT_CT, True)
                Dim ACLAYOUT_NOIDUNG As New DBText
                ACLAYOUT_NOIDUNG.SetDatabaseDefaults()
                ' On the left side the content text starts at the shelf end X2 and runs back
                ' toward the rise.
                ACLAYOUT_NOIDUNG.Position = New Point3d(X2 + x0, Y2 + caochu_MD() / 4.5 + y0, 0)
                SET_TEXT_STYLE(ACLAYOUT_NOIDUNG, acTextStyleTbl("STEXT"))
                ACLAYOUT_NOIDUNG.Height = caochu_MD()
                ACLAYOUT_NOIDUNG.TextString = TextNoiDung
                ACLAYOUT_NOIDUNG.Layer = LA_TEXT()
                ACLAYOUT_NOIDUNG.WidthFactor = 0.7
                btr.AppendEntity(ACLAYOUT_NOIDUNG)
                tr.AddNewlyCreatedDBObject(ACLAYOUT_NOIDUNG, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Text ghi chú thép", MsgBoxStyle.Exclamation, "Err Leader")
        End Try
    End Sub
    ''' <summary>
    ''' Same layout as KyHieuFaR1, but the text height can be passed in and the shelf is L + 4.5
    ''' text heights long.
    ''' </summary>
    Sub KyHieuFaR(x1 As Double, y1 As Double, H As Double, L As Double, TextNoiDung As String, TextKyHieu As String, x0 As Double, y0 As Double, Optional Htext As Double = -1)
        ' -1 marks an omitted height, so passing -1 explicitly also falls back to caochu_MD().
        If Htext = -1 Then
            Htext = caochu_MD()
        End If
        Dim Xf = x1
        Dim Yf = y1 + H
        ' With Htext = 2, x1 = 0 and L = 30, X2 = 39 and the content text starts at 39 - 9 = 30.
        Dim X2 = Xf + L + 4.5 * Htext
        Dim Y2 = Yf
        Try
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' Mở BlockTable và BlockTableRecord
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Tạo một đối tượng Leader
                Dim leader As New Leader
                leader.SetDatabaseDefaults()
                leader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                leader.AppendVertex(New Point3d(Xf + x0, Yf + y0, 0))
                leader.AppendVertex(New Point3d(X2 + x0, Y2 + y0, 0))
                Dim acDimStyleTbl As DimStyleTable
                acDimStyleTbl = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                leader.DimensionStyle = acDimStyleTbl("SDIM25")
                leader.HasArrowHead = True
                leader.Layer = LA_KHAC()
                ' Thêm đối tượng Leader vào ModelSpace
                btr.AppendEntity(leader)
                tr.AddNewlyCreatedDBObject(leader, True)
                ' tạo text
                If TextKyHieu = "" Then
                Else
                    Dim MyCircleCT As New Circle
                    MyCircleCT.SetDatabaseDefaults()
                    MyCircleCT.Center = New Point3d(X2 + Htext + x0, Y2 + y0, 0)
                    MyCircleCT.Radius = Htext
                    MyCircleCT.Layer = LA_KHAC()
                    btr.AppendEntity(MyCircleCT)
                    tr.AddNewlyCreatedDBObject(MyCircleCT, True)
                End If
                Dim ACLAYOUT_CT As New DBText
                ACLAYOUT_CT.SetDatabaseDefaults()
                Dim acTextStyleTbl As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                SET_TEXT_STYLE(ACLAYOUT_CT, acTextStyleTbl("STEXT"))
                ACLAYOUT_CT.HorizontalMode = TextHorizontalMode.TextCenter
                ACLAYOUT_CT.VerticalMode = TextVerticalMode.TextVerticalMid
                ACLAYOUT_CT.AlignmentPoint = New Point3d(X2 + Htext + x0, Y2 + y0, 0)
                ACLAYOUT_CT.Height = Htext
                ACLAYOUT_CT.TextString = TextKyHieu
                ACLAYOUT_CT.Layer = LA_TEXT()
                ACLAYOUT_CT.WidthFactor = 0.7
                btr.AppendEntity(ACLAYOUT_CT)
                tr.AddNewlyCreatedDBObject(ACLAYOUT_CT, True)
                Dim ACLAYOUT_NOIDUNG As New DBText
                ACLAYOUT_NOIDUNG.SetDatabaseDefaults()
                ' Content starts 4.5 heights before the shelf end, that is at x1 + L, raised Htext
                ' / 4.5.
                ACLAYOUT_NOIDUNG.Position = New Point3d(X2 - 4.5 * Htext + x0, Y2 + Htext / 4.5 + y0, 0)
                SET_TEXT_STYLE(ACLAYOUT_NOIDUNG, acTextStyleTbl("STEXT"))
                ACLAYOUT_NOIDUNG.Height = Htext
                ACLAYOUT_NOIDUNG.TextString = TextNoiDung
                ACLAYOUT_NOIDUNG.Layer = LA_TEXT()
                ACLAYOUT_NOIDUNG.WidthFactor = 0.7
                btr.AppendEntity(ACLAYOUT_NOIDUNG)
                tr.AddNewlyCreatedDBObject(ACLAYOUT_NOIDUNG, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Text ghi chú thép", MsgBoxStyle.Exclamation, "Err Leader")
        End Try
    End Sub
    ''' <summary>
    ''' Left-hand counterpart of KyHieuFaR with the same -1 default for Htext; the circle is always
    ''' drawn.
    ''' </summary>
    Sub KyHieuFaL(x1 As Double, y1 As Double, H As Double, L As Double, TextNoiDung As String, TextKyHieu As String, x0 As Double, y0 As Double, Optional Htext As Double = -1)
        If Htext = -1 Then
            Htext = caochu_MD()
        End If
        Dim Xf = x1
        Dim Yf = y1 + H
        ' The shelf is L + 4.5 Htext long to the left; Htext = 2, x1 = 100 and L = 30 give X2 =
        ' 61.
        Dim X2 = Xf - L - 4.5 * Htext
        Dim Y2 = Yf
        Try
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' Mở BlockTable và BlockTableRecord
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Tạo một đối tượng Leader
                Dim leader As New Leader
                leader.SetDatabaseDefaults()
                leader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                leader.AppendVertex(New Point3d(Xf + x0, Yf + y0, 0))
                leader.AppendVertex(New Point3d(X2 + x0, Y2 + y0, 0))
                Dim acDimStyleTbl As DimStyleTable
                acDimStyleTbl = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                leader.DimensionStyle = acDimStyleTbl("SDIM25")
                leader.HasArrowHead = True
                leader.Layer = LA_KHAC()
                ' Thêm đối tượng Leader vào ModelSpace
                btr.AppendEntity(leader)
                tr.AddNewlyCreatedDBObject(leader, True)
                ' tạo text
                Dim MyCircleCT As New Circle
                MyCircleCT.SetDatabaseDefaults()
                ' The circle's right edge meets the shelf end, as in KyHieuFaL1.
                MyCircleCT.Center = New Point3d(X2 - Htext + x0, Y2 + y0, 0)
                MyCircleCT.Radius = Htext
                MyCircleCT.Layer = LA_KHAC()
                btr.AppendEntity(MyCircleCT)
                tr.AddNewlyCreatedDBObject(MyCircleCT, True)
                Dim ACLAYOUT_CT As New DBText
                ACLAYOUT_CT.SetDatabaseDefaults()
                Dim acTextStyleTbl As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                SET_TEXT_STYLE(ACLAYOUT_CT, acTextStyleTbl("STEXT"))
                ACLAYOUT_CT.HorizontalMode = TextHorizontalMode.TextCenter
                ACLAYOUT_CT.VerticalMode = TextVerticalMode.TextVerticalMid
                ACLAYOUT_CT.AlignmentPoint = New Point3d(X2 - Htext + x0, Y2 + y0, 0)
                ACLAYOUT_CT.Height = Htext
                ACLAYOUT_CT.TextString = TextKyHieu
                ACLAYOUT_CT.Layer = LA_TEXT()
                ACLAYOUT_CT.WidthFactor = 0.7
                btr.AppendEntity(ACLAYOUT_CT)
                tr.AddNewlyCreatedDBObject(ACLAYOUT_CT, True)
                Dim ACLAYOUT_NOIDUNG As New DBText
                ACLAYOUT_NOIDUNG.SetDatabaseDefaults()
                ' The content text starts at the shelf end and reads back toward the rise.
                ACLAYOUT_NOIDUNG.Position = New Point3d(X2 + x0, Y2 + Htext / 4.5 + y0, 0)
                SET_TEXT_STYLE(ACLAYOUT_NOIDUNG, acTextStyleTbl("STEXT"))
                ACLAYOUT_NOIDUNG.Height = Htext
                ACLAYOUT_NOIDUNG.TextString = TextNoiDung
                ACLAYOUT_NOIDUNG.Layer = LA_TEXT()
                ACLAYOUT_NOIDUNG.WidthFactor = 0.7
                btr.AppendEntity(ACLAYOUT_NOIDUNG)
                tr.AddNewlyCreatedDBObject(ACLAYOUT_NOIDUNG, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Text ghi chú thép", MsgBoxStyle.Exclamation, "Err Leader")
        End Try
    End Sub
    ''' <summary>
    ''' Left-hand leader sized from caochu_MD() with a 4.5-height shelf. It also tags both texts
    ''' with Xdata under MIVELIA.ZALDEZO.NOTE that carries idThep. When idThep is omitted it is
    ''' ObjectId.Null.
    ''' </summary>
    Sub KyHieuFaLL(x1 As Double, y1 As Double, H As Double, L As Double, TextNoiDung As String, TextKyHieu As String, x0 As Double, y0 As Double, Optional idThep As ObjectId = Nothing)
        Dim Xf = x1
        Dim Yf = y1 + H
        ' The shelf is L + 4.5 caochu_MD() long, as in KyHieuFaL but with the height always taken
        ' from caochu_MD().
        Dim X2 As Double = Xf - L - 4.5 * caochu_MD()
        Dim Y2 = Yf
        Try
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' Mở BlockTable và BlockTableRecord
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Tạo một đối tượng Leader
                Dim leader As New Leader
                leader.SetDatabaseDefaults()
                leader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                leader.AppendVertex(New Point3d(Xf + x0, Yf + y0, 0))
                leader.AppendVertex(New Point3d(X2 + x0, Y2 + y0, 0))
                Dim acDimStyleTbl As DimStyleTable
                acDimStyleTbl = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                leader.DimensionStyle = acDimStyleTbl("SDIM25")
                leader.HasArrowHead = True
                leader.Layer = LA_KHAC()
                ' Thêm đối tượng Leader vào ModelSpace
                btr.AppendEntity(leader)
                tr.AddNewlyCreatedDBObject(leader, True)
                ' tạo text
                Dim MyCircleCT As New Circle
                MyCircleCT.SetDatabaseDefaults()
                MyCircleCT.Center = New Point3d(X2 - caochu_MD() + x0, Y2 + y0, 0)
                MyCircleCT.Radius = caochu_MD()
                MyCircleCT.Layer = LA_KHAC()
                btr.AppendEntity(MyCircleCT)
                tr.AddNewlyCreatedDBObject(MyCircleCT, True)
                Dim ACLAYOUT_CT As New DBText
                ACLAYOUT_CT.SetDatabaseDefaults()
                Dim acTextStyleTbl As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                SET_TEXT_STYLE(ACLAYOUT_CT, acTextStyleTbl("STEXT"))
                ACLAYOUT_CT.HorizontalMode = TextHorizontalMode.TextCenter
                ACLAYOUT_CT.VerticalMode = TextVerticalMode.TextVerticalMid
                ACLAYOUT_CT.AlignmentPoint = New Point3d(X2 - caochu_MD() + x0, Y2 + y0, 0)
                ACLAYOUT_CT.Height = caochu_MD()
                ACLAYOUT_CT.TextString = TextKyHieu
                ACLAYOUT_CT.Layer = LA_TEXT()
                ACLAYOUT_CT.WidthFactor = 0.7
                btr.AppendEntity(ACLAYOUT_CT)
                tr.AddNewlyCreatedDBObject(ACLAYOUT_CT, True)
                Dim ACLAYOUT_NOIDUNG As New DBText
                ACLAYOUT_NOIDUNG.SetDatabaseDefaults()
                ACLAYOUT_NOIDUNG.Position = New Point3d(X2 + x0, Y2 + caochu_MD() / 4.5 + y0, 0)
                SET_TEXT_STYLE(ACLAYOUT_NOIDUNG, acTextStyleTbl("STEXT"))
                ACLAYOUT_NOIDUNG.Height = caochu_MD()
                ACLAYOUT_NOIDUNG.TextString = TextNoiDung
                ACLAYOUT_NOIDUNG.Layer = LA_TEXT()
                ACLAYOUT_NOIDUNG.WidthFactor = 0.7
                btr.AppendEntity(ACLAYOUT_NOIDUNG)
                tr.AddNewlyCreatedDBObject(ACLAYOUT_NOIDUNG, True)

                ' Tagged after both texts are registered and before Commit, so a failure here also
                ' discards the leader, circle and texts.
                Xdatas.AddXdata(ACLAYOUT_CT, "MIVELIA.ZALDEZO.NOTE", New Object() {"SH", idThep})
                ' The content text gets the same application name and idThep as the symbol text
                ' but a different leading marker, so the two can be told apart.
                Xdatas.AddXdata(ACLAYOUT_NOIDUNG, "MIVELIA.ZALDEZO.NOTE", New Object() {"1SL1DK", idThep})
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Text ghi chú thép", MsgBoxStyle.Exclamation, "Err Leader")
        End Try
    End Sub


End Module
