' Adds rotated dimensions to steel bar blocks, measuring from the bar ends to where each bar
' crosses selected curves on layer LA.BT. The selection is split into these boundary curves and
' matching block references. Each bar is rebuilt as a drawing-space line from its L1 and L3
' properties and intersected with the boundaries. All dimensions are collected first, then given
' layer, colour and text height and written to the current space in one transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Namespace Mat_bang_dam
Class DimKhoangCachVoids
    Public Shared Sub DimTuDong()
        Dim ed = Curs.Editor
        ' Fewer than two selected objects cannot hold both a bar and a boundary, so the command
        ' ends at once.
        Dim ids = EDs.Select(ed, {})
        If ids.Count < 2 Then
            Exit Sub
        End If
        Using Curs.Document.LockDocument
            Try
                Dim db = Curs.Database
                ' When S.DIM50 is not found, TongHopBlockSteels.InitBLocks runs and the search is
                ' repeated once; did keeps whatever that second search returns.
                Dim did = Tbls.Search(db, "S.DIM50", Tbls.TBType.DimStyle)
                If did = ObjectId.Null Then
                    TongHopBlockSteels.InitBLocks(db)
                    did = Tbls.Search(db, "S.DIM50", Tbls.TBType.DimStyle)
                End If
                Using tr = Curs.Start(Nothing)
                    Dim bcvs As New List(Of Curve)
                    Dim brs As New List(Of BlockReference)
                    Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    For Each eid In ids
                        Dim ent = TryCast(tr.GetObject(eid, OpenMode.ForRead), Entity)
                        Dim cv = TryCast(ent, Curve)
                        ' Only curves on LA.BT count as boundaries; any other object is kept only
                        ' if it is a block reference passing RealName.Any with "Thep", "Loai" and
                        ' "2".
                        If cv IsNot Nothing AndAlso cv.Layer = "LA.BT" Then
                            bcvs.Add(cv)
                        Else
                            Dim br = TryCast(ent, BlockReference)
                            If br IsNot Nothing AndAlso br.RealName.Any("Thep", "Loai", "2") Then
                                brs.Add(br)
                            End If
                        End If
                    Next
                    Dim rdls As New List(Of RotatedDimension)
                    For Each br In brs
                        ' A near-zero X scale falls back to 1 so the divisions never divide by
                        ' zero. Lengths are divided by scx and scaled back by BlockTransform: with
                        ' X scale 2 and L1 = 500, the start sits at -250 in block space and 500
                        ' units from the insertion point in the drawing.
                        Dim scx = If(Math.Abs(br.ScaleFactors.X) > 0.001, Math.Abs(br.ScaleFactors.X), 1)
                        Dim barLine As New Line(
                            Point3d.Origin.Move(-br.DoubleProperty("L1", 0) / scx, 0, 0).TransformBy(br.BlockTransform),
                            Point3d.Origin.Move(br.DoubleProperty("L3", 0) / scx, 0, 0).TransformBy(br.BlockTransform))
                        If barLine.Length > 100 Then
                            Dim ps = Curves.IntersectWith(barLine, bcvs, Intersect.OnBothOperands, 0.001)
                            ' Each bar end is dimensioned to the point p1.Near picks from ps, only
                            ' if it is over 10 away in plan and on the bar: the distances from p2
                            ' to both ends sum to the bar length, within tolerance 1, only for
                            ' points between the ends.
                            If ps.Count > 1 Then
                                For Each p1 In New Point3d() {barLine.StartPoint, barLine.EndPoint}
                                    Dim p2 = p1.Near(ps)
                                    If p1.Dist2d(p2) > 10 _
                                        AndAlso Maths.Eq(barLine.Length, p2.DistanceTo(barLine.StartPoint) + p2.DistanceTo(barLine.EndPoint), 1) Then
                                        Dim rd1 As New RotatedDimension(
                                            p1.GetAngleTo(p2), p1, p2, Point3d.Origin.Move(0, 250 / scx, 0).TransformBy(br.BlockTransform),
                                            "", did)
                                        rdls.Add(rd1)
                                    End If
                                Next
                            ElseIf ps.Count = 1 Then
                                ' A single crossing is dimensioned to the end Coords.Far returns,
                                ' under the same 10-unit and on-bar checks.
                                Dim p1 = ps(0)
                                Dim p2 = Coords.Far(p1, barLine.StartPoint, barLine.EndPoint)
                                If p1.Dist2d(p2) > 10 _
                                    AndAlso Maths.Eq(barLine.Length, p2.DistanceTo(barLine.StartPoint) + p2.DistanceTo(barLine.EndPoint), 1) Then
                                    Dim rd1 As New RotatedDimension(
                                        p1.GetAngleTo(p2), p1, p2, Point3d.Origin.Move(0, 250 / scx, 0).TransformBy(br.BlockTransform),
                                        "", did)
                                    rdls.Add(rd1)
                                End If
                            End If
                        End If
                    Next
                    For Each rd In rdls
                        Tbls.SetLayer(rd, "LA.DIM")
                        rd.ColorIndex = 256
                        Dim h = 0.0
                        If Maths.ToDouble(MyCommands.thepmien.tbChieuCao.Text, 0) > 0.001 Then
                            h = Maths.ToDouble(MyCommands.thepmien.tbChieuCao.Text, 0)
                        End If
                        If h > 0.001 Then
                            rd.Dimtxt = h
                            ' Dividing by Dimscale makes Dimtxt times Dimscale equal the entered
                            ' height: 2.5 entered with Dimscale 50 stores 0.05.
                            If rd.Dimscale > 0.001 Then
                                h /= rd.Dimscale
                                rd.Dimtxt = h
                            End If
                        End If
                        rd.ToDatabase(tr, btr)
                    Next
                    tr.Commit()
                End Using

            Catch ex As System.Exception
                ' The transaction is disposed without Commit, so no collected dimension reaches
                ' the drawing.
                ed.WriteMessage(vbLf & ex.Message)
            End Try
        End Using
    End Sub
End Class
End Namespace
