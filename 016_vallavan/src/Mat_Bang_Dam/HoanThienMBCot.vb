' Completes the plan annotation of columns that the user selects as lines, polylines or circles.
' TonghopCot.GetColumns groups the picked entities into columns, and only outlines that carry
' "MIVELIA.IXSATOR.COL" XData are processed. Lines on layer LA_TRUC that lack that XData are
' intersected, and each column takes the crossing nearest its bounding-box center as its position.
' HoanThienCot then removes the column's earlier leader, text and dimensions, draws a new leader
' and dimensions the outline edges at one corner. All of this runs in one transaction, which
' HoanThienMb commits at the end.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Public Module HoanThienMBCot
    Sub HoanThienMb()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim r = ed.GetSelection(New SelectionFilter({New TypedValue(DxfCode.Start, "*LINE,Circle")}))
        If r.Status <> PromptStatus.OK Then Return
        ' DXF pairs select by type pattern (code 0) and layer (code 8); these grid lines are
        ' gathered before the document is locked.
        Dim lines = EDs.SelectAll(ed, 0, "*line", 8, LA_TRUC)
        Dim cls = r.Value.GetObjectIds.ToList
        Using doc.LockDocument
            Dim db As Database = doc.Database, cols = TonghopCot.GetColumns(cls)
            If cols.Count <= 0 Then Return
            Using tr = db.TransactionManager.StartTransaction
                Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim lns As New List(Of Curve), cvs As New List(Of Curve)
                Dim ads As New ObjectIdCollection
                For Each cl In cols
                    For Each ed1 In cl.ObjectIdCollection
                        ' One ObjectId can appear in several column groups, so ads keeps each id
                        ' once and no outline is annotated twice.
                        If Not ads.Contains(ed1) Then ads.Add(ed1)
                    Next
                Next
                'Find curves
                For Each id As ObjectId In ads
                    Dim cv = TryCast(tr.GetObject(id, OpenMode.ForWrite), Curve)
                    If cv Is Nothing Then Continue For
                    If cv.GetXDataForApplication("MIVELIA.IXSATOR.COL") IsNot Nothing Then
                        cvs.Add(cv)
                    End If
                Next
                'Find lines
                For Each id In lines
                    Dim cv = TryCast(tr.GetObject(id, OpenMode.ForRead), Curve)
                    If cv Is Nothing Then Continue For
                    ' Column outlines that lie on the grid layer are excluded so that only real
                    ' grid lines produce crossings.
                    If cv.GetXDataForApplication("MIVELIA.IXSATOR.COL") Is Nothing Then
                        lns.Add(cv)
                    End If
                Next
                ' If there are no crossings, pts is empty and FirstOrDefault below yields the
                ' default Point3d, which is the origin.
                Dim pts = TimGiaoCat.ToList(TimGiaoCat.Intersects(lns, 1))
                EDs.Princ("cvs=" & cvs.Count.ToString & " pts=" & pts.Count.ToString, "")
                For Each cv In cvs
                    ' A curve belongs to the first group that lists its id; curves with no group,
                    ' or with an unnamed group, are skipped.
                    Dim cl = cols.FirstOrDefault(Function(x) x.ObjectIdCollection.Contains(cv.ObjectId))
                    If cl Is Nothing OrElse cl.Name = "" Then Continue For
                    Dim ncol = New ColumnInfor(cv)
                    If ncol Is Nothing OrElse cl.Name = "" Then Continue For
                    ' For example, with a bounding-box center of (1000,2000) and crossings at
                    ' (0,0) and (1000,2500), the second is chosen at distance 500.
                    ncol.Position = pts.OrderBy(Function(x) x.DistanceTo(cv.Bounds.Value.Center)).FirstOrDefault
                    ncol.Name = cl.Name
                    HoanThienCot(ncol, cv, tr, btr)
                Next
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds the annotation of one column: it deletes tagged items that point at the column,
    ''' adds a leader from the position, then dimensions the outline edges that meet its lower-right
    ''' vertex.
    ''' </summary>
    Sub HoanThienCot(cl As ColumnInfor, c As Curve, tr As Transaction, btr As BlockTableRecord)
        'Cap nhat leader-----------------------------------------
        Dim p0 = cl.Position
        ' Code -4 groups the OR/AND tests, -3 requires XData, 1001 is the application name and
        ' 1005 the stored handle, so this matches dimension, text or leader items tagged with this
        ' column.
        Dim ids = EDs.SelectAll(EDs.ED, -4, "<OR", -4, "<AND", -3, 1001, "MIVELIA.IXSATOR.COL.DIM", 1005, cl.ObjectId.Handle, -4, "AND>",
                                        -4, "<AND", -3, 1001, "MIVELIA.IXSATOR.COL.TXT", 1005, cl.ObjectId.Handle, -4, "AND>",
                                        -4, "<AND", -3, 1001, "MIVELIA.IXSATOR.COL.LEA", 1005, cl.ObjectId.Handle, -4, "AND>",
                                        -4, "OR>")
        If ids.Count > 0 Then ids.Delete
        '------------------XOA TEXT LEADER, DIMENS--
        Dim tids = EDs.SelectAll(EDs.ED, 0, "TEXT", -3, 1001, "MIVELIA.IXSATOR.COL.TXT")
        For Each id In tids
            ' The last argument forces the text open even on a locked layer, so such texts can
            ' still be erased.
            Dim tx = DirectCast(tr.GetObject(id, OpenMode.ForWrite, False, True), DBText)
            If tx Is Nothing Then Continue For
            ' A text is erased only when the first id stored in its XData is this column's.
            Dim oid = Xdatas.IDNth(tx, 1, "MIVELIA.IXSATOR.COL.TXT")
            If oid = cl.ObjectId Then tx.Erase(True)
        Next
        '-------------------TAO LEADER---------------------------------
        Dim pc = New Point3d(p0.X - 500, p0.Y + 500, 0)
        Dim dbs = AddColumnItems.NewLeader(p0, pc, cl.FullName, c.ObjectId)
        dbs.ToDatabase(tr, btr, -1)

        'KICH THUOC DUONG NOI CAC LEADER--------------------------
        Dim ln1 As Curve
        Dim cs = Curves.Explode(c)
        Dim pts = TimGiaoCat.ToList(Curves.Coordinates(c))
        ' A circle is replaced by its bounding rectangle, so the edges to dimension are straight
        ' lines.
        If TypeOf c Is Circle Then
            Dim pl As Polyline = DirectCast(c, Circle).Bounds.Value.ToPolyline
            cs = Curves.Explode(pl)
            pts = TimGiaoCat.ToList(Curves.Coordinates(pl))
        End If
        ' The vertex nearest a point far to the lower right is chosen; for corners
        ' (0,0),(400,0),(400,400),(0,400) and p0=(200,200), that vertex is (400,0).
        Dim p2 = pts.OrderBy(Function(x) x.DistanceTo(New Point3d(p0.X + 100000, p0.Y - 100000, 0))).FirstOrDefault
        EDs.Princ("P0=" & p2.ToString & " cs=" & cs.Count.ToString, "")
        Dim d0s = GetSetting("SXCAD.MBD", "TaoCotWPF", "tbChieuCao", 200)
        ' A stored text height below 1 falls back to 200.
        If CDbl(d0s) < 1 Then d0s = 200
        For Each ln1 In cs
            Dim ln01 = TryCast(ln1, Line)
            ' Only edges that pass within 1 unit of that vertex qualify, which means the edges
            ' meeting there.
            If TimGiaoCat.MinDist(ln1, p2, False) < 1 AndAlso ln01 IsNot Nothing Then
                If ln01.Length > 10 Then 'not rgDam boundary---------
                    Dim pts1 As New List(Of Point3d)
                    ' With extend set to True, pm is p0 projected onto the edge's infinite line,
                    ' so it can fall outside the edge.
                    Dim pm = DirectCast(ln01, Curve).GetClosestPointTo(p0, True)
                    pts1.Add(ln01.StartPoint)
                    pts1.Add(ln01.EndPoint)
                    pts1.Add(pm)
                    Dim dbs1 = AddColumnItems.SplitDimension(pts1, 1)
                    For Each en As Entity In dbs1
                        ' The tag stores the outline id and pm so that the selection above can
                        ' find these dimensions on a later run.
                        Xdatas.AddXdata(en, "MIVELIA.IXSATOR.COL.DIM", c.ObjectId, pm)
                        Dim dim0 = TryCast(en, RotatedDimension)
                        If dim0 IsNot Nothing Then
                            dim0.Dimtxt = d0s
                        End If
                    Next
                    dbs1.ToDatabase(tr, btr, -1)
                    If dbs1.Count = 2 Then
                        Dim d01 = TryCast(dbs1(1), RotatedDimension)
                        If d01 IsNot Nothing Then
                            ' For example, with a text height of 200, a second dimension measuring
                            ' 150 is passed to AddDims.Place at its end.
                            If d01.Measurement < 1 * d0s Then AddDims.Place(d01, AddDims.DimLocation.End, d0s)
                        End If
                    End If
                End If
            End If
        Next
        ' The exploded pieces were never added to the database, so they are disposed here.
        For Each o As DBObject In cs
            o.Dispose()
        Next
    End Sub
End Module
End Namespace
