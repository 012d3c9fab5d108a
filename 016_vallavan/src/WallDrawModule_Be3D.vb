' Draws the cross-sections of tank walls in the active AutoCAD drawing and builds a steel schedule
' (CauKienInfor) for each wall, for use in a summary table. VeVachBe_3D and VeVachBe_3D_All draw
' one wall, or several walls in a row, from WallDesignData. VeMatCatGhep places every wall of one
' grid direction at its real axis coordinate, joins neighbouring walls with slab lines, and adds
' base and top-slab bars, dimensions and levels. VeMatCatGhep_CaHai runs it for X and then for Y
' into one shared list and draws a single table. Each entry point follows the same order: the
' Kiem_Tra_Ban_Quyen99 check, a point pick stopped by SYS_GET_OUT2, a document lock,
' Khoi_Tao_sxcad, then drawing inside one committed transaction. DrawWall does the shared work and
' uses ComputeWallOpeningAdj to subtract bars cut by openings.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.BE_NUOC_3D
Imports vallavan.Tao_Thep

''' <summary>
''' The module keeps no fields of its own. Each routine gets its data through parameters,
''' WallDesignData or TankGridSystem objects, and the SYS_GET_OUT2 flag read after a pick.
''' </summary>
Module WallDrawModule_Be3D

    ''' <summary>Vẽ mặt cắt một vách bể và bảng thống kê thép của vách đó.</summary>
    Public Function VeVachBe_3D(ByVal d As WallDesignData, ByVal norlazoVe As Double, ByVal tyLe As Double) As Boolean
        ' If Kiem_Tra_Ban_Quyen99 returns False, this same Active_main instance is shown as a
        ' modal AutoCAD dialog. The function then returns False before any prompt, the same result
        ' a cancelled pick gives.
        Dim app As New Active_main
        If Not app.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(app) : Return False
        End If
        ' From here on, a runtime error in any statement moves execution to the next one. The
        ' steps below therefore run in order to the end, and the function returns True whenever
        ' the pick was not cancelled.
        On Error Resume Next

        Dim pt0 As New Point3d(0, 0, 0)
        ' pt0 starts at the origin and ChonDiemChen replaces it with the picked point. The prompt
        ' text includes Ten_V, so the user sees which wall is being placed.
        ChonDiemChen(Point3d.Origin, pt0, New String() {"Chọn vị trí đặt — " & d.Ten_V & ":"})
        ' SYS_GET_OUT2 is checked right after the pick. A True value ends the call before the
        ' document is locked, so a cancelled pick adds nothing to the drawing.
        If SYS_GET_OUT2 = True Then Return False

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The lock covers both Khoi_Tao_sxcad and the transaction. The Using blocks release the
        ' lock and dispose the transaction even when drawing stops part-way.
        Using acLckDoc = acDoc.LockDocument
            Khoi_Tao_sxcad()
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                ' DrawWall draws relative to pt0 and returns the wall's schedule. The schedule is
                ' wrapped in a one-item list because DrawTable takes a list of CauKienInfor.
                Dim ck As CauKienInfor = DrawWall(d, pt0, norlazoVe, tyLe)
                Dim cks As New List(Of CauKienInfor) From {ck}
                ' The table is anchored 2850 to the right of the pick and 950 above it. For
                ' example, a pick at (10000, 0) puts the table at (12850, 950).
                CauKienInforExts.DrawTable(cks, New Point3d(pt0.X + 2850, pt0.Y + 950, 0))
                ' Commit is the last step. Disposing an AutoCAD transaction without Commit rolls
                ' back whatever was added through it.
                acTrans.Commit()
            End Using
        End Using
        Return True
    End Function

    ''' <summary>Vẽ lần lượt tất cả các vách đã thiết kế, xếp nối tiếp theo phương ngang, kèm bảng thống kê chung.</summary>
    Public Sub VeVachBe_3D_All(ByVal designed As List(Of WallDesignData), ByVal grid As TankGridSystem)
        ' An empty list returns at once, before the Kiem_Tra_Ban_Quyen99 check or any prompt.
        If designed.Count = 0 Then Exit Sub
        Dim app As New Active_main
        ' A failed check shows the Active_main dialog and skips the whole Else part. Because this
        ' is a Sub, the caller gets no result either way.
        If Not app.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(app)
        Else
            On Error Resume Next

            Dim pt0 As New Point3d(0, 0, 0)
            ' One pick fixes the start of the whole row; every wall is placed to its right on the
            ' same Y.
            ChonDiemChen(Point3d.Origin, pt0, New String() {"Chọn vị trí bắt đầu vẽ tất cả tường:"})
            If SYS_GET_OUT2 = True Then Exit Sub

            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Using acLckDoc = acDoc.LockDocument
                Khoi_Tao_sxcad()
                ' offsetX adds up the horizontal step from wall to wall. allCks gathers every
                ' schedule for one shared table. lastPt keeps the last wall's insertion point,
                ' which is where the table is anchored.
                Dim offsetX As Double = 0
                Dim allCks As New List(Of CauKienInfor)
                Dim lastPt As New Point3d(pt0.X, pt0.Y, 0)
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    For Each wd As WallDesignData In designed
                        ' TY_LE_HINH multiplies both the outline width and the 3000 gap, so a
                        ' design with TY_LE_HINH = 2 pushes the next wall twice as far.
                        Dim tl As Integer = wd.TY_LE_HINH
                        Dim mep As Double = 700
                        Dim wWidth As Double
                        ' The width matches the outline DrawWall draws: 2·mep + B for the "Vách
                        ' giữa" outline, TAI_DAY (when cTAI_DAY) + B + mep otherwise. With B = 300
                        ' and tl = 1, a "Vách giữa" wall is 1700 wide and the next one starts 1700
                        ' + 3000 = 4700 further right.
                        If wd.LOAI_VACH = "Vách giữa" Then
                            wWidth = (2 * mep + wd.B_THANH_V) * tl
                        Else
                            Dim tai As Double = If(wd.cTAI_DAY, wd.TAI_DAY, 0)
                            wWidth = (tai + wd.B_THANH_V + mep) * tl
                        End If
                        Dim ptW As New Point3d(pt0.X + offsetX, pt0.Y, 0)
                        ' Every wall here uses the grid's NorlazoVeThep and TyLeBanVe instead of
                        ' values from its own design, so all walls share one bar offset and one
                        ' drawing scale.
                        allCks.Add(DrawWall(wd, ptW, grid.NorlazoVeThep, grid.TyLeBanVe))
                        lastPt = ptW
                        offsetX += wWidth + 3000 * tl
                    Next
                    ' The table follows the last wall's insertion point, not the end of the row,
                    ' using the same 2850/950 offsets as VeVachBe_3D.
                    CauKienInforExts.DrawTable(allCks, New Point3d(lastPt.X + 2850, lastPt.Y + 950, 0))
                    acTrans.Commit()
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Vẽ mặt cắt một vách (vách giữa, vách biên hoặc vách biên đối xứng) tại điểm pt
    ''' và trả về thống kê thép của vách.
    ''' </summary>
    Friend Function DrawWall(ByVal d As WallDesignData, ByVal pt As Point3d, ByVal norlazoVe As Double, ByVal tyLe As Double,
                             Optional ByVal skipNetCatDay As Boolean = False,
                             Optional ByVal skipNetCatNap As Boolean = False,
                             Optional ByVal skipTitle As Boolean = False,
                             Optional ByVal skipVerticalDim As Boolean = False,
                             Optional ByVal extraDimY As Double = 0,
                             Optional ByVal skipVatGocLabel As Boolean = False) As CauKienInfor
        ' pt is rounded to whole units first. Polylines, blocks and labels below receive
        ' CInt(pt.X)/CInt(pt.Y), while lines, dimensions and bars receive the Double values, so
        ' rounding gives both groups one origin.
        pt = New Point3d(Math.Round(pt.X), Math.Round(pt.Y), 0)
        ' The optional flags let VeMatCatGhep set walls edge to edge: they drop the slab break
        ' marks, the title, the left vertical dimension chain (checked in the "Vách giữa" branch)
        ' and the chamfer-bar labels. extraDimY moves the horizontal dimension row. With the
        ' defaults the wall is drawn as a standalone section.
        Dim tenV As String = d.Ten_V
        Dim L_V As Double = CDbl(CDec(d.L_V))
        Dim SL_V As Double = d.SL_V
        Dim CDD As Double = CDbl(CDec(d.CDD_V))
        Dim H_NAP As Double = CDbl(CDec(d.H_NAP_V))
        Dim H_DAY As Double = CDbl(CDec(d.H_DAY_V))
        Dim B As Double = CDbl(CDec(d.B_THANH_V))
        ' Each optional value becomes 0 when its flag (cV_NAP_TRONG, cTAI_DAY and so on) is False,
        ' so the outline formulas can add them unconditionally. With cV_DAY_TRONG off, for
        ' example, points 4 and 5 coincide at the corner and no chamfer appears.
        Dim vNapTrong As Double = CDbl(If(d.cV_NAP_TRONG, CDec(d.V_NAP_TRONG), 0D))
        Dim vNapNgoai As Double = CDbl(If(d.cV_NAP_NGOAI, CDec(d.V_NAP_NGOAI), 0D))
        Dim vDayTrong As Double = CDbl(If(d.cV_DAY_TRONG, CDec(d.V_DAY_TRONG), 0D))
        Dim vDayNgoai As Double = CDbl(If(d.cV_DAY_NGOAI, CDec(d.V_DAY_NGOAI), 0D))
        Dim taiDay As Double = CDbl(If(d.cTAI_DAY, CDec(d.TAI_DAY), 0D))
        Dim machNgungTren As Double = CDbl(CDec(d.Mach_Ngung_tren))
        Dim machNgungDuoi As Double = CDbl(CDec(d.Mach_Ngung_duoi))
        ' bv is the distance kept between a bar and the concrete face it follows. It also shortens
        ' the scheduled lengths, as in L2_Doc = CDD - 2·bv.
        Dim bv As Double = CDbl(CDec(norlazoVe))
        Dim tyLeHinh As Double = d.TY_LE_HINH
        ' Val reads the leading number of the text: "12" gives 12, and text without leading digits
        ' gives 0. The FA values are printed after the %%c diameter code and the …a values after
        ' "a" in the labels.
        Dim FA1 As Double = Val(d.FA1_V)
        Dim FA1a As Double = Val(d.FA1_V_a)
        Dim FA2 As Double = Val(d.FA2_V)
        Dim FA2a As Double = Val(d.FA2_V_a)
        Dim FA3 As Double = Val(d.FA3_V)
        ' FA3a is not parsed from text. It is FA2a doubled when FA3_V_a equals "2A", and FA2a
        ' otherwise, so FA3a / FA2a is 2 or 1 for any non-zero FA2a.
        Dim FA3a As Double = If(d.FA3_V_a = "2A", 2, 1) * FA2a
        Dim FA4 As Double = Val(d.FA4_V)
        Dim FA4a As Double = Val(d.FA4_V_a)
        ' mep is a fixed 700 of slab drawn beyond each wall face. GetWallLocalWidth,
        ' GetWallCenterlineLocalX and the two GetWallDimEnd helpers repeat the same 700, so all of
        ' them must change together.
        Dim mep As Double = 700
        ' The dimension style, the spacing between dimension rows and the text height all follow
        ' tyLe. At tyLe = 50, dimDelta is 250 and hText is 125.
        Khoi_Tao_Dim_Style(CInt(tyLe))
        Dim dimDelta As Double = tyLe * 5
        Dim hText As Double = tyLe * 2.5
        ' Any VatLieu other than "Gạch" is treated as concrete. For "Gạch" the wall is only
        ' hatched with ANSI31: no bars, labels, joints or schedule rows are produced, and the
        ' returned Steels list stays empty.
        Dim laBeTong As Boolean = d.VatLieu <> "Gạch"
        ' slCK is assigned only inside the IsMirrored branch, where it carries CInt(SL_V) into the
        ' bar calls.
        Dim slCK As Integer

        ' One of three outlines is chosen. "Vách giữa" is used only on an exact LOAI_VACH match;
        ' any other value goes to the one-sided outline, or to its reflection when IsMirrored is
        ' set.
        If d.LOAI_VACH = "Vách giữa" Then
            '--- VÁCH GIỮA: có đáy và nắp ở cả hai bên ---
            Dim xs(17) As Double
            ' Index 0 of xs/ys is unused; points 1-16 walk round the section. 1-2 is the
            ' underside, 3-8 the right face with a lower chamfer (4-5) and an upper chamfer (6-7),
            ' 9-10 the top, and 11-16 the matching left face. With mep 700, B 300, H_DAY 300, CDD
            ' 3000, H_NAP 200 and 100 chamfers, the faces are at x = 700 and 1000 and the right
            ' face runs from y = 400 to 2700.
            Dim ys(17) As Double
            xs(1) = 0 : ys(1) = 0
            xs(2) = 2 * mep + B : ys(2) = 0
            xs(3) = xs(2) : ys(3) = H_DAY
            xs(4) = mep + B + vDayTrong : ys(4) = ys(3)
            xs(5) = mep + B : ys(5) = H_DAY + vDayTrong
            xs(6) = xs(5) : ys(6) = CDD - H_NAP - vNapTrong
            xs(7) = mep + B + vNapTrong : ys(7) = CDD - H_NAP
            xs(8) = xs(2) : ys(8) = ys(7)
            xs(9) = xs(2) : ys(9) = CDD
            xs(10) = 0 : ys(10) = ys(9)
            xs(11) = xs(10) : ys(11) = ys(8)
            xs(12) = mep - vNapNgoai : ys(12) = ys(11)
            xs(13) = mep : ys(13) = CDD - H_NAP - vNapNgoai
            xs(14) = mep : ys(14) = H_DAY + vDayNgoai
            xs(15) = mep - vDayNgoai : ys(15) = ys(4)
            xs(16) = xs(1) : ys(16) = ys(3)
            Dim coNap As Boolean = d.cH_NAP_V
            If Not coNap Then
                ys(6) = ys(9)
                ys(7) = ys(9)
                ys(8) = ys(9)
                ys(13) = ys(10)
                ys(12) = ys(10)
                ys(11) = ys(10)
                xs(7) = xs(6)
                xs(8) = xs(6)
                xs(9) = xs(6)
                xs(10) = xs(13)
                xs(11) = xs(13)
                xs(12) = xs(13)
            End If
            ' The outline is drawn as two six-point polylines, left face 11→16 and right face 3→8,
            ' plus separate lines for the underside 1-2 and the top 9-10. AddPL6 receives every
            ' coordinate through CInt, so fractional sizes are rounded.
            AddPL6(CInt(xs(11)), CInt(ys(11)), CInt(xs(12)), CInt(ys(12)), CInt(xs(13)), CInt(ys(13)), CInt(xs(14)), CInt(ys(14)), CInt(xs(15)), CInt(ys(15)), CInt(xs(16)), CInt(ys(16)), LA_BT(), 2, False, CInt(pt.X), CInt(pt.Y))
            AddPL6(CInt(xs(3)), CInt(ys(3)), CInt(xs(4)), CInt(ys(4)), CInt(xs(5)), CInt(ys(5)), CInt(xs(6)), CInt(ys(6)), CInt(xs(7)), CInt(ys(7)), CInt(xs(8)), CInt(ys(8)), LA_BT(), 2, False, CInt(pt.X), CInt(pt.Y))
            Addline1(xs(1), ys(1), xs(2), ys(2), LA_BT(), pt.X, pt.Y, Nothing)
            Addline1(xs(9), ys(9), xs(10), ys(10), LA_BT(), pt.X, pt.Y, Nothing)
            ' NetCatY marks the ends of the slab stubs. The bottom marks appear at both ends
            ' unless skipNetCatDay is set; the top marks appear only with a top slab and when
            ' skipNetCatNap is False.
            If Not skipNetCatDay Then NetCatY(xs(1), ys(1), xs(16), ys(16), LA_KHAC(), 30, pt.X, pt.Y)
            If coNap AndAlso Not skipNetCatNap Then
                NetCatY(xs(11), ys(11), xs(10), ys(10), LA_KHAC(), 30, pt.X, pt.Y)
                NetCatY(xs(8), ys(8), xs(9), ys(9), LA_KHAC(), 30, pt.X, pt.Y)
            End If
            If Not skipNetCatDay Then NetCatY(xs(2), ys(2), xs(3), ys(3), LA_KHAC(), 30, pt.X, pt.Y)
            If Not laBeTong Then
                ' The hatch fills the wall between faces xs(14) and xs(5). It runs from the bottom
                ' slab top up to the top-slab underside, or to the full height CDD when there is
                ' no top slab.
                Dim yHatch As Double = If(coNap, CDD - H_NAP, CDD)
                HacthHCN(xs(14), H_DAY, xs(5), yHatch, LA_KHAC(), LA_KHAC(), "ANSI31", False, CDec(hatch_bt_MD() * 2), pt.X, pt.Y)
            End If

            ' L_M is Neo_thep_MD() times the FA1 diameter and serves as every hook or extension
            ' length in this wall. A factor of 40 with FA1 = 12, for example, gives 480.
            Dim L_M As Double = CDbl(Neo_thep_MD() * FA1)
            ' L2_Doc is the straight part of a vertical bar with a top slab: the full height less
            ' bv at each end, e.g. 3000 - 60 = 2940.
            Dim L2_Doc As Integer = CInt(CDD - 2 * bv)
            ' Vertical bars along the length: L_V / FA1a rounded (Math.Round sends .5 to the even
            ' number) plus one. L_V 3000 with FA1a 200 gives 16, while 2500 / 200 = 12.5 gives 12
            ' + 1 = 13.
            Dim SL_Doc As Double = Math.Round(L_V / FA1a, 0) + 1
            Dim L2_Ngang As Integer = CInt(L_V - 2 * bv)
            ' The scheduled horizontal count uses the full height CDD, while the rows drawn below
            ' cover only CDD - H_NAP - H_DAY. CDD 3000 with FA2a 200 gives 16.
            Dim SL_Ngang As Double = Math.Round(CDD / FA2a, 0) + 1
            Dim cauKien As New CauKienInfor With {.TenCK = tenV, .SoluongCK = CInt(SL_V).ToString(), .Steels = New List(Of SteelInfor)}

            '--- Thép đứng lớp 1 ---
            Dim lechMotLop As Double = If(d.cMotLopThep, B / 2 - bv, 0)
            ' With cMotLopThep a single layer is drawn, and lechMotLop moves it B/2 - bv in from
            ' the left face (120 for B = 300, bv = 30) so it lies near mid-thickness. Otherwise
            ' lechMotLop is 0.
            Dim xA(5) As Double
            Dim yA(5) As Double
            ' Layer 1 is defined by two points: the underside at L_M outside the left face line
            ' (xs(14) + lechMotLop - L_M), and the top at 2·bv right of the upper face line
            ' xs(13).
            xA(1) = xs(14) + lechMotLop - L_M
            yA(1) = ys(1)
            xA(2) = xs(13) + lechMotLop + 2 * bv
            ' The top point is raised by L_M + bv only when there is no top slab and cThepCho is
            ' set, so the drawn bar projects above the wall. In every other case it stops on the
            ' top line.
            yA(2) = ys(10) + If(coNap OrElse Not d.cThepCho, 0, L_M + bv)
            If laBeTong Then
                ' With a top slab the TH9R shape is drawn, otherwise TH6R. The schedule below
                ' makes the same choice (TH.9 or TH.6), so the drawing and the schedule must be
                ' changed together.
                If coNap Then
                    mdl_thep_thay_doi_chieu_dai.AddTH9R(pt.X, pt.Y, xA(1), yA(1), xA(2), yA(2), bv, 4, tenV, CInt(SL_V).ToString(), "1", FA1, SL_Doc, "MIVELIA.MBD.TCT.MB")
                Else
                    mdl_thep_thay_doi_chieu_dai.AddTH6R(pt.X, pt.Y, xA(1), yA(1), xA(2), yA(2), bv, 4, tenV, CInt(SL_V).ToString(), "1", FA1, SL_Doc, "MIVELIA.MBD.TCT.MB")
                End If
            End If
            '--- Thép đứng lớp 2 ---
            If laBeTong AndAlso Not d.cMotLopThep Then
                ' Layer 2 follows the right face and exists only for concrete with two layers. Its
                ' top point lies L_M right of xs(6), and its bottom point 2·bv left of xs(5) on
                ' the underside.
                Dim xB(5) As Double
                Dim yB(5) As Double
                xB(1) = xs(6) + L_M
                yB(1) = ys(9) + If(coNap OrElse Not d.cThepCho, 0, L_M + bv)
                xB(2) = xs(5) - 2 * bv
                yB(2) = ys(2)
                If coNap Then
                    mdl_thep_thay_doi_chieu_dai.AddTH9R(pt.X, pt.Y, xB(1), yB(1), xB(2), yB(2), bv, 3, tenV, CInt(SL_V).ToString(), "1", FA1, SL_Doc, "MIVELIA.MBD.TCT.MB")
                Else
                    mdl_thep_thay_doi_chieu_dai.AddTH6R(pt.X, pt.Y, xB(1), yB(1), xB(2), yB(2), bv, 3, tenV, CInt(SL_V).ToString(), "1", FA1, SL_Doc, "MIVELIA.MBD.TCT.MB")
                End If
            End If

            '--- Thép ngang (mặt cắt) ---
            Dim stepTC As Double = FA2 / 12
            ' The clear height CDD - H_NAP - H_DAY is split into soKhoang equal gaps no larger
            ' than FA2a. Using the earlier example, 2500 / 200 = 12.5 rounds up to 13 gaps of
            ' about 192.3.
            Dim soKhoang As Double = Math.Ceiling((CDD - H_NAP - H_DAY) / FA2a)
            Dim buocDoc As Double = (CDD - H_NAP - H_DAY) / soKhoang
            ' stepTC = FA2 / 12 scales the section blocks with the bar diameter. lenTC (10·stepTC)
            ' and xTC = bv + lenTC set the row's distance from the face, e.g. FA2 = 12 and bv = 30
            ' give lenTC 10 and xTC 40.
            Dim lenTC As Double = stepTC * 20 / 2
            Dim xTC As Double = bv + lenTC
            If laBeTong Then
                ' k runs from 0 to soKhoang inclusive, so each face gets soKhoang + 1 rows (14 in
                ' the example). Odd rows use BLOCK.TC_1 and even rows BLOCK.TC, so neighbouring
                ' rows alternate.
                For k As Integer = 0 To CInt(soKhoang)
                    Dim yK As Double = k * buocDoc
                    Dim tenBlock As String = If(k Mod 2 <> 0, "BLOCK.TC_1", "BLOCK.TC")
                    mdl_thep_thay_doi_chieu_dai.AddTH9MC_SC(pt.X + xs(14) + lechMotLop + xTC, pt.Y + ys(15) + yK, L_M, L2_Ngang, L_M, tenV, CInt(SL_V).ToString(), "2", FA2, 1, soKhoang + 1, stepTC, tenBlock, "MIVELIA.MBD.TCT.MC")
                    If Not d.cMotLopThep Then
                        ' The second face's row starts lenTC inside xs(5) - bv, mirroring the
                        ' first face's offset from xs(14).
                        mdl_thep_thay_doi_chieu_dai.AddTH9MC_SC(pt.X + xs(5) - bv - lenTC, pt.Y + ys(4) + yK, L_M, L2_Ngang, L_M, tenV, CInt(SL_V).ToString(), "2", FA2, 1, soKhoang + 1, stepTC, tenBlock, "MIVELIA.MBD.TCT.MC")
                    End If
                Next
            End If

            '--- Thép đai (thép số 3) ---
            Dim buocTT As Integer = CInt(FA3a / FA2a)
            ' buocTT (1 or 2, see FA3a) is the step in bar rows and columns between cross bars.
            ' slTT stays 0 when no cross bars are drawn.
            Dim slTT As Double = 0
            If laBeTong AndAlso Not d.cMotLopThep Then
                ' Cross bars are drawn on every buocTT-th row from m = 0 up to soKhoang. Each row
                ' carries slM bars over L_V - 2·B at buocTT·FA1a spacing, spanning from the right
                ' face xs(5) to the left face xs(14).
                For m As Double = 0 To soKhoang Step buocTT
                    Dim yM As Double = m * (CDD - H_NAP - H_DAY) / soKhoang
                    Dim slM As Double = Math.Round((L_V - 2 * B) / (buocTT * FA1a), 0) + 1
                    mdl_thep_thay_doi_chieu_dai.AddTH3M(pt.X, pt.Y, xs(5), ys(4) + yM, xs(14), ys(15) + yM, B - 2 * bv, bv, "B", tenV, CInt(SL_V).ToString(), "3", FA3, slM, "MIVELIA.MBD.TCT.MB")
                Next
                ' slTT repeats the drawn count. soKhoang 13 with buocTT 2 gives Floor(6.5) + 1 = 7
                ' rows (m = 0, 2, …, 12). L_V 3000, B 300 and FA1a 200 give 2400 / 400 + 1 = 7
                ' bars per row, so 49 in all.
                slTT = (Math.Floor(soKhoang / buocTT) + 1) * (Math.Round((L_V - 2 * B) / (buocTT * FA1a), 0) + 1)
            End If

            '--- Thép vát góc ---
            Dim bvCheo As Double = Math.Sqrt(Math.Pow(bv, 2) + Math.Pow(bv, 2))
            ' bvCheo is bv·√2 (about 42.4 for bv = 30) and shifts the diagonal ends of the chamfer
            ' bars. Each chamfer bar has four points: 2 and 3 bound the diagonal, 1 is a 400 leg
            ' below 2, and 4 a 400 leg beside 3. The schedule uses 400 for L1 and L3.
            Dim xG7(5) As Double
            Dim yG7(5) As Double
            xG7(2) = xs(13) + bv
            yG7(2) = ys(6) - (B - bv) + bvCheo
            yG7(3) = ys(9) - bv
            xG7(3) = xs(7) + (H_NAP - bv) - bvCheo
            xG7(1) = xG7(2)
            yG7(1) = yG7(2) - 400
            xG7(4) = xG7(3) + 400
            yG7(4) = yG7(3)
            ' SH 6 and SH 7 belong to the top corners and are drawn only with a top slab. SH 4 and
            ' SH 5 at the bottom need only concrete and cTHEP_VAT_GOC.
            If laBeTong AndAlso d.cTHEP_VAT_GOC AndAlso coNap Then
                mdl_thep_thay_doi_chieu_dai.AddTH39(pt.X, pt.Y, xG7(1), yG7(1), xG7(2), yG7(2), xG7(3), yG7(3), xG7(4), yG7(4), tenV, CInt(SL_V).ToString(), "7", FA4, SL_Doc, "MIVELIA.MBD.TCT.MB")
            End If
            Dim xG6(5) As Double
            Dim yG6(5) As Double
            xG6(2) = xs(6) - bv
            yG6(2) = ys(13) - (B - bv) + bvCheo
            yG6(3) = ys(9) - bv
            xG6(3) = xs(12) - (H_NAP - bv) + bvCheo
            xG6(1) = xG6(2)
            yG6(1) = yG6(2) - 400
            xG6(4) = xG6(3) - 400
            yG6(4) = yG6(3)
            If laBeTong AndAlso d.cTHEP_VAT_GOC AndAlso coNap Then
                mdl_thep_thay_doi_chieu_dai.AddTH39(pt.X, pt.Y, xG6(1), yG6(1), xG6(2), yG6(2), xG6(3), yG6(3), xG6(4), yG6(4), tenV, CInt(SL_V).ToString(), "6", FA4, SL_Doc, "MIVELIA.MBD.TCT.MB")
            End If
            ' The bottom chamfer bars flip the top ones vertically: point 1 lies 400 above point
            ' 2, and the leg at point 4 runs along the bottom slab.
            Dim xG5(5) As Double
            Dim yG5(5) As Double
            xG5(2) = xs(14) + bv
            yG5(2) = ys(5) + (B - bv) - bvCheo
            yG5(3) = ys(2) + bv
            xG5(3) = xs(4) + (H_DAY - bv) - bvCheo
            xG5(1) = xG5(2)
            yG5(1) = yG5(2) + 400
            xG5(4) = xG5(3) + 400
            yG5(4) = yG5(3)
            If laBeTong AndAlso d.cTHEP_VAT_GOC Then
                mdl_thep_thay_doi_chieu_dai.AddTH39(pt.X, pt.Y, xG5(1), yG5(1), xG5(2), yG5(2), xG5(3), yG5(3), xG5(4), yG5(4), tenV, CInt(SL_V).ToString(), "5", FA4, SL_Doc, "MIVELIA.MBD.TCT.MB")
            End If
            Dim xG4(5) As Double
            Dim yG4(5) As Double
            xG4(2) = xs(5) - bv
            yG4(2) = ys(14) + (B - bv) - bvCheo
            yG4(3) = ys(1) + bv
            xG4(3) = xs(15) - (H_DAY - bv) + bvCheo
            xG4(1) = xG4(2)
            yG4(1) = yG4(2) + 400
            xG4(4) = xG4(3) - 400
            yG4(4) = yG4(3)
            If laBeTong AndAlso d.cTHEP_VAT_GOC Then
                mdl_thep_thay_doi_chieu_dai.AddTH39(pt.X, pt.Y, xG4(1), yG4(1), xG4(2), yG4(2), xG4(3), yG4(3), xG4(4), yG4(4), tenV, CInt(SL_V).ToString(), "4", FA4, SL_Doc, "MIVELIA.MBD.TCT.MB")
            End If

            '--- Ký hiệu thép ---
            If laBeTong Then
                ' Each label is "%%c" (the AutoCAD diameter code), then the diameter, "a" and the
                ' spacing; FA1 = 12 with FA1a = 200 prints ⌀12a200. SH 1 is labelled 3.5 row gaps
                ' above the lower chamfer top, SH 2 six gaps up.
                Dim ghiChu1 As String = "%%c" & FA1 & "a" & FA1a
                KH_TyLe_Be3D.KHT_1_TyLe(CInt(xs(13) + lechMotLop + bv), CInt(ys(15) + 3.5 * buocDoc), LA_KHAC(), LA_TEXT(), ghiChu1, "1", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                Dim ghiChu2 As String = "%%c" & FA2 & "a" & FA2a
                KH_TyLe_Be3D.KHT_2_TyLe(CInt(xs(13) + lechMotLop + xTC), CInt(ys(15) + 6 * buocDoc), LA_KHAC(), LA_TEXT(), ghiChu2, "2", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                If Not d.cMotLopThep Then
                    Dim ghiChu3 As String = "%%c" & FA3 & "a" & FA3a
                    ' kTT rounds 7 to a multiple of buocTT, so the SH 3 label lands on a row that
                    ' has cross bars: buocTT 2 gives 2·Round(3.5) = 8, and buocTT 1 gives 7.
                    Dim kTT As Double = buocTT * Math.Round(7 / buocTT, 0)
                    KH_TyLe_Be3D.KHT_3_TyLe(CInt(xs(13) + bv), CInt(ys(15) + kTT * buocDoc), LA_KHAC(), LA_TEXT(), ghiChu3, "3", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                End If
                ' skipVatGocLabel removes all chamfer labels. SH 6 and SH 7 are labelled only with
                ' a top slab, matching where those bars are drawn.
                If d.cTHEP_VAT_GOC AndAlso Not skipVatGocLabel Then
                    Dim ghiChu4 As String = "%%c" & FA4 & "a" & FA4a
                    KH_TyLe_Be3D.KHT_6_TyLe(CInt(xG4(3)), CInt(yG4(3)), LA_KHAC(), LA_TEXT(), ghiChu4, "4", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                    KH_TyLe_Be3D.KHT_7_TyLe(CInt(xG5(3)), CInt(yG5(3)), LA_KHAC(), LA_TEXT(), ghiChu4, "5", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                    If coNap Then
                        KH_TyLe_Be3D.KHT_8_TyLe(CInt(xG6(3)), CInt(yG6(3)), LA_KHAC(), LA_TEXT(), ghiChu4, "6", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                        KH_TyLe_Be3D.KHT_9_TyLe(CInt(xG7(3)), CInt(yG7(3)), LA_KHAC(), LA_TEXT(), ghiChu4, "7", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                    End If
                End If
            End If

            '--- Kích thước ---
            If Not skipVerticalDim Then
                ' The left chain measures underside to slab top (16), lower chamfer (14), clear
                ' face (13), upper chamfer (12) and top slab (10) one dimDelta out. The overall
                ' height sits one row further out.
                AddDimSXC(xs(1) - dimDelta, ys(1), xs(16) - dimDelta, ys(16), xs(1) - 2 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
                AddDimSXC(xs(1) - dimDelta, ys(16), xs(1) - dimDelta, ys(14), xs(1) - 2 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
                AddDimSXC(xs(1) - dimDelta, ys(14), xs(1) - dimDelta, ys(13), xs(1) - 2 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
                AddDimSXC(xs(1) - dimDelta, ys(13), xs(1) - dimDelta, ys(12), xs(1) - 2 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
                AddDimSXC(xs(1) - dimDelta, ys(12), xs(1) - dimDelta, ys(10), xs(1) - 2 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
                AddDimSXC(xs(1) - 2 * dimDelta, ys(1), xs(1) - 2 * dimDelta, ys(10), xs(1) - 3 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            End If
            ' The horizontal chain measures the left chamfer, the wall thickness and the right
            ' chamfer below the underside. extraDimY moves the whole row; VeMatCatGhep uses it to
            ' share the row of its span dimensions.
            AddDimSXC(xs(15), ys(1) - dimDelta + extraDimY, xs(14), ys(1) - dimDelta + extraDimY, 0, ys(1) - 2 * dimDelta + extraDimY, 0, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(14), ys(1) - dimDelta + extraDimY, xs(5), ys(1) - dimDelta + extraDimY, 0, ys(1) - 2 * dimDelta + extraDimY, 0, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(5), ys(1) - dimDelta + extraDimY, xs(4), ys(1) - dimDelta + extraDimY, 0, ys(1) - 2 * dimDelta + extraDimY, 0, pt.X, pt.Y, tyLe)

            '--- Tên mặt cắt ---
            Dim xTitle As Double = (xs(1) + xs(2)) / 2
            ' The title is centred on the outline width, 600 above yG6(3), which lies bv below the
            ' top. Its second line shows SL_V and L_V in metres, e.g. L_V 3250 prints "3.25".
            If Not skipTitle Then
                AddTextSXC(xTitle, yG6(3) + 600 + 2 * hText, "%%UMẶT CẮT VÁCH " & tenV, hText, LA_TEXT(), 0.7, 0, pt.X, pt.Y, True)
                AddTextSXC(xTitle, yG6(3) + 600, "(SL:" & SL_V & " L= " & (L_V / 1000).ToString("0.##") & " m)", hText, LA_TEXT(), 0.7, 0, pt.X, pt.Y, True)
            End If

            '--- Mạch ngừng ---
            If laBeTong Then
                ' Each NGAN.NUOC block sits at mid-thickness, scaled by TY_LE_HINH: one
                ' machNgungDuoi above the lower chamfer top, the other machNgungTren below the
                ' top-slab underside. A line across the wall is drawn at each height.
                mdl_vach_be.Insert_Block_scale(CInt(xs(14) + B / 2), CInt(ys(5) + machNgungDuoi), "NGAN.NUOC", CDec(tyLeHinh), CInt(pt.X), CInt(pt.Y))
                Addline1(xs(14), ys(5) + machNgungDuoi, xs(5), ys(5) + machNgungDuoi, LA_KHAC(), pt.X, pt.Y, Nothing)
                mdl_vach_be.Insert_Block_scale(CInt(xs(14) + B / 2), CInt(ys(7) - machNgungTren), "NGAN.NUOC", CDec(tyLeHinh), CInt(pt.X), CInt(pt.Y))
                Addline1(xs(13), ys(7) - machNgungTren, xs(6), ys(7) - machNgungTren, LA_KHAC(), pt.X, pt.Y, Nothing)
            End If

            '--- Thống kê thép ---
            If laBeTong Then
                ' soLop multiplies the SH 1 and SH 2 counts and their opening pieces: it is 1 with
                ' cMotLopThep and 2 otherwise. SH 3 counts are not multiplied.
                Dim soLop As Integer = If(d.cMotLopThep, 1, 2)
                ' ComputeWallOpeningAdj returns how many vertical and horizontal bars the openings
                ' cut, plus the shorter pieces that replace them. The main rows below are reduced
                ' by those counts, and the pieces become extra rows.
                Dim adj As WallOpeningSteelAdj = ComputeWallOpeningAdj(d.WallOpenings, CDD, L_V, bv, L_M, FA1, FA1a, coNap, d.cThepCho, FA2, FA2a, buocTT)
                Dim st1 As New SteelInfor
                st1.SH = "1"
                st1.DK = CInt(FA1).ToString()
                ' Math.Max keeps the count from going below zero when openings cut more bars than
                ' SL_Doc. SL1 is the count per wall and SLA multiplies it by SL_V. For example, 16
                ' bars with 4 cut, two layers and SL_V 3 give SL1 = 24 and SLA = 72.
                Dim sl1 As Integer = CInt(Math.Max(0, SL_Doc - adj.nAffected1))
                st1.SL1 = (soLop * sl1).ToString()
                st1.SLA = CInt(soLop * sl1 * SL_V).ToString()
                If coNap Then
                    st1.Block = "TH.9"
                    st1.L1 = CInt(L_M).ToString()
                    st1.L2 = L2_Doc.ToString()
                    st1.L3 = CInt(L_M).ToString()
                    ' With a top slab the bar is TH.9: L_M, then L2_Doc, then L_M. The summed
                    ' length and the diameter go to mdl_ve.Hieu_Chinh_Chieu_Dai to produce the DAI
                    ' column.
                    st1.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(L_M) + L2_Doc + CInt(L_M), CInt(FA1))).ToString()
                Else
                    ' Without a top slab the bar is TH.6 with one L_M leg and a straight part of
                    ' CDD - bv, plus L_M when cThepCho adds the projection drawn above the wall.
                    ' CDD 3000, bv 30 and L_M 480 give 2970 or 3450.
                    Dim L2_Cho As Double = CDD - bv + If(d.cThepCho, L_M, 0)
                    st1.Block = "TH.6"
                    st1.L1 = CInt(L_M).ToString()
                    st1.L2 = CInt(L2_Cho).ToString()
                    st1.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(L_M) + CInt(L2_Cho), CInt(FA1))).ToString()
                End If
                st1.Convert()
                cauKien.Steels.Add(st1)
                ' Each replacement piece becomes its own row named 1a, 1b, … (Chr(97) is "a"). One
                ' opening adds two pieces, so a second opening continues at 1c.
                For iSeg As Integer = 0 To adj.segs1.Count - 1
                    Dim seg As WallSteelSeg = adj.segs1(iSeg)
                    Dim stS As New SteelInfor
                    stS.SH = "1" & Chr(97 + iSeg)
                    stS.Block = seg.Block
                    stS.DK = CInt(FA1).ToString()
                    stS.SL1 = (soLop * seg.Count).ToString()
                    stS.SLA = CInt(soLop * seg.Count * SL_V).ToString()
                    stS.L1 = seg.L1
                    stS.L2 = seg.L2
                    stS.DAI = CInt(seg.DAI).ToString()
                    stS.Convert()
                    cauKien.Steels.Add(stS)
                Next
                Dim st2 As New SteelInfor
                st2.Block = "TH.9"
                st2.SH = "2"
                st2.DK = CInt(FA2).ToString()
                ' nAffected2 comes from the merged opening heights, so openings at the same level
                ' reduce this count only once.
                Dim sl2 As Integer = CInt(Math.Max(0, SL_Ngang - adj.nAffected2))
                st2.SL1 = (soLop * sl2).ToString()
                st2.SLA = CInt(soLop * sl2 * SL_V).ToString()
                st2.L1 = CInt(L_M).ToString()
                st2.L2 = L2_Ngang.ToString()
                st2.L3 = CInt(L_M).ToString()
                st2.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(L_M) + L2_Ngang + CInt(L_M), CInt(FA2))).ToString()
                st2.Convert()
                cauKien.Steels.Add(st2)
                ' Horizontal pieces are named 2a, 2b, … in the same way, two per opening.
                For iSeg As Integer = 0 To adj.segs2.Count - 1
                    Dim seg As WallSteelSeg = adj.segs2(iSeg)
                    Dim stS As New SteelInfor
                    stS.SH = "2" & Chr(97 + iSeg)
                    stS.Block = seg.Block
                    stS.DK = CInt(FA2).ToString()
                    stS.SL1 = (soLop * seg.Count).ToString()
                    stS.SLA = CInt(soLop * seg.Count * SL_V).ToString()
                    stS.L1 = seg.L1
                    stS.L2 = seg.L2
                    stS.DAI = CInt(seg.DAI).ToString()
                    stS.Convert()
                    cauKien.Steels.Add(stS)
                Next
                If Not d.cMotLopThep Then
                    ' Cross bars inside openings are taken off slTT. The row carries M = "60", and
                    ' its length adds 120 to the clear thickness B - 2·bv before
                    ' Hieu_Chinh_Chieu_Dai.
                    Dim sl3 As Integer = CInt(Math.Max(0, slTT - adj.nRemoved3))
                    Dim st3 As New SteelInfor
                    st3.Block = "TH.3"
                    st3.SH = "3"
                    st3.DK = CInt(FA3).ToString()
                    st3.SL1 = sl3.ToString()
                    st3.SLA = CInt(sl3 * SL_V).ToString()
                    st3.L2 = CInt(B - 2 * bv).ToString()
                    st3.M = "60"
                    st3.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(B - 2 * bv) + 120, CInt(FA3))).ToString()
                    st3.Convert()
                    cauKien.Steels.Add(st3)
                End If
                If d.cTHEP_VAT_GOC Then
                    ' Chamfer bars along the wall are counted at FA4a spacing: L_V 3000 with FA4a
                    ' 250 gives 12 + 1 = 13. The same count is used for every corner.
                    Dim slVG As Double = Math.Round(L_V / FA4a, 0) + 1
                    ' L2 is the rounded straight distance between points 2 and 3 of the drawn bar,
                    ' so any change to the chamfer-bar geometry also changes the schedule.
                    Dim L2_4 As Double = Math.Round(Math.Sqrt(Math.Pow(xG4(3) - xG4(2), 2) + Math.Pow(yG4(3) - yG4(2), 2)), 0)
                    Dim st4 As New SteelInfor
                    st4.Block = "TH.39"
                    st4.SH = "4"
                    st4.DK = CInt(FA4).ToString()
                    st4.SL1 = CInt(slVG).ToString()
                    st4.SLA = CInt(slVG * SL_V).ToString()
                    st4.L1 = "400"
                    st4.L2 = CInt(L2_4).ToString()
                    st4.L3 = "400"
                    st4.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(400 + CInt(L2_4) + 400, CInt(FA4))).ToString()
                    st4.Convert()
                    cauKien.Steels.Add(st4)
                    Dim L2_5 As Double = Math.Round(Math.Sqrt(Math.Pow(xG5(3) - xG5(2), 2) + Math.Pow(yG5(3) - yG5(2), 2)), 0)
                    Dim st5 As New SteelInfor
                    st5.Block = "TH.39"
                    st5.SH = "5"
                    st5.DK = CInt(FA4).ToString()
                    st5.SL1 = CInt(slVG).ToString()
                    st5.SLA = CInt(slVG * SL_V).ToString()
                    st5.L1 = "400"
                    st5.L2 = CInt(L2_5).ToString()
                    st5.L3 = "400"
                    st5.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(400 + CInt(L2_5) + 400, CInt(FA4))).ToString()
                    st5.Convert()
                    cauKien.Steels.Add(st5)
                    ' SH 6 and SH 7 rows exist only with a top slab, as the drawn bars do.
                    If coNap Then
                        Dim L2_6 As Double = Math.Round(Math.Sqrt(Math.Pow(xG6(3) - xG6(2), 2) + Math.Pow(yG6(3) - yG6(2), 2)), 0)
                        Dim st6 As New SteelInfor
                        st6.Block = "TH.39"
                        st6.SH = "6"
                        st6.DK = CInt(FA4).ToString()
                        st6.SL1 = CInt(slVG).ToString()
                        st6.SLA = CInt(slVG * SL_V).ToString()
                        st6.L1 = "400"
                        st6.L2 = CInt(L2_6).ToString()
                        st6.L3 = "400"
                        st6.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(400 + CInt(L2_6) + 400, CInt(FA4))).ToString()
                        st6.Convert()
                        cauKien.Steels.Add(st6)
                        Dim L2_7 As Double = Math.Round(Math.Sqrt(Math.Pow(xG7(3) - xG7(2), 2) + Math.Pow(yG7(3) - yG7(2), 2)), 0)
                        Dim st7 As New SteelInfor
                        st7.Block = "TH.39"
                        st7.SH = "7"
                        st7.DK = CInt(FA4).ToString()
                        st7.SL1 = CInt(slVG).ToString()
                        st7.SLA = CInt(slVG * SL_V).ToString()
                        st7.L1 = "400"
                        st7.L2 = CInt(L2_7).ToString()
                        st7.L3 = "400"
                        st7.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(400 + CInt(L2_7) + 400, CInt(FA4))).ToString()
                        st7.Convert()
                        cauKien.Steels.Add(st7)
                    End If
                End If
            End If
            Return cauKien

        ElseIf Not d.IsMirrored Then
            '--- VÁCH BIÊN (trái) ---
            Dim xs(14) As Double
            ' The one-sided outline puts the TAI_DAY stub on the left and mep on the right. Points
            ' 1-2 are the underside, 3-8 the right face with chamfers, 9-10 the top, 10-11 the
            ' plain left face, 12 its lower chamfer and 13 the stub top at x = 0. With TAI_DAY 200
            ' and B 300, the faces are at 200 and 500 and the width is 1200.
            Dim ys(14) As Double
            xs(1) = 0 : ys(1) = 0
            xs(2) = taiDay + B + mep : ys(2) = 0
            xs(3) = xs(2) : ys(3) = H_DAY
            xs(4) = taiDay + B + vDayTrong : ys(4) = ys(3)
            xs(5) = taiDay + B : ys(5) = H_DAY + vDayTrong
            xs(6) = xs(5) : ys(6) = CDD - H_NAP - vNapTrong
            xs(7) = taiDay + B + vNapTrong : ys(7) = CDD - H_NAP
            xs(8) = xs(2) : ys(8) = ys(7)
            xs(9) = xs(8) : ys(9) = CDD
            xs(10) = taiDay : ys(10) = ys(9)
            xs(11) = taiDay : ys(11) = H_DAY + vDayNgoai
            xs(12) = taiDay - vDayNgoai : ys(12) = H_DAY
            xs(13) = 0 : ys(13) = H_DAY
            Dim coNap As Boolean = d.cH_NAP_V
            ' Only the right face has an upper chamfer, so only points 6-8 collapse when there is
            ' no top slab. The left face already runs straight from 11 to 10.
            If Not coNap Then
                ys(6) = ys(9)
                ys(7) = ys(9)
                ys(8) = ys(9)
                xs(7) = xs(6)
                xs(8) = xs(6)
                xs(9) = xs(6)
            End If
            ' The right face is a six-point polyline. The seven-point polyline runs
            ' 2→1→13→12→11→10→9, round the underside, the stub, the left face and the top.
            AddPL6(CInt(xs(3)), CInt(ys(3)), CInt(xs(4)), CInt(ys(4)), CInt(xs(5)), CInt(ys(5)), CInt(xs(6)), CInt(ys(6)), CInt(xs(7)), CInt(ys(7)), CInt(xs(8)), CInt(ys(8)), LA_BT(), 2, False, CInt(pt.X), CInt(pt.Y))
            AddPL7(CInt(xs(2)), CInt(ys(2)), CInt(xs(1)), CInt(ys(1)), CInt(xs(13)), CInt(ys(13)), CInt(xs(12)), CInt(ys(12)), CInt(xs(11)), CInt(ys(11)), CInt(xs(10)), CInt(ys(10)), CInt(xs(9)), CInt(ys(9)), LA_BT(), 2, False, CInt(pt.X), CInt(pt.Y))
            Addline1(xs(9), ys(9), xs(10), ys(10), LA_BT(), pt.X, pt.Y, Nothing)
            ' Break marks go only on the top-slab edge 8-9 and the bottom stub end 2-3. The x = 0
            ' end is closed by the polyline and has none.
            If coNap AndAlso Not skipNetCatNap Then NetCatY(xs(8), ys(8), xs(9), ys(9), LA_KHAC(), 30, pt.X, pt.Y)
            If Not skipNetCatDay Then NetCatY(xs(2), ys(2), xs(3), ys(3), LA_KHAC(), 30, pt.X, pt.Y)
            If Not laBeTong Then
                Dim yHatch As Double = If(coNap, CDD - H_NAP, CDD)
                HacthHCN(xs(11), H_DAY, xs(5), yHatch, LA_KHAC(), LA_KHAC(), "ANSI31", False, CDec(hatch_bt_MD() * 2), pt.X, pt.Y)
            End If

            ' These bar counts and lengths use the same formulas as the "Vách giữa" branch.
            Dim SL_Doc As Double = Math.Round(L_V / FA1a, 0) + 1
            Dim L_M As Double = CDbl(Neo_thep_MD() * FA1)
            Dim L2_Ngang As Integer = CInt(L_V - 2 * bv)

            '--- Thép đứng lớp 1 ---
            Dim lechMotLop As Double = If(d.cMotLopThep, B / 2 - bv, 0)
            Dim xA(5) As Double
            Dim yA(5) As Double
            ' Here layer 1 is given top first. It starts L_M + 2·bv right of the left face on the
            ' top line (raised for cThepCho without a top slab) and ends on the underside at the
            ' face line xs(11).
            xA(1) = xs(10) + lechMotLop + L_M + 2 * bv
            yA(1) = ys(9) + If(coNap OrElse Not d.cThepCho, 0, L_M + bv)
            xA(2) = xs(11) + lechMotLop
            yA(2) = ys(1)
            If laBeTong Then
                If coNap Then
                    mdl_thep_thay_doi_chieu_dai.AddTH9R(pt.X, pt.Y, xA(1), yA(1), xA(2), yA(2), bv, 3, tenV, CInt(SL_V).ToString(), "1", FA1, SL_Doc, "MIVELIA.MBD.TCT.MB")
                Else
                    mdl_thep_thay_doi_chieu_dai.AddTH6R(pt.X, pt.Y, xA(1), yA(1), xA(2), yA(2), bv, 3, tenV, CInt(SL_V).ToString(), "1", FA1, SL_Doc, "MIVELIA.MBD.TCT.MB")
                End If
            End If
            '--- Thép đứng lớp 2 ---
            If laBeTong AndAlso Not d.cMotLopThep Then
                Dim xB(5) As Double
                Dim yB(5) As Double
                ' Layer 2 matches the "Vách giữa" version but ends on ys(1) instead of ys(2); both
                ' are 0.
                xB(1) = xs(6) + L_M
                yB(1) = ys(9) + If(coNap OrElse Not d.cThepCho, 0, L_M + bv)
                xB(2) = xs(5) - 2 * bv
                yB(2) = ys(1)
                If coNap Then
                    mdl_thep_thay_doi_chieu_dai.AddTH9R(pt.X, pt.Y, xB(1), yB(1), xB(2), yB(2), bv, 3, tenV, CInt(SL_V).ToString(), "1", FA1, SL_Doc, "MIVELIA.MBD.TCT.MB")
                Else
                    mdl_thep_thay_doi_chieu_dai.AddTH6R(pt.X, pt.Y, xB(1), yB(1), xB(2), yB(2), bv, 3, tenV, CInt(SL_V).ToString(), "1", FA1, SL_Doc, "MIVELIA.MBD.TCT.MB")
                End If
            End If

            '--- Thép ngang (mặt cắt) ---
            Dim stepTC As Double = FA2 / 12
            ' The row layout is the same as in the "Vách giữa" branch. Rows start at ys(13) =
            ' H_DAY on both faces, and the outer row is measured from xs(11).
            Dim soKhoang As Double = Math.Ceiling((CDD - H_NAP - H_DAY) / FA2a)
            Dim buocDoc As Double = (CDD - H_NAP - H_DAY) / soKhoang
            Dim lenTC As Double = stepTC * 20 / 2
            Dim xTC As Double = bv + lenTC
            If laBeTong Then
                For k As Integer = 0 To CInt(soKhoang)
                    Dim yK As Double = k * buocDoc
                    Dim tenBlock As String = If(k Mod 2 <> 0, "BLOCK.TC_1", "BLOCK.TC")
                    ' The left row sits xTC inside xs(11) + lechMotLop, and the right row lenTC
                    ' inside xs(5) - bv.
                    mdl_thep_thay_doi_chieu_dai.AddTH9MC_SC(pt.X + xs(11) + lechMotLop + xTC, pt.Y + ys(13) + yK, L_M, L2_Ngang, L_M, tenV, CInt(SL_V).ToString(), "2", FA2, 1, soKhoang + 1, stepTC, tenBlock, "MIVELIA.MBD.TCT.MC")
                    If Not d.cMotLopThep Then
                        mdl_thep_thay_doi_chieu_dai.AddTH9MC_SC(pt.X + xs(5) - bv - lenTC, pt.Y + ys(13) + yK, L_M, L2_Ngang, L_M, tenV, CInt(SL_V).ToString(), "2", FA2, 1, soKhoang + 1, stepTC, tenBlock, "MIVELIA.MBD.TCT.MC")
                    End If
                Next
            End If

            '--- Thép đai (thép số 3) ---
            Dim buocTT As Integer = CInt(FA3a / FA2a)
            Dim slTT As Double = 0
            If laBeTong AndAlso Not d.cMotLopThep Then
                For m As Double = 0 To soKhoang Step buocTT
                    Dim yM As Double = m * (CDD - H_NAP - H_DAY) / soKhoang
                    Dim slM As Double = Math.Round((L_V - 2 * B) / (buocTT * FA1a), 0) + 1
                    ' Cross bars run from the right face xs(5) to the left face xs(11) on every
                    ' tied row, and their count follows the same formula as before.
                    mdl_thep_thay_doi_chieu_dai.AddTH3M(pt.X, pt.Y, xs(5), ys(13) + yM, xs(11), ys(13) + yM, B - 2 * bv, bv, "B", tenV, CInt(SL_V).ToString(), "3", FA3, slM, "MIVELIA.MBD.TCT.MB")
                Next
                slTT = (Math.Floor(soKhoang / buocTT) + 1) * (Math.Round((L_V - 2 * B) / (buocTT * FA1a), 0) + 1)
            End If

            '--- Thép vát góc ---
            Dim bvCheo As Double = Math.Sqrt(Math.Pow(bv, 2) + Math.Pow(bv, 2))
            ' This outline has chamfers only on its right face, so there are only two chamfer
            ' bars: SH 5 at the top (drawn only with a top slab) and SH 4 at the bottom.
            Dim xG5(5) As Double
            Dim yG5(5) As Double
            xG5(2) = xs(10) + bv
            yG5(2) = ys(6) - (B - bv) + bvCheo
            yG5(3) = ys(9) - bv
            xG5(3) = xs(7) + (H_NAP - bv) - bvCheo
            xG5(1) = xG5(2)
            yG5(1) = yG5(2) - 400
            xG5(4) = xG5(3) + 400
            yG5(4) = yG5(3)
            If laBeTong AndAlso d.cTHEP_VAT_GOC AndAlso coNap Then
                mdl_thep_thay_doi_chieu_dai.AddTH39(pt.X, pt.Y, xG5(1), yG5(1), xG5(2), yG5(2), xG5(3), yG5(3), xG5(4), yG5(4), tenV, CInt(SL_V).ToString(), "5", FA4, SL_Doc, "MIVELIA.MBD.TCT.MB")
            End If
            Dim xG4(5) As Double
            Dim yG4(5) As Double
            xG4(2) = xs(11) + bv
            yG4(2) = ys(5) + (B - bv) - bvCheo
            yG4(3) = ys(2) + bv
            xG4(3) = xs(4) + (H_DAY - bv) - bvCheo
            xG4(1) = xG4(2)
            yG4(1) = yG4(2) + 400
            xG4(4) = xG4(3) + 400
            yG4(4) = yG4(3)
            If laBeTong AndAlso d.cTHEP_VAT_GOC Then
                mdl_thep_thay_doi_chieu_dai.AddTH39(pt.X, pt.Y, xG4(1), yG4(1), xG4(2), yG4(2), xG4(3), yG4(3), xG4(4), yG4(4), tenV, CInt(SL_V).ToString(), "4", FA4, SL_Doc, "MIVELIA.MBD.TCT.MB")
            End If

            '--- Ký hiệu thép ---
            If laBeTong Then
                ' Labels are measured from the left face xs(10) and the stub top ys(12) = H_DAY,
                ' with the same row multiples as the "Vách giữa" branch.
                Dim ghiChu1 As String = "%%c" & FA1 & "a" & FA1a
                KH_TyLe_Be3D.KHT_1_TyLe(CInt(xs(10) + lechMotLop + bv), CInt(ys(12) + 3.5 * buocDoc), LA_KHAC(), LA_TEXT(), ghiChu1, "1", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                Dim ghiChu2 As String = "%%c" & FA2 & "a" & FA2a
                KH_TyLe_Be3D.KHT_2_TyLe(CInt(xs(10) + lechMotLop + xTC), CInt(ys(12) + 6 * buocDoc), LA_KHAC(), LA_TEXT(), ghiChu2, "2", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                If Not d.cMotLopThep Then
                    Dim ghiChu3 As String = "%%c" & FA3 & "a" & FA3a
                    Dim kTT As Double = buocTT * Math.Round(7 / buocTT, 0)
                    KH_TyLe_Be3D.KHT_3_TyLe(CInt(xs(10) + bv), CInt(ys(12) + kTT * buocDoc), LA_KHAC(), LA_TEXT(), ghiChu3, "3", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                End If
                If d.cTHEP_VAT_GOC AndAlso Not skipVatGocLabel Then
                    Dim ghiChu4 As String = "%%c" & FA4 & "a" & FA4a
                    ' SH 4 uses KHT_7_TyLe and SH 5 uses KHT_9_TyLe, the routines the "Vách giữa"
                    ' branch uses for its SH 5 and SH 7.
                    KH_TyLe_Be3D.KHT_7_TyLe(CInt(xG4(3)), CInt(yG4(3)), LA_KHAC(), LA_TEXT(), ghiChu4, "4", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                    If coNap Then
                        KH_TyLe_Be3D.KHT_9_TyLe(CInt(xG5(3)), CInt(yG5(3)), LA_KHAC(), LA_TEXT(), ghiChu4, "5", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                    End If
                End If
            End If

            '--- Kích thước ---
            AddDimSXC(xs(1) - 2 * dimDelta, ys(1), xs(1) - 2 * dimDelta, ys(13), xs(1) - 3 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            ' The vertical chain sits 2·dimDelta left of x = 0, one row further out than in the
            ' "Vách giữa" branch. It measures stub thickness, lower chamfer, clear face to ys(6),
            ' upper chamfer and top slab, with the overall height at 3·dimDelta.
            AddDimSXC(xs(1) - 2 * dimDelta, ys(13), xs(1) - 2 * dimDelta, ys(11), xs(1) - 3 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(1) - 2 * dimDelta, ys(11), xs(1) - 2 * dimDelta, ys(6), xs(1) - 3 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(1) - 2 * dimDelta, ys(6), xs(1) - 2 * dimDelta, ys(7), xs(1) - 3 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(1) - 2 * dimDelta, ys(7), xs(1) - 2 * dimDelta, ys(10), xs(1) - 3 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(1) - 3 * dimDelta, ys(1), xs(1) - 3 * dimDelta, ys(10), xs(1) - 4 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            ' The horizontal chain runs 0 → TAI_DAY - vDayNgoai → TAI_DAY → TAI_DAY + B → TAI_DAY
            ' + B + vDayTrong. These are the stub, left chamfer, thickness and right chamfer,
            ' shifted by extraDimY.
            AddDimSXC(xs(13), ys(1) - dimDelta + extraDimY, xs(12), ys(1) - dimDelta + extraDimY, 0, ys(1) - 2 * dimDelta + extraDimY, 0, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(12), ys(1) - dimDelta + extraDimY, xs(11), ys(1) - dimDelta + extraDimY, 0, ys(1) - 2 * dimDelta + extraDimY, 0, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(11), ys(1) - dimDelta + extraDimY, xs(5), ys(1) - dimDelta + extraDimY, 0, ys(1) - 2 * dimDelta + extraDimY, 0, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(5), ys(1) - dimDelta + extraDimY, xs(4), ys(1) - dimDelta + extraDimY, 0, ys(1) - 2 * dimDelta + extraDimY, 0, pt.X, pt.Y, tyLe)

            '--- Tên mặt cắt ---
            Dim xTitle As Double = (xs(1) + xs(2)) / 2
            ' The title uses the same layout, but its height is taken from the top line ys(10)
            ' rather than from a chamfer-bar point.
            If Not skipTitle Then
                AddTextSXC(xTitle, ys(10) + 600 + 2 * hText, "%%UMẶT CẮT VÁCH " & tenV, hText, LA_TEXT(), 0.7, 0, pt.X, pt.Y, True)
                AddTextSXC(xTitle, ys(10) + 600, "(SL:" & SL_V & " L= " & (L_V / 1000).ToString("0.##") & " m)", hText, LA_TEXT(), 0.7, 0, pt.X, pt.Y, True)
            End If

            '--- Mạch ngừng ---
            If laBeTong Then
                ' The water-stop blocks sit at mid-thickness measured from the outer face xs(11).
                ' The joint lines span the wall between the faces.
                mdl_vach_be.Insert_Block_scale(CInt(xs(11) + B / 2), CInt(ys(5) + machNgungDuoi), "NGAN.NUOC", CDec(tyLeHinh), CInt(pt.X), CInt(pt.Y))
                Addline1(xs(11), ys(5) + machNgungDuoi, xs(5), ys(5) + machNgungDuoi, LA_KHAC(), pt.X, pt.Y, Nothing)
                mdl_vach_be.Insert_Block_scale(CInt(xs(11) + B / 2), CInt(ys(7) - machNgungTren), "NGAN.NUOC", CDec(tyLeHinh), CInt(pt.X), CInt(pt.Y))
                Addline1(xs(11), ys(7) - machNgungTren, xs(6), ys(7) - machNgungTren, LA_KHAC(), pt.X, pt.Y, Nothing)
            End If

            ' In this branch these counts are computed after drawing, but with the same formulas
            ' as in the "Vách giữa" branch, so the schedule rows match.
            Dim L2_Doc As Integer = CInt(CDD - 2 * bv)
            Dim SL_Ngang As Double = Math.Round(CDD / FA2a, 0) + 1
            Dim cauKien As New CauKienInfor With {.TenCK = tenV, .SoluongCK = CInt(SL_V).ToString(), .Steels = New List(Of SteelInfor)}

            '--- Thống kê thép ---
            If laBeTong Then
                ' The schedule follows the "Vách giữa" rules, except that only SH 4 and SH 5
                ' chamfer rows exist, and SH 5 only with a top slab.
                Dim soLop As Integer = If(d.cMotLopThep, 1, 2)
                Dim adj As WallOpeningSteelAdj = ComputeWallOpeningAdj(d.WallOpenings, CDD, L_V, bv, L_M, FA1, FA1a, coNap, d.cThepCho, FA2, FA2a, buocTT)
                Dim st1 As New SteelInfor
                st1.SH = "1"
                st1.DK = CInt(FA1).ToString()
                Dim sl1 As Integer = CInt(Math.Max(0, SL_Doc - adj.nAffected1))
                st1.SL1 = (soLop * sl1).ToString()
                st1.SLA = CInt(soLop * sl1 * SL_V).ToString()
                If coNap Then
                    st1.Block = "TH.9"
                    st1.L1 = CInt(L_M).ToString()
                    st1.L2 = L2_Doc.ToString()
                    st1.L3 = CInt(L_M).ToString()
                    st1.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(L_M) + L2_Doc + CInt(L_M), CInt(FA1))).ToString()
                Else
                    Dim L2_Cho As Double = CDD - bv + If(d.cThepCho, L_M, 0)
                    st1.Block = "TH.6"
                    st1.L1 = CInt(L_M).ToString()
                    st1.L2 = CInt(L2_Cho).ToString()
                    st1.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(L_M) + CInt(L2_Cho), CInt(FA1))).ToString()
                End If
                st1.Convert()
                cauKien.Steels.Add(st1)
                For iSeg As Integer = 0 To adj.segs1.Count - 1
                    Dim seg As WallSteelSeg = adj.segs1(iSeg)
                    Dim stS As New SteelInfor
                    stS.SH = "1" & Chr(97 + iSeg)
                    stS.Block = seg.Block
                    stS.DK = CInt(FA1).ToString()
                    stS.SL1 = (soLop * seg.Count).ToString()
                    stS.SLA = CInt(soLop * seg.Count * SL_V).ToString()
                    stS.L1 = seg.L1
                    stS.L2 = seg.L2
                    stS.DAI = CInt(seg.DAI).ToString()
                    stS.Convert()
                    cauKien.Steels.Add(stS)
                Next
                Dim st2 As New SteelInfor
                st2.Block = "TH.9"
                st2.SH = "2"
                st2.DK = CInt(FA2).ToString()
                Dim sl2 As Integer = CInt(Math.Max(0, SL_Ngang - adj.nAffected2))
                st2.SL1 = (soLop * sl2).ToString()
                st2.SLA = CInt(soLop * sl2 * SL_V).ToString()
                st2.L1 = CInt(L_M).ToString()
                st2.L2 = L2_Ngang.ToString()
                st2.L3 = CInt(L_M).ToString()
                st2.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(L_M) + L2_Ngang + CInt(L_M), CInt(FA2))).ToString()
                st2.Convert()
                cauKien.Steels.Add(st2)
                For iSeg As Integer = 0 To adj.segs2.Count - 1
                    Dim seg As WallSteelSeg = adj.segs2(iSeg)
                    Dim stS As New SteelInfor
                    stS.SH = "2" & Chr(97 + iSeg)
                    stS.Block = seg.Block
                    stS.DK = CInt(FA2).ToString()
                    stS.SL1 = (soLop * seg.Count).ToString()
                    stS.SLA = CInt(soLop * seg.Count * SL_V).ToString()
                    stS.L1 = seg.L1
                    stS.L2 = seg.L2
                    stS.DAI = CInt(seg.DAI).ToString()
                    stS.Convert()
                    cauKien.Steels.Add(stS)
                Next
                If Not d.cMotLopThep Then
                    Dim sl3 As Integer = CInt(Math.Max(0, slTT - adj.nRemoved3))
                    Dim st3 As New SteelInfor
                    st3.Block = "TH.3"
                    st3.SH = "3"
                    st3.DK = CInt(FA3).ToString()
                    st3.SL1 = sl3.ToString()
                    st3.SLA = CInt(sl3 * SL_V).ToString()
                    st3.L2 = CInt(B - 2 * bv).ToString()
                    st3.M = "60"
                    st3.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(B - 2 * bv) + 120, CInt(FA3))).ToString()
                    st3.Convert()
                    cauKien.Steels.Add(st3)
                End If
                If d.cTHEP_VAT_GOC Then
                    Dim slVG As Double = Math.Round(L_V / FA4a, 0) + 1
                    Dim L2_4 As Double = Math.Round(Math.Sqrt(Math.Pow(xG4(3) - xG4(2), 2) + Math.Pow(yG4(3) - yG4(2), 2)), 0)
                    Dim st4 As New SteelInfor
                    st4.Block = "TH.39"
                    st4.SH = "4"
                    st4.DK = CInt(FA4).ToString()
                    st4.SL1 = CInt(slVG).ToString()
                    st4.SLA = CInt(slVG * SL_V).ToString()
                    st4.L1 = "400"
                    st4.L2 = CInt(L2_4).ToString()
                    st4.L3 = "400"
                    st4.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(400 + CInt(L2_4) + 400, CInt(FA4))).ToString()
                    st4.Convert()
                    cauKien.Steels.Add(st4)
                    If coNap Then
                        Dim L2_5 As Double = Math.Round(Math.Sqrt(Math.Pow(xG5(3) - xG5(2), 2) + Math.Pow(yG5(3) - yG5(2), 2)), 0)
                        Dim st5 As New SteelInfor
                        st5.Block = "TH.39"
                        st5.SH = "5"
                        st5.DK = CInt(FA4).ToString()
                        st5.SL1 = CInt(slVG).ToString()
                        st5.SLA = CInt(slVG * SL_V).ToString()
                        st5.L1 = "400"
                        st5.L2 = CInt(L2_5).ToString()
                        st5.L3 = "400"
                        st5.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(400 + CInt(L2_5) + 400, CInt(FA4))).ToString()
                        st5.Convert()
                        cauKien.Steels.Add(st5)
                    End If
                End If
            End If
            Return cauKien

        Else
            '--- VÁCH BIÊN ĐỐI XỨNG (phải): lấy đối xứng hình vách biên trái ---
            Dim xs(14) As Double
            ' The IsMirrored outline starts from exactly the one-sided coordinates and is then
            ' reflected. A change to the one-sided outline has to be copied here before the
            ' reflection.
            Dim ys(14) As Double
            xs(1) = 0 : ys(1) = 0
            xs(2) = taiDay + B + mep : ys(2) = 0
            xs(3) = xs(2) : ys(3) = H_DAY
            xs(4) = taiDay + B + vDayTrong : ys(4) = ys(3)
            xs(5) = taiDay + B : ys(5) = H_DAY + vDayTrong
            xs(6) = xs(5) : ys(6) = CDD - H_NAP - vNapTrong
            xs(7) = taiDay + B + vNapTrong : ys(7) = CDD - H_NAP
            xs(8) = xs(2) : ys(8) = ys(7)
            xs(9) = xs(8) : ys(9) = CDD
            xs(10) = taiDay : ys(10) = ys(9)
            xs(11) = taiDay : ys(11) = H_DAY + vDayNgoai
            xs(12) = taiDay - vDayNgoai : ys(12) = H_DAY
            xs(13) = 0 : ys(13) = H_DAY
            ' xGuong is the outline width, and each x becomes xGuong - x. With TAI_DAY 200 and B
            ' 300 (xGuong 1200), the faces move from 200/500 to 1000/700, the stub moves to the
            ' right end, and xs(1) becomes the right edge.
            Dim xGuong As Double = taiDay + B + mep
            For idx As Integer = 1 To 13
                xs(idx) = xGuong - xs(idx)
            Next
            Dim coNap As Boolean = d.cH_NAP_V
            ' The collapse happens after the reflection and copies the reflected xs(6), so the
            ' no-top-slab shape is reflected as well.
            If Not coNap Then
                ys(6) = ys(9)
                ys(7) = ys(9)
                ys(8) = ys(9)
                xs(7) = xs(6)
                xs(8) = xs(6)
                xs(9) = xs(6)
            End If
            AddPL6(CInt(xs(3)), CInt(ys(3)), CInt(xs(4)), CInt(ys(4)), CInt(xs(5)), CInt(ys(5)), CInt(xs(6)), CInt(ys(6)), CInt(xs(7)), CInt(ys(7)), CInt(xs(8)), CInt(ys(8)), LA_BT(), 2, False, CInt(pt.X), CInt(pt.Y))
            AddPL7(CInt(xs(2)), CInt(ys(2)), CInt(xs(1)), CInt(ys(1)), CInt(xs(13)), CInt(ys(13)), CInt(xs(12)), CInt(ys(12)), CInt(xs(11)), CInt(ys(11)), CInt(xs(10)), CInt(ys(10)), CInt(xs(9)), CInt(ys(9)), LA_BT(), 2, False, CInt(pt.X), CInt(pt.Y))
            Addline1(xs(9), ys(9), xs(10), ys(10), LA_BT(), pt.X, pt.Y, Nothing)
            If coNap AndAlso Not skipNetCatNap Then NetCatY(xs(8), ys(8), xs(9), ys(9), LA_KHAC(), 30, pt.X, pt.Y)
            If Not skipNetCatDay Then NetCatY(xs(2), ys(2), xs(3), ys(3), LA_KHAC(), 30, pt.X, pt.Y)
            If Not laBeTong Then
                Dim yHatch As Double = If(coNap, CDD - H_NAP, CDD)
                HacthHCN(xs(11), H_DAY, xs(5), yHatch, LA_KHAC(), LA_KHAC(), "ANSI31", False, CDec(hatch_bt_MD() * 2), pt.X, pt.Y)
            End If

            Dim SL_Doc As Double = Math.Round(L_V / FA1a, 0) + 1
            Dim L_M As Double = CDbl(Neo_thep_MD() * FA1)
            Dim L2_Ngang As Integer = CInt(L_V - 2 * bv)

            '--- Thép đứng lớp 1 ---
            Dim lechMotLop As Double = If(d.cMotLopThep, -(B / 2 - bv), 0)
            ' lechMotLop is negated here, so the single layer still moves toward mid-thickness,
            ' now leftward from the outer face on the right.
            Dim xA(5) As Double
            Dim yA(5) As Double
            ' Layer 1 is given bottom first here: L_M + 2·bv to the left of the outer face at the
            ' underside, with the top end on the face line and raised for cThepCho. The argument 4
            ' appears where the one-sided branch passes 3.
            xA(1) = xs(10) + lechMotLop - L_M - 2 * bv
            yA(1) = ys(1)
            xA(2) = xs(11) + lechMotLop
            yA(2) = ys(9) + If(coNap OrElse Not d.cThepCho, 0, L_M + bv)
            If laBeTong Then
                If coNap Then
                    slCK = CInt(SL_V)
                    mdl_thep_thay_doi_chieu_dai.AddTH9R(pt.X, pt.Y, xA(1), yA(1), xA(2), yA(2), bv, 4, tenV, slCK.ToString(), "1", FA1, SL_Doc, "MIVELIA.MBD.TCT.MB")
                Else
                    slCK = CInt(SL_V)
                    mdl_thep_thay_doi_chieu_dai.AddTH6R(pt.X, pt.Y, xA(1), yA(1), xA(2), yA(2), bv, 4, tenV, slCK.ToString(), "1", FA1, SL_Doc, "MIVELIA.MBD.TCT.MB")
                End If
            End If
            '--- Thép đứng lớp 2 ---
            If laBeTong AndAlso Not d.cMotLopThep Then
                Dim xB(5) As Double
                Dim yB(5) As Double
                ' Layer 2 sits L_M left of the inner face at the underside and 2·bv right of it at
                ' the top, mirroring the one-sided layer 2.
                xB(1) = xs(6) - L_M
                yB(1) = ys(1)
                xB(2) = xs(5) + 2 * bv
                yB(2) = ys(9) + If(coNap OrElse Not d.cThepCho, 0, L_M + bv)
                If coNap Then
                    mdl_thep_thay_doi_chieu_dai.AddTH9R(pt.X, pt.Y, xB(1), yB(1), xB(2), yB(2), bv, 4, tenV, CInt(SL_V).ToString(), "1", FA1, SL_Doc, "MIVELIA.MBD.TCT.MB")
                Else
                    slCK = CInt(SL_V)
                    mdl_thep_thay_doi_chieu_dai.AddTH6R(pt.X, pt.Y, xB(1), yB(1), xB(2), yB(2), bv, 4, tenV, slCK.ToString(), "1", FA1, SL_Doc, "MIVELIA.MBD.TCT.MB")
                End If
            End If

            '--- Thép ngang (mặt cắt) ---
            Dim stepTC As Double = FA2 / 12
            Dim soKhoang As Double = Math.Ceiling((CDD - H_NAP - H_DAY) / FA2a)
            Dim buocDoc As Double = (CDD - H_NAP - H_DAY) / soKhoang
            Dim lenTC As Double = stepTC * 20 / 2
            Dim xTC As Double = bv + lenTC
            If laBeTong Then
                For k As Integer = 0 To CInt(soKhoang)
                    Dim yK As Double = k * buocDoc
                    Dim tenBlock As String = If(k Mod 2 <> 0, "BLOCK.TC_1", "BLOCK.TC")
                    ' The row offsets change sign. The outer row lies xTC left of xs(11) +
                    ' lechMotLop, and the inner row bv + lenTC right of xs(5).
                    mdl_thep_thay_doi_chieu_dai.AddTH9MC_SC(pt.X + xs(11) + lechMotLop - xTC, pt.Y + ys(13) + yK, L_M, L2_Ngang, L_M, tenV, CInt(SL_V).ToString(), "2", FA2, 1, soKhoang + 1, stepTC, tenBlock, "MIVELIA.MBD.TCT.MC")
                    If Not d.cMotLopThep Then
                        mdl_thep_thay_doi_chieu_dai.AddTH9MC_SC(pt.X + xs(5) + bv + lenTC, pt.Y + ys(13) + yK, L_M, L2_Ngang, L_M, tenV, CInt(SL_V).ToString(), "2", FA2, 1, soKhoang + 1, stepTC, tenBlock, "MIVELIA.MBD.TCT.MC")
                    End If
                Next
            End If

            '--- Thép đai (thép số 3) ---
            Dim buocTT As Integer = CInt(FA3a / FA2a)
            Dim slTT As Double = 0
            If laBeTong AndAlso Not d.cMotLopThep Then
                For m As Double = 0 To soKhoang Step buocTT
                    Dim yM As Double = m * (CDD - H_NAP - H_DAY) / soKhoang
                    Dim slM As Double = Math.Round((L_V - 2 * B) / (buocTT * FA1a), 0) + 1
                    ' After the reflection, xs(11) is the right face and xs(5) the left, so the
                    ' cross bars still run right to left, as in the other branches.
                    mdl_thep_thay_doi_chieu_dai.AddTH3M(pt.X, pt.Y, xs(11), ys(13) + yM, xs(5), ys(13) + yM, B - 2 * bv, bv, "B", tenV, CInt(SL_V).ToString(), "3", FA3, slM, "MIVELIA.MBD.TCT.MB")
                Next
                slTT = (Math.Floor(soKhoang / buocTT) + 1) * (Math.Round((L_V - 2 * B) / (buocTT * FA1a), 0) + 1)
            End If

            '--- Thép vát góc ---
            Dim bvCheo As Double = Math.Sqrt(Math.Pow(bv, 2) + Math.Pow(bv, 2))
            Dim xG5(5) As Double
            Dim yG5(5) As Double
            ' The chamfer bars are reflected: the bvCheo and H_NAP/H_DAY offsets change sign, and
            ' the 400 leg at point 4 points left.
            xG5(2) = xs(10) - bv
            yG5(2) = ys(6) - (B - bv) + bvCheo
            yG5(3) = ys(9) - bv
            xG5(3) = xs(7) - (H_NAP - bv) + bvCheo
            xG5(1) = xG5(2)
            yG5(1) = yG5(2) - 400
            xG5(4) = xG5(3) - 400
            yG5(4) = yG5(3)
            If laBeTong AndAlso d.cTHEP_VAT_GOC AndAlso coNap Then
                mdl_thep_thay_doi_chieu_dai.AddTH39(pt.X, pt.Y, xG5(1), yG5(1), xG5(2), yG5(2), xG5(3), yG5(3), xG5(4), yG5(4), tenV, CInt(SL_V).ToString(), "5", FA4, SL_Doc, "MIVELIA.MBD.TCT.MB")
            End If
            Dim xG4(5) As Double
            Dim yG4(5) As Double
            xG4(2) = xs(11) - bv
            yG4(2) = ys(5) + (B - bv) - bvCheo
            yG4(3) = ys(2) + bv
            xG4(3) = xs(4) - (H_DAY - bv) + bvCheo
            xG4(1) = xG4(2)
            yG4(1) = yG4(2) + 400
            xG4(4) = xG4(3) - 400
            yG4(4) = yG4(3)
            If laBeTong AndAlso d.cTHEP_VAT_GOC Then
                mdl_thep_thay_doi_chieu_dai.AddTH39(pt.X, pt.Y, xG4(1), yG4(1), xG4(2), yG4(2), xG4(3), yG4(3), xG4(4), yG4(4), tenV, CInt(SL_V).ToString(), "4", FA4, SL_Doc, "MIVELIA.MBD.TCT.MB")
            End If

            '--- Ký hiệu thép ---
            If laBeTong Then
                Dim ghiChu1 As String = "%%c" & FA1 & "a" & FA1a
                ' The KHP_* label routines replace the KHT_* ones. Positions use -bv and -xTC
                ' where the one-sided branch adds them.
                KH_TyLe_Be3D.KHP_1_TyLe(CInt(xs(10) + lechMotLop - bv), CInt(ys(12) + 3.5 * buocDoc), LA_KHAC(), LA_TEXT(), ghiChu1, "1", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                Dim ghiChu2 As String = "%%c" & FA2 & "a" & FA2a
                KH_TyLe_Be3D.KHP_2_TyLe(CInt(xs(10) + lechMotLop - xTC), CInt(ys(12) + 6 * buocDoc), LA_KHAC(), LA_TEXT(), ghiChu2, "2", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                If Not d.cMotLopThep Then
                    Dim ghiChu3 As String = "%%c" & FA3 & "a" & FA3a
                    Dim kTT As Double = buocTT * Math.Round(7 / buocTT, 0)
                    KH_TyLe_Be3D.KHP_3_TyLe(CInt(xs(10) - bv), CInt(ys(12) + kTT * buocDoc), LA_KHAC(), LA_TEXT(), ghiChu3, "3", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                End If
                If d.cTHEP_VAT_GOC AndAlso Not skipVatGocLabel Then
                    Dim ghiChu4 As String = "%%c" & FA4 & "a" & FA4a
                    KH_TyLe_Be3D.KHT_6_TyLe(CInt(xG4(3)), CInt(yG4(3)), LA_KHAC(), LA_TEXT(), ghiChu4, "4", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                    If coNap Then
                        KH_TyLe_Be3D.KHT_8_TyLe(CInt(xG5(3)), CInt(yG5(3)), LA_KHAC(), LA_TEXT(), ghiChu4, "5", CInt(tyLe), CInt(pt.X), CInt(pt.Y))
                    End If
                End If
            End If

            '--- Kích thước ---
            AddDimSXC(xs(1) + 2 * dimDelta, ys(1), xs(1) + 2 * dimDelta, ys(13), xs(1) + 3 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            ' The vertical dimensions move to the right side, because xs(1) is now the right edge;
            ' the rows are added at +2·dimDelta and +3·dimDelta.
            AddDimSXC(xs(1) + 2 * dimDelta, ys(13), xs(1) + 2 * dimDelta, ys(11), xs(1) + 3 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(1) + 2 * dimDelta, ys(11), xs(1) + 2 * dimDelta, ys(6), xs(1) + 3 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(1) + 2 * dimDelta, ys(6), xs(1) + 2 * dimDelta, ys(7), xs(1) + 3 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(1) + 2 * dimDelta, ys(7), xs(1) + 2 * dimDelta, ys(10), xs(1) + 3 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(1) + 3 * dimDelta, ys(1), xs(1) + 3 * dimDelta, ys(10), xs(1) + 4 * dimDelta, 0, 90, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(13), ys(1) - dimDelta + extraDimY, xs(12), ys(1) - dimDelta + extraDimY, 0, ys(1) - 2 * dimDelta + extraDimY, 0, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(12), ys(1) - dimDelta + extraDimY, xs(11), ys(1) - dimDelta + extraDimY, 0, ys(1) - 2 * dimDelta + extraDimY, 0, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(11), ys(1) - dimDelta + extraDimY, xs(5), ys(1) - dimDelta + extraDimY, 0, ys(1) - 2 * dimDelta + extraDimY, 0, pt.X, pt.Y, tyLe)
            AddDimSXC(xs(5), ys(1) - dimDelta + extraDimY, xs(4), ys(1) - dimDelta + extraDimY, 0, ys(1) - 2 * dimDelta + extraDimY, 0, pt.X, pt.Y, tyLe)

            '--- Tên mặt cắt ---
            Dim xTitle As Double = (xs(1) + xs(2)) / 2
            If Not skipTitle Then
                AddTextSXC(xTitle, ys(10) + 600 + 2 * hText, "%%UMẶT CẮT VÁCH " & tenV, hText, LA_TEXT(), 0.7, 0, pt.X, pt.Y, True)
                AddTextSXC(xTitle, ys(10) + 600, "(SL:" & SL_V & " L= " & (L_V / 1000).ToString("0.##") & " m)", hText, LA_TEXT(), 0.7, 0, pt.X, pt.Y, True)
            End If

            '--- Mạch ngừng ---
            If laBeTong Then
                ' The water-stop block is centred B/2 left of xs(11), which after the reflection
                ' is the right-hand outer face.
                mdl_vach_be.Insert_Block_scale(CInt(xs(11) - B / 2), CInt(ys(5) + machNgungDuoi), "NGAN.NUOC", CDec(tyLeHinh), CInt(pt.X), CInt(pt.Y))
                Addline1(xs(11), ys(5) + machNgungDuoi, xs(5), ys(5) + machNgungDuoi, LA_KHAC(), pt.X, pt.Y, Nothing)
                mdl_vach_be.Insert_Block_scale(CInt(xs(11) - B / 2), CInt(ys(7) - machNgungTren), "NGAN.NUOC", CDec(tyLeHinh), CInt(pt.X), CInt(pt.Y))
                Addline1(xs(11), ys(7) - machNgungTren, xs(6), ys(7) - machNgungTren, LA_KHAC(), pt.X, pt.Y, Nothing)
            End If

            ' The counting is the same as in the other branches.
            Dim L2_Doc As Integer = CInt(CDD - 2 * bv)
            Dim SL_Ngang As Double = Math.Round(CDD / FA2a, 0) + 1
            Dim cauKien As New CauKienInfor With {.TenCK = tenV, .SoluongCK = CInt(SL_V).ToString(), .Steels = New List(Of SteelInfor)}

            '--- Thống kê thép ---
            If laBeTong Then
                ' The schedule rows are identical to the one-sided branch; the reflection changes
                ' only the drawing.
                Dim soLop As Integer = If(d.cMotLopThep, 1, 2)
                Dim adj As WallOpeningSteelAdj = ComputeWallOpeningAdj(d.WallOpenings, CDD, L_V, bv, L_M, FA1, FA1a, coNap, d.cThepCho, FA2, FA2a, buocTT)
                Dim st1 As New SteelInfor
                st1.SH = "1"
                st1.DK = CInt(FA1).ToString()
                Dim sl1 As Integer = CInt(Math.Max(0, SL_Doc - adj.nAffected1))
                st1.SL1 = (soLop * sl1).ToString()
                st1.SLA = CInt(soLop * sl1 * SL_V).ToString()
                If coNap Then
                    st1.Block = "TH.9"
                    st1.L1 = CInt(L_M).ToString()
                    st1.L2 = L2_Doc.ToString()
                    st1.L3 = CInt(L_M).ToString()
                    st1.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(L_M) + L2_Doc + CInt(L_M), CInt(FA1))).ToString()
                Else
                    Dim L2_Cho As Double = CDD - bv + If(d.cThepCho, L_M, 0)
                    st1.Block = "TH.6"
                    st1.L1 = CInt(L_M).ToString()
                    st1.L2 = CInt(L2_Cho).ToString()
                    st1.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(L_M) + CInt(L2_Cho), CInt(FA1))).ToString()
                End If
                st1.Convert()
                cauKien.Steels.Add(st1)
                For iSeg As Integer = 0 To adj.segs1.Count - 1
                    Dim seg As WallSteelSeg = adj.segs1(iSeg)
                    Dim stS As New SteelInfor
                    stS.SH = "1" & Chr(97 + iSeg)
                    stS.Block = seg.Block
                    stS.DK = CInt(FA1).ToString()
                    stS.SL1 = (soLop * seg.Count).ToString()
                    stS.SLA = CInt(soLop * seg.Count * SL_V).ToString()
                    stS.L1 = seg.L1
                    stS.L2 = seg.L2
                    stS.DAI = CInt(seg.DAI).ToString()
                    stS.Convert()
                    cauKien.Steels.Add(stS)
                Next
                Dim st2 As New SteelInfor
                st2.Block = "TH.9"
                st2.SH = "2"
                st2.DK = CInt(FA2).ToString()
                Dim sl2 As Integer = CInt(Math.Max(0, SL_Ngang - adj.nAffected2))
                st2.SL1 = (soLop * sl2).ToString()
                st2.SLA = CInt(soLop * sl2 * SL_V).ToString()
                st2.L1 = CInt(L_M).ToString()
                st2.L2 = L2_Ngang.ToString()
                st2.L3 = CInt(L_M).ToString()
                st2.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(L_M) + L2_Ngang + CInt(L_M), CInt(FA2))).ToString()
                st2.Convert()
                cauKien.Steels.Add(st2)
                For iSeg As Integer = 0 To adj.segs2.Count - 1
                    Dim seg As WallSteelSeg = adj.segs2(iSeg)
                    Dim stS As New SteelInfor
                    stS.SH = "2" & Chr(97 + iSeg)
                    stS.Block = seg.Block
                    stS.DK = CInt(FA2).ToString()
                    stS.SL1 = (soLop * seg.Count).ToString()
                    stS.SLA = CInt(soLop * seg.Count * SL_V).ToString()
                    stS.L1 = seg.L1
                    stS.L2 = seg.L2
                    stS.DAI = CInt(seg.DAI).ToString()
                    stS.Convert()
                    cauKien.Steels.Add(stS)
                Next
                If Not d.cMotLopThep Then
                    Dim sl3 As Integer = CInt(Math.Max(0, slTT - adj.nRemoved3))
                    Dim st3 As New SteelInfor
                    st3.Block = "TH.3"
                    st3.SH = "3"
                    st3.DK = CInt(FA3).ToString()
                    st3.SL1 = sl3.ToString()
                    st3.SLA = CInt(sl3 * SL_V).ToString()
                    st3.L2 = CInt(B - 2 * bv).ToString()
                    st3.M = "60"
                    st3.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(B - 2 * bv) + 120, CInt(FA3))).ToString()
                    st3.Convert()
                    cauKien.Steels.Add(st3)
                End If
                If d.cTHEP_VAT_GOC Then
                    Dim slVG As Double = Math.Round(L_V / FA4a, 0) + 1
                    Dim L2_4 As Double = Math.Round(Math.Sqrt(Math.Pow(xG4(3) - xG4(2), 2) + Math.Pow(yG4(3) - yG4(2), 2)), 0)
                    Dim st4 As New SteelInfor
                    st4.Block = "TH.39"
                    st4.SH = "4"
                    st4.DK = CInt(FA4).ToString()
                    st4.SL1 = CInt(slVG).ToString()
                    st4.SLA = CInt(slVG * SL_V).ToString()
                    st4.L1 = "400"
                    st4.L2 = CInt(L2_4).ToString()
                    st4.L3 = "400"
                    st4.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(400 + CInt(L2_4) + 400, CInt(FA4))).ToString()
                    st4.Convert()
                    cauKien.Steels.Add(st4)
                    If coNap Then
                        Dim L2_5 As Double = Math.Round(Math.Sqrt(Math.Pow(xG5(3) - xG5(2), 2) + Math.Pow(yG5(3) - yG5(2), 2)), 0)
                        Dim st5 As New SteelInfor
                        st5.Block = "TH.39"
                        st5.SH = "5"
                        st5.DK = CInt(FA4).ToString()
                        st5.SL1 = CInt(slVG).ToString()
                        st5.SLA = CInt(slVG * SL_V).ToString()
                        st5.L1 = "400"
                        st5.L2 = CInt(L2_5).ToString()
                        st5.L3 = "400"
                        st5.DAI = CInt(mdl_ve.Hieu_Chinh_Chieu_Dai(400 + CInt(L2_5) + 400, CInt(FA4))).ToString()
                        st5.Convert()
                        cauKien.Steels.Add(st5)
                    End If
                End If
            End If
            Return cauKien
        End If
    End Function

    ''' <summary>Bề rộng cục bộ của hình vẽ một vách.</summary>
    Private Function GetWallLocalWidth(ByVal d As WallDesignData) As Double
        ' This is the total outline width, equal to xs(2) in DrawWall (the reflection keeps it).
        ' It is 2·mep + B = 1700 for B = 300, or TAI_DAY + B + mep = 1200 for TAI_DAY 200.
        Dim mep As Double = 700
        If d.LOAI_VACH = "Vách giữa" Then
            Return 2 * mep + CDbl(CDec(d.B_THANH_V))
        Else
            Dim taiDay As Double = CDbl(If(d.cTAI_DAY, CDec(d.TAI_DAY), 0D))
            Return taiDay + CDbl(CDec(d.B_THANH_V)) + mep
        End If
    End Function

    ''' <summary>Tọa độ cục bộ của tim tường trong hình vẽ vách.</summary>
    Private Function GetWallCenterlineLocalX(ByVal d As WallDesignData) As Double
        ' Local x of the wall's centre line. It is mep + B/2 for the "Vách giữa" and IsMirrored
        ' outlines (850 for B = 300), where mep lies to the left of the wall, and TAI_DAY + B/2
        ' for the one-sided outline (350 for TAI_DAY 200).
        Dim mep As Double = 700
        If d.LOAI_VACH = "Vách giữa" OrElse d.IsMirrored Then
            Return mep + CDbl(CDec(d.B_THANH_V) / 2)
        Else
            Dim taiDay As Double = CDbl(If(d.cTAI_DAY, CDec(d.TAI_DAY), 0D))
            Return taiDay + CDbl(CDec(d.B_THANH_V) / 2)
        End If
    End Function

    ''' <summary>Mép phải dùng cho kích thước nhịp.</summary>
    Private Function GetWallDimEndRight(ByVal d As WallDesignData) As Double
        ' Start of a span dimension on the wall to its left. It is the lower right chamfer end
        ' xs(4) for the "Vách giữa" and one-sided outlines, and the reflected face xs(11) = mep +
        ' B for IsMirrored.
        Dim mep As Double = 700
        Dim vDayTrong As Double = CDbl(If(d.cV_DAY_TRONG, CDec(d.V_DAY_TRONG), 0D))
        If d.IsMirrored Then
            Return mep + CDbl(CDec(d.B_THANH_V))
        ElseIf d.LOAI_VACH = "Vách giữa" Then
            Return mep + CDbl(CDec(d.B_THANH_V)) + vDayTrong
        Else
            Dim taiDay As Double = CDbl(If(d.cTAI_DAY, CDec(d.TAI_DAY), 0D))
            Return taiDay + CDbl(CDec(d.B_THANH_V)) + vDayTrong
        End If
    End Function

    ''' <summary>Mép trái dùng cho kích thước nhịp.</summary>
    Private Function GetWallDimEndLeft(ByVal d As WallDesignData) As Double
        ' End of a span dimension on the wall to its right. It is xs(15) = mep - vDayNgoai for
        ' "Vách giữa", the reflected xs(4) = mep - vDayTrong for IsMirrored, and 0 otherwise.
        Dim mep As Double = 700
        If d.IsMirrored Then
            Dim vDayTrong As Double = CDbl(If(d.cV_DAY_TRONG, CDec(d.V_DAY_TRONG), 0D))
            Return mep - vDayTrong
        ElseIf d.LOAI_VACH = "Vách giữa" Then
            Dim vDayNgoai As Double = CDbl(If(d.cV_DAY_NGOAI, CDec(d.V_DAY_NGOAI), 0D))
            Return mep - vDayNgoai
        Else
            Return 0
        End If
    End Function

    ''' <summary>Khóa thiết kế của đoạn tường dài nhất trên trục; trả về chiều dài đoạn qua outLength.</summary>
    Private Function FindDesignKey(ByVal dir As String, ByVal axisId As String, ByVal grid As TankGridSystem, ByRef outLength As Double) As String
        ' The key is dir_axis_start_end of the longest segment on the axis (the first one on ties,
        ' since OrderByDescending keeps list order), and outLength returns that length. With no
        ' segments the key ends in "__" and outLength is 0.
        Dim segs As List(Of WallSegmentInfo) = grid.GetWallSegments(dir, axisId)
        If segs.Count = 0 Then
            outLength = 0
            Return dir & "_" & axisId & "__"
        Else
            Dim best As WallSegmentInfo = segs.OrderByDescending(Function(s) s.Length).First()
            outLength = best.Length
            Return dir & "_" & axisId & "_" & best.StartId & "_" & best.EndId
        End If
    End Function

    ''' <summary>
    ''' Lấy thiết kế cho trục thứ idx; vách giữa chưa thiết kế thì mượn thiết kế của vách giữa gần nhất.
    ''' </summary>
    Private Function ResolveDesignForAxis(ByVal dir As String, ByVal axes As List(Of WallAxis), ByVal idx As Integer,
                                          ByVal grid As TankGridSystem, ByVal loai As String, ByVal isMirrored As Boolean) As WallDesignData
        ' A stored design that IsDesigned is cloned, given a new list of the same openings and the
        ' stored VatLieu. Otherwise a "Vách giữa" axis borrows the nearest designed inner axis. A
        ' one-sided axis without its own design returns Nothing.
        Dim axis As WallAxis = axes(idx)
        Dim segLength As Double = 0
        Dim key As String = FindDesignKey(dir, axis.Id, grid, segLength)
        Dim d As WallDesignData = Nothing
        If grid.WallDesigns.ContainsKey(key) AndAlso grid.WallDesigns(key).IsDesigned Then
            d = grid.WallDesigns(key).Clone()
            d.WallOpenings = New List(Of WallOpeningData)(grid.WallDesigns(key).WallOpenings)
            d.VatLieu = grid.WallDesigns(key).VatLieu
        ElseIf loai = "Vách giữa" Then
            ' Distance is counted in axis positions, not coordinates. Only indices 1 to Count - 2
            ' are searched, so end axes are never borrowed from, and the strict < keeps the lower
            ' index on ties.
            Dim bestDist As Integer = Integer.MaxValue
            Dim bestKey As String = Nothing
            For j As Integer = 1 To axes.Count - 2
                If j = idx Then Continue For
                Dim len2 As Double = 0
                Dim key2 As String = FindDesignKey(dir, axes(j).Id, grid, len2)
                If grid.WallDesigns.ContainsKey(key2) AndAlso grid.WallDesigns(key2).IsDesigned Then
                    Dim dist As Integer = Math.Abs(j - idx)
                    If dist < bestDist Then
                        bestDist = dist
                        bestKey = key2
                    End If
                End If
            Next
            If bestKey IsNot Nothing Then d = grid.WallDesigns(bestKey).Clone()
        End If
        ' Whatever the source, identity fields are overwritten from the axis: the name "Tường T" &
        ' Id, LOAI_VACH and IsMirrored from the caller, B from axis.SectionB, and L_V from the
        ' segment length when it is positive. Segment ids are cleared.
        If d IsNot Nothing Then
            d.AxisId = axis.Id
            d.AxisDir = dir
            d.SegStartId = ""
            d.SegEndId = ""
            d.LOAI_VACH = loai
            d.IsMirrored = isMirrored
            d.Ten_V = "Tường T" & axis.Id
            d.B_THANH_V = axis.SectionB
            If segLength > 0 Then d.L_V = segLength
        End If
        Return d
    End Function

    ''' <summary>
    ''' Vẽ MẶT CẮT GHÉP cho một phương bể (X hoặc Y):
    ''' Tất cả các vách theo phương đó xếp nối đuôi theo tọa độ lưới thực tế,
    ''' cộng các mặt cắt vách bên tương ứng và mặt cắt đáy/nắp bể tổng hợp.
    ''' </summary>
    ''' <param name="dir">"X" = vẽ theo tất cả trục X, "Y" = theo tất cả trục Y</param>
    ''' <param name="grid">Hệ thống lưới bể chứa</param>
    ''' <returns>MatCatGhepResult gồm các kết cấu đã vẽ và tọa độ bảng tổng hợp;
    ''' Nothing nếu bị hủy hoặc thiếu dữ liệu.</returns>
    Public Function VeMatCatGhep(ByVal dir As String, ByVal grid As TankGridSystem,
                                 Optional ByVal includePerpStats As Boolean = True,
                                 Optional ByVal drawTable As Boolean = True,
                                 Optional ByVal allCksAccum As List(Of CauKienInfor) = Nothing,
                                 Optional ByVal fixedPt0 As Point3d? = Nothing) As MatCatGhepResult
        ' "X" draws along grid.AxesX and any other value along AxesY. With no axes the user gets a
        ' message and Nothing is returned before the Kiem_Tra_Ban_Quyen99 check.
        Dim axes As List(Of WallAxis) = If(dir = "X", grid.AxesX, grid.AxesY)
        If axes.Count = 0 Then
            MsgBox("Chưa có trục " & dir & " nào trong lưới.", MsgBoxStyle.Information, "Thông báo")
            Return Nothing
        End If

        Dim app As New Active_main
        If Not app.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(app) : Return Nothing
        End If
        ' From here, a runtime error continues with the next statement, so the remaining parts of
        ' the section are still drawn after one part fails.
        On Error Resume Next

        '--- 1. Chọn điểm chèn gốc (hoặc dùng tọa độ cố định khi gọi từ VeMatCatGhep_CaHai) ---
        Dim pt0 As Point3d
        ' A fixed point from VeMatCatGhep_CaHai skips the prompt. A picked point is rounded to
        ' whole units, like DrawWall's own insertion point.
        If fixedPt0.HasValue Then
            pt0 = fixedPt0.Value
        Else
            pt0 = New Point3d(0, 0, 0)
            ChonDiemChen(Point3d.Origin, pt0, New String() {"Chọn vị trí bắt đầu vẽ mặt cắt ghép theo " & dir & ":"})
            If SYS_GET_OUT2 = True Then Return Nothing
            pt0 = New Point3d(Math.Round(pt0.X), Math.Round(pt0.Y), 0)
        End If

        '--- 2. Thu thập thiết kế cho tất cả các trục (vách biên + vách giữa) ---
        Dim nAxes = axes.Count
        ' designs holds one resolved design per axis, in axis order; lx and localW below are
        ' indexed the same way.
        Dim designs(nAxes - 1) As WallDesignData
        Dim missingKeys As New List(Of String)
        For i As Integer = 0 To nAxes - 1
            ' The first and last axes are one-sided and the rest are "Vách giữa". Only the last
            ' axis is IsMirrored, and only when there are at least two, so a single axis is drawn
            ' as an unreflected one-sided wall. Unresolved axes are listed for the closing
            ' message.
            Dim loai As String = If(i = 0 OrElse i = nAxes - 1, "Vách biên", "Vách giữa")
            Dim isMirrored As Boolean = (i = nAxes - 1 AndAlso nAxes > 1)
            designs(i) = ResolveDesignForAxis(dir, axes, i, grid, loai, isMirrored)
            If designs(i) Is Nothing Then missingKeys.Add("Tường T" & axes(i).Id)
        Next

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim result As MatCatGhepResult = Nothing
        Using acLckDoc_M = acDoc.LockDocument
            Khoi_Tao_sxcad()
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                ' When allCksAccum is passed, schedules are appended to the caller's list itself,
                ' so the X and Y runs of VeMatCatGhep_CaHai end up with a single list.
                Dim allCks As List(Of CauKienInfor) = If(allCksAccum, New List(Of CauKienInfor))

                '--- 3. Vẽ các vách theo tọa độ trục thực tế ---
                Dim lx(nAxes - 1) As Double
                Dim localW(nAxes - 1) As Double

                ' dimDelta_M equals DrawWall's dimDelta, since both are TyLeBanVe × 5. This puts
                ' wall dimensions and span dimensions on common rows.
                Dim dimDelta_M As Double = grid.TyLeBanVe * 5
                For i As Integer = 0 To nAxes - 1
                    If designs(i) Is Nothing Then Continue For
                    Dim cLocal As Double = GetWallCenterlineLocalX(designs(i))
                    ' lx places each outline so its centre line falls on the axis coordinate. An
                    ' axis at 5000 with a "Vách giữa" outline of B 300 gives lx = 5000 - 850 =
                    ' 4150.
                    lx(i) = axes(i).Coordinate - cLocal
                    localW(i) = GetWallLocalWidth(designs(i))
                    ' Walls are drawn without break marks, titles, vertical chains or chamfer
                    ' labels. extraDimY = -dimDelta_M lowers their horizontal chain to
                    ' -2·dimDelta_M, the row the span dimensions use.
                    allCks.Add(DrawWall(designs(i), New Point3d(pt0.X + lx(i), pt0.Y, 0), grid.NorlazoVeThep, grid.TyLeBanVe,
                                             skipNetCatDay:=True, skipNetCatNap:=True, skipTitle:=True,
                                             skipVerticalDim:=True, extraDimY:=-dimDelta_M,
                                             skipVatGocLabel:=True))
                Next

                '--- 3b. Thêm thống kê các vách theo phương vuông góc ---
                If includePerpStats Then
                    ' Perpendicular walls are resolved with the same end/inner and IsMirrored
                    ' rules, swapping the axis list and direction letter, and contribute only
                    ' their schedules.
                    Dim perpDir As String = If(dir = "X", "Y", "X")
                    Dim perpAxes As List(Of WallAxis) = If(dir = "X", grid.AxesY, grid.AxesX)
                    For i As Integer = 0 To perpAxes.Count - 1
                        Dim loaiP As String = If(i = 0 OrElse i = perpAxes.Count - 1, "Vách biên", "Vách giữa")
                        Dim isMirroredP As Boolean = (i = perpAxes.Count - 1 AndAlso perpAxes.Count > 1)
                        Dim dP As WallDesignData = ResolveDesignForAxis(perpDir, perpAxes, i, grid, loaiP, isMirroredP)
                        If dP Is Nothing Then Continue For
                        ' Each perpendicular wall goes through DrawWall at pt0 inside its own
                        ' transaction, which the Using block disposes without Commit. Only the
                        ' returned CauKienInfor is kept in allCks.
                        Using acTransP = acDoc.Database.TransactionManager.StartTransaction()
                            allCks.Add(DrawWall(dP, pt0, grid.NorlazoVeThep, grid.TyLeBanVe,
                                                skipNetCatDay:=True, skipNetCatNap:=True, skipTitle:=True,
                                                skipVerticalDim:=True, extraDimY:=0.0, skipVatGocLabel:=True))
                        End Using
                    Next
                End If

                '--- 4. Vẽ đáy/nắp giữa hai vách kề nhau và kích thước từng nhịp ---
                For i As Integer = 0 To nAxes - 2
                    ' A missing design on either side leaves that span without slab lines or a
                    ' span dimension.
                    If designs(i) Is Nothing OrElse designs(i + 1) Is Nothing Then Continue For
                    ' Slab lines run from the right edge of wall i's outline to the left edge of
                    ' wall i+1's, at y = 0 and at the left wall's H_DAY. Top-slab lines at CDD -
                    ' H_NAP and CDD appear only when both neighbours have a top slab.
                    Dim leftX As Double = lx(i) + localW(i)
                    Dim rightX As Double = lx(i + 1)
                    Dim baseY As Double = CDbl(CDec(designs(i).H_DAY_V))
                    Addline1(leftX, 0, rightX, 0, LA_BT(), pt0.X, pt0.Y, Nothing)
                    Addline1(leftX, baseY, rightX, baseY, LA_BT(), pt0.X, pt0.Y, Nothing)
                    If designs(i).cH_NAP_V AndAlso designs(i + 1).cH_NAP_V Then
                        Dim napY As Double = CDbl(CDec(designs(i).CDD_V))
                        Dim hNap As Double = CDbl(CDec(designs(i).H_NAP_V))
                        Addline1(leftX, napY - hNap, rightX, napY - hNap, LA_BT(), pt0.X, pt0.Y, Nothing)
                        Addline1(leftX, napY, rightX, napY, LA_BT(), pt0.X, pt0.Y, Nothing)
                    End If
                    ' The span dimension runs from the left wall's GetWallDimEndRight point to the
                    ' right wall's GetWallDimEndLeft point, on the -2·dimDelta_M row.
                    Dim spanStart As Double = lx(i) + GetWallDimEndRight(designs(i))
                    Dim spanEnd As Double = lx(i + 1) + GetWallDimEndLeft(designs(i + 1))
                    AddDimSXC(spanStart, -2 * dimDelta_M, spanEnd, -2 * dimDelta_M, 0, -3 * dimDelta_M, 0, pt0.X, pt0.Y, grid.TyLeBanVe)
                Next

                '--- 5. Kích thước tổng ---
                Dim iFirst As Integer = 0
                ' iFirst and iLast skip axes without a design. If no axis has one, iLast ends at
                ' -1, nothing below is drawn, and result stays Nothing.
                While iFirst < nAxes AndAlso designs(iFirst) Is Nothing : iFirst += 1 : End While
                Dim iLast As Integer = nAxes - 1
                While iLast >= 0 AndAlso designs(iLast) Is Nothing : iLast -= 1 : End While
                If iLast >= 0 Then
                    ' The overall dimension spans from the first outline's left edge to the last
                    ' outline's right edge, one row below the span dimensions.
                    AddDimSXC(lx(iFirst), -3 * dimDelta_M, lx(iLast) + localW(iLast), -3 * dimDelta_M, 0, -4 * dimDelta_M, 0, pt0.X, pt0.Y, grid.TyLeBanVe)

                    '--- 6. Tên mặt cắt + chiều dài nhịp thực ---
                    Dim maxCD As Double = 0
                    ' maxCD is the largest CDD_V. It sets the title height so the title clears
                    ' every wall, and it places the top level mark.
                    For i As Integer = 0 To nAxes - 1
                        If designs(i) IsNot Nothing Then maxCD = Math.Max(maxCD, CDbl(CDec(designs(i).CDD_V)))
                    Next
                    Dim titleTyLe As Double = grid.TyLeBanVe * 2.5
                    ' The title is centred on the overall width; spanLength is that same width,
                    ' printed in metres (e.g. 12450 prints "12.45").
                    Dim tm As Double = (lx(iFirst) + lx(iLast) + localW(iLast)) / 2
                    Dim spanLength As Double = lx(iLast) + localW(iLast) - lx(iFirst)
                    AddTextSXC(tm, maxCD + 600 + 2 * titleTyLe, "%%UMẶT CẮT BỂ " & dir & "-" & dir,
                               titleTyLe, LA_TEXT(), 0.7, 0, pt0.X, pt0.Y, True)
                    AddTextSXC(tm, maxCD + 600, "(SL:1 L= " & (spanLength / 1000).ToString("0.##") & " m)",
                               titleTyLe, LA_TEXT(), 0.7, 0, pt0.X, pt0.Y, True)

                    '--- 7. Cao độ, bê tông lót đáy ---
                    Dim dayH As Double = CDbl(CDec(designs(iFirst).H_DAY_V))
                    ' p1 and p3 are the bottom corners of the whole section. The level marks go
                    ' 4·dimDelta_M to the right of p3.
                    Dim p1 As New Point2d(lx(iFirst), 0)
                    Dim p3 As New Point2d(lx(iLast) + localW(iLast), 0)
                    Dim cdnThep As Double = CDbl(CDec(designs(iFirst).CDN_V))
                    Dim xCotTS_M As Double = p3.X + 4 * dimDelta_M
                    ' The top mark is placed at maxCD and shows CDN_V of the first wall. The
                    ' bottom mark is placed at 0 and shows maxCD - CDN_V. ChenCaoDo_Be3D prints
                    ' both in metres.
                    ChenCaoDo_Be3D(xCotTS_M, maxCD, cdnThep, titleTyLe, pt0.X, pt0.Y)
                    ChenCaoDo_Be3D(xCotTS_M, 0, maxCD - cdnThep, titleTyLe, pt0.X, pt0.Y)
                    ' When ChieuDayBeTongLot > 0, an AR-CONC hatch of that thickness is drawn
                    ' under the section and extends the same amount past both ends. A thickness of
                    ' 100 gives a strip from p1.X - 100 to p3.X + 100, dimensioned on both sides.
                    If grid.ChieuDayBeTongLot > 0 Then
                        Dim expX As Double = grid.ChieuDayBeTongLot
                        HacthHCN(p1.X - expX, -expX, p3.X + expX, 0, LA_KHAC(), LA_KHAC(), "AR-CONC", False, CDec(hatch_bt_MD()), pt0.X, pt0.Y)
                        AddDimSXC(p1.X - expX, -2 * dimDelta_M, p1.X, -2 * dimDelta_M, 0, -3 * dimDelta_M, 0, pt0.X, pt0.Y, grid.TyLeBanVe)
                        AddDimSXC(p3.X, -2 * dimDelta_M, p3.X + expX, -2 * dimDelta_M, 0, -3 * dimDelta_M, 0, pt0.X, pt0.Y, grid.TyLeBanVe)
                        AddDimSXC(p1.X - 2 * dimDelta_M, 0, p1.X - 2 * dimDelta_M, -expX, p1.X - 3 * dimDelta_M, 0, 90, pt0.X, pt0.Y, grid.TyLeBanVe)
                        AddDimSXC(p3.X + 2 * dimDelta_M, 0, p3.X + 2 * dimDelta_M, -expX, p3.X + 3 * dimDelta_M, 0, 90, pt0.X, pt0.Y, grid.TyLeBanVe)
                    End If

                    '--- 8. Thép đáy bể ---
                    Dim chonLoaiThep As Integer = grid.SteelBase.chonLoaiThep
                    Dim Mocthep As Decimal = grid.Mocthep
                    Dim NorlazoVeThep As Double = grid.NorlazoVeThep
                    Dim dk1 As Decimal = grid.SteelBase.DK_X
                    Dim step1 As Decimal = grid.SteelBase.a_X
                    Dim dk2 As Decimal = grid.SteelBase.DK_Y
                    Dim step2 As Decimal = grid.SteelBase.a_Y
                    Dim coLopTren As Boolean = grid.SteelBase.cLOP_TREN
                    Dim L1_rai As Decimal = grid.SteelBase.DK_X_TREN
                    Dim S1_rai As Decimal = grid.SteelBase.a_X_TREN
                    Dim L2_cat As Decimal = grid.SteelBase.DK_Y_TREN
                    Dim S2_cat As Decimal = grid.SteelBase.a_Y_TREN
                    Dim coTHEP_KE As Boolean = grid.SteelBase.cTHEP_KE
                    Dim DK_KE As Decimal = grid.SteelBase.DK_KE
                    Dim a_ke As Decimal = grid.SteelBase.a_KE
                    Dim L1_ke As Decimal = grid.SteelBase.L1_KE
                    Dim L3_ke As Decimal = grid.SteelBase.L3_KE

                    '--- Phương dài hơn của bể quyết định lớp thép nằm ngoài ---
                    Dim totalX As Double = grid.AxesX(grid.AxesX.Count - 1).Coordinate - grid.AxesX(0).Coordinate
                    Dim totalY As Double = grid.AxesY(grid.AxesY.Count - 1).Coordinate - grid.AxesY(0).Coordinate
                    ' layoutDir is the longer direction (X on a tie). When dir equals it, the rai
                    ' row sits on the second row (a further from the face) and the cat row on the
                    ' first; otherwise the two swap.
                    Dim layoutDir As String = If(totalX >= totalY, "X", "Y")

                    ' a = 10 separates the two rows at each face. With NorlazoVeThep 30 and H_DAY
                    ' 400, the lower rows are at y = 30/40 and the upper rows at 370/360.
                    Dim a As Double = 10 '--- Khoảng cách tim giữa 2 lớp thép ---
                    Dim yTop1 As Double = NorlazoVeThep
                    Dim yTop2 As Double = NorlazoVeThep + a
                    Dim yBot1 As Double = dayH - NorlazoVeThep
                    Dim yBot2 As Double = dayH - NorlazoVeThep - a
                    ' Bars span the whole section less NorlazoVeThep at each end, from xTraiGoc to
                    ' xPhaiGoc.
                    Dim hSpan As Double = p3.X - p1.X
                    Dim xTraiGoc As Double = p1.X + NorlazoVeThep
                    Dim xPhaiGoc As Double = p3.X - NorlazoVeThep

                    ' daiAlongAxes is the tank extent perpendicular to the section. It sets the
                    ' rai count (e.g. Ceiling(6000 / 200) + 1 = 31) and the length passed for the
                    ' cat bars. The X values (dk1, step1) are used when dir is "X", the Y values
                    ' otherwise.
                    Dim daiAlongAxes As Double = If(dir = "X", totalY, totalX)
                    Dim dk1dist As Decimal = If(dir = "X", dk1, dk2)
                    Dim stepD1 As Decimal = If(dir = "X", step1, step2)
                    Dim dk2dist As Decimal = If(dir = "X", dk2, dk1)
                    Dim stepD2 As Decimal = If(dir = "X", step2, step1)
                    Dim numRaiD1 As Double = Math.Ceiling(daiAlongAxes / CDbl(stepD1)) + 1
                    Dim yRaiD1 As Double = If(dir = layoutDir, yTop2, yTop1)
                    Dim yCatD1 As Double = If(dir = layoutDir, yTop1, yTop2)

                    ' The label text always pairs the X diameter/spacing with the Đ1 label and Y
                    ' with Đ2, while the names given to the drawn bars swap with dir.
                    Dim tbGhiChuD1 As String = "%%c" & CInt(dk1) & "a" & CInt(step1)
                    Dim tbGhiChuD2 As String = "%%c" & CInt(dk2) & "a" & CInt(step2)

                    Dim raiTopDk As Decimal = If(dir = "X", L1_rai, L2_cat)
                    Dim raiTopStep As Decimal = If(dir = "X", S1_rai, S2_cat)
                    Dim catTopDk As Decimal = If(dir = "X", L2_cat, L1_rai)
                    Dim catTopStep As Decimal = If(dir = "X", S2_cat, S1_rai)
                    Dim numRaiD1T As Double = Math.Ceiling(daiAlongAxes / CDbl(raiTopStep)) + 1
                    Dim yRaiD1T As Double = If(dir = layoutDir, yBot2, yBot1)
                    Dim yCatD1T As Double = If(dir = layoutDir, yBot1, yBot2)
                    Dim tbGhiChuD1T As String = "%%c" & CInt(L1_rai) & "a" & CInt(S1_rai)
                    Dim tbGhiChuD2T As String = "%%c" & CInt(L2_cat) & "a" & CInt(S2_cat)

                    Dim thepRaiTenD1 As String = If(dir = "X", "Đ1", "Đ2")
                    Dim thepRaiTenD2 As String = If(dir = "X", "Đ2", "Đ1")
                    Dim thepCatTenD1 As String = If(dir = "X", "Đ3", "Đ4")
                    Dim thepCatTenD2 As String = If(dir = "X", "Đ4", "Đ3")
                    Dim thepRaiTenD1T As String = "Đ1"
                    Dim thepRaiTenD2T As String = "Đ2"
                    Dim thepCatTenD1T As String = "Đ3"
                    Dim thepCatTenD2T As String = "Đ4"

                    ' With cLOP_TREN both the lower and upper pairs are drawn, plus CK bars;
                    ' otherwise only the lower pair. chonLoaiThep 0, 1 and 2 select TH2, TH3M and
                    ' TH9T/TH9 shapes, and any other value draws no base bars.
                    If coLopTren Then
                        If chonLoaiThep = 0 Then
                            mdl_thep_thay_doi_chieu_dai.AddTH2(pt0.X, pt0.Y, xTraiGoc, yRaiD1, xPhaiGoc, yRaiD1, "B", "ĐÁY BỂ", 1, thepRaiTenD1, CDbl(dk1dist), numRaiD1, "MIVELIA.MBD.TCT.MB")
                            mdl_thep_thay_doi_chieu_dai.AddTH2MC_Ar(pt0.X + xTraiGoc, pt0.Y + yCatD1, daiAlongAxes - 2 * NorlazoVeThep, hSpan - 2 * NorlazoVeThep, CDbl(stepD2), "ĐÁY BỂ", 1, thepRaiTenD2, CDbl(dk2dist), 1, "MIVELIA.MBD.TCT.MC")
                            mdl_thep_thay_doi_chieu_dai.AddTH2(pt0.X, pt0.Y, xTraiGoc, yRaiD1T, xPhaiGoc, yRaiD1T, "T", "ĐÁY BỂ", 1, thepCatTenD1, CDbl(raiTopDk), numRaiD1T, "MIVELIA.MBD.TCT.MB")
                            mdl_thep_thay_doi_chieu_dai.AddTH2MC_Ar(pt0.X + xTraiGoc, pt0.Y + yCatD1T, daiAlongAxes - 2 * NorlazoVeThep, hSpan - 2 * NorlazoVeThep, CDbl(catTopStep), "ĐÁY BỂ", 1, thepCatTenD2, CDbl(catTopDk), 1, "MIVELIA.MBD.TCT.MC")
                        ElseIf chonLoaiThep = 1 Then
                            mdl_thep_thay_doi_chieu_dai.AddTH3M(pt0.X, pt0.Y, xTraiGoc, yRaiD1 + 10, xPhaiGoc, yRaiD1 + 10, mdl_thep_thay_doi_chieu_dai.DaiAB(xTraiGoc, yRaiD1, xPhaiGoc, yRaiD1), 0, "T", "ĐÁY BỂ", 1, thepRaiTenD1, CDbl(dk1dist), numRaiD1, "MIVELIA.MBD.TCT.MB")
                            mdl_thep_thay_doi_chieu_dai.AddTH3MC_Ar(pt0.X + xTraiGoc, pt0.Y + yCatD1, daiAlongAxes - 2 * NorlazoVeThep, hSpan - 2 * NorlazoVeThep, CDbl(stepD2), CDbl(Mocthep), "ĐÁY BỂ", 1, thepRaiTenD2, CDbl(dk2dist), 1, "MIVELIA.MBD.TCT.MC")
                            mdl_thep_thay_doi_chieu_dai.AddTH3M(pt0.X, pt0.Y, xTraiGoc, yRaiD1T + 10, xPhaiGoc, yRaiD1T + 10, mdl_thep_thay_doi_chieu_dai.DaiAB(xTraiGoc, yRaiD1T, xPhaiGoc, yRaiD1T), 0, "T", "ĐÁY BỂ", 1, thepCatTenD1, CDbl(raiTopDk), numRaiD1T, "MIVELIA.MBD.TCT.MB")
                            mdl_thep_thay_doi_chieu_dai.AddTH3MC_Ar(pt0.X + xTraiGoc, pt0.Y + yCatD1T, daiAlongAxes - 2 * NorlazoVeThep, hSpan - 2 * NorlazoVeThep, CDbl(catTopStep), CDbl(Mocthep), "ĐÁY BỂ", 1, thepCatTenD2, CDbl(catTopDk), 1, "MIVELIA.MBD.TCT.MC")
                        ElseIf chonLoaiThep = 2 Then
                            mdl_thep_thay_doi_chieu_dai.AddTH9T(pt0.X, pt0.Y, xTraiGoc, dayH - NorlazoVeThep, xTraiGoc, yRaiD1, xPhaiGoc, yRaiD1, xPhaiGoc, dayH - NorlazoVeThep, "ĐÁY BỂ", 1, thepRaiTenD1, CDbl(dk1dist), numRaiD1, "MIVELIA.MBD.TCT.MB")
                            mdl_thep_thay_doi_chieu_dai.AddTH9MC_Ar_be(pt0.X + xTraiGoc, pt0.Y + yCatD1, daiAlongAxes - 2 * NorlazoVeThep, hSpan - 2 * NorlazoVeThep, CDbl(stepD2), CDbl(Mocthep), "ĐÁY BỂ", 1, thepRaiTenD2, CDbl(dk2dist), 1, "MIVELIA.MBD.TCT.MC")
                            ' For shape 2 the upper set is a TH9 whose ends are pulled
                            ' 0.5·NorlazoVeThep inward. Its raised part reaches the upper rai row
                            ' for X, or 10 below the upper cat row for Y.
                            mdl_thep_thay_doi_chieu_dai.AddTH9(pt0.X, pt0.Y, xTraiGoc + 0.5 * NorlazoVeThep, yRaiD1,
                                xTraiGoc + 0.5 * NorlazoVeThep, If(dir = "X", yRaiD1T, yCatD1T - 10),
                                xPhaiGoc - 0.5 * NorlazoVeThep, If(dir = "X", yRaiD1T, yCatD1T - 10),
                                xPhaiGoc - 0.5 * NorlazoVeThep, yRaiD1, "ĐÁY BỂ", 1, thepCatTenD1, CDbl(raiTopDk), numRaiD1T, "MIVELIA.MBD.TCT.MB")
                            mdl_thep_thay_doi_chieu_dai.AddTH9MC_Ar_be(pt0.X + xTraiGoc, pt0.Y + yCatD1T, daiAlongAxes - 2 * NorlazoVeThep, hSpan - 2 * NorlazoVeThep, CDbl(catTopStep), CDbl(Mocthep), "ĐÁY BỂ", 1, thepCatTenD2, CDbl(catTopDk), 1, "MIVELIA.MBD.TCT.MC")
                        End If

                        '--- Thép kê giữa 2 lớp ---
                        If coTHEP_KE Then
                            ' The CK bars connect the lower second row (yTop2) to the upper second
                            ' row (yBot2), so hHorizKeD is the rise between them.
                            Dim yAxis1KeD As Double = yTop2
                            Dim yAxis2KeD As Double = yBot2
                            Dim hHorizKeD As Double = yAxis2KeD - yAxis1KeD
                            ' CK positions are spaced at most a_ke apart: a width of 5000 with
                            ' a_ke 1000 gives 5 gaps and positions j = 0..5. The first is moved
                            ' 200 inward. The last is set so that its length 2·L1_ke + 2·L3_ke
                            ' ends 200 before xPhaiGoc, and it is dropped if that leaves less than
                            ' a_ke after the previous one.
                            Dim numSpacesKeD As Integer = CInt(Math.Ceiling((xPhaiGoc - xTraiGoc) / CDbl(a_ke)))
                            Dim stepSpacesKeD As Double = (xPhaiGoc - xTraiGoc) / numSpacesKeD
                            For j As Integer = 0 To numSpacesKeD
                                Dim xStart As Double = xTraiGoc + j * stepSpacesKeD
                                If j = 0 Then xStart += 200
                                If j = numSpacesKeD AndAlso numSpacesKeD > 0 Then
                                    xStart = xPhaiGoc - CDbl(2 * L1_ke + 2 * L3_ke) - 200
                                    Dim prevStart As Double = xTraiGoc + (numSpacesKeD - 1) * stepSpacesKeD
                                    If numSpacesKeD - 1 = 0 Then prevStart += 200
                                    If xStart - prevStart < CDbl(a_ke) Then Continue For
                                End If
                                ' Each CK shape runs L1_ke along the lower row, rises to the upper
                                ' row, runs along it, drops back and ends with L1_ke. With L1_ke
                                ' 100 and L3_ke 200 the x offsets are 0, 100, 200, 400, 500 and
                                ' 600, a total of 2·L1_ke + 2·L3_ke.
                                Dim x1_M As Double = xStart + CDbl(L1_ke)
                                Dim x2_M As Double = x1_M + CDbl(L3_ke / 2)
                                Dim x3_M As Double = x2_M + CDbl(L3_ke)
                                Dim x4_M As Double = x1_M + CDbl(2 * L3_ke)
                                Dim x5_M As Double = x4_M + CDbl(L1_ke)
                                mdl_thep_thay_doi_chieu_dai.AddTH38s(pt0.X, pt0.Y, 0, 0, CDbl(L1_ke), hHorizKeD, CDbl(L3_ke), "ĐÁY BỂ", 1, "CK", CDbl(DK_KE), 1,
                                    New Double() {xStart, yAxis1KeD, x1_M, yAxis1KeD, x2_M, yAxis2KeD, x3_M, yAxis2KeD, x4_M, yAxis1KeD, x5_M, yAxis1KeD})
                            Next
                        End If
                    Else
                        If chonLoaiThep = 0 Then
                            mdl_thep_thay_doi_chieu_dai.AddTH2(pt0.X, pt0.Y, xTraiGoc, yRaiD1, xPhaiGoc, yRaiD1, "B", "ĐÁY BỂ", 1, thepRaiTenD1, CDbl(dk1dist), numRaiD1, "MIVELIA.MBD.TCT.MB")
                            mdl_thep_thay_doi_chieu_dai.AddTH2MC_Ar(pt0.X + xTraiGoc, pt0.Y + yCatD1, daiAlongAxes - 2 * NorlazoVeThep, hSpan - 2 * NorlazoVeThep, CDbl(stepD2), "ĐÁY BỂ", 1, thepRaiTenD2, CDbl(dk2dist), 1, "MIVELIA.MBD.TCT.MC")
                        ElseIf chonLoaiThep = 1 Then
                            mdl_thep_thay_doi_chieu_dai.AddTH3M(pt0.X, pt0.Y, xTraiGoc, yRaiD1 + 10, xPhaiGoc, yRaiD1 + 10, mdl_thep_thay_doi_chieu_dai.DaiAB(xTraiGoc, yRaiD1, xPhaiGoc, yRaiD1), 0, "T", "ĐÁY BỂ", 1, thepRaiTenD1, CDbl(dk1dist), numRaiD1, "MIVELIA.MBD.TCT.MB")
                            mdl_thep_thay_doi_chieu_dai.AddTH3MC_Ar(pt0.X + xTraiGoc, pt0.Y + yCatD1, daiAlongAxes - 2 * NorlazoVeThep, hSpan - 2 * NorlazoVeThep, CDbl(stepD2), CDbl(Mocthep), "ĐÁY BỂ", 1, thepRaiTenD2, CDbl(dk2dist), 1, "MIVELIA.MBD.TCT.MC")
                        ElseIf chonLoaiThep = 2 Then
                            mdl_thep_thay_doi_chieu_dai.AddTH9T(pt0.X, pt0.Y, xTraiGoc, dayH - NorlazoVeThep, xTraiGoc, yRaiD1, xPhaiGoc, yRaiD1, xPhaiGoc, dayH - NorlazoVeThep, "ĐÁY BỂ", 1, thepRaiTenD1, CDbl(dk1dist), numRaiD1, "MIVELIA.MBD.TCT.MB")
                            mdl_thep_thay_doi_chieu_dai.AddTH9MC_Ar_be(pt0.X + xTraiGoc, pt0.Y + yCatD1, daiAlongAxes - 2 * NorlazoVeThep, hSpan - 2 * NorlazoVeThep, CDbl(stepD2), CDbl(Mocthep), "ĐÁY BỂ", 1, thepRaiTenD2, CDbl(dk2dist), 1, "MIVELIA.MBD.TCT.MC")
                        End If
                    End If

                    '--- Ký hiệu thép đáy tại mỗi nhịp ---
                    Dim loopDiameter As Double = hSpan - 2 * NorlazoVeThep
                    ' Label positions snap to the real cat spacing across the section:
                    ' loopDiameter divided by Ceiling(loopDiameter / stepD2). For example, 9940 /
                    ' 200 gives 50 gaps of 198.8. The T values stay 0 without cLOP_TREN and are
                    ' then not used.
                    Dim numStepsD1 As Integer = CInt(Math.Ceiling(loopDiameter / CDbl(stepD2)))
                    Dim realPhaseStepD1 As Double = loopDiameter / numStepsD1
                    Dim numStepsT As Integer = 0
                    Dim realPhaseStepT As Double = 0
                    If coLopTren Then
                        numStepsT = CInt(Math.Ceiling(loopDiameter / CDbl(catTopStep)))
                        realPhaseStepT = loopDiameter / numStepsT
                    End If
                    For i As Integer = 0 To nAxes - 2
                        If designs(i) Is Nothing Then Continue For
                        ' One label pair is placed per span, near the right edge of wall i. m1
                        ' counts whole spacings up to 500 before that edge, rounded by CInt and
                        ' clamped to 0..numStepsD1.
                        Dim xSteelStop As Double = lx(i) + localW(i)
                        ' With xTraiGoc 30, an edge at 1200 and spacing 200, 670 / 200 = 3.35
                        ' gives m1 = 3. That puts the first label at x = 630 and the shifted one
                        ' 4.5 spacings further, at 1530.
                        Dim m1 As Integer = CInt((xSteelStop - 500 - xTraiGoc) / realPhaseStepD1)
                        m1 = Math.Max(0, Math.Min(numStepsD1, m1))
                        Dim xStartText1 As Double = xTraiGoc + m1 * realPhaseStepD1
                        Dim xStartText1_shifted As Double = xStartText1 + 4.5 * realPhaseStepD1
                        ' Which of the two labels takes the shifted x swaps with dir. The lower
                        ' labels' offset is -250 minus ChieuDayBeTongLot; the upper ones use +250.
                        KH_TyLe_Be3D.KyHieuDayR_TyLe(If(dir = "X", xStartText1_shifted, xStartText1), If(dir = "X", yRaiD1, yCatD1), -250 - grid.ChieuDayBeTongLot, 100, LA_KHAC(), LA_TEXT(), tbGhiChuD1, thepRaiTenD1T, CInt(grid.TyLeBanVe), pt0.X, pt0.Y)
                        KH_TyLe_Be3D.KyHieuDayR_TyLe(If(dir = "X", xStartText1, xStartText1_shifted), If(dir = "X", yCatD1, yRaiD1), -250 - grid.ChieuDayBeTongLot, 100, LA_KHAC(), LA_TEXT(), tbGhiChuD2, thepRaiTenD2T, CInt(grid.TyLeBanVe), pt0.X, pt0.Y)
                        If coLopTren Then
                            Dim m1T As Integer = CInt((xSteelStop - 500 - xTraiGoc) / realPhaseStepT)
                            m1T = Math.Max(0, Math.Min(numStepsT, m1T))
                            Dim xStartText1T As Double = xTraiGoc + m1T * realPhaseStepT
                            Dim xStartText1T_shifted As Double = xStartText1T + 4.5 * realPhaseStepT
                            KH_TyLe_Be3D.KyHieuDayR_TyLe(If(dir = "X", xStartText1T_shifted, xStartText1T), If(dir = "X", yRaiD1T, yCatD1T - 10), 250, 100, LA_KHAC(), LA_TEXT(), tbGhiChuD1T, thepCatTenD1T, CInt(grid.TyLeBanVe), pt0.X, pt0.Y)
                            KH_TyLe_Be3D.KyHieuDayR_TyLe(If(dir = "X", xStartText1T, xStartText1T_shifted), If(dir = "X", yCatD1T, yRaiD1T - 20), 250, 100, LA_KHAC(), LA_TEXT(), tbGhiChuD2T, thepCatTenD2T, CInt(grid.TyLeBanVe), pt0.X, pt0.Y)
                        End If
                    Next

                    '--- 9. Thép nắp bể ---
                    If grid.HasLid Then
                        ' The top slab is drawn only when grid.HasLid. Its thickness and height
                        ' come from the first resolved wall, not from each wall.
                        Dim hNapBe As Double = CDbl(CDec(designs(iFirst).H_NAP_V))
                        Dim yNapBe As Double = CDbl(CDec(designs(iFirst).CDD_V))
                        Dim yDayNap As Double = yNapBe - hNapBe

                        ' Each end's TAI_DAY is trimmed off the outline edges, so the top slab
                        ' spans between the outer wall faces of the first and last walls.
                        Dim taiDayTrong As Double = CDbl(If(designs(iFirst).cTAI_DAY, CDec(designs(iFirst).TAI_DAY), 0D))
                        Dim taiDayNgoai As Double = CDbl(If(designs(iLast).cTAI_DAY, CDec(designs(iLast).TAI_DAY), 0D))

                        Dim napP1 As New Point2d(lx(iFirst) + taiDayTrong, yDayNap)
                        Dim napP3 As New Point2d(lx(iLast) + localW(iLast) - taiDayNgoai, yDayNap)

                        Dim chonLoaiThep_N As Integer = grid.SteelLid.chonLoaiThep
                        Dim Mocthep_N As Decimal = grid.Mocthep
                        Dim NorlazoVeThep_N As Double = grid.NorlazoVeThep
                        Dim dk1_N As Decimal = grid.SteelLid.DK_X
                        Dim step1_N As Decimal = grid.SteelLid.a_X
                        Dim dk2_N As Decimal = grid.SteelLid.DK_Y
                        Dim step2_N As Decimal = grid.SteelLid.a_Y
                        Dim coLopTren_N As Boolean = grid.SteelLid.cLOP_TREN
                        Dim L1_rai_N As Decimal = grid.SteelLid.DK_X_TREN
                        Dim S1_rai_N As Decimal = grid.SteelLid.a_X_TREN
                        Dim L2_cat_N As Decimal = grid.SteelLid.DK_Y_TREN
                        Dim S2_cat_N As Decimal = grid.SteelLid.a_Y_TREN
                        Dim coTHEP_KE_N As Boolean = grid.SteelLid.cTHEP_KE
                        Dim DK_KE_N As Decimal = grid.SteelLid.DK_KE
                        Dim a_ke_N As Decimal = grid.SteelLid.a_KE
                        Dim L1_ke_N As Decimal = grid.SteelLid.L1_KE
                        Dim L3_ke_N As Decimal = grid.SteelLid.L3_KE

                        ' Top-slab rows are measured up from its underside and down from its top,
                        ' with the same a = 10 and layoutDir rule as the base.
                        Dim aN As Double = 10
                        Dim yTop1_N As Double = yDayNap + NorlazoVeThep_N
                        Dim yTop2_N As Double = yDayNap + NorlazoVeThep_N + aN
                        Dim yBot1_N As Double = yNapBe - NorlazoVeThep_N
                        Dim yBot2_N As Double = yNapBe - NorlazoVeThep_N - aN
                        Dim hSpan_N As Double = napP3.X - napP1.X
                        Dim xTraiGoc_N As Double = napP1.X + NorlazoVeThep_N
                        Dim xPhaiGoc_N As Double = napP3.X - NorlazoVeThep_N

                        Dim dk1dist_N As Decimal = If(dir = "X", dk1_N, dk2_N)
                        Dim stepD1_N As Decimal = If(dir = "X", step1_N, step2_N)
                        Dim dk2dist_N As Decimal = If(dir = "X", dk2_N, dk1_N)
                        Dim stepD2_N As Decimal = If(dir = "X", step2_N, step1_N)
                        Dim numRaiD1_N As Double = Math.Ceiling(daiAlongAxes / CDbl(stepD1_N)) + 1
                        Dim yRaiD1_N As Double = If(dir = layoutDir, yTop2_N, yTop1_N)
                        Dim yCatD1_N As Double = If(dir = layoutDir, yTop1_N, yTop2_N)

                        Dim tbGhiChuD1_N As String = "%%c" & CInt(dk1_N) & "a" & CInt(step1_N)
                        Dim tbGhiChuD2_N As String = "%%c" & CInt(dk2_N) & "a" & CInt(step2_N)

                        Dim raiTopDk_N As Decimal = If(dir = "X", L1_rai_N, L2_cat_N)
                        Dim raiTopStep_N As Decimal = If(dir = "X", S1_rai_N, S2_cat_N)
                        Dim catTopDk_N As Decimal = If(dir = "X", L2_cat_N, L1_rai_N)
                        Dim catTopStep_N As Decimal = If(dir = "X", S2_cat_N, S1_rai_N)
                        Dim numRaiD1T_N As Double = Math.Ceiling(daiAlongAxes / CDbl(raiTopStep_N)) + 1
                        Dim yRaiD1T_N As Double = If(dir = layoutDir, yBot2_N, yBot1_N)
                        Dim yCatD1T_N As Double = If(dir = layoutDir, yBot1_N, yBot2_N)
                        Dim tbGhiChuD1T_N As String = "%%c" & CInt(L1_rai_N) & "a" & CInt(S1_rai_N)
                        Dim tbGhiChuD2T_N As String = "%%c" & CInt(L2_cat_N) & "a" & CInt(S2_cat_N)

                        Dim thepRaiTenD1_N As String = If(dir = "X", "N1", "N2")
                        Dim thepRaiTenD2_N As String = If(dir = "X", "N2", "N1")
                        Dim thepCatTenD1_N As String = If(dir = "X", "N3", "N4")
                        Dim thepCatTenD2_N As String = If(dir = "X", "N4", "N3")
                        Dim thepRaiTenD1T_N As String = "N1"
                        Dim thepRaiTenD2T_N As String = "N2"
                        Dim thepCatTenD1T_N As String = "N3"
                        Dim thepCatTenD2T_N As String = "N4"

                        ' The shape selection, CK layout and label logic repeat the base slab's,
                        ' using SteelLid values and the names N1-N4.
                        If coLopTren_N Then
                            If chonLoaiThep_N = 0 Then
                                mdl_thep_thay_doi_chieu_dai.AddTH2(pt0.X, pt0.Y, xTraiGoc_N, yRaiD1_N, xPhaiGoc_N, yRaiD1_N, "B", "NẮP BỂ", 1, thepRaiTenD1_N, CDbl(dk1dist_N), numRaiD1_N, "MIVELIA.MBD.TCT.MB")
                                mdl_thep_thay_doi_chieu_dai.AddTH2MC_Ar(pt0.X + xTraiGoc_N, pt0.Y + yCatD1_N, daiAlongAxes - 2 * NorlazoVeThep_N, hSpan_N - 2 * NorlazoVeThep_N, CDbl(stepD2_N), "NẮP BỂ", 1, thepRaiTenD2_N, CDbl(dk2dist_N), 1, "MIVELIA.MBD.TCT.MC")
                                mdl_thep_thay_doi_chieu_dai.AddTH2(pt0.X, pt0.Y, xTraiGoc_N, yRaiD1T_N, xPhaiGoc_N, yRaiD1T_N, "T", "NẮP BỂ", 1, thepCatTenD1_N, CDbl(raiTopDk_N), numRaiD1T_N, "MIVELIA.MBD.TCT.MB")
                                mdl_thep_thay_doi_chieu_dai.AddTH2MC_Ar(pt0.X + xTraiGoc_N, pt0.Y + yCatD1T_N, daiAlongAxes - 2 * NorlazoVeThep_N, hSpan_N - 2 * NorlazoVeThep_N, CDbl(catTopStep_N), "NẮP BỂ", 1, thepCatTenD2_N, CDbl(catTopDk_N), 1, "MIVELIA.MBD.TCT.MC")
                            ElseIf chonLoaiThep_N = 1 Then
                                mdl_thep_thay_doi_chieu_dai.AddTH3M(pt0.X, pt0.Y, xTraiGoc_N, yRaiD1_N + 10, xPhaiGoc_N, yRaiD1_N + 10, mdl_thep_thay_doi_chieu_dai.DaiAB(xTraiGoc_N, yRaiD1_N, xPhaiGoc_N, yRaiD1_N), 0, "T", "NẮP BỂ", 1, thepRaiTenD1_N, CDbl(dk1dist_N), numRaiD1_N, "MIVELIA.MBD.TCT.MB")
                                mdl_thep_thay_doi_chieu_dai.AddTH3MC_Ar(pt0.X + xTraiGoc_N, pt0.Y + yCatD1_N, daiAlongAxes - 2 * NorlazoVeThep_N, hSpan_N - 2 * NorlazoVeThep_N, CDbl(stepD2_N), CDbl(Mocthep_N), "NẮP BỂ", 1, thepRaiTenD2_N, CDbl(dk2dist_N), 1, "MIVELIA.MBD.TCT.MC")
                                mdl_thep_thay_doi_chieu_dai.AddTH3M(pt0.X, pt0.Y, xTraiGoc_N, yRaiD1T_N + 10, xPhaiGoc_N, yRaiD1T_N + 10, mdl_thep_thay_doi_chieu_dai.DaiAB(xTraiGoc_N, yRaiD1T_N, xPhaiGoc_N, yRaiD1T_N), 0, "T", "NẮP BỂ", 1, thepCatTenD1_N, CDbl(raiTopDk_N), numRaiD1T_N, "MIVELIA.MBD.TCT.MB")
                                mdl_thep_thay_doi_chieu_dai.AddTH3MC_Ar(pt0.X + xTraiGoc_N, pt0.Y + yCatD1T_N, daiAlongAxes - 2 * NorlazoVeThep_N, hSpan_N - 2 * NorlazoVeThep_N, CDbl(catTopStep_N), CDbl(Mocthep_N), "NẮP BỂ", 1, thepCatTenD2_N, CDbl(catTopDk_N), 1, "MIVELIA.MBD.TCT.MC")
                            ElseIf chonLoaiThep_N = 2 Then
                                mdl_thep_thay_doi_chieu_dai.AddTH9T(pt0.X, pt0.Y, xTraiGoc_N, yNapBe - NorlazoVeThep_N, xTraiGoc_N, yRaiD1_N, xPhaiGoc_N, yRaiD1_N, xPhaiGoc_N, yNapBe - NorlazoVeThep_N, "NẮP BỂ", 1, thepRaiTenD1_N, CDbl(dk1dist_N), numRaiD1_N, "MIVELIA.MBD.TCT.MB")
                                mdl_thep_thay_doi_chieu_dai.AddTH9MC_Ar_be(pt0.X + xTraiGoc_N, pt0.Y + yCatD1_N, daiAlongAxes - 2 * NorlazoVeThep_N, hSpan_N - 2 * NorlazoVeThep_N, CDbl(stepD2_N), CDbl(Mocthep_N), "NẮP BỂ", 1, thepRaiTenD2_N, CDbl(dk2dist_N), 1, "MIVELIA.MBD.TCT.MC")
                                mdl_thep_thay_doi_chieu_dai.AddTH9(pt0.X, pt0.Y, xTraiGoc_N + 0.5 * NorlazoVeThep_N, yRaiD1_N,
                                    xTraiGoc_N + 0.5 * NorlazoVeThep_N, If(dir = "X", yRaiD1T_N, yCatD1T_N - 10),
                                    xPhaiGoc_N - 0.5 * NorlazoVeThep_N, If(dir = "X", yRaiD1T_N, yCatD1T_N - 10),
                                    xPhaiGoc_N - 0.5 * NorlazoVeThep_N, yRaiD1_N, "NẮP BỂ", 1, thepCatTenD1_N, CDbl(raiTopDk_N), numRaiD1T_N, "MIVELIA.MBD.TCT.MB")
                                mdl_thep_thay_doi_chieu_dai.AddTH9MC_Ar_be(pt0.X + xTraiGoc_N, pt0.Y + yCatD1T_N, daiAlongAxes - 2 * NorlazoVeThep_N, hSpan_N - 2 * NorlazoVeThep_N, CDbl(catTopStep_N), CDbl(Mocthep_N), "NẮP BỂ", 1, thepCatTenD2_N, CDbl(catTopDk_N), 1, "MIVELIA.MBD.TCT.MC")
                            End If

                            '--- Thép kê giữa 2 lớp nắp ---
                            If coTHEP_KE_N Then
                                Dim yAxis1KeD_N As Double = yTop2_N
                                Dim yAxis2KeD_N As Double = yBot2_N
                                Dim hHorizKeD_N As Double = yAxis2KeD_N - yAxis1KeD_N
                                Dim numSpacesKeD_N As Integer = CInt(Math.Ceiling((xPhaiGoc_N - xTraiGoc_N) / CDbl(a_ke_N)))
                                Dim stepSpacesKeD_N As Double = (xPhaiGoc_N - xTraiGoc_N) / numSpacesKeD_N
                                For j As Integer = 0 To numSpacesKeD_N
                                    Dim xStart_N As Double = xTraiGoc_N + j * stepSpacesKeD_N
                                    If j = 0 Then xStart_N += 200
                                    If j = numSpacesKeD_N AndAlso numSpacesKeD_N > 0 Then
                                        xStart_N = xPhaiGoc_N - CDbl(2 * L1_ke_N + 2 * L3_ke_N) - 200
                                        Dim prevStart_N As Double = xTraiGoc_N + (numSpacesKeD_N - 1) * stepSpacesKeD_N
                                        If numSpacesKeD_N - 1 = 0 Then prevStart_N += 200
                                        If xStart_N - prevStart_N < CDbl(a_ke_N) Then Continue For
                                    End If
                                    Dim x1_M_N As Double = xStart_N + CDbl(L1_ke_N)
                                    Dim x2_M_N As Double = x1_M_N + CDbl(L3_ke_N / 2)
                                    Dim x3_M_N As Double = x2_M_N + CDbl(L3_ke_N)
                                    Dim x4_M_N As Double = x1_M_N + CDbl(2 * L3_ke_N)
                                    Dim x5_M_N As Double = x4_M_N + CDbl(L1_ke_N)
                                    mdl_thep_thay_doi_chieu_dai.AddTH38s(pt0.X, pt0.Y, 0, 0, CDbl(L1_ke_N), hHorizKeD_N, CDbl(L3_ke_N), "NẮP BỂ", 1, "CK", CDbl(DK_KE_N), 1,
                                        New Double() {xStart_N, yAxis1KeD_N, x1_M_N, yAxis1KeD_N, x2_M_N, yAxis2KeD_N, x3_M_N, yAxis2KeD_N, x4_M_N, yAxis1KeD_N, x5_M_N, yAxis1KeD_N})
                                Next
                            End If
                        Else
                            If chonLoaiThep_N = 0 Then
                                mdl_thep_thay_doi_chieu_dai.AddTH2(pt0.X, pt0.Y, xTraiGoc_N, yRaiD1_N, xPhaiGoc_N, yRaiD1_N, "B", "NẮP BỂ", 1, thepRaiTenD1_N, CDbl(dk1dist_N), numRaiD1_N, "MIVELIA.MBD.TCT.MB")
                                mdl_thep_thay_doi_chieu_dai.AddTH2MC_Ar(pt0.X + xTraiGoc_N, pt0.Y + yCatD1_N, daiAlongAxes - 2 * NorlazoVeThep_N, hSpan_N - 2 * NorlazoVeThep_N, CDbl(stepD2_N), "NẮP BỂ", 1, thepRaiTenD2_N, CDbl(dk2dist_N), 1, "MIVELIA.MBD.TCT.MC")
                            ElseIf chonLoaiThep_N = 1 Then
                                mdl_thep_thay_doi_chieu_dai.AddTH3M(pt0.X, pt0.Y, xTraiGoc_N, yRaiD1_N + 10, xPhaiGoc_N, yRaiD1_N + 10, mdl_thep_thay_doi_chieu_dai.DaiAB(xTraiGoc_N, yRaiD1_N, xPhaiGoc_N, yRaiD1_N), 0, "T", "NẮP BỂ", 1, thepRaiTenD1_N, CDbl(dk1dist_N), numRaiD1_N, "MIVELIA.MBD.TCT.MB")
                                mdl_thep_thay_doi_chieu_dai.AddTH3MC_Ar(pt0.X + xTraiGoc_N, pt0.Y + yCatD1_N, daiAlongAxes - 2 * NorlazoVeThep_N, hSpan_N - 2 * NorlazoVeThep_N, CDbl(stepD2_N), CDbl(Mocthep_N), "NẮP BỂ", 1, thepRaiTenD2_N, CDbl(dk2dist_N), 1, "MIVELIA.MBD.TCT.MC")
                            ElseIf chonLoaiThep_N = 2 Then
                                mdl_thep_thay_doi_chieu_dai.AddTH9T(pt0.X, pt0.Y, xTraiGoc_N, yNapBe - NorlazoVeThep_N, xTraiGoc_N, yRaiD1_N, xPhaiGoc_N, yRaiD1_N, xPhaiGoc_N, yNapBe - NorlazoVeThep_N, "NẮP BỂ", 1, thepRaiTenD1_N, CDbl(dk1dist_N), numRaiD1_N, "MIVELIA.MBD.TCT.MB")
                                mdl_thep_thay_doi_chieu_dai.AddTH9MC_Ar_be(pt0.X + xTraiGoc_N, pt0.Y + yCatD1_N, daiAlongAxes - 2 * NorlazoVeThep_N, hSpan_N - 2 * NorlazoVeThep_N, CDbl(stepD2_N), CDbl(Mocthep_N), "NẮP BỂ", 1, thepRaiTenD2_N, CDbl(dk2dist_N), 1, "MIVELIA.MBD.TCT.MC")
                            End If
                        End If

                        '--- Ký hiệu thép nắp tại mỗi nhịp ---
                        Dim loopDiameter_N As Double = hSpan_N - 2 * NorlazoVeThep_N
                        ' The top-slab labels use their own span and spacing. Their -250 offset
                        ' does not include ChieuDayBeTongLot.
                        Dim numSteps1_N As Integer = CInt(Math.Ceiling(loopDiameter_N / CDbl(stepD2_N)))
                        Dim realPhaseStep1_N As Double = loopDiameter_N / numSteps1_N
                        Dim numStepsT_N As Integer = 0
                        Dim realPhaseStepT_N As Double = 0
                        If coLopTren_N Then
                            numStepsT_N = CInt(Math.Ceiling(loopDiameter_N / CDbl(catTopStep_N)))
                            realPhaseStepT_N = loopDiameter_N / numStepsT_N
                        End If
                        For i As Integer = 0 To nAxes - 2
                            If designs(i) Is Nothing Then Continue For
                            Dim xSteelStop_N As Double = lx(i) + localW(i)
                            Dim m1_N As Integer = CInt((xSteelStop_N - 500 - xTraiGoc_N) / realPhaseStep1_N)
                            m1_N = Math.Max(0, Math.Min(numSteps1_N, m1_N))
                            Dim xStartText1_N As Double = xTraiGoc_N + m1_N * realPhaseStep1_N
                            Dim xStartText1_shifted_N As Double = xStartText1_N + 4.5 * realPhaseStep1_N
                            KH_TyLe_Be3D.KyHieuDayR_TyLe(If(dir = "X", xStartText1_shifted_N, xStartText1_N), If(dir = "X", yRaiD1_N, yCatD1_N), -250, 100, LA_KHAC(), LA_TEXT(), tbGhiChuD1_N, thepRaiTenD1T_N, CInt(grid.TyLeBanVe), pt0.X, pt0.Y)
                            KH_TyLe_Be3D.KyHieuDayR_TyLe(If(dir = "X", xStartText1_N, xStartText1_shifted_N), If(dir = "X", yCatD1_N, yRaiD1_N), -250, 100, LA_KHAC(), LA_TEXT(), tbGhiChuD2_N, thepRaiTenD2T_N, CInt(grid.TyLeBanVe), pt0.X, pt0.Y)
                            If coLopTren_N Then
                                Dim m1T_N As Integer = CInt((xSteelStop_N - 500 - xTraiGoc_N) / realPhaseStepT_N)
                                m1T_N = Math.Max(0, Math.Min(numStepsT_N, m1T_N))
                                Dim xStartText1T_N As Double = xTraiGoc_N + m1T_N * realPhaseStepT_N
                                Dim xStartText1T_shifted_N As Double = xStartText1T_N + 4.5 * realPhaseStepT_N
                                KH_TyLe_Be3D.KyHieuDayR_TyLe(If(dir = "X", xStartText1T_shifted_N, xStartText1T_N), If(dir = "X", yRaiD1T_N, yCatD1T_N), 250, 100, LA_KHAC(), LA_TEXT(), tbGhiChuD1T_N, thepCatTenD1T_N, CInt(grid.TyLeBanVe), pt0.X, pt0.Y)
                                KH_TyLe_Be3D.KyHieuDayR_TyLe(If(dir = "X", xStartText1T_N, xStartText1T_shifted_N), If(dir = "X", yCatD1T_N, yRaiD1T_N), 250, 100, LA_KHAC(), LA_TEXT(), tbGhiChuD2T_N, thepCatTenD2T_N, CInt(grid.TyLeBanVe), pt0.X, pt0.Y)
                            End If
                        Next
                    End If

                    '--- 10. Bảng thống kê ---
                    Dim tableAnchor As New Point3d(pt0.X + lx(iLast) + localW(iLast) + 2850, pt0.Y + 950, 0)
                    ' The table goes 2850 right of the last outline and 950 above pt0. It is drawn
                    ' only when drawTable is set, but the anchor is returned either way.
                    If drawTable Then CauKienInforExts.DrawTable(allCks, tableAnchor)

                    ' result is created only inside this block, so it stays Nothing when no wall
                    ' could be drawn.
                    result = New MatCatGhepResult With {.Cks = allCks, .TableAnchor = tableAnchor}
                End If
                ' Commit follows everything, including the table. The missing-design message comes
                ' after the lock has been released.
                acTrans.Commit()
            End Using
        End Using

        '--- Báo nếu có trục thiếu thiết kế ---
        If missingKeys.Count > 0 Then
            ' Lists axes that had no design of their own and, for inner axes, no other inner axis
            ' to borrow from.
            MsgBox("Đã bỏ qua (chưa có thiết kế, không tìm được trục giữa khác): " & String.Join(", ", missingKeys),
                   MsgBoxStyle.Exclamation, "Thông báo")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Vẽ MẶT CẮT GHÉP CẢ HAI PHƯƠNG (X xếp ngang theo trục X, Y xếp dọc).
    ''' Mặt cắt Y được đẩy thấp xuống thêm chiều cao bể + 3m so với X.
    ''' Bảng kê đặt phải tại giao của 2 tổng mặt cắt (góc dưới-phải mặt cắt X).
    ''' </summary>
    ''' <param name="grid">Hệ thống lưới bể chứa</param>
    Public Sub VeMatCatGhep_CaHai(ByVal grid As TankGridSystem)
        ' The Kiem_Tra_Ban_Quyen99 check runs here, and again inside each VeMatCatGhep call.
        Dim app As New Active_main
        If Not app.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(app) : Exit Sub
        End If
        On Error Resume Next

        '--- 1. Chọn điểm chèn gốc ---
        Dim pt0 As New Point3d(0, 0, 0)
        ChonDiemChen(Point3d.Origin, pt0, New String() {"Chọn vị trí bắt đầu vẽ mặt cắt ghép (cả phương X và Y):"})
        If SYS_GET_OUT2 = True Then Exit Sub
        ' The pick is rounded once here and passed as fixedPt0, so neither VeMatCatGhep call
        ' prompts again.
        pt0 = New Point3d(Math.Round(pt0.X), Math.Round(pt0.Y), 0)

        '--- 2. Y được dời thấp xuống thêm chiều cao bể + 3m ---
        Dim chieuCaoBeTotal As Double = grid.TankHeight
        ' The Y section is moved down by TankHeight plus 3000; a TankHeight of 3500 puts it 6500
        ' below the pick. With includePerpStats False in both runs, each wall is scheduled only by
        ' its own direction's run.
        Dim ptY As New Point3d(pt0.X, pt0.Y - chieuCaoBeTotal - 3000, 0)

        '--- 3. Vẽ X tại vị trí gốc (không vẽ bảng) ---
        Dim resX = VeMatCatGhep("X", grid, includePerpStats:=False, drawTable:=False, fixedPt0:=pt0)

        '--- 4. Vẽ Y phía dưới (không vẽ bảng), gộp thống kê với X ---
        Dim resY = VeMatCatGhep("Y", grid, includePerpStats:=False, drawTable:=False,
                                allCksAccum:=If(resX Is Nothing, Nothing, resX.Cks), fixedPt0:=ptY)

        ' Both runs returning Nothing (no axes in either direction, or no drawable wall) ends here
        ' with a message.
        If resX Is Nothing AndAlso resY Is Nothing Then
            MsgBox("Không vẽ được mặt cắt nào (thiếu cả trục X và Y).", MsgBoxStyle.Exclamation, "Thông báo")
            Exit Sub
        End If

        '--- 5. Vẽ bảng thống kê tại góc dưới-phải mặt cắt X ---
        If resX IsNot Nothing Then
            ' resX.Cks already holds the Y schedules, because the Y run appended to that same
            ' list. The table takes the Y of the X anchor and the larger X of both anchors, so it
            ' lies right of the wider section.
            Dim bangX As Double = resX.TableAnchor.X
            If resY IsNot Nothing Then bangX = Math.Max(bangX, resY.TableAnchor.X)
            Dim anchor As New Point3d(bangX, resX.TableAnchor.Y, 0)
            CauKienInforExts.DrawTable(resX.Cks, anchor)
        ElseIf resY IsNot Nothing Then
            ' Only the Y section was drawn, so its own list and anchor are used.
            CauKienInforExts.DrawTable(resY.Cks, resY.TableAnchor)
        End If
    End Sub

    ''' <summary>
    ''' Tính phần thép vách bị lỗ mở cắt: các đoạn thép thay thế và số thanh bị bỏ.
    ''' </summary>
    Private Function ComputeWallOpeningAdj(
            ByVal openings As List(Of WallOpeningData),
            ByVal H_Be As Double,
            ByVal L_V As Double,
            ByVal Norlazo_Ve_V As Double,
            ByVal L_M As Double,
            ByVal FA1_V As Double,
            ByVal FA1_V_a As Double,
            ByVal coNap As Boolean,
            ByVal cThepCho As Boolean,
            ByVal FA2_V As Double,
            ByVal FA2_V_a As Double,
            ByVal daiStep As Integer) As WallOpeningSteelAdj

        ' For each opening, the cut bars are counted and replaced by shorter pieces (two vertical,
        ' two horizontal), and the cross bars inside it are removed. Afterwards the horizontal cut
        ' count is recomputed from merged heights. CInt rounds .5 to even throughout.
        Dim adj As New WallOpeningSteelAdj

        For Each wo In openings
            '--- Thép đứng bị lỗ cắt: thay bằng đoạn dưới lỗ và đoạn trên lỗ ---
            Dim nAffected1 As Integer = CInt(wo.Width / FA1_V_a)
            ' The vertical bars cut are Width / FA1_V_a rounded: a 900-wide opening at 200 gives
            ' 4.5, which becomes 4. This value is summed over all openings into nAffected1.
            If nAffected1 > 0 Then
                adj.nAffected1 += nAffected1
                ' The lower piece reaches from the bottom hook up to the opening: L_M plus ZHeight
                ' less the offset, scheduled as TH.6.
                Dim haiV_Truc_Dung_mo As Double = wo.ZHeight - Norlazo_Ve_V
                Dim dai1 As Object = mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(L_M) + CInt(haiV_Truc_Dung_mo), CInt(FA1_V))
                adj.segs1.Add(New WallSteelSeg With {.Count = nAffected1, .Block = "TH.6",
                                                     .L1 = CInt(L_M).ToString, .L2 = CInt(haiV_Truc_Dung_mo).ToString,
                                                     .DAI = CDbl(dai1)})
                ' The upper piece runs from the opening top to the top offset. With H_Be 3000,
                ' offset 30, ZHeight 1000 and Height 800, it is 3000 - 30 - 1000 - 800 = 1170.
                Dim DoSauV_Be_Truc_Ngang_mo As Double = H_Be - Norlazo_Ve_V - wo.ZHeight - wo.Height
                ' The upper piece gets an L_M leg when there is a top slab or cThepCho (TH.6).
                ' Otherwise it is a straight TH.2 with only L2.
                Dim l2tr_Nap_Day As Double = If(coNap, L_M, If(cThepCho, L_M, 0))
                Dim dai2 As Object = mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(DoSauV_Be_Truc_Ngang_mo) + CInt(l2tr_Nap_Day), CInt(FA1_V))

                If l2tr_Nap_Day > 0 Then
                    adj.segs1.Add(New WallSteelSeg With {.Count = nAffected1, .Block = "TH.6",
                                                        .L1 = CInt(l2tr_Nap_Day).ToString, .L2 = CInt(DoSauV_Be_Truc_Ngang_mo).ToString,
                                                        .DAI = CDbl(dai2)})
                Else
                    adj.segs1.Add(New WallSteelSeg With {.Count = nAffected1, .Block = "TH.2",
                                                        .L2 = CInt(DoSauV_Be_Truc_Ngang_mo).ToString,
                                                        .DAI = CDbl(dai2)})
                End If
            End If

            '--- Thép ngang bị lỗ cắt: thay bằng đoạn bên trái và đoạn bên phải lỗ ---
            Dim nAffected2 As Integer = CInt(wo.Height / FA2_V_a)
            ' This per-opening horizontal count sizes the left and right pieces. It is not added
            ' to adj.nAffected2, which is set from the merged heights further down.
            If nAffected2 > 0 Then
                ' The left piece is L_M plus PosAlongWall less the offset. The right piece covers
                ' the rest of the length: L_V - offset - PosAlongWall - Width, plus L_M.
                Dim vt_Truc_Ngang_bien_mo As Double = wo.PosAlongWall - Norlazo_Ve_V
                Dim dai3 As Object = mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(L_M) + CInt(vt_Truc_Ngang_bien_mo), CInt(FA2_V))
                adj.segs2.Add(New WallSteelSeg With {.Count = nAffected2, .Block = "TH.6",
                                                    .L1 = CInt(L_M).ToString, .L2 = CInt(vt_Truc_Ngang_bien_mo).ToString,
                                                    .DAI = CDbl(dai3)})

                Dim Chieu_ngang_bien_mo As Double = L_V - Norlazo_Ve_V - wo.PosAlongWall - wo.Width
                Dim dai4 As Object = mdl_ve.Hieu_Chinh_Chieu_Dai(CInt(Chieu_ngang_bien_mo) + CInt(L_M), CInt(FA2_V))
                adj.segs2.Add(New WallSteelSeg With {.Count = nAffected2, .Block = "TH.6",
                                                    .L1 = CInt(L_M).ToString, .L2 = CInt(Chieu_ngang_bien_mo).ToString,
                                                    .DAI = CDbl(dai4)})
            End If

            '--- Thép đai nằm trong lỗ bị bỏ ---
            Dim nT3a As Integer = CInt(wo.Height / (daiStep * FA2_V_a))
            ' Removed cross bars are rows in the height times columns in the width, at daiStep
            ' spacing. Height 800 with FA2_V_a 200 and daiStep 2 gives 2 rows; Width 900 with
            ' FA1_V_a 200 gives 2.25, which becomes 2 columns, so 4 are removed.
            Dim nT2a As Integer = CInt(wo.Width / (daiStep * FA1_V_a))
            adj.nRemoved3 += nT3a * nT2a
        Next

        '--- Số thanh ngang bị cắt: tính theo hợp các khoảng cao độ của lỗ (không đếm trùng) ---
        Dim starts As New List(Of Double)
        ' Heights are merged so that a bar crossing two openings at the same level is counted
        ' once. Openings spanning 500-1500 and 1000-2000 merge into 1500 of height, and 1500 / 200
        ' = 7.5 rounds to 8.
        Dim ends As New List(Of Double)
        For Each op In openings
            If op.Height > 0 Then
                starts.Add(op.ZHeight)
                ends.Add(op.ZHeight + op.Height)
            End If
        Next
        If starts.Count > 0 Then
            ' Sorting indices by start lets a single pass merge the intervals. Openings with zero
            ' height were left out above.
            Dim order As List(Of Integer) = Enumerable.Range(0, starts.Count).OrderBy(Function(idx) starts(idx)).ToList()
            Dim curStart As Double = starts(order(0))
            Dim curEnd As Double = ends(order(0))
            Dim totalH As Double = 0
            For n As Integer = 1 To order.Count - 1
                Dim sN As Double = starts(order(n))
                Dim eN As Double = ends(order(n))
                ' An interval that starts at or before the current end (touching counts) extends
                ' it. Otherwise the current interval is added to totalH and a new one begins.
                If sN <= curEnd Then
                    curEnd = Math.Max(curEnd, eN)
                Else
                    totalH += curEnd - curStart
                    curStart = sN
                    curEnd = eN
                End If
            Next
            totalH += curEnd - curStart
            ' When no opening has a positive height, this line is skipped and nAffected2 stays 0.
            adj.nAffected2 = CInt(totalH / FA2_V_a)
        End If

        Return adj
    End Function

    ''' <summary>
    ''' Inserts CAODO_SXC at (x1, y1) relative to (x0, y0) and writes |CD| in metres with two
    ''' decimals, 150 to the right and 62 above. CD 2500 prints "- 2.50" and CD 0 prints "%%p 0.00",
    ''' the AutoCAD ± code. A negative CD also prints "- ", because only the absolute value is used.
    ''' </summary>
    Private Sub ChenCaoDo_Be3D(ByVal x1 As Double, ByVal y1 As Double, ByVal CD As Double, ByVal hiText As Double, ByVal x0 As Double, ByVal y0 As Double)
        mdl_ve.Insert_Block1(x1, y1, "CAODO_SXC", x0, y0)
        Dim gtCD As Double = Math.Abs(CD) / 1000
        Dim doCao_M As String = gtCD.ToString("F2")

        If Math.Abs(CD) = 0 Then
            mdl_ve.AddTextSXC(x1 + 150, y1 + 62, "%%p " & doCao_M, hiText, LA_TEXT(), 0.7, 0, x0, y0, False)
        Else
            mdl_ve.AddTextSXC(x1 + 150, y1 + 62, "- " & doCao_M, hiText, LA_TEXT(), 0.7, 0, x0, y0, False)
        End If
    End Sub

    ''' <summary>Kết quả trả về của VeMatCatGhep để gọi từ bên ngoài.</summary>
    Public Class MatCatGhepResult
        ''' <summary>
        ''' The schedules gathered by the run; when allCksAccum was given, this is that same list.
        ''' </summary>
        Public Cks As List(Of CauKienInfor)
        ''' <summary>
        ''' The table position, drawn or not: 2850 right of the last outline and 950 above the
        ''' section origin.
        ''' </summary>
        Public TableAnchor As Point3d
    End Class

    ''' <summary>
    ''' One replacement bar piece. Count is per layer and per opening (DrawWall multiplies it by
    ''' soLop and SL_V), L1/L2 are table text, and DAI comes from Hieu_Chinh_Chieu_Dai.
    ''' </summary>
    Private Class WallSteelSeg
        Public Count As Integer
        Public Block As String
        ''' <summary>
        ''' L1 stays "" for TH.2 pieces, which have no leg.
        ''' </summary>
        Public L1 As String = ""
        Public L2 As String = ""
        Public DAI As Double
    End Class

    ''' <summary>
    ''' Totals for one wall. nAffected1 is summed over openings, nAffected2 comes from the merged
    ''' heights, segs1/segs2 hold two pieces per opening in opening order, and nRemoved3 is taken
    ''' off the cross-bar count.
    ''' </summary>
    Private Class WallOpeningSteelAdj
        Public nAffected1 As Integer = 0
        Public segs1 As New List(Of WallSteelSeg)
        Public nAffected2 As Integer = 0
        Public segs2 As New List(Of WallSteelSeg)
        Public nRemoved3 As Integer = 0
    End Class

End Module
