' Builds a schedule of foundation beams from the rotated dimensions in the active drawing that
' carry MIVELIA.MBD.GM xdata. Each dimension is read as a GiangMong, and touching collinear pieces
' are chained by JoinConnected into runs, kept as horizontal, vertical and remaining runs. Runs
' that match on type, name, length and per-piece size signatures are grouped and named. Each group
' becomes a returned summary and an optional table row, and each member dimension's text is
' overwritten with the group name. The 3D intersection solids and the count of distinct end points
' go back through the ByRef arguments of the main overload.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Namespace Mat_Bang_Dam
Module TongHopGiangMongs

    ''' <summary>
    ''' For callers that need neither the intersection solids nor the end-point count; the local
    ''' lists and counter are discarded after the call.
    ''' </summary>
    Public Function TongHopMong(Optional placing As Boolean = True) As List(Of GiangMong)
        Dim intersections_top As New List(Of Solid3d)
        Dim intersections_bot As New List(Of Solid3d)
        Dim slc As Integer = 0
        Return TongHopMong(intersections_top, intersections_bot, slc, placing)
    End Function

    ''' <summary>
    ''' Copies section sizes and elevation from b onto gm, then reinforcement through CopyCauTao, so
    ''' a combined run takes its properties from the piece that started it; Line, Curve, BMS, Count
    ''' and isCount are left as they are.
    ''' </summary>
    Public Sub CopyGiangMong(ByRef gm As GiangMong, b As GiangMong)
        With gm
            .Name = b.Name
            .B = b.B
            .W = b.W
            .Dx = b.Dx
            .DWx = b.DWx
            .H1 = b.H1
            .H2 = b.H2
            .Hd = b.Hd
            .CaoDo = b.CaoDo
        End With
        CopyCauTao(gm, b)
    End Sub
    ''' <summary>
    ''' Copies only foundation type and reinforcement, so the group summary keeps the rounded sizes
    ''' it was built with; CaoDo is also set here, so CopyGiangMong writes it twice.
    ''' </summary>
    Public Sub CopyCauTao(ByRef gm As GiangMong, b As GiangMong)
        With gm
            .LoaiMong = b.LoaiMong
            .ThepTangCuong = b.ThepTangCuong
            .ThanhSo1D = b.ThanhSo1D
            .ThanhSo1SL = b.ThanhSo1SL
            .ThanhSo2A = b.ThanhSo2A
            .ThanhSo2D = b.ThanhSo2D
            .ThanhFaD = b.ThanhFaD
            .ThanhFaSL = b.ThanhFaSL
            .ThanhDaiA = b.ThanhDaiA
            .ThanhDaiD = b.ThanhDaiD
            .ThanhSo3D = b.ThanhSo3D
            .ThanhSo3SL = b.ThanhSo3SL
            .ThanhSo4D = b.ThanhSo4D
            .ThanhSo4SL = b.ThanhSo4SL
            .ThanhSo5D = b.ThanhSo5D
            .ThanhSo5SL = b.ThanhSo5SL
            .CaoDo = b.CaoDo
        End With
    End Sub
    Public Function TongHopMong(ByRef intersections_top As List(Of Solid3d), ByRef intersections_bot As List(Of Solid3d), ByRef slc As Integer, Optional placing As Boolean = True) As List(Of GiangMong)
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim mongs = New List(Of GiangMong)
        ' The arguments are DXF filter pairs: code 0 matches entity type names like "*dim*" or
        ' "*line", and codes -3/1001 match xdata under any of the three application names.
        Dim ids = EDs.Select(ed, 0, "*dim*,*line", -3, 1001, String.Join(",", {"MIVELIA.MBD.GM", "MIVELIA.MBD.GM.MIA", "MIVELIA.MBD.GM.MIA1"}))
        ' With nothing selected, an empty list is returned and the ByRef solids and slc keep their
        ' incoming values.
        If ids.Count = 0 Then
            Princ("ids=0")
            Return mongs
        End If
        Using doc.LockDocument
            Dim doans As New Dictionary(Of Solid3d, GiangMong)
            Dim upans As New Dictionary(Of Solid3d, GiangMong)
            Try
                ' Fills the two ByRef solid lists; any exception is ignored so the schedule is
                ' still built, and doans/upans are not used afterwards.
                createGM3D.DrawGM3d(ids, False, doans, intersections_top, upans, intersections_bot)
            Catch ex As Exception
            End Try
            Dim db = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim rds As New List(Of RotatedDimension)
                Dim gms As New List(Of GiangMong)
                For Each id In ids
                    ' Opened for write because DimensionText is rewritten later in this same
                    ' transaction.
                    Dim rd = TryCast(tr.GetObject(id, OpenMode.ForWrite), RotatedDimension)
                    If rd Is Nothing OrElse rd.Bounds Is Nothing Then Continue For
                    Dim gm = GiangMong.ReadFrom(rd)
                    ' Pieces with no width or a curve of 10 units or less are dropped, so they
                    ' join no run and count no end points.
                    If gm.B <= 0# OrElse gm.Curve.Length <= 10 Then Continue For
                    gms.Add(gm)
                    rds.Add(rd)
                Next
                Dim mgys = New List(Of GiangMong)
                Dim mpys = New List(Of GiangMong)
                Dim mgs = New List(Of GiangMong)
                ' Rounded left edge first, then bottom edge, so runs are chained starting from the
                ' lower-left pieces.
                gms = gms.OrderBy(Function(x) Math.Round(x.Curve.Bounds.Value.MinPoint.X)).ThenBy(Function(x) x.Curve.Bounds.Value.MinPoint.Y).ToList
                ' Distinct dimension end points; a point is added only if no stored point lies
                ' within 2·B, e.g. with B = 300 a point 500 away is merged and one 700 away is
                ' added.
                Dim just_found As New List(Of Point3d)
                For Each gm In gms
                    If Not just_found.Any(Function(x) Point3dExtensions.Dist2d(x, gm.RD.XLine1Point) < gm.B * 2.0) Then just_found.Add(gm.RD.XLine1Point)
                    If Not just_found.Any(Function(x) Point3dExtensions.Dist2d(x, gm.RD.XLine2Point) < gm.B * 2.0) Then just_found.Add(gm.RD.XLine2Point)
                    If gm.isCount Then
                    ElseIf Maths.Eq(gm.Curve.StartPoint.Y, gm.Curve.EndPoint.Y, 50) Then
                        gm.isCount = True
                        ' Extends a clone so gm.Line keeps the piece's own geometry.
                        Dim maybe_only_line As Line = TryCast(gm.Line.Clone, Line)
                        ' Only uncounted horizontal pieces of the same kind (Eq) may extend the
                        ' run; JoinConnected marks each one it absorbs.
                        JoinConnected(maybe_only_line, gms.Where(Function(x) Not x.isCount AndAlso Maths.Eq(x.P01.Y, x.P02.Y, 50) AndAlso x.Eq(gm)).ToList)
                        ' Has no isCount filter, so gm itself and any absorbed piece whose both
                        ' ends lie within 30 of the run are members.
                        Dim mgls2 As List(Of GiangMong) = gms.Where(Function(x) x.Eq(gm) AndAlso Maths.Eq(x.P01.Y, x.P02.Y, 50) AndAlso Maths.Eq(TimGiaoCat.MinDist(maybe_only_line, x.P01, False), 0, 30) AndAlso Maths.Eq(TimGiaoCat.MinDist(maybe_only_line, x.P02, False), 0, 30)).ToList
                        ' The comma-joined width, height and length strings act as a run signature
                        ' compared when grouping.
                        mgys.Add(New GiangMong With {.Line = maybe_only_line,
                                                     .BMS = mgls2,
                                                     .BList = String.Join(",", mgls2.Select(Function(x) x.B.ToString("0"))),
                                                     .HList = String.Join(",", mgls2.Select(Function(x) x.W.ToString("0"))),
                                                     .LList = String.Join(",", mgls2.Select(Function(x) Curves.Length(x.Curve).ToString("0")))
                                                     })
                        Dim last_gm = mgys.Last
                        CopyGiangMong(last_gm, gm)
                    ElseIf Maths.Eq(gm.Curve.StartPoint.X, gm.Curve.EndPoint.X, 50) Then
                        gm.isCount = True
                        Dim maybe_only_line As Line = TryCast(gm.Line.Clone, Line)
                        JoinConnected(maybe_only_line, gms.Where(Function(x) Not x.isCount AndAlso Maths.Eq(x.P01.X, x.P02.X, 50) AndAlso x.Eq(gm)).ToList)
                        Dim mgls2 As List(Of GiangMong) = gms.Where(Function(x) x.Eq(gm) AndAlso Maths.Eq(x.P01.X, x.P02.X, 50) AndAlso Maths.Eq(TimGiaoCat.MinDist(maybe_only_line, x.P01, False), 0, 30) AndAlso Maths.Eq(TimGiaoCat.MinDist(maybe_only_line, x.P02, False), 0, 30)).ToList
                        mpys.Add(New GiangMong With {.Line = maybe_only_line,
                                                     .BMS = mgls2,
                                                     .BList = String.Join(",", mgls2.Select(Function(x) x.B.ToString("0"))),
                                                     .HList = String.Join(",", mgls2.Select(Function(x) x.W.ToString("0"))),
                                                     .LList = String.Join(",", mgls2.Select(Function(x) Curves.Length(x.Curve).ToString("0")))
                                                     })
                        Dim last_gm = mpys.Last
                        CopyGiangMong(last_gm, gm)
                    End If
                Next

                ' Second pass takes every piece still uncounted, i.e. neither horizontal nor
                ' vertical.
                For Each gm In gms
                    ' These checks add nothing new: each point was added or matched in the first
                    ' pass, and B > 0 means it is within 2·B of a stored point.
                    If Not just_found.Any(Function(x) Point3dExtensions.Dist2d(x, gm.RD.XLine1Point) < gm.B * 2.0) Then just_found.Add(gm.RD.XLine1Point)
                    If Not just_found.Any(Function(x) Point3dExtensions.Dist2d(x, gm.RD.XLine2Point) < gm.B * 2.0) Then just_found.Add(gm.RD.XLine2Point)
                    If gm.isCount Then
                    Else
                        gm.isCount = True
                        Dim only_line As Line = TryCast(gm.Line.Clone, Line)
                        ' No direction or Eq filter here; JoinConnected's collinearity test alone
                        ' limits the run.
                        JoinConnected(only_line, gms.Where(Function(x) Not x.isCount).ToList)
                        Dim mgls2 As List(Of GiangMong) = gms.Where(Function(x) Maths.Eq(TimGiaoCat.MinDist(only_line, x.P01, False), 0, 30) AndAlso Maths.Eq(TimGiaoCat.MinDist(only_line, x.P02, False), 0, 30)).ToList
                        mgs.Add(New GiangMong With {.Line = only_line,
                                                     .BMS = mgls2,
                                                     .BList = String.Join(",", mgls2.Select(Function(x) x.B.ToString("0"))),
                                                     .HList = String.Join(",", mgls2.Select(Function(x) x.W.ToString("0"))),
                                                     .LList = String.Join(",", mgls2.Select(Function(x) Curves.Length(x.Curve).ToString("0")))
                                                     })
                        Dim last_gm = mgs.Last
                        CopyGiangMong(last_gm, gm)
                    End If
                Next
                Dim mongthongkes = New List(Of String)
                ' These orderings feed the diagnostic output and also set the order in which
                ' groups are formed and numbered.
                mgys = mgys.OrderBy(Function(x) x.Line.StartPoint.Y).ToList
                Princ("CombineX: " & String.Join(vbLf, mgys.Select(Function(x) CStr(x.BMS.Count) & " " & ToXY(x.Line))))
                mpys = mpys.OrderBy(Function(x) x.Line.StartPoint.X).ToList
                Princ("CombineY: " & String.Join(vbLf, mpys.Select(Function(x) CStr(x.BMS.Count) & " " & ToXY(x.Line))))
                mgs = mgs.OrderBy(Function(x) x.Line.StartPoint.Y).ToList
                Princ("Combine: " & String.Join(vbLf, mgs.Select(Function(x) CStr(x.BMS.Count) & " " & ToXY(x.Line))))
                mgs = mgs.OrderBy(Function(x) x.Line.Bounds.Value.MinPoint.X).ThenBy(Function(x) x.Line.Bounds.Value.MinPoint.Y).ToList
                Dim stt = 0
                ' Vertical runs are grouped first, then horizontal, then the rest; stt keeps
                ' counting across all three lists.
                For Each mpss In New List(Of List(Of GiangMong)) From {mpys, mgys, mgs}
                    For Each mg In mpss
                        If mg.isCount Then Continue For
                        ' A group needs equal kind, run length within 3, equal name and identical
                        ' width, height and length signatures; isCount now marks runs already
                        ' placed in a group.
                        Dim matchgr = mpss.Where(Function(x) Not x.isCount AndAlso x.Eq(mg) AndAlso Maths.Eq(x.Line.Length, mg.Line.Length, 3) AndAlso x.Name = mg.Name AndAlso x.BList = mg.BList AndAlso x.HList = mg.HList AndAlso x.LList = mg.LList).ToList
                        ' The first matching run's pieces represent the whole group in the row and
                        ' summary.
                        Dim bms As List(Of GiangMong) = matchgr.FirstOrDefault.BMS
                        ' gu collects the pieces of every matched run so all their dimensions can
                        ' be renamed.
                        Dim gu As New List(Of GiangMong)
                        For Each k In matchgr
                            k.isCount = True
                            gu.AddRange(k.BMS)
                        Next
                        Princ("matchgr=" & CStr(matchgr.Count) & " " & CStr(bms.Count))
                        Dim name = bms(0).Name
                        ' When the prefix window is open and a group still has the bare prefix as
                        ' its name, it is numbered, e.g. prefix "GM" for the third such group
                        ' gives "GM3".
                        If Not MyCommands._TaoGMWPF Is Nothing Then
                            If name = MyCommands._TaoGMWPF.tbTienTo.Text Then
                                stt += 1
                                name = MyCommands._TaoGMWPF.tbTienTo.Text & stt.ToString("0")
                            End If
                        End If
                        ' Tab-separated row: two-digit index, name, run count, length of one run,
                        ' B, W, an empty column, H1, H2, Hdm; B fills the "Bd" column and W the
                        ' "B" column of the header.
                        mongthongkes.Add((mongthongkes.Count + 1).ToString("00") & vbTab & name & vbTab & matchgr.Count & vbTab & bms.Sum(Function(x) Curves.Length(x.Curve)).ToString("0") & vbTab & bms(0).B.ToString("0") & vbTab & bms(0).W.ToString("0") & vbTab & vbTab & bms(0).H1.ToString("0") & vbTab & bms(0).H2.ToString("0") & vbTab & bms(0).Hdm.ToString("0"))
                        ' L is the summed piece length of one run, rounded to 0.1; Count holds how
                        ' many identical runs share the name.
                        Dim gmm = New GiangMong With {
                            .Name = name,
                            .Count = matchgr.Count,
                            .B = Math.Round(bms(0).B),
                            .Dx = Math.Round(bms(0).Dx),
                            .W = Math.Round(bms(0).W),
                            .DWx = Math.Round(bms(0).DWx),
                            .BMS = bms,
                            .H1 = bms(0).H1,
                            .H2 = bms(0).H2,
                            .Hd = bms(0).Hd,
                            .LoaiMong = bms(0).LoaiMong,
                            .L = Math.Round(bms.Sum(Function(x) Curves.Length(x.Curve)), 1)
                        }
                        CopyCauTao(gmm, bms(0))
                        mongs.Add(gmm)

                        Try
                            ' Joins the pieces' curves within 0.01 and keeps the longest result;
                            ' if combining fails, the summary stays in mongs without a curve.
                            gmm.Curve = bms.Select(Function(x) x.Curve).ToCollection.TryCombine(False, 0.01).OfType(Of Curve).OrderBy(Function(x) Curves.Length(x)).LastOrDefault
                            If gmm.Curve IsNot Nothing Then
                                gmm.P01 = gmm.Curve.StartPoint
                                gmm.P02 = gmm.Curve.EndPoint
                                ' Pieces with an extension-line point within B of the run's start;
                                ' only two or three of these are treated as a joint.
                                Dim matchgu = gms.Where(Function(x) Point3dExtensions.Dist2d(x.RD.XLine1Point, gmm.Curve.StartPoint) < bms(0).B OrElse Point3dExtensions.Dist2d(x.RD.XLine2Point, gmm.Curve.StartPoint) < bms(0).B).ToList
                                If matchgu.Count = 3 OrElse matchgu.Count = 2 Then
                                    Dim mgtr = matchgu.FirstOrDefault(Function(x) Not x.Normal.IsCodirectionalTo(gmm.Normal, New Tolerance(0.1, 1)))
                                    ' The crossing piece is the one whose normal is not
                                    ' codirectional with the run's; with Dx = 100 and B = 300 this
                                    ' gives 0.1 when its extension points share a Y, else 0.2.
                                    If mgtr IsNot Nothing Then gmm.GetBT = If(Maths.Eq(mgtr.RD.XLine1Point.Y, mgtr.RD.XLine2Point.Y, 10), mgtr.Dx * 0.001, (mgtr.B - mgtr.Dx) * 0.001)
                                End If
                                matchgu = gms.Where(Function(x) Point3dExtensions.Dist2d(x.RD.XLine1Point, gmm.Curve.EndPoint) < bms(0).B OrElse Point3dExtensions.Dist2d(x.RD.XLine2Point, gmm.Curve.EndPoint) < bms(0).B).ToList
                                If matchgu.Count = 3 OrElse matchgu.Count = 2 Then
                                    Dim mgtp = matchgu.FirstOrDefault(Function(x) Not x.Normal.IsCodirectionalTo(gmm.Normal, New Tolerance(0.1, 1)))
                                    ' The end uses the opposite choice, so the same crossing piece
                                    ' gives 0.2 when its extension points share a Y, else 0.1.
                                    If mgtp IsNot Nothing Then gmm.GetBP = If(Maths.Eq(mgtp.RD.XLine1Point.Y, mgtp.RD.XLine2Point.Y, 10), (mgtp.B - mgtp.Dx) * 0.001, mgtp.Dx * 0.001)
                                End If
                            End If
                        Catch

                        End Try
                        ' Renames the dimension of every piece in the group, including pieces of
                        ' matched runs other than the first.
                        For Each gmp In gu
                            gmp.RD.DimensionText = name
                        Next
                    Next
                Next
                Dim title = ""

                Dim vs = String.Join(vbLf, mongthongkes)

                ' Header columns line up one-to-one with the tab-separated rows built above.
                If placing Then InsertTableGetPoint(vs, "STT" & vbTab & "Tên cấu kiện" & vbTab & "Số lượng" & vbTab & "L (mm)" & vbTab & "Bd (mm)" & vbTab & "B (mm)" & vbTab & vbTab & "H1 (mm)" & vbTab & "H2 (mm)" & vbTab & "Hdm (mm)", "BẢNG THỐNG KÊ CẤU KIỆN", title, "MIVELIA.MBMB")
                ' Reports the number of distinct end points gathered in just_found.
                slc = just_found.Count
                ' Commits even when placing is False, so the renamed dimension texts are kept
                ' either way.
                tr.Commit()
            End Using
        End Using
        Return mongs
    End Function

    ''' <summary>
    ''' Orders entities by right edge and then top to bottom, passing half the average width or
    ''' height to RoundPercent so nearby values fall together; an empty list throws because Average
    ''' has no elements.
    ''' </summary>
    Public Function Sort(mtxts As List(Of Entity)) As List(Of Entity)
        Dim aver_h_text = Aggregate x In mtxts Into Average(x.Bounds.Value.MaxPoint.Y - x.Bounds.Value.MinPoint.Y)
        Dim aver_w_text = Aggregate x In mtxts Into Average(x.Bounds.Value.MaxPoint.X - x.Bounds.Value.MinPoint.X)
        Return mtxts.OrderBy(Function(x) RoundPercent(x.Bounds.Value.MaxPoint.X, 0.5 * aver_w_text)).ThenBy(Function(x) -RoundPercent(x.Bounds.Value.MinPoint.Y, 0.5 * aver_h_text)).ToList
    End Function

    ''' <summary>
    ''' Grows ln in place over collinear beams: a candidate must be uncounted, touch ln's end, and
    ''' make the combined length equal the distance from ln's start to the endpoint Coords.Far
    ''' picks. E.g. ln (0,0)-(1000,0) with (1000,0)-(2500,0) gives 1000+1500 = 2500, so it joins,
    ''' while (1000,0)-(1000,800) gives 1800 against about 1281 and is rejected.
    ''' </summary>
    Public Sub JoinConnected(ln As Line, beams As IEnumerable(Of GiangMong))
        Dim a = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso Curves.IsConnectedTo(x.Line, ln.EndPoint) AndAlso Maths.Eq(ln.Length + x.Line.Length, ln.StartPoint.DistanceTo(Coords.Far(ln.EndPoint, x.Line.StartPoint, x.Line.EndPoint))))
        While Not a Is Nothing
            a.isCount = True
            ln.EndPoint = Coords.Far(ln.EndPoint, a.Line.StartPoint, a.Line.EndPoint)
            a = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso Curves.IsConnectedTo(x.Line, ln.EndPoint) AndAlso Maths.Eq(ln.Length + x.Line.Length, ln.StartPoint.DistanceTo(Coords.Far(ln.EndPoint, x.Line.StartPoint, x.Line.EndPoint))))
        End While
        ' Reversing turns the start into the end so the same search grows the other side; ln comes
        ' back in reversed direction.
        ln.ReverseCurve()
        a = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso Curves.IsConnectedTo(x.Line, ln.EndPoint) AndAlso Maths.Eq(ln.Length + x.Line.Length, ln.StartPoint.DistanceTo(Coords.Far(ln.EndPoint, x.Line.StartPoint, x.Line.EndPoint))))
        While Not a Is Nothing
            a.isCount = True
            ln.EndPoint = Coords.Far(ln.EndPoint, a.Line.StartPoint, a.Line.EndPoint)
            a = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso Curves.IsConnectedTo(x.Line, ln.EndPoint) AndAlso Maths.Eq(ln.Length + x.Line.Length, ln.StartPoint.DistanceTo(Coords.Far(ln.EndPoint, x.Line.StartPoint, x.Line.EndPoint))))
        End While
    End Sub
End Module
End Namespace
