' Draws reinforcement for a foundation drawing: one routine lays out vertical bars and rectangular
' stirrups of an Xc by Yc section, and four others decide how the top or bottom longitudinal bars
' of a beam along an axis list are drawn. The four beam routines share one pattern. When their
' saving flag is 1, bars are drawn as separate support and span pieces, alone or after two
' continuous bars. Otherwise VeThepDamTren or VeThepDamDuoi draws every bar continuously. Support
' pieces come from VeTangCuongGoi_Dau and VeTangCuongGoi_Cuoi, which read the first and last axis
' entries, cut each bar at a fraction of a span length and label it according to its mark.
Imports System.Diagnostics.Eventing.Reader
Imports System.Net.WebRequestMethods

Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Customization
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports System.Math

Partial Public Class Ve_Mong_bang_CAD

    ''' <summary>
    ''' Draws the vertical bars and stirrups of an Xc by Yc section with cover bv from (x0, y0): a
    ''' left and a right corner group, intermediate groups between them, stirrups up the height,
    ''' then two labels. NhaCongNghiep and NoiThepSoLe choose bar lengths and marks. Xl and Xr only
    ''' choose the sign of each side's leg.
    ''' </summary>
    Sub Ve_MD_Thep_CC(ByVal x0 As Double, ByVal y0 As Double,
                  ByVal Xc As Double, ByVal Yc As Double,
                  ByVal fa As Double,
                  ByVal SLfaX As Double,
                  ByVal SLfaY As Double,
                  ByVal fadai As Double,
                  ByVal Adai As Double,
                  ByVal Hcc As Double,
                  ByVal Hm As Double,
                  ByVal bv As Double,
                  ByVal TenCK As String,
                  ByVal SLCauKien As Double,
                  ByVal NhaCongNghiep As Boolean,
                  ByVal NoiThepSoLe As Double,
                  ByVal Xl As Double, ByVal Xr As Double)

        Dim toado4 As Double = 10

        Dim SoHieu1 As String = "1."
        Dim SoHieu2 As String
        Dim SoHieu3 As String = "2."
        Dim slDoan As Double
        Dim L_t1 As Double, L_t2 As Double
        Dim _Xl, _Xr
        ' _Xl and _Xr always have the magnitude of thep_chan_Cot_MD() and differ only in sign. The
        ' left leg is negated when Xl exceeds it, and the right leg is negated when Xr falls below
        ' it. Both are declared without a type, so they hold the value as Object.
        If Xl > thep_chan_Cot_MD() Then
            _Xl = -thep_chan_Cot_MD()
        Else
            _Xl = thep_chan_Cot_MD()
        End If
        If Xr < thep_chan_Cot_MD() Then
            _Xr = -thep_chan_Cot_MD()
        Else
            _Xr = thep_chan_Cot_MD()
        End If
        '---------------------------------------------------------------------------
        If NhaCongNghiep = True Then
            L_t1 = Hcc + Hm - bv * 2
            L_t2 = L_t1
            SoHieu2 = "1."
        Else
            ' Otherwise a lap of Neo_thep_MD() times the diameter, rounded to a whole number, is
            ' added. With staggered laps the second group gets two laps and its own mark 1*.
            ' Example: Hcc + Hm 1500, bv 50, fa 20 and a factor of 30 give 2000 and 2600.
            If NoiThepSoLe = 1 Then
                L_t1 = Hcc + Hm - bv * 2 + Round(Neo_thep_MD() * fa, 0)
                L_t2 = Hcc + Hm - bv * 2 + 2 * Round(Neo_thep_MD() * fa, 0)
                SoHieu2 = "1*."
            Else
                L_t1 = Hcc + Hm - bv * 2 + Round(Neo_thep_MD() * fa, 0)
                L_t2 = L_t1
                SoHieu2 = "1."
            End If
        End If

        ' Left corner group sits one cover in from the left face, tagged "L", with (SLfaY + 4) / 2
        ' bars; SLfaY 4 gives 4.
        AddTH6CC(x0 + bv, y0 + bv, _Xl, 0, 0, 0, 0, L_t1, "L", TenCK, SLCauKien, SoHieu1, fa, (SLfaY + 4) / 2, "MIVELIA.MBD.TCT.MB")

        ' With staggered laps and SLfaX at most 4, the intermediate loop below has no positions.
        ' The right corner group then carries the longer L_t2 and mark 1*. itself; otherwise it
        ' mirrors the left group with L_t1.
        If NoiThepSoLe = 1 Then
            If SLfaX <= 4 Then
                AddTH6CC(x0 + Xc - bv, y0 + bv, _Xr, 0, 0, 0, 0, L_t2, "R", TenCK, SLCauKien, SoHieu2, fa, (SLfaY + 4) / 2, "MIVELIA.MBD.TCT.MB")
            Else
                AddTH6CC(x0 + Xc - bv, y0 + bv, _Xr, 0, 0, 0, 0, L_t1, "R", TenCK, SLCauKien, SoHieu1, fa, (SLfaY + 4) / 2, "MIVELIA.MBD.TCT.MB")
            End If
        Else
            AddTH6CC(x0 + Xc - bv, y0 + bv, _Xr, 0, 0, 0, 0, L_t1, "R", TenCK, SLCauKien, SoHieu1, fa, (SLfaY + 4) / 2, "MIVELIA.MBD.TCT.MB")

        End If

        ' Half of SLfaX gives the number of positions along X, corners included, spread evenly
        ' over Xc - 2bv. The loop skips both ends because the corners are already drawn, and each
        ' inner position gets a group of 2. Example: SLfaX 8, Xc 400, bv 50 give slDoan 4, spacing
        ' 100, and groups at 150 and 250 from x0.
        slDoan = SLfaX / 2
        Dim DacachDoan As Double, Toado As Double
        DacachDoan = (Xc - 2 * bv) / (slDoan - 1)
        For i As Integer = 1 To slDoan - 2
            Toado = i * DacachDoan
            AddTH6CC(x0 + bv + Toado, y0 + bv, _Xl, 0, 0, 0, 0, L_t2, "L", TenCK, SLCauKien, SoHieu2, fa, 2, "MIVELIA.MBD.TCT.MB")

        Next

        If NhaCongNghiep = True Then
            ' The gap count rounds up and one stirrup is added, then the height is split over
            ' count - 1 gaps, so the first stirrup sits at 0, the last at the full height, and
            ' the spacing is at most Adai: 1350 with Adai 200 gives 8 stirrups 192.9 apart.
            slDoan = Math.Ceiling((Hcc + Hm - bv - 1 * 100) / (Adai)) + 1
            DacachDoan = (Hcc + Hm - bv - 1 * 100) / (slDoan - 1)
        Else
            ' Without NhaCongNghiep the height to divide is Hcc + Hm + 50 - 100, not reduced by
            ' cover, with the same round-up rule as above.
            slDoan = Math.Ceiling((Hcc + Hm + 50 - 1 * 100) / (Adai)) + 1
            DacachDoan = (Hcc + Hm + 50 - 1 * 100) / (slDoan - 1)
        End If

        Dim ToadoDai As Double
        ' CaoThap1 and CaoThap2 stay 0 unless at least 6 and 8 stirrups are drawn. When they are,
        ' they take the heights of the sixth and eighth stirrup, and the labels below are placed
        ' there.
        Dim CaoThap1 As Double = 0
        Dim CaoThap2 As Double = 0

        For i As Integer = 0 To slDoan - 1
            ToadoDai = i * DacachDoan
            ' Each stirrup is an Xc - 2bv by Yc - 2bv rectangle. Its base point is one cover in on
            ' x, but on y it is y0 plus ToadoDai with no cover added.
            AddTH14Dai(x0 + bv, y0 + ToadoDai, 0, 1 * 100, Xc - 2 * bv, Yc - 2 * bv, TenCK, SLCauKien, SoHieu3, fadai, 1, "MIVELIA.MBD.TCT.MC")
            If i = 5 Then
                CaoThap1 = ToadoDai
            End If
            If i = 7 Then
                CaoThap2 = ToadoDai
            End If
        Next
        ' The stirrup label goes at mid-width, 100 above the sixth stirrup, built from the stirrup
        ' diameter, ky_hieu_rai_thep_MD() and Adai; %%c is the AutoCAD diameter symbol code. The
        ' bar label at the eighth stirrup shows SLfaX + SLfaY bars of diameter fa with mark 1.
        KyHieuFaR(Xc / 2, CaoThap1 + 1 * 100, 1 * 100, 1 * 100, "%%c" & fadai & ky_hieu_rai_thep_MD() & Adai, SoHieu3, x0, y0)
        KyHieuFaL(bv, CaoThap2, 0, 1 * 100, (SLfaX + SLfaY) & "%%c" & fa, SoHieu1, x0, y0)

    End Sub
    ''' <summary>
    ''' Draws bottom-level bars. With TietKiem4 = 1 only added pieces are drawn at py1 + cover +
    ''' 2da: support pieces at the inner supports and both ends when Loai_DamLatNguoc is 1, span
    ''' pieces otherwise. Any other TietKiem4 draws one continuous bottom bar of sl4 bars.
    ''' </summary>
    Sub VeThep6_MongBang(TietKiem4 As Integer,
                                           ByVal x0 As Double, ByVal y0 As Double,
                                           ByVal px4 As Double, ByVal px11 As Double,
                                           ByVal py1 As Double,
                                           ByVal HD As Double,
                                           ByVal Fi4 As Double, ByVal sl4 As Integer,
                                           ByVal soHieu As String, ByVal TenCK As String, ByVal SLCK As Double,
                                           ByVal da As Double, ByVal Loai_DamLatNguoc As Integer,
                                           ByVal DanhSachListView As List(Of DanhSachInfo),
                                               ByVal BoSungGoi As Double, ByVal BoSungNhip As Double,
                                               ByVal Nhom5 As Double, ByVal Nhom6 As Double, ByVal Nhom78 As Double)
        ' The TrucHelper.TongLphu total over the axis list is subtracted at the right end, so pxR
        ' = px11 - tlChanCot - cover, while pxX = px4 + cover. These become the Xthem extensions
        ' of the two end pieces.
        Dim tlChanCot As Double = TrucHelper.TongLphu(DanhSachListView)

        Dim pxX = px4 + bv_thep_mong()
        Dim pxR = px11 - tlChanCot - bv_thep_mong()
        If TietKiem4 = 1 Then
            If Loai_DamLatNguoc = 1 Then
                VeTangCuongGoi_Trunggian(DanhSachListView, x0, y0 + py1 + bv_thep_mong() + 2 * da, TenCK, SLCK, soHieu, Fi4, sl4, "B", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
                ' End pieces here get a hook height of HD less three covers, one cover shorter
                ' than in VeThep4_MongBang.
                VeTangCuongGoi_Dau(DanhSachListView, x0, y0 + py1 + bv_thep_mong() + 2 * da, HD - 3 * bv_thep_mong(), pxX, TenCK, SLCK,
                                   soHieu, Fi4, sl4, "TL", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
                VeTangCuongGoi_Cuoi(DanhSachListView, x0, y0 + py1 + bv_thep_mong() + 2 * da, HD - 3 * bv_thep_mong(), pxR, TenCK, SLCK,
                                    soHieu, Fi4, sl4, "TR", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
            Else
                VeTangCuong_Nhip(DanhSachListView, x0, y0 + py1 + bv_thep_mong() + 2 * da, TenCK, SLCK, soHieu, Fi4, sl4, "B", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)

            End If
        Else
            ' The continuous bar is raised by 2da and its height reduced to HD - 2(cover + da).
            VeThepDamDuoi(x0, y0, px4, px11, py1 + 2 * da, HD - 2 * (bv_thep_mong() + da), Fi4, sl4, soHieu, TenCK, SLCK, Loai_DamLatNguoc)
        End If
    End Sub

    ''' <summary>
    ''' Top-level counterpart of VeThep6_MongBang at y0 + py4 - cover, with the branches swapped.
    ''' When Loai_DamLatNguoc is 1 the added top bars are span pieces; otherwise they are support
    ''' pieces, tagged BL and BR at the ends. Without TietKiem3 = 1, VeThepDamTren draws all sl3
    ''' bars continuously.
    ''' </summary>
    Sub VeThep5_MongBang(TietKiem3 As Integer,
                           ByVal x0 As Double, ByVal y0 As Double,
                                          ByVal px4 As Double, ByVal px11 As Double,
                                          ByVal py4 As Double,
                                          ByVal HD As Double,
                                          ByVal Fi3 As Double, ByVal sl3 As Integer,
                                          ByVal soHieu As String, ByVal TenCK As String, ByVal SLCK As Double,
                                           ByVal Loai_DamLatNguoc As Integer,
                                          ByVal DanhSachListView As List(Of DanhSachInfo),
                                          ByVal BoSungGoi As Double, ByVal BoSungNhip As Double,
                                               ByVal Nhom5 As Double, ByVal Nhom6 As Double, ByVal Nhom78 As Double)
        Dim tlChanCot As Double = TrucHelper.TongLphu(DanhSachListView)

        Dim pxX = px4 + bv_thep_mong()
        Dim pxR = px11 - tlChanCot - bv_thep_mong()

        If TietKiem3 = 1 Then
            If Loai_DamLatNguoc = 1 Then
                VeTangCuong_Nhip(DanhSachListView, x0, y0 + py4 - bv_thep_mong(), TenCK, SLCK, soHieu, Fi3, sl3, "T", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)

            Else
                VeTangCuongGoi_Trunggian(DanhSachListView, x0, y0 + py4 - bv_thep_mong(), TenCK, SLCK, soHieu, Fi3, sl3, "T", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
                VeTangCuongGoi_Dau(DanhSachListView, x0, y0 + py4 - bv_thep_mong(), HD - 3 * bv_thep_mong(), pxX, TenCK, SLCK,
                                       soHieu, Fi3, sl3, "BL", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
                VeTangCuongGoi_Cuoi(DanhSachListView, x0, y0 + py4 - bv_thep_mong(), HD - 3 * bv_thep_mong(), pxR, TenCK, SLCK,
                                        soHieu, Fi3, sl3, "BR", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
            End If
        Else
            VeThepDamTren(x0, y0, px4, px11, py4, HD - 2 * bv_thep_mong(), Fi3, sl3, soHieu, TenCK, SLCK, Loai_DamLatNguoc)

        End If
    End Sub
    ''' <summary>
    ''' Like VeThep5_MongBang, but with TietKiem3 = 1 two top bars are always continuous and only
    ''' sl3 - 2 become added pieces; sl3 of 2 or less adds nothing. Example: sl3 = 5 gives 2
    ''' continuous bars plus pieces of 3 bars each.
    ''' </summary>
    Sub VeThep3_MongBang(TietKiem3 As Integer,
                           ByVal x0 As Double, ByVal y0 As Double,
                              ByVal px4 As Double, ByVal px11 As Double,
                             ByVal py4 As Double,
                             ByVal HD As Double,
                             ByVal Fi3 As Double, ByVal sl3 As Integer,
                             ByVal soHieu As String, ByVal TenCK As String, ByVal SLCK As Double,
                           ByVal Loai_DamLatNguoc As Integer,
                             ByVal DanhSachListView As List(Of DanhSachInfo),
                                ByVal BoSungGoi As Double, ByVal BoSungNhip As Double,
                                               ByVal Nhom5 As Double, ByVal Nhom6 As Double, ByVal Nhom78 As Double)
        Dim tlChanCot As Double = TrucHelper.TongLphu(DanhSachListView)

        Dim pxX = px4 + bv_thep_mong()
        Dim pxR = px11 - tlChanCot - bv_thep_mong()

        If TietKiem3 = 1 Then

            ' Each branch below repeats the sl3 - 2 > 0 test, so a zero or negative count never
            ' reaches the piece routines.
            VeThepDamTren(x0, y0, px4, px11, py4, HD - 2 * bv_thep_mong(), Fi3, 2, soHieu, TenCK, SLCK, Loai_DamLatNguoc)
            If Loai_DamLatNguoc = 1 Then
                If sl3 - 2 > 0 Then
                    VeTangCuong_Nhip(DanhSachListView, x0, y0 + py4 - bv_thep_mong(), TenCK, SLCK, soHieu, Fi3, sl3 - 2, "T", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)

                End If
            Else
                If sl3 - 2 > 0 Then
                    VeTangCuongGoi_Trunggian(DanhSachListView, x0, y0 + py4 - bv_thep_mong(), TenCK, SLCK, soHieu, Fi3, sl3 - 2, "T", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
                End If
                If sl3 - 2 > 0 Then
                    ' End pieces in this routine use a hook height of HD less two covers, matching
                    ' the continuous bar, not the three covers used in VeThep5_MongBang.
                    VeTangCuongGoi_Dau(DanhSachListView, x0, y0 + py4 - bv_thep_mong(), HD - 2 * bv_thep_mong(), pxX, TenCK, SLCK,
                                        soHieu, Fi3, sl3 - 2, "BL", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
                End If
                If sl3 - 2 > 0 Then
                    VeTangCuongGoi_Cuoi(DanhSachListView, x0, y0 + py4 - bv_thep_mong(), HD - 2 * bv_thep_mong(), pxR, TenCK, SLCK,
                                         soHieu, Fi3, sl3 - 2, "BR", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
                End If

            End If

        Else
            VeThepDamTren(x0, y0, px4, px11, py4, HD - 2 * bv_thep_mong(), Fi3, sl3, soHieu, TenCK, SLCK, Loai_DamLatNguoc)

        End If
    End Sub
    ''' <summary>
    ''' Bottom counterpart of VeThep3_MongBang. With TietKiem4 = 1, VeThepDamDuoi draws two
    ''' continuous bottom bars, and the other sl4 - 2 become support pieces when Loai_DamLatNguoc is
    ''' 1, span pieces otherwise. Without it, all sl4 bars are continuous.
    ''' </summary>
    Sub VeThep4_MongBang(TietKiem4 As Integer,
                                       ByVal x0 As Double, ByVal y0 As Double,
                                          ByVal px4 As Double, ByVal px11 As Double,
                                          ByVal py1 As Double,
                                          ByVal HD As Double,
                                          ByVal Fi4 As Double, ByVal sl4 As Integer,
                                          ByVal soHieu As String, ByVal TenCK As String, ByVal SLCK As Double,
                                          ByVal da As Double, ByVal Loai_DamLatNguoc As Integer,
                                          ByVal DanhSachListView As List(Of DanhSachInfo),
                                            ByVal BoSungGoi As Double, ByVal BoSungNhip As Double,
                                               ByVal Nhom5 As Double, ByVal Nhom6 As Double, ByVal Nhom78 As Double)

        Dim tlChanCot As Double = TrucHelper.TongLphu(DanhSachListView)

        Dim pxX = px4 + bv_thep_mong()
        Dim pxR = px11 - tlChanCot - bv_thep_mong()

        If TietKiem4 = 1 Then
            VeThepDamDuoi(x0, y0, px4, px11, py1 + 2 * da, HD - 2 * (bv_thep_mong() + da), Fi4, 2, soHieu, TenCK, SLCK, Loai_DamLatNguoc)

            If Loai_DamLatNguoc = 1 Then
                If sl4 - 2 > 0 Then
                    VeTangCuongGoi_Trunggian(DanhSachListView, x0, y0 + py1 + bv_thep_mong() + 2 * da, TenCK, SLCK, soHieu, Fi4, sl4 - 2, "B", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
                End If
                If sl4 - 2 > 0 Then
                    VeTangCuongGoi_Dau(DanhSachListView, x0, y0 + py1 + bv_thep_mong() + 2 * da, HD - 2 * (bv_thep_mong()), pxX, TenCK, SLCK,
                                       soHieu, Fi4, sl4 - 2, "TL", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
                End If
                If sl4 - 2 > 0 Then
                    VeTangCuongGoi_Cuoi(DanhSachListView, x0, y0 + py1 + bv_thep_mong() + 2 * da, HD - 2 * bv_thep_mong(), pxR, TenCK, SLCK,
                                        soHieu, Fi4, sl4 - 2, "TR", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)
                End If
            Else
                If sl4 - 2 > 0 Then
                    VeTangCuong_Nhip(DanhSachListView, x0, y0 + py1 + bv_thep_mong() + 2 * da, TenCK, SLCK, soHieu, Fi4, sl4 - 2, "B", BoSungGoi, BoSungNhip, Nhom5, Nhom6, Nhom78)

                End If
            End If
        Else
            VeThepDamDuoi(x0, y0, px4, px11, py1 + 2 * da, HD - 2 * (bv_thep_mong() + da), Fi4, sl4, soHieu, TenCK, SLCK, Loai_DamLatNguoc)
        End If
    End Sub
    ''' <summary>
    ''' Draws the added bar over the first support. It runs from the first axis coordinate plus
    ''' Xthem to a cut one BoSungGoi-th of the second entry's L past that axis, with hook height M,
    ''' side ToB and mark SH.1.
    ''' </summary>
    Sub VeTangCuongGoi_Dau(ByVal DanhSachListView As List(Of DanhSachInfo),
                                             ByVal xo As Double, ByVal yo As Double, ByVal M As Double, ByVal Xthem As Double,
                                          ByVal TENCK As String, ByVal SLCK As Double,
                                          ByVal SH As String, ByVal Fi As Double, ByVal slfa As Double, ByVal ToB As String, ByVal BoSungGoi As Double, ByVal BoSungNhip As Double,
                                               ByVal Nhom5 As Double, ByVal Nhom6 As Double, ByVal Nhom78 As Double)
        Dim SoHieuThepAAA, SoHieuThepBBB, SoHieuThepCCC As Integer
        Dim SoHieuThepDDD, SoHieuThepEEE, SoHieuThepFFF As Integer
        Dim SoHieuThepGGG, SoHieuThepHHH, SoHieuThepIII As Integer

        ' DanhSoHieuThep is given the three group values and the nine mark variables. Only CCC,
        ' DDD, FFF and GGG are used here, to pick the label offset.
        DanhSoHieuThep(Nhom5, Nhom6, Nhom78, SoHieuThepAAA, SoHieuThepBBB, SoHieuThepCCC,
                                    SoHieuThepDDD, SoHieuThepEEE, SoHieuThepFFF, SoHieuThepGGG,
                                    SoHieuThepHHH, SoHieuThepIII)

        ' Two entries are needed because the cut length comes from the second one; with fewer,
        ' nothing is drawn.
        If DanhSachListView.Count < 2 Then
            Return
        End If

        Dim Xn = DanhSachListView(0).ToaDo
        ' Example: first axis at 0, second entry L 6000 and BoSungGoi 4 give a cut at 1500.
        Dim Xd2 = DanhSachListView(0).ToaDo + (1 / BoSungGoi) * DanhSachListView(1).L
        AddTH6(xo, yo, Xn + Xthem, 0, Xd2, 0, M, ToB,
                TENCK, SLCK, SH & ".1", Fi, slfa, "MIVELIA.MBD.TCT.MB")
        ' SH is a String compared with Integer marks, so Visual Basic converts it to a number for
        ' each test. CCC and GGG pass 150 as the third label argument, DDD and FFF pass -150, and
        ' any other mark gets no label.
        If SH = SoHieuThepCCC Then
            KyHieuFaR1(Xd2, 0, 1.5 * 100, 0.5 * 100, slfa & "%%c" & Fi, SH & ".1", xo, yo)
        ElseIf SH = SoHieuThepFFF Then
            KyHieuFaR1(Xd2, 0, -1.5 * 100, 0.5 * 100, slfa & "%%c" & Fi, SH & ".1", xo, yo)
        ElseIf SH = SoHieuThepDDD Then
            KyHieuFaR1(Xd2, 0, -1.5 * 100, 0.5 * 100, slfa & "%%c" & Fi, SH & ".1", xo, yo)
        ElseIf SH = SoHieuThepGGG Then
            KyHieuFaR1(Xd2, 0, 1.5 * 100, 0.5 * 100, slfa & "%%c" & Fi, SH & ".1", xo, yo)
        End If
    End Sub
    ''' <summary>
    ''' Mirror of VeTangCuongGoi_Dau for the last support. The piece runs from a cut back from the
    ''' last axis by that entry's L divided by BoSungGoi, to the axis plus Xthem, with mark SH.2.
    ''' </summary>
    Sub VeTangCuongGoi_Cuoi(ByVal DanhSachListView As List(Of DanhSachInfo),
                                            ByVal xo As Double, ByVal yo As Double, ByVal M As Double, ByVal Xthem As Double,
                                          ByVal TENCK As String, ByVal SLCK As Double,
                                          ByVal SH As String, ByVal Fi As Double, ByVal slfa As Double, ByVal ToB As String, ByVal BoSungGoi As Double, ByVal BoSungNhip As Double,
                                               ByVal Nhom5 As Double, ByVal Nhom6 As Double, ByVal Nhom78 As Double)
        Dim SoHieuThepAAA, SoHieuThepBBB, SoHieuThepCCC As Integer
        Dim SoHieuThepDDD, SoHieuThepEEE, SoHieuThepFFF As Integer
        Dim SoHieuThepGGG, SoHieuThepHHH, SoHieuThepIII As Integer

        DanhSoHieuThep(Nhom5, Nhom6, Nhom78, SoHieuThepAAA, SoHieuThepBBB, SoHieuThepCCC,
                                    SoHieuThepDDD, SoHieuThepEEE, SoHieuThepFFF, SoHieuThepGGG,
                                    SoHieuThepHHH, SoHieuThepIII)
        ' One entry is enough here because both the axis and the length come from the last entry;
        ' an empty list draws nothing.
        If DanhSachListView.Count < 1 Then
            Return
        End If

        Dim SL As Integer = DanhSachListView.Count - 1

        Dim Xn = DanhSachListView(SL).ToaDo
        ' Example: last axis at 18000, L 6000 and BoSungGoi 3 give a cut at 16000.
        Dim Xd2 = Xn - (1 / BoSungGoi) * DanhSachListView(SL).L
        Dim Xn2 = Xn
        AddTH6(xo, yo, Xd2, 0, Xn2 + Xthem, 0, M, ToB,
                TENCK, SLCK, SH & ".2", Fi, slfa, "MIVELIA.MBD.TCT.MB")
        ' The label rule matches the start piece, but uses KyHieuFaL1 anchored at the cut point.
        If SH = SoHieuThepCCC Then
            KyHieuFaL1(Xd2, 0, 1.5 * 100, 0.5 * 100, slfa & "%%c" & Fi, SH & ".2", xo, yo)
        ElseIf SH = SoHieuThepFFF Then
            KyHieuFaL1(Xd2, 0, -1.5 * 100, 0.5 * 100, slfa & "%%c" & Fi, SH & ".2", xo, yo)
        ElseIf SH = SoHieuThepDDD Then
            KyHieuFaL1(Xd2, 0, -1.5 * 100, 0.5 * 100, slfa & "%%c" & Fi, SH & ".2", xo, yo)
        ElseIf SH = SoHieuThepGGG Then
            KyHieuFaL1(Xd2, 0, 1.5 * 100, 0.5 * 100, slfa & "%%c" & Fi, SH & ".2", xo, yo)
        End If
    End Sub

End Class
