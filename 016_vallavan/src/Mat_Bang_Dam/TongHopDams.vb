' Summarises tagged beam dimensions on a floor plan into a schedule table, then restyles the beam
' lines around them. The parameterless TongHopDam selects the dimensions and passes them to the
' list-based TongHopDam. That method reads each dimension into a BeamInfor and uses JoinConnected
' to merge collinear pieces of the same name into horizontal, vertical and inclined runs. It then
' groups identical runs, relabels their dimensions and fills the row strings. The command inserts
' those rows as a table and calls DoiLineStyle on the extents gathered while reading. The isCount
' flag on each BeamInfor is the shared state that keeps a piece or run from being merged or
' scheduled twice, so merging must finish before grouping starts.
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.MyCommands

Namespace Mat_Bang_Dam
Module TongHopDams
    ''' <summary>
    ''' Returns one representative beam per group of identical runs. rows receives tab-separated
    ''' schedule lines, and e3d grows to enclose every dimension read. The dimensions are opened for
    ''' write because their text is rewritten below, and all work happens in one transaction that is
    ''' committed at the end.
    ''' </summary>
    Public Function TongHopDam(ids As List(Of ObjectId), ByRef rows As List(Of String), FLS As FloorSumary, ByRef e3d As Extents3d) As List(Of BeamInfor)
        Dim beamsAll = New List(Of BeamInfor)
        Using DOC().LockDocument()
            Dim db = DOC().Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim rts As New List(Of RotatedDimension)
                Dim beams As New List(Of BeamInfor)
                For Each id As ObjectId In ids
                    Dim rt = TryCast(tr.GetObject(id, OpenMode.ForWrite), RotatedDimension)
                    If (rt Is Nothing) Then Continue For
                    If rt.Bounds Is Nothing Then Continue For
                    e3d.AddExtents(rt.Bounds.Value)
                    Dim beam = BeamInfor.ReadFrom(rt)
                    ' Pieces with a zero or negative section size, or a length of 10 units or
                    ' less, are dropped. They still widen e3d, because their extents were added
                    ' first.
                    If beam.B > 0 AndAlso beam.H > 0 AndAlso beam.Curve.Length > 10 Then
                        beams.Add(beam)
                        rts.Add(rt)
                    End If
                Next
                Dim beamByX = New List(Of BeamInfor)
                Dim beamByY = New List(Of BeamInfor)
                Dim beamsByAll = New List(Of BeamInfor)
                ' Sorting by the rounded lower-left corner, X first and then Y, fixes which piece
                ' starts each merge, so runs are built in a repeatable left-to-right order.
                beams = beams.OrderBy(Function(x) Maths.Round(x.Curve.Bounds.Value.MinPoint.X, 1)).ThenBy(Function(x) Maths.Round(x.Curve.Bounds.Value.MinPoint.Y, 1)).ToList

                ' Merging happens only within one name, so collinear pieces with different names
                ' never join.
                For Each g In beams.GroupBy(Function(x) x.Name)
                    For Each mline In g
                        Dim thick As Double
                        ' Pieces already absorbed into an earlier run by JoinConnected carry
                        ' isCount and are skipped here.
                        If mline.isCount Then Continue For
                        ' The orientation tolerance is 5% of the piece length: a 2000-long piece
                        ' counts as horizontal when the Y values of its ends differ by no more
                        ' than 100.
                        thick = mline.Curve.Length * 0.05
                        If Maths.Eq(mline.Curve.StartPoint.Y, mline.Curve.EndPoint.Y, thick) Then
                            mline.isCount = True
                            Dim ln = TryCast(mline.Line.Clone(), Line)
                            ' ln is a detached clone, so JoinConnected can stretch it both ways
                            ' without touching the piece's own line. The candidates are the
                            ' still-uncounted horizontal pieces of this name.
                            JoinConnected(ln, g.Where(Function(x) Not x.isCount AndAlso
                                               Maths.Eq(x.P01.Y, x.P02.Y, thick)).ToList())
                            Dim p1 = GetUpperLeft(ln.StartPoint, ln.EndPoint)
                            Dim p2 = GetLowerRight(ln.StartPoint, ln.EndPoint)
                            ' The run's members are all horizontal pieces of this name whose two
                            ' ends lie within 3 units of the joined line, counted ones included.
                            ' They are ordered by the distance from their midpoints to the point
                            ' GetUpperLeft returns. Their B, H and length strings become the run's
                            ' signature for grouping.
                            Dim bms = g.Where(Function(x) Maths.Eq(x.P01.Y, x.P02.Y, thick) AndAlso
                                       Maths.Eq(TimGiaoCat.MinDist(ln, x.P01, False), 0, 3) AndAlso
                                       Maths.Eq(TimGiaoCat.MinDist(ln, x.P02, False), 0, 3)).OrderBy(Function(x) x.P01.MidPointTo(x.P02, 0.5).Dist2d(p1)).ToList()
                            beamByX.Add(New BeamInfor With {
                                        .Name = g.Key,
                                        .Line = ln,
                                        .B = mline.B,
                                        .H = mline.H,
                                        .Thick = mline.Thick,
                                        .BMS = bms,
                                        .BList = String.Join(",", bms.Select(Function(x) x.B.ToString("0"))),
                                        .HList = String.Join(",", bms.Select(Function(x) x.H.ToString("0"))),
                                        .LList = String.Join(",", bms.Select(Function(x) x.Curve.Length.ToString("0")))
                                        })
                        ElseIf Maths.Eq(mline.Curve.StartPoint.X, mline.Curve.EndPoint.X, thick) Then
                            ' These are the same steps as the horizontal case, for pieces whose
                            ' end X values agree within the tolerance; the resulting runs go to
                            ' beamByY.
                            mline.isCount = True

                            Dim ln = TryCast(mline.Line.Clone(), Line)
                            JoinConnected(ln, g.Where(Function(x) Not x.isCount AndAlso
                                               Maths.Eq(x.P01.X, x.P02.X, thick)).ToList())
                            Dim p1 = GetUpperLeft(ln.StartPoint, ln.EndPoint)
                            Dim p2 = GetLowerRight(ln.StartPoint, ln.EndPoint)
                            Dim bms = g.Where(Function(x) Maths.Eq(x.P01.X, x.P02.X, thick) AndAlso
                                       Maths.Eq(TimGiaoCat.MinDist(ln, x.P01, False), 0, 3) AndAlso
                                       Maths.Eq(TimGiaoCat.MinDist(ln, x.P02, False), 0, 3)).OrderBy(Function(x) x.P01.MidPointTo(x.P02, 0.5).Dist2d(p1)).ToList()

                            beamByY.Add(New BeamInfor With {
                                        .Name = g.Key,
                                        .Line = ln,
                                        .B = mline.B,
                                        .H = mline.H,
                                        .Thick = mline.Thick,
                                        .BMS = bms,
                                        .BList = String.Join(",", bms.Select(Function(x) x.B.ToString("0"))),
                                        .HList = String.Join(",", bms.Select(Function(x) x.H.ToString("0"))),
                                        .LList = String.Join(",", bms.Select(Function(x) x.Curve.Length.ToString("0")))
                                        })
                        Else
                            ' Pieces that are neither horizontal nor vertical merge only with
                            ' other inclined pieces and are collected separately.
                            mline.isCount = True

                            Dim ln = TryCast(mline.Line.Clone(), Line)
                            JoinConnected(ln, g.Where(Function(x) Not x.isCount AndAlso
                                               Not Maths.Eq(x.P01.Y, x.P02.Y, thick) AndAlso
                                               Not Maths.Eq(x.P01.X, x.P02.X, thick)).ToList())
                            Dim p1 = GetUpperLeft(ln.StartPoint, ln.EndPoint)
                            Dim p2 = GetLowerRight(ln.StartPoint, ln.EndPoint)
                            Dim bms = g.Where(Function(x) Not Maths.Eq(x.P01.Y, x.P02.Y, thick) AndAlso
                                       Not Maths.Eq(x.P01.X, x.P02.X, thick) AndAlso
                                       Maths.Eq(TimGiaoCat.MinDist(ln, x.P01, False), 0, 3) AndAlso
                                       Maths.Eq(TimGiaoCat.MinDist(ln, x.P02, False), 0, 3)).OrderBy(Function(x) x.P01.MidPointTo(x.P02, 0.5).Dist2d(p1)).ToList()

                            beamsByAll.Add(New BeamInfor With {
                                        .Name = g.Key,
                                        .Line = ln,
                                        .B = mline.B,
                                        .H = mline.H,
                                        .Thick = mline.Thick,
                                        .BMS = bms,
                                        .BList = String.Join(",", bms.Select(Function(x) x.B.ToString("0"))),
                                        .HList = String.Join(",", bms.Select(Function(x) x.H.ToString("0"))),
                                        .LList = String.Join(",", bms.Select(Function(x) x.Curve.Length.ToString("0")))
                                        })

                        End If
                    Next

                Next

                ' Each list is sorted across the plan, horizontal runs by Y and vertical runs by
                ' X, and echoed to the command line. This order decides which run represents its
                ' group and which number suffix it receives.
                beamByX = beamByX.OrderBy(Function(x) x.Line.StartPoint.Y).ToList
                Princ($"CombineX: {String.Join(vbLf, beamByX.Select(Function(x) $"{x.BMS.Count} {x.Line.ToXY}"))}", "")
                beamByY = beamByY.OrderBy(Function(x) x.Line.StartPoint.X).ToList
                Princ($"CombineY: {String.Join(vbLf, beamByY.Select(Function(x) $"{x.BMS.Count} {x.Line.ToXY}"))}", "")
                beamsByAll = beamsByAll.OrderBy(Function(x) x.Line.StartPoint.Y).ToList
                Princ($"Combine: {String.Join(vbLf, beamsByAll.Select(Function(x) $"{x.BMS.Count} {x.Line.ToXY}"))}", "")
                ' The inclined list is re-sorted by lower-left corner after printing. The printout
                ' therefore shows Y order, while grouping uses X-then-Y order.
                beamsByAll = beamsByAll.OrderBy(Function(x) x.Line.Bounds.Value.MinPoint.X).ThenBy(Function(x) x.Line.Bounds.Value.MinPoint.Y).ToList

                Dim counterDam = 0
                Dim Num = 0
                ' Vertical runs are scheduled first, then horizontal runs, then inclined runs. Num
                ' and counterDam keep counting across all three lists.
                For Each bs In New List(Of List(Of BeamInfor)) From {beamByY, beamByX, beamsByAll}
                    For Each bm In bs
                        If bm.isCount Then Continue For
                        ' A group is every uncounted run in the same list with an equal name,
                        ' lengths within 3 units of each other, and identical B, H and length
                        ' signatures. bm matches itself, so the group is never empty.
                        Dim dam = bs.Where(Function(x) (Not x.isCount AndAlso
                            Maths.Eq(x.Line.Length, bm.Line.Length, 3) AndAlso
                            x.Name = bm.Name AndAlso
                            x.BList = bm.BList AndAlso
                            x.HList = bm.HList AndAlso
                            x.LList = bm.LList)).ToList

                        Dim _dam = dam.FirstOrDefault
                        ' The first match serves as the template for the scheduled beam, and its
                        ' members supply the detail rows of the table.
                        Dim newDam = DocMatBangDam.Clone(_dam)

                        Dim Items = dam.FirstOrDefault.BMS
                        Dim bmss = New List(Of BeamInfor)
                        ' Flagging every match stops later iterations from starting a duplicate
                        ' group. bmss keeps the members of all matches so that every copy gets
                        ' relabelled.
                        For Each dt In dam
                            dt.isCount = True
                            bmss.AddRange(dt.BMS)
                        Next
                        newDam.Items = Items.OrderBy(Function(x) x.P01.MidPointTo(x.P02, 0.5).Dist2d(newDam.P01)).ToList

                        Princ($"matchgr={dam.Count} {Items.Count}", "")
                        ' When the beam name equals the text in taodamwpf's tbTienTo box, ignoring
                        ' case and outer spaces, a running number is appended. For example, prefix
                        ' D gives D1, D2 in scheduling order. Any other name is kept as it is.
                        Dim damName = If(bm.Name.ToUpper.Trim = MyCommands.taodamwpf.tbTienTo.Text.ToUpper.Trim, bm.Name & Interlocked.Increment(counterDam).ToString("0"), bm.Name)
                        Dim cnt = 0
                        For Each dt In Items
                            ' Interlocked.Increment returns the new value, and the arguments are
                            ' evaluated left to right. On the first item cnt becomes 1 and cnt - 1
                            ' is 0, so only that row carries the number, name and group count. The
                            ' second item gives Min(2, 1) = 1.
                            If Math.Min(Interlocked.Increment(cnt), cnt - 1) = 0 Then
                                ' The row layout matches the table header: a two-digit index, the
                                ' name and the count, then length, B and H rounded to whole units.
                                rows.Add($"{Interlocked.Increment(Num).ToString("00")}{vbTab}{damName}{vbTab}{dam.Count}{vbTab}{dt.Curve.Length.ToString("0")}{vbTab}{dt.B.ToString("0")}{vbTab}{dt.H.ToString("0")}")
                            Else
                                rows.Add($"{vbTab}{vbTab}{vbTab}{dt.Curve.Length.ToString("0")}{vbTab}{dt.B.ToString("0")}{vbTab}{dt.H.ToString("0")}")
                            End If
                        Next
                        ' Every source dimension of every matching run is relabelled with the
                        ' group name followed by its section from GetBxH, so identical runs read
                        ' the same on the drawing.
                        For Each _bm In bmss
                            _bm.RD.DimensionText = damName & _bm.GetBxH("-")
                        Next
                        newDam.Name = damName
                        newDam.Count = dam.Count
                        beamsAll.Add(newDam)

                        ' Supports are resolved against all filtered pieces, not only this group.
                        ' The item list is then replaced by the one TinhGoiDam returns for the
                        ' floor boundaries.
                        TongHopGoiDams.TimGoiDam(newDam, beams)
                        newDam.Items = mdTinhGoiDam.TinhGoiDam(newDam.Items, newDam, FLS.Boundaries)
                    Next
                Next
                tr.Commit()
            End Using
        End Using
        Return beamsAll
    End Function
    ''' <summary>
    ''' This command entry gathers the tagged dimensions, schedules them and restyles the beam lines
    ''' around them. Any exception is reported on the command line rather than propagated.
    ''' </summary>
    Public Sub TongHopDam()
        Try
            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim acEd As Editor = acDoc.Editor
            ' DXF filter: any dimension type carrying extended data from application
            ' MIVELIA.MBD.BEA.
            Dim ids = EDs.Select(acEd, New Object() {0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA"})
            ' With no tagged dimensions, nothing is drawn or changed.
            If ids.Count = 0 Then
                Princ("ids=0", "")
                Exit Sub
            End If

            Dim e3d = New Extents3d
            Dim rows = New List(Of String)
            ' Only the rows and the extents are used afterwards; the returned beam list is
            ' discarded.
            TongHopDam(ids, rows, New FloorSumary, e3d)

            Dim pnt = ""
            Dim str = String.Join(vbLf, rows)
            ' The six header columns line up with the six tab-separated fields written for each
            ' row.
            InsertTableGetPoint(str, "STT" & vbTab & "Tên cấu kiện" & vbTab & "Số lượng" & vbTab & "L (mm)" & vbTab & "B (mm)" & vbTab & "H (mm)",
                                "BẢNG THỐNG KÊ CẤU KIỆN", pnt, "MIVELIA.MBD", False, 3, Nothing)
            ' The extents are enlarged with GetOffset(1000) before selection, so beam lines
            ' reaching past the dimensions can fall inside the crossing selections.
            e3d = e3d.GetOffset(1000)
            DoiLineStyle(e3d)
        Catch ex As Exception
            Princ(ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Extends ln in place along straight continuations taken from beams, first past its end point
    ''' and then past its start. A candidate must be uncounted and touch the current end within
    ''' 1e-6. The summed length must also equal, within 0.01, the distance from ln's start to the
    ''' candidate end chosen by Far. Example: ln (0,0)-(100,0) plus (100,0)-(250,0) gives 100 + 150
    ''' = 250, accepted. A piece ending at (100,150) gives 250 against about 180, rejected.
    ''' </summary>
    Public Sub JoinConnected(ln As Line, beams As IEnumerable(Of BeamInfor))
        Dim bm = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso
                                      x.Line.IsConnectedTo(ln.EndPoint, 0.000001) AndAlso
                                      Maths.Eq(ln.Length + x.Line.Length,
                                               ln.StartPoint.DistanceTo(Point3dExtensions.Far(ln.EndPoint, x.Line.StartPoint, x.Line.EndPoint)), 0.01))
        While bm IsNot Nothing
            ' Flagging the absorbed piece also removes it from the caller's loop over the group.
            bm.isCount = True
            ' Moving the end point lengthens ln, and the next search starts from this new end.
            ln.EndPoint = Point3dExtensions.Far(ln.EndPoint, bm.Line.StartPoint, bm.Line.EndPoint)
            bm = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso
                                      x.Line.IsConnectedTo(ln.EndPoint, 0.000001) AndAlso
                                      Maths.Eq(ln.Length + x.Line.Length,
                                               ln.StartPoint.DistanceTo(Point3dExtensions.Far(ln.EndPoint, x.Line.StartPoint, x.Line.EndPoint)), 0.01))
        End While
        ' Reversing swaps the ends so the same forward search grows the other side. ln is left
        ' pointing opposite to its input direction.
        ln.ReverseCurve()
        bm = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso
                                      x.Line.IsConnectedTo(ln.EndPoint, 0.000001) AndAlso
                                      Maths.Eq(ln.Length + x.Line.Length,
                                               ln.StartPoint.DistanceTo(Point3dExtensions.Far(ln.EndPoint, x.Line.StartPoint, x.Line.EndPoint)), 0.01))
        While bm IsNot Nothing
            bm.isCount = True
            ln.EndPoint = Point3dExtensions.Far(ln.EndPoint, bm.Line.StartPoint, bm.Line.EndPoint)
            bm = beams.FirstOrDefault(Function(x) Not x.isCount AndAlso
                                      x.Line.IsConnectedTo(ln.EndPoint, 0.000001) AndAlso
                                      Maths.Eq(ln.Length + x.Line.Length,
                                               ln.StartPoint.DistanceTo(Point3dExtensions.Far(ln.EndPoint, x.Line.StartPoint, x.Line.EndPoint)), 0.01))
        End While

    End Sub
    ''' <summary>
    ''' Sets the linetype of beam-layer lines inside e3d. Lines along the outline or holes of the
    ''' plan found by GetPlans become Continuous, and the rest become HIDDEN. Nothing changes unless
    ''' the lines form more than one region and GetPlans returns a plan.
    ''' </summary>
    Public Sub DoiLineStyle(e3d As Extents3d)
        Dim ed As Editor = Curs.Editor
        Dim idsl = EDs.SelectCrossingPolygon(ed, e3d, New Object() {0, "*LINE", -3, 1001, "MIVELIA.MBD.LT"})
        Dim idss = EDs.SelectCrossingPolygon(ed, e3d, New Object() {0, "*LINE", -3, 1001, "MIVELIA.MBD.ST"})
        Dim idsBea = EDs.SelectCrossingPolygon(ed, e3d, New Object() {0, "*LINE", 8, LA_BT()})
        Dim ids = EDs.SelectCrossingPolygon(ed, e3d, New Object() {0, "*LINE", -3, 1001, "MIVELIA.MBD.GRI"})
        Dim lineP As Curve = Nothing
        Using ed.Document.LockDocument()
            Dim col = New DBObjectCollection
            Using tr = Curs.Start(Nothing)
                Dim ents = New List(Of Curve)
                Dim ms = TryCast(tr.GetObject(Curs.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                For Each id In idsBea
                    Dim ln = TryCast(tr.GetObject(id, OpenMode.ForWrite), Curve)
                    ' Lines carrying MIVELIA.MBD.LT data are kept out of both the region build
                    ' and the linetype loop.
                    If ln IsNot Nothing AndAlso ln.Bounds IsNot Nothing AndAlso
                        ln.Layer.Any(New Object() {LA_BT()}) AndAlso
                        ln.GetXDataForApplication("MIVELIA.MBD.LT") Is Nothing Then
                        ' Clones feed region creation so the drawing's own lines are not consumed.
                        ' The originals kept in ents are the ones restyled.
                        col.Add(TryCast(ln.Clone(), Curve))
                        ents.Add(ln)
                    End If
                Next

                If col.Count > 0 Then
                    Dim rgs = New List(Of Region)
                    Try
                        ' If region building throws, rgs stays empty and no linetype is changed.
                        rgs = DBObjectCollections.ToList(Of Region)(DBObjectCollections.ToList(Region.CreateFromCurves(col)), Nothing)
                    Catch ex As Exception

                    End Try
                    ' The clones are only needed by CreateFromCurves and are released right after.
                    For Each o As DBObject In col
                        o.Dispose()
                    Next
                    ' The region with the largest area is taken as the outline. Its exploded edges
                    ' are combined with a 0.01 tolerance, and the first resulting curve becomes
                    ' the temporary boundary.
                    If rgs.Count > 1 Then
                        rgs = rgs.OrderBy(Function(x) x.Area).ToList
                        Dim cover = rgs.LastOrDefault
                        Dim exploded = Curves.Explode(cover)
                        Dim comb = TryCombine(exploded, False, 0.01)
                        lineP = If(comb.Count > 0, TryCast(comb(0), Curve), Nothing)
                        If lineP IsNot Nothing Then
                            ' The boundary is added to the current space so GetPlans can receive
                            ' its ObjectId; it is erased again afterwards.
                            lineP.ToDatabase(tr, ms)
                            Dim plans = GetPlans(ed, ConvertToList(lineP.ObjectId), idsl, idss, idsBea, ids)
                            If plans.Any Then
                                Dim bounds = plans.FirstOrDefault
                                ' The first plan's boundary is highlighted transiently until the
                                ' next command starts.
                                MarkupExtensions.Markup(ConvertToList(Of Curve)(bounds.Boundary), Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Main, MarkupHow.Highlight, ClearWhen.AnyCommand)

                                For Each pt As Curve In ents
                                    ' A curve stays Continuous when it runs along the outline or a
                                    ' hole edge, or when it carries LT or ST data. Running along
                                    ' means its two ends are equally far from that edge, within
                                    ' 0.1, and its midpoint is less than 1 away. For example, a
                                    ' line lying on the boundary has end distances 0 and 0 and a
                                    ' midpoint distance of 0.
                                    If (Maths.Eq(TimGiaoCat.MinDist(pt.StartPoint, bounds.Boundary, False), TimGiaoCat.MinDist(pt.EndPoint, bounds.Boundary, False), 0.1) AndAlso
                                        TimGiaoCat.MinDist(pt.MidPoint, bounds.Boundary, False) < 1) OrElse
                                        bounds.Holes.Any(Function(x) Maths.Eq(TimGiaoCat.MinDist(pt.StartPoint, x, False), TimGiaoCat.MinDist(pt.EndPoint, x, False), 0.1) AndAlso
                                                           TimGiaoCat.MinDist(pt.MidPoint, x, False) < 1) OrElse
                                        pt.GetXDataForApplication("MIVELIA.MBD.LT") IsNot Nothing OrElse
                                        pt.GetXDataForApplication("MIVELIA.MBD.ST") IsNot Nothing Then
                                        pt.SetLinetype("Continuous")
                                    Else
                                        ' Interior lines get the HIDDEN linetype with a linetype
                                        ' scale of 50.
                                        pt.SetLinetype("HIDDEN")
                                        pt.LinetypeScale = 50
                                    End If
                                Next

                            End If
                            lineP.Erase(True)
                        End If
                        ' Temporary exploded and combined curves are disposed, skipping lineP
                        ' because it went into the database and was erased there.
                        For Each o In exploded
                            Dim dbo = TryCast(o, DBObject)
                            If dbo IsNot Nothing AndAlso dbo IsNot lineP AndAlso Not dbo.IsDisposed Then dbo.Dispose()
                        Next
                        For Each o In comb
                            Dim dbo = TryCast(o, DBObject)
                            If dbo IsNot Nothing AndAlso dbo IsNot lineP AndAlso Not dbo.IsDisposed Then dbo.Dispose()
                        Next

                    End If
                    ' The regions are released whether or not they were used.
                    For Each rg In rgs
                        rg.Dispose()
                    Next
                End If
                tr.Commit()
            End Using
        End Using

    End Sub

End Module
End Namespace
