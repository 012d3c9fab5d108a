' Turns selected rotated dimensions that carry footing-beam data into drawn beam edge lines, then
' tidies the geometry around them. GM_apply1 reads each dimension through GiangMong.ReadFrom and
' appends its BLeft and BRight edges to the current space, tagged with MIVELIA.MBD.GM.MIA1 xdata.
' It commits before any follow-up step runs. It can optionally widen the result with neighbouring
' dimensions and their edges, then hands the ids to UT_CrossingTrimGM1 and FCIDSGM1.
' FillTheConsoleGM1 then draws or moves a closing line across each free beam end. Dimension ids
' stored in xdata are what tie the lines back to their beams.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module GMApply1
    ''' <summary>
    ''' The returned list holds the accepted dimension ids and the edge lines created for them, plus
    ''' the ids from GetMIAAndCTLbyCTLMB1 when find_outside is set. An empty input returns an empty
    ''' list without opening a transaction.
    ''' </summary>
    Public Function GM_apply1(ids As ObjectIdCollection, find_outside As Boolean) As List(Of ObjectId)
        GM_apply1 = New List(Of ObjectId)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Princ($"{vbLf}{vbLf}MCR_apply: ids={ids.Count}")
        If ids.Count < 1 Then Exit Function

        ' bi_ids collects every dimension of at least 10 units, including ones later rejected by
        ' the footing-type test, and is what FillTheConsoleGM1 receives.
        Dim bi_ids As New List(Of ObjectId)
        Using tr As Transaction = doc.TransactionManager.StartTransaction
            Dim btr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            For Each id As ObjectId In ids
                Dim rd As RotatedDimension = TryCast(tr.GetObject(id, OpenMode.ForWrite), RotatedDimension)
                ' Objects that are not rotated dimensions, or that measure under 10 drawing units,
                ' are ignored entirely.
                If rd Is Nothing OrElse rd.Measurement < 10 Then
                    Continue For
                End If
                bi_ids.Add(id)
                Dim bi = GiangMong.ReadFrom(rd)
                Princ($"MCR_apply: Beam {bi.Name} {bi.B}x{bi.H} {ToXY(bi.P01, bi.P02)}")
                ' A beam is kept only when LoaiMong is non-empty, its index in CacLoaiMong is
                ' below 2, H2 is positive and B exceeds 1. An empty LoaiMong makes the inner If
                ' yield False, so the beam is skipped. A beam with B = 1 is rejected even with a
                ' valid type.
                If Not If(String.IsNullOrEmpty(bi.LoaiMong), False, TaoGMWPF.CacLoaiMong.IndexOf(bi.LoaiMong) < 2 AndAlso bi.H2 > 0) OrElse bi.B <= 1 Then
                    Princ($"MCR_apply: Beam {bi.Name} {bi.B}x{bi.H}")
                    Continue For
                End If
                GM_apply1.Add(id)
                Dim cvs As List(Of Curve) = GetOffsetBeamMB1(bi)
                ' Edges are appended only when exactly two curves come back; any other count is
                ' just logged.
                If cvs.Count = 2 Then
                    For Each cv In cvs
                        ' In developer mode the edges get colour 8 in place of the ByLayer colour
                        ' set in GetOffsetBeamMB1.
                        If isDeveloper Then cv.ColorIndex = 8
                        cv.SetLayer(LA_BT)
                        ' Tags each edge line with its dimension's handle. GetMIAAndCTLbyCTLMB1
                        ' reads this back with IDNth(1, "MIVELIA.MBD.GM.MIA1") to find a dimension's
                        ' edge lines.
                        cv.AddXdata("MIVELIA.MBD.GM.MIA1", rd.Handle)
                        GM_apply1.Add(btr.AppendEntity(cv))
                        tr.AddNewlyCreatedDBObject(cv, True)
                    Next
                Else
                    Princ($" cvs = {cvs.Count}")
                End If
            Next
            ' The transaction closes before GetMIAAndCTLbyCTLMB1 and FillTheConsoleGM1 open their
            ' own and query the drawing for tagged lines, so those queries run against the
            ' committed edges.
            tr.Commit()
        End Using
        If find_outside Then GM_apply1.AddIfs(GetMIAAndCTLbyCTLMB1(ids.ToList))
        Dim ids_ct = UT_CrossingTrimGM1(GM_apply1)
        FCIDSGM1(ids_ct, find_outside)
        ' The closing lines are made for every dimension that passed the size test, not only for
        ' those whose edges were drawn in this call.
        FillTheConsoleGM1(bi_ids)
        Return GM_apply1
    End Function
    ''' <summary>
    ''' Gathers GiangMong data for each tagged dimension of at least 10 units with B above 1,
    ''' logging the extension points and bounds of undersized dimensions.
    ''' </summary>
    Private Sub FillConnectGM1(ids As List(Of ObjectId))
        Dim doc = Curs.Document
        Dim db = doc.Database
        Dim ed = doc.Editor
        ' The filters use DXF group codes: 0 for entity type, and -3 with 1001 to require xdata
        ' registered under the given application name.
        Dim line_mia_ids = SelectAll(ed, 0, "LINE", -3, 1001, "MIVELIA.MBD.GM.MIA")
        Dim line_fil_ids = SelectAll(ed, 0, "LINE", -3, 1001, "MIVELIA.MBD.GM.MIA1")
        Dim dim_ids = SelectAll(ed, 0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.GM")
        Using tr As Transaction = doc.TransactionManager.StartTransaction
            Dim btr = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim bis As New List(Of GiangMong)
            For Each id In dim_ids
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If rd Is Nothing OrElse rd.Measurement < 10 Then
                    Princ($" rd={rd?.Measurement.ToString} at id={id.Handle.ToString}")
                    If rd IsNot Nothing Then
                        Princ($" rdp1/p2={ToXY(rd.XLine1Point, rd.XLine2Point)}/ Bounds={rd.Bounds.Value.ToString}")
                    End If
                    Continue For
                End If
                Dim bi = GiangMong.ReadFrom(rd)
                If bi.B <= 1 Then Continue For
                bis.Add(bi)
            Next
            Dim mias = line_mia_ids.Select(Function(x) TryCast(tr.GetObject(x, OpenMode.ForWrite, False, True), Line)).ToList
            Dim fils = line_fil_ids.Select(Function(x) TryCast(tr.GetObject(x, OpenMode.ForWrite, False, True), Line)).ToList
            Dim dics As New List(Of KeyValuePair(Of GiangMong, GiangMong))
            Dim pcr As Point3d = New Point3d(83997.895, -7863.2331, 0)
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Returns the end of cv1 that lies within tol of either end of cv, testing cv1's start first.
    ''' With cv from (0,0) to (10,0) and cv1 from (10,0) to (10,5), the result is (10,0). Throws an
    ''' AutoCAD runtime exception when the curves do not meet.
    ''' </summary>
    Public Function GetConnectedPoint(cv As Curve, cv1 As Curve, Optional tol As Double = 0.0001) As Point3d
        If cv1.StartPoint.DistanceTo(cv.StartPoint) <= tol OrElse cv1.StartPoint.DistanceTo(cv.EndPoint) <= tol Then
            Return cv1.StartPoint
        ElseIf cv1.EndPoint.DistanceTo(cv.StartPoint) <= tol OrElse cv1.EndPoint.DistanceTo(cv.EndPoint) <= tol Then
            Return cv1.EndPoint
        End If
        Throw New Autodesk.AutoCAD.Runtime.Exception("GetConnectedPoint not have ConnectedPoint")
    End Function
    ''' <summary>
    ''' Compares the direction vectors of two lines with tolerances of 0.1, so a line and its
    ''' reversed copy do not count as codirectional.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Private Function IsCodirectionalTo(l1 As Line, l2 As Line) As Boolean
        Dim p1 = l1.StartPoint
        Dim v1 = p1.GetVectorTo(l1.EndPoint)
        Return v1.IsCodirectionalTo(l2.StartPoint.GetVectorTo(l2.EndPoint), New Tolerance(0.1, 0.1))
    End Function
    ''' <summary>
    ''' For each given dimension, places a closing line across each end that meets no other beam,
    ''' reusing an existing FIL1 line when one qualifies.
    ''' </summary>
    Private Sub FillTheConsoleGM1(ids As List(Of ObjectId))
        Dim doc = Curs.Document
        Dim db = doc.Database
        Dim ed = doc.Editor
        Dim line_fil_ids = SelectAll(ed, 0, "LINE", -3, 1001, "MIVELIA.MBD.GM.FIL1")
        Dim dim_ids = SelectAll(ed, 0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.GM")
        Using tr As Transaction = doc.TransactionManager.StartTransaction
            Dim btr = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' rds holds all tagged dimensions of at least 10 units, so ends are checked against
            ' every beam in the drawing and not only against those passed in.
            Dim rds As New List(Of RotatedDimension)
            For Each id In dim_ids
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If rd Is Nothing OrElse rd.Measurement < 10 Then
                    Princ($" rd={rd?.Measurement.ToString} at id={id.Handle.ToString}")
                    If rd IsNot Nothing Then
                        Princ($" rdp1/p2={ToXY(rd.XLine1Point, rd.XLine2Point)}/ Bounds={rd.Bounds.Value.ToString}")
                    End If
                    Continue For
                End If
                rds.Add(rd)
            Next
            ' The last GetObject argument opens lines even on locked layers, so their ends can
            ' still be moved.
            Dim fils = line_fil_ids.Select(Function(x) TryCast(tr.GetObject(x, OpenMode.ForWrite, False, True), Line)).ToList
            Princ($"FillTheConsole: AllBeams={rds.Count}/ fillcvs={fils.Count}/ ids={ids.Count}")
            Dim bis As New List(Of GiangMong)
            For Each id In ids
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If rd Is Nothing OrElse rd.Measurement < 10 Then Continue For
                Dim bi = GiangMong.ReadFrom(rd)
                bis.Add(bi)
                ' usedfils stops one existing line from being claimed by both ends of the same
                ' beam.
                Dim usedfils As New List(Of Line)
                For Each p In New List(Of Point3d) From {rd.XLine1Point, rd.XLine2Point}
                    ' An end within 3 units of another dimension's extension point joins another
                    ' beam, so it gets no closing line.
                    If rds.Any(Function(x) x.ObjectId <> id AndAlso (x.XLine1Point.Dist2d(p) < 3 OrElse x.XLine2Point.Dist2d(p) < 3)) Then
                        Continue For
                    End If
                    ' A reusable line must be unused for this beam, have its midpoint within 1500
                    ' units of the end, and name this beam's dimension in xdata slot 1 or 2.
                    Dim fil = fils.FirstOrDefault(Function(x) x IsNot Nothing AndAlso Not usedfils.Contains(x) AndAlso x.MidPoint.Dist2d(p) < 1500 AndAlso (x.IDNth(1, "MIVELIA.MBD.GM.FIL1") = bi.ObjectId OrElse x.IDNth(2, "MIVELIA.MBD.GM.FIL1") = bi.ObjectId))
                    If fil Is Nothing Then
                        ' The new line runs between the points p.Near picks on the BLeft and
                        ' BRight edges. It is tagged with the beam's dimension id, so a later run
                        ' finds and moves it instead of drawing another.
                        fil = New Line(p.Near(bi.BLeft.StartPoint, bi.BLeft.EndPoint), p.Near(bi.BRight.StartPoint, bi.BRight.EndPoint))
                        fil.SetLayer(LA_BT)
                        fil.ColorIndex = 13
                        fil.ToDatabase(tr, btr)
                        fil.AddXdata("MIVELIA.MBD.GM.FIL1", bi.ObjectId)
                    Else
                        ' An existing line keeps its handle and xdata; only its ends follow the
                        ' current edges.
                        fil.StartPoint = p.Near(bi.BLeft.StartPoint, bi.BLeft.EndPoint)
                        fil.EndPoint = p.Near(bi.BRight.StartPoint, bi.BRight.EndPoint)
                    End If
                    usedfils.Add(fil)
                Next
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Expands a set of dimensions with every tagged dimension that has an extension point within 3
    ''' units of theirs, plus the MIA1 edge lines of those dimensions. Inputs that are not rotated
    ''' dimensions are dropped.
    ''' </summary>
    Private Function GetMIAAndCTLbyCTLMB1(idsctl As List(Of ObjectId)) As List(Of ObjectId)
        GetMIAAndCTLbyCTLMB1 = New List(Of ObjectId)
        If idsctl.Count = 0 Then Exit Function
        Dim ed = Curs.Editor
        Dim dimids = SelectAll(ed, 0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.GM")
        ' The *LINE wildcard matches any entity type ending in LINE; the Curve cast and length
        ' check below keep only usable curves.
        Dim mia1ids = SelectAll(ed, 0, "*LINE", -3, 1001, "MIVELIA.MBD.GM.MIA1")
        Dim ptrs As New List(Of Point3dCollection)
        Using tr As Transaction = idsctl(0).Database.TransactionManager.StartTransaction
            Dim dic_mia_ctl As New Dictionary(Of ObjectId, ObjectId)
            Dim dims As New List(Of RotatedDimension)
            ' Maps each MIA1 edge to the dimension id in its first xdata slot, skipping null or
            ' erased references.
            For Each id In mia1ids
                Dim cv = TryCast(tr.GetObject(id, OpenMode.ForRead), Curve)
                If cv IsNot Nothing AndAlso cv.Length > 0 AndAlso cv.GetXDataForApplication("MIVELIA.MBD.GM.MIA1") IsNot Nothing Then
                    Dim id_d = cv.IDNth(1, "MIVELIA.MBD.GM.MIA1")
                    If id_d <> ObjectId.Null AndAlso Not id_d.IsErased Then
                        dic_mia_ctl.Add(id, id_d)
                    End If
                End If
            Next
            For Each id In dimids
                Dim [dim] = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If [dim] IsNot Nothing AndAlso [dim].Measurement > 1 Then
                    dims.Add([dim])
                End If
            Next
            For Each id In idsctl
                Dim ctl = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If ctl Is Nothing Then Continue For
                GetMIAAndCTLbyCTLMB1.Add(id)
                ' A tagged input dimension matches itself at zero distance, so its own MIA1 edges
                ' are collected here too.
                For Each [dim] In dims.Where(Function(x) x.XLine1Point.Dist2d(ctl.XLine1Point) < 3 OrElse x.XLine1Point.Dist2d(ctl.XLine2Point) < 3 OrElse x.XLine2Point.Dist2d(ctl.XLine1Point) < 3 OrElse x.XLine2Point.Dist2d(ctl.XLine2Point) < 3)
                    GetMIAAndCTLbyCTLMB1.AddIf([dim].ObjectId)
                    For Each mia1 In dic_mia_ctl.Where(Function(x) x.Value = [dim].ObjectId)
                        GetMIAAndCTLbyCTLMB1.AddIf(mia1.Key)
                    Next
                Next
            Next
        End Using
    End Function
    ''' <summary>
    ''' Returns the beam's BLeft and BRight edges, in that order, on layer LA_BT with colour index
    ''' 256, which is ByLayer.
    ''' </summary>
    Private Function GetOffsetBeamMB1(bi As GiangMong) As List(Of Curve)
        GetOffsetBeamMB1 = New List(Of Curve)
        Dim cv1 = bi.BLeft
        cv1.ColorIndex = 256
        cv1.SetLayer(LA_BT)
        GetOffsetBeamMB1.Add(cv1)
        Dim cv2 = bi.BRight
        cv2.ColorIndex = 256
        cv2.SetLayer(LA_BT)
        GetOffsetBeamMB1.Add(cv2)
    End Function

End Module
End Namespace
