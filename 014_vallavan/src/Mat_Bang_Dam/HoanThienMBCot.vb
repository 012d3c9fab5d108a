' Annotates column outlines in an AutoCAD plan. The user selects lines and polylines, and the
' columns among them are gathered. Curves carrying the column xdata are kept as outlines; the
' remaining curves supply intersection points. Each column's position snaps to a nearby
' intersection. HoanThienCot then adds a name leader and edge dimensions, all in one transaction
' that commits once at the end.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Namespace Mat_Bang_Dam
Public Module HoanThienMBCot
    Public Sub HoanThienMb()

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim selRes = ed.GetSelection(New SelectionFilter(New TypedValue() {New TypedValue(0, "*LINE")}))

        If selRes.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        Dim Ids = selRes.Value.GetObjectIds.ToList

        ' The document lock covers the whole edit, because objects are opened for write inside it.
        Using doc.LockDocument
            Dim Database As Database = doc.Database

            Dim cols = TonghopCot.GetColumns(Ids)
            If cols.Count <= 0 Then Exit Sub
            Using tr As Transaction = Database.TransactionManager.StartTransaction

                Dim bTr As BlockTableRecord = TryCast(tr.GetObject(Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                Dim cvs As New List(Of Curve)
                Dim cols1 As New List(Of Curve)
                ' A curve can belong to more than one column, so ids are collected without
                ' duplicates before the outlines are opened.
                Dim [cAll] As New ObjectIdCollection
                For Each cl As ColumnInfor In cols
                    For Each c In cl.ObjectIdCollection
                        If Not [cAll].Contains(c) Then
                            [cAll].Add(c)
                        End If
                    Next
                Next
                For Each id In [cAll]
                    Dim cv As Curve = TryCast(tr.GetObject(id, OpenMode.ForWrite), Curve)
                    If cv Is Nothing Then Continue For
                    If cv.GetXDataForApplication("MIVELIA.IXSATOR.COL") IsNot Nothing Then
                        cols1.Add(cv)
                    End If
                Next
                ' Only the curves without column xdata are intersected, so column outlines never
                ' create snap points.
                For Each id In Ids
                    Dim c As Curve = TryCast(tr.GetObject(id, OpenMode.ForRead), Curve)
                    If c Is Nothing Then Continue For
                    If c.GetXDataForApplication("MIVELIA.IXSATOR.COL") Is Nothing Then
                        cvs.Add(c)
                    End If
                Next
                Dim Pls = ToList(Intersects(cvs))
                Princ("cvs=" & cols1.Count.ToString & " pts=" & Pls.Count.ToString)
                If Pls.Count < 10 Then
                    For Each p In Pls
                        Princ("p=0" & ToXY(p))
                    Next
                End If
                For Each crvCol In cols1
                    ' Each outline is matched back to the column whose id collection holds it;
                    ' unmatched or unnamed columns get no annotation.
                    Dim cl = cols.FirstOrDefault(Function(x) x.ObjectIdCollection.Contains(crvCol.ObjectId))
                    If cl Is Nothing OrElse cl.Name = "" Then Continue For
                    Dim pc = crvCol.Bounds.Value.Center
                    ' Snap rule. For B=400 and H=600, an intersection within max(1000, 1000)=1000
                    ' replaces the centre. Otherwise the stored position is kept if it lies within
                    ' 500 of the centre; failing both, the outline's bounding-box centre is used.
                    If Pls.Any(Function(x) x.DistanceTo(pc) < Math.Max(1000, cl.B + cl.H)) Then
                        pc = Pls.OrderBy(Function(x) x.DistanceTo(pc)).FirstOrDefault
                    Else
                        If cl.Position.Dist2d(pc) < 0.5 * (cl.B + cl.H) Then
                            pc = cl.Position
                        End If
                    End If
                    cl.Position = pc

                    HoanThienCot(cl, crvCol, tr, bTr)
                Next
                For Each cc In cols1
                    Dim cl = New ColumnInfor(cc)

                    If cl Is Nothing OrElse cl.Name = "" Then
                        Continue For
                    End If


                Next

                tr.Commit()
            End Using
        End Using
    End Sub
    Sub HoanThienCot(ByVal cl As ColumnInfor, ByVal c As Curve, ByVal tr As Transaction, ByVal btr As BlockTableRecord)
        Dim p0 = cl.Position
        ' The leader runs from the column position to a point 700 left and 700 up, labelled with
        ' the full name and tied to the outline's id.
        Dim leaders = NewLeader(p0, New Point3d(p0.X - 700, p0.Y + 700, 0), cl.FullName, c.ObjectId)
        leaders.ToDatabase(tr, btr)
        Dim dbobs = New DBObjectCollection()
        ' The exploded segments are never added to the database, so they are disposed at the end.
        c.Explode(dbobs)
        Dim pts = TimGiaoCat.ToList(Coordinates(c))
        ' Picks the outline vertex nearest a far point to the lower right, which in practice is
        ' the lower-right corner.
        Dim p00 = pts.OrderBy(Function(x) x.DistanceTo(New Point3d(p0.X + 100000, p0.Y - 100000, 0))).FirstOrDefault
        Princ("P0=" & p00.ToString & " cs=" & dbobs.Count.ToString())

        ' The dimension text height comes from a saved user setting, defaulting to 200, and falls
        ' back to 200 when the value is below 1.
        Dim doan = GetSetting("SXCAD.MBD", "TaoCotWPF", "tbChieuCao", 200)
        If doan < 1 Then doan = 200
        For Each cv As Curve In dbobs
            Dim l = TryCast(cv, Line)
            ' Only straight edges longer than 10 that pass within 1 unit of that corner are
            ' dimensioned.
            If TimGiaoCat.MinDist(cv, p00, False) < 1 AndAlso l IsNot Nothing AndAlso l.Length > 10 Then
                Dim pts1 As New List(Of Point3d)
                ' Extending the edge makes this the foot of the perpendicular from the column
                ' position, so the chain also measures the offset to the position.
                Dim pf = cv.GetClosestPointTo(p0, True)
                pts1.Add(l.StartPoint)
                pts1.Add(l.EndPoint)
                pts1.Add(pf)
                Dim ds = SplitDimension(pts1)
                For Each d As Entity In ds
                    ' The xdata links each dimension to its outline and to that foot point.
                    AddXdata(d, "MIVELIA.IXSATOR.COL.DIM", c.ObjectId, pf)
                    Dim rd = TryCast(d, RotatedDimension)
                    If rd IsNot Nothing Then
                        rd.Dimtxt = doan
                    End If
                Next
                ds.ToDatabase(tr, btr)
            End If
        Next
        For Each o As DBObject In dbobs
            o.Dispose()
        Next
    End Sub
End Module
End Namespace
