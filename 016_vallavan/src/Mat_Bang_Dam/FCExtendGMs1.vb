' Extends the tagged outline curves of foundation strips so that neighbouring outlines meet at
' their corners. FCIDSBy gathers, in one transaction, the tagged dimensions that stand for strips
' and the tagged outline curves. It opens the selected outlines for write and hands everything to
' IntersectInSetMiasGM1. That routine first joins pairs whose near ends are both unconnected,
' within a reach taken from the widest strip. It then retries from each free start or end towards
' the nearest free end of another outline. First-pass joins are checked by ExtendNotCrossing
' against the strip curves, and every end move is done by MCRTryExtendMB.
Imports Microsoft.VisualBasic.Logging
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.LayerManager

Namespace Mat_Bang_Dam
    Friend Module FCExtendGMs1

        '''<summary> extend GMs phan them</summary>
        Public Sub FCIDSGM1(ids As ObjectIdCollection, Optional find_outside As Boolean = True)
            ' Strips are the GiangMong objects read from the tagged dimensions. Their curve and W
            ' value feed the crossing check and the extension reach, while XMIA1 picks which
            ' outline curves may be moved.
            FCIDSBy(ids, find_outside, GiangMong.XName, GiangMong.XMIA1, Function(o)
                                                                                         Dim gm = GiangMong.ReadFrom(o)
                                                                                         Return Tuple.Create(gm.Curve, gm.W)
                                                                                     End Function)
        End Sub
        ''' <summary>
        ''' The tie beams' upper outlines (MIA), extended like FCIDSGM1 extends the lower ones.
        ''' </summary>
        <Extension>
        Public Sub FCIDSGM(ids As ObjectIdCollection, Optional find_outside As Boolean = True)
            ' Same flow as FCIDSGM1, but the outlines tagged XMIA are moved and B is used as the
            ' strip width, so the reach follows the largest B.
            FCIDSBy(ids, find_outside, GiangMong.XName, GiangMong.XMIA, Function(o)
                                                                                         Dim gm = GiangMong.ReadFrom(o)
                                                                                         Return Tuple.Create(gm.Curve, gm.B)
                                                                                     End Function)
        End Sub
        ''' <summary>
        ''' Extends the outline curves tagged miaApp of the strips (dimensions tagged dimApp) so
        ''' that they meet; readStrip gives a strip's centre curve and its width.
        ''' </summary>
        Public Sub FCIDSBy(ids As ObjectIdCollection, find_outside As Boolean, dimApp As String, miaApp As String, readStrip As Func(Of DBObject, Tuple(Of Curve, Double)))
            EDs.Princ("FCIDS: ids=" & ids.Count, "")
            ' An empty selection ends the command before any transaction is started.
            If ids.Count < 1 Then Exit Sub
            Dim doc = Application.DocumentManager.MdiActiveDocument
            Dim ed = doc.Editor()
            Dim db = doc.Database()
            ' With find_outside, the strips are every dimension in the drawing carrying dimApp
            ' xdata (group 0 filters the type, -3 and 1001 filter the xdata application).
            ' Otherwise the selected ids themselves are read as strips.
            Dim ids_dim As List(Of ObjectId) = If(find_outside, EDs.SelectAll(ed, New Object() {0, "*Dimension", -3, 1001, dimApp}), ObjectIdExtensions.ToList(ids))
            ' The pattern *LINE,ARC matches arcs and every type name ending in LINE, so tagged
            ' lines and polylines are found. Without find_outside, only the selected outlines take
            ' part in connection checks.
            Dim ids_mias As List(Of ObjectId) = If(find_outside, EDs.SelectAll(ed, New Object() {0, "*LINE,ARC", -3, 1001, miaApp}), New List(Of ObjectId))
            Dim dbs_extend As New List(Of Curve) 'List of mias to be extended
            Using dbi = db.TransactionManager.StartTransaction()
                ' These curves are opened for write in the same transaction, so a selected curve
                ' fetched again below is the same instance and can be compared and extended.
                Dim allmias = DBObjectCollections.ToList(Of Curve)(ids_mias, dbi, OpenMode.ForWrite, Nothing)

                'them cac mia duoc chon
                For Each id As ObjectId In ids
                    Dim ent = TryCast(dbi.GetObject(id, OpenMode.ForRead), Entity)
                    If ent Is Nothing Then Continue For
                    Dim dim1 = TryCast(ent, RotatedDimension)
                    Dim dbc = TryCast(ent, Curve)
                    ' A tagged rotated dimension in the selection is already read as a strip
                    ' through ids_dim, so this branch only keeps it out of the outline lists.
                    If ent.GetXDataForApplication(dimApp) IsNot Nothing AndAlso dim1 IsNot Nothing Then
                    ElseIf ent.GetXDataForApplication(miaApp) IsNot Nothing AndAlso dbc IsNot Nothing Then
                        ' Only selected outlines go into dbs_extend and may be moved. allmias,
                        ' which also holds unselected ones, is used to tell whether an end is
                        ' already connected.
                        If Not ent.IsWriteEnabled Then ent.UpgradeOpen()
                        dbs_extend.Add(dbc)
                        If Not ids_mias.Contains(id) Then allmias.Add(dbc)
                    End If
                Next
                ' The query is lazy. ToList on the next line runs readStrip while the transaction
                ' is still open, and strips whose curve is Nothing are dropped.
                Dim dbs = ids_dim.Select(Function(x) readStrip(dbi.GetObject(x, OpenMode.ForRead)))
                Dim ctlall As List(Of Tuple(Of Curve, Double)) = dbs.Where(Function(x) x.Item1 IsNot Nothing).ToList
                IntersectInSetMiasGM1(dbs_extend, allmias, ctlall, miaApp)
                ' Committing keeps the extensions made to the write-opened curves.
                dbi.Commit()
            End Using
        End Sub
        ''' <summary> kéo mở rộng các mia.</summary>
        Private Sub IntersectInSetMiasGM1(dbs As List(Of Curve), allmias As List(Of Curve), ctlall As List(Of Tuple(Of Curve, Double)), miaApp As String)
            Dim intersectInforms As New List(Of IntersectInform)
            EDs.Princ("\nIntersectInSetMias: dbs=" & dbs.Count, "")
            ' Connecting needs at least two movable outlines.
            If dbs.Count < 2 Then Exit Sub
            'Stp 1:'Kéo để trùng với lộc
            ' With no strip given, the widest strip counts as 0 wide, leaving the 20 margin.
            Dim dExtend = 1.5 * (ctlall.Select(Function(x) x.Item2).DefaultIfEmpty().Max() + 20)
            ' Each unordered pair is visited once.
            For i = 0 To dbs.Count - 1 - 1
                For j = i + 1 To dbs.Count - 1
                    Dim dbi = dbs(i)
                    Dim dbj = dbs(j)
                    If dbi Is Nothing OrElse dbj Is Nothing OrElse dbi = dbj Then Continue For
                    'Xu ly truoc khi kéo dai 2 mia
                    Dim ptsi As List(Of Point3d) = TimGiaoCat.ToList(TimGiaoCat.IntersectWithTol(dbi, dbj, 0.01))
                    Dim pis As Point3d
                    ' Pairs already meeting within 0.01 get no change.
                    If ptsi.Count > 0 Then
                        pis = ptsi.OrderBy(Function(x) TimGiaoCat.MinDist(dbi, x, False)).FirstOrDefault
                    Else
                        ' Otherwise intersections are searched with the wider tolerance
                        ' 1.5*dExtend (720 for the example above), and the one nearest dbi is
                        ' taken.
                        ptsi = TimGiaoCat.ToList(TimGiaoCat.IntersectWithTol(dbi, dbj, 1.5 * dExtend)) 'giao truoc khi keo dai
                        If ptsi.Count > 0 Then
                            pis = ptsi.OrderBy(Function(x) TimGiaoCat.MinDist(dbi, x, False)).FirstOrDefault
                            Dim pEnd = Coords.Near(pis, dbi.StartPoint, dbi.EndPoint)
                            ' An end counts as joined when at least two outlines, itself and
                            ' another, touch it within 1. A pair is extended only when both near
                            ' ends are still free, so finished corners are left alone.
                            If Not (allmias.Where(Function(x) Curves.IsConnectedTo(x, pEnd, 1)).Count < 2) Then Continue For
                            pEnd = Coords.Near(pis, dbj.StartPoint, dbj.EndPoint)
                            If Not (allmias.Where(Function(x) Curves.IsConnectedTo(x, pEnd, 1)).Count < 2) Then Continue For
                            ExtendNotCrossing(dbi, dbj, pis, ctlall)
                        End If
                    End If
                Next
            Next

            'Xu ly bo sung de giao
            EDs.Princ("\nTryToConnect on Straight:", "")
            ' Second pass: an end is free when exactly one outline, the curve itself, lies within
            ' 3 of it.
            For Each dba In dbs
                'Move if start is free
                Dim len = Curves.Length(dba)
                Dim p1 = dba.StartPoint
                Dim p2 As Point3d
                If allmias.Where(Function(x) TimGiaoCat.MinDist(x, p1, False) < 3).Count = 1 Then
                    EDs.Princ("IntersectInSetMias: Check at start: " & EDs.ToXY(p1) & "/dbs=" & dbs.Count, "")
                    ' The partner is the nearest other selected outline whose first xdata id under
                    ' miaApp differs and whose end closest to p1 is also free.
                    Dim dbj = dbs.Where(Function(x) x <> dba AndAlso
                                            Xdatas.IDNth(x, 1, miaApp) <> Xdatas.IDNth(dba, 1, miaApp) AndAlso
                                            allmias.Where(Function(s) TimGiaoCat.MinDist(s, Coords.Near(p1, x.StartPoint, x.EndPoint), False) < 3).Count = 1) _
                                 .OrderBy(Function(x) TimGiaoCat.MinDist(x, p1, False)).FirstOrDefault
                    ' Within reach dExtend, the intersection of both curves extended is tried
                    ' first. Only points within dExtend of both curves are kept.
                    If dbj IsNot Nothing AndAlso TimGiaoCat.MinDist(p1, dbj, False) < dExtend Then
                        Dim cets1 = Curves.Intersects(dba, dbj, Intersect.ExtendBoth)
                        Dim ptsnew = TimGiaoCat.ToList(cets1).Where(Function(x) TimGiaoCat.MinDist(x, dba, False) < dExtend AndAlso TimGiaoCat.MinDist(x, dbj, False) < dExtend).ToList
                        If ptsnew.Any Then
                            ' An empty strip list makes the crossing check always pass, so both
                            ' ends move to the kept point nearest p1.
                            ExtendNotCrossing(dba, dbj, Point3dExtensions.Near(p1, ptsnew), New List(Of Tuple(Of Curve, Double)))
                        Else
                            ' With no usable intersection, such as two parallel lines, dba alone
                            ' is lengthened to the partner's near end. This happens only if the
                            ' gaps measured both ways agree within 0.1 and both flagged distances
                            ' are within 1 of zero.
                            Dim ptj = Coords.Near(p1, dbj.StartPoint, dbj.EndPoint)
                            If Maths.Eq(TimGiaoCat.MinDist(ptj, dba, False), TimGiaoCat.MinDist(p1, dbj, False), 0.1) AndAlso
                                Maths.Eq(TimGiaoCat.MinDist(ptj, dba, True), 0, 1) AndAlso
                                Maths.Eq(TimGiaoCat.MinDist(p1, dbj, True), 0, 1) Then
                                MCRTryExtendMB(dba, ptj)
                            End If
                        End If
                    End If
                End If

                'Move if end is free
                p2 = dba.EndPoint
                ' The end is checked after the start, on dba as possibly already changed by the
                ' start step.
                If allmias.Where(Function(x) TimGiaoCat.MinDist(x, p2, False) < 3).Count = 1 Then
                    EDs.Princ("IntersectInSetMias: Check at end: " & EDs.ToXY(p2) & "/dbs=" & dbs.Count, "")
                    Dim dbj = dbs.Where(Function(x) x <> dba AndAlso
                                            Xdatas.IDNth(x, 1, miaApp) <> Xdatas.IDNth(dba, 1, miaApp) AndAlso
                                            allmias.Where(Function(s) TimGiaoCat.MinDist(s, Coords.Near(p2, x.StartPoint, x.EndPoint), False) < 3).Count = 1) _
                                 .OrderBy(Function(x) TimGiaoCat.MinDist(x, p2, False)).FirstOrDefault
                    If dbj IsNot Nothing AndAlso TimGiaoCat.MinDist(p2, dbj, False) < dExtend Then
                        Dim cets1 = Curves.Intersects(dba, dbj, Intersect.ExtendBoth)
                        Dim ptsnew = TimGiaoCat.ToList(cets1).Where(Function(x) TimGiaoCat.MinDist(x, dba, False) < dExtend AndAlso TimGiaoCat.MinDist(x, dbj, False) < dExtend).ToList
                        If ptsnew.Any Then
                            ExtendNotCrossing(dba, dbj, Point3dExtensions.Near(p2, ptsnew), New List(Of Tuple(Of Curve, Double)))
                        Else
                            Dim ptj = Coords.Near(p2, dbj.StartPoint, dbj.EndPoint)
                            If Maths.Eq(TimGiaoCat.MinDist(ptj, dba, False), TimGiaoCat.MinDist(p2, dbj, False), 0.1) AndAlso
                                Maths.Eq(TimGiaoCat.MinDist(ptj, dba, True), 0, 1) AndAlso
                                Maths.Eq(TimGiaoCat.MinDist(p2, dbj, True), 0, 1) Then
                                MCRTryExtendMB(dba, ptj)
                            End If
                        End If
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Tries the extension on clones first. Both clones are moved to p, and the originals are
        ''' changed only when no strip curve, other than those a clone lies along, crosses either
        ''' clone. The clones are disposed afterwards.
        ''' </summary>
        Private Sub ExtendNotCrossing(_c1 As Curve, _c2 As Curve, p As Point3d, ctlall As List(Of Tuple(Of Curve, Double)))
            Dim c1 = TryCast(_c1.Clone, Curve)
            Dim c2 = TryCast(_c2.Clone, Curve)
            MCRTryExtendMB(c1, p)
            MCRTryExtendMB(c2, p)
            ' Strips matched by MatchCurveMB are skipped so that a clone is not rejected for
            ' crossing the curve it lies on.
            Dim ok = Not ctlall.Where(Function(x) Not MatchCurveMB(c1, x.Item1, 0.1, 0.001) AndAlso Not MatchCurveMB(c2, x.Item1, 0.1, 0.001)).Any(Function(x) (Curves.IntersectP(x.Item1, c1, Intersect.OnBothOperands)) OrElse (Curves.IntersectP(x.Item1, c2, Intersect.OnBothOperands)))
            If ok Then
                EDs.Princ("    => OK: to " & EDs.ToXY(p) & vbLf &
                      "c1.len=" & Curves.Length(c1) & "/" & Curves.Length(_c1) & " " & EDs.ToXY(c1.StartPoint) & " " & EDs.ToXY(c1.EndPoint) & vbLf &
                      " c2.len=" & Curves.Length(c2) & "/" & Curves.Length(_c2) & " " & EDs.ToXY(c2.StartPoint) & " " & EDs.ToXY(c2.EndPoint), "")
                MCRTryExtendMB(_c1, p)
                MCRTryExtendMB(_c2, p)
            End If
            c1.Dispose()
            c2.Dispose()
        End Sub
        ''' <summary>
        ''' A curve is taken to lie on parent when three points from its midpoint on are each within
        ''' tol of parent. For example, length 10 with the default delta samples distances 5, 5.1
        ''' and 5.2.
        ''' </summary>
        Private Function MatchCurveMB(c1 As Curve, parent As Curve, Optional delta As Double = 0.1, Optional tol As Double = 0.001) As Boolean
            'xét 3 đểm [L/2, L/2 + delta, L/2 + 2 delta]
            Return (TimGiaoCat.MinDist(c1.GetPointAtDist(Curves.Length(c1) * 0.5), parent, False) < tol) AndAlso
                (TimGiaoCat.MinDist(c1.GetPointAtDist(Curves.Length(c1) * 0.5 + delta), parent, False) < tol) AndAlso
                (TimGiaoCat.MinDist(c1.GetPointAtDist(Curves.Length(c1) * 0.5 + 2 * delta), parent, False) < tol)
        End Function
        ''' <summary>
        ''' Moves whichever end of cv is nearer to p.
        ''' </summary>
        Private Sub MCRTryExtendMB(cv As Curve, p As Point3d) 'V26_mb
            Dim start = p.DistanceTo(cv.StartPoint) < p.DistanceTo(cv.EndPoint)
            ' When p is off the curve by more than 1e-5, the curve is lengthened through
            ' Curves.TryExtend.
            If TimGiaoCat.MinDist(cv, p, False) > 0.00001 Then
                Curves.TryExtend(cv, p)
            ElseIf TimGiaoCat.MinDist(cv, p, False) < 0.00001 AndAlso Point3dExtensions.Dist2d(p, cv.StartPoint) > 0.001 AndAlso Point3dExtensions.Dist2d(p, cv.EndPoint) > 0.001 Then
                Dim pts = Curves.Coordinates(cv)
                If (start) Then
                    pts(0) = p
                Else
                    pts(pts.Count - 1) = p
                End If
                Coords.Set(cv, pts, Nothing)
            End If
        End Sub
    End Module
End Namespace
