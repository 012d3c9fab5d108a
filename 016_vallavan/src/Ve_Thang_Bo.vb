Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' The stair drawing that the stair forms' "Xuất bản vẽ" (btnVe) calls after the licence check: a
''' developed section (flights with their steps, landings, slab thickness Hbn, the bars of the form)
''' and above it the plan, whose outline carries the THANG_BO data that ThangInfo / TKL_Thang_Bo and
''' ThangBoInfor read back: L2, L22, L3, B1, B2, B3, H1, H2, H3, Hbn, steel kg of one stair, Hbc, type.
''' Sizes in mm, as the forms give them: flight 1 runs L2 and rises H1 over width B1, the last flight
''' runs L22 and rises H2 over width B3, B2 is the gap between them, L3 the landing depth, L1 the
''' floor before flight 1. The types whose sizes hold H3 (thang_loai2, thang_loai3, Ziczac2) have a
''' middle flight that runs B2 and rises H3. The zigzag types (Ziczac1, Ziczac2) fold the slab under
''' the steps instead of an inclined soffit and take so_bac_doan_L2 / so_bac_doan_B2 steps; the
''' other flights take the step height Hbc (Cao_bac_B1 for the middle flight when given).
''' Bars: 1 flight bottom, 2 distribution, 3 top at the foot, 4 top at the landing, 5 / 6 landing
''' bottom / top, 7 zigzag top (per step), 8 zigzag bottom (per step; a stirrup round each tread when
''' cb_dai is checked); each given as diameter fa(i) and spacing a(i).
''' </summary>
Module mdl_Ve_Thang_Bo
    Private Const LOP_BV As Double = 20
    ' kg per mm of bar per mm² of diameter squared.
    Private Const KL_THEP As Double = 0.00000616537558266997

    Private Function Bac(h As Double, hb As Double) As Integer
        Return Math.Max(1, CInt(Math.Round(h / hb)))
    End Function

    ' Bars at spacing a over a width B, ends included.
    Private Function Sl(b As Double, a As Double) As Double
        Return If(a > 0, Math.Floor(b / a) + 1, 1)
    End Function

    Private Function PL(pts As IEnumerable(Of Point2d), lay As String, kin As Boolean, X0 As Double, Y0 As Double) As ObjectId
        Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim btr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            Dim p As New Polyline
            p.SetDatabaseDefaults()
            For Each q As Point2d In pts
                p.AddVertexAt(p.NumberOfVertices, New Point2d(q.X + X0, q.Y + Y0), 0, 0, 0)
            Next
            p.Closed = kin
            p.Layer = lay
            PL = btr.AppendEntity(p)
            tr.AddNewlyCreatedDBObject(p, True)
            tr.Commit()
        End Using
    End Function

    Private Sub Gan_Xdata(id As ObjectId, app As String, ParamArray objs As Object())
        Using tr As Transaction = id.Database.TransactionManager.StartTransaction()
            Xdatas.AddXdata(tr.GetObject(id, OpenMode.ForWrite), app, objs)
            tr.Commit()
        End Using
    End Sub

    ' Bars seen end-on (circles of diameter d at pts); the first carries the bar data of all of them.
    Private Sub Thep_tron(pts As List(Of Point2d), d As Double, L As Double, ten As String, sh As String, slCK As Double, X0 As Double, Y0 As Double)
        Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim btr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            For i = 0 To pts.Count - 1
                Dim c As New Circle With {.Center = New Point3d(pts(i).X + X0, pts(i).Y + Y0, 0), .Radius = d / 2}
                c.SetDatabaseDefaults()
                c.Layer = LA_TC()
                btr.AppendEntity(c)
                tr.AddNewlyCreatedDBObject(c, True)
                If i = 0 Then
                    Dim info As New Tao_Thep.SteelInfor With {.Block = "TH.2", .Key = "TH_2", .CauKien = ten, .SL1 = pts.Count, .SLA = pts.Count * slCK, .SH = sh, .DK = d, .L2 = L}
                    info.DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(L, d)
                    info.SaveTo(c)
                End If
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws the stair at p0 (the floor level at the start of L1) and returns the plan outline that
    ''' holds the THANG_BO data. fa / a: the eight bar diameters and spacings; dam: inner landing beam
    ''' (1/0), outer landing beam (1/0), beam b, h, main bar count, main bar diameter, stirrup
    ''' diameter, stirrup spacing.
    ''' </summary>
    Friend Function Ve_Thang(p0 As Point3d, t As Mat_Bang_Dam.ThangBoInfor, ten As String, slCK As Double, nL2 As Integer, nB2 As Integer,
                             hbc1 As Double, dai As Boolean, fa As Double(), a As Double(), dam As Double()) As ObjectId
        Dim X0 As Double = p0.X, Y0 As Double = p0.Y, c As Double = LOP_BV, hs As Double = t.Hbn
        Dim zic As Boolean = t.Loai >= 5
        Dim hb As Double = If(t.Hbc > 0, t.Hbc, 150)
        Dim W As Double = t.B1 + t.B2 + t.B3
        ' The flights in order: run, rise, steps, width.
        Dim ves As New List(Of Double()) From {New Double() {t.L2, t.H1, If(zic, Math.Max(1, nL2), Bac(t.H1, hb)), t.B1}}
        If t.Loai = 2 OrElse t.Loai = 3 OrElse t.Loai = 6 Then ves.Add(New Double() {t.B2, t.H3, If(zic, Math.Max(1, nB2), Bac(t.H3, If(hbc1 > 0, hbc1, hb))), t.B1})
        ves.Add(New Double() {t.L22, t.H2, If(zic, Math.Max(1, nL2), Bac(t.H2, hb)), t.B3})
        Dim kg As Double = 0
        Dim Bar = Sub(i As Integer, n As Double, L As Double) kg += n * L * fa(i) * fa(i) * KL_THEP

        '-----------------------------------------MẶT CẮT------------------------------
        Dim x As Double = t.L1, y As Double = 0
        Dim xs As New List(Of Double) From {0, t.L1}, ys As New List(Of Double) From {0}
        Dim ids As New List(Of ObjectId)
        hinh_vuong(0, -hs, t.L1, 0, LA_BT(), 0, X0, Y0)
        For k = 0 To ves.Count - 1
            Dim R As Double = ves(k)(0), H As Double = ves(k)(1), n As Integer = CInt(ves(k)(2)), B As Double = ves(k)(3)
            Dim tb As Double = R / n, hh As Double = H / n
            Dim pts As New List(Of Point2d)
            For i = 0 To n - 1
                pts.Add(New Point2d(x + i * tb, y + i * hh))
                pts.Add(New Point2d(x + i * tb, y + (i + 1) * hh))
            Next
            pts.Add(New Point2d(x + R, y + H))
            If zic Then
                ' The slab folds under the steps: the step line moved hs right and down.
                pts.Add(New Point2d(x + R, y + H - hs))
                For i = n - 1 To 0 Step -1
                    pts.Add(New Point2d(x + i * tb + hs, y + (i + 1) * hh - hs))
                    pts.Add(New Point2d(x + i * tb + hs, y + i * hh - hs))
                Next
                pts.Add(New Point2d(x, y - hs))
                ids.Add(PL(pts, LA_BT(), True, X0, Y0))
                For i = 0 To n - 1
                    Dim xi As Double = x + i * tb, yi As Double = y + i * hh
                    AddPL4_bim(xi + c, yi - hs + c, xi + c, yi + hh - c, xi + tb + c, yi + hh - c, xi + tb + c, yi + hh - hs + c, LA_TC(), X0, Y0,
                               ten, "TH.9", "7", fa(6), slCK, Sl(B, a(6)), hh + hs - 2 * c, tb, hs - 2 * c)
                    Bar(6, Sl(B, a(6)), hh + tb + 2 * hs - 4 * c)
                    If dai Then
                        Dai_bim(xi, yi + hh - hs, xi + tb, yi + hh, LA_TD(), 0, c, X0, Y0, ten, "TH.14", "8", fa(7), slCK, Sl(B, a(7)), hs - 2 * c, tb - 2 * c, 10 * fa(7))
                        Bar(7, Sl(B, a(7)), 2 * (hs + tb - 4 * c) + 20 * fa(7))
                    Else
                        Dim xe As Double = Math.Min(xi + tb + hs, x + R) - c
                        AddPL2_bim(xi + hs + c, yi + hh - hs + c, xe, yi + hh - hs + c, LA_TC(), X0, Y0, ten, "TH.2", "8", fa(7), slCK, Sl(B, a(7)), xe - xi - hs - c)
                        Bar(7, Sl(B, a(7)), xe - xi - hs - c)
                    End If
                Next
            Else
                ' Inclined soffit hs below the line through the riser feet (dv measured upright).
                Dim Ls As Double = Math.Sqrt(R * R + H * H), dv As Double = hs * Ls / R, dc As Double = c * Ls / R
                pts.Add(New Point2d(x + R, y + H - dv))
                pts.Add(New Point2d(x, y - dv))
                ids.Add(PL(pts, LA_BT(), True, X0, Y0))
                AddPL2_bim(x, y - dv + dc, x + R, y + H - dv + dc, LA_TC(), X0, Y0, ten, "TH.2", "1", fa(0), slCK, Sl(B, a(0)), Ls)
                Bar(0, Sl(B, a(0)), Ls)
                Dim rai As New List(Of Point2d), dd As Double = (fa(0) + fa(1)) / 2 * Ls / R
                For s = 0 To Sl(Ls, a(1)) - 1
                    Dim u As Double = Math.Min(s * a(1), Ls) / Ls
                    rai.Add(New Point2d(x + u * R, y + u * H - dv + dc + dd))
                Next
                Thep_tron(rai, fa(1), B, ten, "2", slCK, X0, Y0)
                Bar(1, rai.Count, B)
                AddPL2_bim(x, y - dc, x + R / 4, y + H / 4 - dc, LA_TC(), X0, Y0, ten, "TH.2", "3", fa(2), slCK, Sl(B, a(2)), Ls / 4)
                Bar(2, Sl(B, a(2)), Ls / 4)
                AddPL4_bim(x + R * 3 / 4, y + H * 3 / 4 - dc, x + R, y + H - c, x + R + t.L3 / 4, y + H - c, x + R + t.L3 / 4, y + H - hs + c, LA_TC(), X0, Y0,
                           ten, "TH.9", "4", fa(3), slCK, Sl(B, a(3)), Ls / 4, t.L3 / 4, hs - 2 * c)
                Bar(3, Sl(B, a(3)), Ls / 4 + t.L3 / 4 + hs - 2 * c)
            End If
            x += R : y += H
            xs.Add(x) : ys.Add(y)
            If k = ves.Count - 1 Then Exit For
            '--- landing at (x, y): slab, bars 5 / 6 along its depth, the landing beams asked for
            hinh_vuong(x, y - hs, x + t.L3, y, LA_BT(), 0, X0, Y0)
            AddPL2_bim(x, y - hs + c, x + t.L3, y - hs + c, LA_TC(), X0, Y0, ten, "TH.2", "5", fa(4), slCK, Sl(W, a(4)), t.L3)
            AddPL2_bim(x, y - c, x + t.L3, y - c, LA_TC(), X0, Y0, ten, "TH.2", "6", fa(5), slCK, Sl(W, a(5)), t.L3)
            Bar(4, Sl(W, a(4)), t.L3)
            Bar(5, Sl(W, a(5)), t.L3)
            Dim bd As Double = dam(2), hd As Double = dam(3)
            For Each bx In {If(dam(0) > 0, x, Double.NaN), If(dam(1) > 0, x + t.L3 - bd, Double.NaN)}
                If Double.IsNaN(bx) Then Continue For
                hinh_vuong(bx, y - hd, bx + bd, y, LA_BT(), 0, X0, Y0)
                Dai_bim(bx, y - hd, bx + bd, y, LA_TD(), 0, c, X0, Y0, ten, "TH.14", "9", dam(6), slCK, Sl(W, dam(7)), hd - 2 * c, bd - 2 * c, 10 * dam(6))
                kg += Sl(W, dam(7)) * (2 * (hd + bd - 4 * c) + 20 * dam(6)) * dam(6) * dam(6) * KL_THEP
                ' Main bars: half (rounded up) in the bottom row, the rest in the top row.
                Dim nd As Integer = CInt(dam(4)), nb As Integer = CInt(Math.Ceiling(nd / 2)), rr As Double = c + dam(6) + dam(5) / 2
                Dim goc As New List(Of Point2d)
                For i = 0 To nd - 1
                    Dim m As Integer = If(i < nb, nb, nd - nb), j As Integer = If(i < nb, i, i - nb)
                    goc.Add(New Point2d(bx + rr + If(m > 1, j * (bd - 2 * rr) / (m - 1), (bd - 2 * rr) / 2), If(i < nb, y - hd + rr, y - rr)))
                Next
                If nd > 0 Then Thep_tron(goc, dam(5), W, ten, "10", slCK, X0, Y0)
                kg += nd * W * dam(5) * dam(5) * KL_THEP
            Next
            x += t.L3
            xs.Add(x)
        Next
        ' Dimensions: the runs and landings below, the rises on the left.
        Dim yd As Double = -hs - 500
        For i = 0 To xs.Count - 2
            AddDimSXC(xs(i), yd, xs(i + 1), yd, 0, yd - kc2dim(), 0, X0, Y0)
        Next
        For i = 0 To ys.Count - 2
            AddDimSXC(-500, ys(i), -500, ys(i + 1), -500 - kc2dim(), 0, 90, X0, Y0)
        Next
        AddTextSXC(x / 2, yd - 3 * kc2dim() - 300, "%%UMẶT CẮT THANG " & ten, caochu_MD() + 30, LA_TEXT(), 0.7, 0, X0, Y0, True)

        '-----------------------------------------MẶT BẰNG------------------------------
        ' Flights run along Y (L1, L2, L3 from the bottom), widths along X (B1, B2, B3); the outline
        ' starts at its top left corner, where the 3D stair sets out its landing.
        Dim yp As Double = y + 2000, Lp As Double = t.L1 + t.L2 + t.L3, yl As Double = yp + t.L1 + t.L2
        Dim bo As ObjectId = PL({New Point2d(0, yp + Lp), New Point2d(W, yp + Lp), New Point2d(W, yp), New Point2d(0, yp)}, LA_BT(), True, X0, Y0)
        PL({New Point2d(0, yl), New Point2d(W, yl)}, LA_BT(), False, X0, Y0)
        For i = 0 To CInt(ves(0)(2)) - 1
            Dim yy As Double = yp + t.L1 + i * t.L2 / ves(0)(2)
            PL({New Point2d(0, yy), New Point2d(t.B1, yy)}, LA_BT(), False, X0, Y0)
        Next
        Dim vl = ves(ves.Count - 1)
        For i = 0 To CInt(vl(2)) - 1
            Dim yy As Double = yl - t.L22 + i * t.L22 / vl(2)
            PL({New Point2d(W - t.B3, yy), New Point2d(W, yy)}, LA_BT(), False, X0, Y0)
        Next
        If ves.Count = 3 Then
            For i = 0 To CInt(ves(1)(2))
                Dim xx As Double = t.B1 + i * t.B2 / ves(1)(2)
                PL({New Point2d(xx, yl), New Point2d(xx, yp + Lp)}, LA_BT(), False, X0, Y0)
            Next
        End If
        For Each d In {New Double() {0, t.B1}, New Double() {t.B1, t.B1 + t.B2}, New Double() {t.B1 + t.B2, W}}
            AddDimSXC(d(0), yp, d(1), yp, 0, yp - 500, 0, X0, Y0)
        Next
        For Each d In {New Double() {0, t.L1}, New Double() {t.L1, t.L1 + t.L2}, New Double() {t.L1 + t.L2, Lp}}
            AddDimSXC(0, yp + d(0), 0, yp + d(1), -500, 0, 90, X0, Y0)
        Next
        AddTextSXC(W / 2, yp - 500 - 2 * kc2dim() - 300, "%%UMẶT BẰNG THANG " & ten, caochu_MD() + 30, LA_TEXT(), 0.7, 0, X0, Y0, True)

        Gan_Xdata(bo, mdl_Khoi_Luong_Thang.APP_XDATA_THANG_BO, t.L2, t.L22, t.L3, t.B1, t.B2, t.B3, t.H1, t.H2, t.H3, t.Hbn, Math.Round(kg, 2), t.Hbc, CDbl(t.Loai))
        ' The first and last flights' sections, tied to the outline, are the ones the 3D stair sweeps.
        Gan_Xdata(ids(0), Mat_Bang_Dam.ThangBoInfor.XNameDown, bo)
        Gan_Xdata(ids(ids.Count - 1), Mat_Bang_Dam.ThangBoInfor.XNameUp, bo)
        Return bo
    End Function
End Module

Partial Public Class main_thang
    Inherits System.Windows.Forms.Form

    ''' <summary>Stair type as the THANG_BO data stores it: thang_loai1..4 are 1..4, Ziczac1 5, Ziczac2 6.</summary>
    Public Function Loai_Thang() As Integer
        Dim r = {thang_loai1, thang_loai2, thang_loai3, thang_loai4, Ziczac1, Ziczac2}
        Return Array.FindIndex(r, Function(o) o.Checked) + 1
    End Function

    ''' <summary>
    ''' Asks for the insertion point and draws the stair of the form's sizes, bars and type there.
    ''' </summary>
    Public Sub Ve_Thang_Bo()
        Dim pt As Point3d
        Me.Hide()
        If ChonDiemChen(Point3d.Origin, pt, vbLf & "Chọn vị trí đặt thang bộ...") <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Sub
        Dim t As New Mat_Bang_Dam.ThangBoInfor With {.L1 = Val(Thang_L1.Text), .L2 = Val(Thang_L2.Text), .L22 = Val(Thang_L22.Text), .L3 = Val(Thang_L3.Text),
            .B1 = Val(Thang_B1.Text), .B2 = Val(Thang_B2.Text), .B3 = Val(Thang_B3.Text), .H1 = Val(Thang_H1.Text), .H2 = Val(Thang_H2.Text), .H3 = Val(Thang_H3.Text),
            .Hbn = Val(Thang_Hbn.Text), .Hbc = Val(Thang_Hbc.Text), .Loai = Math.Max(1, Loai_Thang())}
        Dim fa = {fa1, fa2, fa3, fa4, fa5, fa6, fa7, fa8}.Select(Function(o) Val(o.Text)).ToArray()
        Dim a = {fa11, fa22, fa33, fa44, fa55, fa66, fa77, fa88}.Select(Function(o) Val(o.Text)).ToArray()
        Dim dam As Double() = {If(dam_nghi_ban.Checked, 1, 0), If(dam_nghi_tuong.Checked, 1, 0), Val(txt_b_dam_tuong.Text), Val(txt_h_dam_tuong.Text),
            Val(txt_fa1_dam_tuong.Text), Val(txt_fa11_dam_tuong.Text), Val(txt_fa2_dam_tuong.Text), Val(txt_fa22_dam_tuong.Text)}
        Using currentDocLock As DocumentLock = DOC().LockDocument
            Ve_Thang(pt, t, Ten_Thang.Text, Val(txt_so_luong.Text), CInt(Val(so_bac_doan_L2.Text)), CInt(Val(so_bac_doan_B2.Text)), Val(Cao_bac_B1.Text), cb_dai.Checked, fa, a, dam)
        End Using
    End Sub
End Class

Partial Public Class Main_thang_bo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The same stair from this form's boxes: L1 / L1* are the flight runs, L2 the floor before
    ''' them, L3 the landing, B1 both flights' width, B2 the gap (the middle flight's run), H1 both
    ''' flights' rise, H3 the middle flight's, H2 the step height, Hb the slab; no landing beams.
    ''' </summary>
    Public Sub Ve_ThangBo()
        Dim pt As Point3d
        If ChonDiemChen(Point3d.Origin, pt, vbLf & "Chọn vị trí đặt thang bộ...") <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Sub
        Dim r = {thang_hai_ve, thang_ba_ve, Nothing, Nothing, Ziczac1, Ziczac2}
        Dim t As New Mat_Bang_Dam.ThangBoInfor With {.L1 = Val(Thang_L2.Text), .L2 = Val(Thang_L1.Text), .L22 = Val(Thang_L11.Text), .L3 = Val(Thang_L3.Text),
            .B1 = Val(Thang_B1.Text), .B2 = Val(Thang_B2.Text), .B3 = Val(Thang_B1.Text), .H1 = Val(Thang_H1.Text), .H2 = Val(Thang_H1.Text), .H3 = Val(Thang_H3.Text),
            .Hbn = Val(Thang_Hb.Text), .Hbc = Val(Thang_H2.Text), .Loai = Math.Max(1, Array.FindIndex(r, Function(o) o IsNot Nothing AndAlso o.Checked) + 1)}
        Dim fa = {fa1, fa2, fa3, fa4, fa5, fa6, fa7, fa8}.Select(Function(o) Val(o.Text)).ToArray()
        Dim a = {fa11, fa22, fa33, fa44, fa55, fa66, fa77, fa88}.Select(Function(o) Val(o.Text)).ToArray()
        Using currentDocLock As DocumentLock = DOC().LockDocument
            Ve_Thang(pt, t, Ten_Thang.Text, Val(txt_so_luong.Text), CInt(Val(so_bac_doan_L2.Text)), CInt(Val(so_bac_doan_B2.Text)), Val(Cao_bac_B1.Text), cb_dai.Checked, fa, a, New Double(7) {})
        End Using
    End Sub
End Class
