' Works out a total steel quantity for a footing and draws elevation pieces: beam edges, ground
' lines with level labels, and column sides. TinhTongThep takes its values from a "$"-separated
' parameter string plus the dimensions passed as arguments, and adds up rounded per-group terms.
' Every drawing routine hands its coordinates to mdl_ve helpers with the same x0, y0 pair and
' always returns ObjectId.Null, so callers get no entity handle back.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.HinhKhoi3d
Imports System.Runtime.InteropServices.Marshal

Partial Public Class cls_mongDonNew
    ''' <summary>
    ''' Declared without an As clause, so it returns Object, which holds the Double total. Every
    ''' term has the same form: length times SLA times DK6Plus times the square of a parsed
    ''' parameter. Each term is rounded to 2 decimals and then multiplied by a count. SLCauKien,
    ''' TenCK, L and B beyond the sums, and several parsed fields are never used.
    ''' </summary>
    Public Shared Function TinhTongThep(Strings As String, B1 As Double, B2 As Double, B3 As Double, L1 As Double, L2 As Double, L3 As Double, H1 As Double, H2 As Double, H3 As Double, SLA As Double, TenCK As String, SLCauKien As Double)
        Dim strarray() As String
        ' Index 0 is never read, and the string needs at least 41 fields, or reading strarray(40)
        ' throws. A field that TryParse cannot read leaves its variable at 0.
        strarray = Strings.Split("$"c)
        Dim B01, B02, H01, H02, R1, Khep1, R2, Khep2, DayBe, DayMong, CachLop As Double
        Dim KhoangCachThep, KhoangCachThepPhu, SLtb, SLThepPhu As Double
        Dim DKDai, KieuThep, Khep3, Khep4, R3 As Double
        Dim TrongLuong_G, TrongLuong_C, TongTrongLuong As Double
        Dim DayGiangTrai, DayGiangPhai As Double
        Double.TryParse(strarray(1), B01)
        Double.TryParse(strarray(6), B02)
        Double.TryParse(strarray(7), H01)
        Double.TryParse(strarray(11), R1)
        Double.TryParse(strarray(12), Khep1)
        Double.TryParse(strarray(20), R2)
        Double.TryParse(strarray(21), Khep2)
        Double.TryParse(strarray(22), DayGiangTrai)
        Double.TryParse(strarray(23), DayGiangPhai)
        Double.TryParse(strarray(24), CachLop)
        Double.TryParse(strarray(25), DKDai)
        Double.TryParse(strarray(26), KhoangCachThep)
        Double.TryParse(strarray(27), KhoangCachThepPhu)
        Double.TryParse(strarray(28), SLtb)
        Double.TryParse(strarray(29), SLThepPhu)
        Double.TryParse(strarray(30), DayMong)
        Double.TryParse(strarray(35), DayBe)
        Double.TryParse(strarray(36), H02)
        Double.TryParse(strarray(37), KieuThep)
        Double.TryParse(strarray(38), Khep3)
        Double.TryParse(strarray(39), Khep4)
        Double.TryParse(strarray(40), R3)
        Dim i As Integer
        ' With H1+H2+H3 = 1000, R3 = 50 and KhoangCachThep = 200, this gives ceiling(800/200)+1 =
        ' 5. A zero spacing makes the count infinite, or NaN if the numerator is also zero.
        Dim So_Vong_Don As Double = Math.Ceiling((H1 + H2 + H3 - R3 - 150) / KhoangCachThep) + 1
        Dim ViTriDau As Double = 15
        ' With a B total of 1200, DayBe = 50 and SLThepPhu = 200, this gives ceiling(1100/200)+1 =
        ' 7. The next line divides the L span by DayMong in the same way.
        Dim SoThanhNgangB As Double = Math.Ceiling((B1 + B2 + B3 - 2 * DayBe) / SLThepPhu) + 1
        Dim SoThanhNgangL As Double = Math.Ceiling((L1 + L2 + L3 - 2 * DayBe) / DayMong) + 1
        Dim Tong_Thanh_Doc As Double = DayGiangTrai + DayGiangPhai
        Dim DK6Plus As Double = 6.165375582669968E-06
        Dim Tong_Thep_Mong As Double
        Dim A, B As Double
        ' Only the signs of Khep3 and Khep2 matter. If Khep2 > 0, straight bars plus extended bars
        ' are counted, whatever Khep3 is. If only Khep3 > 0, only extended bars are counted. If
        ' neither is positive, only straight bars are counted. An extended bar is longer by
        ' 2*(H1-2*DayBe).
        If Khep3 > 0 AndAlso Khep2 > 0 Then
            ' Bars running along L are counted with the B-direction count. Example: a span of
            ' 1100, SLA 1 and a squared value of 12² give 0.9766, which rounds to 0.98; times 7
            ' bars this adds 6.86.
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((L1 + L2 + L3 - 2 * DayBe) * SLA * DK6Plus * KhoangCachThepPhu ^ 2, 2) * SoThanhNgangB
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((B1 + B2 + B3 - 2 * DayBe) * SLA * DK6Plus * SLtb ^ 2, 2) * SoThanhNgangL
            ' thep cac chong
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((L1 + L2 + L3 - 2 * DayBe + 2 * (H1 - 2 * DayBe)) * SLA * DK6Plus * KhoangCachThepPhu ^ 2, 2) * SoThanhNgangB
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((B1 + B2 + B3 - 2 * DayBe + 2 * (H1 - 2 * DayBe)) * SLA * DK6Plus * SLtb ^ 2, 2) * SoThanhNgangL
        ElseIf Khep3 > 0 AndAlso Khep2 <= 0 Then
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((L1 + L2 + L3 - 2 * DayBe + 2 * (H1 - 2 * DayBe)) * SLA * DK6Plus * KhoangCachThepPhu ^ 2, 2) * SoThanhNgangB
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((B1 + B2 + B3 - 2 * DayBe + 2 * (H1 - 2 * DayBe)) * SLA * DK6Plus * SLtb ^ 2, 2) * SoThanhNgangL
        ElseIf Khep3 <= 0 AndAlso Khep2 > 0 Then
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((L1 + L2 + L3 - 2 * DayBe) * SLA * DK6Plus * KhoangCachThepPhu ^ 2, 2) * SoThanhNgangB
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((B1 + B2 + B3 - 2 * DayBe) * SLA * DK6Plus * SLtb ^ 2, 2) * SoThanhNgangL
            ' thep cac chong
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((L1 + L2 + L3 - 2 * DayBe + 2 * (H1 - 2 * DayBe)) * SLA * DK6Plus * KhoangCachThepPhu ^ 2, 2) * SoThanhNgangB
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((B1 + B2 + B3 - 2 * DayBe + 2 * (H1 - 2 * DayBe)) * SLA * DK6Plus * SLtb ^ 2, 2) * SoThanhNgangL
        Else
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((L1 + L2 + L3 - 2 * DayBe) * SLA * DK6Plus * KhoangCachThepPhu ^ 2, 2) * SoThanhNgangB
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((B1 + B2 + B3 - 2 * DayBe) * SLA * DK6Plus * SLtb ^ 2, 2) * SoThanhNgangL
        End If

        Dim Kho As Double
        ' thep_chan_Cot_MD() and Neo_thep_MD() are called anew in each term. A is the height sum
        ' less DayBe and 2*ViTriDau (30), plus 10.
        If KieuThep = 1 Then
            A = -DayBe - 2 * ViTriDau + 10 + H1 + H2 + H3
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((thep_chan_Cot_MD() + A) * SLA * DK6Plus * CachLop ^ 2, 2) * Tong_Thanh_Doc
        ElseIf H02 = 1 AndAlso Tong_Thanh_Doc >= 4 Then
            A = -DayBe - 2 * ViTriDau + 10 + H1 + H2 + H3 + Math.Round(Neo_thep_MD() * CachLop, 0)
            B = -DayBe - 2 * ViTriDau + 10 + H1 + H2 + H3 + 2 * Math.Round(Neo_thep_MD() * CachLop, 0)
            ' Because the branch needs at least 4 bars, this takes Kho = 2 only when there are
            ' exactly 4. For 6 bars, Kho = 4 and Kho1 = 2.
            If Tong_Thanh_Doc <= 4 Then
                Kho = Tong_Thanh_Doc / 2
            Else
                Kho = 4
            End If
            Dim Kho1 As Double = Tong_Thanh_Doc - Kho
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((thep_chan_Cot_MD() + A) * SLA * DK6Plus * CachLop ^ 2, 2) * Kho
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((thep_chan_Cot_MD() + B) * SLA * DK6Plus * CachLop ^ 2, 2) * Kho1

        Else
            ' Covers KieuThep ≠ 1 when H02 ≠ 1 or there are fewer than 4 bars. Every bar gets a
            ' single anchorage addition.
            A = -DayBe - 2 * ViTriDau + 10 + H1 + H2 + H3 + Math.Round(Neo_thep_MD() * CachLop, 0)
            Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((thep_chan_Cot_MD() + A) * SLA * DK6Plus * CachLop ^ 2, 2) * Tong_Thanh_Doc

        End If

        Dim TL_Dai_Vong_Don As Double
        ' The comparison is exact. Any DKDai other than 6, 8 or 10, including an unparsed 0, takes
        ' the 100 addition.
        If DKDai = 6 Then
            TL_Dai_Vong_Don = 50
        ElseIf DKDai = 8 Then
            TL_Dai_Vong_Don = 60
        ElseIf DKDai = 10 Then
            TL_Dai_Vong_Don = 80
        Else
            TL_Dai_Vong_Don = 100
        End If
        ' Example: B02 300, H01 500, R3 25 and DKDai 8 give (250+450+60)*2 = 1520. Then
        ' 1520*6.1654E-06*64 ≈ 0.60 per loop, and times 5 loops this is 3.0.
        Tong_Thep_Mong = Tong_Thep_Mong + Math.Round((B02 - 2 * R3 + (H01 - 2 * R3) + TL_Dai_Vong_Don) * 2 * SLA * DK6Plus * DKDai ^ 2, 2) * So_Vong_Don
        TinhTongThep = Tong_Thep_Mong
    End Function

    ''' <summary>
    ''' Draws two parallel lines of length L going left from x1, at y1 and y1-Hg. NetCatY joins
    ''' their far ends at x1-L on LA_KHAC.
    ''' </summary>
    Public Shared Function Ve_Giang_L(ByVal x1 As Double, ByVal y1 As Double, ByVal Hg As Double, ByVal L As Double, ByVal x0 As Double, ByVal y0 As Double) As ObjectId
        Ve_Giang_L = ObjectId.Null
        mdl_ve.Addline1(x1, y1, x1 - L, y1, LA_BT, x0, y0, Nothing)
        mdl_ve.Addline1(x1, y1 - Hg, x1 - L, y1 - Hg, LA_BT, x0, y0, Nothing)
        mdl_ve.NetCatY(x1 - L, y1 - Hg, x1 - L, y1, LA_KHAC, 30, x0, y0)
    End Function

    ''' <summary>
    ''' Mirrors Ve_Giang_L to the right, then puts the CAODO_SXC block and a level label at the far
    ''' end. The label is 150 to the right and 62 up.
    ''' </summary>
    Public Shared Function Ve_Giang_R(ByVal x1 As Double, ByVal y1 As Double, ByVal Hg As Double, ByVal CDG As Double, ByVal L As Double, ByVal x0 As Double, ByVal y0 As Double) As ObjectId
        Ve_Giang_R = ObjectId.Null
        mdl_ve.Addline1(x1, y1, x1 + L, y1, LA_BT, x0, y0, Nothing)
        mdl_ve.Addline1(x1, y1 - Hg, x1 + L, y1 - Hg, LA_BT, x0, y0, Nothing)
        mdl_ve.NetCatY(x1 + L, y1 - Hg, x1 + L, y1, LA_KHAC, 30, x0, y0)
        mdl_ve.Insert_Block1(x1 + L, y1, "CAODO_SXC", x0, y0)
        ' "%%p" is AutoCAD's plus/minus code and is used only when CDG is exactly 0. Otherwise the
        ' text is "- " followed by CDG/1000 to two decimals, so 1500 becomes "- 1.50".
        If CDG = 0 Then
            mdl_ve.AddTextSXC(x1 + 150 + L, y1 + 62, "%%p " & (CDG / 1000).ToString("F2"), caochu_MD(), LA_TEXT, 0.7, 0, x0, y0, False)
        Else
            mdl_ve.AddTextSXC(x1 + 150 + L, y1 + 62, "- " & (CDG / 1000).ToString("F2"), caochu_MD(), LA_TEXT, 0.7, 0, x0, y0, False)
        End If
    End Function
    ''' <summary>
    ''' Draws a width-2 polyline going left for L and puts the dat_trai block at the start point.
    ''' </summary>
    Public Shared Function Ve_Dat_L(ByVal x1 As Double, ByVal y1 As Double, ByVal L As Double, ByVal x0 As Double, ByVal y0 As Double) As ObjectId
        Ve_Dat_L = ObjectId.Null
        mdl_ve.AddPL2(x1, y1, x1 - L, y1, LA_KHAC, 2, x0, y0)
        mdl_ve.Insert_Block1(x1, y1, "dat_trai", x0, y0)
    End Function
    Public Shared Function Ve_Dat_R(ByVal x1 As Double, ByVal y1 As Double, ByVal CDTN As Double, ByVal L As Double, ByVal x0 As Double, ByVal y0 As Double) As ObjectId
        Ve_Dat_R = ObjectId.Null
        mdl_ve.AddPL2(x1, y1, x1 + L, y1, LA_KHAC, 2, x0, y0)
        mdl_ve.Insert_Block1(x1, y1, "dat_phai", x0, y0)
        mdl_ve.Insert_Block1(x1 + L, y1, "CAODO_SXC", x0, y0)
        ' The absolute value drops the sign of CDTN, so -1200 and 1200 both print "- 1.20". Only a
        ' zero value gets the "%%p" prefix.
        If Math.Abs(CDTN) = 0 Then
            mdl_ve.AddTextSXC(x1 + 150 + L, y1 + 62, "%%p " & (Math.Abs(CDTN) / 1000).ToString("F2"), caochu_MD(), LA_TEXT, 0.7, 0, x0, y0, False)
        Else
            mdl_ve.AddTextSXC(x1 + 150 + L, y1 + 62, "- " & (Math.Abs(CDTN) / 1000).ToString("F2"), caochu_MD(), LA_TEXT, 0.7, 0, x0, y0, False)
        End If

    End Function
    ''' <summary>
    ''' Draws two verticals of height CaoCot at x1 and x1+RongCot. NetCatX spans their tops on
    ''' LA_KHAC.
    ''' </summary>
    Public Shared Function Ve_Cot_T1(ByVal x1 As Double, ByVal y1 As Double, ByVal RongCot As Double, CaoCot As Double, ByVal x0 As Double, ByVal y0 As Double) As ObjectId
        Ve_Cot_T1 = ObjectId.Null
        mdl_ve.Addline1(x1, y1, x1, y1 + CaoCot, LA_BT, x0, y0, Nothing)
        mdl_ve.Addline1(x1 + RongCot, y1, x1 + RongCot, y1 + CaoCot, LA_BT, x0, y0, Nothing)
        mdl_ve.NetCatX(x1, y1 + CaoCot, x1 + RongCot, y1 + CaoCot, LA_KHAC, 30, x0, y0)

    End Function


End Class
