' Draws a longitudinal section of a footing along a row of column entries into the open AutoCAD
' document, then hands the same inputs to Ve_MongBang_MCN. The single routine builds the solid
' outline, the lean layer underneath, pedestals, axis lines, dimension chains, level marks,
' stirrups and bar runs in that order. Positions are computed in local X/Y offsets from the
' insertion point pt and shifted by pt.X and pt.Y at each draw call. Counters gathered while
' drawing (sCD, sCDcc) are passed to Ve_MongBang_MCN, so the long section must be finished before
' it is called.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.Ddim
Imports sxcad.Modules.MongDon
Imports sxcad.TrucHelper

Partial Public Class Ve_Mong_bang_CAD

    ''' <summary>
    ''' Takes every section parameter as a separate Double. Flags such as LoaiMCN, LoaiMCD,
    ''' DamBangMep, TietKiem3/4, Moc_thep_de, Loai_DamLatNguoc and Kieu_bo_tri_dai are compared
    ''' against whole numbers like 1, 2, 3 or 4. DanhSachListView must be ordered along X, because
    ''' each entry is paired with the next one. mong is only forwarded to Co_Cot_Cua.
    ''' </summary>
    Public Sub Ve_MongBang(TenCK As String, SLCK As Double, MepTrai As Double, MepPhai As Double, LoaiMCD As Double, DamBangMep As Double _
, B As Double, B1 As Double, H1 As Double, H2 As Double, HD As Double, BD As Double, CDCC As Double, CDTN As Double, CDM As Double, Xcc As Double _
, X1cc As Double, Ycc As Double, HCC As Double, Fi1 As Double, a1 As Double, Fi2 As Double, a2 As Double, sl3 As Double, Fi3 As Double, sl4 As Double _
, Fi4 As Double, sl5 As Double, Fi5 As Double, sl6 As Double, Fi6 As Double, sl7 As Double, Fi7 As Double, Fi8 As Double, a8 As Double, FiDai As Double _
, aDai As Double, Nhom5 As Double, Nhom6 As Double, Nhom78 As Double, DaiKep As Double, TietKiem3 As Double, TietKiem4 As Double, TietKiem5 As Double _
, TietKiem6 As Double, LoaiMCN As Double, Loai_DamLatNguoc As Double, BoSungGoi As Double, BoSungNhip As Double, Moc_thep_de As Double, Kieu_bo_tri_dai As Double, DanhSachListView As List(Of DanhSachInfo), pt As Point3d, Optional mong As TrucHelper.MongBangNew = Nothing)
        ' The document lock is held for the whole drawing. The Using block also releases it on the
        ' early Exit Sub below.
        Using docLock = EDs.DOC.LockDocument()
#Region "Biến và số liệu"
            ' With no column entries there are no axes to measure from, so nothing is drawn and
            ' the cross-section routine is not reached either.
            If DanhSachListView.Count = 0 Then Exit Sub
            Dim s1 As Integer, s2 As Integer, s3 As Integer, s4 As Integer, s78 As Integer, s5 As Integer, s6 As Integer, s7 As Integer, s8 As Integer
            ' The mark-number variables start at zero and are handed to DanhSoHieuThep together
            ' with the three group counts before anything is drawn. Every later label and bar call
            ' passes these same variables.
            DanhSoHieuThep(Nhom5, Nhom6, Nhom78, s1, s2, s3, s4, s78, s5, s6, s7, s8)
            For Each ptr In DanhSachListView
                'ptr, ToaDoMin, ToaDoMax, ChieuDaiMin, ChieuDaiMax, RongCCotX, MepTraiDenTimX, MepPhaiDenTimX, RongCCotY, MepTraidenTimY, MepPhaiDenTimY, CaoCCot, ToaDo, CoCoTX, CoCotY
            Next

            ' TungCot and TungCot1 are the two entries DauTruc and MaxToaDo pick from the list.
            ' Their widths and face offsets set the left and right ends of the rib and the first
            ' and last axis labels.
            Dim TungCot = DauTruc(DanhSachListView)
            Dim TungCot1 = MaxToaDo(DanhSachListView)
            Dim B2 = TongLphu(DanhSachListView)
            Dim B3, B4, B5 As Double
            ' B3, B4 and B5 split the width B into two outer parts around the rib width BD, and
            ' they sum to B in every branch. For example, B=2000, BD=400 and B1=1000 give
            ' 800/400/800, while B1=0 gives 0/400/1600.
            If LoaiMCN = 2 OrElse B1 = 0 Then ' chưa chắc trong tất cả tổ hợp điều này là đúng
                B3 = 0 : B4 = BD : B5 = B - BD
            ElseIf LoaiMCN = 3 OrElse B1 = B Then
                B3 = B - BD : B4 = BD : B5 = 0
            Else
                B3 = B1 - BD / 2 : B4 = BD : B5 = B - B1 - BD / 2
            End If
            Dim xMep1, xMep2, xMep3 As Double
            ' xMep1, xMep2 and xMep3 split the length along X, and each branch sums to MepTrai +
            ' TongLphu + MepPhai. Example: MepTrai=500 and a first-entry MepTraiDenTimX of 200
            ' give xMep1=300, and xMep2 then absorbs those 200.
            If DamBangMep = 1 Then ' đâm vào hết chiều dài móng
                xMep1 = 0
                xMep2 = MepTrai + TongLphu(DanhSachListView) + MepPhai - 0
                xMep3 = 0
            Else
                xMep1 = MepTrai - TungCot.MepTraiDenTimX
                xMep2 = TongLphu(DanhSachListView) + TungCot.MepTraiDenTimX + TungCot1.RongCCotX - TungCot1.MepTraiDenTimX
                xMep3 = MepPhai - TungCot1.RongCCotX + TungCot1.MepTraiDenTimX
            End If

            ' YMep1 to YMep3 stack to exactly HD, because the third layer is whatever H1 and H2
            ' leave. YMep4 is the pedestal height HCC drawn above them.
            Dim YMep1 = H1, YMep2 = H2, YMep3 = HD - H1 - H2, YMep4 = HCC
            Dim STT1 As String = TungCot.STT, STT2 As String = TungCot1.STT
            Dim L1 = TungCot.L, RongCCotXDau = TungCot.RongCCotX, MepTraiDenTimXDau = TungCot.MepTraiDenTimX
            ' DemCC is the X position of the right end axis relative to pt. The footing therefore
            ' runs from -MepTrai to DemCC + MepPhai.
            Dim DemCC = TongLphu(DanhSachListView)
            ' CDay is a fixed 10-unit offset. It keeps the bar lines off the cover lines and is
            ' added twice at the bottom for stirrups and bar lengths.
            Dim CDay As Double = 10
#End Region
#Region "Vẽ móng"
            ' Vẽ móng
            cmd_Khoi3D.HinhMongBang(pt.X - MepTrai, pt.Y, "", LA_BT, B3, B4, B5, xMep1, xMep2, xMep3, YMep1, YMep2, YMep3, "MD", Khoi3dMongBang, 1, SLCK * 1, TenCK, SLCK)

            ' Nếu muốn vẽ đầy đủ:
            Dim L_DayMong As Double = 100
            Dim L_DoiCot As Double
            Dim L_DoiMong As Double
            ' These margins widen the lean layer by 100 beyond the section on a side. LoaiMCN 2 or
            ' 3 removes one side, and LoaiMCD 4 removes both ends.
            If LoaiMCN = 2 Then
                L_DoiCot = 0
                L_DoiMong = 100
            ElseIf LoaiMCN = 3 Then ' (hoặc trường hợp tương tự)
                L_DoiMong = 0
                L_DoiCot = 100
            Else
                L_DoiMong = 100
                L_DoiCot = 100
            End If

            Dim L_MepTrai As Double
            Dim L_MepPhai As Double
            If LoaiMCD = 2 Then
                L_MepTrai = 100
                L_MepPhai = 0
            ElseIf LoaiMCD = 3 Then
                L_MepPhai = 100
                L_MepTrai = 0
            ElseIf LoaiMCD = 4 Then
                L_MepPhai = 0
                L_MepTrai = 0
            Else
                L_MepTrai = 100
                L_MepPhai = 100
            End If
            ' The lean layer sits directly under pt.Y with thickness L_DayMong. Its length adds
            ' both end margins to the full footing length, and its width adds both side margins to
            ' B.
            cmd_Khoi3D.HinhHopChuNhat(pt.X - MepTrai - L_MepTrai, pt.Y - L_DayMong, "", LA_KHAC, L_DoiMong + B + L_DoiCot, L_MepTrai + MepTrai + DemCC + MepPhai + L_MepPhai, L_DayMong, "MD", Khoi3dBeTongLot, 1, SLCK * 1, TenCK, SLCK)
            ' The hatch covers X from -MepTrai - L_MepTrai to DemCC + MepPhai + L_MepPhai and Y
            ' from -L_DayMong to 0, matching the lean rectangle's extents along the section.
            HacthHCN(-MepTrai - L_MepTrai, -L_DayMong, DemCC + MepPhai + L_MepPhai, 0, LA_KHAC, LA_KHAC, "AR-CONC", True, hatch_bt_MD, pt.X, pt.Y)
#End Region

#Region "Dim"
            ' z1 is a dimension row two spacings below the base, and Z2 is one spacing above the
            ' pedestal top. All dimension rows below are offset from these two.
            Dim z1 As Double = -2 * kc2dim, Z2 As Double = YMep1 + YMep2 + YMep3 + YMep4 + kc2dim
            Dim XX1, YY1, XX2, YY2, XX3, YY3, XX4, YY4, XX5, YY5, XX6, YY6, XX7, YY7 As Double
            Dim XX8, YY8, XX9, YY9, XX10, YY10, XX11, YY11, XX12, YY12, XX13, YY13, XX14, YY14 As Double
            Dim sCD As Integer = 0
            Dim sCDcc As Double
            ' Only the points from XX8 to XX12 and the pedestal depend on entry n. The others are
            ' recomputed identically each pass. After the loop, XX9, XX10 and XX11 still hold the
            ' last entry's values, which the overall dimensions and bar extents rely on.
            For n = 0 To DanhSachListView.Count - 1
                Dim RongCCotx = DanhSachListView(n).RongCCotX
                Dim MepTraiDenTimx = DanhSachListView(n).MepTraiDenTimX
                Dim RongCCotY = DanhSachListView(n).RongCCotY
                Dim CaoCCot = DanhSachListView(n).CaoCCot
                Dim ToaDo = DanhSachListView(n).ToaDo
                Dim STT As String = DanhSachListView(n).STT

#Region "Tìm tọa độ bắt đầu và kết thúc đường dần -> Biến tên XX1,YY1,XX2,yy2..."
                ' The points trace the outline from the bottom-left corner up through the layer
                ' tops. They then follow the first pedestal (XX3 to XX7) and entry n's pedestal
                ' (XX8 to XX12) before dropping to the bottom-right corner.
                XX1 = -MepTrai : YY1 = 0
                XX2 = XX1 : YY2 = YMep1
                XX3 = -MepTraiDenTimXDau : YY3 = YMep1 + YMep2
                XX4 = XX3 : YY4 = YMep1 + YMep2 + YMep3
                XX5 = XX4 : YY5 = YMep1 + YMep2 + YMep3 + YMep4
                XX6 = XX5 + RongCCotXDau : YY6 = YY5
                XX7 = XX6 : YY7 = YY4
                XX8 = ToaDo - MepTraiDenTimx : YY8 = YY4
                XX9 = XX8 : YY9 = YY5
                XX10 = ToaDo - MepTraiDenTimx + RongCCotx : YY10 = YY5
                XX11 = XX10 : YY11 = YY4
                XX12 = XX11 : YY12 = YY3
                XX13 = DemCC + MepPhai : YY13 = YY2
                XX14 = XX13 : YY14 = YY1

                ' Assigning the Double to an Integer rounds to the nearest whole unit, with ties
                ' to even. The axis line can therefore sit up to half a unit off ToaDo, while the
                ' pedestal and dimensions use the unrounded value.
                Dim ToaDoInt As Integer = DanhSachListView(n).ToaDo
                mdl_ve.AddlineNetDut1(pt.X + ToaDoInt, pt.Y + z1, pt.X + ToaDoInt, pt.Y + Z2, LA_TRUC, 30)

                ' The pedestal block starts at the rib top (YY4), with its left face at ToaDo -
                ' MepTraiDenTimX.
                cmd_Khoi3D.HinhHopChuNhat(pt.X + XX8, pt.Y + YY8, "", LA_BT, RongCCotY, RongCCotx, CaoCCot, "MD", Khoi3dCoCot, 1, SLCK * 1, TenCK, SLCK)
#End Region

                ' --- PHẦN MỚI: GỌI VẼ CỌC GỐI CHO CỘT NÀY ---
                Dim TenCC As String = TenCK & "_CC" & DanhSachListView(n).STT.ToString()
                ' The pedestal record is matched by name, TenCK & "_CC" & STT. When no record
                ' matches, FirstOrDefault gives Nothing and that entry gets no pedestal
                ' reinforcement.
                Dim CocGoi As TrucHelper.CoCot = Co_Cot_Cua(TenCK, mong).FirstOrDefault(Function(x) x.Ten_CC = TenCC)
                If CocGoi IsNot Nothing Then
                    Ve_MD_Thep_CC(pt.X + XX8, pt.Y, CocGoi.Xcc, CocGoi.Ycc, CocGoi.DK_fa1, CocGoi.SL_fa1 + CocGoi.SL_fa2 * 2, CocGoi.SL_fa3 * 2, CocGoi.DK_dai, CocGoi.A_dai, YMep4, YMep1 + YMep2 + YMep3, bv_thep, CocGoi.Ten_CC, SLCK * CocGoi.SL_CC, False, MBNew.NoiSoLeCC, MepTrai, MepPhai)
                    ' This second view is lifted above the pedestal top by the anchorage length
                    ' Neo_thep_MD() * DK_fa1, rounded and doubled when NoiSoLeCC is 1, plus two
                    ' dimension spacings. For example, a factor of 30 with DK_fa1=20 gives 600, or
                    ' 1200 when staggered.
                    Ve_MB_Thep_CC(pt.X + XX8, pt.Y + YMep1 + YMep2 + YMep3 + YMep4 + (If(MBNew.NoiSoLeCC = 1, 2, 1) * Math.Round(Neo_thep_MD() * CocGoi.DK_fa1, 0)) + 2 * kc2dim, CocGoi.Xcc, CocGoi.Ycc, CocGoi.DK_fa1, CocGoi.SL_fa1 + CocGoi.SL_fa2 * 2, CocGoi.SL_fa3 * 2, CocGoi.DK_dai, CocGoi.A_dai, YMep4, YMep1 + YMep2 + YMep3, bv_thep, CocGoi.Ten_CC, SLCK * CocGoi.SL_CC, False, MBNew.NoiSoLeCC)
                End If
                ' ---------------------------------------


                ' Thêm dim
                If n < DanhSachListView.Count - 1 Then

                    Dim RongCCotx1 = DanhSachListView(n + 1).RongCCotX
                    Dim MepTraiDenTimx1 = DanhSachListView(n + 1).MepTraiDenTimX
                    Dim ToaDo1 = DanhSachListView(n + 1).ToaDo
                    ChenTrucX(ToaDo, z1 - 3 * kc2dim, STT, caochu_MD, LA_TEXT, pt.X, pt.Y)
                    AddDimSXC(ToaDo, z1 - kc2dim, ToaDo1, z1 - kc2dim, 0, z1 - 2 * kc2dim, 0, pt.X, pt.Y, 0)
                    ' Zero-length dimensions are skipped when a pedestal face lies exactly on the
                    ' axis.
                    If Math.Abs(XX9 - ToaDo) > 0 Then AddDimSXC(XX9, Z2, ToaDo, Z2, 0, Z2 + kc2dim, 0, pt.X, pt.Y, 0)
                    If Math.Abs(XX10 - ToaDo) > 0 Then AddDimSXC(ToaDo, Z2, XX10, Z2, 0, Z2 + kc2dim, 0, pt.X, pt.Y, 0)

                    AddDimSXC(XX9, Z2, XX10, Z2, 0, Z2 + 2 * kc2dim, 0, pt.X, pt.Y, 0)

                    KyHieuFaR1((XX8 + ToaDo1) / 2, YY4 - bv_thep_mong, 300, 50, If(TietKiem3 = 1, 2, sl3) & "%%c" & Fi3, s3, pt.X, pt.Y)
                    KyHieuFaR1((XX8 + ToaDo1) / 2, YY1 + 2 * CDay + bv_thep_mong, -300, 50, If(TietKiem4 = 1, 2, sl4) & "%%c" & Fi4, s4, pt.X, pt.Y)
                    Dim LD As Double
#Region "Vẽ đai và nhánh"
                    If Kieu_bo_tri_dai = 1 Then '' Hien thi dang don
                        Dim L1d = ToaDo - MepTraiDenTimx + RongCCotx
                        Dim L2d = DanhSachListView(n + 1).ToaDo - DanhSachListView(n + 1).MepTraiDenTimX
                        ' LD is the clear gap between pedestal faces less cover on both sides. For
                        ' example, faces at 400 and 4400 with cover 50 give 3900. With aDai=200
                        ' that makes ngBang=21 and a spacing of 3900/20 = 195, so the end
                        ' stirrups sit on the cover lines.
                        LD = L2d - L1d - 2 * bv_thep_mong
                        ' A non-positive gap gives a count of 0, so the loop runs no times and no
                        ' stirrups are drawn for that span.
                        Dim ngBang = If(LD > 0, Math.Ceiling(LD / aDai) + 1, 0)
                        sCD += ngBang
                        Dim khoangCach = LD / (ngBang - 1)
                        For i1 As Integer = 0 To ngBang - 1
                            Dim VTdai = i1 * khoangCach
                            ' Each stirrup is drawn at an offset VTdai from the first one, which
                            ' sits one cover inside the right face of pedestal n (XX11).
                            AddTH14DaiY(pt.X + VTdai, pt.Y, XX11 + bv_thep_mong, YY1 + bv_thep_mong + 2 * CDay, BD - 2 * bv_thep_mong, HD - 2 * bv_thep_mong - 2 * CDay, TenCK, SLCK, s78, FiDai, 1, "MIVELIA.MBD.TCT.MD")
                        Next
                        KyHieuFaL(XX11 + bv_thep_mong, (YY1 + YY4) * 3 / 4, 0, 50, "%%c" & FiDai & ky_hieu_rai_thep_MD() & aDai, s78, pt.X, pt.Y, -1)

                    Else
                        Dim L1d = ToaDo - MepTraiDenTimx + RongCCotx
                        Dim L2d = DanhSachListView(n + 1).ToaDo - DanhSachListView(n + 1).MepTraiDenTimX
                        LD = L2d - L1d - 2 * bv_thep_mong
                        ' Here only selected stirrups are drawn. These are the three at each end
                        ' plus one or three in the middle, while sCD still counts all ngBang.
                        ' Example: LD=3900 and aDai=200 give 20 positions spaced 3900/19. Indices
                        ' 0–2, 17–19 and 9–11 are drawn.
                        Dim ngBang = Math.Ceiling(LD / aDai)
                        ' The floor of 7 keeps the end groups and the middle stirrup from
                        ' overlapping past the list. With 7 positions every index from 0 to 6 is
                        ' drawn.
                        If ngBang < 7 Then ngBang = 7
                        sCD += ngBang
                        Dim khoangCach = LD / (ngBang - 1)
                        Dim vitriList As New List(Of Integer) ' bắt đầu bằng chữ L nhỏ
                        For i1 As Integer = 0 To 2
                            vitriList.Add(i1)
                        Next
                        For i1 As Double = ngBang - 3 To ngBang - 1
                            If Not vitriList.Contains(CInt(i1)) Then
                                vitriList.Add(CInt(i1))
                            End If
                        Next
                        ' Thêm vị trí còn thiếu theo yêu cầu
                        If ngBang >= 9 Then
                            ' With 9 or more positions the middle group is half the count, plus
                            ' one on each side. Integer division puts it at 10 for a count of 20
                            ' or 21.
                            Dim gNgBang As Integer = CInt(Math.Round(ngBang) \ 2)
                            vitriList.AddRange(New Integer() {gNgBang - 1, gNgBang, gNgBang + 1})
                        ElseIf ngBang >= 7 Then

                            Dim gNgBang As Integer = CInt(Math.Round(ngBang) \ 2)
                            vitriList.Add(gNgBang)

                        End If

                        ' Distinct removes indices shared by the end groups at small counts, so no
                        ' stirrup is drawn twice.
                        Dim gvitriList As List(Of Integer) = vitriList.Distinct().OrderBy(Function(x) x).ToList()


                        For Each i1 In gvitriList
                            Dim VTdai = i1 * khoangCach
                            AddTH14DaiY(pt.X + VTdai, pt.Y, XX11 + bv_thep_mong, YY1 + bv_thep_mong + 2 * CDay, BD - 2 * bv_thep_mong, HD - 2 * bv_thep_mong - 2 * CDay, TenCK, SLCK, s78, FiDai, 1, "MIVELIA.MBD.TCT.MD")
                        Next
                        KyHieuFaL(L1d + bv_thep_mong + LD / 2, (YY1 + YY4) * 3 / 4, 0, 50, "%%c" & FiDai & ky_hieu_rai_thep_MD() & aDai, s78, pt.X, pt.Y, -1)

                    End If

#End Region
                    If Nhom78 > 0 Then Add_TH3_MC_Ar(pt.X, pt.Y, XX11 + bv_thep_mong, (YY1 + YY4) / 2 + CDay, BD - 2 * bv_thep_mong, LD, a8, TenCK, SLCK, s8, Fi8, 1)
                    ' sCDcc is recomputed for every gap regardless of Nhom78. The value from the
                    ' last gap is the one passed to Ve_MongBang_MCN.
                    sCDcc = Lay_Vi_Tri_Thep_tron(pt.X, pt.Y, XX11 + bv_thep_mong, (YY1 + YY4) / 2, LD, a8)
                    If Nhom78 > 0 Then KyHieuFaL(XX11 + bv_thep_mong + 2 * sCDcc, (YY1 + YY4) / 2 + CDay, 150, 50, "%%c" & Fi8 & ky_hieu_rai_thep_MD() & a8, s8, pt.X, pt.Y, -1)
                    If Nhom78 > 0 Then KyHieuFaL1(XX11 + bv_thep_mong + 1.5 * sCDcc, (YY1 + YY4) / 2, -150, 50, sl7 & "%%c" & Fi7, s7, pt.X, pt.Y)

                End If

            Next


            ' Vẽ Dim móng
#Region "Dim mong tổng"

            ' The overall dimension runs from the first entry's L to DemCC. The overhang
            ' dimensions on either side are added only when an overhang is positive.
            AddDimSXC(L1, z1 - kc2dim, DemCC, z1 - kc2dim, 0, z1 - 3 * kc2dim, 0, pt.X, pt.Y, 0)
            If MepTrai > 0 Then AddDimSXC(XX1, z1 - kc2dim, 0, z1 - kc2dim, 0, z1 - 2 * kc2dim, 0, pt.X, pt.Y, 0)
            If MepPhai > 0 Then AddDimSXC(DemCC, z1 - kc2dim, XX13, z1 - kc2dim, 0, z1 - 2 * kc2dim, 0, pt.X, pt.Y, 0)

            ' XX9 and XX10 here are the last entry's pedestal faces, left over from the loop.
            If Math.Abs(XX9 - DemCC) > 0 Then AddDimSXC(XX9, Z2, DemCC, Z2, 0, Z2 + kc2dim, 0, pt.X, pt.Y, 0)
            If Math.Abs(XX10 - DemCC) > 0 Then AddDimSXC(DemCC, Z2, XX10, Z2, 0, Z2 + kc2dim, 0, pt.X, pt.Y, 0)
            AddDimSXC(XX9, Z2, XX10, Z2, 0, Z2 + 2 * kc2dim, 0, pt.X, pt.Y, 0)

            AddDimSXC(XX1 - kc2dim, -L_DayMong, XX1 - kc2dim, YY1, XX1 - 2 * kc2dim, 0, 90, pt.X, pt.Y, 0)
            AddDimSXC(XX1 - kc2dim, YY1, XX1 - kc2dim, YY2, XX1 - 2 * kc2dim, 0, 90, pt.X, pt.Y, 0)
            AddDimSXC(XX1 - kc2dim, YY2, XX1 - kc2dim, YY3, XX1 - 2 * kc2dim, 0, 90, pt.X, pt.Y, 0)
            AddDimSXC(XX1 - kc2dim, YY3, XX1 - kc2dim, YY4, XX1 - 2 * kc2dim, 0, 90, pt.X, pt.Y, 0)
            AddDimSXC(XX1 - kc2dim, YY4, XX1 - kc2dim, YY5, XX1 - 2 * kc2dim, 0, 90, pt.X, pt.Y, 0)
            AddDimSXC(XX1 - kc2dim, YY1, XX1 - kc2dim, YY4, XX1 - 3 * kc2dim, 0, 90, pt.X, pt.Y, 0)

            AddDimSXC(XX14 + kc2dim, -L_DayMong, XX14 + kc2dim, YY1, XX14 + 2 * kc2dim, 0, 90, pt.X, pt.Y, 0)
            AddDimSXC(XX14 + kc2dim, YY1, XX14 + kc2dim, YY2, XX14 + 2 * kc2dim, 0, 90, pt.X, pt.Y, 0)
            AddDimSXC(XX14 + kc2dim, YY2, XX14 + kc2dim, YY3, XX14 + 2 * kc2dim, 0, 90, pt.X, pt.Y, 0)
            AddDimSXC(XX14 + kc2dim, YY3, XX14 + kc2dim, YY4, XX14 + 2 * kc2dim, 0, 90, pt.X, pt.Y, 0)
            AddDimSXC(XX14 + kc2dim, YY4, XX14 + kc2dim, YY5, XX14 + 2 * kc2dim, 0, 90, pt.X, pt.Y, 0)
            AddDimSXC(XX14 + kc2dim, YY1, XX14 + kc2dim, YY4, XX14 + 3 * kc2dim, 0, 90, pt.X, pt.Y, 0)

            ChenCD_R(XX14 + 3 * kc2dim, YY10, CDCC, pt.X, pt.Y)
            ' The marker's Y position is shifted from the pedestal top by the difference between
            ' the absolute values of CDTN and CDCC.
            cls_mongDonNew.Ve_Dat_R(XX14 + 3 * kc2dim, YY10 - Math.Abs(CDTN) + Math.Abs(CDCC), CDTN, 0, pt.X, pt.Y)
            ChenCD_R(XX14 + 3 * kc2dim, YY14, CDM, pt.X, pt.Y)

            ChenTrucX(DemCC, z1 - 3 * kc2dim, STT2, caochu_MD, LA_TEXT, pt.X, pt.Y)
#End Region

#End Region
#Region "Vẽ thép và cốp pha"

            ' When the bars run the full footing length, the rib ends are moved to the outline
            ' corners. Otherwise XX4 is the first pedestal's left face and XX11 the last entry's
            ' right face, and they bound bars 3 to 8.
            If DamBangMep = 1 Then ' đâm vào hết chiều móng
                XX4 = XX1
                XX11 = XX14
            End If

            ' Bar lengths lose cover plus CDay at both ends. Example: XX1=-500, XX14=6500, cover
            ' 50 gives 7000 - 120 = 6880.
            Dim L_ThepDay As Double = XX14 - XX1 - 2 * (bv_thep_mong + CDay)
            Dim L_ThepDoc As Double = XX11 - XX4 - 2 * (bv_thep_mong + CDay)
            ' The count across the width is ceil((B - 2·cover)/a2) + 1. Example: B=2000, cover 50
            ' and a2=200 give ceil(9.5) + 1 = 11.
            Dim SL_Thep2 As Double = Math.Ceiling((B - 2 * bv_thep_mong) / a2) + 1

            VeThepBangDuoi(pt.X, pt.Y, XX1, XX14, YY1, H1 - 2 * bv_thep_mong, Fi2, SL_Thep2, s2, TenCK, SLCK, If(Moc_thep_de = 1, 1, 0))
            ' Loai_DamLatNguoc=1 shifts this bar line up by CDay, and any other value shifts it
            ' down.
            Add_TH9_TH2_MC_Ar(pt.X, pt.Y, XX1 + bv_thep_mong + CDay, YY1 + bv_thep_mong + If(Loai_DamLatNguoc = 1, CDay, -CDay), B - 2 * bv_thep_mong, H1 - 2 * bv_thep_mong, L_ThepDay, a1, TenCK, SLCK, s1, Fi1, 1, If(Moc_thep_de = 1, 1, 0))
            VeThep3_MongBang(TietKiem3, pt.X, pt.Y, XX4, XX11, YY4, HD, Fi3, sl3, s3, TenCK, SLCK, Loai_DamLatNguoc, DanhSachListView, BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
            VeThep4_MongBang(TietKiem4, pt.X, pt.Y, XX4, XX11, YY1, HD, Fi4, sl4, s4, TenCK, SLCK, CDay, Loai_DamLatNguoc, DanhSachListView, BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
            If Nhom5 > 0 Then
                VeThep5_MongBang(TietKiem5, pt.X, pt.Y, XX4, XX11, YY4 - bv_thep_mong, HD, Fi5, sl5, s5, TenCK, SLCK, Loai_DamLatNguoc, DanhSachListView, BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
            End If
            If Nhom6 > 0 Then
                VeThep6_MongBang(TietKiem6, pt.X, pt.Y, XX4, XX11, YY1 + bv_thep_mong, HD, Fi6, sl6, s6, TenCK, SLCK, CDay, Loai_DamLatNguoc, DanhSachListView, BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
            End If
            If Nhom78 > 0 Then
                VeThepBangDuoi(pt.X, pt.Y, XX4, XX11, (YY1 + YY4) / 2 - bv_thep_mong, 0, Fi7, sl7, s7, TenCK, SLCK, False)
            End If

            ' kcd1 is used only as a step to place the labels, at 5 and 6.5 steps in from each
            ' end, so the labels for the two bar sets do not overlap.
            Dim kcd1 As Double = Lay_Vi_Tri_Thep_tron(pt.X, pt.Y, XX1 + bv_thep_mong + CDay, YY1, L_ThepDay, a1)

            KyHieuFaL(XX1 + bv_thep_mong + CDay + 5 * kcd1, YY1 + bv_thep_mong + If(Loai_DamLatNguoc = 1, CDay, -CDay), -300, 50, "%%c" & Fi1 & ky_hieu_rai_thep_MD() & a1, s1, pt.X, pt.Y, -1)
            KyHieuFaR(XX1 + bv_thep_mong + CDay + 6.5 * kcd1, YY1 + bv_thep_mong, -300, 50, "%%c" & Fi2 & ky_hieu_rai_thep_MD() & a2, s2, pt.X, pt.Y, -1)

            KyHieuFaR(XX14 - bv_thep_mong - CDay - 5 * kcd1, YY1 + bv_thep_mong + If(Loai_DamLatNguoc = 1, CDay, -CDay), -300, 50, "%%c" & Fi1 & ky_hieu_rai_thep_MD() & a1, s1, pt.X, pt.Y, -1)
            KyHieuFaL(XX14 - bv_thep_mong - CDay - 6.5 * kcd1, YY1 + bv_thep_mong, -300, 50, "%%c" & Fi2 & ky_hieu_rai_thep_MD() & a2, s2, pt.X, pt.Y, -1)

            ' %%u is the AutoCAD underline code. The length is DemCC in metres rounded to three
            ' decimals, so 12345 prints as 12.345.
            AddTextSXC(DemCC / 2 - 1000, z1 - 5 * kc2dim, "%%uMẶT CẮT DỌC MÓNG " & TenCK & " (SL: " & SLCK & ")L= " & Math.Round(DemCC / 1000, 3) & " m", caochu_MD + 30, LA_TEXT, 0.7, 0, pt.X, pt.Y, False)
#End Region
            ' The cross-section routine receives the total stirrup count sCD and the last gap's
            ' sCDcc, both produced by the loop above.
            Ve_MongBang_MCN(TenCK, SLCK, MepTrai, MepPhai, LoaiMCD, DamBangMep, B, B1, H1, H2, HD, BD, CDCC, CDTN, CDM, Xcc, X1cc, Ycc, HCC, Fi1, a1, Fi2, a2, sl3, Fi3, sl4, Fi4, sl5, Fi5, sl6, Fi6, sl7, Fi7, Fi8, a8, FiDai, aDai, Nhom5, Nhom6, Nhom78, DaiKep, TietKiem3, TietKiem4, TietKiem5, TietKiem6, LoaiMCN, Loai_DamLatNguoc, BoSungGoi, BoSungNhip, Moc_thep_de, Kieu_bo_tri_dai, DanhSachListView, pt, sCD, sCDcc)

        End Using
    End Sub

End Class
