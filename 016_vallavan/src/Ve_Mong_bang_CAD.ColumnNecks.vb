' Draws the neck sections of strip footings into the open drawing. Ve_1_Co_Cot takes loose footing
' values and Ve_Nhieu_Co_Cot takes a MongBangNew. Both pick the necks through Co_Cot_Cua and call
' Ve_Co_Cot once per neck, stepping the insertion point left each time. Ve_Co_Cot lays out the
' footing, neck, lean concrete, dimensions, levels and axis around a base point (x0, y0). It then
' hands the neck's bars to Ve_MD_Thep_CC for the elevation and Ve_MB_Thep_CC for the plan.
' Quantities are multiplied through as footing count SLCK times neck count SLCC.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Net.WebRequestMethods
Imports System.Windows.Controls
Imports TrucHelper
Partial Public Class Ve_Mong_bang_CAD


    ''' <summary>
    ''' Draws every neck of footing TenCK taken from SYS_LIST_CC, since no MongBangNew reaches
    ''' Co_Cot_Cua; only the neck fields change between calls, and the footing values stay the same.
    ''' </summary>
    Sub Ve_1_Co_Cot(TenCK As String, SLCK As Double, MepTrai As Double, MepPhai As Double, LoaiMCD As Double, DamBangMep As Double, B As Double, B1 As Double, H1 As Double, H2 As Double, HD As Double, BD As Double, CDCC As Double, CDTN As Double, CDM As Double, LoaiMCN As Double, DanhSachListView As List(Of DanhSachInfo), pt As Point3d, NoiSoLeCC As Double)
        Dim pt_Cot As Point3d = pt
        For Each cc In Co_Cot_Cua(TenCK)
            Ve_Co_Cot(TenCK, SLCK, MepTrai, MepPhai, LoaiMCD, DamBangMep, B, B1, H1, H2, HD, BD, CDCC, CDTN, CDM, cc.Ten_CC, cc.SL_CC, cc.Xcc, cc.Ycc, cc.Hcc, cc.SL_fa1, cc.DK_fa1, cc.SL_fa2, cc.SL_fa3, cc.DK_dai, cc.A_dai, LoaiMCN, DanhSachListView, pt_Cot, NoiSoLeCC)
            ' Fixed step of 3000 to the left per neck, unlike the 2*B step in Ve_Nhieu_Co_Cot.
            pt_Cot = New Point3d(pt_Cot.X - 3000, pt_Cot.Y, pt_Cot.Z)
        Next
    End Sub


    ' The necks of footing TenCK, those named TenCK & "_CC" & n: from mong's own list when mong is given with a
    ' non-empty one, and otherwise from SYS_LIST_CC. Its long section, neck details and schedule all take these.
    Function Co_Cot_Cua(TenCK As String, Optional mong As MongBangNew = Nothing) As IEnumerable(Of CoCot)
        Return If(mong IsNot Nothing AndAlso mong.DanhSachCoCot IsNot Nothing AndAlso mong.DanhSachCoCot.Count <> 0, mong.DanhSachCoCot, mdl_MongBangNew.SYS_LIST_CC).Where(Function(c) c.Ten_CC.StartsWith(TenCK & "_CC"))
    End Function

    Sub Ve_Nhieu_Co_Cot(mong As MongBangNew, pt As Point3d)
        Dim pt_Cot As Point3d = pt
        ' A Nothing list draws no neck, but an empty non-Nothing list still draws, because
        ' Co_Cot_Cua then falls back to SYS_LIST_CC.
        If mong.DanhSachCoCot IsNot Nothing Then
            For Each cc In Co_Cot_Cua(mong.TenCK, mong)
                Ve_Co_Cot(mong.TenCK, mong.SL, mong.MepTrai, mong.MepPhai, mong.LoaiMCD, mong.DamBangMep, mong.B, mong.B1, mong.H1, mong.H2, mong.HD, mong.BD, mong.CDCC, mong.CDTN, mong.CDM, cc.Ten_CC, cc.SL_CC, cc.Xcc, cc.Ycc, cc.Hcc, cc.SL_fa1, cc.DK_fa1, cc.SL_fa2, cc.SL_fa3, cc.DK_dai, cc.A_dai, mong.LoaiMCN, mong.DanhSachTruc, pt_Cot, mong.NoiSoLeCC)
                ' Each section is B wide, so a 2*B step leaves a gap of one footing width between
                ' sections.
                pt_Cot = New Point3d(pt_Cot.X - 2 * mong.B, pt_Cot.Y, pt_Cot.Z)
            Next
        End If
    End Sub

    Sub Ve_Co_Cot(TenCK As String, SLCK As Double, MepTrai As Double, MepPhai As Double, LoaiMCD As Double, DamBangMep As Double, B As Double, B1 As Double, H1 As Double, H2 As Double, HD As Double, BD As Double, CDCC As Double, CDTN As Double, CDM As Double, TenCC As String, SLCC As Double, Ycc As Double, Xcc As Double, Hcc As Double, SLfa1 As Double, fa1 As Double, SLfa2 As Double, SLfa3 As Double, fadai As Double, Adai As Double, LoaiMCN As Double, DanhSachListView As List(Of DanhSachInfo), pt As Point3d, NoiSoLeCC As Double)
        ' With no axes there is nothing to measure lengths from, so no part of the section is
        ' drawn.
        If DanhSachListView.Count = 0 Then Exit Sub
        Dim DauTrucInfo = TrucHelper.DauTruc(DanhSachListView)
        Dim MaxToaDoInfo = TrucHelper.MaxToaDo(DanhSachListView)

        ' The three parts always add up to B. HinhchieuCotBD is the distance from the footing's
        ' left edge to the neck's left face, which puts the neck's centre on the axis at B-B1.
        ' Example: B=1000, B1=600, Xcc=300 gives 450, 300 and 250, so the centre lies at 400.
        Dim MongTraiCot, MepphaiCot, HinhchieuCotBD As Double
        ' Neck flush with the right edge of the footing.
        If (LoaiMCN = 2 OrElse B1 = 0) Then
            MongTraiCot = 0
            MepphaiCot = Xcc
            HinhchieuCotBD = B - Xcc
        ElseIf (LoaiMCN = 3 OrElse B1 = B) Then
            MongTraiCot = B - Xcc
            MepphaiCot = Xcc
            HinhchieuCotBD = 0
        Else
            MongTraiCot = B1 - Xcc / 2
            MepphaiCot = Xcc
            HinhchieuCotBD = B - B1 - Xcc / 2
        End If

        Dim MepTraiCK, TongLphuCK, MepPhaiCK As Double
        ' With DamBangMep=1 the footing run carries the whole length including both end
        ' projections; otherwise the end projections are trimmed by the offsets measured from the
        ' first and last axes.
        If DamBangMep = 1 Then
            MepTraiCK = 0
            TongLphuCK = MepTrai + TrucHelper.TongLphu(DanhSachListView) + MepPhai
            MepPhaiCK = 0
        Else
            MepTraiCK = MepTrai - DauTrucInfo.MepTraiDenTimX
            TongLphuCK = TrucHelper.TongLphu(DanhSachListView) + DauTrucInfo.MepTraiDenTimX + MaxToaDoInfo.RongCCotX - MaxToaDoInfo.MepTraiDenTimX
            MepPhaiCK = MepPhai - MaxToaDoInfo.RongCCotX + MaxToaDoInfo.MepTraiDenTimX
        End If

        Dim H1Info, H2Info, HinhchieuCotBT, HCotInfo, TongLTrucCK As Double
        H1Info = H1
        H2Info = H2
        ' HinhchieuCotBT is the part of HD above H1+H2, so H1Info+H2Info+HinhchieuCotBT equals HD
        ' throughout.
        HinhchieuCotBT = HD - H1 - H2
        HCotInfo = Hcc
        TongLTrucCK = TrucHelper.TongLphu(DanhSachListView)

        Dim Kcach_XtrucCK As Double = 10
        Dim x0, y0 As Double
        ' Because the three parts sum to B, this is pt.X - MepTrai - 6*B; for example pt.X=0,
        ' MepTrai=500 and B=1000 give -6500.
        x0 = pt.X - MepTrai - 6 * (MongTraiCot + MepphaiCot + HinhchieuCotBD)
        y0 = pt.Y

        cmd_Khoi3D.HinhMongBang(x0, y0, "", LA_BT(), MongTraiCot, MepphaiCot, HinhchieuCotBD, MepTraiCK, TongLphuCK, MepPhaiCK, H1Info, H2Info, HinhchieuCotBT, "MC", Khoi3dMongBang, 1, SLCK * 1, TenCK, SLCK)
        ' The neck box stands on top of the footing at height HD and is counted SLCK*SLCC times.
        cmd_Khoi3D.HinhHopChuNhat(x0 + HinhchieuCotBD, y0 + HD, "", LA_BT(), Xcc, Ycc, Hcc, "MC", Khoi3dCoCot, SLCC, SLCK * SLCC, TenCK, SLCK * SLCC)
        Dim CaoDotphaTren As Double = 100
        Dim mepTraiTren, MepphaiTren, mepTraiDuoi, MepPhaiDuoi As Double
        ' The lean layer projects 100 beyond each side of the section; LoaiMCN 2 drops the right
        ' projection and 3 drops the left one.
        If LoaiMCN = 2 Then
            MepphaiTren = 0
            mepTraiTren = 100
        ElseIf LoaiMCN = 3 Then
            mepTraiTren = 0
            MepphaiTren = 100
        Else
            mepTraiTren = 100
            MepphaiTren = 100
        End If
        ' Along the footing, LoaiMCD 2 keeps only the left end projection, 3 only the right, 4
        ' neither, and any other value both.
        If LoaiMCD = 2 Then
            mepTraiDuoi = 100
            MepPhaiDuoi = 0
        ElseIf LoaiMCD = 3 Then
            MepPhaiDuoi = 100
            mepTraiDuoi = 0
        ElseIf LoaiMCD = 4 Then
            MepPhaiDuoi = 0
            mepTraiDuoi = 0
        Else
            mepTraiDuoi = 100
            MepPhaiDuoi = 100
        End If
        ' The lean concrete is 100 thick just below y0, and its length covers the end projections,
        ' the axis run and both footing ends.
        cmd_Khoi3D.HinhHopChuNhat(x0 - mepTraiTren, y0 - CaoDotphaTren, "", LA_KHAC(), mepTraiTren + B + MepphaiTren, mepTraiDuoi + MepTrai + TongLTrucCK + MepPhai + MepPhaiDuoi, CaoDotphaTren, "MC", Khoi3dBeTongLot, 1, SLCK * 1, TenCK, SLCK)
        ' Only the cross-section strip of the lean layer is hatched, in coordinates relative to
        ' (x0, y0).
        mdl_ve.HacthHCN(-mepTraiTren, -CaoDotphaTren, B + MepphaiTren, 0, LA_KHAC(), LA_KHAC(), "AR-CONC", True, hatch_bt_MD(), x0, y0)

        Dim Kcach_Ytrucdim As Double = 0
        Dim XchuDay, XchuBD, XchuBD2, XchuCot, XchuCot2, XchuMong, UcXDim As Double
        Dim Ychuday As Double = 0
        XchuDay = Kcach_Ytrucdim
        Dim YdimH1 As Double = H1
        XchuBD = HinhchieuCotBD
        Dim YdimH2 As Double = H1 + H2
        XchuBD2 = XchuBD
        Dim YdimHD As Double = HD
        XchuCot = MongTraiCot + MepphaiCot
        Dim YchuHD As Double = YdimHD
        XchuCot2 = XchuCot
        Dim YchuH2 As Double = YdimH2
        XchuMong = MongTraiCot + MepphaiCot + HinhchieuCotBD
        Dim YchuH1 As Double = YdimH1
        UcXDim = XchuMong
        Dim YchuCDM As Double = Ychuday
        ' YdimDuoi lies two dimension gaps below the base; YdinhTruc works out to HD + Hcc +
        ' kc2dim, one gap above the neck top.
        Dim YdimDuoi As Double = -2 * kc2dim()
        Dim YdinhTruc As Double = H1Info + H2Info + HinhchieuCotBT + HCotInfo + kc2dim()

        ' The vertical chain runs at B plus two gaps: lean layer, H1, H2, the rest up to HD, then
        ' the neck height. The overall base-to-neck-top dimension sits one row further out.
        AddDimSXC(UcXDim + 2 * kc2dim(), -CaoDotphaTren, UcXDim + 2 * kc2dim(), Ychuday, UcXDim + 3 * kc2dim(), 0, 90, x0, y0, 0)
        AddDimSXC(UcXDim + 2 * kc2dim(), Ychuday, UcXDim + 2 * kc2dim(), YdimH1, UcXDim + 3 * kc2dim(), 0, 90, x0, y0, 0)
        AddDimSXC(UcXDim + 2 * kc2dim(), YdimH1, UcXDim + 2 * kc2dim(), YdimH2, UcXDim + 3 * kc2dim(), 0, 90, x0, y0, 0)
        AddDimSXC(UcXDim + 2 * kc2dim(), YdimH2, UcXDim + 2 * kc2dim(), YdimHD, UcXDim + 3 * kc2dim(), 0, 90, x0, y0, 0)
        AddDimSXC(UcXDim + 2 * kc2dim(), YdimHD, UcXDim + 2 * kc2dim(), YdimHD + Hcc, UcXDim + 3 * kc2dim(), 0, 90, x0, y0, 0)
        AddDimSXC(UcXDim + 2 * kc2dim(), Ychuday, UcXDim + 2 * kc2dim(), YdimHD + Hcc, UcXDim + 4 * kc2dim(), 0, 90, x0, y0, 0)
        ' The width is split at the axis B-B1, and each part is dimensioned only when it is
        ' nonzero; the full width 0..B goes on the row beneath.
        If B - B1 > 0 Then AddDimSXC(Kcach_Ytrucdim, YdimDuoi - kc2dim(), B - B1, YdimDuoi - kc2dim(), 0, YdimDuoi - 2 * kc2dim(), 0, x0, y0, 0)
        If B1 > 0 Then AddDimSXC(B - B1, YdimDuoi - kc2dim(), UcXDim, YdimDuoi - kc2dim(), 0, YdimDuoi - 2 * kc2dim(), 0, x0, y0, 0)
        AddDimSXC(Kcach_Ytrucdim, YdimDuoi - kc2dim(), UcXDim, YdimDuoi - kc2dim(), 0, YdimDuoi - 3 * kc2dim(), 0, x0, y0, 0)
        ChenCD_R(UcXDim + 4 * kc2dim(), YdimHD + Hcc, CDCC, x0, y0)
        ' The ground marker is placed relative to the neck-top level CDCC: down by |CDTN| and up
        ' by |CDCC| from the drawn neck top.
        cls_mongDonNew.Ve_Dat_R(UcXDim + 4 * kc2dim(), YdimHD + Hcc - Math.Abs(CDTN) + Math.Abs(CDCC), CDTN, 0, x0, y0)
        ChenCD_R(UcXDim + 4 * kc2dim(), YchuCDM, CDM, x0, y0)
        ' The dashed axis line runs at B-B1, from below the dimension rows to above the neck top.
        mdl_ve.AddlineNetDut1(x0 + B - B1, y0 + YdimDuoi, x0 + B - B1, y0 + YdinhTruc, LA_TRUC(), 30)
        ChenTrucX(B - B1, YdimDuoi - 3 * kc2dim(), "...", caochu_MD(), LA_TEXT(), x0, y0)
        ' %%u underlines the title; the count shown is necks times footings.
        AddTextSXC((MongTraiCot + MepphaiCot + HinhchieuCotBD) / 2 - 500, YdimDuoi - 5 * kc2dim(), "%%uCỔ CỘT " & TenCC & "(SL:" & SLCC * SLCK & ")", caochu_MD() + 30, LA_TEXT(), 0.7, 0, x0, y0, False)
        ' The elevation receives SLfa1+2*SLfa3 bars for the X faces and 2*SLfa2 for the Y faces,
        ' with HD as the embedded height.
        Ve_MD_Thep_CC(x0 + HinhchieuCotBD, y0, Xcc, Ycc, fa1, SLfa1 + SLfa3 * 2, SLfa2 * 2, fadai, Adai, HCotInfo, H1Info + H2Info + HinhchieuCotBT, bv_thep(), TenCC, SLCC * SLCK, False, NoiSoLeCC, HinhchieuCotBD, MongTraiCot)
        ' The plan is placed above the elevation's longest bar. That height is the neck top plus
        ' one rounded anchor length, or two when staggered, plus two dimension gaps.
        Ve_MB_Thep_CC(x0 + HinhchieuCotBD, y0 + H1Info + H2Info + HinhchieuCotBT + HCotInfo + If(NoiSoLeCC = 1, 2, 1) * Math.Round(Neo_thep_MD() * fa1, 0) + 2 * kc2dim(), Xcc, Ycc, fa1, SLfa1 + SLfa3 * 2, SLfa2 * 2, fadai, Adai, HCotInfo, H1Info + H2Info + HinhchieuCotBT, bv_thep(), TenCC, SLCC * SLCK, False, NoiSoLeCC)
    End Sub

    ''' <summary>
    ''' Bar centres sit on a rectangle inset bv+Kc from each neck face; the corner bars fix it and
    ''' the face bars are spread evenly between them.
    ''' </summary>
    Sub Ve_MB_Thep_CC(x0 As Double, y0 As Double, Xc As Double, Yc As Double, fa As Double, SLfaX As Double, SLfaY As Double, fadai As Double, Adai As Double, Hcc As Double, Hm As Double, bv As Double, TenCK As String, SLCauKien As Double, NhaCongNghiep As Boolean, NoiThepSoLe As Double)
        Dim Kc As Double = 10
        cmd_Khoi3D.HinhHopChuNhat(x0, y0, "", LA_BT(), Yc, Xc, Hcc, "MB", Khoi3dCoCot, 1, SLCauKien * 1, TenCK, SLCauKien)
        ' The stirrup count spans the neck plus the embedded height less both covers; for example
        ' (1000+800-50)/200=8.75 rounds up to 9.
        Dim SoVongDai = Math.Ceiling((Hcc + Hm - 2 * bv) / Adai)
        AddTH14(x0 + bv, y0 + bv, 0, 0, Xc - 2 * bv, Yc - 2 * bv, 0, TenCK, SLCauKien, "2.", fadai, SoVongDai, "MIVELIA.MBD.TCT.MB")

        Dim H1, H2 As Double
        Dim ChuthichH1 As String
        Dim TenFa1 = "1."
        Dim TenFa2 = "2."
        ' Industrial necks get bars with no lap length. Otherwise each bar adds one rounded anchor
        ' length, and when staggering is on the second group adds two and is labelled "1*.".
        If NhaCongNghiep = True Then
            H1 = Hcc + Hm - 2 * bv
            H2 = H1
            ChuthichH1 = "1."
        Else
            If NoiThepSoLe = 1 Then
                H1 = Hcc + Hm - 2 * bv + Math.Round(Neo_thep_MD() * fa, 0)
                H2 = Hcc + Hm - 2 * bv + 2 * Math.Round(Neo_thep_MD() * fa, 0)
                ChuthichH1 = "1*."
            Else
                H1 = Hcc + Hm - 2 * bv + Math.Round(Neo_thep_MD() * fa, 0)
                H2 = H1
                ChuthichH1 = "1."
            End If
        End If

        Dim chuthich_ThepLe As String
        For i As Integer = 0 To 1
            For j As Integer = 0 To 1
                Dim xcol = i * (Xc - 2 * bv - 2 * Kc)
                Dim ycol = j * (Yc - 2 * bv - 2 * Kc)
                Dim HthepGoc As Double
                ' Staggering applies to the corners only when SLfaX is at most 4: (0,0) and (1,1)
                ' get H1, and the other two corners get H2.
                If NoiThepSoLe = 1 AndAlso SLfaX <= 4 Then
                    If (i + j) Mod 2 = 0 Then
                        HthepGoc = H1
                        chuthich_ThepLe = TenFa1
                    Else
                        HthepGoc = H2
                        chuthich_ThepLe = ChuthichH1
                    End If
                Else
                    HthepGoc = H1
                    chuthich_ThepLe = TenFa1
                End If
                AddTH6MB(x0 + bv + Kc + xcol, y0 + bv + Kc + ycol, thep_chan_Cot_MD(), HthepGoc, TenCK, SLCauKien, chuthich_ThepLe, fa, 1, "MIVELIA.MBD.TCT.MC")
            Next
        Next

        ' SLfaX/2 bars per X side, corners included; for example SLfaX=6 puts one bar midway along
        ' each X side. At 4 or fewer the loops below run no times.
        Dim Delta_Xcol_Ysau = SLfaX / 2
        Dim delta_Xcol = (Xc - 2 * bv - 2 * Kc) / (Delta_Xcol_Ysau - 1)
        For i As Integer = 1 To Delta_Xcol_Ysau - 2
            Dim xcol = i * delta_Xcol
            AddTH6MB(x0 + bv + Kc + xcol, y0 + bv + Kc, thep_chan_Cot_MD(), H2, TenCK, SLCauKien, ChuthichH1, fa, 1, "MIVELIA.MBD.TCT.MC")
        Next

        For i As Integer = 1 To Delta_Xcol_Ysau - 2
            Dim xcol = i * delta_Xcol
            AddTH6MB(x0 + bv + Kc + xcol, y0 + Yc - bv - Kc, thep_chan_Cot_MD(), H2, TenCK, SLCauKien, ChuthichH1, fa, 1, "MIVELIA.MBD.TCT.MC")
        Next

        ' (SLfaY+4)/2 per Y side with corners gives SLfaY/2 intermediate bars per side, so the
        ' total is SLfaX+SLfaY.
        Dim Delta_YX1_col = (SLfaY + 4) / 2
        Dim delta_Ycol = (Yc - 2 * bv - 2 * Kc) / (Delta_YX1_col - 1)
        For i As Integer = 1 To Delta_YX1_col - 2
            Dim ycol = i * delta_Ycol
            AddTH6MB(x0 + bv + Kc, y0 + bv + Kc + ycol, thep_chan_Cot_MD(), H1, TenCK, SLCauKien, TenFa1, fa, 1, "MIVELIA.MBD.TCT.MC")
        Next

        For i As Integer = 1 To Delta_YX1_col - 2
            Dim ycol = i * delta_Ycol
            AddTH6MB(x0 + Xc - bv - Kc, y0 + bv + Kc + ycol, thep_chan_Cot_MD(), H1, TenCK, SLCauKien, TenFa1, fa, 1, "MIVELIA.MBD.TCT.MC")
        Next

        ' The two diagonals of the bar rectangle are drawn on the axis layer.
        Addline3(bv + Kc, bv + Kc, Xc - bv - Kc, Yc - bv - Kc, LA_TRUC(), "ByLayer", 0, x0, y0)
        Addline3(bv + Kc, Yc - bv - Kc, Xc - bv - Kc, bv + Kc, LA_TRUC(), "ByLayer", 0, x0, y0)

        KyHieuFaR(Xc / 2, bv, -150, 50, "%%c" & fadai & ky_hieu_rai_thep_MD() & Adai, TenFa2, x0, y0, -1)
        ' Because + binds tighter than &, the label shows the numeric sum SLfaX+SLfaY followed by
        ' the diameter sign and fa.
        KyHieuFaL(Xc / 2, Yc / 2, 0, 100, SLfaX + SLfaY & "%%c" & fa, TenFa1, x0, y0, -1)
        AddDimSXC(0, Yc + kc2dim(), Xc, Yc + kc2dim(), 0, Yc + 2 * kc2dim(), 0, x0, y0, 0)
        AddDimSXC(Xc + kc2dim(), 0, Xc + kc2dim(), Yc, Xc + 2 * kc2dim(), 0, 90, x0, y0, 0)
    End Sub


End Class
