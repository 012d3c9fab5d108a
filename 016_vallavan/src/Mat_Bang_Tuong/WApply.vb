' Turns selected wall dimensions into drawn wall outlines and then tidies the plan around them.
' W_apply reads each qualifying rotated dimension through WallInfor, hides its dimension and
' extension lines, widens its text gap and adds the wall's left and right curves to the current
' space, tagging them with the dimension's handle. It can optionally gather neighbouring wall
' dimensions and their tagged curves, then passes everything to the crossing-trim and extend
' routines. Finally it caps each free wall end with a fill line. Each step opens its own
' transaction, so the curves already exist when the trim, extend and cap steps select them.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Mat_Bang_Tuong

Module WApply
    <System.Runtime.CompilerServices.Extension>
    Function W_apply(ByVal ids As ObjectIdCollection, ByVal find_outside As Boolean) As List(Of ObjectId)
        Dim re As New List(Of ObjectId)
        Dim doc = Application.DocumentManager.MdiActiveDocument, db = doc.Database
        EDs.Princ(vbLf & vbLf & "MCR_apply: ids=" & ids.Count)
        If ids.Count < 1 Then Return re
        '
        Dim idtexts As New List(Of ObjectId)
        Using t As Transaction = doc.TransactionManager.StartTransaction
            Dim bl As BlockTableRecord = t.GetObject(db.CurrentSpaceId, 1)
            For Each id As ObjectId In ids
                Dim rd As RotatedDimension = TryCast(t.GetObject(id, 1), RotatedDimension)
                ' Only rotated dimensions measuring at least 10 count as walls; everything else is
                ' skipped without being reported.
                If rd Is Nothing OrElse rd.Measurement < 10 Then Continue For
                ' Every qualifying dimension is collected for end-capping later, including those
                ' with B of 1 or less that get no curves.
                idtexts.Add(id)
                Dim bi As WallInfor = WallInfor.ReadFrom(rd)
                EDs.Princ("MCR_apply: Beam " & bi.Name & " " & bi.B & "x" & bi.H & " " & bi.P01.ToXY(bi.P02))
                If bi.B > 1 Then
                    ' Suppresses both dimension lines and both extension lines, so only the text
                    ' stays visible over the drawn wall.
                    rd.Dimsd1 = True
                    rd.Dimsd2 = True
                    rd.Dimse1 = True
                    rd.Dimse2 = True
                    '

                    Dim mia_dis As Double = bi.B - bi.Dx + 0.5 * rd.Dimtsz * rd.Dimscale
                    rd.Dimgap = Math.Max(rd.Dimgap, mia_dis + 50)
                    re.Add(id)
                    Dim cvs As List(Of Curve) = GetOffsetBeamW(rd)
                    ' GetOffsetBeamW returns either two curves or none, so any other count is only
                    ' logged.
                    If cvs.Count = 2 Then
                        For Each c As Curve In cvs
                            c.ColorIndex = 256
                            Tbls.SetLayer(c, LA_BT())
                            ' The handle stored here lets GetMIAAndCTLbyCTLW link each outline
                            ' curve back to its dimension.
                            c.AddXdata("vallaVan.MBT.BEA.MIA", rd.Handle)
                            re.Add(bl.AppendEntity(c))
                            t.AddNewlyCreatedDBObject(c, True)
                        Next
                    Else
                        EDs.Princ(" cvs = " & cvs.Count)
                    End If
                Else
                    EDs.Princ("MCR_apply: Beam " & bi.Name & " " & bi.B & "x" & bi.H)
                End If
            Next
            t.Commit()
        End Using
        ' Runs after Commit, because the neighbour search selects tagged curves from the drawing
        ' and needs the new ones to be there.
        If find_outside Then re.AddIfs(GetMIAAndCTLbyCTLW(ids.ToList))
        ' The trim works on everything collected so far, and its result, not the returned list,
        ' drives the extend step.
        Dim idsctl As ObjectIdCollection = UT_CrossingTrimW(re)
        FCExtendWs.FCIDSW(idsctl, find_outside)
        ' Capping runs last so it measures the curves after trimming and extending have changed
        ' them.
        FillTheConsoleW(idtexts)
        Return re
    End Function
    ''' <summary>
    ''' Caps each wall end that no other wall dimension reaches with a line tagged
    ''' vallaVan.MBT.BEA.FIL.
    ''' </summary>
    Private Sub FillTheConsoleW(ByVal ids As List(Of ObjectId))
        ' Ends are matched by position alone: a wall end is free when no other tagged dimension
        ' has an extension point within 3 units of it.
        Dim doc = Curs.Document, db = doc.Database, ed = doc.Editor
        '
        Dim lwids As List(Of ObjectId) = ed.SelectAll(0, "LINE", -3, 1001, "vallaVan.MBT.BEA.FIL")
        Dim tids As List(Of ObjectId) = ed.SelectAll(0, "*DIMENSION", -3, 1001, "vallaVan.MBT.BEA")

        Using t As Transaction = doc.TransactionManager.StartTransaction
            Dim bl As BlockTableRecord = t.GetObject(db.CurrentSpaceId, 1)
            Dim AllBeams As New List(Of RotatedDimension)
            For Each id In tids
                Dim rd As RotatedDimension = TryCast(t.GetObject(id, 0), RotatedDimension)
                ' Short or non-rotated dimensions are logged with their handle and points, and
                ' they are never treated as neighbouring walls.
                If rd Is Nothing OrElse rd.Measurement < 10 Then
                    EDs.Princ(" rd=" & If(rd IsNot Nothing, rd.Measurement.ToString, "Nothing") & " at id=" & id.Handle.ToString)
                    If rd IsNot Nothing Then EDs.Princ(" rdp1/p2=" & rd.XLine1Point.ToXY(rd.XLine2Point) & "/ Bounds=" & rd.Bounds.Value.ToString)
                Else
                    AllBeams.Add(rd)
                End If
            Next
            '--------
            Dim fillcvs As List(Of Line) = (From x In lwids Select TryCast(t.GetObject(x, 1), Line)).ToList
            EDs.Princ("FillTheConsole: AllBeams=" & AllBeams.Count & "/ fillcvs=" & fillcvs.Count & "/ ids=" & ids.Count)
            Dim infors As New List(Of WallInfor)
            For Each idtext In ids
                Dim rdt As RotatedDimension = TryCast(t.GetObject(idtext, 0), RotatedDimension)
                If rdt Is Nothing OrElse rdt.Measurement < 10 Then
                    EDs.Princ(" rd=" & If(rdt IsNot Nothing, rdt.Measurement.ToString, "Nothing") & " at id=" & idtext.Handle.ToString)
                    If rdt IsNot Nothing Then EDs.Princ(" rdp1/p2=" & rdt.XLine1Point.ToXY(rdt.XLine2Point) & "/ Bounds=" & rdt.Bounds.Value.ToString)
                Else
                    Dim bi As WallInfor = WallInfor.ReadFrom(rdt)
                    infors.Add(bi)
                    Dim pts As New List(Of Point3d) From {rdt.XLine1Point, rdt.XLine2Point}
                    For Each pt As Point3d In pts
                        If Not AllBeams.Any(Function(x)
                                                ' The wall's own dimension is excluded, so each end
                                                ' is tested only against other walls.
                                                Return x.ObjectId <> idtext AndAlso (x.XLine1Point.Dist2d(pt) < 3 OrElse x.XLine2Point.Dist2d(pt) < 3)
                                            End Function) Then
                            'External Window
                            Dim fl As Line = fillcvs.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.MidPoint.Dist2d(pt) < 500 AndAlso (Mat_Bang_Dam.Xdatas.IDNth(x, 1, "vallaVan.MBT.BEA.FIL") = bi.ObjectId OrElse Mat_Bang_Dam.Xdatas.IDNth(x, 2, "vallaVan.MBT.BEA.FIL") = bi.ObjectId))
                            If fl Is Nothing Then
                                ' The cap runs from the left curve to the right curve at this end,
                                ' with both points taken through pt.Near on each curve's start and
                                ' end.
                                fl = New Line(pt.Near(bi.CLeft.StartPoint, bi.CLeft.EndPoint), pt.Near(bi.CRight.StartPoint, bi.CRight.EndPoint))
                                Tbls.SetLayer(fl, "LA.BT")
                                fl.ColorIndex = 256
                                fl.ToDatabase(t, bl)
                                fl.AddXdata("vallaVan.MBT.BEA.FIL", bi.ObjectId)
                            Else
                                ' Moving the matched line instead of adding a new one keeps
                                ' repeated runs from stacking duplicate caps at one end.
                                fl.StartPoint = pt.Near(bi.CLeft.StartPoint, bi.CLeft.EndPoint)
                                fl.EndPoint = pt.Near(bi.CRight.StartPoint, bi.CRight.EndPoint)
                            End If
                        End If
                    Next
                End If
            Next
            '-------
            t.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Expands a set of dimensions with every tagged dimension that shares an extension point with
    ''' one of them, within 3 units, plus the outline curves tagged to those neighbours.
    ''' </summary>
    Private Function GetMIAAndCTLbyCTLW(ByVal idsctl As List(Of ObjectId)) As List(Of ObjectId)
        Dim re As New List(Of ObjectId)
        ' This early return also protects the idsctl(0) lookup that picks the database below.
        If idsctl.Count = 0 Then Return re
        '
        Dim ed As Editor = Curs.Editor
        Dim idTexts As List(Of ObjectId) = ed.SelectAll(0, "*DIMENSION", -3, 1001, "vallaVan.MBT.BEA")
        Dim idmias As List(Of ObjectId) = ed.SelectAll(0, "*LINE", -3, 1001, "vallaVan.MBT.BEA.MIA")
        Dim cvs As New List(Of Point3dCollection)
        Using t As Transaction = idsctl(0).Database.TransactionManager.StartTransaction
            ' Maps each tagged outline curve to its owning dimension. Curves of zero length and
            ' links to erased or null ids are left out.
            Dim fillLinesMIA As New Dictionary(Of ObjectId, ObjectId)
            Dim allTexts As New List(Of RotatedDimension)
            For Each id In idmias
                Dim c As Curve = TryCast(t.GetObject(id, 0), Curve)
                If c IsNot Nothing AndAlso c.Length > 0 AndAlso c.GetXDataForApplication("vallaVan.MBT.BEA.MIA") IsNot Nothing Then
                    Dim idtext = Mat_Bang_Dam.Xdatas.IDNth(c, 1, "vallaVan.MBT.BEA.MIA")
                    If idtext <> ObjectId.Null AndAlso Not idtext.IsErased Then
                        fillLinesMIA.Add(id, idtext)
                    End If
                End If
            Next
            For Each id In idTexts
                Dim rdt As RotatedDimension = TryCast(t.GetObject(id, 0), RotatedDimension)
                ' The neighbour threshold here is above 1, which is looser than the at-least-10
                ' rule used elsewhere.
                If rdt IsNot Nothing AndAlso rdt.Measurement > 1 Then
                    allTexts.Add(rdt)
                End If
            Next

            ' Each input rotated dimension is kept, even when it has no neighbours.
            For Each id In idsctl
                Dim rd As RotatedDimension = TryCast(t.GetObject(id, 0), RotatedDimension)
                If rd Is Nothing Then Continue For
                re.Add(id)
                ' The smallest of the four cross distances between extension points decides
                ' adjacency. A dimension is also its own match, at distance 0.
                For Each rdt In allTexts.Where(Function(x)
                                                   Return Maths.Min(x.XLine1Point.Dist2d(rd.XLine1Point), x.XLine1Point.Dist2d(rd.XLine2Point),
                             x.XLine2Point.Dist2d(rd.XLine1Point), x.XLine2Point.Dist2d(rd.XLine2Point)) < 3
                                               End Function)
                    re.AddIf(rdt.ObjectId)
                    ' Adds every outline curve that points back to the matched dimension, usually
                    ' its left and right curves.
                    For Each fillMIA In fillLinesMIA.Where(Function(x) x.Value = rdt.ObjectId)
                        re.AddIf(fillMIA.Key)
                    Next
                Next
            Next

        End Using

        Return re
    End Function
    ''' <summary>
    ''' Builds the two wall outline curves from WallInfor, coloured ByLayer on LA.BT. They are not
    ''' yet in the database, so the caller must append them.
    ''' </summary>
    Private Function GetOffsetBeamW(ByVal rd As RotatedDimension) As List(Of Curve)
        Dim re As New List(Of Curve)
        ' The empty result for a missing or short dimension is what makes the caller's two-curve
        ' check fail.
        If rd Is Nothing OrElse rd.Measurement < 10 Then Return re
        Dim bi As WallInfor = WallInfor.ReadFrom(rd)
        Dim cvl As Curve = bi.CLeft
        cvl.ColorIndex = 256
        Tbls.SetLayer(cvl, "LA.BT")
        re.Add(cvl)

        Dim cvr As Curve = bi.CRight
        cvr.ColorIndex = 256
        Tbls.SetLayer(cvr, "LA.BT")
        re.Add(cvr)
        Return re
    End Function
End Module
End Namespace
