' Closes the open ends of beam dimensions with short lines. For each given rotated dimension,
' every end not shared with another beam dimension gets a line spanning the beam's left and right
' curves, either reusing a tagged line found nearby or creating a new one. All tagged lines and
' beam dimensions are selected first, then one transaction edits or adds lines before a single
' commit. Each new line carries xdata pointing back to its beam, so later runs move it instead of
' adding a duplicate.
Imports vallavan.Mat_bang_dam.Curs
Imports vallavan.Mat_bang_dam.Tbls
Imports vallavan.Mat_bang_dam.EDs
Imports vallavan.Mat_bang_dam.Xdatas
Imports vallavan.Mat_bang_dam.Coords
Imports vallavan.Mat_bang_dam.Curves
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports acDb = Autodesk.AutoCAD.DatabaseServices
Imports acGe = Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
    Module NoiDauDamConsole
        Public Sub FillTheConsole(ids As List(Of acDb.ObjectId))
            Dim acDoc = Document, acCurDb = acDoc.Database, ed = acDoc.Editor
            ' Lines tagged with the fill name are candidate end lines. Dimensions tagged with the
            ' beam name are every beam, used to tell joined ends from free ones.
            Dim dimNoiDauDams = SelectAll(ed, 0, "LINE", -3, 1001, "MIVELIA.MBD.BEA.FIL")
            Dim AllDims = SelectAll(ed, 0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA")
            Using trans = acDoc.TransactionManager.StartTransaction
                ' Opened for write because new end lines are appended to the current space.
                Dim btr As acDb.BlockTableRecord = trans.GetObject(acCurDb.CurrentSpaceId, 1)
                Dim alldimbeams As New List(Of acDb.RotatedDimension)
                For Each i In AllDims
                    If i.IsErased Then Continue For
                    Dim ri = TryCast(trans.GetObject(i, 0), acDb.RotatedDimension)
                    ' Dimensions that are erased, not rotated or measure under 10 are only logged
                    ' and never count as neighbours, so an end touching one still counts as open.
                    If ri Is Nothing OrElse ri.Measurement < 10 Then
                        Princ(" rd=" & If(ri IsNot Nothing, ri.ToString, "") & " at id=" & i.Handle.ToString, "")
                        If Not ri Is Nothing Then Princ(" rdp1/p2=" & ToXY(ri.XLine1Point, ri.XLine2Point) & "/ Bounds=" & ri.Bounds.Value.ToString, "")
                        Continue For
                    End If

                    alldimbeams.Add(ri)
                Next
                ' Opened for write so found lines can be moved. A non-Line becomes Nothing, which
                ' the filter below skips.
                Dim fils = (From i In dimNoiDauDams Select TryCast(trans.GetObject(i, 1), acDb.Line)).ToList
                Princ("FillTheConsole: AllBeams=" & alldimbeams.Count & "/ fillcvs=" & fils.Count & "/ ids=" & ids.Count, "")
                For Each ix In ids
                    Dim beam = TryCast(trans.GetObject(ix, 0), acDb.RotatedDimension)
                    If beam Is Nothing OrElse beam.Measurement < 10 Then
                        Princ(" rd=" & If(beam IsNot Nothing, beam.ToString, "") & " at id=" & ix.Handle.ToString, "")
                        If Not beam Is Nothing Then Princ(" rdp1/p2=" & ToXY(beam.XLine1Point, beam.XLine2Point) & "/ Bounds=" & beam.Bounds.Value.ToString, "")
                        Continue For
                    End If

                    Dim bif = BeamInfor.ReadFrom(beam)
                    Dim points As New List(Of acGe.Point3d)
                    points.Add(beam.XLine1Point) : points.Add(beam.XLine2Point)
                    For Each i In points
                        Princ(" Find with => p=" & ToXY(i), "")
                        ' An end within 3 units of another beam's extension point is a joint and
                        ' gets no line. The beam itself is excluded so its own points never match.
                        If alldimbeams.Any(Function(x) x.ObjectId <> ix AndAlso (x.XLine1Point.Dist2d(i) < 3 OrElse x.XLine2Point.Dist2d(i) < 3)) Then
                            Continue For
                        End If
                        ' Only lines within 500 units whose first or second xdata id names this
                        ' beam qualify, and the nearest wins, so each end reuses its own line.
                        Dim fcv = fils.Where(Function(x) Not x Is Nothing AndAlso x.MidPoint.Dist2d(i) < 500 AndAlso (IDNth(x, 1, "MIVELIA.MBD.BEA.FIL") = ix OrElse IDNth(x, 2, "MIVELIA.MBD.BEA.FIL") = ix)).OrderBy(Function(x) x.MidPoint.Dist2d(i)).FirstOrDefault()
                        If fcv Is Nothing Then
                            fcv = New acDb.Line(Near(i, bif.CLeft.StartPoint, bif.CLeft.EndPoint), Near(i, bif.CRight.StartPoint, bif.CRight.EndPoint))
                            ' Colour index 256 means ByLayer.
                            SetLayer(fcv, "LA.BT") : fcv.ColorIndex = 256
                            fcv.ToDatabase(trans, btr)
                            AddXdata(fcv, "MIVELIA.MBD.BEA.FIL", bif.ObjectId)
                            Princ(" not found => new fcv=" & fcv.Handle.ToString & " at " & ToXY(i), "")
                        Else
                            Princ(" found fcv=" & fcv.Handle.ToString & " at " & ToXY(i), "")
                            ' Reused lines are refitted to the beam's current left and right
                            ' curves.
                            fcv.StartPoint = Near(i, bif.CLeft.StartPoint, bif.CLeft.EndPoint)
                            fcv.EndPoint = Near(i, bif.CRight.StartPoint, bif.CRight.EndPoint)
                        End If
                    Next
                Next
                ' Nothing is saved if an exception escapes before this commit.
                trans.Commit()
            End Using
        End Sub

    End Module
End Namespace
