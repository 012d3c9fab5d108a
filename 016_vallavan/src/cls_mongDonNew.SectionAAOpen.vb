' Draws a dimensioned cross-section (titled A-A) of a concrete footing into the active AutoCAD
' drawing. Every coordinate is given relative to the insertion point (x0, y0), with y = 0 at the
' underside of the footing body and the lean concrete layer below it. VeMongMD_Open locks the
' document and packs its inputs into a '$'-separated setup string. It then creates the 3D footing
' and lean-layer blocks and draws, in order: hatches, axis, side details, level marks, base bars,
' column bars and ties, dimension chains, the optional sand or pile layers and the title. The plan
' width is split into three segments and the height into three stacked layers, and those sums
' drive nearly every later offset.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface


Imports AcAp = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcCo = Autodesk.AutoCAD.Colors
Imports AcGe = Autodesk.AutoCAD.Geometry
Imports AcGi = Autodesk.AutoCAD.GraphicsInterface
Imports AcRx = Autodesk.AutoCAD.Runtime
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Imports AcEd = Autodesk.AutoCAD.EditorInput

Partial Public Class cls_mongDonNew
#Region "MONG DON"
    ''' <summary>
    ''' Most on/off inputs (HaiLopThep, ThepDeCoNeo, ThepDuoiX, MongCuTram, MongDemCat, Giang) are
    ''' Doubles tested with &gt; 0. NhaCongNghiep and NoiThepSoLe are compared only with exactly 0
    ''' or 1. So NhaCongNghiep = 2 skips the column stub and the anchorage dimension (both need 0)
    ''' but also takes the non-1 branches for bar length and tie spacing.
    ''' </summary>
    Public Shared Function VeMongMD_Open(x0 As Double, y0 As Double, ByVal TenCK As String,
                                       ByVal SLMong As Double, ByVal LoaiMong As Double,
                                       ByVal Xm As Double, ByVal Ym As Double, ByVal Xccot As Double, ByVal Yccot As Double,
                                       ByVal Xc As Double, ByVal Yc As Double, ByVal Hcom As Double, ByVal Hcm As Double,
                                       ByVal Hdm As Double,
                                       ByVal Xcc As Double, ByVal ycc As Double,
                                       ByVal X1 As Double, ByVal Y1 As Double,
                                       ByVal CDN As Double, ByVal CDTN As Double, ByVal Giang As Double, ByVal CDG As Double, ByVal Hg As Double,
                                       ByVal btl As Double, ByVal HaiLopThep As Double,
                                       ByVal NoiThepSoLe As Double, ByVal bv As Double,
                                       ByVal NhaCongNghiep As Double,
                                       ByVal ThepDeCoNeo As Double,
                                       ByVal ThepDuoiX As Double,
                                       ByVal bvc As Double, ByVal MongCuTram As Double, ByVal Lcu As Double, ByVal DKcu As Double, ByVal MatdoCu As Double, ByVal DayDemCat As Double, ByVal MongDemCat As Double,
                                       ByVal SLfaCX As Double, ByVal SLfaCY As Double, ByVal DKfaC As Double,
                                       ByVal DKdai As Double, ByVal Adai As Double,
                                       ByVal DKfaX As Double, ByVal DKfaY As Double,
                                       ByVal aFAx As Double, ByVal aFAy As Double
                                       ) As ObjectId


        Dim vtr As ObjectId = ObjectId.Null

        ' All four lean-layer overhangs take btl, so the layer sticks out by its own thickness on
        ' every side. The later CDNTNG > 0 and CDNTNNG > 0 tests therefore turn on and off with
        ' btl.
        Dim CDNTNG As Double = btl
        Dim CDNTNNG As Double = btl
        Dim CDNTN1G As Double = btl
        Dim CDNTN1NG As Double = btl

        Dim setup As String = ""
        Dim Xccot1 As Double, Xccot2 As Double, Xccot3 As Double
        Dim Xccot4 As Double
        Dim Yccot1 As Double, Yccot2 As Double, Yccot3 As Double
        Dim Yccot4 As Double
        Dim Hccot1 As Double, Hccot2 As Double, Hccot3 As Double
        Dim NAKHAM As Double = SLMong
        Dim TiLe As String = "VMD"

        Dim SLDocMDc As Double, SLDocMDa As Double

        ' These four fixed values of 50 are only passed through to HinhMongDon.
        Dim SLDocMDb As Double = 50, SLDocMDd As Double = 50
        Dim a1 As Double = 50, a2 As Double = 50


        ' The document lock covers every drawing call below and is released at End Using, even if
        ' a helper throws.
        Using acLockDoc As DocumentLock = EDs.DOC().LockDocument()
            ' The fields are joined in this fixed order, and the same string goes to both 3D block
            ' calls, so inserting or reordering a parameter shifts every field after it. Doubles
            ' are turned into text with the current culture's number format.
            setup = TenCK & "$" & LoaiMong & "$" & Xm & "$" & Ym & "$" & Xccot & "$" & Yccot & "$" & Xc & "$" & Yc & "$" & Hcom & "$" & Hcm & "$" & Hdm & "$" & Xcc & "$" & ycc & "$" &
                X1 & "$" & Y1 & "$" & CDN & "$" & CDTN & "$" & Giang & "$" & CDG & "$" & Hg & "$" & btl & "$" & HaiLopThep & "$" &
                SLfaCX & "$" & SLfaCY & "$" & DKfaC & "$" & DKdai & "$" & Adai & "$" & DKfaX & "$" & DKfaY & "$" & aFAx & "$" & aFAy &
                "$" & CDNTNG & "$" & CDNTNNG & "$" & CDNTN1G & "$" & CDNTN1NG & "$" &
                bv & "$" & NoiThepSoLe & "$" & NhaCongNghiep & "$" & ThepDeCoNeo & "$" & ThepDuoiX & "$" & bvc & "$" &
                MongCuTram & "$" & Lcu & "$" & DKcu & "$" & MatdoCu & "$" & DayDemCat & "$" & MongDemCat


            ' The plan width Xm is split into left part X1, middle part Xccot and the remainder.
            ' For example Xm = 2000, X1 = 800, Xccot = 400 gives Xccot3 = 800, so the three parts
            ' always sum back to Xm, and Xccot3 goes negative if X1 + Xccot exceeds Xm.
            Xccot1 = X1
            Xccot2 = Xccot
            Xccot3 = Xm - X1 - Xccot

            ' The other plan direction is split the same way from Ym, Y1 and Yccot.
            Yccot1 = Y1
            Yccot2 = Yccot
            Yccot3 = Ym - Y1 - Yccot

            ' The heights stack from the bottom up as Hdm, Hcm, Hcom; Hdm + Hcm + Hcom is the top
            ' of the footing used by the axis, levels, column bars and dimensions.
            Hccot1 = Hdm
            Hccot2 = Hcm

            Hccot3 = Hcom

            ' Both counts take SLMong; SLDocMDa is the quantity handed to every bar helper below.
            SLDocMDa = SLMong
            SLDocMDc = SLMong


            ' HinhMongDon takes the Y segments before the X segments, unlike most calls below,
            ' which work in the X-height section plane.
            cmd_Khoi3D.HinhMongDon(x0, y0, setup,
                                   mdl_setup_sxcad.LA_BT(), Yccot1, Yccot2, Yccot3,
                                   Xccot1, Xccot2, Xccot3, Hccot1, Hccot2, Hccot3,
                                   SLDocMDb, SLDocMDd, a1, a2, "MD",
                                   mdl_khoi3Ds.Khoi3dMongDon, SLMong, SLDocMDa * SLMong, TenCK, SLDocMDc)



            ' The lean block starts at (-btl, -btl) relative to the insertion point. With a 2000 X
            ' sum and btl = 100 it spans -100 to 2100 in X, and it is btl thick.
            cmd_Khoi3D.HinhHopChuNhat(x0 - CDNTNG, y0 - btl, setup,
                                      mdl_setup_sxcad.LA_KHAC(),
                                      CDNTN1G + Yccot1 + Yccot2 + Yccot3 + CDNTN1NG, CDNTNG + Xccot1 + Xccot2 + Xccot3 + CDNTNNG, btl, "MD",
                                      mdl_khoi3Ds.Khoi3dBeTongLot, SLMong, SLDocMDa * SLMong, TenCK, SLDocMDc)


            ' The AR-CONC hatch fills the lean layer in section, from the left overhang at y =
            ' -btl up to y = 0 and across to the right overhang.
            mdl_ve.HacthHCN(-CDNTNG, -btl, Xccot1 + Xccot2 + Xccot3 + CDNTNNG, 0, mdl_setup_sxcad.LA_KHAC(), mdl_setup_sxcad.LA_KHAC(), "AR-CONC", True, mdl_setup_sxcad.hatch_bt_MD(), x0, y0)
            mdl_MongDonNew.KyHieuFaR(Xccot1 + Xccot2 + Xccot3, -btl / 2, 0, 150, "LỚP BÊ TÔNG LÓT MÓNG", "", x0, y0)

            ' Four text heights set how far left of the footing the vertical dimension chain sits.
            Dim Caochusc As Double = ((4 * mdl_setup_sxcad.caochu_MD()))
            Dim thep_HCN As Double
            ' This fixed depth below the lean layer is used for the sand-cushion hatch and the
            ' pile hatches, independent of DayDemCat.
            Dim H_cat_day As Double = 686

            ' thep_HCN is the y below zero where the bottom dimension chain starts. With
            ' caochu_MD() = 250 it is 1000, or 1686 when either the pile or sand option is on, so
            ' the dimensions clear that hatched zone.
            If MongCuTram > 0 OrElse MongDemCat > 0 Then
                thep_HCN = ((4 * mdl_setup_sxcad.caochu_MD())) + H_cat_day
            Else
                thep_HCN = ((4 * mdl_setup_sxcad.caochu_MD()))
            End If

            ' The axis runs from the bottom dimension level up past the footing top by the
            ' anchorage length Neo_thep_MD × DKfaC.
            mdl_ve.Addline3(Xcc, -thep_HCN, Xcc, Hdm + Hcm + Hcom + mdl_setup_sxcad.Neo_thep_MD * DKfaC, mdl_setup_sxcad.LA_TRUC(), "ByLayer", 5, x0, y0)

            ' The Giang details are drawn only when Giang is set and the matching overhang exists,
            ' at CDG below the footing top.
            If ((Giang > 0) AndAlso CDNTNG > 0) Then
                Ve_Giang_L(Xccot1, Hdm + Hcm + Hcom - CDG, Hg, Xccot1, x0, y0)
            End If

            If ((Giang > 0) AndAlso CDNTNNG > 0) Then
                Ve_Giang_R(Xccot1 + Xccot2, Hdm + Hcm + Hcom - CDG, Hg, CDG, Xccot3, x0, y0)
            End If


            ' The Dat details sit CDTN below the footing top, on each side that has an overhang.
            If (CDNTNG > 0) Then
                Ve_Dat_L(Xccot1, Hdm + Hcm + Hcom - CDTN, Xccot1, x0, y0)
            End If

            If (CDNTNNG > 0) Then
                Ve_Dat_R(Xccot1 + Xccot2, Hdm + Hcm + Hcom - CDTN, CDTN, Xccot3, x0, y0)
            End If


            ' The first mark sits at the top of the middle segment's right face with value CDN.
            ' The second sits at the right edge at y = 0, and its value is the total height minus
            ' CDN.
            mdl_ve.ChenCD_R(Xccot1 + Xccot2, Hdm + Hcm + Hcom, CDN, x0, y0)
            mdl_ve.ChenCD_R(Xccot1 + Xccot2 + Xccot3, 0, Hdm + Hcm + Hcom - CDN, x0, y0)

            ' The column stub is centred on the middle segment. Xccot1 = 800, Xccot2 = 400, Xc =
            ' 300 puts its left face at 850 and right face at 1150, around the segment centre
            ' 1000.
            If 0 = NhaCongNghiep Then
                Ve_Cot_T1(Xccot1 + (Xccot2 - Xc) / 2, Hdm + Hcm + Hcom, Xc, 100, x0, y0)
            End If


            ' These are bar counts over the width less both covers, rounded up, plus one for the
            ' starting bar. A 2000 width, bv = 50 and spacing 200 gives Ceiling(1900 / 200) + 1 =
            ' 11. A zero spacing gives Double Infinity rather than an exception.
            Dim SORAI1 As Double = Math.Ceiling((Yccot1 + Yccot2 + Yccot3 - 2 * bv) / aFAx) + 1
            Dim SORAI2 As Double = Math.Ceiling((Xccot1 + Xccot2 + Xccot3 - 2 * bv) / aFAy) + 1


            ' H_phuthep is a fixed 10 and W_phuthep a fixed 25. They offset the cross-bar rows and
            ' the upper/lower mesh positions below.
            Dim H_phuthep As Double = 10
            Dim W_phuthep As Double = 25

            Dim bv_phuthep_MC As Double = 0
            Dim bv_phuthep_MB As Double = 0
            ' The 2 × H_phuthep step moves to one of the two bar positions. With bv = 50,
            ' ThepDuoiX on gives MC = 50 (bottom bar) and MB = 70 (top bar measured down from
            ' Hccot1); off gives 70 and 50.
            If ThepDuoiX > 0 Then
                bv_phuthep_MC = bv
                bv_phuthep_MB = bv + 2 * H_phuthep
            Else
                bv_phuthep_MC = bv + 2 * H_phuthep
                bv_phuthep_MB = bv
            End If


            ' ThepDeCoNeo only changes the result in the single-layer case. Both two-layer
            ' branches issue the same calls with the same arguments, so an edit to one must be
            ' copied to the other.
            If ThepDeCoNeo > 0 Then

                ' In the two-layer case, a bottom straight bar "1" with its cross-bar row "2" is
                ' drawn, plus a top bar "1a" hanging from Hccot1 with its row "2a".
                If HaiLopThep > 0 Then


                    ' The bar runs from bv to the total X width minus bv at height bv_phuthep_MC,
                    ' repeated SORAI1 times, with DKfaX as its diameter.
                    mdl_thep_thay_doi_chieu_dai.AddTH2(x0, y0,
                                                       bv, bv_phuthep_MC,
                                                       Xccot1 + Xccot2 + Xccot3 - bv, bv_phuthep_MC, "B",
                                                       TenCK, SLDocMDa, "1",
                                                       DKfaX, SORAI1, "MIVELIA.MBD.TCT.MB")


                    ' The cross-bar row starts W_phuthep + bv in from the left face and H_phuthep
                    ' above the cover, spans the width less that inset on both sides, and is
                    ' spaced at aFAy.
                    mdl_thep_thay_doi_chieu_dai.AddTH2MC_Ar(x0 + W_phuthep + bv, y0 + bv + H_phuthep,
                                                            Yccot1 + Yccot2 + Yccot3 - 2 * bv,
                                                            Xccot1 + Xccot2 + Xccot3 - 2 * (W_phuthep + bv),
                                                            aFAy, TenCK, SLDocMDa, "2", DKfaY, 1, "MIVELIA.MBD.TCT.MC")

                    'MB2- phía trên
                    mdl_thep_thay_doi_chieu_dai.AddTH9(x0, y0,
                                                       bv, bv, bv,
                                                       Hccot1 - bv_phuthep_MB, Xccot1 + Xccot2 + Xccot3 - bv,
                                                       Hccot1 - bv_phuthep_MB, Xccot1 + Xccot2 + Xccot3 - bv,
                                                       bv, TenCK, SLDocMDa, "1a", DKfaX, SORAI1, "MIVELIA.MBD.TCT.MB")



                    ' The top row mirrors the bottom one, H_phuthep below the top cover at Hccot1
                    ' - bv.
                    mdl_thep_thay_doi_chieu_dai.AddTH9MC_Ar(x0 + W_phuthep + bv,
                                                               y0 + Hccot1 - bv - H_phuthep,
                                                               Hccot1 - 2 * bv,
                                                               Yccot1 + Yccot2 + Yccot3 - 2 * bv,
                                                               Hccot1 - 2 * bv,
                                                               Xccot1 + Xccot2 + Xccot3 - 2 * (W_phuthep + bv), aFAy,
                                                               TenCK, SLDocMDa, "2a", DKfaY, 1, "MIVELIA.MBD.TCT.MC")


                    ' "%%c" is AutoCAD's diameter symbol, so each label reads as diameter, spacing
                    ' symbol and spacing. The lower marks use a -300 leader offset and the upper
                    ' marks use 200.
                    mdl_MongDonNew.KyHieuFaR(W_phuthep + bv, bv + H_phuthep, -300, 50, "%%c" & DKfaX & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & aFAx, "2", x0, y0)
                    mdl_MongDonNew.KyHieuFaL(Xccot1 + Xccot2 + Xccot3 - 150, bv_phuthep_MC, -300, 50, "%%c" & DKfaY & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & aFAy, "1", x0, y0)
                    mdl_MongDonNew.KyHieuFaR(W_phuthep + bv, Hccot1 - bv - H_phuthep, 200, 50, "%%c" & DKfaX & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & aFAx, "2a", x0, y0)
                    mdl_MongDonNew.KyHieuFaL(Xccot1 + Xccot2 + Xccot3 - 150, Hccot1 - bv_phuthep_MB, 200, 50, "%%c" & DKfaY & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & aFAy, "1a", x0, y0)

                Else

                    ' In the single-layer case with ThepDeCoNeo set, one bar "1" is drawn with
                    ' legs rising from bv_phuthep_MC to Hccot1 - bv_phuthep_MC at both ends,
                    ' instead of a flat bar.
                    mdl_thep_thay_doi_chieu_dai.AddTH9T(x0, y0,
                                                        bv, Hccot1 - bv_phuthep_MC, bv, bv_phuthep_MC,
                                                        Xccot1 + Xccot2 + Xccot3 - bv, bv_phuthep_MC,
                                                        Xccot1 + Xccot2 + Xccot3 - bv, Hccot1 - bv_phuthep_MC,
                                                        TenCK, SLDocMDa, "1", DKfaX, SORAI1, "MIVELIA.MBD.TCT.MB")

                    ' The matching cross-bar row uses the same inset as the two-layer bottom row.
                    mdl_thep_thay_doi_chieu_dai.AddTH9MC_Ar(x0 + W_phuthep + bv, y0 + bv + H_phuthep, Hccot1 - 2 * bv, Yccot1 + Yccot2 + Yccot3 - 2 * bv,
                                                            Hccot1 - 2 * bv,
                                                            Xccot1 + Xccot2 + Xccot3 - 2 * (W_phuthep + bv), aFAy,
                                                            TenCK, SLDocMDa, "2", DKfaY, 1, "MIVELIA.MBD.TCT.MC")

                    ' Only marks "2" and "1" are labelled here, because no upper layer exists.
                    mdl_MongDonNew.KyHieuFaR(W_phuthep + bv, bv + H_phuthep, -300, 50, "%%c" & DKfaX & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & aFAx, "2", x0, y0)
                    mdl_MongDonNew.KyHieuFaL(Xccot1 + Xccot2 + Xccot3 - 150, bv_phuthep_MC, 200, 50, "%%c" & DKfaY & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & aFAy, "1", x0, y0)


                End If

            Else

                ' This path runs when ThepDeCoNeo is not set, and it repeats the two-layer calls
                ' of the branch above exactly.
                If HaiLopThep > 0 Then

                    mdl_thep_thay_doi_chieu_dai.AddTH2(x0, y0,
                                                       bv, bv_phuthep_MC,
                                                       Xccot1 + Xccot2 + Xccot3 - bv,
                                                       bv_phuthep_MC, "B",
                                                       TenCK, SLDocMDa, "1",
                                                       DKfaX, SORAI1, "MIVELIA.MBD.TCT.MB")


                    mdl_thep_thay_doi_chieu_dai.AddTH2MC_Ar(x0 + W_phuthep + bv, y0 + bv + H_phuthep,
                                                            Yccot1 + Yccot2 + Yccot3 - 2 * bv,
                                                            Xccot1 + Xccot2 + Xccot3 - 2 * (W_phuthep + bv),
                                                            aFAy, TenCK, SLDocMDa, "2", DKfaY,
                                                            1, "MIVELIA.MBD.TCT.MC")


                    'MB2- phía trên
                    mdl_thep_thay_doi_chieu_dai.AddTH9(x0, y0,
                                                       bv, bv, bv,
                                                       Hccot1 - bv_phuthep_MB, Xccot1 + Xccot2 + Xccot3 - bv,
                                                       Hccot1 - bv_phuthep_MB, Xccot1 + Xccot2 + Xccot3 - bv,
                                                       bv, TenCK, SLDocMDa, "1a", DKfaX, SORAI1, "MIVELIA.MBD.TCT.MB")



                    mdl_thep_thay_doi_chieu_dai.AddTH9MC_Ar(x0 + W_phuthep + bv,
                                                               y0 + Hccot1 - bv - H_phuthep,
                                                               Hccot1 - 2 * bv,
                                                               Yccot1 + Yccot2 + Yccot3 - 2 * bv,
                                                               Hccot1 - 2 * bv,
                                                               Xccot1 + Xccot2 + Xccot3 - 2 * (W_phuthep + bv), aFAy,
                                                               TenCK, SLDocMDa, "2a", DKfaY, 1, "MIVELIA.MBD.TCT.MC")


                    mdl_MongDonNew.KyHieuFaR(W_phuthep + bv, bv + H_phuthep, -300, 50, "%%c" & DKfaX & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & aFAx, "2", x0, y0)
                    mdl_MongDonNew.KyHieuFaL(Xccot1 + Xccot2 + Xccot3 - 150, bv_phuthep_MC, -300, 50, "%%c" & DKfaY & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & aFAy, "1", x0, y0)
                    mdl_MongDonNew.KyHieuFaR(W_phuthep + bv, Hccot1 - bv - H_phuthep, 200, 50, "%%c" & DKfaX & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & aFAx, "2a", x0, y0)
                    mdl_MongDonNew.KyHieuFaL(Xccot1 + Xccot2 + Xccot3 - 150, Hccot1 - bv_phuthep_MB, 200, 50, "%%c" & DKfaY & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & aFAy, "1a", x0, y0)

                Else


                    ' In the single-layer case without ThepDeCoNeo, only the flat bottom bar "1"
                    ' and its row "2" are drawn.
                    mdl_thep_thay_doi_chieu_dai.AddTH2(x0, y0,
                                                       bv, bv_phuthep_MC,
                                                       Xccot1 + Xccot2 + Xccot3 - bv,
                                                       bv_phuthep_MC, "B",
                                                       TenCK, SLDocMDa, "1",
                                                       DKfaX, SORAI1, "MIVELIA.MBD.TCT.MB")


                    mdl_thep_thay_doi_chieu_dai.AddTH2MC_Ar(x0 + W_phuthep + bv, y0 + bv + H_phuthep,
                                                            Yccot1 + Yccot2 + Yccot3 - 2 * bv,
                                                            Xccot1 + Xccot2 + Xccot3 - 2 * (W_phuthep + bv),
                                                            aFAy, TenCK, SLDocMDa, "2", DKfaY,
                                                            1, "MIVELIA.MBD.TCT.MC")

                    mdl_MongDonNew.KyHieuFaR(W_phuthep + bv, bv + H_phuthep, -300, 50, "%%c" & DKfaX & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & aFAx, "2", x0, y0)
                    mdl_MongDonNew.KyHieuFaL(Xccot1 + Xccot2 + Xccot3 - 150, bv_phuthep_MC, 200, 50, "%%c" & DKfaY & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & aFAy, "1", x0, y0)
                End If


            End If


            Dim SLfacX_GIA1 As Double
            Dim SLfacX_GIA2 As Double

            ' These are the x positions of the column's outer bars: its faces plus or minus cover.
            ' Xccot1 = 800, Xccot2 = 400, Xc = 300, bvc = 30 gives 880 and 1120.
            Dim bv_ngang_tren_cot As Double = Xccot1 + (Xccot2 - Xc) / 2 + bvc
            Dim bv_ngang_duoi_cot As Double = Xccot1 + Xccot2 - (Xccot2 - Xc) / 2 - bvc

            ' The left bar's foot turns outward (negative x) only when the left segment is longer
            ' than the foot length; otherwise it turns inward.
            Dim chan_ngang_tren_tho As Double = If(Xccot1 > mdl_setup_sxcad.thep_chan_Cot_MD(), -mdl_setup_sxcad.thep_chan_Cot_MD(), mdl_setup_sxcad.thep_chan_Cot_MD())
            ' The right bar's foot turns inward (negative x) when the right segment is shorter
            ' than the foot length; otherwise it turns outward to the right.
            Dim chan_ngang_duoi_tho As Double = If(Xccot3 < mdl_setup_sxcad.thep_chan_Cot_MD(), -mdl_setup_sxcad.thep_chan_Cot_MD(), mdl_setup_sxcad.thep_chan_Cot_MD())

            Dim Length_R As Double
            Dim Length_R_G As Double, text_R As String

            ' With NhaCongNghiep = 1 the bars stop at the footing top. Otherwise one rounded
            ' anchorage Neo_thep_MD × DKfaC is added. If that is 480 on a 1200 total, Length_R =
            ' 1680, and with NoiThepSoLe = 1 the longer Length_R_G = 2160 is used and the bars are
            ' marked "3a".
            If 1 = NhaCongNghiep Then
                Length_R = Hdm + Hcm + Hcom
                Length_R_G = Length_R
                text_R = "3"
            Else
                If 1 = NoiThepSoLe Then
                    Length_R = Hdm + Hcm + Hcom + Math.Round(mdl_setup_sxcad.Neo_thep_MD * DKfaC, 0)
                    Length_R_G = Hdm + Hcm + Hcom + 2 * Math.Round(mdl_setup_sxcad.Neo_thep_MD * DKfaC, 0)

                    text_R = "3a"
                Else
                    Length_R = Hdm + Hcm + Hcom + Math.Round(mdl_setup_sxcad.Neo_thep_MD * DKfaC, 0)
                    Length_R_G = Length_R
                    text_R = "3"
                End If
            End If


            ' This left outer bar always uses Length_R and mark "3". Its count is (SLfaCY + 4) /
            ' 2, for example 4 when SLfaCY = 4.
            mdl_thep_thay_doi_chieu_dai.AddTH6CC(x0, y0,
                                      bv_ngang_tren_cot + chan_ngang_tren_tho,
                                      bv + 2 * H_phuthep,
                                      bv_ngang_tren_cot,
                                      bv + 2 * H_phuthep,
                                      bv_ngang_tren_cot,
                                      Length_R, "L",
                                      TenCK, SLDocMDa, "3",
                                      DKfaC, (SLfaCY + 4) / 2, "MIVELIA.MBD.TCT.MB")

            ' Half of SLfaCX bars fall on this face, spread evenly between the two outer bars.
            ' SLfaCX = 8, Xc = 300, bvc = 30 gives 4 bars at a spacing of 240 / 3 = 80.
            SLfacX_GIA1 = (SLfaCX - 0) / 2
            SLfacX_GIA2 = (Xc - 2 * bvc) / (SLfacX_GIA1 - 1)

            ' Only the inner bars are drawn here (offsets 80 and 160 in the example), since both
            ' outer bars have their own calls. SLfaCX of 2 or 4 makes the loop run zero times.
            For j As Integer = 1 To SLfacX_GIA1 - 2
                Dim SBUOC As Double = j * SLfacX_GIA2
                mdl_thep_thay_doi_chieu_dai.AddTH6CC(x0 + SBUOC, y0,
                                                   bv_ngang_tren_cot + chan_ngang_tren_tho,
                                                   bv + 2 * H_phuthep,
                                                   bv_ngang_tren_cot,
                                                   bv + 2 * H_phuthep,
                                                   bv_ngang_tren_cot,
                                                   Length_R_G, "L",
                                                   TenCK, SLDocMDa, text_R,
                                                   DKfaC, 2, "MIVELIA.MBD.TCT.MB")
            Next

            ' The right outer bar takes the longer length only when NoiThepSoLe = 1, and it uses
            ' the same mark and count rule as the left bar.
            mdl_thep_thay_doi_chieu_dai.AddTH6CC(x0, y0,
                                               bv_ngang_duoi_cot + chan_ngang_duoi_tho,
                                               bv + 2 * H_phuthep,
                                               bv_ngang_duoi_cot,
                                               bv + 2 * H_phuthep,
                                               bv_ngang_duoi_cot,
                                               If(1 = NoiThepSoLe, Length_R_G, Length_R), "R",
                                               TenCK, SLDocMDa,
                                               text_R,
                                               DKfaC, (SLfaCY + 4) / 2, "MIVELIA.MBD.TCT.MB")


            ' The tie zone starts 150 above the footing underside. With NhaCongNghiep = 1 it ends
            ' at the top less bvc; otherwise it ends 50 above the top.
            Dim SLAi As Double, bmAi As Double
            If 1 = NhaCongNghiep Then
                SLAi = Math.Ceiling(((Hdm + Hcm + Hcom - bvc - 150)) / Adai)
                bmAi = (Hdm + Hcm + Hcom - bvc - 150) / (SLAi - 1)
            Else
                ' The spacing is stretched so the first and last ties land on the zone ends. A
                ' total of 1200 with Adai = 200 gives a 1100 zone, Ceiling(5.5) = 6 ties and a
                ' 1100 / 5 = 220 spacing.
                SLAi = Math.Ceiling(((Hdm + Hcm + Hcom) + 50 - 150) / Adai)
                bmAi = ((Hdm + Hcm + Hcom) + 50 - 150) / (SLAi - 1)
            End If

            Dim yig As Double, xig As Double
            ' Each tie is a rectangle of Xc - 2 × bvc by Yc - 2 × bvc, placed at the left column
            ' bar and raised by one spacing per step.
            For i As Integer = 0 To SLAi - 1
                Dim BuocRAi As Double = i * bmAi
                mdl_thep_thay_doi_chieu_dai.AddTH14Dai(x0, y0 + BuocRAi, bv_ngang_tren_cot, 150,
                                                           Xc - 2 * bvc, Yc - 2 * bvc, TenCK, SLDocMDa, "4",
                                                           DKdai, 1, "MIVELIA.MBD.TCT.MC")

                ' The heights of the fifth and sixth ties anchor the two labels below. With fewer
                ' ties they keep the Double default of 0.
                If (4 = i) Then
                    yig = BuocRAi
                End If

                If (5 = i) Then
                    xig = BuocRAi
                End If

            Next

            ' The tie label sits at the column centre line; the bar label shows the total count
            ' SLfaCX + SLfaCY with the diameter.
            mdl_MongDonNew.KyHieuFaR(bv_ngang_tren_cot + (Xc - 2 * bvc) / 2, yig, 100, Xccot2 / 2, "%%c" & DKdai & mdl_setup_sxcad.ky_hieu_rai_thep_MD() & Adai, "4", x0, y0)
            mdl_MongDonNew.KyHieuFaL(bv_ngang_tren_cot, xig + 50, 0, Xccot2 / 2, CStr(SLfaCX + SLfaCY) & "%%c" & DKfaC, "3", x0, y0)

            ' nen đất
            If (CDNTNG > 0) Then
                ' The bottom chain sits at -thep_HCN, with its dimension line kc2dim lower. It
                ' measures the left overhang, then axis offset Xcc, then the rest of the width,
                ' then the right overhang, each only when its length is positive.
                mdl_ve.AddDimSXC(-btl, -thep_HCN, 0, -thep_HCN, 0, -thep_HCN - mdl_setup_sxcad.kc2dim(), 0, x0, y0)
            End If

            If (Xcc > 0) Then
                mdl_ve.AddDimSXC(0, -thep_HCN, Xcc, 0 - thep_HCN, 0, -thep_HCN - mdl_setup_sxcad.kc2dim(), 0, x0, y0)
            End If

            ' When Xcc is at or beyond the right face, this segment is skipped and the chain ends
            ' at the axis.
            If (Xcc < Xccot1 + Xccot2 + Xccot3) Then
                mdl_ve.AddDimSXC(Xcc, -thep_HCN, Xccot1 + Xccot2 + Xccot3, 0 - thep_HCN, 0, -thep_HCN - mdl_setup_sxcad.kc2dim(), 0, x0, y0)
            End If
            If (CDNTNNG > 0) Then
                mdl_ve.AddDimSXC(Xccot1 + Xccot2 + Xccot3, -thep_HCN, Xccot1 + Xccot2 + Xccot3 + btl, 0 - thep_HCN, 0, -thep_HCN - mdl_setup_sxcad.kc2dim(), 0, x0, y0)
            End If

            ' The overall width dimension sits a further kc2dim below the segment chain.
            mdl_ve.AddDimSXC(0, -thep_HCN, Xccot1 + Xccot2 + Xccot3, 0 - thep_HCN, 0, -thep_HCN - 2 * mdl_setup_sxcad.kc2dim(), 0, x0, y0)

            ' The vertical chain runs at x = -Caochusc. It measures the lean layer, then each
            ' stacked height, with its dimension line kc2dim further left.
            mdl_ve.AddDimSXC(-Caochusc, -btl, -Caochusc, 0, -Caochusc - mdl_setup_sxcad.kc2dim(), 0, 90, x0, y0)
            mdl_ve.AddDimSXC(-Caochusc, 0, -Caochusc,
                                  Hccot1, -Caochusc - mdl_setup_sxcad.kc2dim(), 0, 90, x0, y0)

            ' A zero middle height is skipped so that no zero-length dimension is drawn.
            If Hccot2 > 0 Then
                mdl_ve.AddDimSXC(-Caochusc, Hccot1, -Caochusc,
                                      Hccot1 + Hccot2, -Caochusc - mdl_setup_sxcad.kc2dim(), 0, 90, x0, y0)

            End If

            mdl_ve.AddDimSXC(-Caochusc, Hccot1 + Hccot2, -Caochusc,
                                  Hccot1 + Hccot2 + Hccot3, -Caochusc - mdl_setup_sxcad.kc2dim(), 0, 90, x0, y0)

            ' The anchorage above the top is dimensioned only when NhaCongNghiep = 0, the same
            ' case in which the column stub is drawn.
            If (0 = NhaCongNghiep) Then
                mdl_ve.AddDimSXC(-Caochusc, Hccot1 + Hccot2 + Hccot3, -Caochusc,
                                   Hccot1 + Hccot2 + Hccot3 + mdl_setup_sxcad.Neo_thep_MD * DKfaC, -Caochusc - mdl_setup_sxcad.kc2dim(), 0, 90, x0, y0)
            End If

            ' The overall footing height is placed at twice the offset, outside the segment chain.
            mdl_ve.AddDimSXC(-Caochusc, 0, -Caochusc,
                                  Hccot1 + Hccot2 + Hccot3, -Caochusc - 2 * mdl_setup_sxcad.kc2dim(), 0, 90, x0, y0)

            ' This dimensions the middle segment Xccot2 just below the top, not the column width
            ' Xc.
            mdl_ve.AddDimSXC(Xccot1, Hccot1 + Hccot2 + Hccot3 - Caochusc, Xccot1 + Xccot2, Hccot1 + Hccot2 + Hccot3 - Caochusc, 0, Hccot1 + Hccot2 + Hccot3 - Caochusc - mdl_setup_sxcad.kc2dim(), 0, x0, y0)

            If (MongCuTram > 0) Then
                ' The sand layer under the lean concrete is DayDemCat thick and spans from the
                ' left overhang to btl past the right face.
                mdl_ve.HacthHCN(-CDNTNG, -btl - DayDemCat, Xccot1 + Xccot2 + Xccot3 + btl, -btl, mdl_setup_sxcad.LA_KHAC(), mdl_setup_sxcad.LA_KHAC(), "AR-SAND", False, mdl_setup_sxcad.hatch_bt_MD(), x0, y0)

                ' Ten pile marks are spread over the lean width plus one extra btl and one pile
                ' diameter. A 2000 width, btl = 100 and DKcu = 100 gives a step of 2400 / 10 =
                ' 240, with left edges at -100, 140, … 2060.
                Dim vitricu_kc As Double = (CDNTNG + Xccot1 + Xccot2 + Xccot3 + 2 * btl + DKcu) / 10

                Dim vitricu_gan As Double = 0
                ' Each mark is DKcu wide and runs from -H_cat_day up to the lean layer's
                ' underside.
                For i = 1 To 10
                    If (MongCuTram > 0) Then
                        mdl_ve.HacthCuTram(-CDNTNG + vitricu_gan, -H_cat_day, -CDNTNG + vitricu_gan + DKcu, -btl, mdl_setup_sxcad.LA_KHAC(), mdl_setup_sxcad.LA_KHAC(), "ANSI34", False, mdl_setup_sxcad.hatch_bt_MD() * 3, x0, y0)
                    End If
                    vitricu_gan += vitricu_kc
                Next

                mdl_MongDonNew.KyHieuFaR(Xccot1 + Xccot2 + Xccot3, -btl - DayDemCat / 2, 0, 150, "LỚP CÁT ĐỆM ĐẦU CỪ", "", x0, y0)
                ' Lcu is divided by 1000 for the label, so 4000 prints as 4; the diameter and
                ' density print as given.
                mdl_MongDonNew.KyHieuFaR(Xccot1 + Xccot2 + Xccot3 + DKcu, -btl - DayDemCat - 100, 0, 150, "CỪ TRÀM L=" & CStr(Lcu / 1000) & "M, ĐK=" & CStr(DKcu) & "MM, MẬT ĐỘ " & CStr(MatdoCu) & "CÂY/M2", "", x0, y0)


            End If

            If (MongDemCat > 0) Then
                ' The sand cushion uses the fixed H_cat_day depth. If MongCuTram is also set, both
                ' sand hatches are drawn over each other.
                mdl_ve.HacthHCN(-CDNTNG, -btl - H_cat_day, Xccot1 + Xccot2 + Xccot3 + btl, -btl, mdl_setup_sxcad.LA_KHAC(), mdl_setup_sxcad.LA_KHAC(), "AR-SAND", False, mdl_setup_sxcad.hatch_bt_MD(), x0, y0)
                mdl_MongDonNew.KyHieuFaR(Xccot1 + Xccot2 + Xccot3, -btl - H_cat_day / 2, 0, 150, "LỚP CÁT ĐỆM ĐÁY MÓNG", "", x0, y0)
            End If

            ' The underlined ("%%u") title sits below the overall width dimension, shifted left of
            ' the width midpoint by 310, at 1.5 times the drawing text height.
            mdl_ve.AddTextSXC((Xccot1 + Xccot2 + Xccot3) / 2 - 310, -thep_HCN - 2 * mdl_setup_sxcad.kc2dim() - 5 * mdl_setup_sxcad.Neo_thep_MD(), "%%uMẶT CẮT A-A", mdl_setup_sxcad.caochu_MD * 1.5, mdl_setup_sxcad.LA_TEXT(), 0.7, 0, x0, y0)

        End Using
        ' vtr is not reassigned after its declaration, so the caller receives ObjectId.Null; the
        ' drawing results exist only as entities added by the helpers.
        Return vtr
    End Function

#End Region

End Class
