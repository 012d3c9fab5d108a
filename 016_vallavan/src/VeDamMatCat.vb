' Draws a beam cross-section with its reinforcement into the active drawing, then a matching bar
' schedule, all sized from the fields of one DamMatCat. One routine locks the document and opens a
' transaction. It asks for a point, then draws the concrete outline with optional slab stubs, the
' main, extra and side bar layers, leaders with mark bubbles, dimensions and a title. Last comes a
' schedule table 2000 to the right of the point. Mark numbers and row offsets are fixed once from
' the three optional-bar flags, and both the leader labels and the schedule rows use them, so both
' follow one order of optional groups.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Module VeDamMatCat
    ''' <summary>
    ''' Reads every size, bar count, diameter and spacing from cl; the weight factor further down
    ''' treats lengths as millimetres. The document lock and the transaction both close through
    ''' Using, so an early exit still releases them.
    ''' </summary>
    Sub bwo(cl As DamMatCat)
        Dim ThisDrawing As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = ThisDrawing.Database
        Using ThisDrawing.LockDocument()
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Khoi_Tao_sxcad()
                ' Fills pt with the picked point; every later section-drawing call adds its local
                ' coordinates to pt.X and pt.Y.
                ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt dầm thu hồi...")
                ' When SYS_GET_OUT2 is set after the pick, the method leaves before drawing; the
                ' transaction is disposed without Commit, which aborts it.
                If SYS_GET_OUT2 Then Exit Sub

                Dim L As Double = cl.L
                Dim H As Double = cl.H
                Dim H1 As Double = cl.H1
                Dim Hs As Double = cl.Hs
                Dim H2 As Double = cl.H2
                Dim B As Double = cl.B
                Dim B1 As Double = cl.B1
                Dim NorlazoVeThep As Double = cl.NorlazoVeThep
                Dim TenCK As String = cl.TenCK
                Dim SoLuongCK As Double = cl.SoLuongCK
                Dim SL1 As Double = cl.SL1
                Dim SL2 As Double = cl.SL2
                Dim SL3 As Double = cl.SL3
                Dim SL4 As Double = cl.SL4
                Dim DK1 As Double = cl.DK1
                Dim DK2 As Double = cl.DK2
                Dim DK3 As Double = cl.DK3
                Dim DK4 As Double = cl.DK4
                Dim DKdai As Double = cl.DKdai
                ' adai1 and adai2 both take cl.adai, so the mean spacing (adai2 + adai1) / 2 used
                ' for the tie count equals adai, and the tie label shows that spacing twice.
                Dim adai1 As Double = cl.adai
                Dim adai2 As Double = cl.adai
                Dim SL5 As Double = cl.SL5
                Dim DK5 As Double = cl.DK5
                Dim DKdaiphinh As Double = cl.DKdaiphinh
                Dim adaiphinh As Double = cl.adaiphinh
                ' Labels are count, "%%c" (the AutoCAD diameter symbol code), diameter: SL1 = 3
                ' and DK1 = 20 give "3%%c20"; TTA gives e.g. "%%c8a200(200)".
                Dim TT1 As String = SL1 & "%%c" & DK1
                Dim TT2 As String = SL2 & "%%c" & DK2
                Dim TT3 As String = SL3 & "%%c" & DK3
                Dim TT4 As String = SL4 & "%%c" & DK4
                Dim TTA As String = "%%c" & DKdai & "a" & adai1 & "(" & adai2 & ")"
                Dim TT5 As String = SL5 & "%%c" & DK5
                Dim TTAPH As String = "%%c" & DKdaiphinh & "a" & adaiphinh
                ' dX1 and dX2 are how far the left and right slab stubs reach past the beam faces;
                ' the outline uses them for the stub edges, so a zero value turns those edges into
                ' zero-length lines.
                Dim dX1 As Double, dX2 As Double
                Dim Cf1 As Double, Cf2 As Double, Cf3 As Double, Cf4 As Double, Cfph As Double
                Dim Coc1 As Double, Coc2 As Double, Coc3 As Double, Coc4 As Double, Cocph As Double
                ' With Dam1San the left face closes with a plain line and only the right gets a
                ' 50-wide stub ending in a break mark; with Dam0San both faces close with plain
                ' lines and no stubs; otherwise both sides get 50-wide stubs with break marks. The
                ' left slab band spans H - H2 - Hs to H - H2, the right H - H1 - Hs to H - H1.
                If cl.Dam1San Then
                    dX1 = 0
                    Addline1(0, H - H2 - Hs, 0, H - H2, LA_BT, pt.X, pt.Y)
                    dX2 = 50
                    NetCatY(B + dX2, H - H1 - Hs, B + dX2, H - H1, LA_KHAC, 10, pt.X, pt.Y)
                ElseIf cl.Dam0San Then
                    dX1 = 0
                    dX2 = 0
                    Addline1(0, H - H2 - Hs, 0, H - H2, LA_BT, pt.X, pt.Y)
                    Addline1(B, H - H1 - Hs, B, H - H1, LA_BT, pt.X, pt.Y)
                Else
                    dX1 = 50
                    dX2 = 50
                    NetCatY(-dX1, H - H2 - Hs, -dX1, H - H2, LA_KHAC, 10, pt.X, pt.Y)
                    NetCatY(B + dX2, H - H1 - Hs, B + dX2, H - H1, LA_KHAC, 10, pt.X, pt.Y)
                End If
                ' Outline traced counter-clockwise from the bottom-left corner: bottom, right face
                ' up to the right slab soffit, out along the stub and back at its top, up to the
                ' beam top, across, down past the left stub, back to the start. With H = 500, H1 =
                ' 0, Hs = 100 the right face breaks at y = 400 and resumes at 500.
                Addline1(0, 0, B, 0, LA_BT, pt.X, pt.Y)
                Addline1(B, 0, B, H - H1 - Hs, LA_BT, pt.X, pt.Y)
                Addline1(B, H - H1 - Hs, B + dX2, H - H1 - Hs, LA_BT, pt.X, pt.Y)
                Addline1(B + dX2, H - H1, B, H - H1, LA_BT, pt.X, pt.Y)
                Addline1(B, H - H1, B, H, LA_BT, pt.X, pt.Y)
                Addline1(B, H, 0, H, LA_BT, pt.X, pt.Y)
                Addline1(0, H, 0, H - H2, LA_BT, pt.X, pt.Y)
                Addline1(0, H - H2, -dX1, H - H2, LA_BT, pt.X, pt.Y)
                Addline1(-dX1, H - H2 - Hs, 0, H - H2 - Hs, LA_BT, pt.X, pt.Y)
                Addline1(0, H - H2 - Hs, 0, 0, LA_BT, pt.X, pt.Y)
                ' Marks 1 and 2 are the top and bottom main bars, Cf1 the closed tie, and each
                ' enabled group (extra top Cf2, extra bottom Cf3, side bars Cf4, side ties Cfph)
                ' takes the next number in that order. Coc1 is the highest mark, which is also the
                ' schedule row count; Coc2 to Cocph are row offsets, 90 apart from 270. Example:
                ' only cFA4 and cFAphinh give Cf3 = 4, Cf4 = 5, Cfph = 6, Coc1 = 6, rows at 270,
                ' 360, 450. Values of disabled groups stay 0 and are never read.
                If cl.cFA3 And cl.cFA4 And cl.cFAphinh Then
                    Cf1 = 3 : Cf2 = 4 : Cf3 = 5 : Cf4 = 6 : Cfph = 7
                    Coc1 = 7 : Coc2 = 270 : Coc3 = 360 : Coc4 = 450 : Cocph = 540
                ElseIf cl.cFA3 And cl.cFA4 And cl.cFAphinh = False Then
                    Cf1 = 3 : Cf2 = 4 : Cf3 = 5
                    Coc1 = 5 : Coc2 = 270 : Coc3 = 360
                ElseIf cl.cFA3 And cl.cFA4 = False And cl.cFAphinh Then
                    Cf1 = 3 : Cf2 = 4 : Cf4 = 5 : Cfph = 6
                    Coc1 = 6 : Coc2 = 270 : Coc4 = 360 : Cocph = 450
                ElseIf cl.cFA3 And cl.cFA4 = False And cl.cFAphinh = False Then
                    Cf1 = 3 : Cf2 = 4
                    Coc1 = 4 : Coc2 = 270
                ElseIf cl.cFA3 = False And cl.cFA4 And cl.cFAphinh Then
                    Cf1 = 3 : Cf3 = 4 : Cf4 = 5 : Cfph = 6
                    Coc1 = 6 : Coc3 = 270 : Coc4 = 360 : Cocph = 450
                ElseIf cl.cFA3 = False And cl.cFA4 And cl.cFAphinh = False Then
                    Cf1 = 3 : Cf3 = 4
                    Coc1 = 4 : Coc3 = 270
                ElseIf cl.cFA3 = False And cl.cFA4 = False And cl.cFAphinh Then
                    Cf1 = 3 : Cf4 = 4 : Cfph = 5
                    Coc1 = 5 : Coc4 = 270 : Cocph = 360
                Else
                    ' No optional group: three rows only, and the tie is mark 3.
                    Cf1 = 3
                    Coc1 = 3
                End If

                ' Tie count is length over mean spacing, rounded, plus one so both ends get a tie:
                ' L = 6000, adai = 200 give 30 + 1 = 31. Math.Round rounds half to even, so an
                ' exact 30.5 gives 30.
                Dim SLThepD1 As Double = Math.Round(L / ((adai2 + adai1) / 2), 0) + 1
                AddTH14(pt.X, pt.Y, 0, 0, B, H, NorlazoVeThep, TenCK, SoLuongCK, Cf1, DKdai, SLThepD1, "MIVELIA.MBD.TCT.MB")
                ' Bars sit Ct1 = 15 inside the cover line. The leader lines at NorlazoVeThep + 15 rely
                ' on this offset to land on the corner bars.
                Dim Ct1 As Double = 15
                ' Bar pitch across the width inside the cover: B = 300, NorlazoVeThep = 25, SL1 =
                ' 3 give 250 / 2 = 125. SL1 must be at least 2; with 1 the Double division yields
                ' Infinity rather than an exception.
                Dim b2 = (B - 2 * NorlazoVeThep) / (SL1 - 1)
                ' Top layer starts Ct1 inside the cover at the top-left corner and spans B - 2 *
                ' (cover + Ct1), tagged "1".
                AddTH9MC_Ar(pt.X + Ct1 + NorlazoVeThep, pt.Y + H - NorlazoVeThep - Ct1, H - 2 * NorlazoVeThep, L - 2 * NorlazoVeThep, H - 2 * NorlazoVeThep, B - 2 * (NorlazoVeThep + Ct1), b2, TenCK, SoLuongCK, "1", DK1, 1, "MIVELIA.MBD.TCT.MC")
                Dim b3 = (B - 2 * NorlazoVeThep) / (SL2 - 1)
                ' Bottom layer mirrors the top one, measured up from y = 0 by the same cover plus
                ' Ct1, and is tagged "2".
                AddTH2MC_Ar(pt.X + Ct1 + NorlazoVeThep, pt.Y + NorlazoVeThep + Ct1, L - 2 * NorlazoVeThep, B - 2 * (NorlazoVeThep + Ct1), b3, TenCK, SoLuongCK, "2", DK2, 1, "MIVELIA.MBD.TCT.MC")
                ' Extra top layer uses SL3/DK3 with mark Cf2, extra bottom SL4/DK4 with Cf3; each
                ' branch draws only the layers whose flag is set, and with neither set nothing is
                ' drawn.
                If cl.cFA3 And cl.cFA4 Then
                    Dim b4 = (B - 2 * NorlazoVeThep) / (SL3 - 1)
                    ' The extra top layer is drawn 40 below the first. Its leader at NorlazoVeThep +
                    ' 55 (15 + 40) depends on that gap.
                    AddTH9MC_Ar(pt.X + Ct1 + NorlazoVeThep, pt.Y + H - NorlazoVeThep - Ct1 - 40, H - 2 * NorlazoVeThep, L - 2 * NorlazoVeThep, H - 2 * NorlazoVeThep, B - 2 * (NorlazoVeThep + Ct1), b4, TenCK, SoLuongCK, Cf2, DK3, 1, "MIVELIA.MBD.TCT.MC")
                    Dim b5 = (B - 2 * NorlazoVeThep) / (SL4 - 1)
                    ' The extra bottom layer is drawn 40 above the first, matched by the leader at
                    ' NorlazoVeThep + 55.
                    AddTH2MC_Ar(pt.X + Ct1 + NorlazoVeThep, pt.Y + NorlazoVeThep + Ct1 + 40, L - 2 * NorlazoVeThep, B - 2 * (NorlazoVeThep + Ct1), b5, TenCK, SoLuongCK, Cf3, DK4, 1, "MIVELIA.MBD.TCT.MC")
                ElseIf cl.cFA3 And cl.cFA4 = False Then
                    Dim b4 = (B - 2 * NorlazoVeThep) / (SL3 - 1)
                    AddTH9MC_Ar(pt.X + Ct1 + NorlazoVeThep, pt.Y + H - NorlazoVeThep - Ct1 - 40, H - 2 * NorlazoVeThep, L - 2 * NorlazoVeThep, H - 2 * NorlazoVeThep, B - 2 * (NorlazoVeThep + Ct1), b4, TenCK, SoLuongCK, Cf2, DK3, 1, "MIVELIA.MBD.TCT.MC")
                ElseIf cl.cFA3 = False And cl.cFA4 Then
                    Dim b5 = (B - 2 * NorlazoVeThep) / (SL4 - 1)
                    AddTH2MC_Ar(pt.X + Ct1 + NorlazoVeThep, pt.Y + NorlazoVeThep + Ct1 + 40, L - 2 * NorlazoVeThep, B - 2 * (NorlazoVeThep + Ct1), b5, TenCK, SoLuongCK, Cf3, DK4, 1, "MIVELIA.MBD.TCT.MC")
                Else

                End If

                ' Side bars (SL5, DK5, mark Cf4) form one layer at mid-height H / 2, and their
                ' cross ties (DKdaiphinh at adaiphinh, mark Cfph) sit at the same height; that tie
                ' count uses the length-over-spacing-plus-one rule on adaiphinh alone.
                If cl.cFAphinh Then
                    Dim b6 = (B - 2 * NorlazoVeThep) / (SL5 - 1)
                    AddTH2MC_Ar(pt.X + Ct1 + NorlazoVeThep, pt.Y + H / 2, L - 2 * NorlazoVeThep, B - 2 * (NorlazoVeThep + Ct1), b6, TenCK, SoLuongCK, Cf4, DK5, 1, "MIVELIA.MBD.TCT.MC")
                    AddTH3M(pt.X, pt.Y, B, H / 2, 0, H / 2, B - 2 * NorlazoVeThep, NorlazoVeThep, "B", TenCK, SoLuongCK, Cfph, DKdaiphinh, Math.Round(L / adaiphinh, 0) + 1, "MIVELIA.MBD.TCT.MB")

                    ' Mid-height leader rises 50 from both corner-bar positions and runs left to x
                    ' = -500, twice as far out as the -250 used by the top and bottom leaders.
                    Addline1(NorlazoVeThep + 15, H / 2, NorlazoVeThep + 15, H / 2 + 50, LA_KHAC, pt.X, pt.Y)
                    Addline1(B - NorlazoVeThep - 15, H / 2, B - NorlazoVeThep - 15, H / 2 + 50, LA_KHAC, pt.X, pt.Y)
                    Addline1(B - NorlazoVeThep - 15, H / 2 + 50, -500, H / 2 + 50, LA_KHAC, pt.X, pt.Y)
                    ' The bubble centre is 125 / 2 past the leader end and the mark text is offset
                    ' from it; Cf4 and Cfph share this single bubble, with TT5(TTAPH) written 15
                    ' above the leader.
                    Duong_Tron(-500 - 125 / 2, H / 2 + 50, pt.X, pt.Y, caochu_MD, LA_KHAC)
                    AddTextSXC(-500 - 125 / 2 - 38.5, H / 2 + 50 - 31, Cf4 & "," & Cfph, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                    AddTextSXC(-500 - 125 / 2 + 77.5, H / 2 + 50 + 15, TT5 & "(" & TTAPH & ")", caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                Else

                End If
                ' Top-bar leader: verticals from the corner bars, cover + 15 in from each face, up
                ' to H + 100, joined by a horizontal running left to x = -250 where bubble "1" and
                ' label TT1 sit.
                Addline1(NorlazoVeThep + 15, H - NorlazoVeThep - 15, NorlazoVeThep + 15, H + 100, LA_KHAC, pt.X, pt.Y)
                Addline1(B - NorlazoVeThep - 15, H - NorlazoVeThep - 15, B - NorlazoVeThep - 15, H + 100, LA_KHAC, pt.X, pt.Y)
                Addline1(B - NorlazoVeThep - 15, H + 100, -250, H + 100, LA_KHAC, pt.X, pt.Y)

                Duong_Tron(-250 - 125 / 2, H + 100, pt.X, pt.Y, caochu_MD, LA_KHAC)
                AddTextSXC(-250 - 125 / 2 - 18.5, H + 100 - 31, "1", caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                AddTextSXC(-250 - 125 / 2 + 77.5, H + 100 + 15, TT1, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                ' Bottom-bar leader mirrors it below the section at y = -100 with bubble "2" and
                ' TT2.
                Addline1(NorlazoVeThep + 15, NorlazoVeThep + 15, NorlazoVeThep + 15, -100, LA_KHAC, pt.X, pt.Y)
                Addline1(B - NorlazoVeThep - 15, NorlazoVeThep + 15, B - NorlazoVeThep - 15, -100, LA_KHAC, pt.X, pt.Y)
                Addline1(B - NorlazoVeThep - 15, -100, -250, -100, LA_KHAC, pt.X, pt.Y)

                Duong_Tron(-250 - 125 / 2, -100, pt.X, pt.Y, caochu_MD, LA_KHAC)
                AddTextSXC(-250 - 125 / 2 - 18.5, -100 - 31, "2", caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                AddTextSXC(-250 - 125 / 2 + 77.5, -100 + 15, TT2, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                ' Tie leader: a horizontal at y = 90 from the right inner cover line to B + 400,
                ' bubble Cf1 beyond it, label TTA just right of the beam face.
                Addline1(B - NorlazoVeThep, 90, B + 400, 90, LA_KHAC, pt.X, pt.Y)
                Duong_Tron(B + 400 + 125 / 2, 90, pt.X, pt.Y, caochu_MD, LA_KHAC)
                AddTextSXC(B + 400 + 125 / 2 - 23.5, 90 - 31, Cf1, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                AddTextSXC(B + 15, 90 + 15, TTA, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)

                ' Leaders for the extra layers start at cover + 55, step 50 towards mid-height,
                ' and run to their bubbles: extra top to the right at B + 400 with Cf2, extra
                ' bottom to the left at -250 with Cf3.
                If cl.cFA3 And cl.cFA4 Then
                    Addline1(NorlazoVeThep + 15, H - NorlazoVeThep - 55, NorlazoVeThep + 15, H - NorlazoVeThep - 55 - 50, LA_KHAC, pt.X, pt.Y)
                    Addline1(B - NorlazoVeThep - 15, H - NorlazoVeThep - 55, B - NorlazoVeThep - 15, H - NorlazoVeThep - 55 - 50, LA_KHAC, pt.X, pt.Y)
                    Addline1(NorlazoVeThep + 15, H - NorlazoVeThep - 55 - 50, B + 400, H - NorlazoVeThep - 55 - 50, LA_KHAC, pt.X, pt.Y)

                    Duong_Tron(B + 400 + 125 / 2, H - NorlazoVeThep - 55 - 50, pt.X, pt.Y, caochu_MD, LA_KHAC)
                    AddTextSXC(B + 400 + 125 / 2 - 23.5, H - NorlazoVeThep - 55 - 50 - 31, Cf2, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                    AddTextSXC(B + 150, H - NorlazoVeThep - 55 - 50 + 15, TT3, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                    Addline1(NorlazoVeThep + 15, NorlazoVeThep + 55, NorlazoVeThep + 15, NorlazoVeThep + 55 + 50, LA_KHAC, pt.X, pt.Y)
                    Addline1(B - NorlazoVeThep - 15, NorlazoVeThep + 55, B - NorlazoVeThep - 15, NorlazoVeThep + 55 + 50, LA_KHAC, pt.X, pt.Y)
                    Addline1(B - NorlazoVeThep - 15, NorlazoVeThep + 55 + 50, -250, NorlazoVeThep + 55 + 50, LA_KHAC, pt.X, pt.Y)

                    Duong_Tron(-250 - 125 / 2, NorlazoVeThep + 55 + 50, pt.X, pt.Y, caochu_MD, LA_KHAC)
                    AddTextSXC(-250 - 125 / 2 - 18.5, NorlazoVeThep + 55 + 50 - 31, Cf3, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                    AddTextSXC(-250 - 125 / 2 + 77.5, NorlazoVeThep + 55 + 50 + 15, TT4, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                ElseIf cl.cFA3 And cl.cFA4 = False Then
                    Addline1(NorlazoVeThep + 15, H - NorlazoVeThep - 55, NorlazoVeThep + 15, H - NorlazoVeThep - 55 - 50, LA_KHAC, pt.X, pt.Y)
                    Addline1(B - NorlazoVeThep - 15, H - NorlazoVeThep - 55, B - NorlazoVeThep - 15, H - NorlazoVeThep - 55 - 50, LA_KHAC, pt.X, pt.Y)
                    Addline1(NorlazoVeThep + 15, H - NorlazoVeThep - 55 - 50, B + 400, H - NorlazoVeThep - 55 - 50, LA_KHAC, pt.X, pt.Y)

                    Duong_Tron(B + 400 + 125 / 2, H - NorlazoVeThep - 55 - 50, pt.X, pt.Y, caochu_MD, LA_KHAC)
                    AddTextSXC(B + 400 + 125 / 2 - 23.5, H - NorlazoVeThep - 55 - 50 - 31, Cf2, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                    AddTextSXC(B + 150, H - NorlazoVeThep - 55 - 50 + 15, TT3, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                ElseIf cl.cFA3 = False And cl.cFA4 Then
                    Addline1(NorlazoVeThep + 15, NorlazoVeThep + 55, NorlazoVeThep + 15, NorlazoVeThep + 55 + 50, LA_KHAC, pt.X, pt.Y)
                    Addline1(B - NorlazoVeThep - 15, NorlazoVeThep + 55, B - NorlazoVeThep - 15, NorlazoVeThep + 55 + 50, LA_KHAC, pt.X, pt.Y)
                    Addline1(B - NorlazoVeThep - 15, NorlazoVeThep + 55 + 50, -250, NorlazoVeThep + 55 + 50, LA_KHAC, pt.X, pt.Y)

                    Duong_Tron(-250 - 125 / 2, NorlazoVeThep + 55 + 50, pt.X, pt.Y, caochu_MD, LA_KHAC)
                    AddTextSXC(-250 - 125 / 2 - 18.5, NorlazoVeThep + 55 + 50 - 31, Cf3, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                    AddTextSXC(-250 - 125 / 2 + 77.5, NorlazoVeThep + 55 + 50 + 15, TT4, caochu_MD, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                Else
                End If
                ' Axis line at x = B1, reaching 250 past the section's bottom and top.
                Addline3(B1, -250, B1, H + 250, LA_TRUC, "ByLayer", 0.03, pt.X, pt.Y)
                ' A zero B1 puts the axis on the left face, so the 0-to-B1 dimension is skipped
                ' rather than drawn with zero length.
                If B1 = 0 Then
                Else
                    Dim_X_Up(0, -300, B1, -300, 0, -300 + 50, 0, pt.X, pt.Y)
                End If
                ' Same base y = -300 as the B1 dimension; the sixth argument, -350 here against
                ' -250 there, keeps the two dimension lines apart.
                Dim_X_Up(0, -300, B, -300, 0, -300 - 50, 0, pt.X, pt.Y)
                ' Height dimension at B + 675, right of the bubble centres at B + 462.5.
                Dim_Y_Left(B + 675, 0, B + 675, H, B + 675, 0, 90, pt.X, pt.Y)
                ' "%%u" underlines the title in AutoCAD text; it shows member name, quantity and
                ' length.
                AddTextSXC(-300, -500, "%%uDẦM " & TenCK & " (SL: " & SoLuongCK & " L=" & L & ")", 70, LA_TEXT, 0.7, 0, pt.X, pt.Y)
                ' Schedule origin is 2000 right of the picked point at the same height; every
                ' table line and row below is relative to Xbang and Ybang, not pt.
                Dim Xbang As Double = pt.X + 2000
                Dim Ybang As Double = pt.Y
                Insert_Block1(-150, 440, "TIEUDE.BTKD", Xbang, Ybang)
                ' Sl_dong counts rows beyond the fixed three (bar 1, bar 2, tie), so each column
                ' line runs from y = 90 to -(180 + Sl_dong * 90): Coc1 = 7 gives 4 extra rows and
                ' a bottom at -540.
                Dim Sl_dong As Double = Coc1 - 3
                Addline1(-150, 90, -150, -(180 + Sl_dong * 90), LA_BT, Xbang, Ybang)
                Addline1(0, 90, 0, -(180 + Sl_dong * 90), LA_BT, Xbang, Ybang)
                Addline1(100, 90, 100, -(180 + Sl_dong * 90), LA_BT, Xbang, Ybang)
                Addline1(705, 90, 705, -(180 + Sl_dong * 90), LA_BT, Xbang, Ybang)
                Addline1(830, 90, 830, -(180 + Sl_dong * 90), LA_BT, Xbang, Ybang)
                Addline1(1050, 90, 1050, -(180 + Sl_dong * 90), LA_BT, Xbang, Ybang)
                Addline1(1175, 90, 1175, -(180 + Sl_dong * 90), LA_BT, Xbang, Ybang)
                Addline1(1300, 90, 1300, -(180 + Sl_dong * 90), LA_BT, Xbang, Ybang)
                Addline1(1520, 90, 1520, -(180 + Sl_dong * 90), LA_BT, Xbang, Ybang)
                Addline1(1740, 90, 1740, -(180 + Sl_dong * 90), LA_BT, Xbang, Ybang)
                ' Member name and quantity go in the first column, rotated 90 degrees.
                AddTextSXC(-60, -140, TenCK & " (SL: " & SoLuongCK & ")", 25, LA_TEXT, 0.7, 90, Xbang, Ybang)
                ' Row separators at 0, -90, … -90 * (Coc1 - 2) are drawn only over 0–100 and
                ' 705–1740, leaving the -150–0 column with the rotated name and the 100–705 span
                ' unbroken.
                For i As Double = 0 To Coc1 - 2
                    Addline1(0, -90 * i, 100, -90 * i, LA_BT, Xbang, Ybang)
                    Addline1(705, -90 * i, 1740, -90 * i, LA_BT, Xbang, Ybang)
                Next
                ' Closing line spans -150 to 1740 at -90 * (Coc1 - 1), which equals -(180 + 90 *
                ' (Coc1 - 3)), the bottom of the column lines.
                Dim Dong_cuoi As Double = Coc1 - 1
                Addline1(-150, -90 * Dong_cuoi, 1740, -90 * Dong_cuoi, LA_BT, Xbang, Ybang)

                ' 7850 kg/m³ steel in kg/mm³ times π / 4, so length × Tl × d² in mm gives
                ' kilograms: a 6000 mm bar of 20 mm gives 6000 × 400 × 6.17e-6 ≈ 14.8 kg.
                Dim Tl As Double = 7850 / 1000 ^ 3 * Math.PI / 4
                ' Bar 1 runs the clear length with both ends bent by the clear height: L = 6000, H
                ' = 500, cover 25 give 5950 + 2 × 450 = 6850 per bar, multiplied by SL1 and the
                ' member quantity.
                Dim dai1 As Double = L - 2 * NorlazoVeThep
                Dim rong1 As Double = H - 2 * NorlazoVeThep
                Dim DK_1 As Double = DK1
                Dim CV1 As Double = dai1 + rong1 * 2
                Dim SL_1 As Double = SL1
                Dim SLthep1 As Double = SL_1 * SoLuongCK
                Dim DaiTong1 As Double = CV1 * SLthep1
                Dim TLtshep1 As Double = Math.Round(DaiTong1 * Tl * (DK_1 ^ 2), 2)
                ' Row 1 sits at Ybang; bar 2 is 90 lower and the tie 180 lower, matching the table
                ' lines.
                Add_TK_Type8_Ex_MD(Xbang, Ybang, 1, rong1, dai1, rong1, DK_1, SL_1, SoLuongCK)

                ' Bar 2 is straight, so its cut length is the clear length.
                Dim dai2 As Double = L - 2 * NorlazoVeThep
                Dim DK_2 As Double = DK2
                Dim CV2 As Double = dai2
                Dim SL_2 As Double = SL2
                Dim SLthep2 As Double = SL_2 * SoLuongCK
                Dim DaiTong2 As Double = CV2 * SLthep2
                Dim TLtshep2 As Double = Math.Round(DaiTong2 * Tl * (DK_2 ^ 2), 2)
                Add_TK_Type1_Ex_MD(Xbang, Ybang - 90, 2, CV2, DK_2, SL_2, SoLuongCK)

                ' Hook allowance by tie diameter: 6 → 50, 8 → 60, 10 → 80, any other diameter 100.
                Dim DK_na As Double
                If DKdai = 6 Then
                    DK_na = 50
                ElseIf DKdai = 8 Then
                    DK_na = 60
                ElseIf DKdai = 10 Then
                    DK_na = 80
                Else
                    DK_na = 100
                End If

                Dim Rong_na As Double = H - 2 * NorlazoVeThep
                Dim Dai_na As Double = B - 2 * NorlazoVeThep
                Dim DK_na1 As Double = DKdai
                ' Tie cut length is the clear perimeter plus two hooks: H = 500, B = 300, cover
                ' 25, DKdai = 8 give 900 + 500 + 120 = 1520.
                Dim CV_na As Double = (H - 2 * NorlazoVeThep) * 2 + (B - 2 * NorlazoVeThep) * 2 + 2 * DK_na
                ' Same formula as SLThepD1, so the scheduled count matches the count passed to the
                ' section drawing.
                Dim SLna1 As Double = Math.Round(L / ((adai2 + adai1) / 2), 0) + 1
                Dim SLthep_na As Double = SLna1 * SoLuongCK
                Dim DaiTong_na As Double = CV_na * SLthep_na
                Dim TLtshep_na As Double = Math.Round(DaiTong_na * Tl * (DK_na1 ^ 2), 2)
                Add_TK_Type13_Ex_MD(Xbang, Ybang - 90 * 2, Cf1, Dai_na, Rong_na, DK_na, DK_na1, SLna1, SoLuongCK)


                ' Optional rows use Coc2, Coc3, Coc4 and Cocph set with the marks, so a disabled
                ' group leaves no gap in the table.
                If cl.cFA3 Then
                    Dim DaiF1 As Double = L - 2 * NorlazoVeThep
                    Dim RongF1 As Double = H - 2 * NorlazoVeThep
                    Dim DKF1 As Double = DK3
                    ' Extra top bars share bar 1's shape: clear length plus two legs of the clear
                    ' height.
                    Dim CVF1 As Double = DaiF1 + RongF1 * 2
                    Dim SLF1 As Double = SL3
                    Dim SLthepF1 As Double = SLF1 * SoLuongCK
                    Dim DaiTongF1 As Double = CVF1 * SLthepF1
                    Dim TLtshepF1 As Double = Math.Round(DaiTongF1 * Tl * (DKF1 ^ 2), 2)
                    Add_TK_Type8_Ex_MD(Xbang, Ybang - Coc2, Cf2, RongF1, DaiF1, RongF1, DKF1, SLF1, SoLuongCK)
                End If
                If cl.cFA4 Then
                    Dim DaiF2 As Double = L - 2 * NorlazoVeThep
                    Dim DKF2 As Double = DK4
                    ' Extra bottom bars are straight over the clear length.
                    Dim CVF2 As Double = DaiF2
                    Dim SLF2 As Double = SL4
                    Dim SLthepF2 As Double = SLF2 * SoLuongCK
                    Dim DaiTongF2 As Double = CVF2 * SLthepF2
                    Dim TLtshepF2 As Double = Math.Round(DaiTongF2 * Tl * (DKF2 ^ 2), 2)
                    Add_TK_Type1_Ex_MD(Xbang, Ybang - Coc3, Cf3, CVF2, DKF2, SLF2, SoLuongCK)
                End If
                If cl.cFAphinh Then
                    ' Side bars are straight over the clear length.
                    Dim CV_Ph1 As Double = L - 2 * NorlazoVeThep
                    Dim DK_Ph1 As Double = DK5
                    Dim Dai_Ph1 As Double = CV_Ph1
                    Dim SL_Ph1 As Double = SL5
                    Dim SLthep_Ph1 As Double = SL_Ph1 * SoLuongCK
                    Dim DaiTong_Ph1 As Double = Dai_Ph1 * SLthep_Ph1
                    Dim TLtshep_Ph1 As Double = Math.Round(DaiTong_Ph1 * Tl * (DK_Ph1 ^ 2), 2)
                    Add_TK_Type1_Ex_MD(Xbang, Ybang - Coc4, Cf4, Dai_Ph1, DK_Ph1, SL_Ph1, SoLuongCK)

                    Dim CV_Ph2 As Double = B - 2 * NorlazoVeThep
                    Dim DK_Ph2 As Double = DKdaiphinh
                    ' Cross-tie length is the clear width plus twice Moc for that diameter; count:
                    ' L = 6000, adaiphinh = 400 give 15 + 1 = 16.
                    Dim Dai_Ph2 As Double = CV_Ph2 + 2 * Moc(DKdaiphinh)
                    Dim SL_Ph2 As Double = Math.Round(L / adaiphinh, 0) + 1
                    Dim SLthep_Ph2 As Double = SL_Ph2 * SoLuongCK
                    Dim DaiTong_Ph2 As Double = Dai_Ph2 * SLthep_Ph2
                    Dim TLtshep_Ph2 As Double = Math.Round(DaiTong_Ph2 * Tl * (DK_Ph2 ^ 2), 2)
                    Add_TK_Type3_MCD(Xbang, Ybang - Cocph, Cfph, CV_Ph2, Moc(DKdaiphinh), DK_Ph2, SL_Ph2, SoLuongCK)
                End If
                ' Commit runs only after the section and the schedule are both drawn; the
                ' SYS_GET_OUT2 exit commits nothing through this transaction.
                acTrans.Commit()
            End Using
        End Using
    End Sub

End Module
