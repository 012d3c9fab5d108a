Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Main_be
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the septic tank at a picked point: the plan with its chambers, section A-A above it
    ''' (lean concrete, bottom slab, walls, lid) with the steel the options ask for, and the bar
    ''' schedule to the right. The plan outline carries the BE_PHOT data (L1, L2, B, H1..H4, tank
    ''' type, steel kg of one tank) that TKL_Be_Tu_Hoai reads back.
    ''' </summary>
    Public Sub Ve_be_phot_ok()
        Call ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt bể tự hoại...")
        If SYS_GET_OUT2 = True Then Exit Sub
        Using currentDocLock As DocumentLock = DOC().LockDocument
            ' The schedule's blocks (TIEUDE.BTKD, TH.*) come from Data\Template.dwg.
            Khoi_Tao_Moi_Truong_Do_Hoa_LT()
            Dim L1 As Double = CDbl(txtL1.Text), L2 As Double = CDbl(txtL2.Text), B As Double = CDbl(txtB.Text)
            Dim H1 As Double = CDbl(txtH1.Text), H2 As Double = CDbl(txtH2.Text), H3 As Double = CDbl(txtH3.Text), H4 As Double = CDbl(txtH4.Text)
            Dim Lm As Double = CDbl(txt_L_be_moc.Text), Ln As Double = CDbl(txt_L_noi.Text)
            Dim a As Double = CDbl(bv_thep())
            ' Tank type as the quantities read it (Be_Phot.KL_BEPHOT): 1 one chamber, 2 two chambers,
            ' 3 three chambers with a half wall (loại 2), 4 three chambers in a row (loại 1).
            Dim loai As Integer = If(RDO_be_1_ngan.Checked, 1, If(RDO_be_2_ngan.Checked, 2, If(RDO_be_3_ngan_2.Checked, 3, 4)))
            ' Cross-wall centre lines along L1: the first chamber holds 3/4 of a two-chamber tank and
            ' half of a three-chamber one.
            Dim vach As Double() = {New Double() {}, New Double() {L1 * 3 / 4}, New Double() {L1 / 2}, New Double() {L1 / 2, L1 * 3 / 4}}(loai - 1)
            ' Wall centre-line length, as the masonry quantity counts it.
            Dim P As Double = 2 * ((L1 - B) + (L2 - B)) + vach.Length * (L2 - 2 * B) + If(loai = 3, L1 / 2 - B, 0)

            '-----------------------------------------MẶT BẰNG------------------------------
            Dim X0 As Double = pt.X, Y0 As Double = pt.Y
            hinh_vuong(-H4, -H4, L1 + H4, L2 + H4, LA_KHAC(), 0, X0, Y0)
            hinh_vuong(B, B, L1 - B, L2 - B, LA_BT(), 0, X0, Y0)
            Dim tuong As New List(Of Double()) From {New Double() {0, 0, L1, B}, New Double() {0, L2 - B, L1, L2}, New Double() {0, B, B, L2 - B}, New Double() {L1 - B, B, L1, L2 - B}}
            For Each x In vach
                tuong.Add(New Double() {x - B / 2, B, x + B / 2, L2 - B})
            Next
            If loai = 3 Then tuong.Add(New Double() {L1 / 2 + B / 2, L2 / 2 - B / 2, L1 - B, L2 / 2 + B / 2})
            For i = 4 To tuong.Count - 1
                hinh_vuong(tuong(i)(0), tuong(i)(1), tuong(i)(2), tuong(i)(3), LA_BT(), 0, X0, Y0)
            Next
            If hatch_be.Checked Then
                For Each t In tuong
                    HacthHCN(t(0), t(1), t(2), t(3), LA_KHAC(), LA_KHAC(), "ANSI31", True, CDec(hatch_bt_MD() * 2), X0, Y0)
                Next
            End If
            Dim xs As New List(Of Double) From {0, B}
            For Each x In vach
                xs.AddRange({x - B / 2, x + B / 2})
            Next
            xs.AddRange({L1 - B, L1})
            Dim_chuoi(xs, -H4 - 100, 0, X0, Y0)
            Dim_chuoi(New List(Of Double) From {0, B, L2 - B, L2}, -H4 - 100, 90, X0, Y0)
            ' Section A-A runs along L1 through the second quarter of the width, clear of the half wall.
            For Each x In {-H4 - 200.0, L1 + H4 + 50}
                AddPL2(x, L2 / 4, x + 150, L2 / 4, LA_KHAC(), 2, X0, Y0)
                AddTextSXC(x + 40, L2 / 4 + 20, "A", caochu_MD() + 30, LA_TEXT(), 0.7, 0, X0, Y0, False)
            Next
            AddTextSXC(L1 / 2, -H4 - 100 - 3 * kc2dim() - 300, "%%UMẶT BẰNG BỂ TỰ HOẠI", caochu_MD() + 30, LA_TEXT(), 0.7, 0, X0, Y0, True)

            '-----------------------------------------MẶT CẮT A-A------------------------------
            Dim gX As Double = X0, gY As Double = Y0 + L2 + H4 + 2000
            Dim Ht As Double = H3 + H1
            hinh_vuong(-H4, -H4, L1 + H4, 0, LA_KHAC(), 0, gX, gY)
            hinh_vuong(0, 0, L1, H3, LA_BT(), 0, gX, gY)
            Dim mc As New List(Of Double()) From {New Double() {0, H3, B, Ht}, New Double() {L1 - B, H3, L1, Ht}}
            For Each x In vach
                mc.Add(New Double() {x - B / 2, H3, x + B / 2, Ht})
            Next
            ' Precast slabs (tấm đan) are split over the cross walls; a cast lid (nắp bể) is one piece.
            Dim nap As New List(Of Double) From {0}
            If RDO_Thep_tam_dan.Checked Then nap.AddRange(vach)
            nap.Add(L1)
            For Each t In mc
                hinh_vuong(t(0), t(1), t(2), t(3), LA_BT(), 0, gX, gY)
            Next
            For i = 1 To nap.Count - 1
                hinh_vuong(nap(i - 1), Ht, nap(i), Ht + H2, LA_BT(), 0, gX, gY)
            Next
            If hatch_be.Checked Then
                HacthHCN(-H4, -H4, L1 + H4, 0, LA_KHAC(), LA_KHAC(), "AR-CONC", True, hatch_bt_MD(), gX, gY)
                HacthHCN(0, 0, L1, H3, LA_KHAC(), LA_KHAC(), "AR-CONC", True, hatch_bt_MD(), gX, gY)
                For Each t In mc
                    HacthHCN(t(0), t(1), t(2), t(3), LA_KHAC(), LA_KHAC(), "ANSI31", True, CDec(hatch_bt_MD() * 2), gX, gY)
                Next
                For i = 1 To nap.Count - 1
                    HacthHCN(nap(i - 1), Ht, nap(i), Ht + H2, LA_KHAC(), LA_KHAC(), "AR-CONC", True, hatch_bt_MD(), gX, gY)
                Next
            End If
            Dim_chuoi(xs, -H4 - 100, 0, gX, gY)
            Dim_chuoi(New List(Of Double) From {-H4, 0, H3, Ht, Ht + H2}, -H4 - 100, 90, gX, gY)
            AddTextSXC(L1 / 2, -H4 - 100 - 3 * kc2dim() - 300, "%%UMẶT CẮT A-A", caochu_MD() + 30, LA_TEXT(), 0.7, 0, gX, gY, True)

            ' Bars of the schedule: {mark, diameter, straight length, hook length, count}.
            Dim thep As New List(Of Double())
            ' Bottom slab: one layer (bars 1 along L1, 2 along L2 at the underside) or two (3 and 4
            ' at the top face too), hooked up from the bottom layer and down from the top one. A
            ' checked splice lengthens that layer's bars by the lap, drawn at mid-span.
            Dim lop As Integer = If(RDO_khong_thep.Checked, 0, If(RDO_co_thep_1_lop.Checked, 1, 2))
            For k = 1 To lop
                Dim y As Double = If(k = 1, a, H3 - a), s As Double = If(k = 1, 1, -1)
                Dim d1 As Double = CDbl(If(k = 1, Fa_1, Fa_3).Text), a1 As Double = CDbl(If(k = 1, Fa_11, Fa_33).Text)
                Dim d2 As Double = CDbl(If(k = 1, Fa_2, Fa_4).Text), a2 As Double = CDbl(If(k = 1, Fa_22, Fa_44).Text)
                Dim noi As Boolean = If(k = 1, cb_noi_thep_duoi, cb_noi_thep_tren).Checked
                If noi Then
                    AddPL4(a, y + s * Lm, a, y, L1 / 2 + Ln / 2, y, L1 / 2 + Ln / 2, y, LA_TC(), 0, False, gX, gY)
                    AddPL4(L1 / 2 - Ln / 2, y + s * d1, L1 / 2 - Ln / 2, y + s * d1, L1 - a, y + s * d1, L1 - a, y + s * Lm, LA_TC(), 0, False, gX, gY)
                Else
                    AddPL4(a, y + s * Lm, a, y, L1 - a, y, L1 - a, y + s * Lm, LA_TC(), 0, False, gX, gY)
                End If
                Dim n2 As Double = Math.Round((L1 - 2 * a) / a2, 0) + 1
                Hacth_Array2(a, y + s * (d1 + d2) / 2, d2 / 2, LA_TC(), LA_TC(), n2, 1, L1 - 2 * a, 0, gX, gY)
                Dim sh As Integer = 2 * k - 1
                Them_thep(thep, sh, d1, L1 - 2 * a + If(noi, Ln, 0), Lm, Math.Round((L2 - 2 * a) / a1, 0) + 1)
                Them_thep(thep, sh + 1, d2, L2 - 2 * a + If(noi, Ln, 0), Lm, n2)
                KHT_duoi_phai_1(L1 * (2 * k - 1) / 4, y, 0, LA_DIM(), caochu_MD(), "%%c" & d1 & ky_hieu_rai_thep_MD() & a1, sh, caochu_MD(), 0.7, LA_TEXT(), gX, gY)
                KHT_tren_phai_1(a + (L1 - 2 * a) / (n2 - 1), y + s * (d1 + d2) / 2, 0, LA_DIM(), caochu_MD(), "%%c" & d2 & ky_hieu_rai_thep_MD() & a2, sh + 1, caochu_MD(), 0.7, LA_TEXT(), gX, gY)
            Next

            ' Walls: one layer at the wall's middle, vertical bars (7) hooked into the slab and the
            ' lid toward the tank's inside, horizontal bars (8) running round the walls, and ties (9)
            ' across the wall.
            If rdo_bo_tri_thep_tuong.Checked Then
                Dim t1 As Double = CDbl(txt_T_fa1.Text), s1 As Double = CDbl(txt_T_fa11.Text)
                Dim t2 As Double = CDbl(txt_T_fa2.Text), s2 As Double = CDbl(txt_T_fa22.Text)
                Dim t3 As Double = CDbl(txt_T_fa3.Text), s3 As Double = CDbl(txt_T_fa33.Text)
                Dim nT2 As Double = Math.Round(H1 / s2, 0) + 1
                For Each t In mc
                    Dim xc As Double = (t(0) + t(2)) / 2, hk As Double = If(xc < L1 / 2, Lm, -Lm)
                    AddPL4(xc + hk, a, xc, a, xc, Ht + H2 - a, xc + hk, Ht + H2 - a, LA_TC(), 0, False, gX, gY)
                    Hacth_Array2(xc + Math.Sign(hk) * (t1 + t2) / 2, H3, t2 / 2, LA_TC(), LA_TC(), 1, nT2, 0, H1, gX, gY)
                    For y As Double = H3 + s3 To Ht - 1 Step s3
                        Addline1(t(0) + a, y, t(2) - a, y, LA_TC(), gX, gY, Nothing)
                    Next
                Next
                Dim xw As Double = B / 2, yw As Double = H3 + H1 / 2
                KHT_tren_phai_1(xw, yw, 0, LA_DIM(), caochu_MD(), "%%c" & t1 & ky_hieu_rai_thep_MD() & s1, "7", caochu_MD(), 0.7, LA_TEXT(), gX, gY)
                KHT_tren_trai_1(L1 - xw - (t1 + t2) / 2, yw, 0, LA_DIM(), caochu_MD(), "%%c" & t2 & ky_hieu_rai_thep_MD() & s2, "8", caochu_MD(), 0.7, LA_TEXT(), gX, gY)
                KHT_tren_phai_1(xw, H3 + s3, 0, LA_DIM(), caochu_MD(), "%%c" & t3 & ky_hieu_rai_thep_MD() & s3, "9", caochu_MD(), 0.7, LA_TEXT(), gX, gY)
                Them_thep(thep, 7, t1, Ht + H2 - 2 * a, Lm, Math.Round(P / s1, 0) + 1)
                Them_thep(thep, 8, t2, P, 0, nT2)
                Them_thep(thep, 9, t3, B - 2 * a, 0, Math.Floor((H1 - 1) / s3) * (Math.Round(P / s3, 0) + 1))
            End If

            ' Lid: bars 5 along L1 in each slab or lid piece, 6 along L2.
            Dim f5 As Double = CDbl(Fa_5.Text), s5 As Double = CDbl(Fa_55.Text)
            Dim f6 As Double = CDbl(Fa_6.Text), s6 As Double = CDbl(Fa_66.Text)
            For i = 1 To nap.Count - 1
                Dim x1 As Double = nap(i - 1) + a, x2 As Double = nap(i) - a
                Addline1(x1, Ht + a, x2, Ht + a, LA_TC(), gX, gY, Nothing)
                Dim n6 As Double = Math.Round((x2 - x1) / s6, 0) + 1
                Hacth_Array2(x1, Ht + a + (f5 + f6) / 2, f6 / 2, LA_TC(), LA_TC(), n6, 1, x2 - x1, 0, gX, gY)
                Them_thep(thep, 5, f5, x2 - x1, 0, Math.Round((L2 - 2 * a) / s5, 0) + 1)
                Them_thep(thep, 6, f6, L2 - 2 * a, 0, n6)
            Next
            KHT_tren_trai_1(L1 / 4, Ht + a, 0, LA_DIM(), caochu_MD(), "%%c" & f5 & ky_hieu_rai_thep_MD() & s5, "5", caochu_MD(), 0.7, LA_TEXT(), gX, gY)
            KHT_tren_phai_1(L1 - a, Ht + a + (f5 + f6) / 2, 0, LA_DIM(), caochu_MD(), "%%c" & f6 & ky_hieu_rai_thep_MD() & s6, "6", caochu_MD(), 0.7, LA_TEXT(), gX, gY)

            '-----------------------------------------BẢNG THỐNG KÊ THÉP------------------------------
            Dim maxCCR As Double = X0 + L1 + H4 + 1500, minCCR As Double = gY + 450
            Insert_Block1(-150, -150 + 590, "TIEUDE.BTKD", maxCCR, minCCR)
            AddTextSXC(-60, -230 + 20, "BỂ TỰ HOẠI (SL: 1)", 25, LA_TEXT(), 0.7, 90, maxCCR, minCCR, False)
            Dim gt1 As Double = 0.00000616537558266997
            Dim tong_kl_thep As Double = 0
            For i = 0 To thep.Count - 1
                Dim r = thep(i)
                If r(3) > 0 Then
                    mdl_ve.Add_TK_Type8_Ex_MD(maxCCR, minCCR - 90 * i, r(0), r(3), r(2), r(3), r(1), r(4), 1)
                Else
                    mdl_ve.Add_TK_Type1_Ex_MD(maxCCR, minCCR - 90 * i, r(0), r(2), r(1), r(4), 1)
                End If
                tong_kl_thep += Math.Round(r(4) * (r(2) + 2 * r(3)) * gt1 * r(1) ^ 2, 2)
            Next

            ' The plan outline, tagged for the quantity take-off.
            Dim db As Database = HostApplicationServices.WorkingDatabase
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim btr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
                Dim pl As New Polyline
                pl.AddVertexAt(0, New Point2d(X0, Y0), 0, 0, 0)
                pl.AddVertexAt(1, New Point2d(X0 + L1, Y0), 0, 0, 0)
                pl.AddVertexAt(2, New Point2d(X0 + L1, Y0 + L2), 0, 0, 0)
                pl.AddVertexAt(3, New Point2d(X0, Y0 + L2), 0, 0, 0)
                pl.Closed = True
                pl.Layer = LA_BT()
                btr.AppendEntity(pl)
                tr.AddNewlyCreatedDBObject(pl, True)
                AddXdata(pl, APP_XDATA_BE_PHOT, L1, L2, B, H1, H2, H3, H4, CDbl(loai), tong_kl_thep)
                tr.Commit()
            End Using
        End Using
    End Sub

    ' Adds count bars to the schedule row of the same mark and length, or starts a new row.
    Private Sub Them_thep(thep As List(Of Double()), sh As Double, dk As Double, dai As Double, moc As Double, sl As Double)
        Dim r = thep.FirstOrDefault(Function(x) x(0) = sh AndAlso x(2) = dai)
        If r IsNot Nothing Then r(4) += sl Else thep.Add(New Double() {sh, dk, dai, moc, sl})
    End Sub

    ' A chain of dimensions through the values p along X (goc 0) or Y (goc 90), drawn at kc, then the
    ' overall one a row further out.
    Private Sub Dim_chuoi(p As List(Of Double), kc As Double, goc As Double, X0 As Double, Y0 As Double)
        Dim n As Integer = p.Count - 1
        For i = 0 To n
            Dim u1 As Double = p(If(i = n, 0, i)), u2 As Double = p(If(i = n, n, i + 1))
            Dim d As Double = kc - kc2dim() * If(i = n, 2, 1)
            If goc = 90 Then AddDimSXC(kc, u1, kc, u2, d, 0, 90, X0, Y0) Else AddDimSXC(u1, kc, u2, kc, 0, d, 0, X0, Y0)
        Next
    End Sub
End Class
