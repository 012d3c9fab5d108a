' Joins the free ends of curves that carry the vallaVan.MBT.BEA.MIA xdata, so that neighbouring
' outlines meet. FCIDSW collects the marked curves from the given ids. When find_outside is set,
' it also collects every marked curve and every tagged dimension in the drawing. It then runs
' IntersectInSetMiasW inside one transaction. That routine first closes gaps between pairs, with a
' reach scaled from the B values of the wall records. It then links each remaining free end to a
' free end on a different source.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.Mat_Bang_Dam


Namespace Mat_Bang_Tuong
Module FCExtendWs
    ''' <summary>
    ''' The ids are read inside the transaction, and only their curves with MIA xdata are edited.
    ''' Nothing is edited outside the single commit at the end.
    ''' </summary>
    Public Sub FCIDSW(ByVal ids As ObjectIdCollection, Optional ByVal find_outside As Boolean = True)
        EDs.Princ("FCIDS: ids=" & ids.Count, "")
        ' An empty collection returns before the active document is touched.
        If ids.Count < 1 Then
            Return
        End If
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db = doc.Database
        'Get all items
        Dim ents As List(Of ObjectId) = If(find_outside, Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*Dimension", -3, 1001, "vallaVan.MBT.BEA"), ids.ToList())
        Dim miaids As List(Of ObjectId) = If(find_outside, Mat_Bang_Dam.EDs.SelectAll(ed, 0, "*LINE,ARC", -3, 1001, "vallaVan.MBT.BEA.MIA"), New List(Of ObjectId))
        Dim miasinsert As New List(Of Curve)
        Using tr = db.TransactionManager.StartTransaction()
            ' MiaLst becomes allmias below. Its only role there is counting which curves lie near
            ' an end point.
            Dim MiaLst As List(Of Curve) = DBObjectCollections.ToList(Of Curve)(miaids, tr, OpenMode.ForWrite, Nothing)
            For Each id As ObjectId In ids
                Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If ent Is Nothing Then
                    Continue For
                End If
                Dim ro As RotatedDimension = TryCast(ent, RotatedDimension)
                Dim cv As Curve = TryCast(ent, Curve)
                ' Rotated dimensions tagged as wall records are skipped here, since they are
                ' consumed later through ents.
                If ent.GetXDataForApplication("vallaVan.MBT.BEA") IsNot Nothing Then
                    If ro IsNot Nothing Then
                        Continue For
                    End If
                End If
                If ent.GetXDataForApplication("vallaVan.MBT.BEA.MIA") IsNot Nothing Then
                    If cv IsNot Nothing Then
                        ' The curve was opened for read. It must be upgraded before the extension
                        ' steps change its geometry.
                        ent.UpgradeOpen()
                        miasinsert.Add(cv)
                        ' This avoids listing a curve twice in MiaLst. A duplicate would make the
                        ' count near its end reach two, so that end would never be seen as free.
                        If Not miaids.Contains(id) Then
                            MiaLst.Add(cv)
                        End If
                    End If
                End If
            Next
            ' Entries whose WallInfor has no Curve are dropped, so the wall lookups below only see
            ' records with geometry.
            Dim cs = ents.Select(Function(x) WallInfor.ReadFrom(tr.GetObject(x, OpenMode.ForRead))).Where(Function(x) x.Curve IsNot Nothing).ToList()
            IntersectInSetMiasW(miasinsert, MiaLst, cs)
            tr.Commit()
        End Using
    End Sub



    Private Sub IntersectInSetMiasW(ByVal dbs As List(Of Curve), ByVal allmias As List(Of Curve), ByVal ctlall As List(Of WallInfor))
        EDs.Princ(vbLf & "IntersectInSetMias: dbs=" & dbs.Count, "")
        ' With fewer than two curves there is no pair to join, and no partner for a free end.
        If dbs.Count < 2 Then
            Return
        End If
        Dim len = dbs.Count
        For i = 0 To len - 1 - 1
            For j = i + 1 To len - 1
                Dim c1 As Curve = dbs(i)
                Dim c2 As Curve = dbs(j)
                If c1 Is Nothing OrElse c2 Is Nothing OrElse c1 = c2 Then
                    Continue For
                End If
                ' Pairs that already meet within 1.0 need no change in this pass.
                Dim pts = TimGiaoCat.ToList(TimGiaoCat.IntersectWithTol(c1, c2, 1.0))
                If pts.Count > 0 Then
                    Dim p As Point3d = pts.OrderBy(Function(x) TimGiaoCat.MinDist(c1, x, False)).ToArray()(0)
                Else
                    ' Each curve is matched to the wall record whose ObjectId equals the first id
                    ' stored in its MIA xdata. A curve with no match falls back to a B of 500.
                    Dim cb1 As WallInfor = ctlall.FirstOrDefault(Function(x) x.ObjectId = Mat_Bang_Dam.Xdatas.IDNth(c1, 1, "vallaVan.MBT.BEA.MIA"))
                    Dim cb2 As WallInfor = ctlall.FirstOrDefault(Function(x) x.ObjectId = Mat_Bang_Dam.Xdatas.IDNth(c2, 1, "vallaVan.MBT.BEA.MIA"))
                    ' Example: B values of 200 and 300 give dtol = 4 × 300 = 1200, so the search
                    ' below uses a tolerance of 1203.
                    Dim dtol As Double = 4.0 * Maths.Max(If(cb1 IsNot Nothing, cb1.B, 500.0), If(cb2 IsNot Nothing, cb2.B, 500.0)) ' 500 mm
                    EDs.Princ("d=" & dtol & " + i=" & i & " j=" & j, "")
                    pts = TimGiaoCat.ToList(TimGiaoCat.IntersectWithTol(c1, c2, dtol + 3.0))
                    If pts.Count > 0 Then
                        Dim pMin As Point3d = pts.OrderBy(Function(x) TimGiaoCat.MinDist(c1, x, False)).FirstOrDefault()
                        ' The intersection nearest to c1 is used, and the move is kept only if the
                        ' extended pair crosses no unrelated wall curve.
                        ExtendNotCrossing(c1, c2, pMin, ctlall)
                    End If
                End If
            Next
        Next
        EDs.Princ(vbLf & "TryToConnect on Straight:", "")
        For Each dbc As Curve In dbs
            Dim dbc_len As Double = Curves.Length(dbc)
            Dim dbcStart As Point3d = dbc.StartPoint
            ' An end counts as free when exactly one marked curve, the curve itself, lies within
            ' 3.0 of it.
            If allmias.Where(Function(x) TimGiaoCat.MinDist(x, dbcStart, False) < 3.0).Count = 1 Then
                EDs.Princ("IntersectInSetMias: Check at start: " & Mat_Bang_Dam.EDs.ToXY(dbcStart) & "/dbs=" & dbs.Count, "")
                ' The candidate must be a different curve from a different xdata source. Its end
                ' nearest dbcStart must also be free. The candidate closest to dbcStart is chosen.
                Dim cnear = dbs.Where(Function(s) s <> dbc AndAlso
                                          Mat_Bang_Dam.Xdatas.IDNth(s, 1, "vallaVan.MBT.BEA.MIA") <> Mat_Bang_Dam.Xdatas.IDNth(dbc, 1, "vallaVan.MBT.BEA.MIA") AndAlso
                                          allmias.Where(Function(x) TimGiaoCat.MinDist(x, Coords.Near(dbcStart, s.StartPoint, s.EndPoint), False) < 3.0).Count = 1).
                                OrderBy(Function(s) TimGiaoCat.MinDist(s, dbcStart, False)).FirstOrDefault()
                ' Free ends more than 1000 away from the candidate are not linked.
                If cnear IsNot Nothing AndAlso TimGiaoCat.MinDist(dbcStart, cnear, False) < 1000.0 Then
                    EDs.Princ("=> cnear=" & cnear.ToString() & If(cnear Is Nothing, " null dbs=" & String.Join(",", dbs.[Select](Function(x) x.Handle.ToString())), Mat_Bang_Dam.EDs.ToXY(cnear.StartPoint) & "/" & Mat_Bang_Dam.EDs.ToXY(cnear.EndPoint)), "")
                    Dim pts = Curves.Intersects(dbc, cnear, Intersect.ExtendBoth)
                    If TimGiaoCat.ToList(pts).Any(Function(x) TimGiaoCat.MinDist(x, dbc, False) < 1000.0 AndAlso TimGiaoCat.MinDist(x, cnear, False) < 1000.0) Then
                        ' An empty wall list means ExtendNotCrossing finds no crossing, so both
                        ' curves are always extended to the extended-intersection point nearest
                        ' dbcStart.
                        ExtendNotCrossing(dbc, cnear, dbcStart.Near(pts), New List(Of WallInfor)())
                    Else
                        ' When no usable intersection exists, p is cnear's end nearest dbcStart.
                        ' Only dbc is moved to p, and only if the two gaps match within 0.1 and
                        ' both True-flag distances are within 1.0 of zero.
                        Dim p As Point3d = Coords.Near(dbcStart, cnear.StartPoint, cnear.EndPoint)
                        If Maths.Eq(TimGiaoCat.MinDist(p, dbc, False), TimGiaoCat.MinDist(dbcStart, cnear, False), 0.1) AndAlso
                            Maths.Eq(TimGiaoCat.MinDist(p, dbc, True), 0, 1.0) AndAlso
                            Maths.Eq(TimGiaoCat.MinDist(dbcStart, cnear, True), 0, 1.0) Then
                            MCRTryExtendMB(dbc, p)
                        End If
                    End If
                End If
            End If
            ' The end point gets the same free-end test and linking as the start point, mirrored.
            Dim dbcEnd As Point3d = dbc.EndPoint
            If allmias.Where(Function(x) TimGiaoCat.MinDist(x, dbcEnd, False) < 3.0).Count = 1 Then
                EDs.Princ("IntersectInSetMias: Check at end: " & Mat_Bang_Dam.EDs.ToXY(dbcEnd) & "/dbs=" & dbs.Count, "")
                Dim cnear = dbs.Where(Function(s) s <> dbc AndAlso
                                          Mat_Bang_Dam.Xdatas.IDNth(s, 1, "vallaVan.MBT.BEA.MIA") <> Mat_Bang_Dam.Xdatas.IDNth(dbc, 1, "vallaVan.MBT.BEA.MIA") AndAlso
                                          allmias.Where(Function(x) TimGiaoCat.MinDist(x, Coords.Near(dbcEnd, s.StartPoint, s.EndPoint), False) < 3.0).Count = 1).
                                OrderBy(Function(s) TimGiaoCat.MinDist(s, dbcEnd, False)).FirstOrDefault()
                If cnear IsNot Nothing AndAlso TimGiaoCat.MinDist(dbcEnd, cnear, False) < 1000.0 Then
                    EDs.Princ("=> cnear=" & cnear.ToString() & If(cnear Is Nothing, " null dbs=" & String.Join(",", dbs.[Select](Function(x) x.Handle.ToString())), Mat_Bang_Dam.EDs.ToXY(cnear.StartPoint) & "/" & Mat_Bang_Dam.EDs.ToXY(cnear.EndPoint)), "")
                    Dim pts = Curves.Intersects(dbc, cnear, Intersect.ExtendBoth)
                    If TimGiaoCat.ToList(pts).Any(Function(x) TimGiaoCat.MinDist(x, dbc, False) < 1000.0 AndAlso TimGiaoCat.MinDist(x, cnear, False) < 1000.0) Then
                        ExtendNotCrossing(dbc, cnear, dbcEnd.Near(pts), New List(Of WallInfor)())
                    Else
                        Dim p As Point3d = Coords.Near(dbcEnd, cnear.StartPoint, cnear.EndPoint)
                        If Maths.Eq(TimGiaoCat.MinDist(p, dbc, False), TimGiaoCat.MinDist(dbcEnd, cnear, False), 0.1) AndAlso
                            Maths.Eq(TimGiaoCat.MinDist(p, dbc, True), 0, 1.0) AndAlso
                            Maths.Eq(TimGiaoCat.MinDist(dbcEnd, cnear, True), 0, 1.0) Then
                            MCRTryExtendMB(dbc, p)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub ExtendNotCrossing(ByVal _c1 As Curve, ByVal _c2 As Curve, ByVal p As Point3d, ByVal ctlall As List(Of WallInfor))
        ' Clones let the extension be tried without touching the database curves until it passes.
        Dim c1 = TryCast(_c1.Clone(), Curve)
        Dim c2 = TryCast(_c2.Clone(), Curve)
        MCRTryExtendMB(c1, p)
        MCRTryExtendMB(c2, p)
        ' Wall curves that match either trial curve along its middle are excluded. notext is true
        ' when no remaining wall curve crosses either trial curve.
        Dim notext = Not ctlall.Where(Function(x) Not MatchCurveMB(c1, x.Curve, 0.1, 0.001) AndAlso Not MatchCurveMB(c2, x.Curve, 0.1, 0.001)).
                        Any(Function(x) Curves.IntersectP(x.Curve, c1, Intersect.OnBothOperands) OrElse Curves.IntersectP(x.Curve, c2, Intersect.OnBothOperands))
        If notext Then
            EDs.Princ("    => OK: to " & Mat_Bang_Dam.EDs.ToXY(p) & vbLf &
                  "c1.len=" & Curves.Length(c1) & "/" & Curves.Length(_c1) & " " & Mat_Bang_Dam.EDs.ToXY(c1.StartPoint) & " " & Mat_Bang_Dam.EDs.ToXY(c1.EndPoint) & vbLf &
                  " c2.len=" & Curves.Length(c2) & "/" & Curves.Length(_c2) & " " & Mat_Bang_Dam.EDs.ToXY(c2.StartPoint) & " " & Mat_Bang_Dam.EDs.ToXY(c2.EndPoint), "")
            MCRTryExtendMB(_c1, p)
            MCRTryExtendMB(_c2, p)
        End If
        ' The clones are never added to the database, so they are disposed here.
        If c1 IsNot Nothing Then c1.Dispose()
        If c2 IsNot Nothing Then c2.Dispose()
    End Sub

#Region "MCR-Rewrite"
    Private Function MatchCurveMB(ByVal c1 As Curve, ByVal parent As Curve, Optional ByVal delta As Double = 0.1, Optional ByVal tol As Double = 0.001) As Boolean
        ' Three points are sampled from the midpoint onward. For a curve of length 10 with delta
        ' 0.1, these are at distances 5.0, 5.1 and 5.2. All three must lie within tol of parent.
        Return TimGiaoCat.MinDist(c1.GetPointAtDist(Curves.Length(c1) * 0.5), parent, False) < tol AndAlso
               TimGiaoCat.MinDist(c1.GetPointAtDist(Curves.Length(c1) * 0.5 + delta), parent, False) < tol AndAlso
               TimGiaoCat.MinDist(c1.GetPointAtDist(Curves.Length(c1) * 0.5 + 2 * delta), parent, False) < tol
    End Function

    Private Sub MCRTryExtendMB(ByVal cv As Curve, ByVal p As Point3d)
        ' This decides which end moves when p already lies on the curve.
        Dim start_near As Boolean = p.DistanceTo(cv.StartPoint) < p.DistanceTo(cv.EndPoint)
        ' A point off the curve is handed to Curves.TryExtend.
        If TimGiaoCat.MinDist(cv, p, False) > 0.00001 Then
            Curves.TryExtend(cv, p)
        ElseIf TimGiaoCat.MinDist(cv, p, False) < 0.00001 AndAlso p.Dist2d(cv.StartPoint) > 0.001 AndAlso p.Dist2d(cv.EndPoint) > 0.001 Then
            Dim coors = Curves.Coordinates(cv)
            If start_near Then
                coors(0) = p
            Else
                coors(coors.Count - 1) = p
            End If
            Coords.[Set](cv, coors, Nothing)
        End If
    End Sub
#End Region
End Module
End Namespace
