' Builds offset edge lines for beam dimensions in the active drawing, then draws connector lines
' between joined beams and end-cap lines at free beam ends. MB_apply1 reads each selected
' RotatedDimension as a MongBang, appends its left and right edges tagged with the
' MIVELIA.MBD.FOU.MIA1 xdata, and commits. It then optionally gathers neighbouring dimensions and
' their edges, passes the set through the crossing-trim and extend steps, and finally runs
' FillTheConsoleMB1 and FillConnectMB1 on the same dimensions. Those two open their own
' transactions and find earlier lines again only by their xdata application names, so they depend
' on the tags written by the preceding steps.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices.ComTypes
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module MBApply1
    ''' <summary>
    ''' Returns the ids of beams that got edges plus every edge curve created, extended by the
    ''' optional outside search. An empty input returns an empty list before any transaction starts.
    ''' An entity that is not a RotatedDimension, or measures under 10, is skipped entirely. A beam
    ''' with B of 1 or less still goes to the fill steps through mbids, but gets no edges and is not
    ''' added to the result here.
    ''' </summary>
    Function MB_apply1(ids As ObjectIdCollection, find_outside As Boolean) As List(Of ObjectId)
        Dim re As New List(Of ObjectId)()

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        EDs.Princ(vbLf & vbLf & "MCR_apply: ids=" & ids.Count, "")
        If (ids.Count < 1) Then
            Return re
        End If

        ' Holds every usable dimension whatever its B, unlike re, which only gets beams that
        ' receive edges.
        Dim mbids As New List(Of ObjectId)()
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim curSpace As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)

            For Each id As ObjectId In ids
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForWrite), RotatedDimension)
                If rd Is Nothing OrElse rd.Measurement < 10 Then Continue For
                mbids.Add(id)

                Dim xrb As MongBang = MongBang.ReadFrom(rd)
                EDs.Princ("MCR_apply: Beam " & xrb.Name & " " & xrb.B & "x" & xrb.H & " " & xrb.P01.ToXY(xrb.P02), "")

                If xrb.B > 1 Then
                    re.Add(id)
                    Dim cvs As List(Of Curve) = GetOffsetBeamMB1(xrb)
                    If cvs.Count = 2 Then
                        For Each cv In cvs
                            ' Overrides the ByLayer colour that GetOffsetBeamMB1 set, and only for
                            ' a developer session.
                            If EDs.isDeveloper Then cv.ColorIndex = 8
                            cv.SetLayer(mdl_setup_sxcad.LA_BT)
                            ' Links the edge back to its dimension. FillConnectMB1 and
                            ' GetMIAAndCTLbyCTLMB1 later find edges through this tag and read the
                            ' linked id with IDNth(1, ...).
                            cv.AddXdata("MIVELIA.MBD.FOU.MIA1", rd.Handle)
                            re.Add(curSpace.AppendEntity(cv))
                            tr.AddNewlyCreatedDBObject(cv, True)
                        Next
                    Else
                        EDs.Princ(" cvs = " & cvs.Count, "")
                    End If
                Else
                    EDs.Princ("MCR_apply: Beam " & xrb.Name & " " & xrb.B & "x" & xrb.H, "")
                End If
            Next
            ' The commit comes before the trim, extend and fill steps, which read the new edges
            ' back from the drawing.
            tr.Commit()
        End Using

        ' Adds dimensions that touch the input ones, together with their tagged edges, so the trim
        ' below also sees those neighbours.
        If find_outside Then re.AddIfs(GetMIAAndCTLbyCTLMB1(ids.ToList))
        ' The trimmed set from the crossing step is what the extend step works on.
        Dim ids_tcs As ObjectIdCollection = UTCrossingMB1.UT_CrossingTrimMB1(re)
        FCExtendMBs1.FCIDSMB1(ids_tcs, find_outside)
        Call FillTheConsoleMB1(mbids)
        Call FillConnectMB1(mbids)
        Return re
    End Function
    ''' <summary>
    ''' Rebuilds the connector lines (MIVELIA.MBD.FOU.BCN) between pairs of beams whose dimension
    ''' ends meet within 3 units, where at least one beam is in ids. For each pair it joins the MIA
    ''' edge and MIA1 edge of both beams on matching sides. It then erases the connectors that
    ''' existed before this call for every pair it recorded.
    ''' </summary>
    Sub FillConnectMB1(ids As List(Of ObjectId))
        Dim doc As Document = Curs.Document
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' These selections run before anything is drawn, so BCN lines created below are not in
        ' fillcMBs1 and survive the erase at the end.
        Dim BCN_ids As List(Of ObjectId) = eds.SelectAll(ed, 0, "LINE",
                                                         -3, 1001, "MIVELIA.MBD.FOU.BCN")
        Dim MIA_ids As List(Of ObjectId) = eds.SelectAll(ed, 0, "LINE",
                                                         -3, 1001, "MIVELIA.MBD.FOU.MIA")
        Dim MIA1_ids As List(Of ObjectId) = eds.SelectAll(ed, 0, "LINE",
                                                          -3, 1001, "MIVELIA.MBD.FOU.MIA1")

        Dim rd_ids As List(Of ObjectId) = eds.SelectAll(ed, 0, "*DIMENSION",
                                                        -3, 1001, "MIVELIA.MBD.FOU")

        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim curSpace As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)

            Dim AllBeams As New List(Of MongBang)()
            For Each id As ObjectId In rd_ids
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                ' Uses the same rule as MB_apply1 (RotatedDimension, measurement at least 10, B
                ' above 1), so the candidate partners match the beams that received edges.
                If rd Is Nothing OrElse rd.Measurement < 10 Then
                    EDs.Princ(" rd=" & If(rd IsNot Nothing, rd.Measurement.ToString, "Nothing") & " at id=" & id.Handle.ToString, "")
                    If rd IsNot Nothing Then
                        EDs.Princ(" rdp1/p2=" & rd.XLine1Point.ToXY(rd.XLine2Point) & "/ Bounds=" & rd.Bounds.Value.ToString, "")
                    End If
                    Continue For
                End If

                Dim b As MongBang = MongBang.ReadFrom(rd)
                If b.B > 1 Then
                    AllBeams.Add(b)
                End If
            Next
            ' Opening with openErased set lets erased lines load too. TryCast leaves Nothing for
            ' non-Line entities, which the later filters must tolerate.
            Dim fillcMBs1 = BCN_ids.Select(Function(x) TryCast(tr.GetObject(x, OpenMode.ForWrite, False, True), Line)).ToList
            Dim fillcMBs = MIA_ids.Select(Function(x) TryCast(tr.GetObject(x, OpenMode.ForWrite, False, True), Line)).ToList
            Dim fillcMBs2 = MIA1_ids.Select(Function(x) TryCast(tr.GetObject(x, OpenMode.ForWrite, False, True), Line)).ToList

            EDs.Princ("FillTheConsole: AllBeams=" & AllBeams.Count & "/ fillcvs=" & fillcMBs1.Count & "/ ids=" & ids.Count, "")
            ' Each entry is an unordered beam pair. The Any check below stops a pair found from
            ' both of its beams from being handled twice.
            Dim collections = New List(Of KeyValuePair(Of MongBang, MongBang))()
            Dim MINP As New Point3d(83997.895, -7863.2331, 0)
            ' Only beams in ids start a search, but partners come from every beam in the drawing.
            For Each mbi In AllBeams.Where(Function(x) ids.Contains(x.ObjectId))
                For Each pk As Point3d In New List(Of Point3d) From {mbi.RD.XLine1Point, mbi.RD.XLine2Point}
                    ' A partner is any other beam with either extension-line point within 3 units
                    ' in plan of pk, for example (100,0) against (101.5,2): distance 2.5, so they
                    ' join.
                    Dim mbs = AllBeams.Where(Function(x) x.ObjectId <> mbi.ObjectId AndAlso
                                                 (x.RD.XLine1Point.Dist2d(pk) < 3 OrElse
                                                  x.RD.XLine2Point.Dist2d(pk) < 3))
                    If Not mbs.Any Then Continue For
                    For Each mb In mbs
                        If collections.Any(Function(x) (x.Key Is mbi AndAlso x.Value Is mb) OrElse
                        (x.Key Is mb AndAlso x.Value Is mbi)) Then Continue For
                        ' The pair is recorded before its edges are checked, so its old connectors
                        ' are erased below even when no new one is drawn.
                        collections.Add(New KeyValuePair(Of MongBang, MongBang)(mbi, mb))
                        ' Needs the MIA and MIA1 edges of both beams. If any of the four sets is
                        ' empty, no connector is drawn for the pair.
                        Dim cs = fillcMBs.Where(Function(x) x.IDNth(1, "MIVELIA.MBD.FOU.MIA") = mbi.ObjectId).ToList
                        If cs.Count = 0 Then Continue For
                        Dim cs1 = fillcMBs2.Where(Function(x) x.IDNth(1, "MIVELIA.MBD.FOU.MIA1") = mbi.ObjectId).ToList

                        If cs1.Count = 0 Then Continue For
                        Dim cs2 = fillcMBs.Where(Function(x) x.IDNth(1, "MIVELIA.MBD.FOU.MIA") = mb.ObjectId).ToList

                        If cs2.Count = 0 Then Continue For
                        Dim cs3 = fillcMBs2.Where(Function(x) x.IDNth(1, "MIVELIA.MBD.FOU.MIA1") = mb.ObjectId).ToList

                        If cs3.Count = 0 Then Continue For

                        For Each c1 In cs
                            ' Picks the MIA1 edge of mbi on the same side of mbi's centre curve as
                            ' c1, judged by which side each start point lies.
                            Dim c2 = cs1.FirstOrDefault(Function(x) x.StartPoint.IsLeft(mbi.Curve.StartPoint, mbi.Curve.EndPoint) =
                                            c1.StartPoint.IsLeft(mbi.Curve.StartPoint, mbi.Curve.EndPoint))
                            If c2 Is Nothing Then Continue For
                            For Each c3 In cs2
                                ' c3 must touch c1 within 1 unit and must not run in the same
                                ' direction as c1. A c3 lying straight on from c1 therefore gives
                                ' no connector.
                                If Not c3.IsConnectedTo(c1, 1) OrElse IsCodirectionalTo(c3, c1) Then Continue For
                                ' pk1 is the end of c1 that touches c3.
                                Dim pk1 = GetConnectedPoint(c3, c1, 1)
                                Dim c4 As Line = cs3.FirstOrDefault(Function(x) x.StartPoint.IsLeft(mb.Curve.StartPoint, mb.Curve.EndPoint) =
                                            c3.StartPoint.IsLeft(mb.Curve.StartPoint, mb.Curve.EndPoint))
                                If c4 Is Nothing Then Continue For
                                ' The MIA1 edges must meet almost exactly, unlike the 1-unit
                                ' tolerance used for the MIA edges.
                                If Not c2.IsConnectedTo(c4, 0.000001) Then Continue For
                                Dim pk2 = GetConnectedPoint(c4, c2, 1)
                                ' The connector runs from where the MIA edges meet to where the
                                ' MIA1 edges meet.
                                Dim bc As New Line(pk1, pk2)
                                bc.SetLayer(mdl_setup_sxcad.LA_BT)
                                bc.ToDatabase(tr, curSpace, 8)
                                ' Stores both beam ids and which side of each beam the connector
                                ' starts on. The erase step matches on the two ids in either
                                ' order.
                                bc.AddXdata("MIVELIA.MBD.FOU.BCN", mbi.ObjectId, mb.ObjectId,
                                            bc.StartPoint.IsLeft(mbi.Curve.StartPoint, mbi.Curve.EndPoint),
                                            bc.StartPoint.IsLeft(mb.Curve.StartPoint, mb.Curve.EndPoint))
                                Debug.Print("At p=" & pk.ToXY & "p1/2=" & pk1.ToXY(pk2))
                                ' Each edge of mb is used for at most one connector. The removal
                                ' is only possible because Exit For follows at once; continuing
                                ' the For Each over cs2 after changing it would throw.
                                cs2.Remove(c3)
                                Exit For
                            Next
                        Next
                    Next
                Next
            Next
            For Each mk In collections
                ' Matches old connectors whose two stored ids are this pair in either order.
                ' Nothing entries from the TryCast are skipped.
                Dim c5s = fillcMBs1.Where(Function(x) x IsNot Nothing AndAlso ((x.IDNth(1, "MIVELIA.MBD.FOU.BCN") = mk.Key.ObjectId AndAlso
                                                                  x.IDNth(2, "MIVELIA.MBD.FOU.BCN") = mk.Value.ObjectId) OrElse
                                                                 (x.IDNth(1, "MIVELIA.MBD.FOU.BCN") = mk.Value.ObjectId AndAlso
                                                                  x.IDNth(2, "MIVELIA.MBD.FOU.BCN") = mk.Key.ObjectId)))
                For Each c5 In c5s
                    c5.Erase(True)
                Next
            Next
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Returns the end of cv1 that lies within tol of either end of cv, checking cv1's start first,
    ''' and throws if neither end does. For example, cv1 from (0,0) to (10,0), cv from (10,0.5) to
    ''' (10,5) and tol 1: the start is about 10 away, the end is 0.5 from cv's start, so (10,0) is
    ''' returned.
    ''' </summary>
    Public Function GetConnectedPoint(cv As Curve, cv1 As Curve, Optional tol As Double = 0.0001) As Point3d
        If cv1.StartPoint.DistanceTo(cv.StartPoint) <= tol OrElse cv1.StartPoint.DistanceTo(cv.EndPoint) <= tol Then Return cv1.StartPoint
        If cv1.EndPoint.DistanceTo(cv.StartPoint) <= tol OrElse cv1.EndPoint.DistanceTo(cv.EndPoint) <= tol Then Return cv1.EndPoint
        Throw New Autodesk.AutoCAD.Runtime.Exception("GetConnectedPoint not have ConnectedPoint")
    End Function
    ''' <summary>
    ''' Compares the start-to-end direction vectors with a loose 0.1 tolerance. Lines running in
    ''' opposite directions are not codirectional.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Private Function IsCodirectionalTo(l1 As Line, l2 As Line) As Boolean
        Dim pk1 As Point3d = l1.StartPoint
        Dim v1 As Vector3d = pk1.GetVectorTo(l1.EndPoint)
        Return v1.IsCodirectionalTo(l2.StartPoint.GetVectorTo(l2.EndPoint), New Tolerance(0.1, 0.1))
    End Function
    ''' <summary>
    ''' Places or moves an end-cap line (MIVELIA.MBD.FOU.FIL1) across each free end of the beams in
    ''' ids. An end is free when no other dimension's extension point lies within 3 units of it. The
    ''' cap runs from the Coords.Near point on the beam's BLeft edge to the one on its BRight edge.
    ''' </summary>
    Private Sub FillTheConsoleMB1(ids As List(Of ObjectId))
        Dim doc As Document = Curs.Document
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim FIL1_ids As List(Of ObjectId) = eds.SelectAll(ed, 0, "LINE",
                                                         -3, 1001, "MIVELIA.MBD.FOU.FIL1")

        Dim rd_ids As List(Of ObjectId) = eds.SelectAll(ed, 0, "*DIMENSION",
                                                        -3, 1001, "MIVELIA.MBD.FOU")

        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim curSpace As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)

            ' Unlike FillConnectMB1, the candidates here are plain dimensions with no B filter, so
            ' a joining dimension with small B still blocks a cap.
            Dim AllBeams As New List(Of RotatedDimension)()
            For Each id As ObjectId In rd_ids
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If rd Is Nothing OrElse rd.Measurement < 10 Then
                    EDs.Princ(" rd=" & If(rd IsNot Nothing, rd.Measurement.ToString, "Nothing") & " at id=" & id.Handle.ToString, "")
                    If rd IsNot Nothing Then
                        EDs.Princ(" rdp1/p2=" & rd.XLine1Point.ToXY(rd.XLine2Point) & "/ Bounds=" & rd.Bounds.Value.ToString, "")
                    End If
                    Continue For
                End If
                AllBeams.Add(rd)
            Next
            Dim fillcMBs = FIL1_ids.Select(Function(x) TryCast(tr.GetObject(x, OpenMode.ForWrite, False, True), Line)).ToList

            EDs.Princ("FillTheConsole: AllBeams=" & AllBeams.Count & "/ fillcvs=" & fillcMBs.Count & "/ ids=" & ids.Count, "")
            Dim RDLERs As New List(Of MongBang)()
            For Each id In ids
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If rd Is Nothing OrElse rd.Measurement < 10 Then
                    Continue For
                End If

                Dim rdLER As MongBang = MongBang.ReadFrom(rd)
                RDLERs.Add(rdLER)
                For Each pk As Point3d In New List(Of Point3d) From {rd.XLine1Point, rd.XLine2Point}
                    ' The end meets another dimension, so it gets no cap.
                    If AllBeams.Any(Function(x) x.ObjectId <> id AndAlso (x.XLine1Point.Dist2d(pk) < 3 OrElse
                                                  x.XLine2Point.Dist2d(pk) < 3)) Then Continue For
                    ' Reuses an existing cap tagged with this beam whose midpoint is within 1500
                    ' of the end. That distance is what tells the caps at the two ends of one beam
                    ' apart.
                    Dim c1 As Line = fillcMBs.FirstOrDefault(Function(x) x IsNot Nothing AndAlso (x.MidPoint.Dist2d(pk) < 1500 AndAlso
                                                                  (x.IDNth(1, "MIVELIA.MBD.FOU.FIL1") = rdLER.ObjectId OrElse
                                                                    x.IDNth(2, "MIVELIA.MBD.FOU.FIL1") = rdLER.ObjectId)))
                    ' A new cap is not added to fillcMBs, so the other end of the same beam
                    ' searches only caps that existed before.
                    If c1 Is Nothing Then
                        c1 = New Line(Coords.Near(pk, rdLER.BLeft.StartPoint, rdLER.BLeft.EndPoint),
                                     Coords.Near(pk, rdLER.BRight.StartPoint, rdLER.BRight.EndPoint))
                        c1.SetLayer(mdl_setup_sxcad.LA_BT)
                        c1.colorindex = 13
                        c1.ToDatabase(tr, curSpace)
                        c1.AddXdata("MIVELIA.MBD.FOU.FIL1", rdLER.ObjectId)
                    Else
                        ' Moving the endpoints of the found cap keeps its entity and xdata,
                        ' instead of drawing a duplicate.
                        c1.StartPoint = Coords.Near(pk, rdLER.BLeft.StartPoint, rdLER.BLeft.EndPoint)
                        c1.EndPoint = Coords.Near(pk, rdLER.BRight.StartPoint, rdLER.BRight.EndPoint)
                    End If
                Next
            Next
            tr.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Returns each input RotatedDimension, every tagged dimension with an extension point within 3
    ''' units of one of its extension points, and the MIA1 curves linked to those dimensions. An
    ''' empty input returns at once. Nothing is written, so the transaction ends without a commit.
    ''' </summary>
    Private Function GetMIAAndCTLbyCTLMB1(idsctl As List(Of ObjectId)) As List(Of ObjectId)
        Dim re As New List(Of ObjectId)()
        If idsctl.Count = 0 Then Return re
        Dim ed As Editor = Curs.Editor
        Dim MIA_ids As List(Of ObjectId) = eds.SelectAll(ed, 0, "*DIMENSION",
                                                         -3, 1001, "MIVELIA.MBD.FOU")
        ' The "*LINE" pattern matches any entity type ending in LINE, so polyline edges are found
        ' as well as lines.
        Dim MIA1_ids As List(Of ObjectId) = eds.SelectAll(ed, 0, "*LINE",
                                                          -3, 1001, "MIVELIA.MBD.FOU.MIA1")
        Dim mb_pkss As New List(Of Point3dCollection)()
        ' The transaction comes from the database of the first input id, not from the active
        ' document.
        Using tr As Transaction = idsctl(0).Database.TransactionManager.StartTransaction()
            Dim collectionOfMIA As New Dictionary(Of ObjectId, ObjectId)()
            Dim dimensions As New List(Of RotatedDimension)()
            For Each id As ObjectId In MIA1_ids
                Dim cv As Curve = TryCast(tr.GetObject(id, OpenMode.ForRead), Curve)
                ' Zero-length curves, and links that are null or point to erased objects, are left
                ' out of the map.
                If cv IsNot Nothing AndAlso cv.Length > 0 AndAlso cv.GetXDataForApplication("MIVELIA.MBD.FOU.MIA1") IsNot Nothing Then
                    Dim cvmia As ObjectId = cv.IDNth(1, "MIVELIA.MBD.FOU.MIA1")
                    If cvmia <> ObjectId.Null AndAlso Not cvmia.IsErased Then
                        collectionOfMIA.Add(id, cvmia)
                    End If
                End If
            Next
            For Each id In MIA_ids
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                ' The threshold here is above 1, looser than the 10 used for the beams themselves.
                If rd IsNot Nothing AndAlso rd.Measurement > 1 Then
                    dimensions.Add(rd)
                End If
            Next

            For Each ctl As ObjectId In idsctl
                Dim rdctl As RotatedDimension = TryCast(tr.GetObject(ctl, OpenMode.ForRead), RotatedDimension)
                If rdctl Is Nothing Then Continue For
                re.Add(ctl)

                ' The smallest of the four end-to-end plan distances decides the match, so rdctl
                ' itself also matches if it carries the tag.
                Dim rds = dimensions.Where(Function(x) Maths.Min(x.XLine1Point.Dist2d(rdctl.XLine1Point),
                                                                x.XLine1Point.Dist2d(rdctl.XLine2Point),
                                                                x.XLine2Point.Dist2d(rdctl.XLine1Point),
                                                                x.XLine2Point.Dist2d(rdctl.XLine2Point)) < 3)
                For Each dimension In rds
                    re.AddIf({dimension.ObjectId})
                    ' Finds every MIA1 curve whose stored link points at this dimension.
                    Dim pairsds = collectionOfMIA.Where(Function(x) x.Value = dimension.ObjectId)
                    For Each pair In pairsds
                        re.AddIf({pair.Key})
                    Next
                Next
            Next
        End Using
        Return re
    End Function

    ''' <summary>
    ''' Returns exactly two curves, the left then the right edge of the beam, on layer LA_BT with
    ''' colour 256, which is ByLayer.
    ''' </summary>
    Private Function GetOffsetBeamMB1(bi As MongBang) As List(Of Curve)
        Dim re As New List(Of Curve)()
        Dim cv As Curve = bi.BLeft
        cv.ColorIndex = 256
        cv.SetLayer(mdl_setup_sxcad.LA_BT)
        re.Add(cv)

        cv = bi.BRight
        cv.ColorIndex = 256
        cv.SetLayer(mdl_setup_sxcad.LA_BT)
        re.Add(cv)
        Return re
    End Function
End Module
End Namespace
