' Draws the plan view of a single footing in the active AutoCAD document, with every coordinate
' taken relative to (x0, y0). A "$"-separated parameter string is parsed into column, cover, bar
' and lean-concrete values. These values drive the drawing in order: the footing and lean-concrete
' outlines, the column starter bars and ties, the grid axes and dimension chains, the bottom mesh
' bars with their labels, optional unrolled bar views, the title, and the section markers.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports gma
Imports SDK_Office

Partial Public Class cls_mongDonNew
    ''' <summary>
    ''' L1..L3 add up along X and B1..B3 along Y, as the dimension chains below show; the column
    ''' sits inside the middle segments L2 and B2.
    ''' </summary>
    Public Shared Function VeMongMBDon(x0 As Double, y0 As Double, Strings As String, B1 As Double, B2 As Double, B3 As Double, L1 As Double, L2 As Double, L3 As Double, H1 As Double, H2 As Double, H3 As Double, V1 As Double, V2 As Double, V3 As Double, V4 As Double, SH As String, SL As Double, SLA As Double, TenCK As String, SLCauKien As Double) As ObjectId
        Dim ob As ObjectId = ObjectId.Null
        ' The document lock is held for the whole sequence, so every entity added below is written
        ' under one lock.
        Using EDs.DOC().LockDocument()
            ' Fields 1, 6, 7 and 11 to 46 are read, so Strings needs at least 47 fields or the
            ' indexing below throws.
            Dim arr As String() = Strings.Split("$"c)
            'Cốt đỉnh móng
            Dim SIEU_I As Double
            'Kích thước cột
            Dim bc, hc As Double
            'Vị trí trục
            Dim LL2, BB2 As Double
            Dim k1, k2, k3 As Double
            Dim Dps1, Dps2, DPB1, DPB2 As Double
            'Lớp phủ BT lót
            Dim tlot As Double
            Dim BeDaySuon As Double
            Dim D_M2, D_M1, BetDay_bv As Double
            Dim Dmax_Ngang, S_THEP_TEM, Dp1, Dp2, C1Y, C2Y As Double
            'Bê tông lót mở rộng
            Dim lpbt_trai, lpbt_phai, bm, lpbt_tren As Double
            Dim C3X, Dbv_B, Dbv_A, MocThep, SuonTren, D3 As Double
            Dim spt1, spt2, B_suon_mep, B_suon_giua, h0x, h0y As Double
            Dim kh_thep As String

            ' A field that fails to parse leaves its variable at 0 rather than raising an error.
            Double.TryParse(arr(1), SIEU_I) ' Hm: cốt đỉnh móng
            Double.TryParse(arr(6), bc) ' bc: kt tiết diện cột theo phương cạnh 1
            Double.TryParse(arr(7), hc) ' hc: kt tiết diện cột theo phương cạnh 2
            Double.TryParse(arr(11), LL2)
            Double.TryParse(arr(12), BB2)
            Double.TryParse(arr(13), k1)
            Double.TryParse(arr(14), k2)
            Double.TryParse(arr(15), k3)
            Double.TryParse(arr(16), Dps1)
            Double.TryParse(arr(17), Dps2)
            Double.TryParse(arr(18), DPB1)
            Double.TryParse(arr(19), DPB2)
            Double.TryParse(arr(20), tlot)
            Double.TryParse(arr(21), BeDaySuon)
            Double.TryParse(arr(22), D_M2)
            Double.TryParse(arr(23), D_M1)
            Double.TryParse(arr(24), BetDay_bv)
            Double.TryParse(arr(25), Dmax_Ngang) 'Đường kính thép ngang dcn
            Double.TryParse(arr(26), S_THEP_TEM) 'Khoảng cách thép hộp T
            Double.TryParse(arr(27), Dp1)
            Double.TryParse(arr(28), Dp2)
            Double.TryParse(arr(29), C1Y)
            Double.TryParse(arr(30), C2Y)
            Double.TryParse(arr(31), lpbt_trai)
            Double.TryParse(arr(32), lpbt_phai)
            Double.TryParse(arr(33), bm)
            Double.TryParse(arr(34), lpbt_tren)
            Double.TryParse(arr(35), C3X)
            Double.TryParse(arr(36), Dbv_B)
            Double.TryParse(arr(37), Dbv_A)
            Double.TryParse(arr(38), MocThep)
            Double.TryParse(arr(39), SuonTren)
            Double.TryParse(arr(40), D3)
            Double.TryParse(arr(41), spt1)
            Double.TryParse(arr(42), spt2)
            Double.TryParse(arr(43), B_suon_mep)
            Double.TryParse(arr(44), B_suon_giua)
            Double.TryParse(arr(45), h0x)
            Double.TryParse(arr(46), h0y)


            Call HinhMongDon(x0, y0, Strings, LA_BT(), B1, B2, B3, L1, L2, L3, H1, H2, H3, V1, V2, V3, V4, "MB", Khoi3dMongDon, SL, SLA * SL, TenCK, SLCauKien)
            ' The lean-concrete rectangle starts lpbt_trai left of and bm below the footing
            ' origin, so its width is lpbt_trai+L1+L2+L3+lpbt_phai and its height is
            ' bm+B1+B2+B3+lpbt_tren.
            Call HinhHopChuNhat(x0 - lpbt_trai, y0 - bm, "", LA_KHAC(), bm + B1 + B2 + B3 + lpbt_tren, lpbt_trai + L1 + L2 + L3 + lpbt_phai, tlot, "MB", Khoi3dBeTongLot, SL, SLA * SL, TenCK, SLCauKien)

            ' a1..a2 and b_1..b_2 bound the column centred in segments L2 and B2, inset by the
            ' cover D3. For example, L1=1000, L2=600, bc=400 and D3=25 give a1=1125 and a2=1475.
            Dim a1 As Double = (L1 + (L2 - bc) / 2 + D3)
            Dim a2 As Double = (L1 + L2 - (L2 - bc) / 2 - D3)
            Dim b_1 As Double = (B1 + (B2 - hc) / 2 + D3)
            Dim b_2 As Double = (B1 + B2 - (B2 - hc) / 2 - D3)
            ' Counts ties over the full height less D3 and 150 at spacing S_THEP_TEM, plus one.
            ' For example, height 1200, D3=25 and spacing 200 give ceil(5.125)+1=7.
            Dim nth As Double = Math.Ceiling((H1 + H2 + H3 - D3 - 150) / S_THEP_TEM) + 1
            AddTH14(x0, y0, a1, b_1, a2, b_2, 0, TenCK, SLCauKien, "4", Dmax_Ngang, nth, "MIVELIA.MBD.TCT.MB")

            Dim N1 As Double = 15
            Dim ck, dh As Double
            ' Chooses the starter-bar length and mark. Dbv_A=1 uses the bare height-based length
            ' with mark "3". Dbv_B=1 staggers two lengths one anchorage apart, where the anchorage
            ' is Neo_thep_MD() times BetDay_bv rounded, and gives the longer ck mark "3a".
            ' Otherwise a single anchorage is added with mark "3".
            If Dbv_A = 1 Then
                dh = -C3X - 2 * N1 + 10 + H1 + H2 + H3
                ck = dh
                kh_thep = "3"
            Else
                If Dbv_B = 1 Then
                    dh = -C3X - 2 * N1 + 10 + H1 + H2 + H3 + Math.Round(Neo_thep_MD() * BetDay_bv, 0)
                    ck = -C3X - 2 * N1 + 10 + H1 + H2 + H3 + 2 * Math.Round(Neo_thep_MD() * BetDay_bv, 0)
                    kh_thep = "3a"
                Else
                    dh = -C3X - 2 * N1 + 10 + H1 + H2 + H3 + Math.Round(Neo_thep_MD() * BetDay_bv, 0)
                    ck = dh
                    kh_thep = "3"
                End If
            End If

            'Đánh dấu đai hộp góc 1.5 lớp tiếp theo
            Dim lb, ndta2, d1, a2_, dta1, d2 As Double
            ' a2_ is the bar count along the bc side including both corners, and dta1 is their
            ' spacing inside the N1 inset. For example, D_M2=8 gives a2_=4, and the loop places
            ' the 2 intermediate bars on the bottom edge.
            a2_ = (D_M2 - 0) / 2
            dta1 = (bc - 2 * D3 - 2 * N1) / (a2_ - 1)
            For c1 As Integer = 1 To a2_ - 2
                d1 = c1 * dta1
                AddTH6MB(x0 + a1 + N1 + d1, y0 + b_1 + N1, thep_chan_Cot_MD(), ck, TenCK, SLA, kh_thep, BetDay_bv, 1, "MIVELIA.MBD.TCT.MC")
            Next

            'Đánh dấu sườn đai giáp vách
            ndta2 = (D_M1 + 4) / 2
            ' The same scheme is applied along the hc side. D_M1=4 gives ndta2=4, so 2
            ' intermediate bars go on the left edge here and 2 on the right edge further down.
            d2 = (hc - 2 * D3 - 2 * N1) / (ndta2 - 1)
            For c2 As Integer = 1 To ndta2 - 2
                lb = c2 * d2
                AddTH6MB(x0 + a1 + N1, y0 + b_1 + N1 + lb, thep_chan_Cot_MD(), ck, TenCK, SLA, kh_thep, BetDay_bv, 1, "MIVELIA.MBD.TCT.MC")
            Next

            ' With spc=2 the spacings span the whole inset width and height, so the double loop
            ' places exactly the four corner bars.
            Dim spc As Double = 2
            Dim d11, d22 As Double
            d11 = (bc - 2 * D3 - 2 * N1) / (spc - 1)
            d22 = (hc - 2 * D3 - 2 * N1) / (spc - 1)
            For i As Integer = 0 To spc - 1
                For t As Integer = 0 To spc - 1
                    Dim lx3 As Double = i * d11
                    Dim l4 As Double = t * d22
                    ' Under the staggered option, only the upper corners (t=1) take the longer
                    ' length ck and mark "3a". The edge bars placed in the other loops all use ck
                    ' and kh_thep.
                    Dim ckx As Double = If(Dbv_B = 1 AndAlso t = 1, ck, dh)
                    Dim kck As String = If(Dbv_B = 1 AndAlso t = 1, "3a", "3")
                    AddTH6MB(x0 + a1 + N1 + lx3, y0 + b_1 + N1 + l4, thep_chan_Cot_MD(), ckx, TenCK, SLA, kck, BetDay_bv, 1, "MIVELIA.MBD.TCT.MC")
                Next
            Next

            'Đánh dấu đai hộp góc 1.5 lớp tiếp theo
            Dim lbb As Double
            ' Mirrors the bottom-edge bars onto the top edge at b_2-N1, reusing the spacing dta1.
            For c11 As Integer = 1 To a2_ - 2
                lbb = c11 * dta1
                AddTH6MB(x0 + a1 + N1 + lbb, y0 + b_2 - N1, thep_chan_Cot_MD(), ck, TenCK, SLA, kh_thep, BetDay_bv, 1, "MIVELIA.MBD.TCT.MC")
            Next

            'Đánh dấu sườn đai giáp vách
            For c111 As Integer = 1 To ndta2 - 2
                Dim d111x As Double = c111 * d2
                AddTH6MB(x0 + a2 - N1, y0 + b_1 + N1 + d111x, thep_chan_Cot_MD(), ck, TenCK, SLA, kh_thep, BetDay_bv, 1, "MIVELIA.MBD.TCT.MC")
            Next


            ' ab, four text heights, sets how far the grid axes and dimension chains stand off the
            ' footing outline.
            Dim ab As Double = 4 * caochu_MD()


            ' The grid axes pass through LL2 and BB2 and extend ab beyond the footing on both
            ' ends.
            Call Addline3(LL2, -ab, LL2, B1 + B2 + B3 + ab, LA_TRUC(), "ByLayer", 5, x0, y0)
            Call Addline3(-ab, BB2, L1 + L2 + L3 + ab, BB2, LA_TRUC(), "ByLayer", 5, x0, y0)


            'Đáy bên trái.
            If lpbt_trai > 0 Then AddDimSXC(-lpbt_trai, -ab, 0, -ab, 0, -ab - kc2dim(), 0, x0, y0, 0)
            ' The bottom chain is split at the vertical axis. Each segment is dimensioned only
            ' when it has positive length, so an axis lying on an edge yields no zero-length
            ' dimension.
            If LL2 > 0 Then AddDimSXC(0, -ab, LL2, 0 - ab, 0, -ab - kc2dim(), 0, x0, y0, 0)
            If LL2 < L1 + L2 + L3 Then AddDimSXC(LL2, -ab, L1 + L2 + L3, 0 - ab, 0, -ab - kc2dim(), 0, x0, y0, 0)
            If lpbt_phai > 0 Then AddDimSXC(L1 + L2 + L3, -ab, L1 + L2 + L3 + lpbt_phai, 0 - ab, 0, -ab - kc2dim(), 0, x0, y0, 0)


            ' The overall length is dimensioned one spacing further out than the split chain.
            AddDimSXC(0, -ab, L1 + L2 + L3, 0 - ab, 0, -ab - 2 * kc2dim(), 0, x0, y0, 0)

            'Bên trái
            If bm > 0 Then AddDimSXC(-ab, -bm, -ab, 0, -ab - kc2dim(), 0, 90, x0, y0, 0)
            ' The left chain repeats the bottom scheme along Y with rotation 90, split at the
            ' horizontal axis BB2.
            If BB2 > 0 Then AddDimSXC(-ab, 0, -ab, BB2, -ab - kc2dim(), 0, 90, x0, y0, 0)
            If BB2 < B1 + B2 + B3 Then AddDimSXC(-ab, BB2, -ab, B1 + B2 + B3, -ab - kc2dim(), 0, 90, x0, y0, 0)
            If lpbt_tren > 0 Then AddDimSXC(-ab, B1 + B2 + B3 + lpbt_tren, -ab, B1 + B2 + B3, -ab - kc2dim(), 0, 90, x0, y0, 0)
            AddDimSXC(-ab, B1 + B2 + B3, -ab, 0, -ab - 2 * kc2dim(), 0, 90, x0, y0, 0)


            'Tâm cột
            Call Addline3(a1 + N1, b_1 + N1, a2 - N1, b_2 - N1, LA_TRUC(), "ByLayer", 0, x0, y0)
            Call Addline3(a1 + N1, b_2 - N1, a2 - N1, b_1 + N1, LA_TRUC(), "ByLayer", 0, x0, y0)


            ' "%%c" is the AutoCAD diameter symbol, so the tie label reads as diameter, spacing
            ' marker and spacing S_THEP_TEM.
            KyHieuFaR((a1 + a2) / 2, b_1, -250, 50, "%%c" & Dmax_Ngang & ky_hieu_rai_thep_MD() & S_THEP_TEM, "4", x0, y0, -1)

            ' Because + binds tighter than &, D_M2+D_M1 is summed first. For example, 8 and 4 with
            ' diameter 20 give "12%%c20".
            KyHieuFaL((a1 + a2) / 2, (b_1 + b_2) / 2, 0, 150, D_M2 + D_M1 & "%%c" & BetDay_bv, "3", x0, y0, -1)


            'Kích thước
            AddDimSXC(L1, B1 + B2 + kc2dim(), L1 + L2, B1 + B2 + kc2dim(), 0, B1 + B2 + 2 * kc2dim(), 0, x0, y0, 0)
            AddDimSXC(L1 + L2 + kc2dim(), B1, L1 + L2 + kc2dim(), B1 + B2, L1 + L2 + 2 * kc2dim(), 0, 90, x0, y0, 0)

            Dim nt1, nt2 As Double
            ' nt1 and nt2 count the mesh bars across the footing less twice C3X at spacings C1Y
            ' and C2Y, plus one. For example, width 2000, C3X=50 and C1Y=200 give ceil(9.5)+1=11.
            nt1 = Math.Ceiling((B1 + B2 + B3 - 2 * C3X) / C1Y) + 1
            nt2 = Math.Ceiling((L1 + L2 + L3 - 2 * C3X) / C2Y) + 1
            'Thép đứng neo
            AddTH2(x0, y0, C3X, B1 + B2 + B3 - 150, L1 + L2 + L3 - C3X, B1 + B2 + B3 - 150, "T", TenCK, SLA, "1", Dp1, nt1, "MIVELIA.MBD.TCT.MB")

            'Thép đứng neo
            AddTH2(x0, y0, L1 + L2 + L3 - 150, C3X, L1 + L2 + L3 - 150, B1 + B2 + B3 - C3X, "R", TenCK, SLA, "2", Dp2, nt2, "MIVELIA.MBD.TCT.MB")

            ' These label marks "1" and "2" near the top-right corner with diameter and spacing.
            KyHieuFaR(L1 + L2 + L3 - 400, B1 + B2 + B3 - 150, 350, 50, "%%c" & Dp1 & ky_hieu_rai_thep_MD() & C1Y, "1", x0, y0, -1)
            KyHieuFaR(L1 + L2 + L3 - 150, B1 + B2 + B3 - 400, 0, 200, "%%c" & Dp2 & ky_hieu_rai_thep_MD() & C2Y, "2", x0, y0, -1)
            'Neo phần TT
            If TuyenTinh Then
                Dim a0x As Double = caochu_MD()
                Dim a0y As Double = 3 * a0x
                Dim bb As Double = B1 + B2 + B3
                Dim LL As Double = L1 + L2 + L3
                Dim Dt As Double = 10
                Dim Dx1 As Double, Dy1 As Double
                ' Dx1 and Dy1 swap the extra 2*Dt depending on SuonTren, so one layer's hook, of
                ' length H1 minus that value, is 20 shorter than the other's.
                If SuonTren > 0 Then
                    Dy1 = C3X
                    Dx1 = C3X + 2 * Dt
                Else
                    Dy1 = C3X + 2 * Dt
                    Dx1 = C3X
                End If
                Dim tq As Double = y0 - (1000)
                Dim kt2 As Integer = 0
                ' MocThep>0 draws mark "1" with hooks; otherwise it is drawn as a straight bar.
                If MocThep > 0 Then
                    AddTH9_MOC_TuyenTinh(x0, tq - kt2 * a0y, C3X, 0, LL - C3X, 0, H1 - Dx1, "T", LA_TC(), TenCK, SLA, "1", Dp1, nt1, "MIVELIA.MBD.TCT.MB")
                Else
                    AddTH2_TuyenTinh(x0, tq - kt2 * a0y, C3X, 0, LL - C3X, 0, "T", TenCK, SLA, "1", Dp1, nt1, "MIVELIA.MBD.TCT.MB")
                End If
                kt2 = kt2 + 1
                ' The extra "1a" row is added only when BeDaySuon>0, and kt2 then moves to the
                ' next row down.
                If BeDaySuon > 0 Then
                    AddTH9_MOC_TuyenTinh(x0, tq - kt2 * a0y, C3X, 0, LL - C3X, 0, H1 - Dy1, "B", LA_TC(), TenCK, SLA, "1a", Dp1, nt1, "MIVELIA.MBD.TCT.MB")
                    kt2 = kt2 + 1
                End If

                Dim thx As Double = y0
                Dim lth As Double = x0 + LL + 1000
                Dim kth As Integer = 0
                If MocThep > 0 Then
                    AddTH9_MOC_TuyenTinh(lth + kth * a0y, thx, 0, C3X, 0, bb - C3X, H1 - Dx1, "R", LA_TC(), TenCK, SLA, "2", Dp2, nt2, "MIVELIA.MBD.TCT.MB")
                Else
                    AddTH2_TuyenTinh(lth + kth * a0y, thx, 0, C3X, 0, bb - C3X, "R", TenCK, SLA, "2", Dp2, nt2, "MIVELIA.MBD.TCT.MB")
                End If
                kth = kth + 1
                If BeDaySuon > 0 Then
                    Dim ltt As Double = x0 - (1000)
                    AddTH9_MOC_TuyenTinh(ltt, thx, 0, C3X, 0, bb - C3X, H1 - Dy1, "L", LA_TC(), TenCK, SLA, "2a", Dp2, nt2, "MIVELIA.MBD.TCT.MB")
                End If
            End If

            ' The title sits below both bottom dimension chains and shows TenCK with the quantity
            ' SLA.
            AddTextSXC((L1 + L2 + L3) / 2 - 700, -ab - 2 * kc2dim() - 5 * Neo_thep_MD(), "%%uMẶT BẰNG MÓNG " & TenCK & "(SL:" & SLA & ")", caochu_MD() * 1.5, LA_TEXT(), 0.7, 0, x0, y0, False)

            'Tiết diện A-A
            AddPL2(-150, B1 + B2 - 80, -300, B1 + B2 - 80, LA_KHAC(), 2, x0, y0)
            ' Section A-A is marked by short strokes outside the left and right edges at B1+B2-80,
            ' each carrying the letter "A".
            AddTextSXC(-259, B1 + B2 - 80 + 15, "A", caochu_MD() * 1.5, LA_TEXT(), 0.7, 0, x0, y0, False)
            AddPL2(L1 + L2 + L3 + 150, B1 + B2 - 80, L1 + L2 + L3 + 300, B1 + B2 - 80, LA_KHAC(), 2, x0, y0)
            AddTextSXC(L1 + L2 + L3 + 192, B1 + B2 - 80 + 15, "A", caochu_MD() * 1.5, LA_TEXT(), 0.7, 0, x0, y0, False)

            'Tiết diện B-B
            AddPL2(L1 + L2 - 80, B1 + B2 + B3 + 150, L1 + L2 - 80, B1 + B2 + B3 + 300, LA_KHAC(), 2, x0, y0)
            ' Section B-B is marked by vertical strokes above and below the footing at L1+L2-80.
            AddTextSXC(L1 + L2 - 80, B1 + B2 + B3 + 150 + 20, "B", caochu_MD() * 1.5, LA_TEXT(), 0.7, 0, x0, y0, False)
            AddPL2(L1 + L2 - 80, -150, L1 + L2 - 80, -300, LA_KHAC(), 2, x0, y0)
            AddTextSXC(L1 + L2 - 80, -285, "B", caochu_MD() * 1.5, LA_TEXT(), 0.7, 0, x0, y0, False)

            ' Axis bubble blocks "TX" and "TY" are inserted at the outer ends of the horizontal
            ' and vertical grid axes.
            insert_Block1(L1 + L2 + L3 + ab, BB2, "TX", x0, y0)
            insert_Block1(LL2, B1 + B2 + B3 + ab + 220, "TY", x0, y0)
        End Using
        Return ob
    End Function


End Class
