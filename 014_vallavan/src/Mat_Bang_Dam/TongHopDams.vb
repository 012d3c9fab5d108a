' Builds a beam schedule from tagged rotated dimensions in the active drawing and writes the
' results back to the drawing. Each dimension becomes a beam segment. Segments with the same name
' that meet end to end along one horizontal, vertical or slanted line are merged into a run, and
' runs with the same length and segment sizes are counted together. Each distinct run gets one
' block of table rows and a label, which is written into every matching dimension's text. The
' command then inserts the rows as a table and restyles slab-edge lines inside the dimensions'
' area. The isCount flag on each BeamInfor is shared by the merging, JoinConnected and the
' counting, so a flagged item is never used to start or extend another run or group.
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Mat_bang_dam
Module TongHopDams
    ''' <summary>
    ''' Tổng hợp các dầm, lọc bớt dầm trùng
    ''' </summary>
    Public Sub TongHopDam()
        Try
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim editor As Editor = doc.Editor
            ' Only dimensions with extended data under MIVELIA.MBD.BEA are taken. An empty
            ' selection ends before any table is inserted.
            Dim ids = editor.Select(0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA")
            If ids.Count = 0 Then
                EDs.Princ("ids=0", "")
                Return
            End If
            ' Filled ByRef by the overload with the bounds of every dimension it reads, including
            ' ones later rejected as too small.
            Dim ext = New Extents3d()
            Dim rows As New List(Of String)
            TongHopDam(ids, rows, New FloorSumary, ext)

            Dim kq = ""
            Dim str = String.Join(vbLf, rows)
            ' Rows are tab-separated to fill the six header columns. Continuation rows leave the
            ' number, name and count columns empty.
            JigTables.InsertTableGetPoint(str, "STT" & vbTab & "Tên cấu kiện" & vbTab & "Số lượng" & vbTab & "L (mm)" & vbTab & "B (mm)" & vbTab & "H (mm)", "BẢNG THỐNG KÊ CẤU KIỆN", kq, "MIVELIA.MBD", False, 3)
            ' The offset extents of all dimensions set the crossing window for every selection
            ' made in DoiLineStyle.
            ext = ext.GetOffset(1000)
            DoiLineStyle(ext)
        Catch ex As Exception
            EDs.Princ(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns one BeamInfor per distinct run, with Name set to the final label and Count set to
    ''' the number of identical runs. Table rows are appended to rows.
    ''' </summary>
    Public Function TongHopDam(ids As List(Of ObjectId), ByRef rows As List(Of String), fls As FloorSumary, ByRef e3d As Extents3d) As List(Of BeamInfor)
        Dim result = New List(Of BeamInfor)
        Using locker = DOC.LockDocument
            Dim db = DOC.Database
            Using ts = db.TransactionManager.StartTransaction
                Dim Dimes = New List(Of RotatedDimension)
                Dim beamsAll = New List(Of BeamInfor)
                For Each id1 In ids
                    ' Opened for write because the same transaction later rewrites the text of
                    ' these dimensions.
                    Dim d = TryCast(ts.GetObject(id1, OpenMode.ForWrite), RotatedDimension)
                    If d Is Nothing OrElse Not d.Bounds.HasValue Then Continue For
                    e3d.AddExtents(d.Bounds.Value)
                    Dim b = BeamInfor.ReadFrom(d)
                    ' A dimension with zero B or H, or a curve of 10 units or less, is dropped
                    ' here, but its bounds were already added to e3d.
                    If b.B > 0 AndAlso b.H > 0 AndAlso b.Curve.Length > 10 Then
                        beamsAll.Add(b)
                        Dimes.Add(d)
                    End If
                Next

                Dim beamsX = New List(Of BeamInfor) ''Nhóm có cùng thay đổi theo X
                Dim beamsY = New List(Of BeamInfor) ''Nhóm có cùng thay đổi theo Y
                Dim beamsX_Y = New List(Of BeamInfor) ''Nhóm thay đổi theo XY


                ' Sorting by rounded lower-left corner makes each run start from its leftmost,
                ' then lowest, segment. Rounding to 0.1 keeps float noise from splitting ties.
                beamsAll = beamsAll.OrderBy(Function(x) (Maths.Round(x.Curve.Bounds.Value.MinPoint.X, 1))).ThenBy(Function(x) (Maths.Round(x.Curve.Bounds.Value.MinPoint.Y, 1))).ToList
                ' Segments are merged only within one name group, so differently named beams never
                ' join.
                For Each bg In beamsAll.GroupBy(Function(x) (x.Name))
                    For Each bm In bg
                        If bm.isCount Then Continue For
                        ' Orientation uses tolerance 3, while the candidate and member filters
                        ' below use 0.1. A segment whose ends differ in Y by 2 can start a
                        ' horizontal run but is never taken into another segment's run.
                        If Maths.Eq(bm.Curve.StartPoint.Y, bm.Curve.EndPoint.Y, 3) Then
                            bm.isCount = True

                            ''Đây là các b có chung mức y
                            Dim lineX = TryCast(bm.Line.Clone, Line)
                            ' The query is lazy and is materialised by ToList at the call, after
                            ' bm is flagged, so bm itself is excluded from the candidates.
                            Dim bgX = From x In bg Where Not x.isCount AndAlso Maths.Eq(x.P01.Y, x.P02.Y, 0.1)
                            ' Extends lineX in place in both directions and flags every segment
                            ' joined to it.
                            JoinConnected(lineX, bgX.ToList)
                            Dim ptUp = lineX.StartPoint.GetUpperLeft(lineX.EndPoint)
                            Dim ptDown = lineX.StartPoint.GetLowerRight(lineX.EndPoint)
                            ' Members are every same-name horizontal segment with both ends within
                            ' 3 of the joined line, including bm and already-flagged ones. They
                            ' are ordered from the run's upper-left end.
                            Dim bds = (From x In bg Where Maths.Eq(x.P01.Y, x.P02.Y, 0.1) AndAlso Maths.Eq(TimGiaoCat.MinDist(lineX, x.P01, False), 0, 3) AndAlso Maths.Eq(TimGiaoCat.MinDist(lineX, x.P02, False), 0, 3) Order By Point3dExtensions.Dist2d(x.P01.MidPointTo(x.P02, 0.5), ptUp)).ToList
                            ' BList, HList and LList are the run's signature for matching
                            ' identical runs. Values are rounded to whole units, so segments 3000
                            ' and 4500.4 long give LList "3000,4500".
                            beamsX.Add(New BeamInfor() With {.Name = bg.Key, .Line = lineX, .B = bm.B, .H = bm.H, .BMS = bds, .BList = String.Join(",", bds.Select(Function(x) (x.B.ToString("0")))), .HList = String.Join(",", bds.Select(Function(x) (x.H.ToString("0")))), .LList = String.Join(",", bds.Select(Function(x) (x.Curve.Length.ToString("0"))))})
                        ElseIf Maths.Eq(bm.Curve.StartPoint.X, bm.Curve.EndPoint.X, 3) Then
                            bm.isCount = True
                            Dim lineY = TryCast(bm.Line.Clone, Line)
                            ' Same steps as the horizontal case, with X in place of Y.
                            Dim bgY = From x In bg Where Not x.isCount AndAlso Maths.Eq(x.P01.X, x.P02.X, 0.1)
                            JoinConnected(lineY, bgY.ToList)
                            Dim ptUp = lineY.StartPoint.GetUpperLeft(lineY.EndPoint)
                            Dim ptDown = lineY.StartPoint.GetLowerRight(lineY.EndPoint)
                            Dim bds = (From x In bg Where Maths.Eq(x.P01.X, x.P02.X, 0.1) AndAlso Maths.Eq(TimGiaoCat.MinDist(lineY, x.P01, False), 0, 3) AndAlso Maths.Eq(TimGiaoCat.MinDist(lineY, x.P02, False), 0, 3) Order By Point3dExtensions.Dist2d(x.P01.MidPointTo(x.P02, 0.5), ptUp)).ToList
                            beamsY.Add(New BeamInfor() With {.Name = bg.Key, .Line = lineY, .B = bm.B, .H = bm.H, .BMS = bds, .BList = String.Join(",", bds.Select(Function(x) (x.B.ToString("0")))), .HList = String.Join(",", bds.Select(Function(x) (x.H.ToString("0")))), .LList = String.Join(",", bds.Select(Function(x) (x.Curve.Length.ToString("0"))))})
                        Else
                            bm.isCount = True
                            Dim lineX_Y = TryCast(bm.Line.Clone, Line)
                            ' Slanted candidates are those that are neither horizontal nor
                            ' vertical. JoinConnected's length test still admits only pieces
                            ' continuing straight along the line.
                            Dim bgX_Y = From x In bg Where Not x.isCount AndAlso Not Maths.Eq(x.P01.Y, x.P02.Y, 0.1) AndAlso Not Maths.Eq(x.P01.X, x.P02.X, 0.1)
                            JoinConnected(lineX_Y, bgX_Y.ToList)

                            Dim ptUp = lineX_Y.StartPoint.GetUpperLeft(lineX_Y.EndPoint)
                            Dim ptDown = lineX_Y.StartPoint.GetLowerRight(lineX_Y.EndPoint)
                            Dim bds = (From x In bg Where Not Maths.Eq(x.P01.Y, x.P02.Y, 0.1) AndAlso Not Maths.Eq(x.P01.X, x.P02.X, 0.1) AndAlso Maths.Eq(TimGiaoCat.MinDist(lineX_Y, x.P01, False), 0, 3) AndAlso Maths.Eq(TimGiaoCat.MinDist(lineX_Y, x.P02, False), 0, 3) Order By Point3dExtensions.Dist2d(x.P01.MidPointTo(x.P02, 0.5), ptUp)).ToList

                            beamsX_Y.Add(New BeamInfor() With {.Name = bg.Key, .Line = lineX_Y, .B = bm.B, .H = bm.H, .BMS = bds, .BList = String.Join(",", bds.Select(Function(x) (x.B.ToString("0")))), .HList = String.Join(",", bds.Select(Function(x) (x.H.ToString("0")))), .LList = String.Join(",", bds.Select(Function(x) (x.Curve.Length.ToString("0"))))})
                        End If
                    Next
                Next

                ' These three sorts only set the order of the printed lists.
                beamsX = beamsX.OrderBy(Function(x) (x.Line.StartPoint.Y)).ToList
                EDs.Princ("CombineX: " + String.Join(vbLf, beamsX.Select(Function(x) (x.BMS.Count & " " & x.Line.ToXY))), "")
                beamsY = beamsY.OrderBy(Function(x) (x.Line.StartPoint.X)).ToList
                EDs.Princ("CombineY: " + String.Join(vbLf, beamsY.Select(Function(x) (x.BMS.Count & " " & x.Line.ToXY))), "")
                beamsX_Y = beamsX_Y.OrderBy(Function(x) (x.Line.StartPoint.Y)).ToList
                EDs.Princ("Combine: " + String.Join(vbLf, beamsX_Y.Select(Function(x) (x.BMS.Count & " " & x.Line.ToXY))), "")

                ' This ordering, not the one printed above, fixes the numbering order of slanted
                ' runs.
                beamsX_Y = beamsX_Y.OrderBy(Function(x) (x.Line.Bounds.Value.MinPoint.X)).ThenBy(Function(x) (x.Line.Bounds.Value.MinPoint.Y)).ToList
                Dim count As Integer = 0
                Dim num As Integer = 0

                ' Vertical runs are numbered first, then horizontal, then slanted. num and count
                ' carry across all three lists.
                For Each beams In {beamsY, beamsX, beamsX_Y}
                    For Each beam In beams
                        ' A merged run is flagged once it has joined an earlier run's identical
                        ' group.
                        If beam.isCount Then Continue For
                        ''Đây lả chưa được đánh dấu tính
                        Dim beamgrs = (From x In beams Where Not x.isCount AndAlso Maths.Eq(x.Line.Length, beam.Line.Length, 3) AndAlso x.Name = beam.Name AndAlso x.BList = beam.BList AndAlso x.HList = beam.HList AndAlso x.LList = beam.LList).ToList

                        'Tìm nhóm các dầm có dài =beam.L và chưa đươc tính, mang từ nhóm bên san qua
                        Dim matchb = DocMatBangDam.Clone(beamgrs.FirstOrDefault)
                        ' Only the first run's members describe the row block. The others add to
                        ' the count.
                        Dim matchgr = beamgrs.FirstOrDefault.BMS

                        Dim addgr = New List(Of BeamInfor)
                        For Each b In beamgrs
                            ' Members of every identical run are collected so that all of their
                            ' dimensions get the shared label.
                            b.isCount = True : ListExtensions.Add(addgr, b.BMS)
                        Next


                        ' Items are ordered by the distance of each member's midpoint from
                        ' matchb.P01.
                        matchb.Items = (From x In matchgr Order By Point3dExtensions.Dist2d(x.P01.MidPointTo(x.P02, 0.5), matchb.P01)).ToList

                        EDs.Princ("matchgr=" & beamgrs.Count & " " & matchgr.Count, "")
                        ' A counter is appended only when the name equals the prefix text,
                        ' ignoring case and spaces. With prefix "D", three runs named "d" become
                        ' "d1", "d2" and "d3". Other names stay as they are and do not advance
                        ' count.
                        Dim sTen As String = If(beam.Name.ToUpper.Trim() = MyCommands.taodamwpf.tbTienTo.Text.ToUpper.Trim(), beam.Name & Interlocked.Increment(count).ToString("0"), beam.Name)
                        Dim i = 0
                        For Each b In matchgr
                            ' Increment runs first: on the first pass i becomes 1 and i - 1 is 0,
                            ' so Min is 0. On the second pass Min(2, 1) is 1. Only the first
                            ' member gets the number, name and count. "00" turns 1 into "01".
                            If Math.Min(Interlocked.Increment(i), i - 1) = 0 Then
                                rows.Add(Interlocked.Increment(num).ToString("00") & vbTab & sTen & vbTab & beamgrs.Count & vbTab & b.Curve.Length.ToString("0") & vbTab & b.B.ToString("0") & vbTab & b.H.ToString("0"))
                            Else
                                rows.Add(vbTab & vbTab & vbTab & b.Curve.Length.ToString("0") & vbTab & b.B.ToString("0") & vbTab & b.H.ToString("0"))
                            End If
                        Next

                        For Each ddim In addgr
                            ' Each dimension's text becomes the label followed by GetBxH("-").
                            ddim.RD.DimensionText = sTen & ddim.GetBxH("-")
                        Next

                        ''Tổng hợp vào sau cùng
                        matchb.Name = sTen
                        matchb.Count = beamgrs.Count
                        result.Add(matchb)

                        ''Tim xem matchgr thuoc goi dam nao? Tong hop goi dam xong
                        TongHopGoiDams.TimGoiDam(matchb, beamsAll)

                        ''Tính lại phạm vi các dầm của goi dam cho ko bị đè
                        matchb.Items = mdTinhGoiDam.TinhGoiDam(matchb.Items, matchb, fls.Boundaries)
                    Next
                Next

                ' An exception before this leaves the transaction uncommitted, so no dimension
                ' text changes. The caller's Catch then ends the command and prints the message.
                ts.Commit()
            End Using
        End Using
        Return result
    End Function

    Sub JoinConnected(ln As Line, beams As IEnumerable(Of BeamInfor))
        ' A candidate must touch ln's end point and continue it without overlap: ln's length plus
        ' its length must equal, within 0.01, the distance from ln's start to the candidate's far
        ' end. With ln from (0,0) to (100,0), the piece (100,0)-(250,0) gives 250 = 100 + 150 and
        ' is joined. The piece (100,0)-(50,0) gives 50 and is rejected.
        Dim bm = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso x.Line.IsConnectedTo(ln.EndPoint, 0.000001) AndAlso Maths.Eq(ln.Length + x.Line.Length, ln.StartPoint.DistanceTo(Coords.Far(ln.EndPoint, x.Line.StartPoint, x.Line.EndPoint)), 0.01))
        Do While bm IsNot Nothing
            bm.isCount = True
            ln.EndPoint = Coords.Far(ln.EndPoint, bm.Line.StartPoint, bm.Line.EndPoint)
            bm = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso x.Line.IsConnectedTo(ln.EndPoint, 0.000001) AndAlso Maths.Eq(ln.Length + x.Line.Length, ln.StartPoint.DistanceTo(Coords.Far(ln.EndPoint, x.Line.StartPoint, x.Line.EndPoint)), 0.01))

        Loop
        ' Reversing lets the second loop extend the original start side. ln is left reversed
        ' relative to how it came in.
        ln.ReverseCurve()
        bm = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso x.Line.IsConnectedTo(ln.EndPoint, 0.000001) AndAlso Maths.Eq(ln.Length + x.Line.Length, ln.StartPoint.DistanceTo(Coords.Far(ln.EndPoint, x.Line.StartPoint, x.Line.EndPoint)), 0.01))
        Do While bm IsNot Nothing
            bm.isCount = True
            ln.EndPoint = Coords.Far(ln.EndPoint, bm.Line.StartPoint, bm.Line.EndPoint)
            bm = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso x.Line.IsConnectedTo(ln.EndPoint, 0.000001) AndAlso Maths.Eq(ln.Length + x.Line.Length, ln.StartPoint.DistanceTo(Coords.Far(ln.EndPoint, x.Line.StartPoint, x.Line.EndPoint)), 0.01))

        Loop
    End Sub
    ''' <summary>
    ''' Finds the outer outline formed by LA.BT lines in the window. Lines lying along that plan's
    ''' boundary or holes, or carrying LT or ST data, get Continuous. All other candidates get
    ''' HIDDEN.
    ''' </summary>
    Sub DoiLineStyle(e3d As Extents3d)
        Dim ed = Curs.Editor
        Dim idLT = ed.SelectCrossingPolygon(e3d, 0, "*LINE", -3, 1001, "MIVELIA.MBD.LT")
        Dim idST = ed.SelectCrossingPolygon(e3d, 0, "*LINE", -3, 1001, "MIVELIA.MBD.ST")
        Dim idLine = ed.SelectCrossingPolygon(e3d, 0, "*LINE", 8, "LA.BT")
        Dim idGri = ed.SelectCrossingPolygon(e3d, 0, "*LINE", -3, 1001, "MIVELIA.MBD.GRI")

        Dim cvL As Curve = Nothing ''Line norlazo ngoai
        Using locker = ed.Document.LockDocument()
            Dim oldCs As New DBObjectCollection
            Using ts = Curs.Start(Nothing)
                Dim olds = New List(Of Curve)
                Dim ms = TryCast(ts.GetObject(Curs.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                For Each id1 In idLine
                    Dim c = TryCast(ts.GetObject(id1, OpenMode.ForWrite), Curve)
                    ' Only LA.BT curves without LT data are candidates. Clones feed region
                    ' building so the originals are not consumed.
                    If c IsNot Nothing AndAlso c.Bounds.HasValue AndAlso c.Layer.Any("LA.BT") AndAlso c.GetXDataForApplication("MIVELIA.MBD.LT") Is Nothing Then
                        oldCs.Add(TryCast(c.Clone, Curve))
                        olds.Add(c)
                    End If
                Next

                If oldCs.Count > 0 Then

                    Dim idRGs = New List(Of Region)
                    ''Loc ra cac region của line norlazo ngoai
                    Try
                        ' If region creation throws, the list stays empty and no linetype is
                        ' changed.
                        idRGs = DBObjectCollections.ToList(Of Region)(DBObjectCollections.ToList(Region.CreateFromCurves(oldCs)), Nothing)
                    Catch

                    End Try

                    ' At least two regions are required. The one with the largest area is taken as
                    ' the outline.
                    If idRGs.Count > 1 Then
                        idRGs = (From x In idRGs Order By x.Area).ToList
                        Dim idRG = idRGs.LastOrDefault
                        Dim cs = Curves.TryCombine(Curves.Explode(idRG), False) ''Không đóng lại

                        cvL = TryCast(cs(0), Curve)
                        ''Xoa
                        If cs.Count > 0 AndAlso cvL IsNot Nothing Then
                            ' The outline is added to the database because GetPlans works on
                            ' ObjectIds. It is erased again before commit.
                            cvL.ToDatabase(ts, ms)

                            Dim plns = PlanExtensions.GetPlans(ed, cvL.ObjectId.ConvertToList, idLT, idST, idLine, idGri)
                            If plns.Any Then
                                Dim pl = plns.FirstOrDefault
                                ' The highlight clears at the next command.
                                pl.Boundary.ConvertToList.Markup(MarkupOverrides.MarkupHow.Highlight, MarkupOverrides.ClearWhen.AnyCommand)
                                For Each c In olds
                                    ' A curve counts as lying on a boundary when its two ends are
                                    ' equally distant from it within 0.1 and its midpoint is
                                    ' within 1 of it.
                                    If Maths.Eq(TimGiaoCat.MinDist(c.StartPoint, pl.Boundary, False), TimGiaoCat.MinDist(c.EndPoint, pl.Boundary, False), 0.1) AndAlso TimGiaoCat.MinDist(c.MidPoint, pl.Boundary, False) < 1 OrElse pl.Holes.Any(Function(x) Maths.Eq(TimGiaoCat.MinDist(c.StartPoint, x, False), TimGiaoCat.MinDist(c.EndPoint, x, False), 0.1) AndAlso TimGiaoCat.MinDist(c.MidPoint, x, False) < 1) OrElse c.GetXDataForApplication("MIVELIA.MBD.LT") IsNot Nothing OrElse c.GetXDataForApplication("MIVELIA.MBD.ST") IsNot Nothing Then
                                        c.SetLinetype("Continuous")
                                    Else
                                        c.SetLinetype("HIDDEN")
                                        ' Hidden lines also get linetype scale 50 so the dashes
                                        ' show at drawing scale.
                                        c.LinetypeScale = 50
                                    End If
                                Next
                            End If
                            cvL.Erase(True)
                        End If
                    End If
                End If
                ts.Commit()
            End Using
        End Using
    End Sub
End Module
End Namespace
