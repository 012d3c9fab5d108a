' Builds a FloorSumary of takeoff objects from the selected drawing entities.
' DimKhoangCachVoids.DimKTTuong supplies the classified segments, the outer boundary, the centre
' lines and the columns, and each segment type becomes either a FloorInfor list or an ItemSegment
' list. Wall groups from TongHopTuongs.TongHopTuong are then rebuilt piece by piece. Each piece is
' trimmed at the column faces it meets, and the columns inside a wall run and the doors or windows
' lying on it join the same wall item. AddWall, AddColumn and AddDoor share one pattern: snap a
' line onto the wall's reference line, scale sizes by 0.001 and attach a flat elevation rectangle.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Tuong.TinhToanVatLieu
Imports vallavan.Mat_Bang_Tuong.TinhToanVatLieuNhanh

Namespace Mat_Bang_Tuong
    Module TinhKLTuongExts

        ''' <summary>
        ''' Runs in two phases. The first phase classifies the segments and columns returned by
        ''' DimKTTuong. The second phase builds the walls, and it depends on the column list and on
        ''' FullDoors from the first phase, so the order of the two phases must be kept.
        ''' </summary>
        Public Function TongHopKLTuong(ids As List(Of ObjectId), Optional askcol As Boolean = False) As Mat_Bang_Dam.FloorSumary
            Dim FLS As New Mat_Bang_Dam.FloorSumary
            Dim BoundaryOutSide As Polyline = Nothing
            Dim Colls As New List(Of ColumnInfor)
            Dim milines As New List(Of Curve)
            ' BoundaryOutSide, milines and Colls start empty or Nothing and are read afterwards,
            ' so DimKTTuong is expected to fill them through its arguments.
            Dim FLSSegments = DimKhoangCachVoids.DimKTTuong(ids, False, BoundaryOutSide, milines, Colls, True, askcol)
            FLS.Mias = milines
            FLS.Boundaries = BoundaryOutSide.ConvertToList().Cast(Of Curve)().ToList()
            FLS.Columns = Colls
            FLS.OutSides = FLSSegments.Where(Function(x) x.ItemSegmentType = ItemSegmentType.OutsideWall).ToList()
            FLS.Doors = FLSSegments.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Door OrElse x.ItemSegmentType = ItemSegmentType.Window).ToList()
            ' FullDoors holds both doors and windows. The wall pass below searches this list for
            ' openings that sit on each wall line.
            FLS.FullDoors = FLSSegments.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Door OrElse x.ItemSegmentType = ItemSegmentType.Window).ToList()
            FLS.Floors = FLSSegments.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Floor).Select(Function(x) ToFloorInfor(x, x.ObjectId, x.Name, GroupAndNameExts.GetPrefix(ItemSegmentType.Floor))).ToList()
            FLS.Ceilings = FLSSegments.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Ceiling).Select(Function(x) ToFloorInfor(x, x.ObjectId, x.Name, GroupAndNameExts.GetPrefix(ItemSegmentType.Ceiling))).ToList()
            Dim fbeamsn = FLSSegments.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Beam).ToList()
            ' Beams are split by SplitBeams before conversion. FBeams therefore holds the split
            ' pieces, each with its own height H carried into Thickness.
            fbeamsn = SplitBeams(fbeamsn)
            FLS.FBeams = fbeamsn.Select(Function(x) ToFloorInfor(x, x.ObjectId, x.Name, GroupAndNameExts.GetPrefix(ItemSegmentType.Beam), x.H)).ToList()
            FLS.LanhTos = FLSSegments.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Melronia).Select(Function(x) ToFloorInfor(x, x.ObjectId, x.Name, GroupAndNameExts.GetPrefix(ItemSegmentType.Melronia), x.H)).ToList()
            FLS.Sans = FLSSegments.Where(Function(x) x.ItemSegmentType = ItemSegmentType.SanBT).Select(Function(x) ToFloorInfor(x, x.ObjectId, x.Name, GroupAndNameExts.GetPrefix(ItemSegmentType.SanBT), x.H)).ToList()
            FLS.LTS = FLSSegments.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Hole).Select(Function(x) New Rectangle(x.Curve)).ToList()
            ' Holes go into two lists: LTS keeps plain rectangles, while FHoles holds FloorInfor
            ' records that are grouped and named by GroupAndNamed.
            FLS.FHoles = FLSSegments.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Hole).Select(Function(x) ToFloorInfor(x, x.ObjectId, x.Name, GroupAndNameExts.GetPrefix(ItemSegmentType.Hole))).ToList().GroupAndNamed(ItemSegmentType.Hole)
            FLS.FullColumns = Colls.Select(Function(x) ToFloorInfor(x.Curve, x.ObjectId, x.Name, If(String.IsNullOrEmpty(x.Prefix), GroupAndNameExts.GetPrefix(ItemSegmentType.Column), x.Prefix))).ToList()

            ' This builds a second, separate set of records from the same columns as FullColumns,
            ' so that the loop below can change them without touching FullColumns.
            Dim CoVK = Colls.Select(Function(x) ToFloorInfor(x.Curve, x.ObjectId, x.Name, If(String.IsNullOrEmpty(x.Prefix), GroupAndNameExts.GetPrefix(ItemSegmentType.Column), x.Prefix))).ToList()

            For Each col In Colls
                ' CoVK was built by Select over Colls, so it has the same order, and Colls.IndexOf
                ' finds the matching record. Thickness takes the column Height, and the whole
                ' ColumnInfor is attached.
                CoVK(Colls.IndexOf(col)).Prefix = col.Prefix
                CoVK(Colls.IndexOf(col)).Name = col.Name
                CoVK(Colls.IndexOf(col)).Thickness = col.Height
                CoVK(Colls.IndexOf(col)).ColumnInfor = col
            Next
            FLS.FColumns = CoVK.GroupAndNamed(ItemSegmentType.Column)
            FLS.Layers = FLSSegments.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Layer).ToList()
            ' Runs after every list above is assigned. FLS.Walls is only set after this call.
            GroupAndNameExts.CalculateAndNameObjects(FLS)
            'tuong
            Dim walls_info1 = TongHopTuongs.TongHopTuong(ids, False)
            'Layers cho tường
            Dim layers As New List(Of ItemSegment)
            Dim DoorTypekKinds As New List(Of ItemSegment)
            FLS.Walls = New List(Of ItemSegment)
            ' An empty result from TongHopTuong leaves Walls as an empty list rather than Nothing.
            If walls_info1.Any Then
                For Each wli In walls_info1
                    For Each w1 In wli.Items
                        ' Each wall line is normalised to an upper-left and a lower-right point.
                        ' FLSLine, built from these two points, is the reference line that every
                        ' piece, column and door of this wall is projected onto.
                        w1.P01 = GetUpperLeft(w1.Line.StartPoint, w1.Line.EndPoint)
                        w1.P02 = GetLowerRight(w1.Line.StartPoint, w1.Line.EndPoint)
                        've cat tuong
                        Dim FLSLine As New Line(w1.P01, w1.P02)
                        Dim itw As New ItemSegment
                        itw.Prefix = wli.Prefix
                        ' A group with several items gets numbered names. For example, group W3
                        ' with two items gives W3.1 and W3.2, while a single item keeps W3.
                        itw.Name = If(wli.Items.Count > 1, wli.Name + "." & (1 + wli.Items.IndexOf(w1)).ToString(), wli.Name)
                        itw.P01 = w1.P01
                        itw.P02 = w1.P02
                        itw.Line = New Line(w1.P01, w1.P02)
                        itw.ItemSegmentType = ItemSegmentType.Wall
                        ' Every source entity of the wall pieces is recorded on the wall item,
                        ' including pieces that are later dropped as too short.
                        itw.ObjectIdCollection = w1.BMS.Select(Function(x) x.ObjectId).ToCollection()
                        Dim TuongCats As New List(Of ColumnInfor)
                        For Each bm In w1.BMS
                            Dim ln As New Line(bm.P01, bm.P02)
                            ' Pieces of 100 units or less are ignored. A column counts as touching
                            ' an end when its location lies closer than its larger side (Max of B
                            ' and H) or the end point lies inside its outline.
                            If ln.Length > 100 Then
                                Dim ColumnStart = Colls.FirstOrDefault(Function(x) x.Location.Dist2d(bm.P01) < Math.Max(x.B, x.H) OrElse Coords.Inside(bm.P01, x.Curve.Coordinates()))
                                Dim ColumnEnd = Colls.FirstOrDefault(Function(x) x.Location.Dist2d(bm.P02) < Math.Max(x.B, x.H) OrElse Coords.Inside(bm.P02, x.Curve.Coordinates()))
                                Dim Ct1 = bm.P01
                                Dim Ct2 = bm.P02
                                Dim Ctm = mdl_ve.MidPointTo(Ct1, Ct2)
                                If ColumnStart IsNot Nothing Then
                                    ' Each column vertex is projected onto the piece's line, and
                                    ' Ctm.Near chooses one projection relative to the piece's
                                    ' original midpoint. That point is taken as the column face
                                    ' where the piece is cut.
                                    Dim pcross = Ctm.Near(TimGiaoCat.ToList(ColumnStart.Curve.Coordinates()).Select(Function(x) x.GetClosestPointTo(ln, False)).ToArray())
                                    ' The cut is applied only if the face point lies between the
                                    ' original endpoints Ct1 and Ct2. The trimmed piece is rebuilt
                                    ' with P02 at the face, and the matching column is stored as
                                    ' StartCol or EndCol.
                                    If InsertSteelBlocks.InsideP(pcross, Ct1, Ct2) Then
                                        TuongCats.Add(ColumnStart)
                                        bm.P01 = Coords.Far(pcross, bm.P01, bm.P02)
                                        bm.P02 = pcross
                                        ln = New Line(bm.P01, bm.P02)
                                        bm.StartCol = ColumnStart
                                    End If
                                End If
                                ' The end-column cut works on the line already trimmed at the
                                ' start, but it still checks containment against the original Ct1
                                ' and Ct2.
                                If ColumnEnd IsNot Nothing Then
                                    Dim pcross = Ctm.Near(TimGiaoCat.ToList(ColumnEnd.Curve.Coordinates()).Select(Function(x) x.GetClosestPointTo(ln, False)).ToArray())
                                    If InsertSteelBlocks.InsideP(pcross, Ct1, Ct2) Then
                                        TuongCats.Add(ColumnEnd)
                                        bm.P01 = Coords.Far(pcross, bm.P01, bm.P02)
                                        bm.P02 = pcross
                                        ln = New Line(bm.P01, bm.P02)
                                        bm.EndCol = ColumnEnd
                                    End If
                                End If
                                ' Trimming can shrink a piece. Anything 10 units or shorter after
                                ' the cuts adds no wall segment. For example, a 120-unit piece
                                ' that loses 115 to columns is dropped.
                                If ln.Length > 10 Then
                                    Dim wal = AddWall(ln, FLSLine, bm)
                                    wal.ObjectId = bm.ObjectId
                                    itw.Items.Add(wal)
                                    wal.CLeft = bm.CLeft
                                    wal.CRight = bm.CRight
                                    If Maths.Eq(bm.P01.Y, bm.P02.Y, 30) Then
                                        layers.Add(wal)
                                    Else
                                        DoorTypekKinds.Add(wal)
                                    End If
                                End If
                            End If
                        Next

                        ' Columns already used to trim this wall are excluded here. Each remaining
                        ' column must cross FLSLine at exactly two points, so that column and wall
                        ' overlap along a chord.
                        If Colls.Any Then
                            For Each col In Colls.Except(TuongCats)
                                Dim cpoints = Curves.Intersects(col.Curve, FLSLine, Intersect.OnBothOperands)
                                If cpoints.Count = 2 Then
                                    Dim cl = New Line(cpoints(0), cpoints(1))
                                    ' Chords shorter than 50 units are skipped. The next test
                                    ' keeps only chords whose midpoint is farther from both ends
                                    ' of FLSLine than the chord length, so columns at the ends of
                                    ' the wall are not added twice.
                                    If cl.Length < 50 Then Continue For
                                    If Curves.MidPoint(cl).Dist2d(FLSLine.StartPoint) > cl.Length AndAlso Curves.MidPoint(cl).Dist2d(FLSLine.EndPoint) > cl.Length Then
                                        ' The column's thickness is taken from the wall segment
                                        ' nearest the chord midpoint. This is measured by the
                                        ' closer of its two endpoints.
                                        Dim nearwall = itw.Items.Where(Function(x) x.ItemSegmentType = ItemSegmentType.Wall).
                                                             OrderBy(Function(x) Math.Min(Curves.MidPoint(cl).Dist2d(x.P01), Curves.MidPoint(cl).Dist2d(x.P02))).FirstOrDefault()
                                        Dim wcol = AddColumn(cl, FLSLine, col, nearwall)
                                        itw.Items.Add(wcol)
                                        wcol.Name = col.Name
                                    End If
                                End If
                            Next
                        End If
                        If FLS.FullDoors.Any Then
                            For Each d In FLS.FullDoors
                                ' A door or window belongs to this wall when an endpoint or its
                                ' midpoint lies within 1.5 × its T of FLSLine. For example, T =
                                ' 100 gives a 150-unit band.
                                If TimGiaoCat.MinDist(d.P01, FLSLine, False) < 1.5 * d.T OrElse TimGiaoCat.MinDist(d.P02, FLSLine, False) < 1.5 * d.T OrElse TimGiaoCat.MinDist(MidPointTo(d.P01, d.P02), FLSLine, False) < 1.5 * d.T Then
                                    ' The two endpoint distances must agree within 5 units, which
                                    ' keeps only openings that run along the wall rather than
                                    ' across it.
                                    If Maths.Eq(TimGiaoCat.MinDist(d.P01, FLSLine, True), TimGiaoCat.MinDist(d.P02, FLSLine, True), 5) Then
                                        Dim lndoor As New Line(d.P01, d.P02)
                                        Dim wdoor = AddDoor(lndoor, FLSLine, d)
                                        wdoor.ObjectId = d.ObjectId
                                        itw.Items.Add(wdoor)
                                    End If
                                End If
                            Next
                        End If
                        ' Items inside itw are in the order they were added: wall pieces first,
                        ' then inner columns, then doors. They are not sorted along the line.
                        FLS.Walls.Add(itw)
                    Next
                Next
            End If
            Return FLS
        End Function

        ''' <summary>
        ''' Builds a FloorInfor from the curve itself. Area, Region, Rectangle and the vertex list
        ''' are all derived from FLSLine, so the curve must be closed and valid for ToRegion and
        ''' Area.
        ''' </summary>
        Public Function ToFloorInfor(FLSLine As Curve, FLSLineObjectId As ObjectId, Optional name As String = "S", Optional prefix As String = "S", Optional h As Double = 0) As mat_bang_dam.FloorInfor
            Dim FloorInf1 As New mat_bang_dam.FloorInfor With {
                .Name = name,
                .Prefix = prefix,
                .ObjectId = FLSLineObjectId,
                .Curve = FLSLine,
                .Area = FLSLine.Area,
                .Region = FLSLine.ToRegion(),
                .Thickness = h,
                .Rectangle = New Rectangle(FLSLine),
                .Coordinates = (TimGiaoCat.ToList(Curves.Coordinates(FLSLine)))
            }
            Return FloorInf1
        End Function
        Public Function ToFloorInfor(FLSLine As ItemSegment, FLSLineObjectId As ObjectId, Optional name As String = "S", Optional prefix As String = "S", Optional h As Double = 0) As mat_bang_dam.FloorInfor
            ' The segment's own Prefix wins over the supplied prefix whenever it is not empty. The
            ' segment and its HasWall flag are then attached to the result.
            Dim FloorInf1 = ToFloorInfor(FLSLine.Curve, FLSLineObjectId, name, If(String.IsNullOrEmpty(FLSLine.Prefix), prefix, FLSLine.Prefix), h)

            FloorInf1.ItemSegment = FLSLine
            FloorInf1.HasWall = FLSLine.HasWall
            Return FloorInf1
        End Function
        ''' <summary>
        ''' Both endpoints of ln are moved onto FLSLine, so every wall piece lies on the common
        ''' reference line. Because the Line object itself is changed, the caller's ln changes as
        ''' well.
        ''' </summary>
        Private Function AddWall(ByRef ln As Line, FLSLine As Curve, w As WallInfor) As ItemSegment
            ln.StartPoint = ln.StartPoint.GetClosestPointTo(FLSLine, True)
            ln.EndPoint = ln.EndPoint.GetClosestPointTo(FLSLine, True)
            Dim wall = New ItemSegment With
                {
                                               .P01 = ln.StartPoint,
                                               .P02 = ln.EndPoint,
                                               .Line = ln,
                                               .T = 0.001 * w.B,
                                               .H = 0.001 * w.H,
                                               .ItemSegmentType = ItemSegmentType.Wall
                                           }
            ' Builds a flat elevation rectangle. It starts at StartPoint, is offset by the piece
            ' length and by 1000 × H back in drawing units, and records Dai as length × 0.001 and
            ' Rong as H. For example, a 3000-unit piece with w.H = 3300 gives Dai 3.0 and Rong
            ' 3.3.
            wall.Rectangle = New Rectangle With {
                                                      .Curve = Curves.FromExtents(ln.StartPoint, ln.StartPoint.Move(ln.Length, 1000 * wall.H, 0)),
                                                      .Dai = ln.Length * 0.001,
                                                      .Rong = wall.H,
                                                      .HasValue = True
                                                 }
            Return wall
        End Function
        Private Function AddColumn(ByRef ln As Line, FLSLine As Curve, c As ColumnInfor, w As ItemSegment) As ItemSegment
            ln.StartPoint = ln.StartPoint.GetClosestPointTo(FLSLine, True)
            ln.EndPoint = ln.EndPoint.GetClosestPointTo(FLSLine, True)

            Dim Column = New ItemSegment With
                                               {
                                                     .P01 = ln.StartPoint,
                                                     .P02 = ln.EndPoint,
                                                     .Line = ln,
                                                     .Name = c.Name,
                                                     .T = If(w IsNot Nothing, w.T, 0.22),
                                                     .H = 0.001 * c.Height,
                                                     .ItemSegmentType = ItemSegmentType.Column
                                               }
            Column.Rectangle = New Rectangle With
                                                         {
                                                              .Curve = Curves.FromExtents(ln.StartPoint, ln.StartPoint.Move(ln.Length, 1000 * Column.H, 0)),
                                                              .Dai = ln.Length * 0.001,
                                                              .Rong = Column.H,
                                                              .HasValue = True
                                                         }
            Return Column
        End Function
        ''' <summary>
        ''' Keeps the source's ItemSegmentType, so doors and windows stay distinct after being
        ''' placed on the wall. E, T and H are scaled by 0.001 in the same way as walls.
        ''' </summary>
        Private Function AddDoor(ByRef ln As Line, FLSLine As Curve, d As ItemSegment) As ItemSegment
            ln.StartPoint = ln.StartPoint.GetClosestPointTo(FLSLine, True)
            ln.EndPoint = ln.EndPoint.GetClosestPointTo(FLSLine, True)
            Dim door = New ItemSegment With
                {
                         .P01 = ln.StartPoint,
                         .P02 = ln.EndPoint,
                         .Line = ln,
                         .Name = d.Name,
                         .E = 0.001 * d.E,
                         .T = 0.001 * d.T,
                         .H = 0.001 * d.H,
                         .ItemSegmentType = d.ItemSegmentType
                    }
            door.Rectangle = New Rectangle With
                                                                       {
                                                                            .Curve = Curves.FromExtents(ln.StartPoint, ln.StartPoint.Move(ln.Length, 1000 * door.H, 0)),
                                                                            .Dai = ln.Length * 0.001,
                                                                            .Rong = door.H,
                                                                            .HasValue = True
                                                                       }
            Return door
        End Function
        ''' <summary>
        ''' Returns the vector from StartPoint to EndPoint, so its length equals the straight
        ''' distance between them and its sign follows the curve's direction.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Function GetDirectional(curve As Curve) As Vector3d
            Return curve.StartPoint.GetVectorTo(curve.EndPoint)
        End Function
    End Module
End Namespace
