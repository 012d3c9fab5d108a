' Builds Plan objects from drawing curves that carry extended data or sit on given layers, and
' reads the name stored in a boundary's extended data. The parameterless GetPlans selects the
' curves, and the overload reads them in one locked transaction. Boundaries come first: each
' becomes a Plan with an offset copy. Edges, grids, openings and lower floors are then attached to
' the Plan whose offset outline holds them, so the Plan list must exist before those passes run.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_bang_dam
Module PlanExtensions
    <System.Runtime.CompilerServices.Extension> _
    Public Function GetXname(Boundary As DBObject) As String
        ' The first extended-data item is the registered application name, so index 1 is the first
        ' stored value; with no data for that application, the result is an empty string.
        Dim rb = Boundary.GetXDataForApplication("MIVELIA.MBD.MB")
        Dim xname = If(rb IsNot Nothing, rb.AsArray()(1).Value.ToString(), "")
        Return xname
    End Function
    <System.Runtime.CompilerServices.Extension> _
    Public Function GetPlans(ed As Editor) As List(Of Plan)
        ' The arguments come in code/value pairs: 0 filters by entity type ("*LINE" matches any
        ' type ending in LINE), -3 with 1001 filters by extended-data application, and 8 filters
        ' by layer.
        Dim mbids = ed.SelectAll(0, "*LINE", -3, 1001, "MIVELIA.MBD.MB")
        Dim ltids = ed.SelectAll(0, "*LINE", -3, 1001, "MIVELIA.MBD.LT")
        Dim stids = ed.SelectAll(0, "*LINE", -3, 1001, "MIVELIA.MBD.ST")
        Dim ids = ed.SelectAll(0, "*LINE", 8, "LA.BT")
        Dim grids = ed.SelectAll(0, "*LINE", 8, "LA.TRUC")
        Return ed.GetPlans(mbids, ltids, stids, ids, grids)
    End Function

    <System.Runtime.CompilerServices.Extension> _
    Public Function GetPlans(ed As Editor, mbids As List(Of ObjectId), ltids As List(Of ObjectId), stids As List(Of ObjectId), ids As List(Of ObjectId), grids As List(Of ObjectId)) As List(Of Plan)

        Dim mbs As New List(Of Plan)
        ' Offset distance: a text of "30" gives 30. A text of "5", or one that gives 0, keeps the
        ' default of 50, because only values above 10 are used.
        Dim c As Double = 50
        If MyCommands.taodamwpf.tbLopNorlazoVe.Text.ToDouble(0) > 10 Then c = MyCommands.taodamwpf.tbLopNorlazoVe.Text.ToDouble(0)
        Dim p As Plan = Nothing

        Using Curs.Document.LockDocument()
            Using tr = Curs.Start(Nothing)
                For Each mbid As ObjectId In mbids
                    Dim mbc = TryCast(tr.GetObject(mbid, OpenMode.ForRead), Curve)
                    If mbc Is Nothing Then
                        Continue For
                    Else

                        Dim mbo As Curve = TryCast(mbc.Clone, Curve)

                        ' The boundary is offset by -c, while openings and lower floors below are
                        ' offset by +c.
                        mbo = mbo.GetFirstOffset(-c)

                        p = New Plan
                        ' A clone is stored so the Plan does not hold the database object that is
                        ' opened inside this transaction.
                        p.Boundary = TryCast(mbc.Clone, Curve)
                        p.Coordinates = mbc.Coordinates
                        p.Boundary50 = mbo
                        p.Coordinates50 = mbo.Coordinates
                        p.Boundaries50 = mbo.Explode.ToList.ToList(Of Curve)()

                        p.Xname = mbc.GetXname
                        p.BoundId = mbid

                        p.GenerateEdgeBoundaries()

                        mbs.Add(p)
                    End If

                Next

                For Each plid As ObjectId In ids
                    Dim plc = TryCast(tr.GetObject(plid, OpenMode.ForWrite), Curve)

                    ' Only the first Plan whose offset outline holds the curve's midpoint gets the
                    ' curve, so each edge goes to at most one Plan.
                    p = mbs.FirstOrDefault(Function(x) plc IsNot Nothing AndAlso plc.MidPoint.Inside(x.Coordinates50))
                    If plc IsNot Nothing AndAlso plc.Visible AndAlso plc.Bounds.HasValue AndAlso p IsNot Nothing Then
                        p.Edges.Add(plc.Explode)
                    End If
                Next


                For Each grid As ObjectId In grids
                    Dim grc = TryCast(tr.GetObject(grid, OpenMode.ForRead), Curve)

                    If grc IsNot Nothing AndAlso grc.Visible AndAlso grc.Bounds.HasValue Then

                        ' A grid line can join several Plans: if it crosses the original boundary,
                        ' if its midpoint is inside the offset outline, or if its midpoint lies
                        ' within 100 of the offset boundary.
                        For Each mbp In mbs.Where(Function(x) grc.IntersectP(x.Boundary, Autodesk.AutoCAD.DatabaseServices.Intersect.OnBothOperands) = True OrElse grc.MidPoint.Inside(x.Coordinates50) OrElse grc.MidPoint.MinDist(x.Boundary50, False) < 100)
                            mbp.Grids.Add(TryCast(grc.Clone, Curve))
                        Next
                    End If
                Next

                For Each hole As ObjectId In ltids
                    Dim hc = TryCast(tr.GetObject(hole, OpenMode.ForRead), Curve)
                    hc = hc.GetFirstOffset(c)
                    ' Containment is tested with the centre of the offset curve's bounding box,
                    ' not with the curve itself.
                    p = mbs.FirstOrDefault(Function(x) hc.Bounds.Value.Center.Inside(x.Coordinates50))
                    If hc IsNot Nothing AndAlso hc.Visible AndAlso hc.Bounds.HasValue AndAlso p IsNot Nothing Then
                        p.Holes.Add(TryCast(hc.Clone, Curve))
                        ' HolesAndLowers gathers openings and lower floors together, each as a
                        ' separate clone from its own list.
                        p.HolesAndLowers.Add(TryCast(hc.Clone, Curve))
                    End If
                Next

                For Each hole As ObjectId In stids
                    Dim hc = TryCast(tr.GetObject(hole, OpenMode.ForRead), Curve)
                    hc = hc.GetFirstOffset(c)
                    p = mbs.FirstOrDefault(Function(x) hc.Bounds.Value.Center.Inside(x.Coordinates50))
                    If hc IsNot Nothing AndAlso hc.Visible AndAlso hc.Bounds.HasValue AndAlso p IsNot Nothing Then

                        p.LowerFloors.Add(TryCast(hc.Clone, Curve))
                        p.HolesAndLowers.Add(TryCast(hc.Clone, Curve))
                    End If
                Next

                For Each mbp In mbs

                Next

                tr.Commit()
            End Using

        End Using

        ' Plans come back in the order of the boundary ids passed in.
        Return mbs
    End Function

End Module
End Namespace
