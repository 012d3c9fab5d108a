' Draws a strip footing's cross-section in AutoCAD from the axis list and the section, rebar and
' group parameters passed in. The routine works in a local frame whose origin (X1, Y1) is the
' footing's bottom-left corner. Many helpers receive section-relative coordinates plus X1 and Y1;
' the others get absolute points built from X1 and Y1. Drawing order is the 3D footing block, lean
' concrete with hatch, dimensions and axis, bottom mesh, beam stirrups, beam longitudinal bars by
' group, bar labels and then the title. Bar marks hh1 to hh8 come from DanhSoHieuThep before any
' bar is drawn.
Imports Microsoft.Office.Interop.Excel

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Internal.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Imports vallavan.mdl_setup_vallavan

Partial Public Class Ve_Mong_bang_CAD
    ' <summary>
    ' Mong Bang doc lap
    ' </summary>
    Public Sub Ve_MongBang_MCN(
                                ByVal TenCK As String, ByVal SLCK As Double,
                               ByVal MepTrai As Double, ByVal MepPhai As Double, ByVal LoaiMCD As Double, ByVal DamBangMep As Double,
                               ByVal B As Double, ByVal B1 As Double, ByVal H1 As Double, ByVal H2 As Double, ByVal HD As Double, ByVal BD As Double,
                               ByVal CDCC As Double, ByVal CDTN As Double, ByVal CDM As Double,
                               ByVal Xcc As Double, ByVal X1cc As Double, ByVal Ycc As Double, ByVal HCC As Double,
                               ByVal Fi1 As Double, ByVal a1 As Double, ByVal Fi2 As Double, ByVal a2 As Double, ByVal sl3 As Double,
                               ByVal Fi3 As Double, ByVal sl4 As Double, ByVal Fi4 As Double, ByVal sl5 As Double, ByVal Fi5 As Double,
                               sl6 As Double, Fi6 As Double, sl7 As Double, Fi7 As Double,
                               Fi8 As Double, a8 As Double, FiDai As Double, aDai As Double,
                               ByVal Nhom5 As Double, ByVal Nhom6 As Double, ByVal Nhom78 As Double, ByVal DaiKep As Double, ByVal TietKiem3 As Double, ByVal TietKiem4 As Double, ByVal TietKiem5 As Double, ByVal TietKiem6 As Double,
                               ByVal LoaiMCN As Double, ByVal Loai_DamLatNguoc As Double, ByVal BoSungGoi As Double, ByVal BoSungNhip As Double, ByVal Moc_thep_de As Double, ByVal Kieu_bo_tri_dai As Double,
                                ByVal DanhSachListView As List(Of DanhSachInfo), ByVal pt As Point3d, ByVal TongSoDai As Double, ByVal khoang_rai8 As Double
                             )
        ' An empty axis list ends the routine before anything is drawn, because DauTruc and
        ' MaxToaDo are read field by field further down.
        If DanhSachListView.Count = 0 Then Exit Sub
        For Each Ct As DanhSachInfo In DanhSachListView
        Next
        Dim DauTruc As DanhSachInfo = TrucHelper.DauTruc(DanhSachListView)
        Dim MaxToaDo As DanhSachInfo = TrucHelper.MaxToaDo(DanhSachListView)
        Dim TongLphu As Double = TrucHelper.TongLphu(DanhSachListView)
        Dim hh1, hh2, hh3, hh4, hhDai, hh5, hh6, hh7, hh8 As Integer
        ' The hh variables passed here, together with the group flags, are used as the bar marks
        ' of each group in every rebar and label call below.
        Call DanhSoHieuThep(Nhom5, Nhom6, Nhom78, hh1, hh2, hh3, hh4, hhDai, hh5, hh6, hh7, hh8)
        'Chieu dai be rong mong
        Dim BeRongMong1, BeRongMong2, BeRongMong3 As Double
        ' The footing width is split into a part, the beam BD and a part, and the three always sum
        ' to B. In the general case the beam is centred on the axis: with B = 2000, BD = 400 and
        ' B1 = 800 the parts are 600, 400 and 1000. A B1 of 0 puts the beam flush on one side and
        ' a B1 equal to B puts it flush on the other.
        If (LoaiMCN = 2 Or B1 = 0) Then
            BeRongMong1 = 0 : BeRongMong2 = BD : BeRongMong3 = B - BD
        ElseIf (LoaiMCN = 3 Or B1 = B) Then
            BeRongMong1 = B - BD : BeRongMong2 = BD : BeRongMong3 = 0
        Else
            BeRongMong1 = B1 - BD / 2 : BeRongMong2 = BD : BeRongMong3 = B - B1 - BD / 2
        End If
        'Chieu dai be mep mong
        Dim BeMepMong1, BeMepMong2, BeMepMong3 As Double
        ' In both branches the three lengths sum to MepTrai + TongLphu + MepPhai. The else branch
        ' moves the first axis's MepTraiDenTimX and the last axis's column width beyond its centre
        ' line out of the end parts and into the middle part.
        If DamBangMep = 1 Then
            BeMepMong1 = 0 : BeMepMong2 = MepTrai + TrucHelper.TongLphu(DanhSachListView) + MepPhai : BeMepMong3 = 0
        Else
            BeMepMong1 = MepTrai - DauTruc.MepTraiDenTimX : BeMepMong2 = TrucHelper.TongLphu(DanhSachListView) + DauTruc.MepTraiDenTimX + MaxToaDo.RongCCotX - MaxToaDo.MepTraiDenTimX : BeMepMong3 = MepPhai - MaxToaDo.RongCCotX + MaxToaDo.MepTraiDenTimX
        End If
        Dim h11 As Double = H1
        Dim h12 As Double = H2
        ' The third height is whatever remains of the total height HD above H1 and H2.
        Dim h13 As Double = HD - H1 - H2
        Dim h_cot As Double = HCC
        Dim sh1 As String = CStr(DauTruc.STT)
        Dim sh2 As String = CStr(MaxToaDo.STT)
        Dim L1 As Double = DauTruc.L
        Dim L2 As Double = DauTruc.RongCCotX
        Dim L3 As Double = DauTruc.MepTraiDenTimX
        Dim L4 As Double = TrucHelper.TongLphu(DanhSachListView)
        ' LdauDC is a fixed extra inset of 10 inside the cover bv_thep_mong, used to place bar
        ' lines and label anchors.
        Dim LdauDC As Double = 10
        Dim X1 As Double, Y1 As Double
        ' Because the three widths sum to B, the origin sits MepTrai + 3·B left of pt. For
        ' example, with B = 2000 and MepTrai = 500, X1 = pt.X − 6500.
        X1 = pt.X - MepTrai - 3 * (BeRongMong1 + BeRongMong2 + BeRongMong3)
        Y1 = pt.Y
        ' The 3D block receives the three widths, three lengths and three heights, and SLCK is
        ' passed as its quantity.
        Call cmd_Khoi3D.HinhMongBang(X1, Y1, "", LA_BT, BeRongMong1, BeRongMong2, BeRongMong3, BeMepMong1, BeMepMong2, BeMepMong3, h11, h12, h13, "MC", Khoi3dMongBang, 1, SLCK * 1, TenCK, SLCK)
        'Be tong lot
        Dim be_tong_lot As Double = 100
        Dim be_phu_lot_trai, be_phu_lot_phai As Double
        '//be phu lot trai phai
        If LoaiMCN = 2 Then
            be_phu_lot_phai = 0 : be_phu_lot_trai = 100
        ElseIf LoaiMCN = 3 Then
            be_phu_lot_trai = 0 : be_phu_lot_phai = 100
        Else
            be_phu_lot_trai = 100 : be_phu_lot_phai = 100
        End If
        '//be phu lot mep trai mep phai
        Dim be_phu_lot_mep_trai, be_phu_lot_mep_phai As Double
        ' LoaiMCD chooses the end projections: 2 keeps only the left one, 3 only the right one, 4
        ' neither, and any other value both.
        If LoaiMCD = 2 Then
            be_phu_lot_mep_trai = 100 : be_phu_lot_mep_phai = 0
        ElseIf LoaiMCD = 3 Then
            be_phu_lot_mep_phai = 100 : be_phu_lot_mep_trai = 0
        ElseIf LoaiMCD = 4 Then
            be_phu_lot_mep_phai = 0 : be_phu_lot_mep_trai = 0
        Else
            be_phu_lot_mep_trai = 100 : be_phu_lot_mep_phai = 100
        End If
        ' The lean-concrete box lies 100 below the footing base. For example, with B = 2000 and
        ' both side projections present it is 2200 wide.
        Call cmd_Khoi3D.HinhHopChuNhat(X1 - be_phu_lot_trai, Y1 - be_tong_lot, "", LA_KHAC, be_phu_lot_trai + B + be_phu_lot_phai, be_phu_lot_mep_trai + MepTrai + L4 + MepPhai + be_phu_lot_mep_phai, be_tong_lot, "MC", Khoi3dBeTongLot, 1, SLCK * 1, TenCK, SLCK)
        ' The hatch covers only the section face of the lean concrete, from y = −100 up to the
        ' footing base.
        Call HacthHCN(-be_phu_lot_trai, -be_tong_lot, B + be_phu_lot_phai, 0, LA_KHAC, LA_KHAC, "AR-CONC", True, hatch_bt_MD, X1, Y1)
        've truc
        Dim X_Tr1 As Double = 0
        Dim Y_Tr1 As Double = 0

        Dim X_Tr2, Y_Tr2, X_Tr3, Y_Tr3, X_Tr4, Y_Tr4, X_Tr5, Y_Tr5, X_Tr6, Y_Tr6, X_Tr7, Y_Tr7, X_Tr8, Y_Tr8 As Double


        ' The outline points are relative to the origin. Tr1 is the bottom-left corner and Tr8 =
        ' (B, 0). Tr2 and Tr3 mark the top of H1 and of H1 + H2, and Tr4 is the top of the beam at
        ' its left face.
        X_Tr2 = X_Tr1
        Y_Tr2 = H1

        X_Tr3 = BeRongMong3
        Y_Tr3 = H1 + H2

        X_Tr4 = X_Tr3
        Y_Tr4 = HD

        X_Tr5 = BeRongMong1 + BeRongMong2
        Y_Tr5 = Y_Tr4

        X_Tr6 = X_Tr5
        Y_Tr6 = Y_Tr3

        X_Tr7 = BeRongMong1 + BeRongMong2 + BeRongMong3
        Y_Tr7 = Y_Tr2

        X_Tr8 = X_Tr7
        Y_Tr8 = Y_Tr1

        ' Khaodiem is the baseline for the rows below the section: width dimensions at -4 and -6
        ' kc2dim, the axis mark at -5 and the title at -7. KhoaThep is the baseline for the rows
        ' above the top face.
        Dim Khaodiem As Double = -2 * kc2dim
        Dim KhoaThep As Double = h11 + h12 + h13 + kc2dim
        ' These five calls build the vertical chain right of the section: lean concrete, H1, H2
        ' and the remaining height, with the overall HD placed one step farther out.
        AddDimSXC(X_Tr8 + 2 * kc2dim, -be_tong_lot, X_Tr8 + 2 * kc2dim, Y_Tr1, X_Tr8 + 3 * kc2dim, 0, 90, X1, Y1, 0)
        AddDimSXC(X_Tr8 + 2 * kc2dim, Y_Tr1, X_Tr8 + 2 * kc2dim, Y_Tr2, X_Tr8 + 3 * kc2dim, 0, 90, X1, Y1, 0)
        AddDimSXC(X_Tr8 + 2 * kc2dim, Y_Tr2, X_Tr8 + 2 * kc2dim, Y_Tr3, X_Tr8 + 3 * kc2dim, 0, 90, X1, Y1, 0)
        AddDimSXC(X_Tr8 + 2 * kc2dim, Y_Tr3, X_Tr8 + 2 * kc2dim, Y_Tr4, X_Tr8 + 3 * kc2dim, 0, 90, X1, Y1, 0)
        AddDimSXC(X_Tr8 + 2 * kc2dim, Y_Tr1, X_Tr8 + 2 * kc2dim, Y_Tr4, X_Tr8 + 4 * kc2dim, 0, 90, X1, Y1, 0)
        ' The bottom width dimension is split at the axis. Each part is drawn only when positive,
        ' so a flush beam gives one part plus the overall width.
        If B - B1 > 0 Then
            AddDimSXC(X_Tr1, Khaodiem - kc2dim, B - B1, Khaodiem - kc2dim, 0, Khaodiem - 2 * kc2dim, 0, X1, Y1, 0)
        End If
        If B1 > 0 Then
            AddDimSXC(B - B1, Khaodiem - kc2dim, X_Tr8, Khaodiem - kc2dim, 0, Khaodiem - 2 * kc2dim, 0, X1, Y1, 0)
        End If
        AddDimSXC(X_Tr1, Khaodiem - kc2dim, X_Tr8, Khaodiem - kc2dim, 0, Khaodiem - 4 * kc2dim, 0, X1, Y1, 0)
        ' The top chain dimensions the three width parts. Only the outer parts can be zero and
        ' skipped; the beam width is always drawn.
        If BeRongMong3 > 0 Then
            AddDimSXC(X_Tr1, KhoaThep, BeRongMong3, KhoaThep, 0, KhoaThep + kc2dim, 0, X1, Y1, 0)
        End If
        AddDimSXC(BeRongMong3, KhoaThep, BeRongMong3 + BeRongMong2, KhoaThep, 0, KhoaThep + kc2dim, 0, X1, Y1, 0)
        If BeRongMong1 > 0 Then
            AddDimSXC(BeRongMong3 + BeRongMong2, KhoaThep, BeRongMong1 + BeRongMong2 + BeRongMong3, KhoaThep, 0, KhoaThep + kc2dim, 0, X1, Y1, 0)
        End If
        AddDimSXC(X_Tr1, KhoaThep, BeRongMong1 + BeRongMong2 + BeRongMong3, KhoaThep, 0, KhoaThep + 2 * kc2dim, 0, X1, Y1, 0)
        ' The elevation mark CDM is placed at the base level, beyond the overall height dimension.
        ChenCD_R(X_Tr8 + 4 * kc2dim, Y_Tr8, CDM, X1, Y1)
        ' The axis line is drawn at B − B1, which equals BeRongMong3 + BD/2 in every width case,
        ' i.e. the beam centre. This call takes absolute coordinates, so X1 and Y1 are added here.
        mdl_ve.AddlineNetDut1(X1 + B - B1, Y1 + Khaodiem, X1 + B - B1, Y1 + KhoaThep, LA_TRUC, 30)
        Call TrucHelper.ChenTrucX(B - B1, Khaodiem - 3 * kc2dim, "...", caochu_MD, LA_TEXT, X1, Y1)
        'Ve thep 1: DEM + DAY
        Dim NCR1 As Double = X_Tr8 - X_Tr1 - 2 * (bv_thep_mong + LdauDC)
        ' For example, with a length of 7000, a cover of 50 and a1 = 200: ceil(6900 / 200) + 1 =
        ' 36 bars.
        Dim SLR1 As Double = Math.Ceiling((L4 + MepPhai + MepTrai - 2 * bv_thep_mong) / a1) + 1
        Call VeThepBangDuoi(X1, Y1, X_Tr1, X_Tr8, Y_Tr1, H1 - 2 * bv_thep_mong, Fi1, SLR1, hh1, TenCK, SLCK, Moc_thep_de = 1)
        ' The second mesh layer is offset from the cover line by LdauDC. It goes downward when
        ' Loai_DamLatNguoc is 1 and upward otherwise; the right label below uses the same offset
        ' rule.
        Call Add_TH9_TH2_MC_Ar(X1, Y1, X_Tr1 + bv_thep_mong + LdauDC, Y_Tr1 + bv_thep_mong + If(Loai_DamLatNguoc = 1, -LdauDC, LdauDC), L4 + MepPhai + MepTrai - 2 * bv_thep_mong, H1 - 2 * bv_thep_mong, NCR1, a2, TenCK, SLCK, hh2, Fi2, 1, Moc_thep_de = 1)
        ' The returned position shifts the left label inward by half of it and the right label by
        ' all of it, so the two leaders land on different bars.
        Dim Vi_Tri_thep_tron_tam As Double = Lay_Vi_Tri_Thep_tron(X1, Y1, X_Tr1 + bv_thep_mong + LdauDC, Y_Tr1, NCR1, a2)
        Call KyHieuFaL(X_Tr1 + bv_thep_mong + LdauDC + 0.5 * Vi_Tri_thep_tron_tam, Y_Tr1 + bv_thep_mong, -300, 50, "%%c" & Fi1 & ky_hieu_rai_thep_MD & a1, hh1, X1, Y1, -1)
        Call KyHieuFaR(X_Tr8 - bv_thep_mong - LdauDC - (1 * Vi_Tri_thep_tron_tam), Y_Tr1 + bv_thep_mong + If(Loai_DamLatNguoc = 1, -LdauDC, LdauDC), -300, 50, "%%c" & Fi2 & ky_hieu_rai_thep_MD & a2, hh2, X1, Y1, -1)

        ' Stirrups fill the beam from its left face with height HD − 2·LdauDC, starting 2·LdauDC
        ' above the base.
        Call AddTH14(X1 + X_Tr4, Y1 + 2 * LdauDC, 0, 0, BD, HD - 2 * LdauDC, bv_thep_mong, TenCK, SLCK, hhDai, FiDai, TongSoDai, "MIVELIA.MBD.TCT.MB")
        've thep 3 - GIANH
        Dim KYCACH3 As Double = (BD - 2 * bv_thep_mong) / (sl3 - 1)

        ' Each spacing spreads sl bars across BD minus cover on both sides. For example, with BD =
        ' 400, a cover of 50 and sl = 4: 300 / 3 = 100.
        Dim KYCACH4 As Double = (BD - 2 * bv_thep_mong) / (sl4 - 1)
        Dim KYCACH5 As Double = (BD - 2 * bv_thep_mong) / (sl5 - 1)
        Dim KYCACH6 As Double = (BD - 2 * bv_thep_mong) / (sl6 - 1)
        Dim KYCACH7 As Double = (BD - 2 * bv_thep_mong) / (sl7 - 1)
        ' The stirrup label is anchored at three quarters of the beam height.
        Call KyHieuFaL1(X_Tr4 + bv_thep_mong, (Y_Tr1 + Y_Tr4) * 3 / 4, 0, 100, "%%c" & FiDai & ky_hieu_rai_thep_MD & aDai, hhDai, X1, Y1)

        ' All beam longitudinal bars share this length: the full footing length less cover at both
        ' ends.
        Dim ChieuDaiThep As Double = L4 + MepPhai + MepTrai - 2 * bv_thep_mong
        ' Group 3 is always the top layer and group 4 always the bottom layer. This flag only
        ' swaps which drawing routine, AddTH2MC_Ar or AddTH9MC_Ar, draws each of them.
        If Loai_DamLatNguoc = 1 Then
            Call AddTH2MC_Ar(X1 + X_Tr4 + LdauDC + bv_thep_mong, Y1 + Y_Tr4 - bv_thep_mong - LdauDC, ChieuDaiThep,
                           BD - 2 * (bv_thep_mong + LdauDC), KYCACH3, TenCK, SLCK, hh3, Fi3, 1, "MIVELIA.MBD.TCT.MC")

            Call AddTH9MC_Ar(X1 + X_Tr4 + LdauDC + bv_thep_mong, Y1 + bv_thep_mong + 3 * LdauDC, HD - 2 * bv_thep_mong, ChieuDaiThep,
                           HD - 2 * bv_thep_mong, BD - 2 * (bv_thep_mong + LdauDC), KYCACH4, TenCK, SLCK, hh4, Fi4, 1, "MIVELIA.MBD.TCT.MC")
            ' Group 5 is a second top layer 40 below group 3, drawn with the same routine as group
            ' 3.
            If Nhom5 > 0 Then
                Call AddTH2MC_Ar(X1 + X_Tr4 + LdauDC + bv_thep_mong, Y1 + HD - bv_thep_mong - LdauDC - 40, ChieuDaiThep,
                             BD - 2 * (bv_thep_mong + LdauDC), KYCACH5, TenCK, SLCK, hh5, Fi5, 1, "MIVELIA.MBD.TCT.MC")
            End If
            ' Group 6 is a second bottom layer 40 above group 4, drawn with the same routine as
            ' group 4.
            If Nhom6 > 0 Then
                Call AddTH9MC_Ar(X1 + X_Tr4 + LdauDC + bv_thep_mong, Y1 + bv_thep_mong + 3 * LdauDC + 40, HD - 2 * bv_thep_mong, ChieuDaiThep,
                           HD - 2 * bv_thep_mong, BD - 2 * (bv_thep_mong + LdauDC), KYCACH6, TenCK, SLCK, hh6, Fi6, 1, "MIVELIA.MBD.TCT.MC")
            End If
        Else
            Call AddTH9MC_Ar(X1 + X_Tr4 + LdauDC + bv_thep_mong, Y1 + Y_Tr4 - bv_thep_mong - LdauDC, HD - 2 * bv_thep_mong, ChieuDaiThep,
                           HD - 2 * bv_thep_mong, BD - 2 * (bv_thep_mong + LdauDC), KYCACH3, TenCK, SLCK, hh3, Fi3, 1, "MIVELIA.MBD.TCT.MC")
            Call AddTH2MC_Ar(X1 + X_Tr4 + LdauDC + bv_thep_mong, Y1 + bv_thep_mong + 3 * LdauDC, ChieuDaiThep,
                          BD - 2 * (bv_thep_mong + LdauDC), KYCACH4, TenCK, SLCK, hh4, Fi4, 1, "MIVELIA.MBD.TCT.MC")
            If Nhom5 > 0 Then
                Call AddTH9MC_Ar(X1 + X_Tr4 + LdauDC + bv_thep_mong, Y1 + HD - bv_thep_mong - LdauDC - 40, HD - 2 * bv_thep_mong, ChieuDaiThep,
                             HD - 2 * bv_thep_mong, BD - 2 * (bv_thep_mong + LdauDC), KYCACH5, TenCK, SLCK, hh5, Fi5, 1, "MIVELIA.MBD.TCT.MC")
            End If
            If Nhom6 > 0 Then
                Call AddTH2MC_Ar(X1 + X_Tr4 + LdauDC + bv_thep_mong, Y1 + bv_thep_mong + 3 * LdauDC + 40, ChieuDaiThep,
                           BD - 2 * (bv_thep_mong + LdauDC), KYCACH6, TenCK, SLCK, hh6, Fi6, 1, "MIVELIA.MBD.TCT.MC")
            End If

        End If

        ' Group 7 is a single layer at mid-height and is drawn with AddTH2MC_Ar whatever the flag.
        If Nhom78 > 0 Then
            Call AddTH2MC_Ar(X1 + X_Tr4 + LdauDC + bv_thep_mong, Y1 + HD / 2, ChieuDaiThep,
                           BD - 2 * (bv_thep_mong + LdauDC), KYCACH7, TenCK, SLCK, hh7, Fi7, 1, "MIVELIA.MBD.TCT.MC")
        End If

        If Nhom78 > 0 Then
            ' The group 8 count is the bar length divided by khoang_rai8, rounded up. For example,
            ' 6900 / 300 gives 23.
            Call AddTH3M(X1 + X_Tr4, Y1, BD, HD / 2, 0, HD / 2, BD - 2 * bv_thep_mong, bv_thep_mong, "B", TenCK, SLCK, hh8, Fi8,
                       Math.Ceiling(ChieuDaiThep / khoang_rai8), "MIVELIA.MBD.TCT.MB")
        End If
        '...........KY HIEU FA L
        Call KyHieuFaL1(X_Tr4 + LdauDC + bv_thep_mong, Y_Tr4 - bv_thep_mong - LdauDC, 100, 100, sl3 & "%%c" & Fi3, hh3, X1, Y1)
        ' Labels for groups 3, 6 and 8 hang from the left face, each anchored at the height its
        ' bars were drawn.
        If Nhom6 > 0 Then
            Call KyHieuFaL1(X_Tr4 + LdauDC + bv_thep_mong, bv_thep_mong + 3 * LdauDC + 40, 100, 100, sl6 & "%%c" & Fi6, hh6, X1, Y1)
        End If

        If Nhom78 > 0 Then
            Call KyHieuFaL1(X_Tr4 + BeRongMong2 / 3, HD / 2 + LdauDC, 50, 165, "%%c" & Fi8 & ky_hieu_rai_thep_MD & a8, hh8, X1, Y1)
        End If
        '....KY HIEU FA R
        If Nhom5 > 0 Then
            ' Labels for groups 5, 4 and 7 hang from the right face inside cover and LdauDC,
            ' matching the heights used when drawing.
            Call KyHieuFaR1(X_Tr4 + BeRongMong2 - LdauDC - bv_thep_mong, HD - bv_thep_mong - LdauDC - 40, -100, 100, sl5 & "%%c" & Fi5, hh5, X1, Y1)
        End If
        Call KyHieuFaR1(X_Tr4 + BeRongMong2 - LdauDC - bv_thep_mong, bv_thep_mong + 3 * LdauDC, 0, 100, sl4 & "%%c" & Fi4, hh4, X1, Y1)

        If Nhom78 > 0 Then
            Call KyHieuFaR1(X_Tr4 + BeRongMong2 - LdauDC - bv_thep_mong, HD / 2, -50, 100, sl7 & "%%c" & Fi7, hh7, X1, Y1)
        End If

        ' The underlined title is centred roughly 500 left of the section's midpoint, with text
        ' height caochu_MD + 30.
        Call AddTextSXC((BeRongMong1 + BeRongMong2 + BeRongMong3) / 2 - 500, Khaodiem - 5 * kc2dim, "%%uMẶT CẮT MÓNG " & TenCK,
                    caochu_MD + 30, LA_TEXT, 0.7, 0, X1, Y1, False)
    End Sub
End Class
