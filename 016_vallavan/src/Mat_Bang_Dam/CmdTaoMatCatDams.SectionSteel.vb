' Builds the reinforcement drawing for one section cut and returns the created entities. The cut
' line ln lies on the main plan. It is shifted onto the top-steel plan, and then onto the
' bottom-steel plan, by the offset between each plan's boundary min point and the main plan's.
' Steel regions crossed by the shifted line are turned into bars, dot rows and notes in the
' shifted frame, then moved back by the opposite offset so they sit relative to pInsert. phuongX
' picks one of two mirrored branches: True reads positions along X and lowers levels in Y, False
' reads positions along Y and shifts levels in X. Everything runs in one transaction committed at
' the end, and an exception is only reported.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Documents
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Autodesk.AutoCAD.Windows.Data

Imports vallavan.MatCatDam



Namespace Mat_Bang_Dam
Partial Public Module CmdTaoMatCatDams


    'CreateSteel là hàm tạo thép chờ cho toàn bộ cắt
    Public Function CreateSteel(ByVal acDoc As Document, ByVal pInsert As Point3d,
                              plans As List(Of Plan), plan As Plan, TopSteelplan As Plan, BottomSteelplan As Plan,
                              ln As Line, height As Double, phuongX As Boolean) As List(Of Entity)


        ' The editor is kept outside the Try so the Catch can still print to it. height is handed
        ' unchanged to the note helpers, and plan is used only as the origin for the two offset
        ' vectors.
        Dim ed As Editor = acDoc.Editor
        Dim db = acDoc.Database
        ' The result list grows through both passes. It is returned even after an exception, so
        ' the caller can receive a partly built set.
        Dim ents As New List(Of Entity)

        Try
            ' The single transaction covers both the top and bottom passes. Commit is the last
            ' statement inside it, so any exception disposes it uncommitted.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' The region set is computed once from all plans and then narrowed separately for
                ' the top plan and the bottom plan. Both passes therefore start from the same
                ' candidates.
                Dim steelRegions = GetSteelRegions(plans)
                ' True branch: bar ends are sorted by X, and section heights are measured downward
                ' from pInsertTop.Y and pInsertBot.Y by each region's Level.
                If phuongX = True Then


                    ' The clone keeps the caller's ln unchanged while the copy is shifted.
                    Dim lnTop = TryCast(ln.Clone, Line)
                    ' The offset is the vector from the main plan's boundary min point to the top
                    ' plan's boundary min point. Both Bounds must have a value, or Value throws
                    ' and the Catch reports it. Example: min points (0,0) and (60000,0) give vTop
                    ' (60000,0,0), and vBackTop is (-60000,0,0).
                    Dim vTop = plan.Boundary.Bounds.Value.MinPoint.GetVectorTo(TopSteelplan.Boundary.Bounds.Value.MinPoint)
                    Dim vBackTop = vTop * -1

                    lnTop.TransformBy(Matrix3d.Displacement(vTop))
                    ' pInsert moves by the same vector so drawing heights match the shifted line.
                    ' After every drawn entity is moved by vBackTop, the net placement is relative
                    ' to the original pInsert.
                    Dim pInsertTop = pInsert.TransformBy(Matrix3d.Displacement(vTop))

                    ' The two-argument overload takes the top plan and the shared set, and its
                    ' result is the candidate list for the top pass.
                    Dim topSteelRegions = GetSteelRegions(TopSteelplan, steelRegions)

                    ' topSteelRegion1 takes regions whose block is cut once on the Defpoints layer
                    ' and becomes the bent corner bars below. topSteelRegion2 takes regions cut
                    ' once on the LA.TC layer and becomes the dot rows. A region can enter both
                    ' lists.
                    Dim topSteelRegion1 As New List(Of SteelRegion)
                    Dim topSteelRegion2 As New List(Of SteelRegion)
                    For Each stRegion In topSteelRegions
                        ' The top pass in this branch uses tolerance 1, while the other three
                        ' passes use 10. A region must be crossed at least twice, entering and
                        ' leaving, or it is skipped.
                        Dim edges = IntersectWithTol(lnTop, stRegion.Boundary, 1)
                        If edges.Count < 2 Then Continue For
                        ' Zero crossings, or more than one, with the block's Defpoints geometry
                        ' keep the region out of topSteelRegion1.
                        Dim listPoint_DefPoints = MatCatDam.GetIntersectionEntityAndBlock(lnTop, stRegion.SteelInfor.BlockReference, "Defpoints")
                        If listPoint_DefPoints.Count = 1 Then
                            ' The level search stops at the first edge boundary, in list order,
                            ' that contains the crossing point. Level is taken only when that
                            ' boundary is one of LowerFloors, matched by reference. Otherwise, or
                            ' when no boundary contains the point, the level stays 0.
                            Dim levelCanDam = 0.0
                            For Each edgeBoundary In TopSteelplan.EdgeBoundariesAndThicknessAnhLevel
                                ' The same crossing point is tested against every boundary.
                                ' Boundaries that are not polylines reach the test as Nothing
                                ' through TryCast.
                                Dim randomPointInBoundary As Point3d = listPoint_DefPoints(0)
                                Dim edgeCurve = edgeBoundary.Boundary

                                ' Kiểm tra xem điểm có nằm trong boundary hay không
                                If MatCatDam.IsPointInsidePolylineRayCasting(randomPointInBoundary, TryCast(edgeCurve, Polyline)) Then
                                    If TopSteelplan.LowerFloors.Exists(Function(x) x Is edgeCurve) = True Then levelCanDam = edgeBoundary.Level
                                    Exit For
                                End If
                            Next
                            ' P1 and P2 are copied only into this list. The corner-bar step below
                            ' reads them as the bar's two ends.
                            topSteelRegion1.Add(New SteelRegion With {
                                                        .Boundary = stRegion.Boundary,
                                                        .Level = levelCanDam,
                                                        .SteelInfor = stRegion.SteelInfor,
                                                        .P1 = stRegion.P1,
                                                        .P2 = stRegion.P2
                                                        })
                        End If
                        ' The LA.TC crossing works like the Defpoints one: exactly one crossing
                        ' puts the region into the dot-row list.
                        Dim listPoint_AnSan = MatCatDam.GetIntersectionEntityAndBlock(lnTop, stRegion.SteelInfor.BlockReference, "LA.TC")
                        If listPoint_AnSan.Count = 1 Then
                            ' The DKT attribute text has the diameter tokens removed through [Rem]
                            ' and is split on a, A and @. Element 1 becomes the region's A value,
                            ' so the text must produce at least two parts or the index throws.
                            Dim list_sl_A = SplitToDouble([Rem](stRegion.SteelInfor.BlockReference.Attribute("DKT", Nothing), {"%%C", "%%c", "d"}), {"a", "A", "@"})

                            ' PlineSan starts as a new empty Polyline rather than Nothing. A
                            ' region whose point falls in no boundary still carries a non-null
                            ' PlineSan.
                            Dim pline_AnSan As Polyline = New Polyline()
                            Dim levelAnSan = 0.0
                            For Each edgeBoundary In TopSteelplan.EdgeBoundariesAndThicknessAnhLevel
                                Dim randomPointInBoundary As Point3d = listPoint_AnSan(0)
                                Dim edgeCurve = edgeBoundary.Boundary

                                ' Kiểm tra xem điểm có nằm trong boundary hay không
                                If MatCatDam.IsPointInsidePolylineRayCasting(randomPointInBoundary, TryCast(edgeCurve, Polyline)) Then
                                    ' The containing boundary is recorded whether or not it is a
                                    ' lower floor. Only the level depends on LowerFloors
                                    ' membership.
                                    pline_AnSan = TryCast(edgeCurve, Polyline)
                                    If TopSteelplan.LowerFloors.Exists(Function(x) x Is edgeCurve) = True Then levelAnSan = edgeBoundary.Level
                                    Exit For
                                End If
                            Next
                            topSteelRegion2.Add(New SteelRegion With {
                                                .Boundary = stRegion.Boundary,
                                                .Level = levelAnSan,
                                                .SteelInfor = stRegion.SteelInfor,
                                                .PlineSan = pline_AnSan,
                                               .A = list_sl_A(1)
                                                })
                        End If
                    Next

                    'Ghi chép thép góc
                    For Each stReg In topSteelRegion1
                        ' The two ends are ordered by X rounded to 0.1, then by Y, so pts(0) is
                        ' the left end of the bar.
                        Dim pts = New List(Of Point3d) From {stReg.P1, stReg.P2}
                        pts = pts.OrderBy(Function(x) Math.Round(x.X, 1)).ThenBy(Function(x) Math.Round(x.Y, 1)).ToList
                        ' SL1 is parsed as a number. In this loop it only decides the note offset
                        ' by its parity.
                        Dim dautruc = ConverStringToDouble(stReg.SteelInfor.SL1)
                        If pts.Count = 2 Then
                            Dim pnts = New Point2dCollection
                            ' The four vertices make an open, upside-down U with legs from 95 to
                            ' 25 below the reference, lowered further by Level. Example:
                            ' pInsertTop.Y 1000, Level 50, ends at X 100 and 2100 give (100,855),
                            ' (100,925), (2100,925), (2100,855).
                            pnts.Add(New Point2d(pts(0).X, pInsertTop.Y - 95 - stReg.Level))
                            pnts.Add(New Point2d(pts(0).X, pInsertTop.Y - 25 - stReg.Level))
                            pnts.Add(New Point2d(pts(1).X, pInsertTop.Y - 25 - stReg.Level))
                            pnts.Add(New Point2d(pts(1).X, pInsertTop.Y - 95 - stReg.Level))
                            ' The polyline is drawn in the shifted frame and then moved back by
                            ' vBackTop, the same as every top-pass entity.
                            Dim pl = MatCatDam.DrawPolyline(acDoc, pnts, LA_TC, False)
                            pl.TransformBy(Matrix3d.Displacement(vBackTop))
                            ents.Add(pl)
                            ' The note is anchored at mid-span on the top leg. When SL1 Mod 2 is
                            ' not within 0.1 of 0, as for 5 but not 4, it moves 50 to the left.
                            Dim ptGhiChu = New Point3d((pts(0).X + pts(1).X) / 2, pInsertTop.Y - stReg.Level - 25, 0)
                            If Not Maths.Eq((dautruc) Mod 2, 0, 0.1) Then
                                ptGhiChu = ptGhiChu.Move(-50, 0, 0)
                            End If
                            ' The final argument is True in this branch and False in the other,
                            ' and the note helper receives the same height as the caller passed
                            ' in.
                            Dim ghichu = GhiChuThepTop1(acDoc, ptGhiChu, stReg, height, True)
                            ghichu.ForEach(Sub(x) x.TransformBy(Matrix3d.Displacement(vBackTop)))
                            ents.AddRange(ghichu)
                        End If
                    Next


                    'Thếp trục top
                    'Line truc

                    Dim listLineTruc = MatCatDam.SelectAllLine(acDoc, LA_TRUC).
                        Where(Function(x) Not Maths.Eq(x.StartPoint.Y, x.EndPoint.Y, 10)).
                        OrderBy(Function(x) Math.Round(x.MidPoint.X, 1)).ToList

                    ' Grid lines on LA_TRUC, above, and concrete lines on LA_BT are kept only when
                    ' their end Y values differ by more than the tolerance 10, so lines parallel
                    ' to the cut are dropped. Both lists are ordered by rounded midpoint X, so
                    ' FirstOrDefault below finds the leftmost match first.
                    Dim listLineBeTong = MatCatDam.SelectAllLine(acDoc, LA_BT).
                        Where(Function(x) Not Maths.Eq(x.StartPoint.Y, x.EndPoint.Y, 10)).
                        OrderBy(Function(x) Math.Round(x.MidPoint.X, 1)).ToList


                    ' Dot-row regions are handled in order of their centre's distance from the
                    ' start of lnTop. This sets the order in which their entities enter ents.
                    For Each stR As SteelRegion In topSteelRegion2.OrderBy(Function(p) p.Boundary.GetCenterObject.DistanceTo(lnTop.StartPoint))
                        ' SL1 is the number of gaps in the row. The loops run from 0 to CInt(SL1),
                        ' which draws SL1+1 dots. A zero SL1 gives a non-finite spacing from the
                        ' Double division instead of an exception.
                        Dim dktruc = ConverStringToDouble(stR.SteelInfor.SL1)
                        ' The region boundary must cross the shifted cut exactly twice. These two
                        ' points, sorted by X, are the row's ends.
                        Dim listPoi = TimGiaoCat.ToList(MatCatDam.GetIntersectionTwoEntity(stR.Boundary, lnTop, Intersect.OnBothOperands)).OrderBy(Function(p) p.X).ToList()
                        If listPoi.Count = 2 Then
                            listPoi = listPoi.OrderBy(Function(p) p.X).ToList()
                            ' lineDrawL covers only the region span. ptStart and ptEnd extend it
                            ' by 300 on each side so that a grid line just outside the region can
                            ' still be found.
                            Dim lineDrawL = New Line(listPoi(0), listPoi(1))
                            Dim ptStart = New Point3d(listPoi(0).X - 300, listPoi(0).Y, 0)
                            Dim ptEnd = New Point3d(listPoi(1).X + 300, listPoi(1).Y, 0)

                            'Đầu trục
                            Dim listPolyDouColumn As New List(Of Polyline) ' list hình khoan thép 
                            Dim listLine_LADoc_AN As New List(Of Line)

                            ' lineTang is the first grid line, by X order, crossing the region
                            ' span exactly once.
                            Dim lineTang = listLineTruc.FirstOrDefault(Function(x) Curves.Intersects(lineDrawL, x, Intersect.OnBothOperands).Count = 1)
                            If lineTang IsNot Nothing Then listLine_LADoc_AN.Add(lineTang)

                            ' lineTang1 is the next such grid line, different from lineTang.
                            Dim lineTang1 = listLineTruc.FirstOrDefault(Function(x) x IsNot lineTang AndAlso Curves.Intersects(lineDrawL, x, Intersect.OnBothOperands).Count = 1)
                            If lineTang1 IsNot Nothing Then listLine_LADoc_AN.Add(lineTang1)


                            ' lineAn1 is any further grid line that crosses the extended segment
                            ' and is neither of the two above. Its presence alone decides the
                            ' layout below: without it the row is spaced evenly, with it the row
                            ' is split at concrete lines.
                            Dim lineAn1 = listLineTruc.FirstOrDefault(Function(x) x IsNot lineTang AndAlso x IsNot lineTang1 AndAlso Curves.Intersects(New Line(ptStart, ptEnd), x, Intersect.OnBothOperands).Count = 1)
                            ' When lineAn1 exists it is inserted at the front, so it is the first
                            ' candidate tried.
                            If lineAn1 IsNot Nothing Then listLine_LADoc_AN.Insert(0, lineAn1)


                            'Đầu truc

                            If listLine_LADoc_AN.Count = 0 Then Continue For

                            ' A candidate must cross the extended segment exactly once to be used.
                            ' The even layout always ends the loop with Exit For, and the split
                            ' layout ends it only when it finds two concrete crossings. Otherwise
                            ' the next candidate is tried, so at most one row is drawn per region.
                            For Each line_AN In listLine_LADoc_AN
                                Dim intercc = Curves.Intersects(New Line(ptStart, ptEnd), line_AN, Intersect.OnBothOperands)
                                If intercc.Count = 1 Then
                                    Dim ptCot1 = New Point3d
                                    Dim halfStep As Double = 0
                                    If lineAn1 Is Nothing Then

                                        ' The spacing is the span minus 25+10+15, divided by SL1.
                                        ' Example: span 2000 and SL1 4 give 1950/4 = 487.5. When
                                        ' either grid line is missing, 15/4 = 3.75 is added back,
                                        ' giving 491.25.
                                        Dim disCot As Double = (Math.Abs(listPoi(0).X - listPoi(1).X) - 25 - 10 - 15) * 1 / dktruc
                                        If lineTang Is Nothing OrElse lineTang1 Is Nothing Then
                                            disCot += 15 / dktruc
                                        End If


                                        'Hình tròn LD
                                        For i As Integer = 0 To CInt(dktruc)
                                            Dim pl1 = New Polyline
                                            ' The side is chosen by comparing the crossing with
                                            ' line_AN to the region centre's X. On the left side
                                            ' the row starts 25 inside listPoi(0); otherwise it
                                            ' starts 10 inside.
                                            If intercc(0).X < stR.Boundary.GetCenterObject.X Then
                                                ' Example: listPoi(0).X 1000, spacing 487.5 and SL1
                                                ' 4 put dots at X 1025, 1512.5, 2000, 2487.5 and
                                                ' 2975, at height pInsertTop.Y-35-Level.
                                                pl1 = MatCatDam.MakeDonut(acDoc, New Point2d(listPoi(0).X + 25 + disCot * i, pInsertTop.Y - 35 - stR.Level), 0, 10)

                                                ' The note anchor sits half a step past dot
                                                ' Floor(SL1/2). halfStep keeps that half step for
                                                ' GhiChuThepTop2.
                                                ptCot1 = New Point3d(listPoi(0).X + 25 + disCot * Math.Floor(dktruc / 2) + disCot / 2, pInsertTop.Y - stR.Level - 35, 0)
                                                halfStep = disCot / 2
                                                ' Each dot carries xdata with a label naming its
                                                ' branch and side, its index i, the steel's SH and
                                                ' Buoc, and in this layout the beam line and end
                                                ' points as text.
                                                AddXdata(pl1, "PRC.Temp.Donut",
                                                                   {"X.LD.DotTopSteels.numBenTrai.MepDam", i, "st:" & stR.SteelInfor.SH & " Buoc=" & stR.SteelInfor.Buoc, "beam=" & EDs.ToXY(line_AN), "ps=" & EDs.ToXY(listPoi)}
                                                           )
                                            Else
                                                ' Right-side case: the same spacing, with the row
                                                ' starting 10 in from listPoi(0) instead of 25.
                                                pl1 = MatCatDam.MakeDonut(acDoc, New Point2d(listPoi(0).X + 10 + disCot * i, pInsertTop.Y - 35 - stR.Level), 0, 10)

                                                ptCot1 = New Point3d(listPoi(0).X + 10 + disCot * Math.Floor(dktruc / 2) + disCot / 2, pInsertTop.Y - stR.Level - 35, 0)
                                                AddXdata(pl1, "PRC.Temp.Donut",
                                                                   {"X.LD.DotTopSteels.numBenPhai.MepDam", i, "st:" & stR.SteelInfor.SH & " Buoc=" & stR.SteelInfor.Buoc, "beam=" & EDs.ToXY(line_AN), "ps=" & EDs.ToXY(listPoi)}
                                                           )
                                                halfStep = disCot / 2
                                            End If
                                            ' The dot is added to the list before it is moved. The
                                            ' list holds the same object, so ents receives the
                                            ' moved dot.
                                            listPolyDouColumn.Add(pl1)
                                            pl1.TransformBy(Matrix3d.Displacement(vBackTop))
                                        Next
                                        ' listPolyDouColumn is created per region, so only this
                                        ' region's dots are added here.
                                        ents.AddRange(listPolyDouColumn)

                                        ' Above 3 bars the anchor moves one full step left.
                                        ' Example: left side, spacing 487.5, SL1 4 gives anchor X
                                        ' 1000+25+975+243.75 = 2243.75, which moves to 1756.25.
                                        If dktruc > 3 Then ptCot1 = ptCot1.Move(-2 * halfStep, 0, 0)
                                        Dim ghichu = GhiChuThepTop2(acDoc, ptCot1, stR, height, halfStep, True)
                                        ghichu.ForEach(Sub(x) x.TransformBy(Matrix3d.Displacement(vBackTop)))
                                        ents.AddRange(ghichu)

                                        ' Exit For stops at the first usable grid line, so the
                                        ' even row is drawn once.
                                        Exit For
                                    Else
                                        ' Split layout: the region span is cut against the
                                        ' concrete lines, and exactly two single-point crossings
                                        ' are needed to divide the row.
                                        Dim listPointCot As New List(Of Point3d)
                                        For Each cung In listLineBeTong
                                            Dim cungPoi = Curves.Intersects(New Line(listPoi(0), listPoi(1)), cung, Intersect.OnBothOperands)
                                            If cungPoi.Count = 1 Then listPointCot.AddRange(TimGiaoCat.ToList(cungPoi))
                                        Next
                                        ' The crossings are sorted by X, so listPointCot(0) pairs
                                        ' with the left end and listPointCot(1) with the right
                                        ' end.
                                        listPointCot = listPointCot.OrderBy(Function(p) p.X).ToList
                                        If listPointCot.Count = 2 Then

                                            ' d1 and d2 are the lengths outside the two concrete
                                            ' lines on the left and on the right.
                                            Dim d1 As Double = listPoi(0).DistanceTo(listPointCot(0))
                                            Dim d2 As Double = listPoi(1).DistanceTo(listPointCot(1))
                                            ' Bars are shared in proportion to those lengths.
                                            ' Math.Round uses banker's rounding, so 2.5 becomes 2.
                                            ' Example: SL1 6, d1 300, d2 600 give n1 = 2 and n2 =
                                            ' 4.
                                            Dim n1 = Math.Round(((dktruc * d1) / (d2 + d1)))
                                            Dim n2 = dktruc - n1
                                            If n1 > 0 Then

                                                ' Left spacing is the left length minus 35, divided
                                                ' by n1. Example: 300 gives 265/2 = 132.5, and dots
                                                ' sit at listPoi(0).X+10, +142.5 and +275.
                                                Dim disCot1 = (Math.Abs(listPoi(0).X - listPointCot(0).X) - 25 - 10) * 1 / n1
                                                For i As Integer = 0 To CInt(n1)
                                                    Dim plTron = MatCatDam.MakeDonut(acDoc, New Point2d(listPoi(0).X + 10 + disCot1 * i, pInsertTop.Y - 35 - stR.Level), 0, 10)
                                                    listPolyDouColumn.Add(plTron)
                                                    plTron.TransformBy(Matrix3d.Displacement(vBackTop))
                                                    AddXdata(plTron, "PRC.Temp.Donut",
                                                                 {"X.LD.DotTopSteels.numBenTrai.DiQua2net", i, "st:" & stR.SteelInfor.SH & " Buoc=" & stR.SteelInfor.Buoc})

                                                    ' The anchor is recomputed on each pass with the
                                                    ' same values. It uses the spacing of the left part
                                                    ' but half of the whole SL1.
                                                    ptCot1 = New Point3d(listPoi(0).X + 10 + disCot1 * Math.Ceiling(dktruc / 2) - disCot1 / 2, pInsertTop.Y - stR.Level - 35, 0)
                                                    halfStep = disCot1 / 2
                                                Next
                                            End If


                                            If n2 > 0 Then
                                                ' Right spacing is the right length minus 35,
                                                ' divided by n2. Example: 600 and n2 4 give 141.25,
                                                ' and dots start 25 past the second concrete
                                                ' crossing.
                                                Dim disCot2 = (Math.Abs(listPoi(1).X - listPointCot(1).X) - 25 - 10) * 1 / n2
                                                For i As Integer = 0 To CInt(n2)
                                                    Dim plTron = MatCatDam.MakeDonut(acDoc, New Point2d(listPointCot(1).X + 25 + disCot2 * i, pInsertTop.Y - 35 - stR.Level), 0, 10)
                                                    listPolyDouColumn.Add(plTron)
                                                    plTron.TransformBy(Matrix3d.Displacement(vBackTop))
                                                    AddXdata(plTron, "PRC.Temp.Donut",
                                                             {"X.LD.DotTopSteels.numBenPhai.DiQua2net", i, "st:" & stR.SteelInfor.SH & " Buoc=" & stR.SteelInfor.Buoc})

                                                Next
                                                ' The right part supplies the note anchor only when
                                                ' the left part drew nothing. If neither part draws,
                                                ' the anchor stays at the default origin with
                                                ' halfStep 0.
                                                If n1 = 0 Then
                                                    ptCot1 = New Point3d(listPointCot(1).X + 25 + disCot2 * Math.Ceiling(dktruc / 2) - disCot2 / 2, pInsertTop.Y - stR.Level - 35, 0)
                                                    halfStep = disCot2 / 2
                                                End If
                                            End If
                                            ents.AddRange(listPolyDouColumn)
                                            ' In this layout the shift for more than 3 bars is
                                            ' four half steps, two full spacings, to the left.
                                            If dktruc > 3 Then ptCot1 = ptCot1.Move(-4 * halfStep, 0, 0)
                                            Dim ghichu = GhiChuThepTop2(acDoc, ptCot1, stR, height, halfStep, True)
                                            ghichu.ForEach(Sub(x) x.TransformBy(Matrix3d.Displacement(vBackTop)))
                                            ents.AddRange(ghichu)

                                            ' Exit For ends the candidate loop once the split row
                                            ' is drawn.
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next

                        End If
                    Next


                    ' The bottom pass repeats the same clone-and-offset step, using the bottom
                    ' plan's boundary min point.
                    Dim lnBot = TryCast(ln.Clone, Line)
                    Dim vBot = plan.Boundary.Bounds.Value.MinPoint.GetVectorTo(BottomSteelplan.Boundary.Bounds.Value.MinPoint)
                    Dim vBackBot = vBot * -1

                    lnBot.TransformBy(Matrix3d.Displacement(vBot))
                    Dim pInsertBot = pInsert.TransformBy(Matrix3d.Displacement(vBot))


                    ' Bottom candidates come from the same shared set, narrowed for
                    ' BottomSteelplan.
                    Dim bottomSteelRegions = GetSteelRegions(BottomSteelplan, steelRegions)

                    Dim botSteelRegion1 As New List(Of SteelRegion)
                    Dim botSteelRegion2 As New List(Of SteelRegion)
                    For Each stRegion In bottomSteelRegions
                        ' Bottom regions use tolerance 10 and must be crossed at least twice.
                        Dim edges = IntersectWithTol(lnBot, stRegion.Boundary, 10)
                        If edges.Count < 2 Then Continue For
                        Dim listPoint_DefPoints = MatCatDam.GetIntersectionEntityAndBlock(lnBot, stRegion.SteelInfor.BlockReference, "Defpoints")
                        If listPoint_DefPoints.Count = 1 Then
                            Dim levelCanDam = 0.0
                            ' When no boundary contains the crossing, the thickness falls back to
                            ' ChieuDaySan and pltkhoet stays Nothing.
                            Dim thick As Double = Plan.ChieuDaySan()
                            Dim pltkhoet As Curve = Nothing
                            For Each edgeBoundary In BottomSteelplan.EdgeBoundariesAndThicknessAnhLevel
                                Dim randomPointInBoundary As Point3d = listPoint_DefPoints(0)
                                Dim edgeCurve = edgeBoundary.Boundary

                                ' Kiểm tra xem điểm có nằm trong boundary hay không
                                If MatCatDam.IsPointInsidePolylineRayCasting(randomPointInBoundary, TryCast(edgeCurve, Polyline)) Then
                                    ' The containing boundary supplies PlineSan and Thickness even
                                    ' when it is not a lower floor. Only Level waits for the
                                    ' LowerFloors check.
                                    pltkhoet = edgeBoundary.Boundary
                                    thick = edgeBoundary.Thickness
                                    If BottomSteelplan.LowerFloors.Exists(Function(x) x Is edgeCurve) = True Then levelCanDam = edgeBoundary.Level
                                    Exit For
                                End If
                            Next
                            ' Bottom regions carry Thickness and PlineSan instead of P1 and P2.
                            ' The bar step reads Thickness as the slab depth.
                            botSteelRegion1.Add(New SteelRegion With {
                                                        .Boundary = stRegion.Boundary,
                                                        .Level = levelCanDam,
                                                        .SteelInfor = stRegion.SteelInfor,
                                                        .Thickness = thick,
                                                        .PlineSan = pltkhoet
                                                        })
                        End If
                        Dim listPoint_AnSan = MatCatDam.GetIntersectionEntityAndBlock(lnBot, stRegion.SteelInfor.BlockReference, "LA.TC")
                        If listPoint_AnSan.Count = 1 Then
                            Dim list_sl_A = SplitToDouble([Rem](stRegion.SteelInfor.BlockReference.Attribute("DKT", Nothing), {"%%C", "%%c", "d"}), {"a", "A", "@"})

                            Dim pline_AnSan As Polyline = New Polyline()
                            Dim levelAnSan = 0.0
                            ' Dot-row regions get the same default thickness and lookup, with the
                            ' containing polyline kept for the cover test below.
                            Dim thick As Double = Plan.ChieuDaySan()
                            For Each edgeBoundary In BottomSteelplan.EdgeBoundariesAndThicknessAnhLevel
                                Dim randomPointInBoundary As Point3d = listPoint_AnSan(0)
                                Dim edgeCurve = edgeBoundary.Boundary

                                ' Kiểm tra xem điểm có nằm trong boundary hay không
                                If MatCatDam.IsPointInsidePolylineRayCasting(randomPointInBoundary, TryCast(edgeCurve, Polyline)) Then
                                    thick = edgeBoundary.Thickness
                                    pline_AnSan = TryCast(edgeCurve, Polyline)
                                    If BottomSteelplan.LowerFloors.Exists(Function(x) x Is edgeCurve) = True Then levelAnSan = edgeBoundary.Level
                                    Exit For
                                End If
                            Next
                            botSteelRegion2.Add(New SteelRegion With {
                                                .Boundary = stRegion.Boundary,
                                                .Level = levelAnSan,
                                                .SteelInfor = stRegion.SteelInfor,
                                                .Thickness = thick,
                                                .PlineSan = pline_AnSan,
                                               .A = list_sl_A(1)
                                                })
                        End If
                    Next

                    'Thép Trục Đáy
                    For Each stR As SteelRegion In botSteelRegion1.OrderBy(Function(p) p.Boundary.GetCenterObject.X).ToList
                        ' Bottom bars are drawn in order of region centre X. The bar runs between
                        ' the two crossings of the region with lnBot.
                        Dim listPoi = TimGiaoCat.ToList(MatCatDam.GetIntersectionTwoEntity(stR.Boundary, lnBot, Intersect.OnBothOperands)).OrderBy(Function(p) p.X).ToList()
                        If listPoi.Count = 2 Then
                            Dim listGridLevel As New List(Of GridInfor)

                            Dim gridLine = New Line(listPoi(0), listPoi(1))

                            ' Stations along the bar: a boundary crossed at two or more points
                            ' adds all its crossings. Lower floors add them at their own Level,
                            ' other boundaries that are not holes add them at level 0, and holes
                            ' add none.
                            For Each edgeBoundary In BottomSteelplan.EdgeBoundariesAndThicknessAnhLevel
                                If BottomSteelplan.LowerFloors.Exists(Function(x) x Is edgeBoundary.Boundary) Then
                                    Dim pts = TimGiaoCat.ToList(MatCatDam.GetIntersectionTwoEntity(edgeBoundary.Boundary, gridLine, Intersect.OnBothOperands)).OrderBy(Function(p) p.X).ToList
                                    If Not pts.Count < 2 Then pts.ForEach(Sub(p) listGridLevel.Add(New GridInfor(p, edgeBoundary.Level)))
                                ElseIf Not BottomSteelplan.Holes.Exists(Function(x) x Is edgeBoundary.Boundary) Then
                                    Dim pts = TimGiaoCat.ToList(MatCatDam.GetIntersectionTwoEntity(edgeBoundary.Boundary, gridLine, Intersect.OnBothOperands)).OrderBy(Function(p) p.X).ToList
                                    If Not pts.Count < 2 Then pts.ForEach(Sub(p) listGridLevel.Add(New GridInfor(p, 0)))
                                End If
                            Next
                            ' The bar sits 25 above the slab underside at each station, at
                            ' pInsertBot.Y - threshold - level + 25.
                            Dim threshold As Double = stR.Thickness
                            Dim levelDam = stR.Level

                            listGridLevel = listGridLevel.OrderBy(Function(p) p.Position.X).ToList
                            ' The outermost grid crossings are replaced by the bar ends, and each
                            ' keeps its own level, so the bar starts and stops exactly at listPoi.
                            ' When no boundary is crossed, the bar ends are used at the region's
                            ' own level.
                            If listGridLevel.Count = 0 Then listGridLevel.AddRange({New GridInfor(listPoi(0), levelDam), New GridInfor(listPoi(1), levelDam)})
                            ' With a single station, both assignments write index 0, which ends up
                            ' at listPoi(1). The loop then draws only the start hook and no
                            ' segment.
                            listGridLevel(0) = New GridInfor(listPoi(0), listGridLevel(0).Level)
                            listGridLevel(listGridLevel.Count - 1) = New GridInfor(listPoi(1), listGridLevel(listGridLevel.Count - 1).Level)
                            'Cấu trúc cung đầu truc
                            For ig = 0 To listGridLevel.Count - 1
                                Dim pos = listGridLevel(ig).Position
                                Dim levelg = listGridLevel(ig).Level

                                ' Start hook: an arc of radius 13 centred 13 right of and 13 above
                                ' the bar's start, from π/2 to 3π/2, plus a 25-long line at bar
                                ' height +26. Example: pos.X 1000 and bar height B give the arc
                                ' from (1013,B+26) through (1000,B+13) to (1013,B), and the line
                                ' from (1013,B+26) to (1038,B+26).
                                If ig = 0 Then
                                    Dim lineHad As Entity = ConverToEntity(MatCatDam.DrawLine(acDoc, New Point3d(pos.X + 13, pInsertBot.Y - threshold - levelg + 25 + 26, 0), New Point3d(pos.X + 38, pInsertBot.Y - threshold - levelg + 25 + 26, 0), 256, LA_TC))
                                    Dim arcHad = MatCatDam.DrawArc(acDoc, New Point3d(pos.X + 13, pInsertBot.Y - threshold - levelg + 25 + 13, 0), 13, LA_TC, 256, Math.PI / 2, 3 * Math.PI / 2)
                                    lineHad.TransformBy(Matrix3d.Displacement(vBackBot))
                                    arcHad.TransformBy(Matrix3d.Displacement(vBackBot))
                                    ents.Add(arcHad)
                                    ents.Add(lineHad)
                                ElseIf ig = listGridLevel.Count - 1 Then
                                    ' End hook mirrors the start: the arc is centred 13 left of
                                    ' the end and runs from 3π/2 to π/2, and the top line runs
                                    ' from X-13 to X-38.
                                    Dim lineHad As Entity = ConverToEntity(MatCatDam.DrawLine(acDoc, New Point3d(pos.X - 13, pInsertBot.Y - threshold - levelg + 25 + 26, 0), New Point3d(pos.X - 38, pInsertBot.Y - threshold - levelg + 25 + 26, 0), 256, LA_TC))
                                    Dim arcHad = MatCatDam.DrawArc(acDoc, New Point3d(pos.X - 13, pInsertBot.Y - threshold - levelg + 25 + 13, 0), 13, LA_TC, 256, 3 * Math.PI / 2, Math.PI / 2)
                                    lineHad.TransformBy(Matrix3d.Displacement(vBackBot))
                                    arcHad.TransformBy(Matrix3d.Displacement(vBackBot))
                                    ents.Add(arcHad)
                                    ents.Add(lineHad)
                                End If
                                ' Each segment joins a station to the next at their own levels, so
                                ' a change of level gives a sloped segment. The first and last
                                ' stations are trimmed by 13 to meet the bottom of the hook arcs.
                                If ig < listGridLevel.Count - 1 Then
                                    Dim nextGridLevel = listGridLevel(ig + 1).Level
                                    Dim ent As Entity = Nothing
                                    ' With exactly two stations, one segment is trimmed at both
                                    ' ends. Example: ends at X 1000 and 5000 give a segment from
                                    ' 1013 to 4987.
                                    If listGridLevel.Count = 2 Then
                                        ent = ConverToEntity(MatCatDam.DrawLine(acDoc, New Point3d(pos.X + 13, pInsertBot.Y - threshold - levelg + 25, 0), New Point3d(listGridLevel(ig + 1).Position.X - 13, pInsertBot.Y - threshold - nextGridLevel + 25, 0), 256, LA_TC))
                                    ElseIf ig = 0 Then
                                        ent = ConverToEntity(MatCatDam.DrawLine(acDoc, New Point3d(pos.X + 13, pInsertBot.Y - threshold - levelg + 25, 0), New Point3d(listGridLevel(ig + 1).Position.X, pInsertBot.Y - threshold - nextGridLevel + 25, 0), 256, LA_TC))
                                    ElseIf ig = listGridLevel.Count - 2 Then
                                        ent = ConverToEntity(MatCatDam.DrawLine(acDoc, New Point3d(pos.X, pInsertBot.Y - threshold - levelg + 25, 0), New Point3d(listGridLevel(ig + 1).Position.X - 13, pInsertBot.Y - threshold - nextGridLevel + 25, 0), 256, LA_TC))
                                    Else
                                        ent = ConverToEntity(MatCatDam.DrawLine(acDoc, New Point3d(pos.X, pInsertBot.Y - threshold - levelg + 25, 0), New Point3d(listGridLevel(ig + 1).Position.X, pInsertBot.Y - threshold - nextGridLevel + 25, 0), 256, LA_TC))
                                    End If
                                    ent.TransformBy(Matrix3d.Displacement(vBackBot))
                                    ents.Add(ent)
                                End If
                            Next

                            ' The note sits at mid-span at bar height for the region's own level.
                            ' An odd SL1, tested within 0.1, moves it 50 to the left.
                            Dim dautruc = ConverStringToDouble(stR.SteelInfor.SL1)
                            Dim ptGhiChu = New Point3d((listPoi(0).X + listPoi(1).X) / 2, pInsertBot.Y - threshold - stR.Level + 25, 0)
                            If Not Maths.Eq((dautruc) Mod 2, 0, 0.1) Then
                                ptGhiChu = ptGhiChu.Move(-50, 0, 0)
                            End If
                            Dim ghichu = GhiChuThepBot1(acDoc, ptGhiChu, stR, height, True)
                            ghichu.ForEach(Sub(x) x.TransformBy(Matrix3d.Displacement(vBackBot)))
                            ents.Add(ghichu)
                        End If
                    Next

                    'ghi chú thép dưới
                    For Each stR As SteelRegion In botSteelRegion2

                        ' The bottom dot row uses SL1 the same way, drawing SL1+1 dots over the
                        ' span between the two crossings.
                        Dim dktruc = ConverStringToDouble(stR.SteelInfor.SL1)
                        Dim thickness = stR.Thickness
                        Dim listPoi = TimGiaoCat.ToList(MatCatDam.GetIntersectionTwoEntity(stR.Boundary, lnBot, Intersect.OnBothOperands)).OrderBy(Function(p) p.X).ToList()
                        If listPoi.Count = 2 Then
                            Dim listPolyDouColumn As New List(Of Polyline)
                            ' The spacing keeps 25 clear at each end. Example: span 2050 and SL1 4
                            ' give 2000/4 = 500, and dots at +25, +525, … +2025.
                            Dim disCot As Double = (Math.Abs(listPoi(0).X - listPoi(1).X) - 25 - 25) * 1 / dktruc
                            Dim truocKhongCach As Double = Math.Abs(listPoi(1).X - listPoi(0).X)
                            Dim dktBapcot = truocKhongCach + 1
                            ' The cover test compares the span with the Y extent of PlineSan.
                            ' Without bounds, dktBapcot is span+1, so the test fails and the dots
                            ' stay 35 above the underside.
                            If stR.PlineSan IsNot Nothing AndAlso stR.PlineSan.Bounds.HasValue Then dktBapcot = stR.PlineSan.Bounds.Value.MaxPoint.Y - stR.PlineSan.Bounds.Value.MinPoint.Y

                            'Cung đề
                            Dim disCungDe As Integer = 35
                            ' When the span reaches the boundary's extent, the dots drop to 15
                            ' above the slab underside instead of 35.
                            If truocKhongCach >= dktBapcot Then disCungDe = 15
                            ' The anchor is the middle of the gap after Ceiling(SL1/2) bars.
                            ' Example: spacing 500 and SL1 4 give +25+1000-250 = 775 past
                            ' listPoi(0), then 275 after the shift of one step for more than 3
                            ' bars.
                            Dim ptCot1 = New Point3d(listPoi(0).X + 25 + disCot * Math.Ceiling(dktruc / 2) - disCot / 2, pInsertBot.Y - thickness - stR.Level + disCungDe, 0)
                            For i As Integer = 0 To CInt(dktruc)
                                ' Math.Min caps each dot at 25 before the right end, so a rounded
                                ' count cannot push the last dot past it.
                                Dim pl1 = MatCatDam.MakeDonut(acDoc, New Point2d(Math.Min(listPoi(1).X - 25, listPoi(0).X + 25 + disCot * i), pInsertBot.Y - thickness - stR.Level + disCungDe), 0, 10)
                                pl1.TransformBy(Matrix3d.Displacement(vBackBot))
                                AddXdata(pl1, "PRC.Temp.Donut",
                                                     {"X.LD.DotBotSteels", i, "st:" & stR.SteelInfor.SH & " Buoc=" & stR.SteelInfor.Buoc}
                                               )
                                listPolyDouColumn.Add(pl1)
                            Next
                            ents.AddRange(listPolyDouColumn)
                            If dktruc > 3 Then ptCot1 = ptCot1.Move(-2 * disCot / 2, 0, 0)

                            ' Half the spacing is passed to the note helper, along with False or
                            ' True for the orientation.
                            Dim ghichu = GhiChuThepBot2(acDoc, ptCot1, stR, height, disCot / 2, True)
                            ghichu.ForEach(Sub(x) x.TransformBy(Matrix3d.Displacement(vBackBot)))
                            ents.AddRange(ghichu)
                        End If
                    Next
                Else


                    ' False branch: the same steps are mirrored, with positions along Y and levels
                    ' added to X from pInsertTop.X and pInsertBot.X.
                    Dim lnTop = TryCast(ln.Clone, Line)
                    Dim vTop = plan.Boundary.Bounds.Value.MinPoint.GetVectorTo(TopSteelplan.Boundary.Bounds.Value.MinPoint)
                    Dim vBackTop = vTop * -1

                    lnTop.TransformBy(Matrix3d.Displacement(vTop))
                    Dim pInsertTop = pInsert.TransformBy(Matrix3d.Displacement(vTop))

                    Dim topSteelRegions = GetSteelRegions(TopSteelplan, steelRegions)

                    Dim topSteelRegion1 As New List(Of SteelRegion)
                    Dim topSteelRegion2 As New List(Of SteelRegion)
                    For Each stRegion In topSteelRegions
                        ' This branch uses tolerance 10 for the top pass as well.
                        Dim edges = IntersectWithTol(lnTop, stRegion.Boundary, 10)
                        If edges.Count < 2 Then Continue For
                        Dim listPoint_DefPoints = MatCatDam.GetIntersectionEntityAndBlock(lnTop, stRegion.SteelInfor.BlockReference, "Defpoints")
                        If listPoint_DefPoints.Count = 1 Then
                            Dim levelCanDam = 0.0
                            For Each edgeBoundary In TopSteelplan.EdgeBoundariesAndThicknessAnhLevel
                                Dim randomPointInBoundary As Point3d = listPoint_DefPoints(0)
                                Dim edgeCurve = edgeBoundary.Boundary

                                ' Kiểm tra xem điểm có nằm trong boundary hay không
                                If MatCatDam.IsPointInsidePolylineRayCasting(randomPointInBoundary, TryCast(edgeCurve, Polyline)) Then
                                    If TopSteelplan.LowerFloors.Exists(Function(x) x Is edgeCurve) = True Then levelCanDam = edgeBoundary.Level
                                    Exit For
                                End If
                            Next
                            ' In this branch the corner-bar list carries no P1 or P2. The ends are
                            ' taken from the boundary's crossings instead.
                            topSteelRegion1.Add(New SteelRegion With {
                                                        .Boundary = stRegion.Boundary,
                                                        .Level = levelCanDam,
                                                        .SteelInfor = stRegion.SteelInfor
                                                        })
                        End If
                        Dim listPoint_AnSan = MatCatDam.GetIntersectionEntityAndBlock(lnTop, stRegion.SteelInfor.BlockReference, "LA.TC")
                        If listPoint_AnSan.Count = 1 Then
                            Dim list_sl_A = SplitToDouble([Rem](stRegion.SteelInfor.BlockReference.Attribute("DKT", Nothing), {"%%C", "%%c", "d"}), {"a", "A", "@"})

                            Dim pline_AnSan As Polyline = New Polyline()
                            Dim levelAnSan = 0.0
                            For Each edgeBoundary In TopSteelplan.EdgeBoundariesAndThicknessAnhLevel
                                Dim randomPointInBoundary As Point3d = listPoint_AnSan(0)
                                Dim edgeCurve = edgeBoundary.Boundary

                                ' Kiểm tra xem điểm có nằm trong boundary hay không
                                If MatCatDam.IsPointInsidePolylineRayCasting(randomPointInBoundary, TryCast(edgeCurve, Polyline)) Then
                                    pline_AnSan = TryCast(edgeCurve, Polyline)
                                    If TopSteelplan.LowerFloors.Exists(Function(x) x Is edgeCurve) = True Then levelAnSan = edgeBoundary.Level
                                    Exit For
                                End If
                            Next
                            topSteelRegion2.Add(New SteelRegion With {
                                                .Boundary = stRegion.Boundary,
                                                .Level = levelAnSan,
                                                .SteelInfor = stRegion.SteelInfor,
                                                .PlineSan = pline_AnSan,
                                               .A = list_sl_A(1)
                                                })
                        End If
                    Next

                    'Ghi chép thép góc
                    For Each stReg In topSteelRegion1
                        ' The corner bar needs exactly two crossings of the region with lnTop.
                        ' They are used in the order returned, without sorting.
                        Dim pts = MatCatDam.GetIntersectionTwoEntity(stReg.Boundary, lnTop, Intersect.OnBothOperands)
                        If pts.Count = 2 Then
                            Dim pnts = New Point2dCollection
                            ' The legs run in X from pInsertTop.X+95+Level to +25+Level. Example:
                            ' pInsertTop.X 0, Level 50, crossings at Y 100 and 2100 give
                            ' (145,100), (75,100), (75,2100), (145,2100).
                            pnts.Add(New Point2d(pInsertTop.X + 95 + stReg.Level, pts(0).Y))
                            pnts.Add(New Point2d(pInsertTop.X + 25 + stReg.Level, pts(0).Y))
                            pnts.Add(New Point2d(pInsertTop.X + 25 + stReg.Level, pts(1).Y))
                            pnts.Add(New Point2d(pInsertTop.X + 95 + stReg.Level, pts(1).Y))
                            Dim pl = MatCatDam.DrawPolyline(acDoc, pnts, LA_TC, False)
                            pl.TransformBy(Matrix3d.Displacement(vBackTop))
                            ents.Add(pl)
                            Dim dautruc = ConverStringToDouble(stReg.SteelInfor.SL1)
                            ' The note sits at mid-span on the inner leg. An odd SL1 moves it 50
                            ' down instead of left.
                            Dim ptGhiChu = New Point3d(pInsertTop.X + stReg.Level + 25, (pts(0).Y + pts(1).Y) / 2, 0)
                            If Not Maths.Eq((dautruc) Mod 2, 0, 0.1) Then
                                ptGhiChu = ptGhiChu.Move(0, -50, 0)
                            End If
                            Dim ghichu = GhiChuThepTop1(acDoc, ptGhiChu, stReg, height, False)
                            ghichu.ForEach(Sub(x) x.TransformBy(Matrix3d.Displacement(vBackTop)))
                            ents.Add(ghichu)
                        End If
                    Next


                    'Thếp trục top
                    'Line truc

                    Dim listLineTruc = MatCatDam.SelectAllLine(acDoc, LA_TRUC).
                        Where(Function(x) Not Maths.Eq(x.StartPoint.X, x.EndPoint.X, 10)).
                        OrderBy(Function(x) Math.Round(x.MidPoint.Y, 1)).ToList

                    ' Grid and concrete lines are kept when their end X values differ by more than
                    ' 10, and are ordered by rounded midpoint Y.
                    Dim listLineBeTong = MatCatDam.SelectAllLine(acDoc, LA_BT).
                        Where(Function(x) Not Maths.Eq(x.StartPoint.X, x.EndPoint.X, 10)).
                        OrderBy(Function(x) Math.Round(x.MidPoint.Y, 1)).ToList


                    ' In this branch the dot-row regions are used in list order, without the
                    ' distance ordering used in the True branch.
                    For Each stR As SteelRegion In topSteelRegion2
                        Dim dktruc = ConverStringToDouble(stR.SteelInfor.SL1)
                        Dim listPoi = TimGiaoCat.ToList(MatCatDam.GetIntersectionTwoEntity(stR.Boundary, lnTop, Intersect.OnBothOperands)).OrderBy(Function(p) p.Y).ToList()
                        If listPoi.Count = 2 Then
                            listPoi = listPoi.OrderBy(Function(p) p.Y).ToList()
                            ' Here lineDrawL is the extended segment itself, 300 past each end in
                            ' Y. lineTang and lineTang1 may therefore lie just outside the region.
                            Dim ptStart = New Point3d(listPoi(0).X, listPoi(0).Y - 300, 0)
                            Dim ptEnd = New Point3d(listPoi(1).X, listPoi(1).Y + 300, 0)

                            'Đầu trục
                            Dim listPolyDouColumn As New List(Of Polyline) ' list hình khoan thép 
                            Dim lineDrawL = New Line(ptStart, ptEnd)
                            Dim listLine_LADoc_AN As New List(Of Line)

                            Dim lineTang = listLineTruc.FirstOrDefault(Function(x) Curves.Intersects(lineDrawL, x, Intersect.OnBothOperands).Count = 1)
                            If lineTang IsNot Nothing Then listLine_LADoc_AN.Add(lineTang)

                            Dim lineTang1 = listLineTruc.FirstOrDefault(Function(x) x IsNot lineTang AndAlso Curves.Intersects(lineDrawL, x, Intersect.OnBothOperands).Count = 1)
                            If lineTang1 IsNot Nothing Then listLine_LADoc_AN.Add(lineTang1)


                            Dim lineAn1 = listLineTruc.FirstOrDefault(Function(x) x IsNot lineTang AndAlso x IsNot lineTang1 AndAlso Curves.Intersects(New Line(ptStart, ptEnd), x, Intersect.OnBothOperands).Count = 1)
                            If lineAn1 IsNot Nothing Then listLine_LADoc_AN.Insert(0, lineAn1)


                            'Đầu truc

                            If listLine_LADoc_AN.Count = 0 Then Continue For

                            For Each line_AN In listLine_LADoc_AN
                                Dim intercc = Curves.Intersects(New Line(ptStart, ptEnd), line_AN, Intersect.OnBothOperands)
                                If intercc.Count = 1 Then
                                    Dim ptCot1 = New Point3d
                                    Dim halfStep As Double = 0
                                    If lineAn1 Is Nothing Then

                                        'Hình tròn LD
                                        For i As Integer = 0 To CInt(dktruc)
                                            ' The spacing is recomputed on each pass with the same
                                            ' value: the span in Y minus 50, divided by SL1, plus
                                            ' 15/SL1 when a grid line is missing.
                                            Dim disCot As Double = (Math.Abs(listPoi(0).Y - listPoi(1).Y) - 25 - 10 - 15) * 1 / dktruc
                                            If lineTang Is Nothing OrElse lineTang1 Is Nothing Then
                                                disCot += 15 / dktruc
                                            End If
                                            Dim pl1 = New Polyline
                                            ' The side is chosen by comparing the crossing's Y
                                            ' with the region centre's Y. Dots sit at X =
                                            ' pInsertTop.X+35+Level.
                                            If intercc(0).Y < stR.Boundary.GetCenterObject.Y Then
                                                pl1 = MatCatDam.MakeDonut(acDoc, New Point2d(pInsertTop.X + 35 + stR.Level, listPoi(0).Y + 25 + disCot * i), 0, 10)
                                                AddXdata(pl1, "PRC.Temp.Donut",
                                                                   {"Y.LT.DotTopSteels.numBenTrai.MepDam", i, "st:" & stR.SteelInfor.SH & " Buoc=" & stR.SteelInfor.Buoc, "beam=" & EDs.ToXY(line_AN), "ps=" & EDs.ToXY(listPoi)}
                                                           )
                                                ptCot1 = New Point3d(pInsertTop.X + stR.Level + 35, listPoi(0).Y + 25 + disCot * Math.Floor(dktruc / 2) + disCot / 2, 0)
                                                halfStep = disCot / 2
                                            Else
                                                pl1 = MatCatDam.MakeDonut(acDoc, New Point2d(pInsertTop.X + 35 + stR.Level, listPoi(0).Y + 10 + disCot * i), 0, 10)
                                                AddXdata(pl1, "PRC.Temp.Donut",
                                                                   {"Y.LT.DotTopSteels.numBenPhai.MepDam", i, "st:" & stR.SteelInfor.SH & " Buoc=" & stR.SteelInfor.Buoc, "beam=" & EDs.ToXY(line_AN), "ps=" & EDs.ToXY(listPoi)}
                                                           )
                                                ptCot1 = New Point3d(pInsertTop.X + stR.Level + 35, listPoi(0).Y + 10 + disCot * Math.Floor(dktruc / 2) + disCot / 2, 0)
                                                halfStep = disCot / 2
                                            End If
                                            listPolyDouColumn.Add(pl1)
                                            pl1.TransformBy(Matrix3d.Displacement(vBackTop))
                                        Next
                                        ents.AddRange(listPolyDouColumn)

                                        ' Above 3 bars the anchor moves down by one full step.
                                        If dktruc > 3 Then ptCot1 = ptCot1.Move(0, -2 * halfStep, 0)
                                        Dim ghichu = GhiChuThepTop2(acDoc, ptCot1, stR, height, halfStep, False)
                                        ghichu.ForEach(Sub(x) x.TransformBy(Matrix3d.Displacement(vBackTop)))
                                        ents.AddRange(ghichu)

                                        Exit For
                                    Else
                                        Dim listPointCot As New List(Of Point3d)
                                        For Each cung In listLineBeTong
                                            Dim cungPoi = Curves.Intersects(New Line(listPoi(0), listPoi(1)), cung, Intersect.OnBothOperands)
                                            If cungPoi.Count = 1 Then listPointCot.AddRange(TimGiaoCat.ToList(cungPoi))
                                        Next
                                        ' Concrete crossings are sorted by Y to pair with the
                                        ' lower and upper ends.
                                        listPointCot = listPointCot.OrderBy(Function(p) p.Y).ToList
                                        If listPointCot.Count = 2 Then

                                            Dim d1 As Double = listPoi(0).DistanceTo(listPointCot(0))
                                            Dim d2 As Double = listPoi(1).DistanceTo(listPointCot(1))
                                            ' The same proportional split applies as in the other
                                            ' branch. Example: SL1 5, d1 200, d2 800 give
                                            ' Round(1.0) = 1 and n2 = 4.
                                            Dim n1 = Math.Round(((dktruc * d1) / (d1 + d2)))
                                            Dim n2 = dktruc - n1
                                            If n1 > 0 Then
                                            For i As Integer = 0 To CInt(n1)
                                                ' The left-part spacing is recomputed each pass. It
                                                ' is the lower length minus 35, divided by n1.
                                                Dim disCot1 = (Math.Abs(listPoi(0).Y - listPointCot(0).Y) - 25 - 10) * 1 / n1
                                                Dim plTron = MatCatDam.MakeDonut(acDoc, New Point2d(pInsertTop.X + 35 + stR.Level, listPoi(0).Y + 10 + disCot1 * i), 0, 10)
                                                listPolyDouColumn.Add(plTron)
                                                plTron.TransformBy(Matrix3d.Displacement(vBackTop))
                                                AddXdata(plTron, "PRC.Temp.Donut",
                                                             {"Y.LD.DotTopSteels.numBenTrai.DiQua2net", i, "st:" & stR.SteelInfor.SH & " Buoc=" & stR.SteelInfor.Buoc})

                                                ptCot1 = New Point3d(pInsertTop.X + stR.Level + 35, listPoi(0).Y + 10 + disCot1 * Math.Ceiling(dktruc / 2) - disCot1 / 2, 0)
                                                halfStep = disCot1 / 2
                                            Next
                                            End If

                                            If n2 > 0 Then
                                            For i As Integer = 0 To CInt(n2)
                                                ' The right part starts 25 past the upper concrete
                                                ' crossing, with spacing equal to the upper length
                                                ' minus 35, divided by n2.
                                                Dim disCot2 = (Math.Abs(listPoi(1).Y - listPointCot(1).Y) - 25 - 10) * 1 / n2
                                                Dim plTron = MatCatDam.MakeDonut(acDoc, New Point2d(pInsertTop.X + 35 + stR.Level, listPointCot(1).Y + 25 + disCot2 * i), 0, 10)
                                                listPolyDouColumn.Add(plTron)
                                                plTron.TransformBy(Matrix3d.Displacement(vBackTop))
                                                AddXdata(plTron, "PRC.Temp.Donut",
                                                         {"Y.LD.DotTopSteels.numBenPhai.DiQua2net", i, "st:" & stR.SteelInfor.SH & " Buoc=" & stR.SteelInfor.Buoc})
                                                ' This check sits inside the loop, so when the lower
                                                ' part is empty the anchor is set on each right-part
                                                ' dot.
                                                If n1 = 0 Then
                                                    ptCot1 = New Point3d(pInsertTop.X + stR.Level + 35, listPointCot(1).Y + 25 + disCot2 * Math.Ceiling(dktruc / 2) - disCot2 / 2, 0)
                                                    halfStep = disCot2 / 2
                                                End If
                                            Next
                                            End If
                                            ents.AddRange(listPolyDouColumn)
                                            ' Above 3 bars the shift here is one full spacing
                                            ' down, two half steps.
                                            If dktruc > 3 Then ptCot1 = ptCot1.Move(0, -2 * halfStep, 0)
                                            Dim ghichu = GhiChuThepTop2(acDoc, ptCot1, stR, height, halfStep, False)
                                            ghichu.ForEach(Sub(x) x.TransformBy(Matrix3d.Displacement(vBackTop)))
                                            ents.AddRange(ghichu)

                                            Exit For
                                        End If
                                    End If
                                End If
                            Next

                        End If
                    Next


                    ' The bottom pass in this branch uses the same offset logic, from
                    ' BottomSteelplan's boundary min point.
                    Dim lnBot = TryCast(ln.Clone, Line)
                    Dim vBot = plan.Boundary.Bounds.Value.MinPoint.GetVectorTo(BottomSteelplan.Boundary.Bounds.Value.MinPoint)
                    Dim vBackBot = vBot * -1

                    lnBot.TransformBy(Matrix3d.Displacement(vBot))
                    Dim pInsertBot = pInsert.TransformBy(Matrix3d.Displacement(vBot))


                    Dim bottomSteelRegions = GetSteelRegions(BottomSteelplan, steelRegions)

                    Dim botSteelRegion1 As New List(Of SteelRegion)
                    Dim botSteelRegion2 As New List(Of SteelRegion)
                    For Each stRegion In bottomSteelRegions
                        Dim edges = IntersectWithTol(lnBot, stRegion.Boundary, 10)
                        If edges.Count < 2 Then Continue For
                        Dim listPoint_DefPoints = MatCatDam.GetIntersectionEntityAndBlock(lnBot, stRegion.SteelInfor.BlockReference, "Defpoints")
                        If listPoint_DefPoints.Count = 1 Then
                            Dim levelCanDam = 0.0
                            Dim thick As Double = Plan.ChieuDaySan()
                            Dim pltkhoet As Curve = Nothing
                            For Each edgeBoundary In BottomSteelplan.EdgeBoundariesAndThicknessAnhLevel
                                Dim randomPointInBoundary As Point3d = listPoint_DefPoints(0)
                                Dim edgeCurve = edgeBoundary.Boundary

                                ' Kiểm tra xem điểm có nằm trong boundary hay không
                                If MatCatDam.IsPointInsidePolylineRayCasting(randomPointInBoundary, TryCast(edgeCurve, Polyline)) Then
                                    pltkhoet = edgeBoundary.Boundary
                                    thick = edgeBoundary.Thickness
                                    If BottomSteelplan.LowerFloors.Exists(Function(x) x Is edgeCurve) = True Then levelCanDam = edgeBoundary.Level
                                    Exit For
                                End If
                            Next
                            botSteelRegion1.Add(New SteelRegion With {
                                                        .Boundary = stRegion.Boundary,
                                                        .Level = levelCanDam,
                                                        .SteelInfor = stRegion.SteelInfor,
                                                        .Thickness = thick,
                                                        .PlineSan = pltkhoet
                                                        })
                        End If
                        Dim listPoint_AnSan = MatCatDam.GetIntersectionEntityAndBlock(lnBot, stRegion.SteelInfor.BlockReference, "LA.TC")
                        If listPoint_AnSan.Count = 1 Then
                            Dim list_sl_A = SplitToDouble([Rem](stRegion.SteelInfor.BlockReference.Attribute("DKT", Nothing), {"%%C", "%%c", "d"}), {"a", "A", "@"})

                            Dim pline_AnSan As Polyline = New Polyline()
                            Dim levelAnSan = 0.0
                            Dim thick As Double = Plan.ChieuDaySan()
                            For Each edgeBoundary In BottomSteelplan.EdgeBoundariesAndThicknessAnhLevel
                                Dim randomPointInBoundary As Point3d = listPoint_AnSan(0)
                                Dim edgeCurve = edgeBoundary.Boundary

                                ' Kiểm tra xem điểm có nằm trong boundary hay không
                                If MatCatDam.IsPointInsidePolylineRayCasting(randomPointInBoundary, TryCast(edgeCurve, Polyline)) Then
                                    thick = edgeBoundary.Thickness
                                    pline_AnSan = TryCast(edgeCurve, Polyline)
                                    If BottomSteelplan.LowerFloors.Exists(Function(x) x Is edgeCurve) = True Then levelAnSan = edgeBoundary.Level
                                    Exit For
                                End If
                            Next
                            botSteelRegion2.Add(New SteelRegion With {
                                                .Boundary = stRegion.Boundary,
                                                .Level = levelAnSan,
                                                .SteelInfor = stRegion.SteelInfor,
                                                .Thickness = thick,
                                                .PlineSan = pline_AnSan,
                                               .A = list_sl_A(1)
                                                })
                        End If
                    Next

                    'Thép Trục Đáy
                    For Each stR As SteelRegion In botSteelRegion1.OrderBy(Function(p) p.Boundary.GetCenterObject.X).ToList
                        ' Bottom bars in this branch have their ends sorted by Y, while the
                        ' regions are still taken in order of centre X.
                        Dim listPoi = TimGiaoCat.ToList(MatCatDam.GetIntersectionTwoEntity(stR.Boundary, lnBot, Intersect.OnBothOperands)).OrderBy(Function(p) p.Y).ToList()
                        If listPoi.Count = 2 Then
                            Dim listGridLevel As New List(Of GridInfor)

                            Dim gridLine = New Line(listPoi(0), listPoi(1))

                            ' Stations are collected as in the True branch. Lower-floor crossings
                            ' are sorted by Y before they are added.
                            For Each edgeBoundary In BottomSteelplan.EdgeBoundariesAndThicknessAnhLevel
                                If BottomSteelplan.LowerFloors.Exists(Function(x) x Is edgeBoundary.Boundary) Then
                                    Dim pts = TimGiaoCat.ToList(MatCatDam.GetIntersectionTwoEntity(edgeBoundary.Boundary, gridLine, Intersect.OnBothOperands)).OrderBy(Function(p) p.Y).ToList
                                    If Not pts.Count < 2 Then pts.ForEach(Sub(p) listGridLevel.Add(New GridInfor(p, edgeBoundary.Level)))
                                ElseIf Not BottomSteelplan.Holes.Exists(Function(x) x Is edgeBoundary.Boundary) Then
                                    Dim pts = TimGiaoCat.ToList(MatCatDam.GetIntersectionTwoEntity(edgeBoundary.Boundary, gridLine, Intersect.OnBothOperands)).OrderBy(Function(p) p.X).ToList
                                    If Not pts.Count < 2 Then pts.ForEach(Sub(p) listGridLevel.Add(New GridInfor(p, 0)))
                                End If
                            Next
                            ' In this branch the bar lies at X = pInsertBot.X + threshold + level
                            ' - 25.
                            Dim threshold As Double = stR.Thickness
                            Dim levelDam = stR.Level

                            ' Stations are sorted by Y before the outer two are replaced by the
                            ' bar ends.
                            listGridLevel = listGridLevel.OrderBy(Function(p) p.Position.Y).ToList
                            If listGridLevel.Count = 0 Then listGridLevel.AddRange({New GridInfor(listPoi(0), levelDam), New GridInfor(listPoi(1), levelDam)})
                            listGridLevel(0) = New GridInfor(listPoi(0), listGridLevel(0).Level)
                            listGridLevel(listGridLevel.Count - 1) = New GridInfor(listPoi(1), listGridLevel(listGridLevel.Count - 1).Level)
                            'Cấu trúc cung đầu truc
                            For ig = 0 To listGridLevel.Count - 1
                                Dim pos = listGridLevel(ig).Position
                                Dim levelg = listGridLevel(ig).Level

                                If ig = 0 Then
                                    Dim lineHad As Entity = ConverToEntity(MatCatDam.DrawLine(acDoc, New Point3d(pInsertBot.X + threshold + levelg - 25 - 26, pos.Y + 13, 0), New Point3d(pInsertBot.X + threshold + levelg - 25 - 26, pos.Y + 38, 0), 256, LA_TC))
                                    Dim arcHad = MatCatDam.DrawArc(acDoc, New Point3d(pInsertBot.X + threshold + levelg - 25 - 13, pos.Y + 13, 0), 13, LA_TC, 256, Math.PI, 2 * Math.PI)
                                    lineHad.TransformBy(Matrix3d.Displacement(vBackBot))
                                    arcHad.TransformBy(Matrix3d.Displacement(vBackBot))
                                    ents.Add(lineHad)
                                    ents.Add(arcHad)
                                ElseIf ig = listGridLevel.Count - 1 Then
                                    ' End hook mirrors the start: the arc runs from 0 to π centred
                                    ' at pos.Y-13, and the line runs from pos.Y-13 to -38.
                                    Dim lineHad As Entity = ConverToEntity(MatCatDam.DrawLine(acDoc, New Point3d(pInsertBot.X + threshold + levelg - 25 - 26, pos.Y - 13, 0), New Point3d(pInsertBot.X + threshold + levelg - 25 - 26, pos.Y - 38, 0), 256, LA_TC))
                                    Dim arcHad = MatCatDam.DrawArc(acDoc, New Point3d(pInsertBot.X + threshold + levelg - 25 - 13, pos.Y - 13, 0), 13, LA_TC, 256, 0, Math.PI)
                                    lineHad.TransformBy(Matrix3d.Displacement(vBackBot))
                                    arcHad.TransformBy(Matrix3d.Displacement(vBackBot))
                                    ents.Add(lineHad)
                                    ents.Add(arcHad)
                                End If
                                ' Segments step in Y between stations, each at its own level in X.
                                ' The same 13 trims at the first and last stations meet the hook
                                ' arcs.
                                If ig < listGridLevel.Count - 1 Then
                                    Dim nextGridLevel = listGridLevel(ig + 1).Level
                                    Dim ent As Entity = Nothing
                                    If listGridLevel.Count = 2 Then
                                        ent = ConverToEntity(MatCatDam.DrawLine(acDoc, New Point3d(pInsertBot.X + threshold + levelg - 25, pos.Y + 13, 0), New Point3d(pInsertBot.X + threshold + nextGridLevel - 25, listGridLevel(ig + 1).Position.Y - 13, 0), 256, LA_TC))
                                    ElseIf ig = 0 Then
                                        ent = ConverToEntity(MatCatDam.DrawLine(acDoc, New Point3d(pInsertBot.X + threshold + levelg - 25, pos.Y + 13, 0), New Point3d(pInsertBot.X + threshold + nextGridLevel - 25, listGridLevel(ig + 1).Position.Y, 0), 256, LA_TC))
                                    ElseIf ig = listGridLevel.Count - 2 Then
                                        ent = ConverToEntity(MatCatDam.DrawLine(acDoc, New Point3d(pInsertBot.X + threshold + levelg - 25, pos.Y, 0), New Point3d(pInsertBot.X + threshold + nextGridLevel - 25, listGridLevel(ig + 1).Position.Y - 13, 0), 256, LA_TC))
                                    Else
                                        ent = ConverToEntity(MatCatDam.DrawLine(acDoc, New Point3d(pInsertBot.X + threshold + levelg - 25, pos.Y, 0), New Point3d(pInsertBot.X + threshold + nextGridLevel - 25, listGridLevel(ig + 1).Position.Y, 0), 256, LA_TC))
                                    End If
                                    ent.TransformBy(Matrix3d.Displacement(vBackBot))
                                    ents.Add(ent)
                                End If
                            Next
                            'ghi chú thép dưới
                            Dim thepGhiChu = New Point3d(pInsertBot.X + threshold + stR.Level - 25, (listPoi(0).Y + listPoi(1).Y) / 2, 0)
                            Dim daybllh = ConverStringToDouble(stR.SteelInfor.SL1)
                            If Not Maths.Eq((daybllh) Mod 2, 0, 0.1) Then
                                thepGhiChu = thepGhiChu.Move(0, -50, 0)
                            End If
                            Dim ghichu = GhiChuThepBot1(acDoc, thepGhiChu, stR, height, False)
                            ghichu.ForEach(Sub(x) x.TransformBy(Matrix3d.Displacement(vBackBot)))
                            ents.AddRange(ghichu)
                        End If
                    Next


                    'Thếp trục ĐÁY
                    For Each stR As SteelRegion In botSteelRegion2

                        Dim dktruc = ConverStringToDouble(stR.SteelInfor.SL1)
                        Dim thickness = stR.Thickness
                        ' The bottom dot row in this branch is laid along Y between the two
                        ' crossings sorted by Y.
                        Dim listPoi = TimGiaoCat.ToList(MatCatDam.GetIntersectionTwoEntity(stR.Boundary, lnBot, Intersect.OnBothOperands)).OrderBy(Function(p) p.Y).ToList()
                        If listPoi.Count = 2 Then
                            Dim listPolyDouColumn As New List(Of Polyline)
                            Dim disCot As Double = (Math.Abs(listPoi(0).Y - listPoi(1).Y) - 25 - 25) * 1 / dktruc
                            Dim truocKhongCach As Double = Math.Abs(listPoi(1).Y - listPoi(0).Y)
                            Dim dktBapcot = truocKhongCach + 1
                            ' The cover test uses the X extent of PlineSan here, matching the
                            ' swapped axes.
                            If stR.PlineSan IsNot Nothing AndAlso stR.PlineSan.Bounds.HasValue Then dktBapcot = stR.PlineSan.Bounds.Value.MaxPoint.X - stR.PlineSan.Bounds.Value.MinPoint.X

                            'Cung đề
                            Dim disCungDe As Integer = 35
                            If truocKhongCach >= dktBapcot Then disCungDe = 15
                            ' Dots sit at X = pInsertBot.X + thickness + Level - disCungDe, so the
                            ' 35 or 15 cover is measured in negative X.
                            Dim ptCot1 = New Point3d(pInsertBot.X + thickness + stR.Level - disCungDe, listPoi(0).Y + 25 + disCot * Math.Ceiling(dktruc / 2) - disCot / 2, 0)
                            For i As Integer = 0 To CInt(dktruc)
                                Dim pl1 = MatCatDam.MakeDonut(acDoc, New Point2d(pInsertBot.X + thickness + stR.Level - disCungDe, listPoi(0).Y + 25 + disCot * i), 0, 10)
                                pl1.TransformBy(Matrix3d.Displacement(vBackBot))
                                AddXdata(pl1, "PRC.Temp.Donut",
                                                     {"Y.LD.DotBotSteels", i, "st:" & stR.SteelInfor.SH & " Buoc=" & stR.SteelInfor.Buoc}
                                               )
                                listPolyDouColumn.Add(pl1)
                                ' Each dot is added to ents inside the loop, and listPolyDouColumn
                                ' is not added afterwards.
                                ents.Add(pl1)
                            Next
                            ' Above 3 bars the anchor moves down by one full spacing.
                            If dktruc > 3 Then ptCot1 = ptCot1.Move(0, -2 * disCot / 2, 0)

                            Dim ghichu = GhiChuThepBot2(acDoc, ptCot1, stR, height, disCot / 2, False)
                            ents.Add(ghichu)
                            ghichu.ForEach(Sub(x) x.TransformBy(Matrix3d.Displacement(vBackBot)))
                        End If
                    Next
                End If

                ' Commit is reached only when both passes finish without an exception.
                tr.Commit()
            End Using
        Catch ex As System.Exception
            ' The full exception text, including its stack trace, is written to the command line.
            ' Execution then falls through to return the entities gathered so far.
            ed.WriteMessage(ex.ToString())

        End Try
        ' The caller receives the collected entities whether or not the transaction was committed.
        Return ents
    End Function

End Module
End Namespace
