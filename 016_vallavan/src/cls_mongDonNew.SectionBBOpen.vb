' Draws the B-B cross-section of an isolated footing into the active AutoCAD drawing, cut along
' the footing's Y dimension. Local coordinates are offsets from the base point (x0, y0): the
' horizontal axis runs from 0 to Ym across the footing, and the vertical axis is height above the
' footing underside, with the lean-concrete pad below zero. VeMongMC_Open derives segment widths,
' bar lengths and bar counts from its inputs, then calls shared drawing helpers in a fixed order:
' concrete outlines and hatches, surroundings (tie beam, soil, levels, column), bottom mesh and
' optional top mesh, column starter bars, stirrups, dimensions, optional pile or sand layers, and
' finally the title. All of it runs under one document lock.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class cls_mongDonNew

    ''' <summary>
    ''' Switches arrive as Doubles. Giang, HaiLopThep, ThepDeCoNeo, ThepDuoiX, MongCuTram and
    ''' MongDemCat are tested with &gt; 0. NhaCongNghiep and NoiThepSoLe are tested with = 1 or = 0,
    ''' so a value such as NhaCongNghiep = 2 draws no column and no anchorage dimension, yet still
    ''' sizes bars and stirrups by the non-industrial rules.
    ''' </summary>
    Public Shared Function VeMongMC_Open(ByVal x0 As Double,
                                          ByVal y0 As Double,
                                          ByVal TenCK As String,
                                          ByVal SLMong As Double, ' Đầu vào --> Số lượng
                                          ByVal LoaiMong As Double, ' Đầu vào --> Loại móng
                                          ByVal Xm As Double,
                                          ByVal Ym As Double,
                                          ByVal Xccot As Double,
                                          ByVal Yccot As Double,
                                          ByVal Xc As Double,
                                          ByVal Yc As Double,
                                          ByVal Hcom As Double,
                                          ByVal Hcm As Double,
                                          ByVal Hdm As Double,
                                          ByVal Xcc As Double,
                                          ByVal ycc As Double,
                                          ByVal X1 As Double,
                                          ByVal Y1 As Double,
                                          ByVal CDN As Double,
                                          ByVal CDTN As Double,
                                          ByVal Giang As Double,
                                          ByVal CDG As Double,
                                          ByVal Hg As Double,
                                          ByVal btl As Double,
                                          ByVal HaiLopThep As Double,
                                          ByVal NoiThepSoLe As Double,
                                          ByVal bv As Double,
                                          ByVal NhaCongNghiep As Double,
                                          ByVal ThepDeCoNeo As Double,
                                          ByVal ThepDuoiX As Double,
                                          ByVal bvc As Double,
                                          ByVal MongCuTram As Double,
                                          ByVal Lcu As Double,
                                          ByVal DKcu As Double,
                                          ByVal MatdoCu As Double,
                                          ByVal DayDemCat As Double,
                                          ByVal MongDemCat As Double,
                                          ByVal SLfaCX As Double,
                                          ByVal SLfaCY As Double,
                                          ByVal DKfaC As Double,
                                          ByVal DKdai As Double,
                                          ByVal Adai As Double,
                                          ByVal DKfaX As Double,
                                          ByVal DKfaY As Double,
                                          ByVal aFAx As Double,
                                          ByVal aFAy As Double) As ObjectId
        ' kq is not reassigned anywhere below, so the function returns ObjectId.Null. The drawing
        ' is produced entirely through the helper calls.
        Dim kq As ObjectId = ObjectId.Null
        Dim L0 As Double = btl
        Dim Ru As Double = btl
        Dim Rd As Double = btl
        ' All four pad margins equal btl, so the lean-concrete pad projects by its own thickness
        ' on every side. For example, btl = 100 with Ym = 2000 gives a pad 2200 wide. Every R0 > 0
        ' and Rd > 0 test below therefore depends only on whether btl is positive.
        Dim R0 As Double = btl

        ' The lock lets the helpers write to the drawing database when called from outside a
        ' command context, and End Using releases it even if a helper throws.
        Using EDs.DOC().LockDocument()
            ' Joining every input with "$" gives each distinct parameter set its own name, while
            ' identical inputs reproduce the same name. SLMong is not part of it. CStr formats
            ' with the current culture, so the decimal separator in the name follows the machine's
            ' locale.
            Dim Tenbl As String = TenCK & "$" & CStr(LoaiMong) & "$" & CStr(Xm) & "$" & CStr(Ym) & "$" & CStr(Xccot) & "$" & CStr(Yccot) & "$" & CStr(Xc) & "$" & CStr(Yc) & "$" & CStr(Hcom) & "$" & CStr(Hcm) & "$" & CStr(Hdm) & "$" & CStr(Xcc) & "$" & CStr(ycc) & "$" & CStr(X1) & "$" & CStr(Y1) & "$" & CStr(CDN) & "$" & CStr(CDTN) & "$" & CStr(Giang) & "$" & CStr(CDG) & "$" & CStr(Hg) & "$" & CStr(btl) & "$" & CStr(HaiLopThep) & "$" & CStr(SLfaCX) & "$" & CStr(SLfaCY) & "$" & CStr(DKfaC) & "$" & CStr(DKdai) & "$" & CStr(Adai) & "$" & CStr(DKfaX) & "$" & CStr(DKfaY) & "$" & CStr(aFAx) & "$" & CStr(aFAy) & "$" & CStr(L0) & "$" & CStr(Ru) & "$" & CStr(Rd) & "$" & CStr(R0) & "$" & CStr(bv) & "$" & CStr(NoiThepSoLe) & "$" & CStr(NhaCongNghiep) & "$" & CStr(ThepDeCoNeo) & "$" & CStr(ThepDuoiX) & "$" & CStr(bvc) & "$" & CStr(MongCuTram) & "$" & CStr(Lcu) & "$" & CStr(DKcu) & "$" & CStr(MatdoCu) & "$" & CStr(DayDemCat) & "$" & CStr(MongDemCat)
            '---------------------------------------------------------------
            Dim khoang_Xd_Bt_dung_1 As Double = X1
            Dim khoang_Xd_Cotthep_1 As Double = Xccot
            ' The three X segments add back up to Xm: Xccot for the column zone, X1 for one side,
            ' and the remainder for the other. The remainder turns negative if X1 + Xccot exceeds
            ' Xm.
            Dim khoang_Xd_Bt_dung_2 As Double = Xm - X1 - Xccot

            Dim khoang_Yd_Bt_dung_1 As Double = Y1
            Dim khoang_Yd_Cotthep_1 As Double = Yccot
            ' Same split along Y, which is the direction this section is cut. For example, Ym =
            ' 2000, Y1 = 700, Yccot = 600 gives a remainder of 700. In the section,
            ' khoang_Yd_Bt_dung_2 is laid out first from 0, then the column zone, then
            ' khoang_Yd_Bt_dung_1 up to Ym, which is why left-side calls below use the _2 width.
            Dim khoang_Yd_Bt_dung_2 As Double = Ym - Y1 - Yccot

            Dim Hd As Double = Hdm
            Dim Hm As Double = Hcm
            Dim Hc As Double = Hcom
            Dim Ndau As Double = SLMong
            Dim Ntong As Double = SLMong
            Dim SoBTL As String = "VMD"
            Dim soluong As Double = SLMong
            Dim da As Double = 50
            Dim db As Double = 50
            Dim dc As Double = 50
            ' Four fixed values of 50 passed straight through to HinhMongDon.
            Dim dd As Double = 50


            ' Draws the footing body into block Tenbl on the concrete layer. The Y segments go
            ' before the X segments, matching the orientation of this section.
            HinhMongDon(x0, y0, Tenbl, LA_BT(), khoang_Yd_Bt_dung_1, khoang_Yd_Cotthep_1, khoang_Yd_Bt_dung_2, khoang_Xd_Bt_dung_1, khoang_Xd_Cotthep_1, khoang_Xd_Bt_dung_2,
                        Hd, Hm, Hc,
                        da, db, dc, dd, "MC",
                    Khoi3dMongDon, soluong, Ntong * soluong,
                        TenCK, Ndau)
            ' Pad rectangle whose lower-left corner sits R0 left of and btl below the base point.
            ' Its first size is R0 + Ym + Rd, which is the full section width including both
            ' margins.
            HinhHopChuNhat(x0 - R0, y0 - btl, Tenbl, LA_KHAC(),
                           R0 + khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 + Rd,
                           L0 + khoang_Xd_Bt_dung_1 + khoang_Xd_Cotthep_1 + khoang_Xd_Bt_dung_2 + Ru,
                            btl, "MC",
                            Khoi3dBeTongLot,
                            soluong, Ntong * soluong,
                            TenCK, Ndau)
            ' Concrete hatch over the pad only, spanning -R0 to Ym + Rd horizontally and -btl to 0
            ' vertically, in the same local coordinates as the later calls.
            HacthHCN(-R0, -btl, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 + Rd, 0, LA_KHAC(), LA_KHAC(), "AR-CONC", True, hatch_bt_MD, x0, y0)
            ' The pad label is anchored at the right footing edge, at half the pad depth.
            KyHieuFaR(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2, -btl / 2, 0, 150, "LỚP BÊ TÔNG LÓT MÓNG", "", x0, y0, -1)

            ' Dimension chains on the left side are offset by four text heights from the section.
            Dim khoangtang_Cao_Do As Double = 4 * caochu_MD
            Dim khoangtang As Double = 686
            Dim Y_Cao_do_Thep As Double = 0
            If MongCuTram > 0 OrElse MongDemCat > 0 Then
                ' Either a pile or a sand layer occupies the 686 units below the pad (see the
                ' hatches near the end), so the bottom dimension line drops by that amount to
                ' clear it. Without either layer it sits four text heights below zero.
                Y_Cao_do_Thep = 4 * caochu_MD + khoangtang
            Else
                Y_Cao_do_Thep = 4 * caochu_MD
            End If
            '-----------------------------------------------------
            Addline3(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - ycc, -Y_Cao_do_Thep, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - ycc, Hd + Hm + Hc + Neo_thep_MD() * DKfaC, LA_TRUC(), "ByLayer", 5, x0, y0)
            '----------------- Mặt đứng hình ảnh ---------------------------------------
            '----------------------------------------- Giằng -----------------------------------------
            If Giang > 0 Then
                ' Tie beam sides are drawn at the top surface minus CDG. The left piece starts at
                ' the left face of the column zone, and the right piece starts at the right face
                ' of that zone.
                If R0 > 0 Then Ve_Giang_L(khoang_Yd_Bt_dung_2, Hd + Hm + Hc - CDG, Hg, khoang_Yd_Bt_dung_2, x0, y0)
                If Rd > 0 Then Ve_Giang_R(khoang_Yd_Bt_dung_2 + khoang_Yd_Cotthep_1, Hd + Hm + Hc - CDG, Hg, CDG, khoang_Yd_Bt_dung_1, x0, y0)
            End If
            '-------------------------------------------- Đất ven móng ---------------------------------------
            If R0 > 0 Then Ve_Dat_L(khoang_Yd_Bt_dung_2, Hd + Hm + Hc - CDTN, khoang_Yd_Bt_dung_2, x0, y0)
            ' Surrounding soil is drawn on both sides at the top surface minus CDTN, split at the
            ' same column-zone faces as the tie beam.
            If Rd > 0 Then Ve_Dat_R(khoang_Yd_Bt_dung_2 + khoang_Yd_Cotthep_1, Hd + Hm + Hc - CDTN, CDTN, khoang_Yd_Bt_dung_1, x0, y0)
            ' The first level mark sits at the top of the footing, at the right column-zone face.
            ' The second sits at the underside, at the right edge, and carries the depth H - CDN.
            ChenCD_R(khoang_Yd_Bt_dung_2 + khoang_Yd_Cotthep_1, Hd + Hm + Hc, CDN, x0, y0)
            ChenCD_R(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2, 0, Hd + Hm + Hc - CDN, x0, y0)
            ' The column stub is drawn only when NhaCongNghiep = 0. It is centred in the column
            ' zone, starting (Yccot - Yc)/2 inside its left face.
            If NhaCongNghiep = 0 Then Ve_Cot_T1(khoang_Yd_Bt_dung_2 + (khoang_Yd_Cotthep_1 - Yc) / 2, Hd + Hm + Hc, Yc, 100, x0, y0)
            '-------------------------------------------- Cốt thép hàng ngang ---------------------------------------
            Dim ne As Double = System.Math.Ceiling(((khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 2 * bv) / aFAx)) + 1
            ' Count of Y-direction bottom bars across the section: the width inside cover divided
            ' by the spacing, rounded up, plus one end bar. For example, Ym = 2000, bv = 50, aFAy
            ' = 200 gives ceiling(1900/200) + 1 = 11.
            Dim ne_vt As Double = System.Math.Ceiling(((khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 2 * bv) / aFAy)) + 1
            Dim khoang_cc As Double = 10
            ' khoang_cc lifts a bar layer 2 × 10 = 20 above the other and offsets the spacing-2
            ' bars vertically. khoang_cc1 insets those bars 25 horizontally from the cover line.
            Dim khoang_cc1 As Double = 25
            Dim BT1 As Double 'chieu dai 1c dau nhat
            Dim BT2 As Double 'chieu dai 1c dau lon
            ' The two crossing bottom layers sit at cover bv and at bv + 20. ThepDuoiX > 0 puts
            ' the layer drawn with BT1 at bare cover and raises the BT2 layer; otherwise the two
            ' swap. Bar 1 is drawn at height BT2, and the top layer uses Hd - BT1.
            If ThepDuoiX > 0 Then
                BT1 = bv
                BT2 = bv + (2 * khoang_cc)
            Else
                BT1 = bv + (2 * khoang_cc)
                BT2 = bv
            End If
            ' The two-layer cases are the same with or without ThepDeCoNeo. Only the single-layer
            ' case differs: bar 1 becomes an AddTH9T shape whose legs rise to Hd - BT2, instead of
            ' a straight AddTH2 bar.
            If ThepDeCoNeo > 0 Then
                ' With two layers, bars 1 and 2 form the bottom mesh, and bars 1a and 2a repeat
                ' them at the top of the base, measured down from Hd.
                If HaiLopThep > 0 Then
                    '------------------------------------1C đặt cách khoảng cách 1------------------------------------
                    AddTH2(x0, y0, bv, BT2, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - bv, BT2, "B", TenCK, Ntong, "1", DKfaY, ne_vt, "MIVELIA.MBD.TCT.MB")
                    '----------------------------------- 1B khoảng cách 2 -----------------------------------
                    AddTH2MC_Ar(x0 + khoang_cc1 + bv, y0 + bv + khoang_cc, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 2 * bv,
                               khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 2 * (khoang_cc1 + bv),
                               aFAx, TenCK, Ntong, "2", DKfaX, 1, "MIVELIA.MBD.TCT.MC")
                    '-----------------------------------------------------------------------------------------------
                    '---------------------------------1C mặt cắt mặt bên đặt cách khoảng cách 1--------------------------
                    AddTH9(x0, y0, bv, bv, bv, Hd - BT1, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - bv, Hd - BT1, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - bv, bv, TenCK, Ntong, "1a", DKfaY, ne_vt, "MIVELIA.MBD.TCT.MB")
                    '---------------------------------------------------------------------------------------------------------------------------
                    '----------------------------------------------   1D mặt cắt mặt bên khoảng cách 2 -----------------------------
                    AddTH9MC_Ar(x0 + khoang_cc1 + bv, y0 + Hd - bv - khoang_cc, Hd - (2 * bv), khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - (2 * bv), Hd - (2 * bv), khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - (2 * (khoang_cc1 + bv)),
                               aFAx, TenCK, Ntong, "2a", DKfaX, 1, "MIVELIA.MBD.TCT.MC")
                    ' The bar labels read as the diameter symbol (%%c), then the diameter, the
                    ' spacing marker and the spacing. Bottom labels lead 300 downward, and top
                    ' labels lead 200 upward.
                    KyHieuFaR(khoang_cc1 + bv, bv + khoang_cc, -300, 50, "%%c" & CStr(DKfaY) & ky_hieu_rai_thep_MD() & aFAy, "1", x0, y0, -1)
                    KyHieuFaL(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 150, BT2, -300, 50, "%%c" & CStr(DKfaX) & ky_hieu_rai_thep_MD() & aFAx, "2", x0, y0, -1)
                    KyHieuFaR(khoang_cc1 + bv, Hd - bv - khoang_cc, 200, 50, "%%c" & CStr(DKfaY) & ky_hieu_rai_thep_MD() & aFAy, "1a", x0, y0, -1)
                    KyHieuFaL(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 150, Hd - BT1, 200, 50, "%%c" & CStr(DKfaX) & ky_hieu_rai_thep_MD() & aFAx, "2a", x0, y0, -1)
                    '-----------------------------------------------------------------------------------------------------------------------------------------
                Else
                    '------------------------------------1C đặt cách khoảng cách 1------------------------------------
                    AddTH9T(x0, y0, bv, Hd - BT2, bv, BT2, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - bv, BT2, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - bv, Hd - BT2, TenCK, Ntong, "1", DKfaY, ne_vt, "MIVELIA.MBD.TCT.MB")
                    '----------------------------------- 1B khoảng cách 2 -----------------------------------
                    AddTH9MC_Ar(x0 + khoang_cc1 + bv, y0 + bv + khoang_cc, Hd - 2 * bv, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 2 * bv,
                               Hd - 2 * bv, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 2 * (khoang_cc1 + bv),
                               aFAx, TenCK, Ntong, "2", DKfaX, 1, "MIVELIA.MBD.TCT.MC")
                    ' In this single-layer case, label 2 leads upward by 200 because no top-layer
                    ' label occupies that side.
                    KyHieuFaR(khoang_cc1 + bv, bv + khoang_cc, -300, 50, "%%c" & CStr(DKfaY) & ky_hieu_rai_thep_MD() & aFAy, "1", x0, y0, -1)
                    KyHieuFaL(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 150, BT2, 200, 50, "%%c" & CStr(DKfaX) & ky_hieu_rai_thep_MD() & aFAx, "2", x0, y0, -1)
                End If
            Else
                ' This two-layer branch issues the same calls as the ThepDeCoNeo two-layer branch
                ' above.
                If HaiLopThep > 0 Then
                    '------------------------------------1C đặt cách khoảng cách 1------------------------------------
                    AddTH2(x0, y0, bv, BT2, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - bv, BT2, "B", TenCK, Ntong, "1", DKfaY, ne_vt, "MIVELIA.MBD.TCT.MB")
                    '----------------------------------- 1B khoảng cách 2 -----------------------------------
                    AddTH2MC_Ar(x0 + khoang_cc1 + bv, y0 + bv + khoang_cc, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 2 * bv,
                               khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 2 * (khoang_cc1 + bv),
                               aFAx, TenCK, Ntong, "2", DKfaX, 1, "MIVELIA.MBD.TCT.MC")
                    '-----------------------------------------------------------------------------------------------
                    '---------------------------------1C mặt cắt mặt bên đặt cách khoảng cách 1--------------------------
                    AddTH9(x0, y0, bv, bv, bv, Hd - BT1, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - bv, Hd - BT1, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - bv, bv, TenCK, Ntong, "1a", DKfaY, ne_vt, "MIVELIA.MBD.TCT.MB")
                    '---------------------------------------------------------------------------------------------------------------------------
                    '----------------------------------------------   1D mặt cắt mặt bên khoảng cách 2 -----------------------------
                    AddTH9MC_Ar(x0 + khoang_cc1 + bv, y0 + Hd - bv - khoang_cc, Hd - (2 * bv), khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - (2 * bv), Hd - (2 * bv), khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - (2 * (khoang_cc1 + bv)),
                               aFAx, TenCK, Ntong, "2a", DKfaX, 1, "MIVELIA.MBD.TCT.MC")
                    KyHieuFaR(khoang_cc1 + bv, bv + khoang_cc, -300, 50, "%%c" & CStr(DKfaY) & ky_hieu_rai_thep_MD() & aFAy, "1", x0, y0, -1)
                    KyHieuFaL(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 150, BT2, -300, 50, "%%c" & CStr(DKfaX) & ky_hieu_rai_thep_MD() & aFAx, "2", x0, y0, -1)
                    KyHieuFaR(khoang_cc1 + bv, Hd - bv - khoang_cc, 200, 50, "%%c" & CStr(DKfaY) & ky_hieu_rai_thep_MD() & aFAy, "1a", x0, y0, -1)
                    KyHieuFaL(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 150, Hd - BT1, 200, 50, "%%c" & CStr(DKfaX) & ky_hieu_rai_thep_MD() & aFAx, "2a", x0, y0, -1)
                    '-----------------------------------------------------------------------------------------------------------------------------------------
                Else
                    '------------------------------------1C đặt cách khoảng cách 1------------------------------------
                    AddTH2(x0, y0, bv, BT2, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - bv, BT2, "B", TenCK, Ntong, "1", DKfaY, ne_vt, "MIVELIA.MBD.TCT.MB")
                    '----------------------------------- 1B khoảng cách 2 -----------------------------------
                    AddTH2MC_Ar(x0 + khoang_cc1 + bv, y0 + bv + khoang_cc, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 2 * bv,
                               khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 2 * (khoang_cc1 + bv),
                               aFAx, TenCK, Ntong, "2", DKfaX, 1, "MIVELIA.MBD.TCT.MC")
                    '---------------------------------------------------------------------------------------------------------------------------
                    KyHieuFaR(khoang_cc1 + bv, bv + khoang_cc, -300, 50, "%%c" & CStr(DKfaY) & ky_hieu_rai_thep_MD() & aFAy, "1", x0, y0, -1)
                    KyHieuFaL(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - 150, BT2, 200, 50, "%%c" & CStr(DKfaX) & ky_hieu_rai_thep_MD() & aFAx, "2", x0, y0, -1)
                End If
            End If
            '-------------------------------------------- Cốt thép đứng ---------------------------------------
            '-------------------------------------------- 3C Cốt thép đứng đặt cách khoảng cách 1 ---------------------------------------
            Dim ChuthichCot3 As String
            ' Left column bars start at the column's left face plus column cover bvc. For example,
            ' with the left segment 700, Yccot 600, Yc 300 and bvc 25, this gives 700 + 150 + 25 =
            ' 875.
            Dim KhPhu_Cot_canh As Double = khoang_Yd_Bt_dung_2 + (khoang_Yd_Cotthep_1 - Yc) / 2 + bvc 'Điểm đầu cốt đứng
            ' The right column bars end at the column's right face minus cover. With the same
            ' numbers this gives 1125, so the bars span 250 = Yc - 2 × bvc.
            Dim KhPhu_Cot_Canh2 As Double = khoang_Yd_Bt_dung_2 + khoang_Yd_Cotthep_1 - (khoang_Yd_Cotthep_1 - Yc) / 2 - bvc 'Điểm cuối cốt đứng
            ' A bar foot turns outward by thep_chan_Cot_MD() when the left segment is wider than
            ' that length, and inward otherwise.
            Dim khoang_bt1_B As Double = If(khoang_Yd_Bt_dung_2 > thep_chan_Cot_MD(), -thep_chan_Cot_MD(), thep_chan_Cot_MD())
            ' The right foot turns outward unless the right segment is narrower than the foot
            ' length. At exact equality the left foot turns inward and the right foot turns
            ' outward.
            Dim dbanm_tmt As Double = If(khoang_Yd_Bt_dung_1 < thep_chan_Cot_MD(), -thep_chan_Cot_MD(), thep_chan_Cot_MD())
            Dim DoDaicot As Double
            Dim Docot As Double
            ' An industrial building stops the bars at the top of the footing with no lap.
            If NhaCongNghiep = 1 Then
                DoDaicot = Hd + Hm + Hc
                Docot = DoDaicot
                ChuthichCot3 = "3"
            Else
                ' The lap adds Neo_thep_MD() × DKfaC, rounded to a whole unit. With staggered laps
                ' the long bars (Docot) carry twice that length and take mark "3a". For example, a
                ' height of 1500 and a lap of 600 give 2100 and 2700.
                If NoiThepSoLe = 1 Then
                    DoDaicot = Hd + Hm + Hc + System.Math.Round(Neo_thep_MD() * DKfaC, 0)
                    Docot = Hd + Hm + Hc + 2 * System.Math.Round(Neo_thep_MD() * DKfaC, 0)
                    ChuthichCot3 = "3a"
                Else
                    DoDaicot = Hd + Hm + Hc + System.Math.Round(Neo_thep_MD() * DKfaC, 0)
                    Docot = DoDaicot
                    ChuthichCot3 = "3"
                End If
            End If
            ' The left edge bars always take mark "3" and the shorter length DoDaicot, with a
            ' count of SLfaCX / 2. The interior and right bars use Docot, so in the staggered case
            ' the laps alternate.
            AddTH6CC(x0, y0, KhPhu_Cot_canh + khoang_bt1_B,
                                   bv + (2 * khoang_cc),
                                   KhPhu_Cot_canh,
                                      bv + (2 * khoang_cc),
                                   KhPhu_Cot_canh,
                                      DoDaicot,
                 "L",
                                   TenCK, Ntong, "3", DKfaC, SLfaCX / 2, "MIVELIA.MBD.TCT.MB")
            '-------------------------------------------- 3 Cốt thép đứng đặt cách khoảng cách 2 ---------------------------------------
            Dim SlThep_Canh_Chu_4 As Double = (SLfaCY + 4) / 2
            ' Bars along one column face number (SLfaCY + 4)/2, including both corners, and are
            ' spread evenly across Yc - 2 × bvc. For example, SLfaCY = 4 gives 4 positions 250/3 ≈
            ' 83.3 apart.
            Dim Khoang_Cach_4 As Double = (Yc - (2 * bvc)) / (SlThep_Canh_Chu_4 - 1) 'Tính khoảng cách cốt thép đứng
            ' The loop draws only the interior positions, since the corner bars are drawn
            ' separately. Each one is shifted right by i spacings from the left bar and counted as
            ' 2.
            For i As Integer = 1 To SlThep_Canh_Chu_4 - 2
                Dim P_Pox As Double = i * Khoang_Cach_4
                AddTH6CC(x0 + P_Pox,
                                       y0,
                                       KhPhu_Cot_canh + khoang_bt1_B,
                                       bv + (2 * khoang_cc),
                                       KhPhu_Cot_canh,
                                        bv + (2 * khoang_cc),
                                       KhPhu_Cot_canh,
                                        Docot,
                                   "L",
                                   TenCK,
                                   Ntong,
                                   ChuthichCot3,
                                   DKfaC,
                                   2,
                                   "MIVELIA.MBD.TCT.MB")
            Next
            '-------------------------------------------- 3a Cốt thép đứng đặt cách khoảng cách 3 ---------------------------------------
            AddTH6CC(x0, y0,
                                    KhPhu_Cot_Canh2 + dbanm_tmt,
                                    bv + (2 * khoang_cc),
                                    KhPhu_Cot_Canh2,
                                     bv + (2 * khoang_cc),
                                    KhPhu_Cot_Canh2,
                                    If(NoiThepSoLe = 1, Docot, DoDaicot),
                                   "R",
                                   TenCK, Ntong, ChuthichCot3, DKfaC, SLfaCX / 2, "MIVELIA.MBD.TCT.MB")
            '-------------------------------------------- 4 Cốt thép đai ---------------------------------------
            Dim slthepdai_x As Double = 0
            Dim Khoang_Cach_1 As Double = 0
            If NhaCongNghiep = 1 Then
                ' The stirrup zone is the height less cover and the 150 start offset, and the
                ' count is that height divided by Adai, rounded up. The spacing is then stretched
                ' so the stirrups fill the zone exactly.
                slthepdai_x = System.Math.Ceiling(((Hd + Hm + Hc - bvc - 150) / Adai))
                Khoang_Cach_1 = ((Hd + Hm + Hc - bvc - 150) / (slthepdai_x - 1))
            Else
                ' The non-industrial zone runs 50 past the top instead of stopping at cover. For
                ' example, a height of 1500 and Adai 200 give ceiling(1400/200) = 7 stirrups at
                ' 1400/6 ≈ 233.3.
                slthepdai_x = System.Math.Ceiling(((Hd + Hm + Hc + 50 - 150) / Adai))
                Khoang_Cach_1 = ((Hd + Hm + Hc + 50 - 150) / (slthepdai_x - 1))
            End If

            Dim point_Cot_dai As Double
            Dim point_Dai_4 As Double
            Dim point_Dai_5 As Double
            For j As Integer = 0 To slthepdai_x - 1
                point_Cot_dai = j * Khoang_Cach_1
                ' Each stirrup is drawn at its height, starting at the left column bar with the
                ' 150 offset, and sized to the inner column width and depth.
                AddTH14Dai(x0, y0 + point_Cot_dai, KhPhu_Cot_canh, 150, Yc - (2 * bvc), Xc - (2 * bvc), TenCK, Ntong, "4", DKdai, 1, "MIVELIA.MBD.TCT.MC")
                ' The heights of the 5th and 6th stirrups anchor the two labels below. With fewer
                ' than six stirrups the missing height stays 0, so that label sits at the footing
                ' underside.
                If j = 4 Then
                    point_Dai_4 = point_Cot_dai
                End If
                If j = 5 Then
                    point_Dai_5 = point_Cot_dai
                End If
            Next
            ' The stirrup label is placed at mid-width of the column bars.
            KyHieuFaR(KhPhu_Cot_canh + (Yc - (2 * bvc)) / 2, point_Dai_4, 100, khoang_Xd_Cotthep_1 / 2, "%%c" & CStr(DKdai) & ky_hieu_rai_thep_MD() & Adai, "4", x0, y0, -1)
            ' The column bar label shows the total count SLfaCX + SLfaCY with the bar diameter.
            KyHieuFaL(KhPhu_Cot_canh, point_Dai_5 + 50, 0, khoang_Xd_Cotthep_1 / 2, CStr(SLfaCX + SLfaCY) & "%%c" & CStr(DKfaC), "3", x0, y0, -1)
            '-------------------------------------------- Kích thước ---------------------------------------

            If R0 > 0 Then AddDimSXC(-btl, -Y_Cao_do_Thep, 0, -Y_Cao_do_Thep, 0, -Y_Cao_do_Thep - kc2dim, 0, x0, y0, 0)
            ' The bottom chain runs from 0 to the axis line at Ym - ycc. Each part is drawn only
            ' when it has positive length, that is, when ycc lies strictly between 0 and Ym.
            If (ycc) < (khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2) Then AddDimSXC(0, -Y_Cao_do_Thep, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - ycc, 0 - Y_Cao_do_Thep, 0, -Y_Cao_do_Thep - kc2dim, 0, x0, y0, 0)
            If (ycc) > (0) Then AddDimSXC(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 - ycc, -Y_Cao_do_Thep, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2, 0 - Y_Cao_do_Thep, 0, -Y_Cao_do_Thep - kc2dim, 0, x0, y0, 0)
            ' The right pad margin closes the first row. The overall width Ym follows on a second
            ' row, a further kc2dim lower.
            If Rd > 0 Then AddDimSXC(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2, -Y_Cao_do_Thep, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 + btl, 0 - Y_Cao_do_Thep, 0, -Y_Cao_do_Thep - kc2dim, 0, x0, y0, 0)
            'Kích thước dưới chọn móng đơn --> cuối (Móng trong nhà)
            AddDimSXC(0, -Y_Cao_do_Thep, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2, 0 - Y_Cao_do_Thep, 0, -Y_Cao_do_Thep - 2 * kc2dim, 0, x0, y0, 0)
            '------------------------------- Dim có loại đất sau cùng + tên đất
            AddDimSXC(-khoangtang_Cao_Do, -btl, -khoangtang_Cao_Do, 0, 0 - khoangtang_Cao_Do - kc2dim, 0, 90, x0, y0, 0)
            ' The vertical chain on the left stacks pad, base Hd, the optional middle part Hm
            ' (skipped when zero), the column part Hc and, for non-industrial footings, the lap
            ' length above the top.
            AddDimSXC(-khoangtang_Cao_Do, 0, -khoangtang_Cao_Do, Hd, 0 - khoangtang_Cao_Do - kc2dim, 0, 90, x0, y0, 0)
            If Hm > 0 Then AddDimSXC(-khoangtang_Cao_Do, Hd, -khoangtang_Cao_Do, Hd + Hm, 0 - khoangtang_Cao_Do - kc2dim, 0, 90, x0, y0, 0)
            AddDimSXC(-khoangtang_Cao_Do, Hd + Hm, -khoangtang_Cao_Do, Hd + Hm + Hc, 0 - khoangtang_Cao_Do - kc2dim, 0, 90, x0, y0, 0)
            If NhaCongNghiep = 0 Then
                AddDimSXC(-khoangtang_Cao_Do, Hd + Hm + Hc, -khoangtang_Cao_Do, Hd + Hm + Hc + Neo_thep_MD() * DKfaC, 0 - khoangtang_Cao_Do - kc2dim, 0, 90, x0, y0, 0)
            End If
            '------------Dim Cot----------------------------------
            AddDimSXC(-khoangtang_Cao_Do, 0, -khoangtang_Cao_Do, Hd + Hm + Hc, 0 - khoangtang_Cao_Do - 2 * kc2dim, 0, 90, x0, y0, 0)
            ' The column-zone width Yccot is dimensioned just below the footing top.
            AddDimSXC(khoang_Yd_Bt_dung_2, Hd + Hm + Hc - khoangtang_Cao_Do, khoang_Yd_Bt_dung_2 + khoang_Yd_Cotthep_1, Hd + Hm + Hc - khoangtang_Cao_Do, 0, Hd + Hm + Hc - khoangtang_Cao_Do - kc2dim, 0, x0, y0, 0)
            ' Pile foundation: a sand layer DayDemCat thick is hatched under the pad, then piles
            ' are hatched over the 686-deep zone.
            If MongCuTram > 0 Then
                HacthHCN(-R0, -btl - DayDemCat, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 + Rd, -btl, LA_KHAC(), LA_KHAC(), "AR-SAND", False, hatch_bt_MD, x0, y0)
                ' Ten piles are spaced at one tenth of the pad width plus one pile diameter. For
                ' example, btl = 100, Ym = 2000 and DKcu = 100 give a spacing of 230, with the
                ' piles starting at -100, 130 and so on, up to 1970.
                Dim a1 As Double = (R0 + khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 + Rd + DKcu) / 10
                Dim a2 As Double = 0
                For m As Integer = 1 To 10
                    If MongCuTram > 0 Then HacthCuTram(-R0 + a2, -khoangtang, -R0 + a2 + DKcu, -btl, LA_KHAC(), LA_KHAC(), "ANSI34", False, hatch_bt_MD * 3, x0, y0)
                    a2 += a1
                Next
                KyHieuFaR(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2, -btl - DayDemCat / 2, 0, 150, "LỚP CÁT ĐỆM ĐẦU CỪ", "", x0, y0, -1)
                ' Lcu / 1000 shows the pile length in metres, while the diameter stays in
                ' millimetres.
                KyHieuFaR(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2, -btl - DayDemCat - 100, 0, 150, "CỪ TRÀM L=" & CStr(Lcu / 1000) & "M, ĐK=" & CStr(DKcu) & "MM, MẬT ĐỘ " & CStr(MatdoCu) & "CÂY/M2", "", x0, y0, -1)
            End If
            If MongDemCat > 0 Then
                ' The sand cushion fills the full 686 below the pad, across the pad width.
                HacthHCN(-R0, -btl - khoangtang, khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2 + btl, -btl, LA_KHAC(), LA_KHAC(), "AR-SAND", False, hatch_bt_MD, x0, y0)
                KyHieuFaR(khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2, -btl - khoangtang / 2, 0, 150, "LỚP CÁT ĐỆM ĐÁY MÓNG", "", x0, y0, -1)
            End If
            '--------------------- Ghi chú mặt cắt ---------------------------------
            AddTextSXC((khoang_Yd_Bt_dung_1 + khoang_Yd_Cotthep_1 + khoang_Yd_Bt_dung_2) / 2 - 310, -Y_Cao_do_Thep - 2 * kc2dim - 5 * Neo_thep_MD, "%%uMẶT CẮT B-B", caochu_MD * 1.5, LA_TEXT(), 0.7, 0, x0, y0, False)
        End Using
        ' Returned once the lock has been released, after all drawing is done.
        Return kq

    End Function

End Class
