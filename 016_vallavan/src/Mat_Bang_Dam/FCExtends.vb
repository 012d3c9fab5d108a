' Extends or trims beam axis curves so that axes which nearly meet end at a common point. FCIDS
' collects the axes tagged with MIVELIA.MBD.BEA.MIA xdata from the given ids, and the beam
' dimensions tagged MIVELIA.MBD.BEA (from the whole drawing or from the ids). Inside one write
' transaction it passes them to IntersectInSetMias. That routine first joins each close pair of
' axes at an exact or tolerant intersection, then links free axis ends to a nearby free end of
' another beam. Each geometry change goes through ExtendNotCrossing or MCRTryExtend, so the curves
' must already be open for write.
Imports System.Data.SqlClient
Imports System.Reflection
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports vallavan.CadUtils.Utils
Imports System.Windows.Forms
Imports vallavan.App.NET

Namespace Mat_Bang_Dam
Module FCExtends
    ''' <summary>
    ''' With find_outside set, the search space is every tagged dimension and axis in the drawing;
    ''' otherwise only the passed ids count as beams and no extra axes are added.
    ''' </summary>
    Public Sub FCIDS(ids As ObjectIdCollection, find_outside As Boolean)
        EDs.Princ("FCIDS: ids=" & ids.Count, "")
        ' An empty selection returns before any transaction is opened.
        If ids.Count < 1 Then Return
        Dim acDoc As Document = Acad.DocumentManager.MdiActiveDocument
        Dim ed As Editor = acDoc.Editor
        Dim db As Database = acDoc.Database
        ' The filter pairs are DXF codes: 0 for entity type and -3/1001 for the xdata application
        ' name.
        Dim all = If(find_outside, EDs.SelectAll(ed, 0, "*Dimension", -3, 1001, "MIVELIA.MBD.BEA"), ids.ToList())
        ' The "*LINE,ARC" wildcard selects any curve type whose name ends in LINE, as well as
        ' arcs.
        Dim allmias = If(find_outside, EDs.SelectAll(ed, 0, "*LINE,ARC", -3, 1001, "MIVELIA.MBD.BEA.MIA"), New List(Of ObjectId))

        Dim allbeas = New List(Of BeamInfor)
        Dim cMias = New List(Of Curve)
        Dim dm As RotatedDimension = Nothing

        Dim cv As Curve = Nothing
        Dim ctlall As List(Of BeamInfor)
        Using tx As Transaction = db.TransactionManager.StartTransaction()
            ' Drawing-wide axes are opened ForWrite here because IntersectInSetMias may extend any
            ' of them, not only the selected ones.
            Dim _allmias = allmias.ToList(Of Curve)(tx, OpenMode.ForWrite, Nothing)
            For Each i As Object In ids
                Dim id = CType(i, ObjectId)
                Dim e = TryCast(tx.GetObject(id, OpenMode.ForRead), Entity)
                If e Is Nothing Then Continue For
                dm = TryCast(e, RotatedDimension)
                cv = TryCast(e, Curve)
                Dim xd = e.GetXDataForApplication("MIVELIA.MBD.BEA")
                ' Tagged rotated dimensions are beams, not axes, so they are skipped; they reach
                ' the beam list through all.
                If xd IsNot Nothing AndAlso dm IsNot Nothing Then
                    Continue For
                End If
                xd = e.GetXDataForApplication("MIVELIA.MBD.BEA.MIA")
                If xd IsNot Nothing AndAlso cv IsNot Nothing Then
                    ' The upgrade is needed because later extensions modify these selected axes in
                    ' place.
                    If Not e.IsWriteEnabled Then e.UpgradeOpen()
                    cMias.Add(cv)
                    ' A selected axis missing from the drawing-wide set is appended, so the
                    ' free-end checks against allmias still see it.
                    If Not allmias.Contains(id) Then
                        _allmias.Add(cv)
                    End If
                End If
            Next
            ' Beam records without a curve are dropped, so every entry in ctlall can be tested for
            ' crossings.
            Dim tmp = all.Select(Function(x) BeamInfor.ReadFrom(tx.GetObject(x, OpenMode.ForRead)))
            ctlall = tmp.Where(Function(x) x.Curve IsNot Nothing).ToList()
            Dim _res = FCExtends.IntersectInSetMias(cMias, _allmias, ctlall)

            ' The commit keeps every extension made during IntersectInSetMias; the returned
            ' intersection list is not used further here.
            tx.Commit()
        End Using

    End Sub
    'Kiem tra giao nhau
    Public Function IntersectInSetMias(dbs As List(Of Curve), allmias As List(Of Curve), ctlall As List(Of BeamInfor)) As List(Of IntersectInform)
        Dim res = New List(Of IntersectInform)
        EDs.Princ(vbLf & "IntersectInSetMias: dbs=" & dbs.Count, "")
        ' Fewer than two axes cannot form a pair, so an empty list is returned.
        If dbs.Count < 2 Then Return res
        Dim n = dbs.Count
        ' Each unordered pair (i, j) with i < j is visited once.
        For i As Integer = 0 To n - 1 - 1
            For j As Integer = i + 1 To n - 1
                Dim c1 = dbs(i)
                Dim c2 = dbs(j)
                If c1 IsNot Nothing AndAlso c2 IsNot Nothing AndAlso Not c1 = c2 Then

                    Dim d As Double = Point3dExtensions.Dist2d(Curves.MidPoint(c1), Curves.MidPoint(c2))

                    ' The pair is skipped when its midpoints lie more than 0.51 times the summed
                    ' lengths apart. For lengths 1000 and 2000 the limit is 1530, so pairs that
                    ' could not meet after a modest extension are rejected cheaply.
                    If Not d > 0.51 * (Curves.Length(c1) + Curves.Length(c2)) Then

                        Dim pts = TimGiaoCat.ToList(TimGiaoCat.IntersectWith(c1, c2, Intersect.OnBothOperands))
                        If pts.Count > 0 Then
                            ' Axes that already cross only have the point recorded; they are not
                            ' extended.
                            Dim pt = pts.OrderBy(Function(x) TimGiaoCat.MinDist(c1, x, False)).ToArray()(0)
                            res.Add(New IntersectInform(pt, dbs(i), dbs(j)))
                        Else
                            ' An axis maps to its beam through the first object id in its
                            ' MIVELIA.MBD.BEA.MIA xdata.
                            Dim b1 = ctlall.FirstOrDefault(Function(x) x.ObjectId = Xdatas.IDNth(c1, 1, "MIVELIA.MBD.BEA.MIA"))
                            Dim b2 = ctlall.FirstOrDefault(Function(x) x.ObjectId = Xdatas.IDNth(c2, 1, "MIVELIA.MBD.BEA.MIA"))
                            ' The tolerance is four times the wider beam width, with 500 used for
                            ' an unmatched beam. For example, B=300 and no match gives 4*500 =
                            ' 2000, searched with 2003.
                            Dim d2 = 4 * Maths.Max(If(b1 IsNot Nothing, b1.B, 500), If(b2 IsNot Nothing, b2.B, 500))
                            EDs.Princ("d=" & d2 & " + i=" & i & " j=" & j, "")
                            pts = TimGiaoCat.ToList(TimGiaoCat.IntersectWithTol(c1, c2, d2 + 3))
                            If pts.Count > 0 Then
                                Dim pt = pts.OrderBy(Function(x) TimGiaoCat.MinDist(c1, x, False)).FirstOrDefault()
                                ' The extension is made only when the extended axes would not
                                ' cross another beam.
                                ExtendNotCrossing(c1, c2, pt, ctlall)
                                res.Add(New IntersectInform(pt, dbs(i), dbs(j)))
                            End If
                        End If
                    End If

                End If
            Next
        Next
        EDs.Princ(vbLf & "TryToConnect on Straight:", "")
        ' The second pass joins axis ends that still touch no other axis.
        For Each c In dbs
            Dim a1 = Curves.Length(c)
            ' The detailed trace is printed only for small sets, to limit console output.
            If dbs.Count < 20 Then
                EDs.Princ(vbLf & "IntersectInSetMias: Check " & EDs.ToXY(c) & " Count=" & dbs.Where(
                    Function(x) TimGiaoCat.MinDist(x, c.StartPoint(), False) < 3
                ).Count() & "/" & allmias.Where(
                    Function(x) TimGiaoCat.MinDist(x, c.EndPoint(), False) < 3
                ).Count(), "")
            End If
            Dim sp = c.StartPoint()

            ' An end counts as free when exactly one axis in allmias lies within 3 units of it,
            ' which is the axis itself.
            Dim lsp = allmias.Where(Function(x) TimGiaoCat.MinDist(x, sp, False) < 3)
            If lsp.Count() = 1 Then
                EDs.Princ("IntersectInSetMias: Check at start: " & EDs.ToXY(sp) & "/dbs=" & dbs.Count, "")
                ' The candidate must belong to another beam (a different first xdata id). Its end
                ' nearer sp must also be free, and the closest such candidate is taken.
                Dim cnear = dbs.Where(Function(x) x <> c AndAlso Xdatas.IDNth(x, 1, "MIVELIA.MBD.BEA.MIA") <> Xdatas.IDNth(c, 1, "MIVELIA.MBD.BEA.MIA") AndAlso allmias.Where(Function(s) TimGiaoCat.MinDist(s, Coords.Near(sp, x.StartPoint, x.EndPoint()), False) < 3).Count() = 1).OrderBy(Function(x) TimGiaoCat.MinDist(x, sp, False)).FirstOrDefault()
                EDs.Princ("=> cnear=" & If(cnear Is Nothing, " null dbs=" & String.Join(",", dbs.Select(Function(x) x.Handle)), EDs.ToXY(cnear)), "")
                ' Ends more than 1000 units apart are not linked.
                If cnear IsNot Nothing AndAlso TimGiaoCat.MinDist(sp, cnear, False) < 1000 Then
                    Dim pt1 = Curves.Intersects(c, cnear, Intersect.ExtendBoth)
                    ' Extended-line intersections farther than 1000 from either curve are
                    ' discarded, so near-parallel axes do not jump to a distant point.
                    Dim ptsnew = TimGiaoCat.ToList(pt1).Where(Function(x) TimGiaoCat.MinDist(x, c, False) < 1000 AndAlso TimGiaoCat.MinDist(x, cnear, False) < 1000)
                    If ptsnew.Any() Then
                        ' An empty beam list means ExtendNotCrossing skips the crossing check
                        ' here.
                        ExtendNotCrossing(c, cnear, Point3dExtensions.Near(sp, ptsnew.ToList()), New List(Of BeamInfor))
                    Else
                        ' When no usable intersection exists, the axes are treated as lying in
                        ' line, and c is stretched to the near end of cnear.
                        Dim np = Coords.Near(sp, cnear.StartPoint, cnear.EndPoint())
                        ' Stretching requires the gap to measure the same both ways within 0.1,
                        ' with both True-flag distances within 1 of zero.
                        If Maths.Eq(TimGiaoCat.MinDist(np, c, False), TimGiaoCat.MinDist(sp, cnear, False), 0.1) AndAlso
                            Maths.Eq(TimGiaoCat.MinDist(np, c, True), 0, 1) AndAlso Maths.Eq(TimGiaoCat.MinDist(sp, cnear, True), 0, 1) Then
                            MCRTryExtend(c, np)
                        End If
                    End If
                End If
            End If
            ' The end point goes through the same free-end test and linking as the start point.
            Dim ep = c.EndPoint()
            Dim lep = allmias.Where(Function(x) TimGiaoCat.MinDist(x, ep, False) < 3)
            If lep.Count() = 1 Then
                EDs.Princ("IntersectInSetMias: Check at end: " & EDs.ToXY(ep) & "/dbs=" & dbs.Count, "")
                Dim cnear = dbs.Where(Function(x) x <> c AndAlso Xdatas.IDNth(x, 1, "MIVELIA.MBD.BEA.MIA") <> Xdatas.IDNth(c, 1, "MIVELIA.MBD.BEA.MIA") AndAlso allmias.Where(Function(s) TimGiaoCat.MinDist(s, Coords.Near(ep, x.StartPoint, x.EndPoint()), False) < 3).Count() = 1).OrderBy(Function(x) TimGiaoCat.MinDist(x, ep, False)).FirstOrDefault()
                EDs.Princ("=> cnear=" & If(cnear Is Nothing, " null dbs=" & String.Join(",", dbs.Select(Function(x) x.Handle)), EDs.ToXY(cnear)), "")
                If cnear IsNot Nothing AndAlso TimGiaoCat.MinDist(ep, cnear, False) < 1000 Then
                    Dim pt1 = Curves.Intersects(c, cnear, Intersect.ExtendBoth)
                    Dim ptsnew = TimGiaoCat.ToList(pt1).Where(Function(x) TimGiaoCat.MinDist(x, c, False) < 1000 AndAlso TimGiaoCat.MinDist(x, cnear, False) < 1000)
                    If ptsnew.Any() Then
                        ExtendNotCrossing(c, cnear, Point3dExtensions.Near(ep, ptsnew.ToList()), New List(Of BeamInfor))
                    Else
                        Dim np = Coords.Near(ep, cnear.StartPoint, cnear.EndPoint())
                        If Maths.Eq(TimGiaoCat.MinDist(np, c, False), TimGiaoCat.MinDist(ep, cnear, False), 0.1) AndAlso
                            Maths.Eq(TimGiaoCat.MinDist(np, c, True), 0, 1) AndAlso Maths.Eq(TimGiaoCat.MinDist(ep, cnear, True), 0, 1) Then
                            MCRTryExtend(c, np)
                        End If
                    End If
                End If
            End If
        Next
        Return res
    End Function
    ''' <summary>
    ''' Trial copies are extended first, so the real curves change only when both extensions clear
    ''' all other beams.
    ''' </summary>
    Private Sub ExtendNotCrossing(_c1 As Curve, _c2 As Curve, p As Point3d, ctlall As List(Of BeamInfor))
        Dim newc1 As Curve = TryCast(_c1.Clone(), Curve), newc2 As Curve = TryCast(_c2.Clone(), Curve)
        MCRTryExtend(newc1, p)
        MCRTryExtend(newc2, p)
        ' Beams whose curve matches either trial copy are the two axes' own beams and are ignored.
        ' Any other beam curve crossing a copy vetoes the extension.
        Dim _ok = Not ctlall.Where(Function(x) Not FCExtends.MatchCurve(newc1, x.Curve) AndAlso Not FCExtends.MatchCurve(newc2, x.Curve)).Any(Function(x) Curves.IntersectP(x.Curve, newc1, Intersect.OnBothOperands) OrElse Curves.IntersectP(x.Curve, newc2, Intersect.OnBothOperands))
        If _ok Then
            EDs.Princ("    => OK: to " & EDs.ToXY(p) & vbLf & "c1.len=" & Curves.Length(newc1) & "/" & Curves.Length(_c1) & " " &
                    EDs.ToXY(newc1.StartPoint) & " " & EDs.ToXY(newc1.EndPoint) & vbLf & " c2.len=" & Curves.Length(newc2) & "/" & Curves.Length(_c2) & " " &
                    EDs.ToXY(newc2.StartPoint) & " " & EDs.ToXY(newc2.EndPoint), "")
            ' The originals take the same extension the copies passed with.
            MCRTryExtend(_c1, p)
            MCRTryExtend(_c2, p)
        End If
        ' The clones were never added to the database, so they are disposed here.
        newc1.Dispose()
        newc2.Dispose()
    End Sub
    ''' <summary>
    ''' Two sample points on c1 are tested: the midpoint and the point delta beyond it along the
    ''' curve. Both must lie within tol of parent.
    ''' </summary>
    Public Function MatchCurve(c1 As Curve, parent As Curve, Optional delta As Double = 0.1, Optional tol As Double = 0.001) As Boolean

        Return TimGiaoCat.MinDist(c1.GetPointAtDist(Curves.Length(c1) * 0.5), parent, False) < tol AndAlso
            TimGiaoCat.MinDist(c1.GetPointAtDist((Curves.Length(c1) * 0.5) + delta), parent, False) < tol AndAlso
            TimGiaoCat.MinDist(c1.GetPointAtDist((Curves.Length(c1) * 0.5) + delta), parent, False) < tol
    End Function
    ''' <summary>
    ''' As an extension method, it can also be called as cv.MCRTryExtend(p).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub MCRTryExtend(cv As Curve, p As Point3d)
        ' The flag chooses which end moves when p already lies on the curve.
        Dim flag = p.DistanceTo(cv.StartPoint) < p.DistanceTo(cv.EndPoint)
        ' A point off the curve is handled by Curves.TryExtend.
        If TimGiaoCat.MinDist(cv, p, False) > 0.00001 Then
            Curves.TryExtend(cv, p)
        ElseIf TimGiaoCat.MinDist(cv, p, False) < 0.00001 Then
            ' A point inside the curve span moves the nearer end onto p, which shortens the curve.
            ' For a line (0,0)-(10,0) and p=(3,0), the start becomes (3,0), giving a length of 7.
            ' A point within 0.001 of an end leaves the curve unchanged.
            If Point3dExtensions.Dist2d(p, cv.StartPoint) > 0.001 AndAlso Point3dExtensions.Dist2d(p, cv.EndPoint()) > 0.001 Then
                Dim coods = Curves.Coordinates(cv)
                If flag Then
                    coods(0) = p
                Else
                    coods(coods.Count - 1) = p
                End If
                Coords.[Set](cv, coods, Nothing)
            End If
        End If
    End Sub

End Module
End Namespace
