' Builds Plan objects from AutoCAD curves that carry XData under one of three application names or
' sit on the grid or beam layer. The one-argument GetPlans gets its curve ids in one of two ways.
' It sorts a given id list into five buckets, or, when no list is given, it selects the curves
' from the drawing. It then passes the buckets to the five-list overload. That overload makes a
' Plan for each border, together with a copy offset by minus LoM. Beams, grids, holes and lower
' floors are then attached to plans by testing points against those coordinates.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.StringExtensions
Imports vallavan.sxBasic

Namespace Mat_Bang_Dam

Module PlanExtensions
    <Extension()>
    Function GetPlanXName(Boundary As DBObject) As String
        ' Element 0 of an XData buffer is the registered application name, so element 1 is the
        ' first stored value. When the curve has no such XData, the result is the empty string.
        Dim rb = Boundary.GetXDataForApplication("MIVELIA.MBD.MB")
        Dim result = If(rb?.AsArray()(1).Value.ToString, "")
        Return result
    End Function


    <Extension()>
    Function GetPlans(ed As Editor, Optional idsall As List(Of ObjectId) = Nothing) As List(Of Plan)
        ' Three buckets are keyed by XData application name and two by the layer names that
        ' LA_TRUC and LA_BT return.
        Dim ids As New Dictionary(Of String, List(Of ObjectId)) From {
                {"MIVELIA.MBD.MB", New List(Of ObjectId)},
                {"MIVELIA.MBD.LT", New List(Of ObjectId)},
                {"MIVELIA.MBD.ST", New List(Of ObjectId)},
                {LA_TRUC(), New List(Of ObjectId)},
                {LA_BT(), New List(Of ObjectId)}
            }
        If idsall.IsNN Then
            Using tr = Start(Nothing)
                For Each item In idsall
                    Dim cv = TryCast(tr.GetObject(item, OpenMode.ForRead), Curve)
                    If cv Is Nothing Then
                        Continue For
                    End If
                    ' Every key is tested, so one curve can land in several buckets: once for
                    ' matching XData and once for a matching layer name.
                    For Each key In ids.Keys
                        If cv.GetXDataForApplication(key).IsNN Then
                            ids(key).Add(item)
                        ElseIf cv.Layer.Eq(key) Then
                            ids(key).Add(item)
                        End If
                    Next
                Next
                ' The objects were only read, but committing closes the transaction normally.
                tr.Commit()
            End Using
        End If
        ' Without an id list, each bucket comes from a drawing-wide selection. The arguments read
        ' as DXF filter pairs: 0 for entity type, -3 with 1001 for XData application, and 8 for
        ' layer.
        Dim mbids = If(idsall.IsNN, ids("MIVELIA.MBD.MB"), ed.SelectAll(0, "*LINE", -3, 1001, "MIVELIA.MBD.MB"))
        Dim ltids = If(idsall.IsNN, ids("MIVELIA.MBD.LT"), ed.SelectAll(0, "*LINE", -3, 1001, "MIVELIA.MBD.LT"))
        Dim stids = If(idsall.IsNN, ids("MIVELIA.MBD.ST"), ed.SelectAll(0, "*LINE", -3, 1001, "MIVELIA.MBD.ST"))
        Dim ids50 = If(idsall.IsNN, ids(LA_BT()), ed.SelectAll(0, "*LINE", 8, LA_BT()))
        Dim grids = If(idsall.IsNN, ids(LA_TRUC()), ed.SelectAll(0, "*LINE", 8, LA_TRUC()))
        Return ed.GetPlans(mbids, ltids, stids, ids50, grids)
    End Function

    <Extension()>
    Function GetPlans(ed As Editor,
                      mbids As List(Of ObjectId),
                      ltids As List(Of ObjectId),
                      stids As List(Of ObjectId),
                      ids As List(Of ObjectId),
                      grids As List(Of ObjectId)
                      ) As List(Of Plan)
        Dim result As New List(Of Plan)
        ' The offset distance defaults to 50. Text that parses to 120 gives 120, while text that
        ' parses to 8, or to 0, keeps 50.
        Dim LoM As Double = 50
        If MyCommands.taodamwpf.tbLopNorlazoVe.Text.ToDouble(0) > 10 Then
            LoM = MyCommands.taodamwpf.tbLopNorlazoVe.Text.ToDouble(0)
        End If
        ' The lock is needed because beam curves are opened for write inside this transaction.
        Using Curs.Document.LockDocument()

            Using tr = Start(Nothing)
                Dim plan As Plan = Nothing
                Try

                    For Each item In mbids
                        Dim border = TryCast(tr.GetObject(item, OpenMode.ForRead), Curve)
                        If border Is Nothing Then Continue For

                        ' A border whose center lies inside an already built plan is merged into
                        ' that plan instead of creating a second one.
                        plan = result.FirstOrDefault(Function(x) border.GetCenterObject.Inside(x.Coordinates))
                        If plan IsNot Nothing Then
                            ' The plan name is only replaced while it still holds the bare
                            ' application name.
                            If plan.Xname.Eq("MIVELIA.MBD.MB") Then
                                plan.Xname = border.GetPlanXName
                                ' The last two characters decide direction. For example, "P1LT"
                                ' sets IsUp and "P1MD" sets IsDown, while names shorter than two
                                ' characters set neither.
                                plan.IsUp = plan.Xname IsNot Nothing AndAlso plan.Xname.Length > 1 AndAlso plan.Xname.Right(2).Any("LT", "MT")
                                plan.IsDown = plan.Xname IsNot Nothing AndAlso plan.Xname.Length > 1 AndAlso plan.Xname.Right(2).Any("LD", "MD")
                            End If
                        Else
                            Dim new_Up_b50 = TryCast(border.Clone(), Curve)
                            ' This offset outline (Boundary50, Coordinates50, Boundaries50) is the
                            ' shape that beams, holes and lower floors are matched against below.
                            new_Up_b50 = new_Up_b50.GetFirstOffset(-LoM)
                            plan = New Plan With {
                                .Boundary = TryCast(border.Clone(), Curve),
                                .Coordinates = border.Coordinates,
                                .Boundary50 = new_Up_b50,
                                .Coordinates50 = new_Up_b50.Coordinates,
                                .Boundaries50 = new_Up_b50.Explode.ToList.ToList(Of Curve)(Nothing),
                                .Xname = border.GetPlanXName,
                                .OriginId = border.IDNth(2, "MIVELIA.MBD.MB"),
                                .EdgeBoundariesAndThicknessAnhLevels = New List(Of PlanRegion),
                                .BoundId = item
                            }
                            plan.IsUp = plan.Xname IsNot Nothing AndAlso plan.Xname.Length > 1 AndAlso plan.Xname.Right(2).Any("LT", "MT")
                            plan.IsDown = plan.Xname IsNot Nothing AndAlso plan.Xname.Length > 1 AndAlso plan.Xname.Right(2).Any("LD", "MD")
                            plan.GenerateEdgeBoundaries()
                            result.Add(plan)
                        End If
                    Next
                    For Each item In ids
                        ' A beam goes to the first plan whose offset outline holds its midpoint.
                        ' Hidden or unbounded curves are dropped, and each beam adds its exploded
                        ' pieces as one entry of Edges.
                        Dim sb = TryCast(tr.GetObject(item, OpenMode.ForWrite), Curve)
                        plan = result.FirstOrDefault(Function(x) sb IsNot Nothing AndAlso sb.MidPoint.Inside(x.Coordinates50))
                        If (sb IsNot Nothing AndAlso sb.Visible AndAlso sb.Bounds.HasValue) AndAlso plan IsNot Nothing Then
                            plan.Edges.Add(sb.Explode)
                        End If
                    Next
                    For Each item In grids
                        Dim sb = TryCast(tr.GetObject(item, OpenMode.ForRead), Curve)
                        If (sb IsNot Nothing AndAlso sb.Visible AndAlso sb.Bounds.HasValue) Then
                            ' A grid may join several plans. It joins a plan if it crosses the
                            ' border, if its midpoint is inside the offset outline, or if its
                            ' midpoint is within 100 drawing units of the offset boundary. Each
                            ' plan gets its own clone.
                            For Each x In result.Where(Function(d) (sb.IntersectP(d.Boundary, Intersect.OnBothOperands) OrElse sb.MidPoint.Inside(d.Coordinates50)) OrElse TimGiaoCat.MinDist(sb.MidPoint, d.Boundary50, False) < 100.0R)
                                x.Grids.Add(TryCast(sb.Clone(), Curve))
                            Next
                        End If
                    Next
                    For Each item In ltids
                        Dim sb = TryCast(tr.GetObject(item, OpenMode.ForRead), Curve)
                        ' Holes are offset by plus LoM, the opposite sign to the border offset.
                        ' The center of the offset curve's extents then picks the plan.
                        sb = sb.GetFirstOffset(LoM)
                        plan = result.FirstOrDefault(Function(x) sb.Bounds.Value.Center.Inside(x.Coordinates50))
                        If (sb IsNot Nothing AndAlso sb.Visible AndAlso sb.Bounds.HasValue) AndAlso plan IsNot Nothing Then
                            plan.Holes.Add(TryCast(sb.Clone(), Curve))
                            plan.HolesAndLowers.Add(TryCast(sb.Clone(), Curve))
                        End If
                    Next
                    For Each item In stids
                        Dim sb = TryCast(tr.GetObject(item, OpenMode.ForRead), Curve)
                        ' The XData is read from the original curve before sb is replaced by its
                        ' offset.
                        Dim rb = sb.GetXDataForApplication("MIVELIA.MBD.ST")
                        sb = sb.GetFirstOffset(LoM)

                        plan = result.FirstOrDefault(Function(x) sb.Bounds.Value.Center.Inside(x.Coordinates50))
                        If (sb IsNot Nothing AndAlso sb.Visible AndAlso sb.Bounds.HasValue) AndAlso plan IsNot Nothing Then
                            plan.LowerFloors.Add(TryCast(sb.Clone(), Curve))
                            plan.HolesAndLowers.Add(TryCast(sb.Clone(), Curve))
                            ' Level and thickness both default to 100. A buffer holding the
                            ' application name followed by 3000 and 200 gives level 3000 and
                            ' thickness 200. Buffers with two or fewer entries keep the defaults.
                            Dim thickness As Double = 100
                            Dim level As Double = 100
                            If rb IsNot Nothing Then
                                Dim rbs = rb.AsArray()
                                If rbs.Length > 2 Then
                                    level = CDbl(rbs(1).Value)
                                    thickness = CDbl(rbs(2).Value)
                                End If
                            End If
                            ' The region points at the same clone just added to LowerFloors, not
                            ' at a separate copy.
                            plan.EdgeBoundariesAndThicknessAnhLevels.Add(New PlanRegion With {
                                .Boundary = plan.LowerFloors.Last,
                                .Thickness = thickness,
                                .Level = level
                            })
                        End If
                    Next
                    For Each x In result
                    Next
                Catch ex As System.Exception

                End Try

                ' An exception inside the loops skips the rest of the assignment. The transaction
                ' is still committed, and the plans built up to that point are returned.
                tr.Commit()
            End Using
        End Using

        Return result
    End Function

End Module

End Namespace
