' Reads the picked drawing objects and turns them into an Excel-ready table. Curve endpoints
' become a grid of X and Y breakpoints, merged within a tolerance taken from the drawing's size.
' Texts and attributes are placed into grid cells. A cell border is treated as present only where
' a drawn segment crosses a short probe laid over that grid line, and these probes are used to
' build horizontal and vertical merged-cell runs. The grid, the steel-profile data, the cell texts
' and the merges are then passed to Exportings.Export.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Tao_Thep
Partial Public Class MyCommands
    ''' <summary>
    ''' Uses any preselected objects (UsePickSet) and delegates to the shared routine, so the same
    ''' export can also be started without the command.
    ''' </summary>
    <CommandMethod("ToExcel", CommandFlags.UsePickSet Or CommandFlags.Redraw)> _
    Sub BlockTable_To_Excel_TK_B2E()
        BlockTable_To_Excel_TK_Block()

    End Sub
    ''' <summary>
    ''' Runs in three timed phases: reading the geometry, building the grid and cells, then
    ''' exporting. It returns early when nothing is selected or when the grid would have fewer than
    ''' two lines in either direction.
    ''' </summary>
    Public Shared Sub BlockTable_To_Excel_TK_Block()
        Dim myfolder_Data = "Counting\Data\BlockToExcel"
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        EDs.WriteLine("Export Table to Excel by VB", "")
        Dim xTEM As Boolean = False
        ' The filter accepts all text types, block references, every entity type ending in LINE,
        ' arcs and circles.
        Dim ids As ObjectIdCollection = Gets.Select(New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "*TEXT,INSERT,*LINE,ARC,CIRCLE")}), True)
        If ids.Count = 0 Then
            EDs.Princ("ids.Count=" & ids.Count.ToString, "")
            Exit Sub
        End If
        Dim sw1 As New Stopwatch
        sw1.Start()
        Dim pm As New ProgressMeter()
        pm.SetLimit(ids.Count)
        pm.Start("Reading infor:...")
        Dim sprslst As New List(Of SteelProfile)
        Dim txtlst As New List(Of TextInfor)
        Dim lnlst_other As New List(Of LineInfor)
        Dim lnlst_target As New List(Of LineInfor)
        Dim lnlst As New List(Of Ln3d)
        Dim e3d As New Extents3d()
        Dim e3dEmpty As Boolean = True
        Dim hh0 As Double = 0.0
        Dim excepts As List(Of System.Type)
        ' Text-like types are ignored when looking for the steel contour layer, so only geometry
        ' decides which layer that is.
        excepts = New List(Of Type) From {GetType(DBText), GetType(MText), GetType(AttributeDefinition), GetType(AttributeReference)}
        Dim LayerName_AlongtheSteelContour As String = ""
        Dim LayerNames_AlongtheSteels As List(Of String)
        LayerNames_AlongtheSteels = New List(Of String) From {"LA.TC", "LA.DIM"}
        ' Scales the rounding tolerance below; a value of 1.0 leaves it unchanged.
        Const Rfact As Double = 1.0
        Dim roundx As Double
        Dim roundy As Double
        ' The first pass stops at the first block whose exploded contents hold a non-text entity
        ' on a steel layer, and records that entity's layer. The second pass uses this layer to
        ' sort loose curves.
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            For Each brid As ObjectId In ids
                Dim br As BlockReference = TryCast(tr.GetObject(brid, OpenMode.ForRead), BlockReference)
                If br Is Nothing OrElse br.Bounds Is Nothing Then Continue For
                'Phat thep sat
                'List all contour lines belong to a steel profile
                Dim blexObjCol As DBObjectCollection = Ents.Explode(br)
                'is sharp all entities were exploded
                Dim blens As List(Of Entity) = blexObjCol.ToList(Of Entity)(Nothing)
                Dim LensHV = blens.Where(Function(x) x.Layer.Any(LayerNames_AlongtheSteels.ToArray()) AndAlso Not excepts.Contains(x.[GetType]())).ToList()
                If LensHV.Count > 0 Then
                    LayerName_AlongtheSteelContour = LensHV.FirstOrDefault().Layer
                    Exit For
                End If
            Next
            tr.Commit()
        End Using
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            For Each id As ObjectId In ids
                Threading.Thread.Sleep(1)
                pm.MeterProgress()
                Dim en As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If en Is Nothing Then
                    Continue For
                End If
                ' The e3dEmpty flag makes the first entity set the extents directly. Without it,
                ' the default extents at the origin would be folded in. Entities without bounds
                ' contribute their base point instead.
                If Not en.Bounds Is Nothing Then
                    If e3dEmpty Then e3d = en.Bounds.Value Else e3d.AddExtents(en.Bounds.Value)
                Else
                    Dim bp As Point3d = Ents.BasePoint(en)
                    If e3dEmpty Then e3d = New Extents3d(bp, bp) Else e3d.AddPoint(bp)
                End If
                e3dEmpty = False
                'Phat thep sat
                Dim br As BlockReference = Nothing
                Dim te As DBText = Nothing
                Dim cuv As Curve = Nothing
                br = TryCast(en, BlockReference)
                If br IsNot Nothing Then
                    'List all contour lines belong to a steel profile
                    Dim RealName = br.RealName()
                    EDs.Princ("RealName=" & RealName, "")
                    Dim txtlst_thisbr As New List(Of TextInfor)
                    For Each attr_id As ObjectId In br.AttributeCollection
                        Dim attr As AttributeReference = TryCast(tr.GetObject(attr_id, OpenMode.ForRead), AttributeReference)
                        ' Skips attributes on a layer matching "ketcau-3" that are shorter than
                        ' 0.001 times the block's X scale.
                        If attr.Layer.Any("ketcau-3") AndAlso attr.Height < 0.001 * br.ScaleFactors.X Then
                            Continue For
                        End If
                        If Not attr.Bounds Is Nothing Then
                            txtlst_thisbr.Add(New TextInfor(attr))
                        End If
                    Next
                    txtlst.Add(txtlst_thisbr)
                    'lineId is a block reference
                    Dim blexObjCol As DBObjectCollection = Ents.Explode(br)
                    For Each obj As Object In blexObjCol
                        ' Attributes were already taken from the AttributeCollection, so exploded
                        ' attribute objects are skipped to avoid counting them twice.
                        If TypeOf obj Is AttributeDefinition OrElse TypeOf obj Is AttributeReference Then Continue For
                        te = TryCast(obj, DBText)
                        If te IsNot Nothing Then txtlst.Add(New TextInfor(te))
                    Next
                    'is sharp all entities were exploded
                    Dim blens As List(Of Entity) = blexObjCol.ToList(Of Entity)(Nothing)
                    'only take line entities in target layer
                    Dim lnsHV = blens.Where(Function(x) TypeOf x Is Curve AndAlso x.Layer.Any(LayerNames_AlongtheSteels.ToArray())).ToList()
                    EDs.Princ("entities=" & lnsHV.Count.ToString, "")
                    If lnsHV.Count > 0 Then
                        If br.Bounds IsNot Nothing Then
                            ' hh0 keeps the largest Defs.GetHeight value among blocks that contain
                            ' steel curves, and it later sets the row tolerance.
                            If hh0 < Defs.GetHeight(br, "") Then hh0 = Defs.GetHeight(br, "")
                        End If
                        lnlst_target.AddCurve(lnsHV)

                        For Each obj As Object In blens.Except(lnsHV).Where(Function(x) TypeOf x Is Curve AndAlso x.Visible AndAlso x.Bounds IsNot Nothing)
                            cuv = TryCast(obj, Curve)
                            lnlst_other.AddCurve(cuv)
                        Next
                    Else
                        For Each obj As Object In blens.Where(Function(x) TypeOf x Is Curve AndAlso x.Bounds IsNot Nothing)
                            cuv = TryCast(obj, Curve)
                            lnlst_other.AddCurve(cuv)
                        Next
                    End If
                Else
                    'lineId is an entity
                    If en.Bounds IsNot Nothing Then
                        'Phat moi thanh quanh
                        'List all contour lines belong to a steel profile
                        cuv = TryCast(en, Curve)
                        If cuv IsNot Nothing Then
                            ' A loose curve counts as steel only when the first pass found a
                            ' contour layer and the curve's layer equals it exactly.
                            If Not LayerName_AlongtheSteelContour = "" AndAlso cuv.Layer = LayerName_AlongtheSteelContour Then
                                lnlst_target.AddCurve(cuv)
                            Else
                                lnlst_other.AddCurve(cuv)
                            End If
                        ElseIf TypeOf en Is DBText OrElse TypeOf en Is MText Then
                            txtlst.Add(New TextInfor(en))
                        End If

                    End If
                End If
            Next
            tr.Commit()
        End Using
        EDs.Princ("e3d he/wi=" & e3d.Height.ToString & "/" & e3d.Width.ToString, "")

        ' Example: with width 1000 and height 600, roundx is min(5, 1) = 1. If hh0 = 200, roundy
        ' is 20. If hh0 = 5, roundy is 0.5, so roundx drops to 0.333 to keep roundx at or below
        ' roundy/1.5.
        roundx = Rfact * Math.Min(0.005 * e3d.Width, 0.000625 * (e3d.Width + e3d.Height))
        roundy = If(hh0 < e3d.Height AndAlso hh0 > 0.00001, 0.1 * hh0, 1.5 * roundx)
        If roundx > roundy Then roundx = roundy / 1.5
        EDs.Princ("e3dblk=" & hh0 & "/" & e3d.Height.ToString, "")
        EDs.Princ("round=" & roundx.ToString & "/roundy=" & roundy.ToString, "")
        Dim lpylist As New List(Of Double)
        Dim lpxlist As New List(Of Double)
        ' Collects distinct X and Y values from the endpoints of table lines. A value within
        ' tolerance of one already kept is dropped, so the first value seen represents its
        ' cluster.
        For Each ln As LineInfor In lnlst_other
            For Each pt As Point3d In ln.PTS
                Dim pt0 As Point3d = pt

                If Not lpxlist.Any(Function(x) Maths.Eq(x, pt0.X, roundx)) Then lpxlist.Add(pt0.X)
                If Not lpylist.Any(Function(x) Maths.Eq(x, pt0.Y, roundy)) Then lpylist.Add(pt0.Y)
            Next
        Next
        If lpxlist.Count < 2 OrElse lpylist.Count < 2 Then
            EDs.Princ("lpxlist.Count=" & lpxlist.Count.ToString & " lpylist.Count=" & lpylist.Count.ToString, "")
            Exit Sub
        End If
        lpxlist.Sort()
        ' Y values are sorted descending, so index 0 is the top grid line and rows count downward.
        lpylist.Sort(Function(a, b) b.CompareTo(a))
        EDs.Princ("lpxlist00=" & String.Join(", ", lpxlist), "")
        EDs.Princ("lpylist00=" & String.Join(", ", lpylist), "")
        Dim newlns As New List(Of LineInfor)
        ' A text centred above the top grid line is treated as a title. A box is built from the
        ' leftmost to the rightmost X, reaching twice the text's distance above the top line; for
        ' example, top 100 and text centre 110 give a box top of 120. The box gets left, top and
        ' right edges, and its bottom is the existing top line.
        Dim troi = txtlst.FirstOrDefault(Function(x) x.Extents3d.MiddleCenter().Y > lpylist.Max)
        If Not troi Is Nothing Then
            Dim e3d0 As New Extents3d(New Point3d(lpxlist.FirstOrDefault, lpylist.Max, 0), New Point3d(lpxlist.LastOrDefault, lpylist.Max + 2 * (troi.Extents3d.MiddleCenter().Y - lpylist.Max), 0))
            newlns.Add(New LineInfor(New Line(e3d0.MinPoint, e3d0.TopLeft)))
            newlns.Add(New LineInfor(New Line(e3d0.MaxPoint, e3d0.TopLeft)))
            newlns.Add(New LineInfor(New Line(e3d0.MaxPoint, e3d0.BottomRight)))
            lnlst_other.Add(newlns)
            ' The new top value exceeds every other Y, so inserting it at index 0 keeps the
            ' descending order.
            lpylist.Insert(0, e3d0.MaxPoint.Y.RoundUp(roundx))
        End If
        ' Profiles are built only when steel curves were found.
        If lnlst_target.Count > 0 Then sprslst.Add(lnlst_target, txtlst, lpxlist, lpylist)
        ' lnlst becomes the set of segments tested against the border probes.
        For Each cur As LineInfor In lnlst_other
            lnlst.Add(cur.LNS)
        Next
        EDs.Princ("lpxlist0=" & String.Join(", ", lpxlist), "")
        EDs.Princ("lpylist0=" & String.Join(", ", lpylist), "")

        ' Ordering by text count ascending and taking the last match picks the profile with the
        ' most texts among those that have entities.
        Dim sprs1 As SteelProfile = sprslst.OrderBy(Function(x) x.TXTS.Count).LastOrDefault(Function(x) x.Entities.Count > 0)
        If sprs1 IsNot Nothing AndAlso lpxlist.Count > 1 Then
            ' Splits the profile's d0 to d1 span into ten equal columns. For example, d0 = 0 and
            ' d1 = 100 add breakpoints at 10 to 90, each rounded up, unless an identical value
            ' already exists.
            Dim xx0 As Double = sprs1.d0
            Dim xx1 As Double = sprs1.d1
            Dim xern = (xx1 - xx0) / 10.0
            For i% = 1 To 9
                If Not lpxlist.Contains((xx0 + i * xern).RoundUp(roundx)) Then lpxlist.Add((xx0 + i * xern).RoundUp(roundx))
            Next
            lpxlist.Sort()

            For Each suon As SteelProfile In sprslst
                Dim yy0 As Double = suon.h0
                Dim yy1 As Double = suon.h1
                For i% = 1 To 9
                    ' Each added X also gets a vertical segment across every profile's h0 to h1
                    ' span, so the probes find borders at the new columns.
                    Dim lnven As New Ln3d(New Point3d(xx0 + i * xern, yy0, 0), New Point3d(xx0 + i * xern, yy1, 0))
                    lnlst.Add(lnven)
                Next
                If Not suon.TXTS.Any Then Continue For
                Dim ncot As Double
                Dim celltxts As New List(Of CellInfor)
                ' Only texts whose centre lies strictly between d0 and d1 are marked as dimensions
                ' and grouped by cell. A repeated row and column pair adds to the existing cell.
                For Each nens As TextInfor In suon.TXTS
                    If (nens.Center.X > xx0) AndAlso (nens.Center.X < xx1) Then
                        nens.IsDimension = True
                        Dim cellent As CellInfor = New CellInfor(nens, lpxlist, lpylist)
                        If celltxts.Any(Function(x) x.Rpos = cellent.Rpos AndAlso x.Cpos = cellent.Cpos) Then
                            cellent = celltxts.FirstOrDefault(Function(x) x.Rpos = cellent.Rpos AndAlso x.Cpos = cellent.Cpos)
                            cellent.TextList.Add(nens)
                        Else
                            celltxts.Add(cellent)
                        End If
                    End If
                Next
                ' ncot is the largest number of texts sharing one cell. When it exceeds 1, the
                ' profile height is split into ncot equal bands.
                ncot = If(celltxts.Any, celltxts.Select(Function(x) x.TextList.Count).Max(), 1)
                If ncot > 1 Then
                    Dim hh As Double = (yy1 - yy0) / ncot
                    For Each cel As CellInfor In celltxts.Where(Function(x) x.TextList.Count = ncot)
                        ' In each full cell, texts are sorted bottom to top and the i-th text is
                        ' kept inside band i. Example: yy0 = 0, yy1 = 90 and ncot = 3 give hh =
                        ' 30. A text at 28 in band 1 (30 to 60) is within 4.5 of 30, so it moves
                        ' to 34.5. A text near or above 60 would move to 55.5.
                        Dim drtxts As List(Of TextInfor) = cel.TextList.OrderBy(Function(x) x.Center.Y).ToList()
                        For i As Integer = 0 To ncot - 1
                            Dim nen As TextInfor = drtxts(i)
                            Dim p0 As Point3d = nen.Center
                            If Maths.Eq(nen.Center.Y, yy0 + i * hh, 0.15 * hh) OrElse nen.Center.Y < yy0 + i * hh - 0.15 * hh Then
                                nen.Center = New Point3d(nen.Center.X, yy0 + (i + 0.15) * hh, 0)
                            ElseIf Maths.Eq(nen.Center.Y, yy0 + (i + 1) * hh, 0.15 * hh) OrElse nen.Center.Y > yy0 + (i + 1) * hh + 0.15 * hh Then
                                nen.Center = New Point3d(nen.Center.X, yy0 + (i + 0.85) * hh, 0)
                            End If
                            ' Each interior band boundary is added both as a Y breakpoint and as a
                            ' horizontal segment from d0 to d1, so it counts as a row border.
                            If i > 0 Then
                                If Not lpylist.Contains((yy0 + i * hh).RoundUp(roundx)) Then lpylist.Add((yy0 + i * hh).RoundUp(roundx))
                                lnlst.Add(New Ln3d(New Point3d(xx0, yy0 + i * hh, 0), New Point3d(xx1, yy0 + i * hh, 0)))
                            End If
                        Next
                    Next
                    lpylist.Sort(Function(a, b) b.CompareTo(a))
                End If
            Next
        End If
        Threading.Thread.Sleep(10)
        pm.Stop()
        sw1.Stop()
        EDs.WriteLine("Total time for Reading infor: " & sw1.Elapsed.TotalMilliseconds, "")
        sw1.Restart()
        pm.SetLimit(txtlst.Count)
        pm.Start("Sorting infor:...")
        ' Both lists are re-sorted after all insertions, because the steps below rely on X
        ' ascending and Y descending.
        lpxlist.Sort()

        lpylist.Sort(Function(a, b) b.CompareTo(a))
        'Sort
        Dim Distx00 As New List(Of Double)
        Dim Distx0 As New List(Of Double)
        Dim Disty00 As New List(Of Double)
        Dim Disty0 As New List(Of Double)
        ' Example: X values 0, 10 and 25 give cumulative offsets 10 and 25 and column widths 10
        ' and 15. The Y lists are built the same way, measured downward from the top line.
        Distx00 = lpxlist.Select(Function(x) x - lpxlist.First).Skip(1).ToList()
        For i As Integer = 1 To lpxlist.Count - 1
            Distx0.Add((lpxlist(i) - lpxlist(i - 1)))
        Next
        Disty00 = lpylist.Select(Function(y) lpylist.First - y).Skip(1).ToList()
        For j As Integer = 1 To lpylist.Count - 1
            Disty0.Add((lpylist(j - 1) - lpylist(j)))
        Next
        For Each smprof As SteelProfile In sprslst
            Dim mcell As Point3d = smprof.SteelExtents.MiddleCenter
            Dim vect1 As Vector3d = 0.05 * smprof.SteelExtents.MinPoint.GetVectorTo(mcell)
            ' Each corner moves 5% of the way toward the centre; the rotated vector is the
            ' negation, which pulls the max corner inward.
            Dim e3dshort As New Extents3d(smprof.SteelExtents.MinPoint + vect1, smprof.SteelExtents.MaxPoint + vect1.RotateBy(Math.PI, Vector3d.ZAxis))

            EDs.Princ("e3d=" & e3dshort.Width.ToString & "/" & e3dshort.Height.ToString & " " & e3dshort.ToString, "")

            ' Each index is the number of grid lines past the shrunk edge, less one and clamped at
            ' 0. Example: Y values 100, 80, 60, 40, top 78, bottom 42 and roundx 1 give StartRow 1
            ' and EndRow 2, which covers the bands from 80 down to 40.
            smprof.MergeCellInfor = New MergeCellInfor With {.StartRow = Math.Max(0, lpylist.Where(Function(y) y > e3dshort.MaxPoint.Y - 5 * roundx).Count - 1), .StartColumn = Math.Max(0, lpxlist.Where(Function(x) x < e3dshort.MinPoint.X + 5 * roundx).Count - 1), .EndRow = Math.Max(0, lpylist.Where(Function(y) y > e3dshort.MinPoint.Y + 5 * roundx).Count - 1), .EndColumn = Math.Max(0, lpxlist.Where(Function(x) x < e3dshort.MaxPoint.X - 5 * roundx).Count - 1)}
        Next
        Dim txtlst_used As New List(Of CellInfor)
        For Each txt As TextInfor In txtlst
            Dim ncel As CellInfor
            Threading.Thread.Sleep(1)
            pm.MeterProgress()
            ' CellInfor finds each text's row and column from the breakpoint lists. Texts that
            ' land in the same cell are merged into one entry and ordered top to bottom, then left
            ' to right.
            ncel = New CellInfor(txt, lpxlist, lpylist)
            If txtlst_used.Any(Function(x) x.Rpos = ncel.Rpos AndAlso x.Cpos = ncel.Cpos) Then
                ncel = txtlst_used.FirstOrDefault(Function(x) x.Rpos = ncel.Rpos AndAlso x.Cpos = ncel.Cpos)
                ncel.TextList.Add(txt)
                ncel.TextList = ncel.TextList.OrderBy(Function(x) -x.Center.Y).ThenBy(Function(x) x.Center.X).ToList()
            Else
                txtlst_used.Add(ncel)
            End If
        Next
        Dim lstx1 As List(Of Double) = lpxlist.Skip(1).ToList()
        Dim lsty1 As List(Of Double) = lpylist.Skip(1).ToList()
        Dim Dim_sx As New List(Of String)

        Dim lnCells As New List(Of MergeCellInfor)
        ' For each row, a horizontal probe 4×roundx long is laid at the row's mid-height across
        ' each interior vertical grid line. If no segment crosses it within both, there is no
        ' border, so the run of merged columns starts or grows by one. A crossing ends the run.
        For i As Integer = 0 To Disty0.Count - 1
            Dim ycur As Double = lsty1(i)
            Dim hc As Double = Disty0(i)
            Dim isfirstmer As Boolean = False
            For j As Integer = 0 To Distx00.Count - 1
                Dim sp As New Point3d(lpxlist(0) + Distx00(j), lsty1(i) + 0.5 * Disty0(i), 0)
                Dim mco As New Ln3d(Coords.Move(sp, -2 * roundx, 0, 0), Coords.Move(sp, 2 * roundx, 0, 0))
                If Not lnlst.Any(Function(x) x.CrossP(mco, Intersect.OnBothOperands)) Then
                    If isfirstmer Then
                        Dim mer0 = lnCells.Last()
                        mer0.EndColumn = mer0.EndColumn + 1
                    Else
                        Dim MGC = New MergeCellInfor
                        MGC.StartRow = i
                        MGC.StartColumn = j
                        MGC.EndRow = i
                        MGC.EndColumn = j + 1
                        lnCells.Add(MGC)
                        isfirstmer = True
                    End If
                Else
                    isfirstmer = False
                End If
            Next
        Next
        Dim columnCells As New List(Of MergeCellInfor)

        ' For each column, a vertical probe of the same length sits at the column centre across
        ' each interior horizontal grid line. A missing border starts or extends a run of merged
        ' rows in that column.
        For i As Integer = 0 To Distx0.Count - 1
            Dim xcur As Double = lpxlist(i)
            Dim wc As Double = Distx0(i)
            Dim isfirstmer As Boolean = False
            For j As Integer = 0 To Disty00.Count - 1
                Dim sp As New Point3d(xcur + 0.5 * wc, lpylist(0) - Disty00(j), 0)
                Dim mco As New Ln3d(Coords.Move(sp, 0, -2 * roundx, 0), Coords.Move(sp, 0, 2 * roundx, 0))
                If Not lnlst.Any(Function(x) x.CrossP(mco, Intersect.OnBothOperands)) Then
                    If isfirstmer Then
                        Dim mer0 = columnCells.Last()
                        mer0.EndRow = mer0.EndRow + 1
                    Else
                        Dim MGC = New MergeCellInfor
                        MGC.StartRow = j
                        MGC.StartColumn = i
                        MGC.EndRow = j + 1
                        MGC.EndColumn = i
                        columnCells.Add(MGC)
                        isfirstmer = True
                    End If
                Else
                    isfirstmer = False
                End If
            Next
        Next

        ' When a horizontal run and a vertical run start at the same cell, the horizontal run
        ' takes the vertical run's EndRow, giving a rectangular merge. Only the first matching
        ' vertical run is used.
        For ks As Integer = 0 To lnCells.Count - 1
            If columnCells.Any(Function(x) x.StartRow = lnCells(ks).StartRow AndAlso x.StartColumn = lnCells(ks).StartColumn) Then
                Dim SCEL = columnCells.FirstOrDefault(Function(x) x.StartRow = lnCells(ks).StartRow AndAlso x.StartColumn = lnCells(ks).StartColumn)
                lnCells(ks).EndRow = SCEL.EndRow
            End If
        Next
        sw1.Stop()

        EDs.WriteLine("Total time for Sorting: " & sw1.Elapsed.TotalMilliseconds.ToString, "")
        Threading.Thread.Sleep(10)
        pm.Stop()
        sw1.Restart()
        ' Passes the export the cell texts, both merge lists, row heights, column widths and the
        ' steel profiles.
        Exportings.Export(txtlst_used, columnCells, lnCells, Disty0, Distx0, sprslst)
        sw1.Stop()
        EDs.WriteLine("Total time for Export: " & sw1.Elapsed.TotalMilliseconds.ToString, "")
        ed.WriteMessage(vbLf & "Object(s) was exported to Excel" & vbLf)
    End Sub

End Class
End Namespace
