' Collects dimension-based members from the drawing, merges pieces that continue each other in a
' straight line into combined members, groups identical combined members and writes a quantity
' table. TongHopMong selects tagged dimensions and builds a MongBang per valid RotatedDimension.
' It then uses JoinConnected to chain end-to-end pieces within each orientation (horizontal,
' vertical, other) and groups equal results into records scaled to metres, also relabelling the
' source dimensions. The isCount flag is the shared state: JoinConnected and the merging loop set
' it so marked pieces seed no new chain and matched records join no later group. Extent_Giang_mong
' works on a list of such records, using L*1000 against millimetre geometry; RoundPercent and Sort
' are standalone helpers.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.MongUtility
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Namespace Mat_Bang_Dam
Module TongHopMongs

    ''' <summary>
    ''' Lengthens each entry of allbeams where a non-parallel sub-member of any entry ends within 30
    ''' units of one of its ends. L is treated as metres and points as millimetres, so each
    ''' adjustment is summed in mm in Delta and converted only in the final loop. Delta is only
    ''' added to here, so it stacks on whatever value it held on entry.
    ''' </summary>
    Public Sub Extent_Giang_mong(allbeams As List(Of MongBang))
        Dim tolerance As Double = 30

        Dim countbs As List(Of MongBang) = New List(Of MongBang)

        ' Every entry and its sub-members are refreshed before any geometry is read; countbs
        ' gathers the sub-members of all entries, so a match may come from another entry's pieces.
        For Each beam In allbeams
            beam.UpdateFrom()
            For Each bm In beam.BMS

                bm.UpdateFrom()
                countbs.Add(bm)

            Next
        Next


        For Each MBR In allbeams

            ' Candidates touch MBR at an end (any of the four end pairings within tolerance) and
            ' are not parallel to it within 0.1, so collinear continuations are left alone.
            For Each MB In countbs.Where(Function(x) (Coords.Dist2d(x.P01, MBR.P01) < tolerance _
                                    OrElse Coords.Dist2d(x.P01, MBR.P02) < tolerance _
                                       OrElse Coords.Dist2d(x.P02, MBR.P01) < tolerance _
                                          OrElse Coords.Dist2d(x.P02, MBR.P02) < tolerance) _
                                             AndAlso Not x.P01.GetVectorTo(x.P02).IsParallelTo(MBR.P01.GetVectorTo(MBR.P02), New Tolerance(0.1, 0.1))).ToList

                ' p02 is the MBR end that Coords.Near picks for the candidate's midpoint, and pfar
                ' is the other end; the extension is measured from pfar.
                Dim p02 = Coords.Near(MB.P01.MidPointTo(MB.P02), MBR.P01, MBR.P02)
                Dim pfar = Coords.Far(p02, MBR.P01, MBR.P02)


                ' Both side curves of the candidate, CLeft and CRight, are intersected with MBR's
                ' line using 2*B*1000 as the tolerance (B in metres, geometry in mm); Union drops
                ' duplicate points.
                Dim intering = TimGiaoCat.IntersectWithTol(MBR.Line, MB.CLeft, 2 * MBR.B * 1000).OfType(Of Point3d).Union(TimGiaoCat.IntersectWithTol(MBR.Line, MB.CRight, 2 * MBR.B * 1000).OfType(Of Point3d)).ToList

                ' With no intersection the pair is skipped. Otherwise the intersection that Far
                ' picks from pfar becomes the new end. Example: L = 3 (3000 mm) with that point
                ' 3250 mm from pfar adds 250 to both Delta values; several candidates each add
                ' their own amount.
                If intering.Count > 0 Then
                    p02 = pfar.Far(intering)
                    MBR.Delta += p02.Dist2d(pfar) - MBR.L * 1000
                    MB.Delta += p02.Dist2d(pfar) - MBR.L * 1000
                End If
            Next
        Next




        ' Only entries of allbeams get their Delta applied; sub-member Delta values stay
        ' accumulated but are not converted here. Example: Delta 250 turns L 3 into 3.25.
        For Each MBR In allbeams
            MBR.L += MBR.Delta / 1000

        Next


    End Sub


    ''' <summary>
    ''' Convenience overload that discards the intersection solids and the point count.
    ''' </summary>
    Function TongHopMong(Optional placing As Boolean = True) As List(Of MongBang)
        Dim intersections_top As New List(Of Solid3d)
        Dim intersections_bot As New List(Of Solid3d)
        Dim slc As Integer = 0
        Return TongHopMong(intersections_top, intersections_bot, slc, placing)
    End Function

    ''' <summary>
    ''' Needs an active document. The three ByRef arguments are outputs: create3D.Draw fills the two
    ''' solid lists, and slc receives the number of distinct extension-line points. placing controls
    ''' only whether the table is inserted; the returned list is built either way.
    ''' </summary>
    Function TongHopMong(ByRef intersections_top As List(Of Solid3d), ByRef intersections_bot As List(Of Solid3d), ByRef slc As Integer, Optional placing As Boolean = True) As List(Of MongBang)
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim re As List(Of MongBang) = New List(Of MongBang)
        ' The arguments follow DXF filter codes: 0 for entity type with a '*dim*,*line' pattern,
        ' and -3 with 1001 for extended data under one of the listed application names.
        Dim ids = EDs.Select(ed, 0, "*dim*,*line", -3, 1001, String.Join(",", New String() {"MIVELIA.MBD.FOU", "MIVELIA.MBD.FOU.MIA", "MIVELIA.MBD.FOU.MIA1"}))
        If ids.Count = 0 Then
            Princ("ids=0")
            Return re
        End If

        Using doc.LockDocument
            Dim dics_top As New Dictionary(Of Solid3d, MongBang)
            Dim dics_bot As New Dictionary(Of Solid3d, MongBang)
            Try
                ' Errors from the 3D drawing step are swallowed so the tally still runs; the ByRef
                ' lists and dictionaries keep whatever was filled before a failure.
                create3D.Draw(ids, False, dics_top, intersections_top, dics_bot, intersections_bot)
            Catch ex As System.Exception
            End Try


            Dim db = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim beamsX As List(Of MongBang)
                Dim beamsY As List(Of MongBang)
                Dim beamsK As List(Of MongBang)
                Dim rds As New List(Of RotatedDimension)

                Dim allBMS As New List(Of MongBang)
                For Each id In ids
                    ' Only rotated dimensions with bounds are used; other selected entities are
                    ' skipped.
                    Dim dim1 = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)

                    If dim1 Is Nothing OrElse dim1.Bounds Is Nothing Then Continue For

                    Dim bm = MongBang.ReadFrom(dim1)
                    ' Pieces with zero or negative B or W, or with a curve of 10 units or less,
                    ' are dropped.
                    If bm.B > 0 AndAlso bm.W > 0 AndAlso Curves.Length(bm.Curve) > 10 Then
                        allBMS.Add(bm)
                        rds.Add(dim1)
                    Else
                        Continue For
                    End If

                Next

                beamsX = New List(Of MongBang)
                beamsY = New List(Of MongBang)
                beamsK = New List(Of MongBang)
                ' Ordering by rounded left edge, then bottom edge, fixes which piece seeds each
                ' combined member: the first unmarked piece in this order starts a chain.
                allBMS = allBMS.OrderBy(Function(x) Maths.Round(x.Curve.Bounds.Value.MinPoint.X, 1)).ThenBy(Function(x) x.Curve.Bounds.Value.MinPoint.Y).ToList
                Dim droped = New List(Of Point3d)

                ' droped collects extension-line points and merges any point within 2*B of one
                ' already kept; its count ends up in slc. This runs before the isCount check, so
                ' pieces already absorbed still contribute.
                For Each beam In allBMS
                    If droped.Any(Function(x) x.Dist2d(beam.RD.XLine1Point) < 2 * beam.B) Then
                    Else
                        droped.Add(beam.RD.XLine1Point)
                    End If

                    If droped.Any(Function(x) x.Dist2d(beam.RD.XLine2Point) < 2 * beam.B) Then
                    Else
                        droped.Add(beam.RD.XLine2Point)
                    End If

                    ' Pieces marked by an earlier chain do not seed a new one.
                    If beam.isCount Then Continue For
                    ' Orientation split: horizontal when end Y values agree within 3, vertical
                    ' when end X values agree within the looser 50, otherwise skewed. Each branch
                    ' joins only pieces of the same class for which Eq holds with the seed.
                    If Maths.Eq(beam.Curve.StartPoint.Y, beam.Curve.EndPoint.Y, 3) Then

                        ' The line is cloned because JoinConnected moves its end points; the
                        ' seed's own line stays unchanged.
                        Dim lineBM0 = TryCast(beam.Line.Clone(), Line)

                        JoinConnected(lineBM0, allBMS.Where(Function(x) x IsNot beam AndAlso Not x.isCount _
                                                                                               AndAlso Maths.Eq(x.P01.Y, x.P02.Y, 3) AndAlso x.Eq(beam)).ToList)

                        ' The group is every horizontal piece with both ends on the joined line
                        ' within 3. That covers the seed, the joined pieces and any other piece
                        ' lying along the line, and all of them are marked as counted.
                        Dim listMW = allBMS.Where(Function(x) Maths.Eq(x.P01.Y, x.P02.Y, 3) AndAlso Maths.Eq(TimGiaoCat.MinDist(lineBM0, x.P01), 0, 3) AndAlso Maths.Eq(TimGiaoCat.MinDist(lineBM0, x.P02), 0, 3)).ToList
                        listMW.ForEach(Sub(x) x.isCount = True)


                        ' The combined record copies sizes from the seed and orders its ends
                        ' upper-left, then lower-right. It also stores comma-joined B, W and
                        ' length lists of the group, which are later compared to find identical
                        ' combined members.
                        Dim mw As New MongBang With {
                            .Name = beam.Name,
                            .Line = lineBM0,
                            .P01 = lineBM0.StartPoint.GetUpperLeft(lineBM0.EndPoint),
                            .P02 = lineBM0.StartPoint.GetLowerRight(lineBM0.EndPoint),
                            .B = beam.B,
                            .Dx = beam.Dx,
                            .W = beam.W,
                            .BMS = listMW,
                            .Hdm = beam.Hdm,
                            .H1 = beam.H1,
                            .H2 = beam.H2,
                            .Hd = beam.Hd,
                            .BList = String.Join(",", listMW.Select(Function(x) x.B.ToString("0"))),
                            .HList = String.Join(",", listMW.Select(Function(x) x.W.ToString("0"))),
                            .LList = String.Join(",", listMW.Select(Function(x) Curves.Length(x.Curve).ToString("0")))
                        }

                        beamsX.Add(mw)

                        ' MV1 and MV2 are the first pieces outside the group that connect at P01
                        ' or P02 within their own B and are perpendicular; either may be Nothing.
                        beamsX.Last.MV1 = allBMS.FirstOrDefault(Function(x) Not listMW.Contains(x) AndAlso x.isConnectAt(beamsX.Last, beamsX.Last.P01, x.B) AndAlso x.IsPerTo(beamsX.Last))
                        beamsX.Last.MV2 = allBMS.FirstOrDefault(Function(x) Not listMW.Contains(x) AndAlso x.isConnectAt(beamsX.Last, beamsX.Last.P02, x.B) AndAlso x.IsPerTo(beamsX.Last))
                    ElseIf Maths.Eq(beam.Curve.StartPoint.X, beam.Curve.EndPoint.X, 50) Then

                        Dim lineBM0 = TryCast(beam.Line.Clone(), Line)

                        JoinConnected(lineBM0, allBMS.Where(Function(x) x IsNot beam AndAlso Not x.isCount _
                                                                                               AndAlso Maths.Eq(x.P01.X, x.P02.X, 50) AndAlso x.Eq(beam)).ToList)

                        ' Unlike the horizontal branch, membership here is not limited by
                        ' orientation; only pieces with both ends on the joined line qualify.
                        Dim listMW = allBMS.Where(Function(x) Maths.Eq(TimGiaoCat.MinDist(lineBM0, x.P01), 0, 3) AndAlso Maths.Eq(TimGiaoCat.MinDist(lineBM0, x.P02), 0, 3)).ToList
                        listMW.ForEach(Sub(x) x.isCount = True)


                        Dim mw As New MongBang With {
                            .Name = beam.Name,
                            .Line = lineBM0,
                            .P01 = lineBM0.StartPoint.GetUpperLeft(lineBM0.EndPoint),
                            .P02 = lineBM0.StartPoint.GetLowerRight(lineBM0.EndPoint),
                            .B = beam.B,
                            .Dx = beam.Dx,
                            .W = beam.W,
                            .BMS = listMW,
                            .Hdm = beam.Hdm,
                            .H1 = beam.H1,
                            .H2 = beam.H2,
                            .Hd = beam.Hd,
                            .BList = String.Join(",", listMW.Select(Function(x) x.B.ToString("0"))),
                            .HList = String.Join(",", listMW.Select(Function(x) x.W.ToString("0"))),
                            .LList = String.Join(",", listMW.Select(Function(x) Curves.Length(x.Curve).ToString("0")))
                        }

                        beamsY.Add(mw)

                        beamsY.Last.MV1 = allBMS.FirstOrDefault(Function(x) Not listMW.Contains(x) AndAlso x.isConnectAt(beamsY.Last, beamsY.Last.P01, x.B) AndAlso x.IsPerTo(beamsY.Last))
                        beamsY.Last.MV2 = allBMS.FirstOrDefault(Function(x) Not listMW.Contains(x) AndAlso x.isConnectAt(beamsY.Last, beamsY.Last.P02, x.B) AndAlso x.IsPerTo(beamsY.Last))

                    Else
                        Dim lineBM0 = TryCast(beam.Line.Clone(), Line)

                        ' Skewed candidates are those neither horizontal nor vertical within 50, a
                        ' looser test than the 3 used to classify the seed as horizontal.
                        JoinConnected(lineBM0, allBMS.Where(Function(x) x IsNot beam AndAlso Not x.isCount _
                                                                                                AndAlso Not Maths.Eq(x.P01.Y, x.P02.Y, 50) AndAlso Not Maths.Eq(x.P01.X, x.P02.X, 50) AndAlso x.Eq(beam)).ToList)

                        Dim listMW = allBMS.Where(Function(x) Maths.Eq(TimGiaoCat.MinDist(lineBM0, x.P01), 0, 3) AndAlso Maths.Eq(TimGiaoCat.MinDist(lineBM0, x.P02), 0, 3)).ToList
                        listMW.ForEach(Sub(x) x.isCount = True)


                        Dim mw As New MongBang With {
                            .Name = beam.Name,
                            .Line = lineBM0,
                            .P01 = lineBM0.StartPoint.GetUpperLeft(lineBM0.EndPoint),
                            .P02 = lineBM0.StartPoint.GetLowerRight(lineBM0.EndPoint),
                            .B = beam.B,
                            .Dx = beam.Dx,
                            .W = beam.W,
                            .BMS = listMW,
                            .Hdm = beam.Hdm,
                            .H1 = beam.H1,
                            .H2 = beam.H2,
                            .Hd = beam.Hd,
                            .BList = String.Join(",", listMW.Select(Function(x) x.B.ToString("0"))),
                            .HList = String.Join(",", listMW.Select(Function(x) x.W.ToString("0"))),
                            .LList = String.Join(",", listMW.Select(Function(x) Curves.Length(x.Curve).ToString("0")))
                        }

                        beamsK.Add(mw)

                        beamsK.Last.MV1 = allBMS.FirstOrDefault(Function(x) Not listMW.Contains(x) AndAlso x.isConnectAt(beamsK.Last, beamsK.Last.P01, x.B) AndAlso x.IsPerTo(beamsK.Last))
                        beamsK.Last.MV2 = allBMS.FirstOrDefault(Function(x) Not listMW.Contains(x) AndAlso x.isConnectAt(beamsK.Last, beamsK.Last.P02, x.B) AndAlso x.IsPerTo(beamsK.Last))
                    End If

                Next

                Dim slgs = New List(Of String)
                ' Each orientation list is ordered before grouping so table rows and generated
                ' names follow position. Horizontal records go by start Y, vertical by start X,
                ' and skewed finally by left then bottom edge; the earlier skewed ordering only
                ' feeds the printed list.
                beamsX = beamsX.OrderBy(Function(x) x.Line.StartPoint.Y).ToList
                Princ("CombineX: " & String.Join(vbLf, beamsX.Select(Function(x) x.BMS.Count & " " & EDs.ToXY(x.Line))))
                beamsY = beamsY.OrderBy(Function(x) x.Line.StartPoint.X).ToList
                Princ("CombineY: " & String.Join(vbLf, beamsY.Select(Function(x) x.BMS.Count & " " & EDs.ToXY(x.Line))))
                beamsK = beamsK.OrderBy(Function(x) x.Line.StartPoint.Y).ToList
                Princ("Combine: " & String.Join(vbLf, beamsK.Select(Function(x) x.BMS.Count & " " & EDs.ToXY(x.Line))))
                beamsK = beamsK.OrderBy(Function(x) x.Line.Bounds.Value.MinPoint.X).ThenBy(Function(x) x.Line.Bounds.Value.MinPoint.Y).ToList
                Dim count As Integer = 0
                ' Lists are processed vertical, horizontal, then skewed; count is shared, so
                ' generated names continue across all three.
                For Each gr In New List(Of List(Of MongBang)) From {beamsY, beamsX, beamsK}
                    For Each bm In gr
                        If bm.isCount Then Continue For
                        ' A match must be in the same orientation list and have equal length
                        ' within 3, the same Name and size lists, and a first piece that is Eq.
                        ' Its MV1 and MV2 must each be Nothing on both sides or Eq. If Eq holds
                        ' for a record with itself, the candidate is in its own group, so a group
                        ' of one still yields a row.
                        Dim matchgr = gr.Where(Function(x) Not x.isCount AndAlso Maths.Eq(x.Line.Length, bm.Line.Length, 3) AndAlso x.Name = bm.Name AndAlso x.BList = bm.BList AndAlso x.HList = bm.HList AndAlso x.LList = bm.LList _
                                                AndAlso x.BMS(0).Eq(bm.BMS(0)) AndAlso (bm.MV1 Is Nothing AndAlso x.MV1 Is Nothing OrElse bm.MV1 IsNot Nothing AndAlso x.MV1 IsNot Nothing AndAlso bm.MV1.Eq(x.MV1)) AndAlso (bm.MV2 Is Nothing AndAlso x.MV2 Is Nothing OrElse bm.MV2 IsNot Nothing AndAlso x.MV2 IsNot Nothing AndAlso bm.MV2.Eq(x.MV2))).ToList


                        Dim allBMS1 = matchgr.FirstOrDefault.BMS


                        Dim rd1s As New List(Of MongBang)

                        ' All matches are marked so they are not grouped again, and their pieces
                        ' are gathered for relabelling.
                        For Each bm1 In matchgr
                            bm1.isCount = True
                            rd1s.AddRange(bm1.BMS)
                        Next
                        Princ("matchgr=" & matchgr.Count & " " & allBMS1.Count)
                        ' An empty first piece list skips the row, but the matches stay marked.
                        If allBMS1.Count = 0 Then Continue For

                        Dim nameBam As String = allBMS1(0).Name

                        ' When the piece name equals the text in tbTienTo, a running number is
                        ' appended: with text X, such groups become X1, X2 and so on.
                        If nameBam = MyCommands._TaoMBWPF.tbTienTo.Text Then
                            count += 1
                            nameBam = MyCommands._TaoMBWPF.tbTienTo.Text & count.ToString("0")
                        End If
                        ' Row columns are a two-digit index, the name, the match count and the
                        ' total piece length. They are followed by B, W, Hd, H1, H2 and Hdm of the
                        ' first piece, rounded to whole units, in header order (B sits under Bd
                        ' and W under B).
                        slgs.Add((slgs.Count + 1).ToString("00") & vbTab & nameBam & vbTab & matchgr.Count & vbTab & allBMS1.Sum(Function(x) Curves.Length(x.Curve)).ToString("0") _
                                        & vbTab & allBMS1(0).B.ToString("0") & vbTab & allBMS1(0).W.ToString("0") _
                                        & vbTab & allBMS1(0).Hd.ToString("0") & vbTab & allBMS1(0).H1.ToString("0") & vbTab & allBMS1(0).H2.ToString("0") & vbTab & allBMS1(0).Hdm.ToString("0"))


                        ' Values go from mm to metres, and B, Dx, W and DWx are first rounded to
                        ' whole mm. L rounds the summed length to 0.1 mm: 2999.96 + 3000.20 =
                        ' 6000.16 gives 6000.2, so L = 6.0002. Hdm is made positive.
                        Dim bmblk = New MongBang With {
            .Name = nameBam,
            .P01 = allBMS1(0).P01,
            .P02 = allBMS1(0).P02,
            .Count = matchgr.Count,
            .B = Math.Round(allBMS1(0).B) * 0.001,
            .Dx = Math.Round(allBMS1(0).Dx) * 0.001,
            .W = Math.Round(allBMS1(0).W) * 0.001,
            .DWx = Math.Round(allBMS1(0).DWx) * 0.001,
            .BMS = allBMS1,
            .Hdm = Math.Abs(allBMS1(0).Hdm * 0.001),
            .H1 = allBMS1(0).H1 * 0.001,
            .H2 = allBMS1(0).H2 * 0.001,
            .Hd = allBMS1(0).Hd * 0.001,
            .L = Math.Round(allBMS1.Sum(Function(x) Curves.Length(x.Curve)), 1) * 0.001
        }

                        ' The record is added before the curve step, so it is returned even if
                        ' that step throws.
                        re.Add(bmblk)
                        Try
                            ' The pieces' curves are combined and the longest result is kept; its
                            ' ends replace P01 and P02.
                            bmblk.Curve = Curves.TryCombine(allBMS1.Select(Function(x) x.Curve).ToCollection).OfType(Of Curve).OrderBy(Function(x) Curves.Length(x)).LastOrDefault
                            If bmblk.Curve IsNot Nothing Then
                                bmblk.P01 = bmblk.Curve.StartPoint
                                bmblk.P02 = bmblk.Curve.EndPoint

                                ' Pieces with an extension point within the first piece's B of the
                                ' start are collected. With two or three of them, the first whose
                                ' Normal is not codirectional with this record's sets GetBT. That
                                ' value is DWx if the piece's extension points share Y within 10,
                                ' otherwise W minus DWx, in metres.
                                Dim raysBm = allBMS.Where(Function(x) x.RD.XLine1Point.Dist2d(bmblk.Curve.StartPoint) < allBMS1(0).B OrElse x.RD.XLine2Point.Dist2d(bmblk.Curve.StartPoint) < allBMS1(0).B).ToList
                                If raysBm.Count = 3 OrElse raysBm.Count = 2 Then
                                    Dim BM1 = raysBm.FirstOrDefault(Function(x) Not x.Normal.IsCodirectionalTo(bmblk.Normal, New Tolerance(0.1, 1)))
                                    If BM1 IsNot Nothing Then
                                        bmblk.GetBT = If(Maths.Eq(BM1.RD.XLine1Point.Y, BM1.RD.XLine2Point.Y, 10), BM1.DWx * 0.001, (BM1.W - BM1.DWx) * 0.001)
                                    End If
                                End If

                                ' The same is done at the end for GetBP, with the two choices
                                ' swapped. Any exception in this block leaves the remaining
                                ' curve-derived values unset.
                                raysBm = allBMS.Where(Function(x) x.RD.XLine1Point.Dist2d(bmblk.Curve.EndPoint) < allBMS1(0).B OrElse x.RD.XLine2Point.Dist2d(bmblk.Curve.EndPoint) < allBMS1(0).B).ToList
                                If raysBm.Count = 3 OrElse raysBm.Count = 2 Then
                                    Dim BM2 = raysBm.FirstOrDefault(Function(x) Not x.Normal.IsCodirectionalTo(bmblk.Normal, New Tolerance(0.1, 1)))
                                    If BM2 IsNot Nothing Then
                                        bmblk.GetBP = If(Maths.Eq(BM2.RD.XLine1Point.Y, BM2.RD.XLine2Point.Y, 10), (BM2.W - BM2.DWx) * 0.001, BM2.DWx * 0.001)
                                    End If
                                End If
                            End If
                        Catch

                        End Try
                        ' Every piece of every matched record gets the final name as its dimension
                        ' text.
                        For Each rd In rd1s
                            rd.RD.DimensionText = nameBam
                        Next

                    Next
                Next

                Dim strKQ = ""
                Dim strTable As String = String.Join(vbLf, slgs)
                ' The rows are joined by line feeds and, when placing is set, inserted as a table
                ' whose tab-separated header has one column per row field.
                If placing Then InsertTableGetPoint(strTable, "STT" & vbTab & "Tên cấu kiện" & vbTab & "Số lượng" & vbTab & "L (mm)" & vbTab & "Bd (mm)" & vbTab & "B (mm)" & vbTab & "Hd (mm)" & vbTab & "H1 (mm)" & vbTab & "H2 (mm)" & vbTab & "Hdm (mm)", "BẢNG THỐNG KÊ CẤU KIỆN", strKQ, "MIVELIA.MBMB", False)
                ' slc is set only here, so an early return leaves the caller's value unchanged.
                slc = droped.Count
                tr.Commit()
            End Using
        End Using
        Return re
    End Function
    ''' <summary>
    ''' Rounds d to the nearest multiple of step, then to dec decimals; a zero step just rounds.
    ''' Example: d 7.3 with step 2.5 gives 2.92, rounded to 3, so 7.5. Math.Round defaults to
    ''' round-half-to-even, so d 6.25 gives 2.5, rounded to 2, so 5.
    ''' </summary>
    Function RoundPercent(d As Double, [step] As Double, Optional dec As Integer = 5) As Double
        If [step] = 0 Then Return Math.Round(d, dec)
        Return Math.Round(Math.Round(d / [step]) * [step], dec)
    End Function
    ''' <summary>
    ''' Orders entities by right edge in half-width bands, then from top to bottom. An empty list
    ''' throws in Average.
    ''' </summary>
    Function Sort(mtxts As List(Of Entity)) As List(Of Entity)
        ' Bounds.Value throws for an entity without bounds. Band sizes are half the average width
        ' and half the average height.
        Dim averagestepX As Double = mtxts.Average(Function(x) x.Bounds.Value.MaxPoint.X - x.Bounds.Value.MinPoint.X)
        Dim averagestepY As Double = mtxts.Average(Function(x) x.Bounds.Value.MaxPoint.Y - x.Bounds.Value.MinPoint.Y)
        ' Example: average width 4 makes bands of 2. Right edges 8.9 and 9.1 give 4.45 and 4.55,
        ' which round to 4 and 5, so 8 and 10: different bands. Negating Y puts higher entities
        ' first within a band.
        Return mtxts.OrderBy(Function(x) RoundPercent(x.Bounds.Value.MaxPoint.X, 0.5 * averagestepX, 5)).ThenBy(Function(y) -RoundPercent(y.Bounds.Value.MinPoint.Y, 0.5 * averagestepY, 5)).ToList
    End Function

    ''' <summary>
    ''' Extends ln in place across pieces that continue it end to end, first from its end point,
    ''' then from its other end after reversing it. Every absorbed piece is marked isCount. Because
    ''' ln ends reversed, its start and end are swapped relative to the input.
    ''' </summary>
    Sub JoinConnected(ln As Line, beams As IEnumerable(Of MongBang))
        ' The length test demands a straight, non-overlapping continuation. For ln 0→3000, a piece
        ' 3000→5000 gives 3000 + 2000 = 5000, the distance to its far end, so it joins; a piece
        ' 2000→5000 gives 6000 and is rejected. This first search also needs the piece's midpoint
        ' more than a quarter of ln's length away.
        Dim mw0 = beams.FirstOrDefault(Function(m) ln <> m.Line _
                                                    AndAlso Point3dExtensions.Dist2d(Coords.MidPoint(ln), Coords.MidPoint(m.Line)) > 0.25 * ln.Length _
                                                    AndAlso IsConnectedTo(m.Line, ln.EndPoint) _
                                                    AndAlso Maths.Eq(ln.Length + m.Line.Length, ln.StartPoint.DistanceTo(Coords.Far(ln.EndPoint, m.Line.StartPoint, m.Line.EndPoint)), 1))

        While mw0 IsNot Nothing
            mw0.isCount = True

            ln.EndPoint = Coords.Far(ln.EndPoint, mw0.Line.StartPoint, mw0.Line.EndPoint)
            ' Follow-up searches exclude marked pieces, so the same piece is not picked again.
            mw0 = beams.FirstOrDefault(Function(m) Not m.isCount _
                                                    AndAlso IsConnectedTo(m.Line, ln.EndPoint) _
                                                    AndAlso Maths.Eq(ln.Length + m.Line.Length, ln.StartPoint.DistanceTo(Coords.Far(ln.EndPoint, m.Line.StartPoint, m.Line.EndPoint)), 1))


        End While
        ' Reversing swaps the ends, so the same end-point search now grows the line from its
        ' original start.
        ln.ReverseCurve()
        ' This first backward search checks neither isCount nor midpoint distance; only the loop's
        ' follow-up searches exclude marked pieces.
        mw0 = beams.FirstOrDefault(Function(m) ln <> m.Line _
                                                    AndAlso IsConnectedTo(m.Line, ln.EndPoint) _
                                                    AndAlso Maths.Eq(ln.Length + m.Line.Length, ln.StartPoint.DistanceTo(Coords.Far(ln.EndPoint, m.Line.StartPoint, m.Line.EndPoint)), 1))

        While mw0 IsNot Nothing
            mw0.isCount = True

            ln.EndPoint = Coords.Far(ln.EndPoint, mw0.Line.StartPoint, mw0.Line.EndPoint)
            mw0 = beams.FirstOrDefault(Function(m) Not m.isCount _
                                                    AndAlso IsConnectedTo(m.Line, ln.EndPoint) _
                                                    AndAlso Maths.Eq(ln.Length + m.Line.Length, ln.StartPoint.DistanceTo(Coords.Far(ln.EndPoint, m.Line.StartPoint, m.Line.EndPoint)), 1))


        End While

    End Sub
End Module
End Namespace
