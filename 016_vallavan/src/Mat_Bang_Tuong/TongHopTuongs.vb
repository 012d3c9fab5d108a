' Collects wall, column and item-segment data from tagged entities in the active AutoCAD drawing
' and, for walls, builds a labelled schedule. Entities come from the caller's ids or from a
' selection filtered by XData application name, and they are read inside a transaction.
' TongHopTuong splits tagged wall lines at their crossings with BreakInSetAndKeeps and maps each
' fragment back to its source wall. It then uses JoinConnected to merge collinear pieces into runs
' and groups identical runs per prefix. Finally it writes names into matching or newly made
' dimensions and can insert a summary table. The isCount flag is shared state: JoinConnected and
' the loops set it to claim pieces and then runs.
Imports sx.Converters
Imports sxcad.App
Imports vallavan.Mat_Bang_Dam
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports vallavan.Mat_Bang_Dam.WallInforExtensions
Imports Autodesk.AutoCAD.GraphicsInterface
Namespace Mat_Bang_Tuong
Module TongHopTuongs
    ''' <summary>
    ''' Stamps the seed wall's name, prefix, B, H, Left and Bottom onto gm, so a merged run or group
    ''' carries the attributes of the piece that started it.
    ''' </summary>
    Sub CopyWallInfor(ByRef gm As WallInfor, ByVal b As WallInfor)
        With gm
            .Name = b.Name
            .Prefix = b.Prefix
            .B = b.B
            .H = b.H
            .Left = b.Left
            .Bottom = b.Bottom
        End With
        CopyCauTao(gm, b)
    End Sub

    Sub CopyCauTao(ByRef gm As WallInfor, ByVal b As WallInfor)
        With gm

        End With
    End Sub
    ''' <summary>
    ''' Returns walls read from rotated dimensions only. Lines passed by the filter fail the TryCast
    ''' and are skipped. The all flag picks a whole-drawing scan over a user selection, and an empty
    ''' result prints a message and returns an empty list.
    ''' </summary>
    Function TongHopTuongSimple(all As Boolean) As List(Of WallInfor)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim walls As New List(Of WallInfor)
        ' The numbers follow DXF group codes: 0 pairs with the type pattern, and -3/1001 pair with
        ' the comma-joined XData application names.
        Dim dims = If(all, Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*dim*,*line", -3, 1001, String.Join(",", {"vallaVan.MBT.BEA", "vallaVan.MBT.BEA.MIA"})), Mat_Bang_Dam.EDs.Select(ed, 0, "*dim*,*line", -3, 1001, String.Join(",", {"vallaVan.MBT.BEA", "vallaVan.MBT.BEA.MIA"})))
        If dims.Count = 0 Then EDs.Princ("ids=0", "") : Return walls
        '
        Using doc.LockDocument()
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                For Each id As ObjectId In dims
                    ' Erased objects are not opened, but objects on locked layers are forced open.
                    Dim [dim] As RotatedDimension = TryCast(trans.GetObject(id, OpenMode.ForWrite, False, True), RotatedDimension)

                    If [dim] Is Nothing OrElse [dim].Bounds Is Nothing Then
                        Continue For
                    Else
                        Dim wall = WallInfor.ReadFrom([dim])
                        ' Keeps only walls with positive B and H and a curve longer than 10
                        ' drawing units, which drops stubs.
                        If wall.B > 0 AndAlso wall.H > 0 AndAlso Length(wall.Curve) > 10 Then
                            walls.Add(wall)
                        End If
                    End If
                Next
                trans.Commit()
            End Using
        End Using
        Return walls
    End Function
    ''' <summary>
    ''' Uses the caller's ids when given, otherwise selects polylines tagged "MIVELIA.IXSATOR.COL".
    ''' Each tagged curve becomes a ColumnInfor located at its curve's middle centre.
    ''' </summary>
    Function TongHopCotSimple(all As Boolean,
                              Optional ids As List(Of ObjectId) = Nothing) As List(Of ColumnInfor)
        Dim ed As Editor = Curs.Editor
        '
        If ids Is Nothing Then ids = If(all, Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*POLYLINE", -3, 1001, "MIVELIA.IXSATOR.COL"), Mat_Bang_Dam.EDs.Select(ed, 0, "*POLYLINE", -3, 1001, "MIVELIA.IXSATOR.COL"))
        If ids.Count = 0 Then Return New List(Of ColumnInfor)
        '
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim clss As New List(Of List(Of String))
        Dim clms As New List(Of ColumnInfor)
        Using Curs.Document.LockDocument
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                '
                For Each _id As ObjectId In ids
                    Dim cur As Curve = TryCast(trans.GetObject(_id, OpenMode.ForRead), Curve)
                    '
                    If cur Is Nothing OrElse cur.GetXDataForApplication("MIVELIA.IXSATOR.COL") Is Nothing Then Continue For
                    Dim clm As New ColumnInfor(cur)
                    ' Clone gives a copy that is not in the database, so the column geometry stays
                    ' usable after the transaction closes.
                    clm.Curve = clm.Curve.Clone
                    clm.Location = clm.Curve.MiddleCenter
                    clms.Add(clm)
                Next
                trans.Commit()
            End Using
        End Using
        Return clms
    End Function
    ''' <summary>
    ''' Reads item segments from tagged block references and curves into a flat list. Layer and
    ''' outside-wall items whose curve explodes into several pieces come out as one entry per piece.
    ''' </summary>
    Function TongHopItemsegmentSimple(all As Boolean,
                              Optional ids As List(Of ObjectId) = Nothing) As List(Of ItemSegment)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim wts As New List(Of ItemSegment)
        If ids Is Nothing Then ids = If(all, Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*Insert,*LINE", -3, 1001, String.Join(",", {"sxCAD.ItemSegment"})), Mat_Bang_Dam.EDs.Select(ed, 0, "*Insert,*LINE", -3, 1001, String.Join(",", {"sxCAD.ItemSegment"})))
        If ids.Count = 0 Then EDs.Princ("ids=0", "") : Return wts
        '
        Dim db As Database = doc.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            '
            For Each _id As ObjectId In ids
                Dim en As Entity = TryCast(trans.GetObject(_id, OpenMode.ForRead), Entity)
                If en Is Nothing OrElse en.Bounds Is Nothing OrElse en.GetXDataForApplication("sxCAD.ItemSegment") Is Nothing Then
                    Continue For
                Else
                    Dim wt = ItemSegment.ReadFrom(en)
                    ' An item is dropped only when both B and H are non-positive; one positive
                    ' dimension is enough to keep it.
                    If wt.B <= 0 AndAlso wt.H <= 0 Then Continue For
                    Dim bre = TryCast(en, BlockReference)
                    '
                    If bre IsNot Nothing Then
                        ' For a block, P01 is the insertion point and P02 is the point B along the
                        ' block's local X axis, mapped through the block transform into world
                        ' coordinates.
                        wt.P01 = bre.Position
                        wt.P02 = New Point3d().Polar(0, wt.B).TransformBy(bre.BlockTransform)
                    Else
                        Dim cur = TryCast(en, Curve)
                        ' Beam and Melronia curves keep the points ReadFrom gave them.
                        If cur IsNot Nothing AndAlso wt.ItemSegmentType <> ItemSegmentType.Beam AndAlso wt.ItemSegmentType <> ItemSegmentType.Melronia Then
                            ' For other curves the two endpoints are reordered through
                            ' GetUpperLeft/GetLowerRight. This makes P01/P02 independent of the
                            ' direction the curve was drawn.
                            wt.P01 = cur.StartPoint.GetUpperLeft(cur.EndPoint)
                            wt.P02 = cur.StartPoint.GetLowerRight(cur.EndPoint)
                        End If
                    End If
                    ' Doors, windows and layers get B recomputed as the plan distance P01–P02 and
                    ' an elevation rectangle spanning E to E+H. For example, P01 (0,0), B 900, E 0
                    ' and H 2100 give extents (0,0)-(900,2100).
                    If wt.ItemSegmentType = ItemSegmentType.Door OrElse wt.ItemSegmentType = ItemSegmentType.Window OrElse wt.ItemSegmentType = ItemSegmentType.Layer Then
                        wt.B = wt.P01.Dist2d(wt.P02)
                        wt.Rectangle = New Rectangle(Curves.FromExtents(wt.P01.Move(0, wt.E, 0), wt.P01.Move(wt.B, wt.E + wt.H, 0)))
                    End If
                    ' When the exploded curve has more than one piece, each piece becomes its own
                    ' clone. Every clone keeps the source ObjectId, takes its own endpoints, B and
                    ' rectangle, and the combined item itself is not added. A single piece falls
                    ' through and the item is added unchanged.
                    If wt.ItemSegmentType = ItemSegmentType.Layer OrElse wt.ItemSegmentType = ItemSegmentType.OutsideWall Then
                        Dim cs = wt.Curve.Explode()
                        If cs.Count > 1 Then
                            For Each c As Curve In cs
                                Dim wt00 = CloneObjects.CloneObj(wt)
                                wt00.ObjectId = _id
                                wt00.Curve = c
                                wt00.P01 = c.StartPoint.GetUpperLeft(c.EndPoint)
                                wt00.P02 = c.StartPoint.GetLowerRight(c.EndPoint)
                                wt00.B = wt00.P01.Dist2d(wt00.P02)
                                wt00.Rectangle = New Rectangle(Curves.FromExtents(wt00.P01.Move(0, wt00.E, 0), wt00.P01.Move(wt00.B, wt00.E + wt00.H, 0)))
                                wts.Add(wt00)
                            Next
                            Continue For
                        End If
                    End If
                    wts.Add(wt)
                End If
            Next
            trans.Commit()
        End Using
        '
        Return wts
    End Function
    ''' <summary>
    ''' Builds the wall schedule from the caller's ids: dimensions are read directly and tagged
    ''' lines are split into fragments. It merges collinear pieces into runs, groups runs that match
    ''' in length, name and B/H/L lists, and labels every piece's dimension. It returns one summary
    ''' WallInfor per group.
    ''' </summary>
    Function TongHopTuong(ids As List(Of ObjectId), Optional placing As Boolean = True) As List(Of WallInfor)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim walls As New List(Of WallInfor)
        ' Every dimension in the drawing is collected, independent of ids, so existing dimensions
        ' can be matched to wall pieces later.
        Dim dims As List(Of ObjectId) = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*DIMENSION*")
        If ids.Count = 0 Then EDs.Princ("ids=0", "") : Return walls
        '
        Using doc.LockDocument()
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim rds As New List(Of RotatedDimension)
                Dim wallsRD As New List(Of WallInfor)
                Dim wallsLN As New List(Of WallInfor)
                Dim lnCurs As New List(Of Curve)
                Dim dics As New Dictionary(Of Curve, WallInfor)
                For Each id As ObjectId In dims
                    Dim rd As RotatedDimension = TryCast(trans.GetObject(id, OpenMode.ForWrite, False, True), RotatedDimension)
                    ' Only rotated dimensions measuring more than 1 are candidates for
                    ' relabelling.
                    If rd IsNot Nothing AndAlso rd.Measurement > 1 Then rds.Add(rd)
                Next
                Dim walls00 As New List(Of WallInfor)
                Dim walls01 As New List(Of WallInfor)
                For Each id As ObjectId In ids
                    Dim en As Entity = TryCast(trans.GetObject(id, OpenMode.ForWrite, False, True), Entity)
                    If en Is Nothing OrElse en.Bounds Is Nothing Then
                        Continue For
                    Else
                        Dim [dim] As RotatedDimension = TryCast(en, RotatedDimension)
                        If [dim] IsNot Nothing Then
                            If [dim] Is Nothing OrElse [dim].Measurement < 1 Then Continue For
                            Dim wall = WallInfor.ReadFrom([dim])
                            If wall.B > 0 AndAlso wall.H > 0 AndAlso Length(wall.Curve) > 10 Then
                                wallsRD.Add(wall)
                            End If
                            Continue For
                        End If
                        Dim ln = TryCast(en, Curve)
                        ' Lines must carry "vallaVan.MBT.BEA" XData, and walls with B or H under
                        ' 0.001 are ignored.
                        If ln Is Nothing OrElse ln.GetXDataForApplication("vallaVan.MBT.BEA") Is Nothing Then Continue For
                        Dim wallLN = WallInfor.ReadFrom(ln)
                        If wallLN.B < 0.001 OrElse wallLN.H < 0.001 Then Continue For

                        Dim cs = ln.Explode().ToList(Of Curve)(Nothing)
                        For Each c As Curve In cs
                            ' The minimum piece length is B itself when B exceeds 10, otherwise
                            ' 1000×B. For example, both B=200 and B=0.2 drop pieces shorter than
                            ' 200.
                            If Length(c) < If(wallLN.B > 10, wallLN.B, 1000 * wallLN.B) Then Continue For
                            lnCurs.Add(c)
                            Dim wall01 = wallLN.Clone()
                            wall01.UpdateFrom(c.StartPoint, c.EndPoint)
                            wallsLN.Add(wall01)
                            ' The dictionary lets BreakInSetAndKeeps find each piece's B. A piece
                            ' that is already a key would make Add throw.
                            dics.Add(c, wall01)
                        Next
                    End If
                Next
                ' Breaks every kept piece at its crossings with the others within tolerance 3,
                ' producing new curves that are not in the database.
                Dim eles = BreakInSetAndKeeps(lnCurs, dics, 3)
                Dim wallsLN02 As New List(Of WallInfor)
                For Each cur In eles
                    If Length(cur) < 10 Then Continue For

                    ' Each fragment of at least 10 inherits the data of the first line wall whose
                    ' curve lies within 1 of both of its endpoints. Fragments with no such parent
                    ' are discarded, and only these fragments, not the unbroken pieces, join the
                    ' dimension walls.
                    Dim wall = wallsLN.FirstOrDefault(Function(x) TimGiaoCat.MinDist(cur.StartPoint, x.Curve, False) < 1 AndAlso TimGiaoCat.MinDist(cur.EndPoint, x.Curve, False) < 1)
                    If wall Is Nothing Then Continue For

                    lnCurs.Add(cur)
                    Dim wall01 = wall.Clone()
                    wall01.UpdateFrom(cur.StartPoint, cur.EndPoint)
                    wallsLN02.Add(wall01)
                Next
                wallsRD.AddRange(wallsLN02)
                Dim dTol As Double = 3
                For Each wall In wallsRD
                    If Maths.Eq(wall.P01.Y, wall.P02.Y, 30) Then
                        walls00.Add(wall)
                    Else
                        walls01.Add(wall)
                    End If
                Next
                walls00 = New List(Of WallInfor)
                Dim walls01X As New List(Of WallInfor)
                walls01 = New List(Of WallInfor)
                '
                Dim wallsRDNEW = wallsRD.OrderBy(Function(x) Maths.Round(x.Curve.Bounds.Value.MinPoint.X, 1))
                wallsRD = wallsRDNEW.ThenBy(Function(x) x.Curve.Bounds.Value.MinPoint.Y).ToList
                '
                Dim lsPrefix As New List(Of String)
                For Each wall00 In wallsRD
                    ' An empty prefix is replaced by the default wall prefix before distinct
                    ' prefixes are collected for grouping.
                    If String.IsNullOrEmpty(wall00.Prefix) Then wall00.Prefix = GroupAndNameExts.GetPrefix(ItemSegmentType.Wall)
                    If Not lsPrefix.Any(Function(x) mdl_MongDonNew.Eq(x, wall00.Prefix)) Then lsPrefix.Add(wall00.Prefix)
                Next

                For Each wall As WallInfor In wallsRD

                    ' First pass: only pieces not yet claimed by a run can seed one, and pieces
                    ' with nearly equal Y (horizontal) or X (vertical) within 30 are handled here.
                    If wall.isCount Then Continue For
                    If Maths.Eq(wall.Curve.StartPoint.Y, wall.Curve.EndPoint.Y, 30) Then
                        Dim beamX As Line
                        wall.isCount = True
                        beamX = TryCast(wall.Line.Clone, Line)
                        ' Extends the cloned seed line over unclaimed horizontal pieces with the
                        ' same prefix and name, marking each absorbed piece.
                        JoinConnected(beamX, wallsRD.Where(Function(x) Not x.isCount AndAlso mdl_MongDonNew.Eq(x.Prefix, wall.Prefix) AndAlso mdl_MongDonNew.Eq(x.Name, wall.Name) AndAlso Maths.Eq(x.P01.Y, x.P02.Y, 30)).ToList())
                        ' Collects every horizontal piece with both ends within 3 of the run line,
                        ' including pieces claimed by earlier runs. Their B, H and lengths, with
                        ' RealLength used when above 1, become comma lists that identify the run.
                        Dim bmx = wallsRD.Where(Function(b) Maths.Eq(b.P01.Y, b.P02.Y, 30) AndAlso Maths.Eq(TimGiaoCat.MinDist(beamX, b.P01, False), 0, 3) AndAlso Maths.Eq(TimGiaoCat.MinDist(beamX, b.P02, False), 0, 3)).ToList()
                        walls00.Add(New WallInfor() With {
                        .Line = beamX,
                        .BMS = bmx,
                        .BList = String.Join(",", bmx.Select(Function(x) x.B.ToString("0"))),
                        .HList = String.Join(",", bmx.Select(Function(x) x.H.ToString("0"))),
                        .LList = String.Join(",", bmx.Select(Function(x) If(x.RealLength > 1, x.RealLength, Length(x.Curve)).ToString("0")))
                        })
                        CopyWallInfor(walls00.Last, wall)
                    ElseIf Maths.Eq(wall.Curve.StartPoint.X, wall.Curve.EndPoint.X, 30) Then
                        Dim beamY As Line
                        wall.isCount = True
                        beamY = TryCast(wall.Line.Clone, Line)
                        JoinConnected(beamY, wallsRD.Where(Function(x) Not x.isCount AndAlso mdl_MongDonNew.Eq(x.Prefix, wall.Prefix) AndAlso mdl_MongDonNew.Eq(x.Name, wall.Name) AndAlso Maths.Eq(x.P01.X, x.P02.X, 30)).ToList())
                        Dim bmy = wallsRD.Where(Function(b) Maths.Eq(b.P01.X, b.P02.X, 30) AndAlso Maths.Eq(TimGiaoCat.MinDist(beamY, b.P01, False), 0, 3) AndAlso Maths.Eq(TimGiaoCat.MinDist(beamY, b.P02, False), 0, 3)).ToList()
                        walls01X.Add(New WallInfor() With {
                        .Line = beamY,
                        .BMS = bmy,
                        .BList = String.Join(",", bmy.Select(Function(x) x.B.ToString("0"))),
                        .HList = String.Join(",", bmy.Select(Function(x) x.H.ToString("0"))),
                        .LList = String.Join(",", bmy.Select(Function(x) If(x.RealLength > 1, x.RealLength, Length(x.Curve)).ToString("0")))
                        })
                        CopyWallInfor(walls01X.Last, wall)
                    End If
                Next
                ' Second pass: pieces still unclaimed are neither horizontal nor vertical, and the
                ' run filters exclude both axis-aligned directions.
                For Each wall In wallsRD
                    Dim lnxy As Line
                    If wall.isCount Then Continue For
                    wall.isCount = True
                    lnxy = TryCast(wall.Line.Clone, Line)
                    JoinConnected(lnxy, wallsRD.Where(Function(x) Not x.isCount AndAlso mdl_MongDonNew.Eq(x.Prefix, wall.Prefix) AndAlso mdl_MongDonNew.Eq(x.Name, wall.Name) AndAlso Not Maths.Eq(x.P01.Y, x.P02.Y, 30) AndAlso Not Maths.Eq(x.P01.X, x.P02.X, 30)).ToList())
                    Dim xys = wallsRD.Where(Function(b) Not Maths.Eq(b.P01.Y, b.P02.Y, 30) AndAlso Not Maths.Eq(b.P01.X, b.P02.X, 30) AndAlso Maths.Eq(TimGiaoCat.MinDist(lnxy, b.P01, False), 0, 3) AndAlso Maths.Eq(TimGiaoCat.MinDist(lnxy, b.P02, False), 0, 3)).ToList()
                    walls01.Add(New WallInfor() With {
                     .Line = lnxy,
                     .BMS = xys,
                     .BList = String.Join(",", xys.Select(Function(x) x.B.ToString("0"))),
                     .HList = String.Join(",", xys.Select(Function(x) x.H.ToString("0"))),
                     .LList = String.Join(",", xys.Select(Function(x) If(x.RealLength > 1, x.RealLength, Length(x.Curve)).ToString("0")))
                     })
                    CopyWallInfor(walls01.Last, wall)
                Next
                Dim datas As New List(Of String)
                walls00 = walls00.OrderBy(Function(x) x.Line.StartPoint.Y).ToList()
                ' Prints each run's piece count and line coordinates to the command line for
                ' checking.
                EDs.Princ("CombineX: " & String.Join(vbLf, walls00.Select(Function(x) x.BMS.Count & " " & x.Line.ToXY)), "")
                walls01X = walls01X.OrderBy(Function(x) x.Line.StartPoint.X).ToList()
                EDs.Princ("CombineY: " & String.Join(vbLf, walls01X.Select(Function(x) x.BMS.Count & " " & x.Line.ToXY)), "")
                walls01 = walls01.OrderBy(Function(x) x.Line.StartPoint.Y).ToList()
                EDs.Princ("Combine: " & String.Join(vbLf, walls01.Select(Function(x) x.BMS.Count & " " & x.Line.ToXY)), "")
                ' Oblique runs are re-sorted by minimum X, then minimum Y, replacing the Y order
                ' used for the printout.
                walls01 = walls01.OrderBy(Function(x) x.Line.Bounds.Value.MinPoint.X).ThenBy(Function(x) x.Line.Bounds.Value.MinPoint.Y).ToList()
                ' Within each prefix, runs are visited vertical first, then horizontal, then
                ' oblique. isCount now marks runs already grouped, and the name counter restarts
                ' for every prefix.
                For Each prefix In lsPrefix
                    Dim count As Integer = 0
                    For Each walls_i In New List(Of List(Of WallInfor)) From {walls01X, walls00, walls01}

                        For Each wall00 In walls_i
                            If wall00.isCount OrElse Not mdl_MongDonNew.Eq(wall00.Prefix, prefix) Then Continue For
                            ' A run always matches itself while unmarked. Others join its group
                            ' when they have the same prefix and name, length within 3, and
                            ' identical B, H and L list strings.
                            Dim wallsX = walls_i.Where(Function(x) Not x.isCount AndAlso Maths.Eq(x.Line.Length, wall00.Line.Length, 3) AndAlso x.Name = wall00.Name AndAlso mdl_MongDonNew.Eq(x.Prefix, wall00.Prefix) AndAlso x.BList = wall00.BList AndAlso x.HList = wall00.HList AndAlso x.LList = wall00.LList).ToList()
                            Dim bms = If(wallsX.FirstOrDefault()?.BMS, New List(Of WallInfor))
                            ' A group with no pieces is reported and skipped; its runs stay
                            ' unmarked.
                            If bms Is Nothing OrElse bms.Count = 0 Then
                                EDs.Princ("⚠ Bỏ qua nhóm tường rỗng (BMS=0) — kiểm tra đoạn tường xiên/trùng điểm/XData lỗi.", "")
                                Continue For
                            End If
                            Dim gr As New List(Of WallInfor)
                            For Each x In wallsX
                                x.isCount = True
                                gr.AddRange(x.BMS)
                            Next
                            EDs.Princ("matchgr=" & wallsX.Count & " " & bms.Count, "")
                            Dim name = bms(0).Name
                            ' An empty name, or a name equal to the prefix, is replaced by an
                            ' automatic name. For example, the third such group under prefix "W"
                            ' becomes "W3".
                            If String.IsNullOrEmpty(name) OrElse name = bms(0).Prefix Then
                                count += 1
                                name = bms(0).Prefix & count.ToString("0")
                            End If
                            ' Table row fields are a two-digit index, name, number of identical
                            ' runs, total piece length of one run, and B and H, separated by tabs.
                            ' An example row is "01 W1 2 5400 200 3000".
                            datas.Add((datas.Count + 1).ToString("00") & vbTab &
                                      name & vbTab &
                                      wallsX.Count & vbTab &
                                      bms.Sum(Function(x) Length(x.Curve)).ToString("0") & vbTab &
                                      bms(0).B.ToString("0") & vbTab &
                                      bms(0).H.ToString("0"))
                            ' Summary values are rounded and scaled by 0.001, so B 200 becomes
                            ' 0.2. L is the rounded total piece length scaled the same way.
                            Dim wall = New WallInfor() With {
                                .Name = name,
                                .Prefix = bms(0).Prefix,
                                .Count = wallsX.Count,
                                .B = Math.Round(bms(0).B) * 0.001,
                                .Dx = Math.Round(Mat_Bang_Dam.Maths.CDouble(bms(0).Dx, 0)) * 0.001,
                                .H = Math.Round(bms(0).H) * 0.001,
                                .BMS = bms,
                                .Items = wallsX,
                                .L = Math.Round(bms.Sum(Function(x) Length(x.Curve)), 1) * 0.001
                            }
                            CopyCauTao(wall, bms(0))
                            walls.Add(wall)

                            Dim iNo As Integer = 0
                            For Each wallX In wallsX
                                iNo += 1

                                For Each item In wallX.BMS

                                    If item.Curve Is Nothing Then item.Curve = New Line(item.P01, item.P02)
                                    ' Runs are numbered inside a group, so two identical runs
                                    ' label their pieces "W1.1" and "W1.2", while a single run
                                    ' keeps "W1".
                                    Dim name01 = If(wallsX.Count > 1, name & "." & iNo.ToString(), name)
                                    ' Pieces read from a dimension relabel that dimension
                                    ' directly. Dimtad 4 places the text below the dimension line.
                                    If item.RD IsNot Nothing Then
                                        item.RD.DimensionText = name01
                                        item.RD.Dimtad = 4
                                        Continue For
                                    End If
                                    ' And binds tighter than OrElse, so the dimension-line
                                    ' distance test applies only to the reversed-point match. A
                                    ' forward match needs only both extension points within 10.
                                    Dim rd = rds.FirstOrDefault(Function(x) x.XLine1Point.Dist2d(item.P01) < 10 AndAlso x.XLine2Point.Dist2d(item.P02) < 10 OrElse x.XLine1Point.Dist2d(item.P02) < 10 AndAlso x.XLine2Point.Dist2d(item.P01) < 10 AndAlso TimGiaoCat.MinDist(x.DimLinePoint, item.Curve, False) < 10)
                                    If rd Is Nothing Then
                                        ' With no matching dimension, a new one 150 from the piece
                                        ' is made on the wall layer and added through this
                                        ' transaction.
                                        rd = GenerateRD(item.Curve, name01, ItemSegment.Layers(ItemSegmentType.Wall), 150.0)
                                        rd.ToDatabase(trans, Nothing, -1)
                                    End If
                                    If rd IsNot Nothing Then
                                        rd.Dimtad = 4
                                        rd.DimensionText = name01
                                    End If
                                Next
                            Next

                        Next
                    Next
                Next
                Dim nameF As String = ""
                Dim dataF = String.Join(vbLf, datas)
                ' The table is inserted only when placing is true, with its point picked while the
                ' transaction is still open.
                If placing Then Mat_Bang_Dam.JigTables.InsertTableGetPoint(dataF, "STT" &
                                    vbTab & "Tên cấu kiện" &
                                    vbTab & "Số lượng" &
                                    vbTab & "L (mm)" &
                                    vbTab & "B (mm)" &
                                    vbTab & "H (mm)", "BẢNG THỐNG KÊ CẤU KIỆN", nameF, "sxCAD.MBT", False, 3, Nothing)
                ' Commit persists the relabelled and newly created dimensions.
                trans.Commit()
            End Using
        End Using
        Return walls
    End Function

    ' Các hàm tiện ích cần thiết
    Function BreakInSetAndKeeps(ByVal dbs As List(Of Curve), ByVal dics As Dictionary(Of Curve, WallInfor), Optional tol As Double = 0.001) As List(Of Curve)
        Dim allCurves01 As New List(Of Curve)
        For Each cur In dbs
            Dim pts = Curves.IntersectWith(cur, dbs, Intersect.OnBothOperands, tol)
            If pts.Count = 0 Then
                allCurves01.Add(cur.Clone)
            Else
                Dim brks = cur.BreakByPoints(pts)
                If brks.Count = 0 Then
                    allCurves01.Add(cur.Clone)
                Else
                    For Each cc In cur.BreakByPoints(pts)
                        If Length(cc) > dics(cur).B * 0.51 Then
                            allCurves01.Add(cc)
                        End If
                    Next
                End If
            End If
        Next
        Return allCurves01
    End Function
    Function RoundPercent(d As Double, [step] As Double, Optional dec As Integer = 5) As Double
        If [step] = 0 Then Return Math.Round(d, dec)
        ' Snaps to the nearest multiple of step, then rounds to dec places, and a zero step only
        ' rounds. Math.Round rounds midpoints to even, so d=1250 with step=500 gives 2.5→2, which
        ' is 1000.
        Return Math.Round(Math.Round(d / [step]) * [step], dec)
    End Function
    ''' <summary>
    ''' Orders entities into columns by max X in half-average-width buckets, then top to bottom by
    ''' min Y within a column. An empty list makes Average throw.
    ''' </summary>
    Function Sort(mtxts As List(Of Entity)) As List(Of Entity)
        Dim h0 = mtxts.Average(Function(x) x.Bounds.Value.MaxPoint.Y - x.Bounds.Value.MinPoint.Y)
        Dim w0 = mtxts.Average(Function(x) x.Bounds.Value.MaxPoint.X - x.Bounds.Value.MinPoint.X)
        Return mtxts.OrderBy(Function(x) RoundPercent(x.Bounds.Value.MaxPoint.X, 0.5 * w0, 5)).ThenBy(Function(x) -RoundPercent(x.Bounds.Value.MinPoint.Y, 0.5 * h0, 5)).ToList()
    End Function

    Sub JoinConnected(ln As Line, beams As IEnumerable(Of WallInfor))
        ' Finds an unclaimed beam touching the line's end whose length plus the line's equals the
        ' span from start to the point Far returns, within 0.01. For example, (0,0)-(1000,0) with
        ' a beam (1000,0)-(2500,0) gives 1000+1500=2500 and joins, while a perpendicular beam
        ' fails the test.
        Dim bm = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso Curves.IsConnectedTo(x.Line, ln.EndPoint, 0.000001) AndAlso Maths.Eq(ln.Length + x.Line.Length, ln.StartPoint.DistanceTo(ln.EndPoint.Far(x.Line.StartPoint, x.Line.EndPoint)), 0.01))
        Do While bm IsNot Nothing
            ' Claiming the beam stops it from being absorbed twice and from seeding its own run
            ' later.
            bm.isCount = True
            ln.EndPoint = ln.EndPoint.Far(bm.Line.StartPoint, bm.Line.EndPoint)
            bm = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso Curves.IsConnectedTo(x.Line, ln.EndPoint, 0.000001) AndAlso Maths.Eq(ln.Length + x.Line.Length, ln.StartPoint.DistanceTo(ln.EndPoint.Far(x.Line.StartPoint, x.Line.EndPoint)), 0.01))
        Loop
        ' Reversing swaps the ends so the second loop grows the other side. The line is changed in
        ' place and ends up reversed relative to the seed.
        ln.ReverseCurve()
        bm = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso Curves.IsConnectedTo(x.Line, ln.EndPoint, 0.000001) AndAlso Maths.Eq(ln.Length + x.Line.Length, ln.StartPoint.DistanceTo(ln.EndPoint.Far(x.Line.StartPoint, x.Line.EndPoint)), 0.01))
        Do While bm IsNot Nothing
            bm.isCount = True
            ln.EndPoint = ln.EndPoint.Far(bm.Line.StartPoint, bm.Line.EndPoint)
            bm = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso Curves.IsConnectedTo(x.Line, ln.EndPoint, 0.000001) AndAlso Maths.Eq(ln.Length + x.Line.Length, ln.StartPoint.DistanceTo(ln.EndPoint.Far(x.Line.StartPoint, x.Line.EndPoint)), 0.01))
        Loop
    End Sub
End Module
End Namespace
