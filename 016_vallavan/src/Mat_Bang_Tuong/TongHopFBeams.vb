' Splits plan-view beam segments where they cross one another, then pulls the ends of
' non-horizontal pieces onto nearby horizontal ones. SplitBeams turns each input ItemSegment into
' a temporary Line. It passes those lines, plus a map from line to item, to BreakInSetAndKeeps. It
' then rebuilds a cloned ItemSegment for each surviving piece from the input item that contains
' the piece's midpoint. All work runs under a document lock and a single transaction, and the
' cloned pieces are what is returned.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Mat_Bang_Tuong
    Module TongHopFBeams

        Public Function SplitBeams(inputclis As List(Of ItemSegment)) As List(Of ItemSegment)


            ' The arguments read as DXF code/value pairs: entity type 0, layer 8 set to the beam
            ' layer, and extended data (-3) registered under application name 1001.
            Dim tens = Mat_Bang_Dam.EDs.SelectAll(EDs.ED, 0, "Text", 8, Mat_Bang_Dam.ItemSegment.Layers(ItemSegmentType.Beam), -3, 1001, "MIVELIA.CDS.FLO")
            Dim dbTexts As New List(Of DBText)
            Dim updateItems As New List(Of ItemSegment)
            Dim db As Database = HostApplicationServices.WorkingDatabase


            Using Curs.Document.LockDocument
                Using tr = db.TransactionManager.StartTransaction


                    For Each i In tens
                        ' The last argument forces the open on locked layers. Non-text objects and
                        ' texts with an empty string are skipped.
                        Dim dbt = TryCast(tr.GetObject(i, OpenMode.ForWrite, False, True), DBText)
                        If Not dbt Is Nothing AndAlso Not String.IsNullOrEmpty(dbt.TextString) Then
                            dbTexts.Add(dbt)
                        End If
                    Next

                    Dim dicObjs As New Dictionary(Of Curve, Mat_Bang_Dam.ItemSegment)
                    Dim inputcvs As New List(Of Curve)
                    Dim iss As New List(Of Mat_Bang_Dam.ItemSegment)

                    For Each item In inputclis
                        inputcvs.Add(New Line(item.P01, item.P02))
                        ' The Line object itself is the key, so BreakInSetAndKeeps finds each
                        ' curve's width B by reference. A curve that is not in this map cannot be
                        ' looked up there.
                        dicObjs.Add(inputcvs.Last, item)

                        ' Items with the same trimmed name and B and H within 0.1 collapse onto
                        ' the first such item. That item accumulates Count, Items and
                        ' ObjectIdCollection, so input items are mutated here.
                        Dim fitem = iss.FirstOrDefault(Function(x) x.Name.Trim = item.Name.Trim AndAlso Maths.Eq(x.B, item.B, 0.1) AndAlso Maths.Eq(x.H, item.H, 0.1))
                        If Not fitem Is Nothing Then
                            fitem.Count += 1
                            fitem.Items.Add(item)
                            fitem.ObjectIdCollection.Add(item.ObjectId)
                        Else
                            item.ObjectIdCollection.Add(item.ObjectId)
                            item.Items.Add(item)
                            iss.Add(item)
                        End If
                    Next

                    Dim updateclis As New List(Of ItemSegment)
                    ' Tolerance 3 makes lines within 3 units of touching count as intersecting.
                    Dim lines = BreakInSetAndKeeps(inputcvs, dicObjs, 3)
                    Dim clis As New List(Of Mat_Bang_Dam.ItemSegment)

                    For Each brokenLine In lines
                        ' Pieces shorter than 10 units are treated as crossing slivers and
                        ' dropped.
                        If Mat_Bang_Dam.Curves.Length(brokenLine) < 10 Then Continue For
                        Dim nini = inputclis.FirstOrDefault(Function(x) Mat_Bang_Dam.Coords.Inside(Mat_Bang_Dam.Curves.MidPoint(brokenLine), Mat_Bang_Dam.Curves.Coordinates(x.Curve)))
                        If nini Is Nothing Then Continue For
                        inputcvs.Add(brokenLine)

                        ' The piece inherits the properties of the first input item that
                        ' Coords.Inside reports as containing the piece's midpoint.
                        Dim cli As Mat_Bang_Dam.ItemSegment = Mat_Bang_Dam.CloneObjects.CloneObj(nini)
                        cli.UpdateFrom(brokenLine)
                        clis.Add(cli)
                    Next

                    Dim nceachmax As Double = 3
                    ' Pieces whose end Y values differ by at most 30 (10 × 3) count as horizontal.
                    ' Every other piece is a candidate to be snapped onto them.
                    Dim clisTuongs As List(Of Mat_Bang_Dam.ItemSegment) = clis.Where(Function(x) Maths.Eq(x.P01.Y, x.P02.Y, 10 * nceachmax)).ToList
                    Dim clisTindes As List(Of Mat_Bang_Dam.ItemSegment) = clis.Except(clisTuongs).ToList

                    For Each clii In clisTuongs
                        ' A candidate qualifies when any of its endpoints lies closer than the
                        ' horizontal piece's width B to either end of that piece.
                        Dim coindes = clisTindes.Where(Function(x) x.P01.Dist2d(clii.P01) < clii.B OrElse
                                x.P01.Dist2d(clii.P02) < clii.B OrElse
                                x.P02.Dist2d(clii.P01) < clii.B OrElse
                                x.P02.Dist2d(clii.P02) < clii.B)
                        For Each cot In coindes

                            Dim ptth As Point3d = MidPointTo(clii.P01, clii.P02, 0.5).Near(cot.P01, cot.P02)
                            Dim ptk As Point3d = ptth.Far(cot.P01, cot.P02)

                            ' Intersection tolerance is 2 × T × 1000 of the candidate. If there is
                            ' no hit, the candidate keeps its geometry.
                            Dim pts = Mat_Bang_Dam.TimGiaoCat.IntersectWithTol(cot.Line, clii.Curve, 2 * cot.T * 1000).OfType(Of Point3d).ToList
                            If pts.Count > 0 Then
                                ' ptk stays fixed, and the other end moves to the intersection
                                ' that Near picks for ptk. Because cot is the same object held in
                                ' clis, the change reaches the returned list.
                                ptth = ptk.Near(pts)
                                cot.P01 = ptth.GetUpperLeft(ptk)
                                cot.P02 = ptth.GetLowerRight(ptk)
                                cot.Line = New Line(cot.P01, cot.P02)
                                cot.UpdateFrom(cot.Line)
                            End If
                        Next

                    Next
                    updateItems.AddRange(clis)
                    tr.Commit()
                End Using
            End Using

            Return updateItems

        End Function

        ''' <summary>
        ''' Every curve in dbs must be a key in dics, or the width lookup throws.
        ''' </summary>
        Public Function BreakInSetAndKeeps(dbs As List(Of Curve), dics As Dictionary(Of Curve, Mat_Bang_Dam.ItemSegment), Optional tol As Double = 0.001) As List(Of Curve)
            Dim outs As New List(Of Curve)
            For Each db In dbs
                Dim pts = Mat_Bang_Dam.Curves.IntersectWith(db, dbs, Intersect.OnBothOperands, tol)

                If Maths.Eq(db.StartPoint.Y, db.EndPoint.Y, 30) Then
                    ' On near-horizontal curves, crossings close to an end are ignored. For
                    ' example, with B = 200, points within 102 of either end do not split the
                    ' curve.
                    pts.RemoveAll(Function(x) db.StartPoint.Dist2d(x) < dics(db).B * 0.51 OrElse db.EndPoint.Dist2d(x) < dics(db).B * 0.51)
                End If

                If pts.Count = 0 Then
                    ' Curves with no splitting points, or with no pieces, are kept whole as
                    ' clones.
                    outs.Add(DirectCast(db.Clone, Curve)) : Continue For
                End If
                Dim subs = Mat_Bang_Dam.Curves.BreakByPoints(db, pts)
                If subs.Count = 0 Then outs.Add(DirectCast(db.Clone, Curve)) : Continue For

                For Each [sub] In Mat_Bang_Dam.Curves.BreakByPoints(db, pts)
                    ' Pieces no longer than 0.51 × B are discarded, so stubs shorter than about
                    ' half the width vanish.
                    If Mat_Bang_Dam.Curves.Length([sub]) > dics(db).B * 0.51 Then outs.Add([sub])
                Next
            Next

            Return outs
        End Function

    End Module
End Namespace
