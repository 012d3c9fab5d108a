' Turns selected beam dimensions into drawn beam geometry. Each rotated dimension that passes the
' size checks has its dimension and extension lines suppressed and its gap widened. Its two side
' curves from MongBang are appended and tagged with MIVELIA.MBD.FOU.MIA xdata that points back to
' the dimension. The collected ids, optionally widened with touching beams, then go to
' UTCrossingMB and FCExtendMBs in that order. Last, FillTheConsoleMB adds end lines at free beam
' ends, in its own transaction after the first one has committed.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices


Namespace Mat_Bang_Dam
Module MBApply

    ''' <summary>
    ''' Returns the processed dimension ids plus the new side-curve ids, and any neighbours when
    ''' find_outside is set. Entries that are not RotatedDimension, or that measure under 10, are
    ''' skipped silently.
    ''' </summary>
    Public Function MB_apply(ids As ObjectIdCollection, find_outside As Boolean) As List(Of ObjectId)
        Dim rv As New List(Of ObjectId)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database

        Princ($"{vbLf}{vbLf}MCR_apply: ids={ids.Count}")
        ' An empty selection returns an empty list before any transaction starts.
        If ids.Count < 1 Then Return rv


        Dim del_if As New List(Of ObjectId)
        Using tr = doc.TransactionManager.StartTransaction
            Dim ms = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            For Each id As ObjectId In ids
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForWrite), RotatedDimension)
                If rd Is Nothing OrElse rd.Measurement < 10 Then Continue For
                ' Every beam measuring at least 10 is kept for the end-line pass, even when its
                ' width B leaves it undrawn below.
                del_if.Add(id)
                Dim mb = MongBang.ReadFrom(rd)
                Princ($"MCR_apply: Beam {mb.Name} {mb.B}x{mb.H} {ToXY(mb.P01, mb.P02)}")
                ' Side curves are drawn only for B above 1; a width of 0 or 1 only logs the beam.
                If mb.B > 1 Then
                    rd.Dimsd1 = True
                    rd.Dimsd2 = True
                    rd.Dimse1 = True
                    rd.Dimse2 = True
                    Dim dx = mb.B - mb.Dx
                    ' Example: B=300, Dx=100, Dimtsz=2, Dimscale=50 gives dx=200 and rsb=50, so
                    ' the gap becomes at least 300.
                    Dim rsb = 0.5 * rd.Dimtsz * rd.Dimscale
                    rd.Dimgap = Max(rd.Dimgap, dx + rsb + 50)
                    rv.Add(id)
                    Dim cvs = GetOffsetBeamMB(rd)
                    ' Curves are appended only when exactly two come back; any other count appends
                    ' nothing and logs the count.
                    If cvs.Count = 2 Then
                        For Each cv In cvs
                            cv.ColorIndex = 256
                            cv.SetLayer(LA_BT)
                            ' This dimension handle is the link that GetMIAAndCTLbyCTLMB reads
                            ' back through Xdatas.IDNth.
                            Xdatas.AddXdata(cv, "MIVELIA.MBD.FOU.MIA", rd.Handle)
                            rv.Add(ms.AppendEntity(cv))
                            tr.AddNewlyCreatedDBObject(cv, True)
                        Next
                    Else
                        Princ($" cvs = {cvs.Count}")
                    End If
                Else ' B=0 islined
                    Princ($"MCR_apply: Beam {mb.Name} {mb.B}x{mb.H}")
                End If
            Next
            ' The commit puts the new curves in the database before the SelectAll lookups in the
            ' later steps run.
            tr.Commit()
        End Using

        If find_outside Then
            rv.AddIfs(GetMIAAndCTLbyCTLMB(ids.ToList))
        End If

        ' Crossing handling runs on the full result list before the extension step, and end lines
        ' are drawn last.
        Dim idscrs = UTCrossingMB.UT_CrossingTrimMB(rv)
        FCExtendMBs.FCIDSMB(idscrs, find_outside)
        FillTheConsoleMB(del_if)
        Return rv
    End Function
    ''' <summary>
    ''' At each extension-line point of each beam in ids, it creates or moves a line joining the
    ''' nearest points on the beam's left and right side curves. Points that another beam also uses
    ''' are skipped.
    ''' </summary>
    Private Sub FillTheConsoleMB(ids As List(Of ObjectId))
        Dim doc = Curs.Document
        Dim db = doc.Database
        Dim ed = doc.Editor
        Dim fill_lines = SelectAll(ed, 0, "LINE", -3, 1001, "MIVELIA.MBD.FOU.FIL")
        Dim beams_ids = SelectAll(ed, 0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.FOU")
        Using tr = doc.TransactionManager.StartTransaction

            Dim ms = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim allbeams As New List(Of RotatedDimension)
            For Each idds In beams_ids
                Dim rd = TryCast(tr.GetObject(idds, OpenMode.ForRead), RotatedDimension)
                ' Dimensions under 10 are only logged, so they never block another beam's end
                ' line.
                If rd Is Nothing OrElse rd.Measurement < 10 Then
                    Princ($" rd={rd?.Measurement.ToString} at id={idds.Handle.ToString}")
                    If rd IsNot Nothing Then Princ($" rdp1/p2={ToXY(rd.XLine1Point, rd.XLine2Point)}/ Bounds={rd.Bounds.Value.ToString}")
                Else
                    allbeams.Add(rd)
                End If

            Next

            Dim fillcvs = fill_lines.Select(Function(x) TryCast(tr.GetObject(x, OpenMode.ForWrite), Line)).ToList
            Princ($"FillTheConsole: AllBeams={allbeams.Count}/ fillcvs={fillcvs.Count}/ ids={ids.Count}")

            Dim mbitms As New List(Of MongBang)
            For Each id In ids
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If rd Is Nothing OrElse rd.Measurement < 10 Then
                    Princ($" rd={rd?.Measurement.ToString} at id={id.Handle.ToString}")
                    If rd IsNot Nothing Then Princ($" rdp1/p2={ToXY(rd.XLine1Point, rd.XLine2Point)}/ Bounds={rd.Bounds.Value.ToString}")
                Else
                    Dim mb = MongBang.ReadFrom(rd)
                    mbitms.Add(mb)
                    For Each pt In New List(Of Autodesk.AutoCAD.Geometry.Point3d) From {rd.XLine1Point, rd.XLine2Point}
                        ' Example: if another beam's XLine2Point lies 2 units from pt, the ends
                        ' meet at a joint and no end line is drawn there.
                        If allbeams.Any(Function(x) x.ObjectId <> id AndAlso (x.XLine1Point.Dist2d(pt) < 3 OrElse x.XLine2Point.Dist2d(pt) < 3)) Then Continue For
                        ' An existing FIL line is reused if its midpoint is within 500 of pt and
                        ' its first or second xdata id is this beam. Otherwise a new line is
                        ' created, so repeated runs move the line instead of duplicating it.
                        Dim fillcv = fillcvs.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.MidPoint.Dist2d(pt) < 500 AndAlso
                                                                            (Xdatas.IDNth(x, 1, "MIVELIA.MBD.FOU.FIL") = mb.ObjectId OrElse Xdatas.IDNth(x, 2, "MIVELIA.MBD.FOU.FIL") = mb.ObjectId))
                        If fillcv Is Nothing Then
                            fillcv = New Line(pt.Near(mb.CLeft.StartPoint, mb.CLeft.EndPoint), pt.Near(mb.CRight.StartPoint, mb.CRight.EndPoint))
                            fillcv.SetLayer(LA_BT)
                            fillcv.ColorIndex = 256
                            fillcv.ToDatabase(tr, ms)
                            Xdatas.AddXdata(fillcv, "MIVELIA.MBD.FOU.FIL", mb.ObjectId)
                        Else
                            ' Reused lines are snapped to the current side curves, which keeps
                            ' them in step after the beam changes.
                            fillcv.StartPoint = pt.Near(mb.CLeft.StartPoint, mb.CLeft.EndPoint)
                            fillcv.EndPoint = pt.Near(mb.CRight.StartPoint, mb.CRight.EndPoint)
                        End If
                    Next
                End If
            Next
            tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Side curves are mapped to their dimension through the MIA xdata, skipping curves whose
    ''' target is null or erased. For each input dimension, it returns that id plus every tagged
    ''' beam with an extension point within 3 units, and those beams' side curves. A tagged input
    ''' dimension matches itself at distance 0.
    ''' </summary>
    Private Function GetMIAAndCTLbyCTLMB(idsctl As List(Of ObjectId)) As List(Of ObjectId)
        Dim rv As New List(Of ObjectId)
        If idsctl.Count = 0 Then Return rv

        Dim ed = Curs.Editor
        Dim beams = SelectAll(ed, 0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.FOU")
        Dim filllines = SelectAll(ed, 0, "*LINE", -3, 1001, "MIVELIA.MBD.FOU.MIA")
        Using tr = idsctl(0).Database.TransactionManager.StartTransaction
            Dim filldict As New Dictionary(Of ObjectId, ObjectId)
            For Each id In filllines
                Dim cv = TryCast(tr.GetObject(id, OpenMode.ForRead), Curve)
                If cv IsNot Nothing AndAlso cv.Length > 0 AndAlso cv.GetXDataForApplication("MIVELIA.MBD.FOU.MIA") IsNot Nothing Then
                    Dim idctl = Xdatas.IDNth(cv, 1, "MIVELIA.MBD.FOU.MIA")
                    If idctl <> ObjectId.Null AndAlso Not idctl.IsErased Then
                        filldict.Add(id, idctl)
                    End If
                End If
            Next

            Dim rds As New List(Of RotatedDimension)
            For Each bmid In beams
                Dim rd = TryCast(tr.GetObject(bmid, OpenMode.ForRead), RotatedDimension)
                ' The threshold here is Measurement above 1, looser than the 10 used elsewhere.
                If rd IsNot Nothing AndAlso rd.Measurement > 1 Then rds.Add(rd)
            Next

            For Each id As ObjectId In idsctl
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                ' Only RotatedDimension inputs are returned; other ids are dropped.
                If rd Is Nothing Then Continue For
                rv.Add(id)
                Dim samerds = rds.Where(Function(x) Maths.Min(x.XLine1Point.Dist2d(rd.XLine1Point),
                                                        x.XLine1Point.Dist2d(rd.XLine2Point),
                                                        x.XLine2Point.Dist2d(rd.XLine1Point),
                                                        x.XLine2Point.Dist2d(rd.XLine2Point)) < 3)
                For Each x In samerds
                    rv.AddIf(x.ObjectId)
                    For Each idd In filldict.Where(Function(kv) kv.Value = x.ObjectId)
                        rv.AddIf(idd.Key)
                    Next
                Next
            Next
        End Using

        Return rv
    End Function
    ''' <summary>
    ''' Returns MongBang's left and right curves, coloured ByLayer on LA_BT. Returns an empty list
    ''' for null or for dimensions under 10.
    ''' </summary>
    Private Function GetOffsetBeamMB(rd As RotatedDimension) As List(Of Curve)
        Dim rv As New List(Of Curve)
        If rd Is Nothing OrElse rd.Measurement < 10 Then Return rv
        Dim mb = MongBang.ReadFrom(rd)
        Dim cv = mb.CLeft
        cv.ColorIndex = 256
        cv.SetLayer(LA_BT)
        rv.Add(cv)

        Dim cv2 = mb.CRight
        cv2.ColorIndex = 256
        cv2.SetLayer(LA_BT)
        rv.Add(cv2)

        Return rv
    End Function

End Module
End Namespace
