' Turns selected beam dimensions, which are rotated dimensions carrying "MIVELIA.MBD.GM" XData,
' into drawn beams. GM_apply hides each dimension's lines, widens its gap and appends the beam's
' left and right edge curves, tagged back to the dimension with "MIVELIA.MBD.GM.MIA". When
' find_outside is set, GetMIAAndCTLbyCTLGM adds beams that touch the selection and their edge
' curves before the ids go to the crossing-trim and FCIDSGM helpers. FillTheConsoleGM runs last,
' after the edges are committed, and closes free beam ends with "MIVELIA.MBD.GM.FIL" lines. Beams
' count as joined when extension-line points lie within 3 units of each other in plan.
Imports System.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Geometry.Point3d
Imports DSTV_NC
Imports ETABSv1
Imports ETABSv1.clsPoint
Imports ExcelDataReader
Imports System.Text.Json
Imports System.Net.Http
Imports System.Net.Http.Json
Imports System.Net
Imports sxcad.CutSteel
Imports sxcad.MathUtils
Imports System.Runtime.InteropServices.JavaScript.JSType
Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Web.UI
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.CodeDom
Imports System.Windows.Provider
Imports Autodesk.AutoCAD.Windows
Imports System.Collections.Generic

Namespace Mat_Bang_Dam
Module GMApply
    ''' <summary>
    ''' from RotatedDimension: read info of Beam XData ("MIVELIA.MBD.GM")
    ''' </summary>
    Public Function GM_apply(ids As ObjectIdCollection, find_outside As Boolean) As List(Of ObjectId)
        ' rs gathers the processed dimensions, their new edge curves and, later, the neighbours;
        ' this list is trimmed and returned.
        Dim rs As New List(Of ObjectId)
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' list id beam
        Princ(vbLf & vbLf & "MCR_apply: ids=" & ids.Count, "")
        ' An empty selection returns an empty list before any transaction starts.
        If ids.Count < 1 Then Return rs

        ' rds keeps only dimensions that passed the length filter; FillTheConsoleGM gets this list
        ' rather than rs, so edge curves are never read as beams.
        Dim rds As New List(Of ObjectId)
        Using tr0 = doc.TransactionManager.StartTransaction
            ' Current space is opened for write because the edge curves are appended to it.
            Dim btr As BlockTableRecord = tr0.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            For Each i As ObjectId In ids
                Dim rd = TryCast(tr0.GetObject(i, OpenMode.ForWrite), RotatedDimension)
                ' Non-rotated dimensions and those under 10 units are skipped entirely, e.g. a
                ' measurement of 8 is neither styled nor passed to FillTheConsoleGM.
                If rd Is Nothing OrElse rd.Measurement < 10.0 Then Continue For

                rds.Add(i)
                Dim gm As GiangMong = GiangMong.ReadFrom(rd)  ' read info, or ERH
                Princ("MCR_apply: Beam " & gm.Name & " " & gm.B & "x" & gm.H & " " & gm.P01.ToXY(gm.P02), "")

                ' A width of 1 or less leaves the dimension untouched and out of rs; it is only
                ' logged.
                If gm.B > 1 Then
                    ' Both dimension lines and both extension lines are suppressed so only the
                    ' text stays over the drawn edges.
                    rd.Dimsd1 = True
                    rd.Dimsd2 = True
                    rd.Dimse1 = True
                    rd.Dimse2 = True
                    ' Example: B=300, Dx=100, Dimtsz=2, Dimscale=50 gives 300-100+50=250, so the
                    ' gap becomes at least 300.
                    Dim newd As Double = gm.B - gm.Dx + 0.5 * rd.Dimtsz * rd.Dimscale
                    ' Math.Max never shrinks a gap that is already larger.
                    rd.Dimgap = Math.Max(rd.Dimgap, newd + 50)

                    rs.Add(i)
                    Dim useMarkup As Boolean = False
                    If useMarkup Then
                        ' with MarkUp
                        ConvertToList(gm.Curve).Markup(TransientDrawingMode.Main, MarkupHow.Highlight, ClearWhen.AnyCommand)
                        ConvertToList(gm.CLeft).Markup(TransientDrawingMode.Main, MarkupHow.Highlight, ClearWhen.AnyCommand)
                        ConvertToList(gm.CRight).Markup(TransientDrawingMode.Main, MarkupHow.Highlight, ClearWhen.AnyCommand)
                    Else
                        ' with append entity
                        Dim cvs = GetOffsetBeamGM(rd)
                        If cvs.Count = 2 Then
                            For Each c In cvs
                                c.ColorIndex = 256
                                c.SetLayer(LA_BT())
                                ' The dimension's handle in this XData is what GetMIAAndCTLbyCTLGM
                                ' later reads to map an edge back to its beam.
                                c.AddXdata("MIVELIA.MBD.GM.MIA", rd.Handle)
                                rs.Add(btr.AppendEntity(c))
                                tr0.AddNewlyCreatedDBObject(c, True)
                            Next
                        Else
                            Princ(" cvs = " & cvs.Count, "")
                        End If
                    End If

                Else
                    Princ("MCR_apply: Beam " & gm.Name & " " & gm.B & "x" & gm.H, "")
                End If

            Next
            ' Committing here lets the trim, FCIDSGM and fill steps, which select from the
            ' drawing, find the new curves.
            tr0.Commit()
        End Using
        If find_outside Then
            ' Adds beams that share an end with a selected beam, plus their tagged edge curves.
            rs.AddIfs(GetMIAAndCTLbyCTLGM(ids.ToList))
        End If
        Dim newIds = rs.UT_CrossingTrimGM
        newIds.FCIDSGM(find_outside)

        ' The fill step runs after trimming so end lines are fitted to the final edges.
        FillTheConsoleGM(rds)

        Return rs
    End Function

    ''' <summary>
    ''' tinh cac doan offset line dam tu rd
    ''' </summary>
    Private Function GetOffsetBeamGM(rd As RotatedDimension) As List(Of Curve)
        Dim rs As New List(Of Curve)
        ' Same 10-unit threshold as GM_apply, so both agree on which dimensions are beams.
        If rd Is Nothing OrElse rd.Measurement < 10.0 Then Return rs

        Dim gm As GiangMong = GiangMong.ReadFrom(rd)

        Dim cl As Curve = gm.CLeft
        ' Colour index 256 is ByLayer, so the edges take the beam layer's colour.
        cl.ColorIndex = 256
        cl.SetLayer(LA_BT())
        rs.Add(cl)
        Dim cr As Curve = gm.CRight
        cr.ColorIndex = 256
        cr.SetLayer(LA_BT())
        rs.Add(cr)

        Return rs
    End Function

    Private Sub FillTheConsoleGM(ids As List(Of ObjectId))
        Dim doc = Curs.Document
        Dim db = doc.Database
        Dim ed = doc.Editor
        ' Filter pairs: code 0 picks the entity type, and -3 with 1001 requires XData of the named
        ' application.
        Dim idc As List(Of ObjectId) = ed.SelectAll(0, "LINE", -3, 1001, "MIVELIA.MBD.GM.FIL")
        Dim idr As List(Of ObjectId) = ed.SelectAll(0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.GM")

        Using tr As Transaction = doc.TransactionManager.StartTransaction
            Dim btr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            ' All rd
            Dim alrds As New List(Of RotatedDimension)
            ' alrds holds every beam in the drawing and is only used to tell whether an end is
            ' shared.
            For Each i As ObjectId In idr
                Dim rd = TryCast(tr.GetObject(i, OpenMode.ForRead), RotatedDimension)
                If rd Is Nothing OrElse rd.Measurement < 10.0 Then
                    Princ(" rd=" & If(rd IsNot Nothing, rd.Measurement.ToString, "") & " at id=" & i.Handle.ToString, "")
                    If rd IsNot Nothing Then Princ(" rdp1/p2=" & rd.XLine1Point.ToXY(rd.XLine2Point) & "/ Bounds=" & rd.Bounds.Value.ToString, "")
                    Continue For
                End If
                alrds.Add(rd)
            Next
            ' All line: too long?
            Dim allcls As List(Of Line) = (From x In idc Select TryCast(tr.GetObject(x, OpenMode.ForWrite), Line)).ToList
            Princ("FillTheConsole: AllBeams=" & alrds.Count & "/ fillcvs=" & allcls.Count & "/ ids=" & ids.Count, "")
            Dim list As New List(Of GiangMong)
            For Each id In ids
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If rd Is Nothing OrElse rd.Measurement < 10.0 Then
                    Princ(" rd=" & If(rd IsNot Nothing, rd.Measurement.ToString, "") & " at id=" & id.Handle.ToString, "")
                    If rd IsNot Nothing Then Princ(" rdp1/p2=" & rd.XLine1Point.ToXY(rd.XLine2Point) & "/ Bounds=" & rd.Bounds.Value.ToString, "")
                    Continue For
                End If
                Dim gm As GiangMong = GiangMong.ReadFrom(rd)
                list.Add(gm)

                Dim usedcls As New List(Of Line)
                ' Each beam is checked at both extension-line points, one end cap per point.
                For Each p In New List(Of Point3d) From {rd.XLine1Point, rd.XLine2Point}
                    ' If another beam has an end within 3 units of p, the beams join there and no
                    ' cap is drawn.
                    If Aggregate x In alrds Into Any(x.ObjectId <> id AndAlso (x.XLine1Point.Dist2d(p) < 3 OrElse x.XLine2Point.Dist2d(p) < 3)) Then Continue For
                    ' An existing cap is reused only if this beam has not used it yet, its
                    ' midpoint is within 500 units of p and its XData names this beam in either of
                    ' the first two id slots.
                    Dim cl = allcls.FirstOrDefault(Function(x) x IsNot Nothing AndAlso
                        Not usedcls.Contains(x) AndAlso x.MidPoint.Dist2d(p) < 500 AndAlso
                        (x.IDNth(1, "MIVELIA.MBD.GM.FIL") = gm.ObjectId OrElse x.IDNth(2, "MIVELIA.MBD.GM.FIL") = gm.ObjectId))
                    If cl Is Nothing Then
                        ' A new cap runs from the CLeft endpoint chosen by Near to the matching
                        ' CRight endpoint, so it spans the beam's width.
                        cl = New Line(p.Near(gm.CLeft.StartPoint, gm.CLeft.EndPoint), p.Near(gm.CRight.StartPoint, gm.CRight.EndPoint))
                        cl.SetLayer(LA_BT())
                        cl.ColorIndex = 256
                        ' The line must be in the database before XData can be attached.
                        cl.ToDatabase(tr, btr)
                        cl.AddXdata("MIVELIA.MBD.GM.FIL", gm.ObjectId)
                    Else
                        ' A reused cap is moved onto the current edges instead of being replaced,
                        ' which keeps its XData link.
                        cl.StartPoint = p.Near(gm.CLeft.StartPoint, gm.CLeft.EndPoint)
                        cl.EndPoint = p.Near(gm.CRight.StartPoint, gm.CRight.EndPoint)
                    End If
                    ' usedcls stops one cap line from being claimed for both ends of the same
                    ' beam.
                    usedcls.Add(cl)
                Next

            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Tu idsctl =mia
    ''' Tim cactl va mia cung nhanh
    ''' </summary>
    Private Function GetMIAAndCTLbyCTLGM(idsctl As List(Of ObjectId)) As List(Of ObjectId)
        Dim rs As New List(Of ObjectId)
        ' With nothing selected, an empty list is returned and no selection runs.
        If idsctl.Count = 0 Then Return rs
        Dim ed = Curs.Editor
        Dim idsr As List(Of ObjectId) = ed.SelectAll(0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.GM")
        ' "*LINE" is a wildcard, so any edge entity type ending in LINE is read here.
        Dim idsl As List(Of ObjectId) = ed.SelectAll(0, "*LINE", -3, 1001, "MIVELIA.MBD.GM.MIA")
        Dim wms As New List(Of Point3dCollection)
        ' selection
        Using tr = idsctl(0).Database.TransactionManager.StartTransaction
            ' list of MIA-Beams
            Dim dic As New Dictionary(Of ObjectId, ObjectId)            ' dic(MIA, Beam). REV.1
            Dim beamrs As New List(Of RotatedDimension)
            For Each i As ObjectId In idsl
                Dim cv = TryCast(tr.GetObject(i, OpenMode.ForRead), Curve)
                If cv IsNot Nothing AndAlso cv.Length > 0 AndAlso cv.GetXDataForApplication("MIVELIA.MBD.GM.MIA") IsNot Nothing Then
                    Dim mia As ObjectId = cv.IDNth(1, "MIVELIA.MBD.GM.MIA")
                    If mia <> ObjectId.Null AndAlso Not mia.IsErased Then
                        dic.Add(i, mia)
                    End If
                End If
            Next
            ' all beams
            For Each i As ObjectId In idsr
                Dim rd = TryCast(tr.GetObject(i, OpenMode.ForRead), RotatedDimension)
                ' The threshold here is above 1 unit, looser than the 10 used elsewhere.
                If rd IsNot Nothing AndAlso rd.Measurement > 1.0 Then
                    beamrs.Add(rd)
                End If
            Next
            ' Fill in with idsctl
            For Each id As ObjectId In idsctl
                Dim rd = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If rd Is Nothing Then Continue For
                ' CTL-beam=rd 
                rs.Add(id)
                ' add CTL's beam
                For Each r In From x In beamrs Where Min({x.XLine1Point.Dist2d(rd.XLine1Point), x.XLine1Point.Dist2d(rd.XLine2Point), x.XLine2Point.Dist2d(rd.XLine1Point), x.XLine2Point.Dist2d(rd.XLine2Point)}) < 3.0
                    rs.AddIf({r.ObjectId})
                    ' add MIA of Beam (=ctl)
                    For Each m In From x In dic Where x.Value = r.ObjectId
                        rs.AddIf({m.Key})
                    Next
                Next

            Next
        End Using

        Return rs
    End Function

End Module
End Namespace
