' Builds the reinforcement schedule of one member, named TenCK and repeated SLCK times, and draws
' its bar groups along the way. Under a document lock and a transaction it derives outline
' coordinates from the section parameters and the ordered DanhSachInfo entries. It passes those
' coordinates to the column and group drawing routines, then appends one Mat_Bang_Dam.SteelInfor
' per bar mark to a list. The geometry locals must be computed before both the drawing calls and
' the schedule entries, because both read them. After the locks are released, every entry goes
' through Hieu_Chinh_Chieu_Dai and the list is returned on a new CauKienInfor.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors


Partial Public Class Ve_Mong_bang_CAD


    ''' <summary>
    ''' DanhSachListView must hold at least one entry, because index 0 and Count - 1 are read
    ''' directly below; its order decides which span and support pieces are produced and which
    ''' numeric suffix each piece mark gets. The flag parameters are tested only with &gt; 0 or = 0,
    ''' so a negative value falls into a Case Else branch. BoSungGoi and BoSungNhip divide span
    ''' lengths, and a zero there gives an infinite Double offset instead of an exception. mong is
    ''' only forwarded to Co_Cot_Cua, where it helps select the column entries.
    ''' </summary>
    Function Thong_Ke_Thep(TenCK As String, SLCK As Double,
                       MepTrai As Double, MepPhai As Double,
                       LoaiMCD As Double,
                       DamBangMep As Double,
                       B As Double, B1 As Double,
                       H1 As Double, H2 As Double, HD As Double, BD As Double,
                       CDCC As Double, CDTN As Double, CDM As Double,
                       Xcc As Double, X1cc As Double, Ycc As Double, HCC As Double,
                       Fi1 As Double, a1 As Double, Fi2 As Double, a2 As Double,
                       sl3 As Double, Fi3 As Double, sl4 As Double, Fi4 As Double,
                       sl5 As Double, Fi5 As Double, sl6 As Double, Fi6 As Double,
                       sl7 As Double, Fi7 As Double, Fi8 As Double, a8 As Double,
                       FiDai As Double, aDai As Double,
                       Nhom5 As Double, Nhom6 As Double, Nhom78 As Double,
                       DaiKep As Double, TietKiem3 As Double, TietKiem4 As Double, TietKiem5 As Double, TietKiem6 As Double,
                       LoaiMCN As Double, Loai_DamLatNguoc As Double, BoSungGoi As Double, BoSungNhip As Double,
                       Moc_thep_de As Double, Kieu_bo_tri_dai As Double,
                       DanhSachListView As List(Of DanhSachInfo), pt As Point3d, NoiThepSoLe As Double, Optional mong As TrucHelper.MongBangNew = Nothing) As Mat_Bang_Dam.CauKienInfor


        ' The result carries the member name and repeat count from the start, but its Steels list
        ' is attached only at the very end, after every entry has been added and adjusted.
        Dim tk As New Mat_Bang_Dam.CauKienInfor With {
            .TenCK = TenCK,
            .SoluongCK = SLCK
        }

        ' Entries are appended in a fixed sequence: bar 1, bar 2, group 3, group 4, member
        ' stirrups, groups 5 and 6 when enabled, groups 7 and 8 when enabled, then main bars and
        ' ties for each column entry. That sequence is the order of the returned schedule.
        Dim Steels As New List(Of Mat_Bang_Dam.SteelInfor)

        ' The lock on EDs.DOC is held for the whole transaction, and the drawing routines called
        ' below run inside it. The lock is released only after the schedule is complete.
        Using AcLckDoc As DocumentLock = EDs.DOC.LockDocument()



            Dim tr_mong As Decimal = 0.00000616537558266997D

            ' The drawing calls below run while this transaction on the working database is open.
            Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

                Dim BlockRefList As New List(Of BlockReference)

                ' These marks start at zero. The values they hold after DanhSoHieuThep are the SH
                ' values written into the schedule and passed to the drawing routines.
                Dim SH_Thep1g1 As Integer, SH_Thep1g2 As Integer, SH_Thep1g3 As Integer, SH_Thep1g4 As Integer,
                SH_ThepDai As Integer, SH_Thepd3d5 As Integer, SH_Thepd4d6 As Integer, SH_Thep78 As Integer, SH_Thep8 As Integer

                ' The three group flags go in together with all nine mark variables, so marks can
                ' depend on which optional groups exist.
                DanhSoHieuThep(Nhom5, Nhom6, Nhom78, SH_Thep1g1, SH_Thep1g2, SH_Thep1g3, SH_Thep1g4,
                               SH_ThepDai, SH_Thepd3d5, SH_Thepd4d6, SH_Thep78, SH_Thep8)

                For Each eLst As DanhSachInfo In DanhSachListView
                Next

                ' DauTruc and CuoiTruc supply the end entries whose MepTraiDenTimX and RongCCotX
                ' set the end overhangs below. Lphu is the summed span value from TongLphu.
                Dim DauTruc As DanhSachInfo = TrucHelper.DauTruc(DanhSachListView)
                Dim CuoiTruc As DanhSachInfo = TrucHelper.MaxToaDo(DanhSachListView)
                Dim Lphu As Double = TrucHelper.TongLphu(DanhSachListView)

                Dim dix1 As Double, dix2 As Double, dix3 As Double

                ' dix1 + dix2 + dix3 equals B in all three branches. For the first, 0 + BD + (B -
                ' BD); for the second, (B - BD) + BD + 0; for the third, (B1 - BD/2) + BD + (B -
                ' B1 - BD/2). For example, B = 1200, B1 = 600 and BD = 300 give 450 + 300 + 450 =
                ' 1200. The bar-1 length is therefore B minus two covers whichever branch runs.
                If LoaiMCN = 2 OrElse B1 = 0 Then 'Tuong mat ngoai bang mat cot ben Trai

                    dix1 = 0
                    dix2 = BD
                    dix3 = B - BD

                ElseIf LoaiMCN = 3 OrElse B1 = B Then 'Tuong mat ngoai bang mat cot ben Phai

                    dix1 = (B - BD)
                    dix2 = BD
                    dix3 = 0
                Else

                    dix1 = B1 - BD / 2
                    dix2 = BD
                    dix3 = B - B1 - BD / 2

                End If

                Dim ML5MT5, ML5MD5, ML6MT6, ML78M7, ML1gMT1g, ML1gMD1g, ML2gMT2g As Double

                ' Both branches give the same three-part sum, MepTrai + TongLphu + MepPhai. In the
                ' second branch the DauTruc and CuoiTruc terms cancel out. Bar 2 therefore has the
                ' same length with or without DamBangMep; for example, 500 + 6000 + 500 = 7000
                ' before the covers are removed.
                If DamBangMep = 1 Then

                    ML1gMT1g = 0
                    ML1gMD1g = MepTrai + TrucHelper.TongLphu(DanhSachListView) + MepPhai
                    ML2gMT2g = 0

                Else

                    ML1gMT1g = MepTrai - DauTruc.MepTraiDenTimX
                    ML1gMD1g = TrucHelper.TongLphu(DanhSachListView) + DauTruc.MepTraiDenTimX + CuoiTruc.RongCCotX - CuoiTruc.MepTraiDenTimX
                    ML2gMT2g = MepPhai - CuoiTruc.RongCCotX + CuoiTruc.MepTraiDenTimX

                End If

                ' The first three heights add up to HD, so y3 below equals HD. ML78M7 is the
                ' column stub height HCC, stacked above HD.
                ML5MT5 = H1
                ML5MD5 = H2
                ML6MT6 = HD - H1 - H2
                ML78M7 = HCC

                Dim stt1 As String = DauTruc.STT
                Dim stt2 As String = CuoiTruc.STT

                ' RcX1 and RcX2 come from the first entry only. RcX3 is the total span, and x10
                ' and ML1gGiua measure from it.
                Dim RcX1 As Double = DauTruc.RongCCotX
                Dim RcX2 As Double = DauTruc.MepTraiDenTimX

                Dim RcX3 As Double = TrucHelper.TongLphu(DanhSachListView)
                ' dx1 is an extra inset beside the cover. It is used in the bar-1 and link counts
                ' and is taken twice off HD in the member stirrup height.
                Dim dx1 As Double = 10
                Dim dx2 As Double = 100

                Dim dx51 As Double, dx52 As Double
                If LoaiMCN = 2 Then
                    dx52 = 0
                    dx51 = 100
                ElseIf LoaiMCN = 3 Then
                    dx51 = 0
                    dx52 = 100
                Else
                    dx51 = 100
                    dx52 = 100
                End If

                Dim dx61 As Double, dx62 As Double

                If LoaiMCD = 2 Then
                    dx61 = 100
                    dx62 = 0
                ElseIf LoaiMCD = 3 Then
                    dx62 = 100
                    dx61 = 0
                ElseIf LoaiMCD = 4 Then
                    dx62 = 0
                    dx61 = 0
                Else
                    dx61 = 100
                    dx62 = 100
                End If

                Dim kc2 As Double = -2 * mdl_setup_sxcad.kc2dim
                Dim HHD As Double = ML5MT5 + ML5MD5 + ML6MT6 + ML78M7 + mdl_setup_sxcad.kc2dim


                ' lstDsInfo is the same list object as DanhSachListView, not a copy.
                Dim lstDsInfo As List(Of DanhSachInfo) = DanhSachListView
                ' SLTN adds up the member stirrups for each gap between consecutive column
                ' entries. It becomes the SL1 of the TH.14 stirrup entry.
                Dim SLTN As Integer = 0

                ' These are declared outside the loop because code after the loop reads them. x8
                ' keeps the value set in the last iteration, which is the right face of the last
                ' column entry.
                Dim x01 As Double, x02 As Double, x3 As Double, y3 As Double, x8 As Double, x11 As Double

                ' Each pass handles one column entry: it draws that entry's column bars when a
                ' matching column is found, and counts the stirrups in the gap to the next entry.
                For i As Integer = 0 To lstDsInfo.Count - 1

                    Dim ZRC_COT As Double = lstDsInfo(i).RongCCotX
                    Dim Zmep As Double = lstDsInfo(i).MepTraiDenTimX
                    Dim Zdepcot As Double = lstDsInfo(i).RongCCotY
                    Dim Zcao As Double = lstDsInfo(i).CaoCCot
                    Dim xtoado As Double = lstDsInfo(i).ToaDo
                    Dim stt As String = lstDsInfo(i).STT

                    ' The origin is the first entry's ToaDo. x01 is the left end of the member
                    ' (-MepTrai), and x02 = 0 is both an x origin and, further down, the bottom
                    ' level passed to group 4.
                    x01 = -MepTrai
                    x02 = 0
                    Dim x1 As Double = x01
                    Dim y1 As Double = ML5MT5
                    ' x3 = -RcX2 is the left face of the first column, measured from the origin.
                    ' With MepTraiDenTimX = 150, x3 = -150.
                    Dim x2 As Double = -RcX2
                    Dim y2 As Double = ML5MT5 + ML5MD5
                    x3 = x2
                    y3 = ML5MT5 + ML5MD5 + ML6MT6
                    Dim x4 As Double = x3
                    Dim y4 As Double = ML5MT5 + ML5MD5 + ML6MT6 + ML78M7
                    Dim x5 As Double = x4 + RcX1
                    Dim y5 As Double = y4
                    Dim x6 As Double = x5
                    Dim y6 As Double = y3

                    ' This is the left face of the current column. With ToaDo = 3000 and
                    ' MepTraiDenTimX = 150 it is 2850, and the column bars are drawn from here.
                    Dim xCotTruoc As Double = xtoado - Zmep
                    Dim yCotTruoc As Double = y3
                    Dim x7 As Double = xCotTruoc
                    Dim y7 As Double = y4

                    ' This is the right face of the current column: 2850 + RongCCotX. With a width
                    ' of 300 it is 3150. In the last iteration it becomes x8.
                    Dim xCotSau As Double = xtoado - Zmep + ZRC_COT
                    Dim yCotSau As Double = y4
                    x8 = xCotSau
                    Dim y8 As Double = y3
                    Dim x9 As Double = x8
                    Dim y9 As Double = y2

                    ' x10 and x11 are the right end of the member: total span plus MepPhai.
                    Dim x10 As Double = RcX3 + MepPhai
                    Dim y10 As Double = y1
                    x11 = x10
                    Dim y11 As Double = x02

                    Dim iToaDo As Integer = CInt(lstDsInfo(i).ToaDo)

                    ' The column name is built as TenCK & "_CC" & STT, for example "M1_CC2". It
                    ' must match Ten_CC exactly, or the column is neither found nor drawn.
                    Dim TenCC As String = TenCK & "_CC" & lstDsInfo(i).STT.ToString

                    ' FirstOrDefault returns Nothing when no column of the member has this name.
                    ' Co_Cot_Cua is called again on every pass.
                    Dim CotSuDung As TrucHelper.CoCot = Co_Cot_Cua(TenCK, mong).FirstOrDefault(Function(eCot) eCot.Ten_CC = TenCC)

                    ' Entries without a matching column still take part in the stirrup count
                    ' below; only the column drawing is skipped.
                    If Not CotSuDung Is Nothing Then

                        ' The side view is drawn at the column's left face. Its bar counts are
                        ' SL_fa1 + 2*SL_fa2 and 2*SL_fa3, and the quantity shown is SLCK * SL_CC.
                        Ve_MD_Thep_CC(pt.X + xCotTruoc, pt.Y, CotSuDung.Xcc, CotSuDung.Ycc, CotSuDung.DK_fa1, CotSuDung.SL_fa1 + (CotSuDung.SL_fa2 * 2), (CotSuDung.SL_fa3 * 2), CotSuDung.DK_dai, CotSuDung.A_dai,
                                          ML78M7, ML5MT5 + ML5MD5 + ML6MT6, mdl_setup_sxcad.bv_thep_mong, CotSuDung.Ten_CC, SLCK * CotSuDung.SL_CC, False, mdl_MongBangNew.MBNew.NoiSoLeCC,
                                          MepTrai, MepPhai) 'mat ben trai

                        ' The plan view is placed above the side view. The vertical offset is the
                        ' total height, plus the anchorage length Neo_thep_MD * DK_fa1 rounded to
                        ' whole units (counted twice when NoiSoLeCC = 1), plus two kc2dim gaps.
                        ' With Neo_thep_MD = 30 and DK_fa1 = 20 the anchorage is 600, or 1200 when
                        ' it is doubled.
                        Ve_MB_Thep_CC(pt.X + xCotTruoc, pt.Y + ML5MT5 + ML5MD5 + ML6MT6 + ML78M7 + (If(mdl_MongBangNew.MBNew.NoiSoLeCC = 1, 2, 1) * Math.Round(mdl_setup_sxcad.Neo_thep_MD * CotSuDung.DK_fa1, 0)) + (2 * mdl_setup_sxcad.kc2dim),
                                      CotSuDung.Xcc, CotSuDung.Ycc, CotSuDung.DK_fa1, CotSuDung.SL_fa1 + (CotSuDung.SL_fa2 * 2), (CotSuDung.SL_fa3 * 2), CotSuDung.DK_dai, CotSuDung.A_dai,
                                              ML78M7, ML5MT5 + ML5MD5 + ML6MT6, mdl_setup_sxcad.bv_thep_mong, CotSuDung.Ten_CC, SLCK * CotSuDung.SL_CC, False, mdl_MongBangNew.MBNew.NoiSoLeCC) 'mat ben tren

                    End If


                    ' The last entry has no following gap, so only Count - 1 gaps are counted. A
                    ' single entry gives SLTN = 0.
                    If i < lstDsInfo.Count - 1 Then

                        Dim ZRC_COTtiep As Double = lstDsInfo(i + 1).RongCCotX
                        Dim ZmepTiep As Double = lstDsInfo(i + 1).MepTraiDenTimX
                        Dim xtoadotiep As Double = lstDsInfo(i + 1).ToaDo

                        ' The stirrup run is the clear gap from this column's right face to the
                        ' next column's left face, less two covers. Example: right face 3150, next
                        ' left face 5850, cover 50 gives 2600; with aDai = 200 the count is 13.
                        ' aDai must be nonzero, because an infinite quotient cannot be added into
                        ' the Integer SLTN.
                        Dim L_Lui As Double = xtoado - Zmep + ZRC_COT
                        Dim BuocCotXa As Double = (lstDsInfo(i + 1).ToaDo - lstDsInfo(i + 1).MepTraiDenTimX)
                        Dim BuocThep As Double = BuocCotXa - L_Lui - (2 * mdl_setup_sxcad.bv_thep_mong)

                        Dim sLuong As Double = Math.Ceiling(BuocThep / aDai)


                        SLTN = SLTN + sLuong


                    End If

                Next

                'vẽ thép ở bảng hộp
                If DamBangMep = 1 Then

                    x3 = x01
                    x8 = x11

                End If

                ' This is the count along the member length. Example: x01 = -500, x11 = 6500,
                ' cover 50, dx1 = 10 gives 7000 - 120 = 6880; 6880 / 200 = 34.4, which rounds up
                ' to 35, plus 1 gives 36. Adding 1 puts a bar at each end of the run.
                Dim SLThep1g1 As Integer = Math.Ceiling((x11 - x01 - (2 * (mdl_setup_sxcad.bv_thep_mong + dx1))) / a1) + 1
                ' This is the count across the width B. Example: (1200 - 100) / 200 = 5.5, which
                ' rounds up to 6, plus 1 gives 7.
                Dim SLThep1g2 As Double = Math.Ceiling((B - (2 * mdl_setup_sxcad.bv_thep_mong)) / a2) + 1
                ' This count runs between x3 and x8 at spacing a8. It is used only for the group 8
                ' links entry at the end.
                Dim SLThep1g5 As Integer = Math.Ceiling((x8 - x3 - (2 * (mdl_setup_sxcad.bv_thep_mong + dx1))) / a8) + 1

                ' Group 3 is drawn at level y3, which is the top (HD); group 4 is drawn at level
                ' x02, which is 0. Groups 5 and 6 sit one cover inside those levels, and group 7
                ' sits at mid-height less a cover. All of them run from x3 to x8.
                VeThep3_MongBang(TietKiem3,
                                 pt.X, pt.Y,
                                 x3, x8, y3,
                                 HD, Fi3, sl3,
                                 SH_Thep1g3, TenCK, SLCK,
                                 Loai_DamLatNguoc,
                                 DanhSachListView,
                                 BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)


                VeThep4_MongBang(TietKiem4,
                                 pt.X, pt.Y,
                                 x3, x8, x02,
                                 HD, Fi4, sl4,
                                 SH_Thep1g4, TenCK, SLCK, dx1, Loai_DamLatNguoc,
                                 DanhSachListView,
                                 BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)

                If Nhom5 > 0 Then

                    VeThep5_MongBang(TietKiem5,
                                     pt.X, pt.Y,
                                     x3, x8, (y3 - mdl_setup_sxcad.bv_thep_mong),
                                     HD, Fi5, sl5,
                                     SH_Thepd3d5, TenCK, SLCK,
                                     Loai_DamLatNguoc,
                                     DanhSachListView, BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
                End If


                If Nhom6 > 0 Then

                    VeThep6_MongBang(TietKiem6,
                                         pt.X, pt.Y,
                                         x3, x8, (x02 + mdl_setup_sxcad.bv_thep_mong),
                                         HD, Fi6, sl6,
                                         SH_Thepd4d6, TenCK, SLCK, dx1,
                                         Loai_DamLatNguoc,
                                         DanhSachListView, BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)

                End If

                If Nhom78 > 0 Then

                    VeThepBangDuoi(pt.X, pt.Y,
                                   x3, x8, ((x02 + y3) / 2 - mdl_setup_sxcad.bv_thep_mong), 0, Fi7, sl7, SH_Thep78, TenCK, SLCK, False)

                End If

                'Thống kê thép
                If Moc_thep_de > 0 Then

                    Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                .Block = "TH.9",
                                .SH = SH_Thep1g1,
                                .L2 = Math.Round((dix1 + dix2 + dix3) - (2 * mdl_setup_sxcad.bv_thep_mong), 0),
                                .L1 = Math.Round(H1 - (2 * mdl_setup_sxcad.bv_thep_mong), 0),
                                .L3 = Math.Round(H1 - (2 * mdl_setup_sxcad.bv_thep_mong), 0),
                                .DK = Fi1,
                                .SL1 = SLThep1g1,
                                .SLA = SLCK * SLThep1g1,
                                .DAI = Math.Round(((dix1 + dix2 + dix3) - (2 * mdl_setup_sxcad.bv_thep_mong)) + (2 * (H1 - (2 * mdl_setup_sxcad.bv_thep_mong))), 2),
                                .TongChieuDai = Math.Round((((dix1 + dix2 + dix3) - (2 * mdl_setup_sxcad.bv_thep_mong)) + (2 * (H1 - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK, 2),
                                .TrongLuong = Math.Round((((dix1 + dix2 + dix3) - (2 * mdl_setup_sxcad.bv_thep_mong)) + (2 * (H1 - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi1 ^ 2), 2),
                                .TL = Math.Round((((dix1 + dix2 + dix3) - (2 * mdl_setup_sxcad.bv_thep_mong)) + (2 * (H1 - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi1 ^ 2), 2)
                               })

                    ' Bar 2 runs along the member. Its L2 is MepTrai + TongLphu + MepPhai less two
                    ' covers, the same for either DamBangMep setting.
                    Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                .Block = "TH.9",
                                .SH = SH_Thep1g2,
                                .L2 = Math.Round((ML1gMT1g + ML1gMD1g + ML2gMT2g) - (2 * mdl_setup_sxcad.bv_thep_mong), 0),
                                .L1 = Math.Round(H1 - (2 * mdl_setup_sxcad.bv_thep_mong), 0),
                                .L3 = Math.Round(H1 - (2 * mdl_setup_sxcad.bv_thep_mong), 0),
                                .DK = Fi2,
                                .SL1 = SLThep1g2,
                                .SLA = SLCK * SLThep1g2,
                                .DAI = Math.Round(((ML1gMT1g + ML1gMD1g + ML2gMT2g) - (2 * mdl_setup_sxcad.bv_thep_mong)) + (2 * (H1 - (2 * mdl_setup_sxcad.bv_thep_mong))), 2),
                                .TongChieuDai = Math.Round((((ML1gMT1g + ML1gMD1g + ML2gMT2g) - (2 * mdl_setup_sxcad.bv_thep_mong)) + (2 * (H1 - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK, 2),
                                .TrongLuong = Math.Round((((ML1gMT1g + ML1gMD1g + ML2gMT2g) - (2 * mdl_setup_sxcad.bv_thep_mong)) + (2 * (H1 - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi2 ^ 2), 2),
                                .TL = Math.Round((((ML1gMT1g + ML1gMD1g + ML2gMT2g) - (2 * mdl_setup_sxcad.bv_thep_mong)) + (2 * (H1 - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi2 ^ 2), 2)
                               })

                Else

                    Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                .Block = "TH.2",
                                .SH = SH_Thep1g1,
                                .L2 = Math.Round((dix1 + dix2 + dix3) - (2 * mdl_setup_sxcad.bv_thep_mong), 0),
                                .DK = Fi1,
                                .SL1 = SLThep1g1,
                                .SLA = SLCK * SLThep1g1,
                                .DAI = Math.Round((dix1 + dix2 + dix3) - (2 * mdl_setup_sxcad.bv_thep_mong), 2),
                                .TongChieuDai = Math.Round(((dix1 + dix2 + dix3) - (2 * mdl_setup_sxcad.bv_thep_mong)) * SLCK, 2),
                                .TrongLuong = Math.Round(((dix1 + dix2 + dix3) - (2 * mdl_setup_sxcad.bv_thep_mong)) * SLCK * tr_mong * (Fi1 ^ 2), 2),
                                .TL = Math.Round(((dix1 + dix2 + dix3) - (2 * mdl_setup_sxcad.bv_thep_mong)) * SLCK * tr_mong * (Fi1 ^ 2), 2)
                               })

                    Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                .Block = "TH.2",
                                .SH = SH_Thep1g2,
                                .L2 = Math.Round((ML1gMT1g + ML1gMD1g + ML2gMT2g) - (2 * mdl_setup_sxcad.bv_thep_mong), 0),
                                .DK = Fi2,
                                .SL1 = SLThep1g2,
                                .SLA = SLCK * SLThep1g2,
                                .DAI = Math.Round((ML1gMT1g + ML1gMD1g + ML2gMT2g) - (2 * mdl_setup_sxcad.bv_thep_mong), 2),
                                .TongChieuDai = Math.Round(((ML1gMT1g + ML1gMD1g + ML2gMT2g) - (2 * mdl_setup_sxcad.bv_thep_mong)) * SLCK, 2),
                                .TrongLuong = Math.Round(((ML1gMT1g + ML1gMD1g + ML2gMT2g) - (2 * mdl_setup_sxcad.bv_thep_mong)) * SLCK * tr_mong * (Fi2 ^ 2), 2),
                                .TL = Math.Round(((ML1gMT1g + ML1gMD1g + ML2gMT2g) - (2 * mdl_setup_sxcad.bv_thep_mong)) * SLCK * tr_mong * (Fi2 ^ 2), 2)
                               })

                End If

                ' ML1gTren is the leg length for groups 3 to 6: HD less two covers, rounded to one
                ' decimal. ML1gDuoi is the distance from the origin back to x3, less a cover.
                ' Example: x3 = -150 and cover 50 give 100.
                Dim ML1gTren As Double = Math.Round(HD - (2 * mdl_setup_sxcad.bv_thep_mong), 1)
                Dim ML1gDuoi As Double = -x3 - mdl_setup_sxcad.bv_thep_mong
                ' ML1gGiua is how far x8 reaches past the total span RcX3, less a cover. It feeds
                ' the right end piece length ML5Phai.
                Dim ML1gGiua As Double = x8 - RcX3 - mdl_setup_sxcad.bv_thep_mong

                ' ML14 is the full group bar length, x8 - x3 less two covers. It is held as
                ' Object, so the arithmetic on it below is resolved at run time. Example: x3 =
                ' -150, x8 = 6150 and cover 50 give 6200.
                Dim ML14 As Object = Math.Round(x8 - x3 - (2 * mdl_setup_sxcad.bv_thep_mong), 1)

                Dim xDau As Double = DanhSachListView(0).ToaDo
                ' With only one entry there is no second span, so LNhip1 is 0 and the left end
                ' piece reaches only to the first ToaDo.
                Dim LNhip1 As Double = If(DanhSachListView.Count > 1, DanhSachListView(1).L, 0)
                ' The left end piece extends one BoSungGoi-th of the first span past the first
                ' ToaDo. Example: LNhip1 = 6000 and BoSungGoi = 4 give 1500; adding ML1gDuoi = 100
                ' and taking off a 50 cover gives ML5Trai = 1550.
                Dim xGoiDau As Double = DanhSachListView(0).ToaDo + 1 / BoSungGoi * LNhip1
                Dim ML5Trai As Object = Math.Round(xGoiDau - xDau + ML1gDuoi - mdl_setup_sxcad.bv_thep_mong, 2)

                Dim iCuoi As Integer = DanhSachListView.Count - 1
                Dim xCuoi As Double = DanhSachListView(iCuoi).ToaDo
                ' This mirrors the left end: the right end piece reaches back one BoSungGoi-th of
                ' the last entry's L from the last ToaDo, then adds ML1gGiua and takes off a
                ' cover.
                Dim xGoiCuoi As Double = xCuoi - 1 / BoSungGoi * DanhSachListView(iCuoi).L
                Dim xBienPhai As Double = xCuoi
                Dim ML5Phai As Object = Math.Round(xBienPhai - xGoiCuoi + ML1gGiua - mdl_setup_sxcad.bv_thep_mong, 1)

                ' Select Case True takes the first case whose condition holds. Only the flag pairs
                ' with both values >= 0 reach the first three cases; anything else, including
                ' negative values, goes to Case Else. Group 3 gets the hooked, continuous layout
                ' (TH.9 with end and support pieces) when Loai_DamLatNguoc = 0, and straight TH.2
                ' with span pieces when it is > 0.
                Select Case True
                    Case TietKiem3 > 0 AndAlso Loai_DamLatNguoc > 0

                        ' Two straight full-length bars are listed first. The other sl3 - 2 bars
                        ' are listed as separate pieces for each span in the loop below.
                        Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.2",
                                    .SH = SH_Thep1g3,
                                    .L2 = ML14,
                                    .DK = Fi3,
                                    .SL1 = 2,
                                    .SLA = SLCK * 2,
                                    .DAI = Math.Round(ML14, 2),
                                    .TongChieuDai = Math.Round(ML14 * SLCK, 2),
                                    .TrongLuong = Math.Round(ML14 * SLCK * tr_mong * (Fi3 ^ 2), 2),
                                    .TL = Math.Round(ML14 * SLCK * tr_mong * (Fi3 ^ 2), 2)
                                   })

                        Dim bd_tu_r As Integer = 1
                        ' Each span piece runs from the left entry's ToaDo + L/BoSungNhip to the
                        ' right entry's ToaDo - L/BoSungNhip, where L is the right entry's L.
                        ' Example: ToaDo 0 and 6000, L = 6000, BoSungNhip = 4 gives 1500 to 4500,
                        ' so 3000. Pieces are marked .1, .2, and so on, one per span.
                        For i2 As Integer = 0 To DanhSachListView.Count - 2
                            Dim vbiLp As DanhSachInfo = DanhSachListView(i2)
                            Dim vpLp As DanhSachInfo = DanhSachListView(i2 + 1)
                            Dim RongNhip As Double = vpLp.L
                            Dim x_Tr_Nhl As Double = vbiLp.ToaDo + 1 / BoSungNhip * RongNhip
                            Dim x_Ph_nhl As Double = vpLp.ToaDo - 1 / BoSungNhip * RongNhip
                            Dim sTiep As String = SH_Thep1g3 & "." & bd_tu_r.ToString
                            Dim vkc As Double = Math.Round(x_Ph_nhl - x_Tr_Nhl, 0)
                            If sl3 - 2 > 0 Then
                                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.2",
                                    .SH = sTiep,
                                    .L2 = vkc,
                                    .DK = Fi3,
                                    .SL1 = sl3 - 2,
                                    .SLA = SLCK * (sl3 - 2),
                                    .DAI = Math.Round(vkc, 1),
                                    .TongChieuDai = Math.Round(vkc * SLCK, 2),
                                    .TrongLuong = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi3 ^ 2), 2),
                                    .TL = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi3 ^ 2), 2)
                                           })
                            End If
                            ' The suffix advances even when sl3 - 2 <= 0 and nothing is added, so
                            ' each suffix stays tied to its span index.
                            bd_tu_r = bd_tu_r + 1
                        Next

                    Case TietKiem3 > 0 AndAlso Loai_DamLatNguoc = 0

                        ' Two full-length bars with legs of ML1gTren at both ends: DAI = ML14 +
                        ' 2*(HD - 2 covers). The other sl3 - 2 bars become end pieces and support
                        ' pieces.
                        Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.9",
                                    .SH = SH_Thep1g3,
                                    .L2 = ML14,
                                    .L1 = ML1gTren,
                                    .L3 = ML1gTren,
                                    .DK = Fi3,
                                    .SL1 = 2,
                                    .SLA = SLCK * 2,
                                    .DAI = Math.Round(ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong))), 1),
                                    .TongChieuDai = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK, 2),
                                    .TrongLuong = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi3 ^ 2), 2),
                                    .TL = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi3 ^ 2), 2)
                                   })

                        'vẽ thép trụ trái
                        If sl3 - 2 > 0 Then
                            ' The left end piece is a TH.6 shape, a leg of ML1gTren plus a run of
                            ' ML5Trai, and is marked .1. The right end piece below is marked .2,
                            ' so the support pieces start at .3.
                            Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                        .Block = "TH.6",
                                        .SH = SH_Thep1g3 & ".1",
                                        .L1 = ML1gTren,
                                        .L2 = ML5Trai,
                                        .DK = Fi3,
                                        .SL1 = sl3 - 2,
                                        .SLA = SLCK * (sl3 - 2),
                                        .DAI = Math.Round(ML5Trai + ML1gTren, 1),
                                        .TongChieuDai = Math.Round((ML5Trai + ML1gTren) * SLCK, 2),
                                        .TrongLuong = Math.Round((ML5Trai + ML1gTren) * SLCK * tr_mong * (Fi3 ^ 2), 2),
                                        .TL = Math.Round((ML5Trai + ML1gTren) * SLCK * tr_mong * (Fi3 ^ 2), 2)
                                       })
                        End If

                        'vẽ thép trụ phải
                        If sl3 - 2 > 0 Then
                            Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                        .Block = "TH.6",
                                        .SH = SH_Thep1g3 & ".2",
                                        .L1 = ML1gTren,
                                        .L2 = ML5Phai,
                                        .DK = Fi3,
                                        .SL1 = sl3 - 2,
                                        .SLA = SLCK * (sl3 - 2),
                                        .DAI = Math.Round(ML5Phai + ML1gTren, 1),
                                        .TongChieuDai = Math.Round((ML5Phai + ML1gTren) * SLCK, 2),
                                        .TrongLuong = Math.Round((ML5Phai + ML1gTren) * SLCK * tr_mong * (Fi3 ^ 2), 2),
                                        .TL = Math.Round((ML5Phai + ML1gTren) * SLCK * tr_mong * (Fi3 ^ 2), 2)
                                       })
                        End If

                        ' Support pieces are made only for the inner entries 1 to Count - 2, so
                        ' two entries produce none. Each piece spans ToaDo - L_i/BoSungGoi to
                        ' ToaDo + L_(i+1)/BoSungGoi. Example: ToaDo 6000, L_i = 6000, L_(i+1) =
                        ' 4000, BoSungGoi = 4 gives 4500 to 7000, so 2500.
                        Dim bd_tu_r As Integer = 3
                        For i2 As Integer = 1 To DanhSachListView.Count - 2
                            Dim x_Goi_Trai As Double = DanhSachListView(i2).ToaDo - 1 / BoSungGoi * DanhSachListView(i2).L
                            Dim x_Goi_Phai As Double = DanhSachListView(i2).ToaDo + 1 / BoSungGoi * DanhSachListView(i2 + 1).L
                            Dim sTiep As String = SH_Thep1g3 & "." & bd_tu_r.ToString
                            Dim vkc As Double = Math.Round(x_Goi_Phai - x_Goi_Trai, 0)
                            If sl3 - 2 > 0 Then
                                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.2",
                                    .SH = sTiep,
                                    .L2 = vkc,
                                    .DK = Fi3,
                                    .SL1 = sl3 - 2,
                                    .SLA = SLCK * (sl3 - 2),
                                    .DAI = Math.Round(vkc, 1),
                                    .TongChieuDai = Math.Round(vkc * SLCK, 2),
                                    .TrongLuong = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi3 ^ 2), 2),
                                    .TL = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi3 ^ 2), 2)
                                           })
                            End If
                            bd_tu_r = bd_tu_r + 1
                        Next

                    Case TietKiem3 = 0 AndAlso Loai_DamLatNguoc > 0

                        ' Without TietKiem3, every sl3 bar is one straight full-length TH.2 bar.
                        Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.2",
                                    .SH = SH_Thep1g3,
                                    .L2 = ML14,
                                    .DK = Fi3,
                                    .SL1 = sl3,
                                    .SLA = SLCK * sl3,
                                    .DAI = Math.Round(ML14, 1),
                                    .TongChieuDai = Math.Round(ML14 * SLCK, 2),
                                    .TrongLuong = Math.Round(ML14 * SLCK * tr_mong * (Fi3 ^ 2), 2),
                                    .TL = Math.Round(ML14 * SLCK * tr_mong * (Fi3 ^ 2), 2)
                                   })

                    Case Else

                        ' This case covers TietKiem3 = 0 with Loai_DamLatNguoc = 0, and any
                        ' negative flag value. All sl3 bars are full-length TH.9 bars with
                        ' ML1gTren legs.
                        Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.9",
                                    .SH = SH_Thep1g3,
                                    .L2 = ML14,
                                    .L1 = ML1gTren,
                                    .L3 = ML1gTren,
                                    .DK = Fi3,
                                    .SL1 = sl3,
                                    .SLA = SLCK * sl3,
                                    .DAI = Math.Round(ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong))), 1),
                                    .TongChieuDai = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK, 2),
                                    .TrongLuong = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi3 ^ 2), 2),
                                    .TL = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi3 ^ 2), 2)
                                   })

                End Select

                ' Group 4 mirrors group 3 with the roles of Loai_DamLatNguoc reversed. Here the
                ' hooked layout with end and support pieces applies when Loai_DamLatNguoc > 0, and
                ' the straight layout with span pieces applies when it is 0.
                Select Case True
                    Case TietKiem4 > 0 AndAlso Loai_DamLatNguoc > 0

                        ' Here DAI adds 2 * ML1gTren, which is rounded to one decimal. The group 3
                        ' cases add the unrounded 2*(HD - 2 covers), so the totals can differ by
                        ' the rounding.
                        Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.9",
                                    .SH = SH_Thep1g4,
                                    .L2 = ML14,
                                    .L1 = ML1gTren,
                                    .L3 = ML1gTren,
                                    .DK = Fi4,
                                    .SL1 = 2,
                                    .SLA = SLCK * 2,
                                    .DAI = Math.Round(ML14 + 2 * ML1gTren, 1),
                                    .TongChieuDai = Math.Round((ML14 + 2 * ML1gTren) * SLCK, 2),
                                    .TrongLuong = Math.Round((ML14 + 2 * ML1gTren) * SLCK * tr_mong * (Fi4 ^ 2), 2),
                                    .TL = Math.Round((ML14 + 2 * ML1gTren) * SLCK * tr_mong * (Fi4 ^ 2), 2)
                                   })

                        'vẽ thép trụ trái
                        If sl4 - 2 > 0 Then
                            Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                        .Block = "TH.6",
                                        .SH = SH_Thep1g4 & ".1",
                                        .L1 = ML1gTren,
                                        .L2 = ML5Trai,
                                        .DK = Fi4,
                                        .SL1 = sl4 - 2,
                                        .SLA = SLCK * (sl4 - 2),
                                        .DAI = Math.Round(ML5Trai + ML1gTren, 1),
                                        .TongChieuDai = Math.Round((ML5Trai + ML1gTren) * SLCK, 2),
                                        .TrongLuong = Math.Round((ML5Trai + ML1gTren) * SLCK * tr_mong * (Fi4 ^ 2), 2),
                                        .TL = Math.Round((ML5Trai + ML1gTren) * SLCK * tr_mong * (Fi4 ^ 2), 2)
                                       })
                        End If

                        'vẽ thép trụ phải
                        If sl4 - 2 > 0 Then
                            Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                        .Block = "TH.6",
                                        .SH = SH_Thep1g4 & ".2",
                                        .L1 = ML1gTren,
                                        .L2 = ML5Phai,
                                        .DK = Fi4,
                                        .SL1 = sl4 - 2,
                                        .SLA = SLCK * (sl4 - 2),
                                        .DAI = Math.Round(ML5Phai + ML1gTren, 1),
                                        .TongChieuDai = Math.Round((ML5Phai + ML1gTren) * SLCK, 2),
                                        .TrongLuong = Math.Round((ML5Phai + ML1gTren) * SLCK * tr_mong * (Fi4 ^ 2), 2),
                                        .TL = Math.Round((ML5Phai + ML1gTren) * SLCK * tr_mong * (Fi4 ^ 2), 2)
                                       })
                        End If

                        ' Support pieces take the same positions as in group 3, with marks .3
                        ' upward, for the inner entries only.
                        Dim bd_tu_r As Integer = 3
                        For i2 As Integer = 1 To DanhSachListView.Count - 2
                            Dim x_Goi_Trai As Double = DanhSachListView(i2).ToaDo - 1 / BoSungGoi * DanhSachListView(i2).L
                            Dim x_Goi_Phai As Double = DanhSachListView(i2).ToaDo + 1 / BoSungGoi * DanhSachListView(i2 + 1).L
                            Dim sTiep As String = SH_Thep1g4 & "." & bd_tu_r.ToString
                            Dim vkc As Double = Math.Round(x_Goi_Phai - x_Goi_Trai, 0)
                            If sl4 - 2 > 0 Then
                                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.2",
                                    .SH = sTiep,
                                    .L2 = vkc,
                                    .DK = Fi4,
                                    .SL1 = sl4 - 2,
                                    .SLA = SLCK * (sl4 - 2),
                                    .DAI = Math.Round(vkc, 1),
                                    .TongChieuDai = Math.Round(vkc * SLCK, 2),
                                    .TrongLuong = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi4 ^ 2), 2),
                                    .TL = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi4 ^ 2), 2)
                                           })
                            End If
                            bd_tu_r = bd_tu_r + 1
                        Next

                    Case TietKiem4 > 0 AndAlso Loai_DamLatNguoc = 0

                        ' Two straight full-length bars are listed; the remaining sl4 - 2 bars are
                        ' split per span, using BoSungNhip offsets.
                        Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.2",
                                    .SH = SH_Thep1g4,
                                    .L2 = ML14,
                                    .DK = Fi4,
                                    .SL1 = 2,
                                    .SLA = SLCK * 2,
                                    .DAI = Math.Round(ML14, 1),
                                    .TongChieuDai = Math.Round(ML14 * SLCK, 2),
                                    .TrongLuong = Math.Round(ML14 * SLCK * tr_mong * (Fi4 ^ 2), 2),
                                    .TL = Math.Round(ML14 * SLCK * tr_mong * (Fi4 ^ 2), 2)
                                   })

                        ' The suffixes .1, .2 and so on follow the span index. They are advanced
                        ' even when sl4 - 2 <= 0 adds nothing.
                        Dim bd_tu_r As Integer = 1
                        For i2 As Integer = 0 To DanhSachListView.Count - 2
                            Dim vbiLp As DanhSachInfo = DanhSachListView(i2)
                            Dim vpLp As DanhSachInfo = DanhSachListView(i2 + 1)
                            Dim RongNhip As Double = vpLp.L
                            Dim x_Tr_Nhl As Double = vbiLp.ToaDo + 1 / BoSungNhip * RongNhip
                            Dim x_Ph_nhl As Double = vpLp.ToaDo - 1 / BoSungNhip * RongNhip
                            Dim sTiep As String = SH_Thep1g4 & "." & bd_tu_r.ToString
                            Dim vkc As Double = Math.Round(x_Ph_nhl - x_Tr_Nhl, 0)
                            If sl4 - 2 > 0 Then
                                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.2",
                                    .SH = sTiep,
                                    .L2 = vkc,
                                    .DK = Fi4,
                                    .SL1 = sl4 - 2,
                                    .SLA = SLCK * (sl4 - 2),
                                    .DAI = Math.Round(vkc, 1),
                                    .TongChieuDai = Math.Round(vkc * SLCK, 2),
                                    .TrongLuong = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi4 ^ 2), 2),
                                    .TL = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi4 ^ 2), 2)
                                           })
                            End If
                            bd_tu_r = bd_tu_r + 1
                        Next

                    Case TietKiem4 = 0 AndAlso Loai_DamLatNguoc > 0

                        ' Without TietKiem4, and with Loai_DamLatNguoc > 0, all sl4 bars are
                        ' full-length TH.9 bars with legs.
                        Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.9",
                                    .SH = SH_Thep1g4,
                                    .L2 = ML14,
                                    .L1 = ML1gTren,
                                    .L3 = ML1gTren,
                                    .DK = Fi4,
                                    .SL1 = sl4,
                                    .SLA = SLCK * sl4,
                                    .DAI = Math.Round(ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong))), 1),
                                    .TongChieuDai = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK, 2),
                                    .TrongLuong = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi4 ^ 2), 2),
                                    .TL = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi4 ^ 2), 2)
                                   })

                    Case Else

                        ' This case also takes negative flag values. All sl4 bars are straight
                        ' full-length TH.2 bars.
                        Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.2",
                                    .SH = SH_Thep1g4,
                                    .L2 = ML14,
                                    .DK = Fi4,
                                    .SL1 = sl4,
                                    .SLA = SLCK * sl4,
                                    .DAI = Math.Round(ML14, 1),
                                    .TongChieuDai = Math.Round(ML14 * SLCK, 2),
                                    .TrongLuong = Math.Round(ML14 * SLCK * tr_mong * (Fi4 ^ 2), 2),
                                    .TL = Math.Round(ML14 * SLCK * tr_mong * (Fi4 ^ 2), 2)
                                   })

                End Select

                ' Bms14 is picked from the stirrup diameter FiDai alone, with 100 for any value
                ' not listed. It is the M value for the member stirrups, the group 8 links and
                ' every column tie, whatever the column tie diameter.
                Dim Bms14 As Double

                If FiDai = 6 Then
                    Bms14 = 50
                ElseIf FiDai = 8 Then
                    Bms14 = 60
                ElseIf FiDai = 10 Then
                    Bms14 = 80
                Else
                    Bms14 = 100

                End If

                ' The stirrup length is 2*(L1 + L2 + M). Example: BD = 300, HD = 600, cover 50,
                ' dx1 = 10 and FiDai = 8 give L1 = 200, L2 = 480, M = 60, so DAI = 1480. The count
                ' is the SLTN gathered in the column loop.
                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                            .Block = "TH.14",
                                            .SH = SH_ThepDai,
                                            .L1 = Math.Round(BD - (2 * mdl_setup_sxcad.bv_thep_mong), 0),
                                            .L2 = Math.Round(HD - (2 * dx1) - (2 * mdl_setup_sxcad.bv_thep_mong), 0),
                                            .M = Math.Round(Bms14, 0),
                                            .DK = FiDai,
                                            .SL1 = SLTN,
                                            .SLA = SLCK * SLTN,
                                            .DAI = Math.Round(((BD - (2 * mdl_setup_sxcad.bv_thep_mong)) + (HD - (2 * dx1) - (2 * mdl_setup_sxcad.bv_thep_mong)) + Bms14) * 2, 1),
                                            .TongChieuDai = Math.Round(((BD - (2 * mdl_setup_sxcad.bv_thep_mong)) + (HD - (2 * dx1) - (2 * mdl_setup_sxcad.bv_thep_mong)) + Bms14) * 2 * SLCK, 2),
                                            .TrongLuong = Math.Round(((BD - (2 * mdl_setup_sxcad.bv_thep_mong)) + (HD - (2 * dx1) - (2 * mdl_setup_sxcad.bv_thep_mong)) + Bms14) * 2 * SLCK * tr_mong * (FiDai ^ 2), 2),
                                            .TL = Math.Round(((BD - (2 * mdl_setup_sxcad.bv_thep_mong)) + (HD - (2 * dx1) - (2 * mdl_setup_sxcad.bv_thep_mong)) + Bms14) * 2 * SLCK * tr_mong * (FiDai ^ 2), 2)
                                           })

                ' Group 5 follows the pattern of group 3, but with no pair of full-length bars. In
                ' the split cases all sl5 bars go into the pieces.
                If Nhom5 > 0 Then

                    Select Case True
                        Case TietKiem5 > 0 AndAlso Loai_DamLatNguoc > 0

                            ' Span pieces only, each holding all sl5 bars, at the same BoSungNhip
                            ' positions as in group 3.
                            Dim bd_tu_r As Integer = 1
                            For i2 As Integer = 0 To DanhSachListView.Count - 2
                                Dim vbiLp As DanhSachInfo = DanhSachListView(i2)
                                Dim vpLp As DanhSachInfo = DanhSachListView(i2 + 1)
                                Dim RongNhip As Double = vpLp.L
                                Dim x_Tr_Nhl As Double = vbiLp.ToaDo + 1 / BoSungNhip * RongNhip
                                Dim x_Ph_nhl As Double = vpLp.ToaDo - 1 / BoSungNhip * RongNhip
                                Dim sTiep As String = SH_Thepd3d5 & "." & bd_tu_r.ToString
                                Dim vkc As Double = Math.Round(x_Ph_nhl - x_Tr_Nhl, 0)
                                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.2",
                                    .SH = sTiep,
                                    .L2 = vkc,
                                    .DK = Fi5,
                                    .SL1 = sl5,
                                    .SLA = SLCK * sl5,
                                    .DAI = Math.Round(vkc, 1),
                                    .TongChieuDai = Math.Round(vkc * SLCK, 2),
                                    .TrongLuong = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi5 ^ 2), 2),
                                    .TL = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi5 ^ 2), 2)
                                           })
                                bd_tu_r = bd_tu_r + 1
                            Next

                        Case TietKiem5 > 0 AndAlso Loai_DamLatNguoc = 0

                            'vẽ thép trụ trái
                            If Nhom5 > 0 Then
                                ' The end pieces .1 and .2 each hold all sl5 bars, with ML5Trai
                                ' and ML5Phai as their runs.
                                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                            .Block = "TH.6",
                                            .SH = SH_Thepd3d5 & ".1",
                                            .L1 = ML1gTren,
                                            .L2 = ML5Trai,
                                            .DK = Fi5,
                                            .SL1 = sl5,
                                            .SLA = SLCK * sl5,
                                            .DAI = Math.Round(ML5Trai + ML1gTren, 1),
                                            .TongChieuDai = Math.Round((ML5Trai + ML1gTren) * SLCK, 2),
                                            .TrongLuong = Math.Round((ML5Trai + ML1gTren) * SLCK * tr_mong * (Fi5 ^ 2), 2),
                                            .TL = Math.Round((ML5Trai + ML1gTren) * SLCK * tr_mong * (Fi5 ^ 2), 2)
                                               })
                            End If

                            'vẽ thép trụ phải
                            If Nhom5 > 0 Then
                                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                            .Block = "TH.6",
                                            .SH = SH_Thepd3d5 & ".2",
                                            .L1 = ML1gTren,
                                            .L2 = ML5Phai,
                                            .DK = Fi5,
                                            .SL1 = sl5,
                                            .SLA = SLCK * sl5,
                                            .DAI = Math.Round(ML5Phai + ML1gTren, 1),
                                            .TongChieuDai = Math.Round((ML5Phai + ML1gTren) * SLCK, 2),
                                            .TrongLuong = Math.Round((ML5Phai + ML1gTren) * SLCK * tr_mong * (Fi5 ^ 2), 2),
                                            .TL = Math.Round((ML5Phai + ML1gTren) * SLCK * tr_mong * (Fi5 ^ 2), 2)
                                           })
                            End If

                            ' Support pieces .3 upward for the inner entries, each holding sl5
                            ' bars.
                            Dim bd_tu_r As Integer = 3
                            For i2 As Integer = 1 To DanhSachListView.Count - 2
                                Dim x_Goi_Trai As Double = DanhSachListView(i2).ToaDo - 1 / BoSungGoi * DanhSachListView(i2).L
                                Dim x_Goi_Phai As Double = DanhSachListView(i2).ToaDo + 1 / BoSungGoi * DanhSachListView(i2 + 1).L
                                Dim sTiep As String = SH_Thepd3d5 & "." & bd_tu_r.ToString
                                Dim vkc As Double = Math.Round(x_Goi_Phai - x_Goi_Trai, 0)
                                If Nhom5 > 0 Then
                                    Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                        .Block = "TH.2",
                                        .SH = sTiep,
                                        .L2 = vkc,
                                        .DK = Fi5,
                                        .SL1 = sl5,
                                        .SLA = SLCK * sl5,
                                        .DAI = Math.Round(vkc, 1),
                                        .TongChieuDai = Math.Round(vkc * SLCK, 2),
                                        .TrongLuong = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi5 ^ 2), 2),
                                        .TL = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi5 ^ 2), 2)
                                               })
                                End If
                                bd_tu_r = bd_tu_r + 1
                            Next

                        Case TietKiem5 = 0 AndAlso Loai_DamLatNguoc > 0

                            If Nhom5 > 0 Then
                                ' Straight full-length bars, all sl5 of them.
                                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                            .Block = "TH.2",
                                            .SH = SH_Thepd3d5,
                                            .L2 = ML14,
                                            .DK = Fi5,
                                            .SL1 = sl5,
                                            .SLA = SLCK * sl5,
                                            .DAI = Math.Round(ML14, 1),
                                            .TongChieuDai = Math.Round(ML14 * SLCK, 2),
                                            .TrongLuong = Math.Round(ML14 * SLCK * tr_mong * (Fi5 ^ 2), 2),
                                            .TL = Math.Round(ML14 * SLCK * tr_mong * (Fi5 ^ 2), 2)
                                           })
                            End If

                        Case Else

                            If Nhom5 > 0 Then
                                ' Full-length TH.9 bars with ML1gTren legs, all sl5 of them. This
                                ' case also takes negative flag values.
                                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                            .Block = "TH.9",
                                            .SH = SH_Thepd3d5,
                                            .L2 = ML14,
                                            .L1 = ML1gTren,
                                            .L3 = ML1gTren,
                                            .DK = Fi5,
                                            .SL1 = sl5,
                                            .SLA = SLCK * sl5,
                                            .DAI = Math.Round(ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong))), 1),
                                            .TongChieuDai = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK, 2),
                                            .TrongLuong = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi5 ^ 2), 2),
                                            .TL = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi5 ^ 2), 2)
                                           })
                            End If

                    End Select

                End If

                ' Group 6 follows the pattern of group 4: end and support pieces when
                ' Loai_DamLatNguoc > 0, span pieces when it is 0, and no pair of full-length bars.
                If Nhom6 > 0 Then

                    Select Case True
                        Case TietKiem6 > 0 AndAlso Loai_DamLatNguoc > 0

                            'vẽ thép trụ trái
                            If Nhom6 > 0 Then
                                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                            .Block = "TH.6",
                                            .SH = SH_Thepd4d6 & ".1",
                                            .L1 = ML1gTren,
                                            .L2 = ML5Trai,
                                            .DK = Fi6,
                                            .SL1 = sl6,
                                            .SLA = SLCK * sl6,
                                            .DAI = Math.Round(ML5Trai + ML1gTren, 1),
                                            .TongChieuDai = Math.Round((ML5Trai + ML1gTren) * SLCK, 2),
                                            .TrongLuong = Math.Round((ML5Trai + ML1gTren) * SLCK * tr_mong * (Fi6 ^ 2), 2),
                                            .TL = Math.Round((ML5Trai + ML1gTren) * SLCK * tr_mong * (Fi6 ^ 2), 2)
                                           })
                            End If

                            'vẽ thép trụ phải
                            If Nhom6 > 0 Then
                                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                            .Block = "TH.6",
                                            .SH = SH_Thepd4d6 & ".2",
                                            .L1 = ML1gTren,
                                            .L2 = ML5Phai,
                                            .DK = Fi6,
                                            .SL1 = sl6,
                                            .SLA = SLCK * sl6,
                                            .DAI = Math.Round(ML5Phai + ML1gTren, 1),
                                            .TongChieuDai = Math.Round((ML5Phai + ML1gTren) * SLCK, 2),
                                            .TrongLuong = Math.Round((ML5Phai + ML1gTren) * SLCK * tr_mong * (Fi6 ^ 2), 2),
                                            .TL = Math.Round((ML5Phai + ML1gTren) * SLCK * tr_mong * (Fi6 ^ 2), 2)
                                           })
                            End If

                            ' The support pieces start at .3 because the end pieces above use .1
                            ' and .2.
                            Dim bd_tu_r As Integer = 3
                            For i2 As Integer = 1 To DanhSachListView.Count - 2
                                Dim x_Goi_Trai As Double = DanhSachListView(i2).ToaDo - 1 / BoSungGoi * DanhSachListView(i2).L
                                Dim x_Goi_Phai As Double = DanhSachListView(i2).ToaDo + 1 / BoSungGoi * DanhSachListView(i2 + 1).L
                                Dim sTiep As String = SH_Thepd4d6 & "." & bd_tu_r.ToString
                                Dim vkc As Double = Math.Round(x_Goi_Phai - x_Goi_Trai, 0)
                                If Nhom6 > 0 Then
                                    Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                        .Block = "TH.2",
                                        .SH = sTiep,
                                        .L2 = vkc,
                                        .DK = Fi6,
                                        .SL1 = sl6,
                                        .SLA = SLCK * sl6,
                                        .DAI = Math.Round(vkc, 1),
                                        .TongChieuDai = Math.Round(vkc * SLCK, 2),
                                        .TrongLuong = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi6 ^ 2), 2),
                                        .TL = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi6 ^ 2), 2)
                                               })
                                End If
                                bd_tu_r = bd_tu_r + 1
                            Next

                        Case TietKiem6 > 0 AndAlso Loai_DamLatNguoc = 0

                            ' The span pieces are numbered from .1 because this case has no end
                            ' pieces.
                            Dim bd_tu_r As Integer = 1
                            For i2 As Integer = 0 To DanhSachListView.Count - 2
                                Dim vbiLp As DanhSachInfo = DanhSachListView(i2)
                                Dim vpLp As DanhSachInfo = DanhSachListView(i2 + 1)
                                Dim RongNhip As Double = vpLp.L
                                Dim x_Tr_Nhl As Double = vbiLp.ToaDo + 1 / BoSungNhip * RongNhip
                                Dim x_Ph_nhl As Double = vpLp.ToaDo - 1 / BoSungNhip * RongNhip
                                Dim sTiep As String = SH_Thepd4d6 & "." & bd_tu_r.ToString
                                Dim vkc As Double = Math.Round(x_Ph_nhl - x_Tr_Nhl, 0)
                                If Nhom6 > 0 Then
                                    Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                        .Block = "TH.2",
                                        .SH = sTiep,
                                        .L2 = vkc,
                                        .DK = Fi6,
                                        .SL1 = sl6,
                                        .SLA = SLCK * sl6,
                                        .DAI = Math.Round(vkc, 1),
                                        .TongChieuDai = Math.Round(vkc * SLCK, 2),
                                        .TrongLuong = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi6 ^ 2), 2),
                                        .TL = Math.Round(vkc * SLCK * Convert.ToDouble(tr_mong) * (Fi6 ^ 2), 2)
                                               })
                                End If
                                bd_tu_r = bd_tu_r + 1
                            Next

                        Case TietKiem6 = 0 AndAlso Loai_DamLatNguoc > 0

                            ' Without TietKiem6, and with Loai_DamLatNguoc > 0, all sl6 bars are
                            ' full-length TH.9 bars.
                            Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                        .Block = "TH.9",
                                        .SH = SH_Thepd4d6,
                                        .L2 = ML14,
                                        .L1 = ML1gTren,
                                        .L3 = ML1gTren,
                                        .DK = Fi6,
                                        .SL1 = sl6,
                                        .SLA = SLCK * sl6,
                                        .DAI = Math.Round(ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong))), 1),
                                        .TongChieuDai = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK, 2),
                                        .TrongLuong = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi6 ^ 2), 2),
                                        .TL = Math.Round((ML14 + (2 * (HD - (2 * mdl_setup_sxcad.bv_thep_mong)))) * SLCK * tr_mong * (Fi6 ^ 2), 2)
                                       })

                        Case Else

                            ' All sl6 bars are straight full-length bars. This case also takes
                            ' negative flag values.
                            Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                        .Block = "TH.2",
                                        .SH = SH_Thepd4d6,
                                        .L2 = ML14,
                                        .DK = Fi6,
                                        .SL1 = sl6,
                                        .SLA = SLCK * sl6,
                                        .DAI = Math.Round(ML14, 1),
                                        .TongChieuDai = Math.Round(ML14 * SLCK, 2),
                                        .TrongLuong = Math.Round(ML14 * SLCK * tr_mong * (Fi6 ^ 2), 2),
                                        .TL = Math.Round(ML14 * SLCK * tr_mong * (Fi6 ^ 2), 2)
                                       })

                    End Select

                End If

                ' Group 7 is always straight and full length, whatever TietKiem or
                ' Loai_DamLatNguoc hold.
                If Nhom78 > 0 Then
                    Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                .Block = "TH.2",
                                .SH = SH_Thep78,
                                .L2 = ML14,
                                .DK = Fi7,
                                .SL1 = sl7,
                                .SLA = SLCK * sl7,
                                .DAI = Math.Round((ML14), 1),
                                .TongChieuDai = Math.Round(ML14 * SLCK, 2),
                                .TrongLuong = Math.Round(ML14 * SLCK * tr_mong * (Fi7 ^ 2), 2),
                                .TL = Math.Round(ML14 * SLCK * tr_mong * (Fi7 ^ 2), 2)
                               })
                End If

                If Nhom78 > 0 Then
                    ' The group 8 links are a TH.3 shape: BD less two covers, plus an M of Bms14
                    ' at each end. Example: BD = 300, cover 50, M = 60 gives 200 + 120 = 320. The
                    ' count SLThep1g5 comes from the x3 to x8 run at spacing a8.
                    Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                .Block = "TH.3",
                                .SH = SH_Thep8,
                                .L2 = BD - (2 * mdl_setup_sxcad.bv_thep_mong),
                                .M = Bms14,
                                .DK = Fi8,
                                .SL1 = SLThep1g5,
                                .SLA = SLCK * SLThep1g5,
                                .DAI = Math.Round((BD - (2 * mdl_setup_sxcad.bv_thep_mong)) + (2 * Bms14), 1),
                                .TongChieuDai = Math.Round(((BD - (2 * mdl_setup_sxcad.bv_thep_mong)) + (2 * Bms14)) * SLCK, 2),
                                .TrongLuong = Math.Round(((BD - (2 * mdl_setup_sxcad.bv_thep_mong)) + (2 * Bms14)) * SLCK * tr_mong * (Fi8 ^ 2), 2),
                                .TL = Math.Round(((BD - (2 * mdl_setup_sxcad.bv_thep_mong)) + (2 * Bms14)) * SLCK * tr_mong * (Fi8 ^ 2), 2)
                               })
                End If

                ' The column marks are these prefixes joined to the column name taken after its
                ' last underscore. For example, "M1_CC2" gives "1.CC2", "1*.CC2" and "2.CC2".
                Dim Scx9 As String = "1."
                Dim Scx10 As String = "1*."
                Dim Scx11 As String = "2."

                Dim LuiBuom As Boolean = False

                ' The listed column bars are this footing's necks (Co_Cot_Cua), the ones the first
                ' loop and the drawings take.
                For Each Loai_Te As TrucHelper.CoCot In Co_Cot_Cua(TenCK, mong)

                    ' If Ten_CC has no underscore, LastIndexOf returns -1 and the whole name is
                    ' kept.
                    Dim Ten_Cot As String = Loai_Te.Ten_CC.Substring(Loai_Te.Ten_CC.LastIndexOf("_"c) + 1)

                    ' y_ado equals HD, because the three heights add up to it. The column bars are
                    ' measured from the stub top down through the full member height.
                    Dim y_ado As Double = ML5MT5 + ML5MD5 + ML6MT6

                    ' The total main bar count is SL_fa1 + 2*(SL_fa2 + SL_fa3). Example: 4 + 2*(1
                    ' + 1) = 8. This is the same total the drawings receive as SL_fa1 + 2*SL_fa2
                    ' and 2*SL_fa3.
                    Dim SL_Tai As Double = Loai_Te.SL_fa1 + (2 * (Loai_Te.SL_fa2 + Loai_Te.SL_fa3))

                    ' The tie count is the rounded-up quotient of stub height plus HD, less two
                    ' covers, over A_dai, with no extra end tie. Example: Hcc 800, HD 600, cover
                    ' 50 gives 1300; 1300 / 200 = 6.5, rounded up to 7.
                    Dim SLTai As Object = Math.Ceiling((Loai_Te.Hcc + y_ado - (2 * mdl_setup_sxcad.bv_thep_mong)) / Loai_Te.A_dai)

                    If LuiBuom Then

                        ' This branch uses the column's own Hcc and adds no anchorage length to
                        ' the run.
                        Dim ML5 As Double = Loai_Te.Hcc + y_ado - 2 * mdl_setup_sxcad.bv_thep_mong

                        Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                            .Block = "TH.6",
                            .SH = Scx9 & Ten_Cot,
                            .L1 = mdl_setup_sxcad.thep_chan_Cot_MD,
                            .L2 = ML5,
                            .DK = Loai_Te.DK_fa1,
                            .SL1 = SL_Tai,
                            .SLA = SLCK * SL_Tai,
                            .DAI = Math.Round(ML5 + mdl_setup_sxcad.thep_chan_Cot_MD, 1),
                            .TongChieuDai = Math.Round((ML5 + mdl_setup_sxcad.thep_chan_Cot_MD) * SLCK * Loai_Te.SL_CC, 2),
                            .TrongLuong = Math.Round((ML5 + mdl_setup_sxcad.thep_chan_Cot_MD) * SLCK * Loai_Te.SL_CC * tr_mong * (Loai_Te.DK_fa1 ^ 2), 2),
                            .TL = Math.Round((ML5 + mdl_setup_sxcad.thep_chan_Cot_MD) * SLCK * Loai_Te.SL_CC * tr_mong * (Loai_Te.DK_fa1 ^ 2), 2)
                           })

                    Else

                        'SỬA NEO THEP CỘT 

                        If NoiThepSoLe > 0 Then

                            ' With staggered splices, four bars carry one anchorage length and the
                            ' remaining bars carry two. Example: Neo_thep_MD = 30 and DK_fa1 = 20
                            ' give 600; HCC 800, HD 600, cover 50 gives 1300 + 600 = 1900 for ML5
                            ' and 2500 for ML5b. Both then get the foot length thep_chan_Cot_MD
                            ' added.
                            Dim ML5 As Double = HCC + y_ado - 2 * mdl_setup_sxcad.bv_thep_mong + Math.Round(mdl_setup_sxcad.Neo_thep_MD * Loai_Te.DK_fa1, 0)

                            Dim ML5b As Double = HCC + y_ado - 2 * mdl_setup_sxcad.bv_thep_mong + 2 * Math.Round(mdl_setup_sxcad.Neo_thep_MD * Loai_Te.DK_fa1, 0)

                            Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                .Block = "TH.6",
                                .SH = Scx9 & Ten_Cot,
                                .L1 = mdl_setup_sxcad.thep_chan_Cot_MD,
                                .L2 = ML5,
                                .DK = Loai_Te.DK_fa1,
                                .SL1 = 4,
                                .SLA = SLCK * 4,
                                .DAI = Math.Round(ML5 + mdl_setup_sxcad.thep_chan_Cot_MD, 1),
                                .TongChieuDai = Math.Round((ML5 + mdl_setup_sxcad.thep_chan_Cot_MD) * SLCK * Loai_Te.SL_CC, 2),
                                .TrongLuong = Math.Round((ML5 + mdl_setup_sxcad.thep_chan_Cot_MD) * SLCK * Loai_Te.SL_CC * tr_mong * (Loai_Te.DK_fa1 ^ 2), 2),
                                .TL = Math.Round((ML5 + mdl_setup_sxcad.thep_chan_Cot_MD) * SLCK * Loai_Te.SL_CC * tr_mong * (Loai_Te.DK_fa1 ^ 2), 2)
                               })

                            ' The second mark appears only when there are more than four bars. Its
                            ' count is SL_Tai - 4.
                            If SL_Tai - 4 > 0 Then

                                Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                    .Block = "TH.6",
                                    .SH = Scx10 & Ten_Cot,
                                    .L1 = mdl_setup_sxcad.thep_chan_Cot_MD,
                                    .L2 = ML5b,
                                    .DK = Loai_Te.DK_fa1,
                                    .SL1 = SL_Tai - 4,
                                    .SLA = SLCK * (SL_Tai - 4),
                                    .DAI = Math.Round(ML5b + mdl_setup_sxcad.thep_chan_Cot_MD, 1),
                                    .TongChieuDai = Math.Round((ML5b + mdl_setup_sxcad.thep_chan_Cot_MD) * SLCK * Loai_Te.SL_CC, 2),
                                    .TrongLuong = Math.Round((ML5b + mdl_setup_sxcad.thep_chan_Cot_MD) * SLCK * Loai_Te.SL_CC * tr_mong * (Loai_Te.DK_fa1 ^ 2), 2),
                                    .TL = Math.Round((ML5b + mdl_setup_sxcad.thep_chan_Cot_MD) * SLCK * Loai_Te.SL_CC * tr_mong * (Loai_Te.DK_fa1 ^ 2), 2)
                                   })

                            End If

                        Else

                            ' Without staggering, all SL_Tai bars share one length: HCC + HD less
                            ' two covers, plus one anchorage length.
                            Dim ML5 As Double = HCC + y_ado - 2 * mdl_setup_sxcad.bv_thep_mong + Math.Round(mdl_setup_sxcad.Neo_thep_MD * Loai_Te.DK_fa1, 0)

                            Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                                .Block = "TH.6",
                                .SH = Scx9 & Ten_Cot,
                                .L1 = mdl_setup_sxcad.thep_chan_Cot_MD,
                                .L2 = ML5,
                                .DK = Loai_Te.DK_fa1,
                                .SL1 = SL_Tai,
                                .SLA = SLCK * SL_Tai,
                                .DAI = Math.Round(ML5 + mdl_setup_sxcad.thep_chan_Cot_MD, 1),
                                .TongChieuDai = Math.Round((ML5 + mdl_setup_sxcad.thep_chan_Cot_MD) * SLCK * Loai_Te.SL_CC, 2),
                                .TrongLuong = Math.Round((ML5 + mdl_setup_sxcad.thep_chan_Cot_MD) * SLCK * Loai_Te.SL_CC * tr_mong * (Loai_Te.DK_fa1 ^ 2), 2),
                                .TL = Math.Round((ML5 + mdl_setup_sxcad.thep_chan_Cot_MD) * SLCK * Loai_Te.SL_CC * tr_mong * (Loai_Te.DK_fa1 ^ 2), 2)
                               })

                        End If

                    End If


                    ' The column tie length is 2*(L1 + L2 + M), with L1 and L2 taken from Xcc and
                    ' Ycc less two covers. Example: 300 by 300, cover 50, M = 60 gives 2*(200 +
                    ' 200 + 60) = 920. Column totals and weights are also multiplied by SL_CC.
                    Steels.Add(New Mat_Bang_Dam.SteelInfor With {
                            .Block = "TH.14",
                            .SH = Scx11 & Ten_Cot,
                            .L1 = Math.Round(Loai_Te.Xcc - (2 * mdl_setup_sxcad.bv_thep_mong), 1),
                            .L2 = Math.Round(Loai_Te.Ycc - (2 * mdl_setup_sxcad.bv_thep_mong), 1),
                            .M = Math.Round(Bms14, 0),
                            .DK = Loai_Te.DK_dai,
                            .SL1 = SLTai,
                            .SLA = SLCK * SLTai,
                            .DAI = Math.Round(((Loai_Te.Xcc - (2 * mdl_setup_sxcad.bv_thep_mong)) + (Loai_Te.Ycc - (2 * mdl_setup_sxcad.bv_thep_mong)) + Bms14) * 2, 1),
                            .TongChieuDai = Math.Round(((Loai_Te.Xcc - (2 * mdl_setup_sxcad.bv_thep_mong)) + (Loai_Te.Ycc - (2 * mdl_setup_sxcad.bv_thep_mong)) + Bms14) * 2 * SLCK * Loai_Te.SL_CC, 2),
                            .TrongLuong = Math.Round(((Loai_Te.Xcc - (2 * mdl_setup_sxcad.bv_thep_mong)) + (Loai_Te.Ycc - (2 * mdl_setup_sxcad.bv_thep_mong)) + Bms14) * 2 * SLCK * Loai_Te.SL_CC * tr_mong * (Loai_Te.DK_dai ^ 2), 2),
                            .TL = Math.Round(((Loai_Te.Xcc - (2 * mdl_setup_sxcad.bv_thep_mong)) + (Loai_Te.Ycc - (2 * mdl_setup_sxcad.bv_thep_mong)) + Bms14) * 2 * SLCK * Loai_Te.SL_CC * tr_mong * (Loai_Te.DK_dai ^ 2), 2)
                           })

                Next

                acTrans.Dispose()

            End Using

        End Using

        ' The adjustment runs once for each entry, after the transaction and document lock are
        ' released, and before the list is attached to the result.
        For Each eSTeel In Steels
            eSTeel.Hieu_Chinh_Chieu_Dai()
        Next

        ' The returned object shares this list, so later changes to Steels made through tk are
        ' changes to the same entries.
        tk.Steels = Steels

        Return tk
    End Function


End Class
