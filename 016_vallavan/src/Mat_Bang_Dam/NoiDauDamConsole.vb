' For each given rotated dimension treated as a beam, this positions a line at each of its two
' extension-line points, creating one or reshaping an existing one. It first gathers every beam
' dimension and every tagged line through extended-data filters, then does all work in one
' transaction committed at the end. An end is skipped when another beam dimension's extension
' point lies within 3 units of it.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Mat_Bang_Dam
Module NoiDauDamConsole
    Sub FillTheConsole(ids As List(Of ObjectId))
        Dim doc = Curs.Document
        Dim db = doc.Database
        Dim ed = doc.Editor

        ' Group code 0 filters by entity type, -3 with 1001 requires extended data under that
        ' application name; lines and dimensions use different application names.
        Dim fcvs = EDs.SelectAll(ed, {0, "LINE", -3, 1001, "MIVELIA.MBD.BEA.FIL"})
        Dim dims = EDs.SelectAll(ed, {0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA"})
        Using tr = doc.TransactionManager.StartTransaction
            Dim ms = CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            '1a. Tat ca cac dimensions da duoc ve
            Dim allBeams = New List(Of RotatedDimension)
            For Each id2 In dims
                If id2.IsErased Then Continue For
                Dim brs = TryCast(tr.GetObject(id2, OpenMode.ForRead), RotatedDimension)
                ' Dimensions that are not rotated, or measure under 10, are left out of the
                ' neighbour check and only logged.
                If brs IsNot Nothing AndAlso brs.Measurement >= 10 Then
                    allBeams.Add(brs)
                Else
                    ' brs may be Nothing here, so the null-conditional call keeps logging from
                    ' throwing.
                    EDs.Princ(" rd=" & brs?.ToString() & " at id=" & id2.Handle.ToString, "")
                    If brs IsNot Nothing Then
                        EDs.Princ(" rdp1/p2=" & EDs.ToXY(brs.XLine1Point, brs.XLine2Point) &
                          "/ Bounds=" & brs.Bounds.Value.ToString(), "")
                    End If
                End If
            Next

            '1b. select toan bo cac canh line thuoc FIL => han che Select
            Dim ffcvs = (From id1 In fcvs Select TryCast(tr.GetObject(id1, OpenMode.ForWrite), Line)).ToList()
            EDs.Princ("FillTheConsole: AllBeams=" & allBeams.Count &
                  "/ fillcvs=" & ffcvs.Count &
                  "/ ids=" & ids.Count, "")
            For Each id1 In ids
                Dim d2 = TryCast(tr.GetObject(id1, OpenMode.ForRead), RotatedDimension)
                ' Uses the same threshold of 10 as the neighbour list, so short or non-rotated
                ' inputs get no lines.
                If d2 Is Nothing OrElse d2.Measurement < 10 Then
                    EDs.Princ(" rd=" & d2?.ToString() & " at id=" & id1.Handle.ToString, "")
                    If d2 IsNot Nothing Then
                        EDs.Princ(" rdp1/p2=" & EDs.ToXY(d2.XLine1Point, d2.XLine2Point) &
                      "/ Bounds=" & d2.Bounds.Value.ToString(), "")
                    End If
                    Continue For
                End If
                Dim brStartEnd = BeamInfor.ReadFrom(d2)
                For Each p In {d2.XLine1Point, d2.XLine2Point}
                    EDs.Princ(" Find with => p=" & EDs.ToXY(p), "")
                    ' Example: p at (0,0) and another beam's XLine1Point at (2,0) gives distance
                    ' 2, under 3, so this end is skipped.
                    If allBeams.Any(Function(x) x.ObjectId <> id1 AndAlso (
                                    (x.XLine1Point.Dist2d(p) < 3) OrElse (x.XLine2Point.Dist2d(p) < 3))) Then Continue For
                    ' Picks the nearest tagged line whose midpoint is within 500 units and whose
                    ' first or second stored id is this dimension; the Nothing check covers
                    ' selected objects that failed the Line cast.
                    Dim ffcv = ffcvs.Where(
                                    Function(x) x IsNot Nothing AndAlso
                                    Curves.MidPoint(x).Dist2d(p) < 500 AndAlso (
                                        Xdatas.IDNth(x, 1, "MIVELIA.MBD.BEA.FIL") = id1 OrElse
                                        Xdatas.IDNth(x, 2, "MIVELIA.MBD.BEA.FIL") = id1)).OrderBy(
                                    Function(x) Curves.MidPoint(x).Dist2d(p)).FirstOrDefault()
                    If ffcv Is Nothing Then
                        ffcv = New Line(Coords.Near(p, brStartEnd.CLeft.StartPoint, brStartEnd.CLeft.EndPoint),
                                    Coords.Near(p, brStartEnd.CRight.StartPoint, brStartEnd.CRight.EndPoint))
                        Tbls.SetLayer(ffcv, mdl_setup_sxcad.LA_BT())
                        ffcv.ColorIndex = 256
                        DatabaseExtentstions.ToDatabase(ffcv, tr, ms)
                        ' Tagging with this application name lets the selection above pick the
                        ' line up on later runs.
                        Xdatas.AddXdata(ffcv, "MIVELIA.MBD.BEA.FIL", brStartEnd.ObjectId)
                        EDs.Princ(" not found => new fcv=" & ffcv.Handle.ToString & " at " & EDs.ToXY(p), "")
                    Else
                        EDs.Princ(" found fcv=" & ffcv.Handle.ToString & " at " & EDs.ToXY(p), "")
                        ' Allowed because the candidate lines were opened ForWrite.
                        ffcv.StartPoint = Coords.Near(p, brStartEnd.CLeft.StartPoint, brStartEnd.CLeft.EndPoint)
                        ffcv.EndPoint = Coords.Near(p, brStartEnd.CRight.StartPoint, brStartEnd.CRight.EndPoint)
                    End If
                Next
            Next

            ' Without this commit, every created or reshaped line is discarded when the
            ' transaction is disposed.
            tr.Commit()
        End Using
    End Sub

End Module
End Namespace
