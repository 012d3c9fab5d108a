' Draws a concrete member whose top follows two slopes meeting at (L1, Hth), together with its
' reinforcement, into the active AutoCAD drawing. bwq first computes every vertex in local
' coordinates from the DamThuHoi values, with the bottom axis at y = 0. It then asks for an
' insertion point pt and draws everything in one transaction, passing pt.X and pt.Y to each helper
' as an offset. The drawing holds the outer and inner concrete outlines, five bent bars, four
' stirrup groups along the two legs, labels, dimensions and level marks. bwq ends by calling
' VeDamThuHoi_MC twice to place sections 1-1 and 2-2 beside the elevation.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.mdl_ve
Imports sxcad.mdl_setup_sxcad
Imports sxcad.mdl_thep_thay_doi_chieu_dai
Imports Acap = Autodesk.AutoCAD.ApplicationServices.Core.Application
Public Module VeDamThuHoi
    ''' <summary>
    ''' All geometry is worked out before any user input, so it stays relative to the local origin
    ''' until the drawing calls add pt.
    ''' </summary>
    Public Sub bwq(cl As DamThuHoi)
        ' BẢN VẼ MẶT BẰNG
        Dim dV As Double = 450
        ' Lengths are rounded to whole drawing units. For example, Lneo = 40 and DK1 = 20 give x0
        ' = 800, which is how far the leg bars run below the bottom axis (y7 = -x0).
        Dim x0 = Math.Round(cl.Lneo * cl.DK1, 0)
        Dim x01 = Math.Round(cl.Lneo * cl.DK2, 0)
        Dim x02 = Math.Round(cl.Lnoi * cl.DK1, 0)
        Dim x1 As Double = 0
        Dim x1A As Double = 0
        Dim x2 = cl.L1
        Dim x6A = cl.Hth
        Dim x3 = cl.L1 + cl.L2
        Dim x3A = x1A
        Dim x4 = x3
        Dim x8 = cl.L1 + cl.L2 - cl.Bc
        Dim x9 = cl.Bc
        Dim y1 = -dV
        Dim y1A = y1
        Dim y3 = y1
        Dim y2 = x1
        Dim y2A = y1
        'giao
        Dim dgiao1 = offsetPointD(x1, x1A, x2, x6A, cl.Hd)
        Dim dgiao2 = offsetPointD(x2, x6A, x3, x3A, cl.Hd)
        Dim Giao1 = Giao(New Point3d(dgiao1.Item1.X, dgiao1.Item1.Y, 0), New Point3d(dgiao1.Item2.X, dgiao1.Item2.Y, 0), New Point3d(dgiao2.Item1.X, dgiao2.Item1.Y, 0), New Point3d(dgiao2.Item2.X, dgiao2.Item2.Y, 0))
        Dim x5 = Giao1.X
        Dim y5 = Giao1.Y
        'giao1
        Dim GiaoA = Giao(New Point3d(x9, y1A, 0), New Point3d(x9, y1A + 100, 0), New Point3d(dgiao1.Item1.X, dgiao1.Item1.Y, 0), New Point3d(dgiao1.Item2.X, dgiao1.Item2.Y, 0))
        Dim x2Ai = GiaoA.X
        Dim y2Ai = GiaoA.Y
        'x8
        Dim Giao2 = Giao(New Point3d(x8, y3 - 1000, 0), New Point3d(x8, y3 + 1000, 0), New Point3d(dgiao2.Item1.X, dgiao2.Item1.Y, 0), New Point3d(dgiao2.Item2.X, dgiao2.Item2.Y, 0))
        Dim x3Ai = Giao2.X
        Dim y3Ai = Giao2.Y
        'norlazo ve thep
        Dim BV1 = offsetPointT(x1, x1A, y2, y2A, cl.NorlazoVeThep)
        Dim BV0 = offsetPointD(x1, x1A, x2, x6A, cl.NorlazoVeThep)
        Dim Giao3 = Giao(BV0.Item1, BV0.Item2, BV1.Item1, BV1.Item2)
        Dim x6 = Giao3.X
        Dim y6 = Giao3.Y
        Dim x7 = x6
        Dim y7 = -x0
        Dim y8 = -(x0 + cl.NorlazoVeThep)
        ' This must come after Giao2 and before BV3. From here on, the outline legs reach y8 =
        ' -(x0 + NorlazoVeThep), one cover below the bar ends at y7.
        y1 = y8
        y3 = y8
        y1A = y8
        y2A = y8
        ' The hook end sits one cover to the right of and above the leg bar's end (x7, y7). x10b
        ' below mirrors it to the left on the right leg.
        Dim x6b = x7 + cl.NorlazoVeThep
        Dim y6b = y7 + cl.NorlazoVeThep
        Dim BV2 = offsetPointD(x2, x6A, x3, x3A, cl.NorlazoVeThep)
        Dim Giao4 = Giao(BV0.Item1, BV0.Item2, BV2.Item1, BV2.Item2)
        Dim x9b = Giao4.X
        Dim y9b = Giao4.Y
        Dim BV3 = offsetPointD(x3, x3A, x4, y1, cl.NorlazoVeThep)
        Dim Giao5 = Giao(BV3.Item1, BV3.Item2, BV2.Item1, BV2.Item2)
        Dim x10 = Giao5.X
        Dim y10 = Giao5.Y
        Dim x11 = x10
        Dim y11 = y7
        Dim x10b = x11 - cl.NorlazoVeThep
        Dim y10b = y11 + cl.NorlazoVeThep
        ' BV4 and BV5 offset the inner outline's right and left slopes by the cover. Their
        ' crossings with the outer offsets (Giao6 to Giao10) give the bend points of bars 4 and 5.
        Dim BV4 = offsetPointD(x3Ai, y3Ai, x5, y5, cl.NorlazoVeThep)
        Dim Giao6 = Giao(BV4.Item1, BV4.Item2, BV3.Item1, BV3.Item2)
        Dim xE = Giao6.X
        Dim yE = Giao6.Y
        Dim Giao7 = Giao(BV4.Item1, BV4.Item2, BV0.Item1, BV0.Item2)
        Dim x2b = Giao7.X
        Dim y2b = Giao7.Y

        ' ToaDoMocthep_angle is called with +45 or -45 and the same cover for each hook. The sign
        ' differs between the two ends of a bar and between the left-running and right-running
        ' bars.
        Dim a0 = ToaDoMocthep_angle(Giao6, Giao7, cl.NorlazoVeThep, -45, False)
        Dim x3b = a0.X
        Dim y3b = a0.Y

        Dim BV5 = offsetPointT(x2Ai, y2Ai, x5, y5, cl.NorlazoVeThep)
        Dim Giao8 = Giao(BV5.Item1, BV5.Item2, BV1.Item1, BV1.Item2)
        Dim x1b = Giao8.X
        Dim y1b = Giao8.Y

        Dim Giao9 = Giao(BV4.Item1, BV4.Item2, BV5.Item1, BV5.Item2)
        Dim x4b = Giao9.X
        Dim y4b = Giao9.Y

        Dim Giao10 = Giao(BV2.Item1, BV2.Item2, BV5.Item1, BV5.Item2)
        Dim x8b = Giao10.X
        Dim y8b = Giao10.Y

        Dim a1 = ToaDoMocthep_angle(Giao8, Giao9, cl.NorlazoVeThep, 45, False)
        Dim x5b = a1.X
        Dim y5b = a1.Y

        ' DoanThangTrungAB is given a segment and a length: x01 from the DK2 anchorage for bars 4
        ' and 5, x02 from the DK1 lap length for bar 3. Its result is used as the bar's end point.
        Dim Giao11 = DoanThangTrungAB(New Point3d(x2b, y2b, 0), New Point3d(x6, y6, 0), x01)
        Dim x12 = Giao11.X
        Dim y12 = Giao11.Y

        Dim TD0 = x1 + cl.L1 * 1 / 2
        Dim TD1 = x1A
        Dim GT0 = Giao(New Point3d(TD0, TD1 - 1000, 0), New Point3d(TD0, TD1 + 1000, 0), New Point3d(x6, y6, 0), New Point3d(x9b, y9b, 0))
        Dim x11b = GT0.X
        Dim y11b = GT0.Y

        Dim Giao12 = DoanThangTrungAB(New Point3d(x11b, y11b, 0), New Point3d(x6, y6, 0), x02)
        Dim x13 = Giao12.X
        Dim y13 = Giao12.Y
        Dim a00 = New Point3d(x11b, y11b, 0)
        Dim a2 = ToaDoMocthep_angle(Giao12, a00, cl.NorlazoVeThep, -45, False)
        Dim x14 = a2.X
        Dim y14 = a2.Y
        Dim a3 = ToaDoMocthep_angle(a00, Giao12, cl.NorlazoVeThep, 45, False)
        Dim x15 = a3.X
        Dim y15 = a3.Y

        Dim a4 = ToaDoMocthep_angle(Giao11, Giao7, cl.NorlazoVeThep, -45, False)
        Dim x12b = a4.X
        Dim y12b = a4.Y

        Dim Giao13 = DoanThangTrungAB(New Point3d(x8b, y8b, 0), New Point3d(x10, y10, 0), x01)
        Dim x16 = Giao13.X
        Dim y16 = Giao13.Y

        Dim Tdo0 = x2 + cl.L2 * 1 / 2
        Dim Tdo1 = x1A
        Dim Giao14A = Giao(New Point3d(Tdo0, Tdo1 - 1000, 0), New Point3d(Tdo0, Tdo1 + 1000, 0), New Point3d(x10, y10, 0), New Point3d(x9b, y9b, 0))
        Dim x15b = Giao14A.X
        Dim y15b = Giao14A.Y

        Dim Giao14 = DoanThangTrungAB(New Point3d(x15b, y15b, 0), New Point3d(x10, y10, 0), x02)
        Dim x17 = Giao14.X
        Dim y17 = Giao14.Y
        Dim a5 = ToaDoMocthep_angle(Giao13, Giao10, cl.NorlazoVeThep, 45, False)
        Dim x18 = a5.X
        Dim y18 = a5.Y
        Dim a6 = ToaDoMocthep_angle(Giao14A, Giao14, cl.NorlazoVeThep, -45, False)
        Dim x19 = a6.X
        Dim y19 = a6.Y
        Dim a7 = ToaDoMocthep_angle(Giao14, Giao14A, cl.NorlazoVeThep, 45, False)
        Dim x20 = a7.X
        Dim y20 = a7.Y
        'sub
        Dim acad As Document = Acap.DocumentManager.MdiActiveDocument
        Dim db As Database = acad.Database
        ' The document lock and the transaction enclose all drawing. Both are released by the
        ' Using blocks even on the early Return.
        Using doclock As DocumentLock = acad.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Khoi_Tao_sxcad()
                ' ChonDiemChen stores the picked point in pt. Every later call offsets its local
                ' coordinates by pt.X and pt.Y.
                ChonDiemChen(Point3d.Origin, pt, {"Chọn vị trí đặt dầm thu hồi..."})
                ' Leaving here skips tr.Commit. The transaction is disposed uncommitted, so
                ' nothing drawn in it is kept.
                If molSYS_VAR2.SYS_GET_OUT2 Then Return
                ' Axis lines: the bottom and top horizontals extend 200 past each end, and the
                ' verticals at x1, x2 and x3 run from 700 below the bottom axis to 200 above the
                ' top.
                Addline3(x1 - 200, x1A, x3 + 200, x3A, LA_TRUC, "ByLayer", 5, pt.X, pt.Y)
                Addline3(x1 - 200, x6A, x3 + 200, x6A, LA_TRUC, "ByLayer", 5, pt.X, pt.Y)
                Addline3(x1, x1A - 700, x1, x6A + 200, LA_TRUC, "ByLayer", 5, pt.X, pt.Y)
                Addline3(x2, x1A - 700, x2, x6A + 200, LA_TRUC, "ByLayer", 5, pt.X, pt.Y)
                Addline3(x3, x1A - 700, x3, x6A + 200, LA_TRUC, "ByLayer", 5, pt.X, pt.Y)
                'bt
                AddPlines(LA_BT, pt.X, pt.Y, y2, y2A, x1, x1A, x2, x6A, x3, x3A, x4, y1)
                ' The inner outline runs from (Bc, y8) through the three inner corners to
                ' (L1+L2-Bc, y8). Together with the outer one it closes the concrete section of
                ' the two legs.
                AddPlines(LA_BT, pt.X, pt.Y, x9, y1A, x2Ai, y2Ai, x5, y5, x3Ai, y3Ai, x8, y3)
                'net cat
                NetCatX(y2, y2A, x9, y1A, LA_KHAC, 30, pt.X, pt.Y)
                NetCatX(x8, y3, x4, y1, LA_KHAC, 30, pt.X, pt.Y)
                ' Each AddTH18 draws one bent bar from five points, starting and ending at the
                ' hook points. Marks 1-3 use DK1 and SL1; marks 4 and 5 use DK2 and SL2.
                AddTH18(pt.X, pt.Y, x6b, y6b, x7, y7, x6, y6, x11b, y11b, x15, y15, cl.TenCK, cl.SoLuongCK, "1", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")
                AddTH18(pt.X, pt.Y, x10b, y10b, x11, y11, x10, y10, x15b, y15b, x19, y19, cl.TenCK, cl.SoLuongCK, "2", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")
                AddTH18(pt.X, pt.Y, x14, y14, x13, y13, x9b, y9b, x17, y17, x20, y20, cl.TenCK, cl.SoLuongCK, "3", cl.DK1, cl.SL1, "MIVELIA.MBD.TCT.MB")
                AddTH18(pt.X, pt.Y, x18, y18, x16, y16, x8b, y8b, x1b, y1b, x5b, y5b, cl.TenCK, cl.SoLuongCK, "4", cl.DK2, cl.SL2, "MIVELIA.MBD.TCT.MB")
                AddTH18(pt.X, pt.Y, x12b, y12b, x12, y12, x2b, y2b, xE, yE, x3b, y3b, cl.TenCK, cl.SoLuongCK, "5", cl.DK2, cl.SL2, "MIVELIA.MBD.TCT.MB")
                ' Each call gives a point at distance Hd - 2 * NorlazoVeThep from the given bar
                ' segment. The stirrup groups below run between these points and the bar lines.
                Dim PA1 = GiaoVuongGoc_DaiAB(New Point3d(x4b, y4b, 0), New Point3d(x1b, y1b, 0), cl.Hd - 2 * cl.NorlazoVeThep, False)
                Dim PB1 = GiaoVuongGoc_DaiAB(New Point3d(x12, y12, 0), New Point3d(x9b, y9b, 0), cl.Hd - 2 * cl.NorlazoVeThep, False)
                Dim PC1 = GiaoVuongGoc_DaiAB(New Point3d(x6, y6, 0), New Point3d(x9b, y9b, 0), cl.Hd - 2 * cl.NorlazoVeThep, False)

                Dim Q1 = New Point3d(x12, y12, 0)
                Dim Q2 = New Point3d(PA1.X, PA1.Y, 0)
                Dim Q3 = New Point3d(PB1.X, PB1.Y, 0)
                Dim Q4 = New Point3d(x4b, y4b, 0)
                ' The first stirrup group uses a fixed spacing of 100. The length is split into
                ' equal steps no larger than that, e.g. Dist1 = 1250 gives h1 = 13 and a step of
                ' about 96.15.
                Dim Dist1 = (Q2 - Q1).Length
                ' If Dist1 is zero, h1 is zero and the Double division on the next line gives NaN.
                Dim h1 As Integer = CInt(Math.Ceiling(Dist1 / 100))
                Dim hstep As Double = Dist1 / h1
                Dim PV1 As Point3d
                Dim PV2 As Point3d
                ' The loop runs from 0 to h1 inclusive, so both ends get a stirrup: 14 in the
                ' example above. Diem1 steps from Q4 toward Q3 by the same distance used for
                ' Diem2.
                For i As Integer = 0 To h1
                    Dim LocDiem1 = hstep * i
                    Dim Diem2 = GetPerpendicularPoint(Q2, Q1, LocDiem1)
                    Dim Diem1 = Q4 + (Q3 - Q4).GetNormal() * LocDiem1
                    AddTH14Dai_A(pt.X, pt.Y, Diem1.X, Diem1.Y, Diem2.X, Diem2.Y, cl.Bd - 2 * cl.NorlazoVeThep, 100, cl.TenCK, cl.SoLuongCK, "6", cl.DK3, 1, "MIVELIA.MBD.TCT.MC")
                    If i = 3 Then
                        PV1 = Diem2
                        PV2 = Diem1
                    End If
                Next
                Dim PaT = New Point3d(x6, y6, 0)
                Dim Pt1 = New Point3d(x12, y12, 0)
                Dim Pt2 = New Point3d(PC1.X, PC1.Y, 0)
                Dim Pt3 = New Point3d(PB1.X, PB1.Y, 0)
                Dim Distt1 = (Pt1 - PaT).Length
                ' This group uses spacing a3. For example, Distt1 = 1000 and a3 = 150 give ht1 = 7
                ' and a step of about 142.86.
                Dim ht1 As Integer = CInt(Math.Ceiling(Distt1 / cl.a3))
                Dim hstept As Double = Distt1 / ht1
                Dim PVt1 As Point3d
                Dim PVt2 As Point3d
                ' Starting at 1 places no stirrup at offset zero. Pt1 is the same point as Q1 and
                ' Pt3 as Q3, which the previous group started from. The i = 5 capture stays at the
                ' origin when ht1 is below 5.
                For i As Integer = 1 To ht1
                    Dim LocDiemt1 = hstept * i
                    Dim Diemt2 = GetPerpendicularPoint(Pt1, PaT, LocDiemt1)
                    Dim Diemt1 = Pt3 + (Pt2 - Pt3).GetNormal() * LocDiemt1
                    AddTH14Dai_A(pt.X, pt.Y, Diemt1.X, Diemt1.Y, Diemt2.X, Diemt2.Y, cl.Bd - 2 * cl.NorlazoVeThep, cl.a3, cl.TenCK, cl.SoLuongCK, "6", cl.DK3, 1, "MIVELIA.MBD.TCT.MC")
                    If i = 5 Then
                        PVt1 = Diemt2
                        PVt2 = Diemt1
                    End If
                Next
                'mat cat 2
                'PC2
                Dim PA2B = GiaoVuongGoc_DaiAB(New Point3d(x4b, y4b, 0), New Point3d(xE, yE, 0), cl.Hd - 2 * cl.NorlazoVeThep, True)
                Dim PB2B = GiaoVuongGoc_DaiAB(New Point3d(x16, y16, 0), New Point3d(x10, y10, 0), cl.Hd - 2 * cl.NorlazoVeThep, False)
                Dim PC2B = GiaoVuongGoc_DaiAB(New Point3d(x10, y10, 0), New Point3d(x9b, y9b, 0), cl.Hd - 2 * cl.NorlazoVeThep, True)

                Dim A2b = New Point3d(x16, y16, 0)
                Dim A3b = New Point3d(PA2B.X, PA2B.Y, 0)
                Dim A4b = New Point3d(PB2B.X, PB2B.Y, 0)
                Dim D1 = New Point3d(x4b, y4b, 0)
                Dim Dist2 = (A3b - A2b).Length
                Dim h2 As Integer = CInt(Math.Ceiling(Dist2 / 100))
                Dim hstep2 As Double = Dist2 / h2
                Dim PV1b As Point3d
                Dim PV2b As Point3d
                ' This group, like the first, runs from 0 to h2 inclusive at spacing 100.
                For i As Integer = 0 To h2
                    Dim LocDiem1 = hstep2 * i
                    Dim Diem2 = GetPerpendicularPoint(A3b, A2b, LocDiem1)
                    Dim Diem1 = D1 + (A4b - D1).GetNormal() * LocDiem1
                    AddTH14Dai_A(pt.X, pt.Y, Diem1.X, Diem1.Y, Diem2.X, Diem2.Y, cl.Bd - 2 * cl.NorlazoVeThep, 100, cl.TenCK, cl.SoLuongCK, "6", cl.DK3, 1, "MIVELIA.MBD.TCT.MC")
                    If i = 3 Then
                        PV1b = Diem2
                        PV2b = Diem1
                    End If
                Next
                Dim PaTb1 = New Point3d(x16, y16, 0)
                Dim PaTb2 = New Point3d(x10, y10, 0)
                Dim PaTb3 = New Point3d(PB2B.X, PB2B.Y, 0)
                Dim PaTb4 = New Point3d(PC2B.X, PC2B.Y, 0)
                Dim Distt1b = (PaTb2 - PaTb1).Length
                Dim ht1b As Integer = CInt(Math.Ceiling(Distt1b / cl.a3))
                Dim hstept1b As Double = Distt1b / ht1b
                Dim PVt1b As Point3d
                Dim PVt2b As Point3d
                ' This loop runs to ht1b - 1, so there is a stirrup at offset zero but none at the
                ' full length Distt1b toward (x10, y10).
                For i As Integer = 0 To ht1b - 1
                    Dim LocDiemt1 = hstept1b * i
                    Dim Diemt2 = GetPerpendicularPoint(PaTb2, PaTb1, LocDiemt1)
                    Dim Diemt1 = PaTb4 + (PaTb3 - PaTb4).GetNormal() * LocDiemt1
                    AddTH14Dai_A(pt.X, pt.Y, Diemt1.X, Diemt1.Y, Diemt2.X, Diemt2.Y, cl.Bd - 2 * cl.NorlazoVeThep, cl.a3, cl.TenCK, cl.SoLuongCK, "6", cl.DK3, 1, "MIVELIA.MBD.TCT.MC")
                    If i = 5 Then
                        PVt1b = Diemt2
                        PVt2b = Diemt1
                    End If
                Next
                ' "%%c" is AutoCAD's diameter-symbol code, so the labels read count, symbol,
                ' diameter. KyHieuFaL1 and KyHieuFaR1 are paired left and right across each bar's
                ' two ends.
                KyHieuFaL1(x15, y15, 150, 0, cl.SL1 & "%%c" & cl.DK1, "1", pt.X, pt.Y)
                KyHieuFaR1(x6b, y6b, 0, 50, cl.SL1 & "%%c" & cl.DK1, "1", pt.X, pt.Y)
                KyHieuFaL1(x14, y14, 150, 0, cl.SL1 & "%%c" & cl.DK1, "3", pt.X, pt.Y)
                KyHieuFaR1(x20, y20, 150, 0, cl.SL1 & "%%c" & cl.DK1, "3", pt.X, pt.Y)
                KyHieuFaR1(x19, y19, 150, 0, cl.SL1 & "%%c" & cl.DK1, "2", pt.X, pt.Y)
                KyHieuFaL1(x10b, y10b, 0, 50, cl.SL1 & "%%c" & cl.DK1, "2", pt.X, pt.Y)
                KyHieuFaL1(x12b, y12b, 150, 0, cl.SL2 & "%%c" & cl.DK2, "5", pt.X, pt.Y)
                KyHieuFaR1(x3b, y3b, 0, 0, cl.SL2 & "%%c" & cl.DK2, "5", pt.X, pt.Y)
                KyHieuFaR1(x18, y18, 150, 0, cl.SL2 & "%%c" & cl.DK2, "4", pt.X, pt.Y)
                KyHieuFaL1(x5b, y5b, 0, 0, cl.SL2 & "%%c" & cl.DK2, "4", pt.X, pt.Y)
                'ky hieu 3 phap cat
                KyHieuFaR(MidPointAB(PV1, PV2).X, MidPointAB(PV1, PV2).Y, -300, 0, "%%c" & cl.DK3 & "a" & 100, "6", pt.X, pt.Y, -1)
                KyHieuFaR(MidPointAB(PVt1, PVt2).X, MidPointAB(PVt1, PVt2).Y, -300, 0, "%%c" & cl.DK3 & "a" & cl.a3, "6", pt.X, pt.Y, -1)
                KyHieuFaR(MidPointAB(PV1b, PV2b).X, MidPointAB(PV1b, PV2b).Y, 300, 0, "%%c" & cl.DK3 & "a" & 100, "6", pt.X, pt.Y, -1)

                KyHieuFaL(MidPointAB(PVt1b, PVt2b).X, MidPointAB(PVt1b, PVt2b).Y, -300, 0, "%%c" & cl.DK3 & "a" & cl.a3, "6", pt.X, pt.Y, -1)
                'thanh truc mat cat
                VeMC_Line_Text(pt, New Point3d(x6, y6, 0), New Point3d(x12, y12, 0), 100, 200, "1")
                VeMC_Line_Text(pt, PC1, PB1, 100, -200, "1")
                VeMC_Line_Text(pt, PA2B, Giao13, 100, 200, "2")
                VeMC_Line_Text(pt, Giao9, PB2B, 100, -200, "2")
                AddTextSXC(x2 - 500, x1A - caochu_MD() * 1.5, "%%uCHI TIẾT DẦM " & cl.TenCK & " (SL:" & cl.SoLuongCK & ")", caochu_MD() * 1.5, LA_TEXT_MC, 0.7, 0, pt.X, pt.Y, False)
                AddDimSXC(x3, x3A, x3, x6A, x3 + kc2dim(), 0, 90, pt.X, pt.Y, 0)
                AddDimSXC(x1, x6A, x2, x6A, 0, x6A + kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(x2, x6A, x3, x6A, 0, x6A + kc2dim(), 0, pt.X, pt.Y, 0)
                AddDimSXC(x1, x6A, x3, x6A, 0, x6A + 2 * kc2dim(), 0, pt.X, pt.Y, 0)
                ' DimGoc takes absolute points, so pt is added to each coordinate here instead of
                ' being passed separately.
                DimGoc(New Point3d(x2Ai + pt.X, y2Ai + pt.Y, 0), New Point3d(x3Ai + pt.X, y3Ai + pt.Y, 0), New Point3d(x5 + pt.X, y5 + pt.Y, 0), 2 * kc2dim())
                ' The bottom axis level mark is cdmai - Hth and the top mark is cdmai, matching
                ' the height Hth between the two axes.
                ChenCD_R_Khac(x3 + kc2dim(), x3A, cl.cdmai - cl.Hth, pt.X, pt.Y)
                ChenCD_R_Khac(x3 + kc2dim(), x6A, cl.cdmai, pt.X, pt.Y)
                ' The sections go 1500 to the right of the elevation's right end, with the second
                ' one 5 * Hd higher than the first.
                Dim x07 = pt.X + cl.L1 + cl.L2 + 1500
                Dim y07 = pt.Y
                Dim y08 = pt.Y + 5 * cl.Hd
                VeDamThuHoi_MC(cl, x07, y07, True)
                VeDamThuHoi_MC(cl, x07, y08, False)
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Draws one rectangular section Bd by Hd at (x0, y0), with the stirrup, top and bottom bars,
    ''' dimensions and labels. MC200 = True gives section 1-1 (marks 1 and 4, spacing a3); False
    ''' gives 2-2 (marks 3 and 5, spacing 100).
    ''' </summary>
    Public Sub VeDamThuHoi_MC(cl As DamThuHoi, x0 As Double, y0 As Double, MC200 As Boolean)
        ' BẢN VẼ MẶT CẮT
        Dim bbt1 As Double = 50
        Dim bbt2 As Double = 0
        Dim bbt3 As Double = 0
        Dim dBT4 As Double = 100
        Dim x1 As Double = 0
        Dim y1 As Double = 0
        Dim x1b As Double = x1
        ' Several names hold the other axis. y4b is the x value -50, y2b is Hd, y3b is Bd + 50,
        ' and x4 is the height Hd - 100.
        Dim y4 As Double = cl.Hd - dBT4 - bbt2
        Dim x0b As Double = x1 - bbt1
        Dim y4a As Double = y4
        Dim y4b As Double = x0b
        Dim y2 As Double = cl.Hd - bbt2
        Dim x4a As Double = x1b
        Dim x2 As Double = cl.Hd
        Dim x2a As Double = x1 + cl.Bd
        Dim y2b As Double = x2
        Dim y3b As Double = x2a + bbt1
        Dim y3 As Double = y2b - bbt3
        Dim y2a As Double = y3b
        Dim y4c As Double = cl.Hd - dBT4 - bbt3
        Dim x3 As Double = x2a
        Dim x4 As Double = y4c
        Dim x3b As Double = x3
        Dim y1b As Double = y1
        'BT
        AddPlines(LA_BT, x0, y0, x0b, y4a, x1b, y4, x1, y1, x3b, y1b, x3, x4, y2a, y4c)
        ' The top edge runs from (-50, Hd) to (Bd+50, Hd). With bbt2 and bbt3 zero, the (0, Hd)
        ' and (Bd, Hd) points each appear twice.
        AddPlines(LA_BT, x0, y0, y4b, y2, x4a, y2, x4a, x2, x2a, y2b, x2a, y3, y3b, y3)
        'NC
        NetCatY(x0b, y4a, y4b, y2, LA_KHAC, 10, x0, y0)
        NetCatY(y2a, y4c, y3b, y3, LA_KHAC, 10, x0, y0)
        Dim MD1 As Double = 1
        Dim MD2 As Double = 1
        'thep dai chinh
        AddTH14(x0, y0, 0, 0, cl.Bd, cl.Hd, cl.NorlazoVeThep, cl.TenCK, cl.SoLuongCK, 6, cl.DK3, MD2, "MIVELIA.MBD.TCT.MB")
        'thep 1
        Dim y5 As Double = 15
        ' Bar spacing across the width. For example, Bd = 300, NorlazoVeThep = 25 and SL1 = 3 give
        ' 250 / 2 = 125. SL1 = 1 divides by zero.
        Dim b1 As Double = (cl.Bd - 2 * cl.NorlazoVeThep) / (cl.SL1 - 1)
        AddTH9MC_Ar(x0 + y5 + cl.NorlazoVeThep, y0 + cl.Hd - cl.NorlazoVeThep - y5, cl.Hd - 2 * cl.NorlazoVeThep, MD1 - 2 * cl.NorlazoVeThep, cl.Hd - 2 * cl.NorlazoVeThep, cl.Bd - 2 * (cl.NorlazoVeThep + y5), b1, cl.TenCK, cl.SoLuongCK, If(MC200, "1", "3"), cl.DK1, 1, "MIVELIA.MBD.TCT.MC")
        Dim b2 As Double = (cl.Bd - 2 * cl.NorlazoVeThep) / (cl.SL2 - 1)
        AddTH2MC_Ar(x0 + y5 + cl.NorlazoVeThep, y0 + cl.NorlazoVeThep + y5, MD1 - 2 * cl.NorlazoVeThep, cl.Bd - 2 * (cl.NorlazoVeThep + y5), b2, cl.TenCK, cl.SoLuongCK, If(MC200, "4", "5"), cl.DK2, 1, "MIVELIA.MBD.TCT.MC")
        AddDimSXC(y2a + kc2dim(), y1b, y2a + kc2dim(), y4c, y2a + 2 * kc2dim(), 0, 90, x0, y0, 0)
        AddDimSXC(y2a + kc2dim(), y4c, y3b + kc2dim(), y3, y2a + 2 * kc2dim(), 0, 90, x0, y0, 0)
        ' With bbt3 fixed at 0 this dimension is never drawn. The heights are given by the 0 to
        ' Hd-100 and Hd-100 to Hd dimensions plus the overall one.
        If bbt3 > 0 Then
            AddDimSXC(y3b + kc2dim(), y3, y3b + kc2dim(), y2b, y2a + 2 * kc2dim(), 0, 90, x0, y0, 0)
        End If
        AddDimSXC(y2a + kc2dim(), y1b, y3b + kc2dim(), y2b, y2a + 3 * kc2dim(), 0, 90, x0, y0, 0)
        AddDimSXC(x1, y1 - kc2dim(), x3b, y1b - kc2dim(), 0, y1b - 2 * kc2dim(), 0, x0, y0, 0)
        ' The bar marks and the stirrup spacing in the label follow the section, matching the
        ' labels and cut marks placed in bwq.
        If MC200 Then
            KyHieuFaR1(x2a - cl.NorlazoVeThep - y5, y2b - cl.NorlazoVeThep - y5, 150, 0, cl.SL1 & "%%c" & cl.DK1, "1", x0, y0)
            KyHieuFaL1(x1 + cl.NorlazoVeThep + y5, y1 + cl.NorlazoVeThep + y5, -150, 0, cl.SL2 & "%%c" & cl.DK2, "4", x0, y0)
            KyHieuFaL(x1 + cl.NorlazoVeThep, (y1 + x2) / 2, 0, 0, "%%c" & cl.DK3 & "a" & cl.a3, "6", x0, y0, -1)
            AddTextSXC(x1 - 200, y1 - 2 * kc2dim() - 3 * caochu_MD(), "%%uMẶT CẮT 1-1", caochu_MD() * 1.5, LA_TEXT_MC, 0.7, 0, x0, y0, False)
        Else
            KyHieuFaR1(x2a - cl.NorlazoVeThep - y5, y2b - cl.NorlazoVeThep - y5, 150, 0, cl.SL1 & "%%c" & cl.DK1, "3", x0, y0)
            KyHieuFaL1(x1 + cl.NorlazoVeThep + y5, y1 + cl.NorlazoVeThep + y5, -150, 0, cl.SL2 & "%%c" & cl.DK2, "5", x0, y0)
            KyHieuFaL(x1 + cl.NorlazoVeThep, (y1 + x2) / 2, 0, 0, "%%c" & cl.DK3 & "a" & 100, "6", x0, y0, -1)
            AddTextSXC(x1 - 200, y1 - 2 * kc2dim() - 3 * caochu_MD(), "%%uMẶT CẮT 2-2", caochu_MD() * 1.5, LA_TEXT_MC, 0.7, 0, x0, y0, False)
        End If
    End Sub
End Module
