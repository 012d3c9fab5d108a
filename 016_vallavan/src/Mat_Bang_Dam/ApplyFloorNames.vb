' Reads a selection of drawing objects, builds a whole-floor outline and the individual floor
' cells from boundary curves on the LA_BT layer, and labels each cell with a text name. The
' overload without ids gets a selection and hands off to the main routine. The main routine sorts
' the selected entities into lists and checks that the boundaries join up. It then builds regions,
' falling back to combined curves, fills the FloorSumary and numbers groups of matching cells.
' ToCurve and RemoveStraight turn regions into simplified curves for both paths, and all writes
' happen in one transaction.
Imports System.Diagnostics
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime


Namespace Mat_Bang_Dam
Public Module ApplyFloorNames
    ''' <summary>
    ''' Gets the selection through ED before delegating; bmids is only appended to, never cleared,
    ''' so a reused list keeps earlier dimension ids.
    ''' </summary>
    Public Sub ReadNamedFloors(Floorsum As FloorSumary, ByRef bmids As List(Of ObjectId), Optional plTodatabase As Boolean = True, Optional txtTodatabase As Boolean = True, Optional GetAll As Boolean = False)
        Dim ids As List(Of ObjectId) = ED.Select()
        ReadNamedFloors(Floorsum, ids, bmids, plTodatabase, txtTodatabase, GetAll)
    End Sub
    Public Sub ReadNamedFloors(Floorsum As FloorSumary, ids As List(Of ObjectId), ByRef bmids As List(Of ObjectId), Optional plTodatabase As Boolean = True, Optional txtTodatabase As Boolean = True, Optional GetAll As Boolean = False)
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor

        ' An empty list triggers a second prompt; if that also returns nothing, the routine
        ' returns before Floorsum is touched.
        If ids.Count = 0 Then ids = ed.Select()
        If ids.Count = 0 Then Return

        ' Boundaries and LTS are replaced on every run, while bmids and Floorsum.Floors are only
        ' appended to.
        Floorsum.Boundaries = New List(Of Curve)
        Dim titletexts As New List(Of ObjectId)
        Floorsum.LTS = New List(Of Rectangle)

        Dim bound As Curve = Nothing
        Dim bounds As New List(Of Curve)
        Dim colos As New List(Of Point3dCollection)

        Using lk = doc.LockDocument(), tr = Curs.Start
            Dim btr = TryCast(tr.GetObject(Curs.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' One entity can land in several lists, e.g. a curve on LA_BT carrying the LT xdata
            ' goes into both titletexts and LTS; LTS keeps rectangles built from clones.
            For Each id In ids
                Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then Continue For
                bound = TryCast(ent, Curve)
                If bound IsNot Nothing AndAlso bound.Layer.Any({LA_BT}) Then titletexts.Add(id) 'lay cac doi tuong boundaries dung de kiem tra doi tuong dung de dinh dang lai
                If (bound IsNot Nothing AndAlso bound.Layer.Any({LA_TRUC})) AndAlso GetAll Then bounds.Add(bound)
                If TypeOf ent Is RotatedDimension AndAlso ent.GetXDataForApplication("MIVELIA.MBD.BEA") IsNot Nothing Then bmids.Add(id)
                If TypeOf ent Is Curve AndAlso ent.GetXDataForApplication("MIVELIA.MBD.LT") IsNot Nothing Then Floorsum.LTS.Add(New Rectangle(TryCast(ent.Clone, Curve)))
            Next

            ' LA_TRUC curves matter only in GetAll mode: they are split into sets, any curve with
            ' an end within 1 unit of an unconnected point is dropped, and the closed regions left
            ' become coordinate lists (colos) that later replace cell vertices.
            If GetAll AndAlso bounds.Count > 0 Then
                bounds = Curves.BreakInSets(bounds, 1)
                Dim losepts = Curves.LonelyPoints(bounds.ToCollection, 1)
                If losepts.Count > 0 Then bounds.RemoveAll(Function(x) x.StartPoint.Dist2d(x.StartPoint.Near(losepts)) < 1 OrElse x.EndPoint.Dist2d(x.EndPoint.Near(losepts)) < 1)
                If bounds.Count > 2 Then
                    ' Region failures here are swallowed, so colos simply stays empty and cells
                    ' keep their own coordinates.
                    Try
                        Dim acs3 = Autodesk.AutoCAD.DatabaseServices.Region.CreateFromCurves(bounds.ToCollection).ToList.ToList(Of Autodesk.AutoCAD.DatabaseServices.Region)()
                        For Each ac In acs3
                            Dim c3 As Curve = Nothing
                            c3 = RemoveStraight(ToCurve(ac))
                            If c3 IsNot Nothing AndAlso c3.Bounds.HasValue AndAlso c3.Area > 1 Then colos.Add(Curves.Coordinates(c3))
                        Next
                    Catch ex As Exception
                    End Try
                End If
            End If

            ' The ids are re-read after CheckOverride, and any id erased by then is skipped.
            CheckOverrides.CheckOverride(titletexts, False, True, True)
            For Each id In titletexts
                If id.IsErased Then Continue For
                Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then Continue For
                bound = TryCast(ent, Curve)
                If bound IsNot Nothing AndAlso bound.Layer.Any({LA_BT}) Then Floorsum.Boundaries.Add(TryCast(bound.Clone(), Curve))
            Next
            ' An unconnected end point means a boundary is open or doubled; each one is printed
            ' and marked with a red circle of radius 200, and the transaction is committed so the
            ' markers remain, leaving Floorsum without an outline.
            Dim lonelies2 = Curves.LonelyPoints(Floorsum.Boundaries.ToCollection, 1)
            If lonelies2.Count > 0 Then
                System.Windows.MessageBox.Show("Đường norlazo có đối tượng không kín hoặc bị trùng nhau. Vui lòng kiểm tra lại!")

                WriteLine("Các điểm cần kiểm tra: ")
                For Each center As Point3d In lonelies2
                    Princ("Point: " & ToXY(center))
                    Dim c As New Circle(center, Vector3d.ZAxis, 200)
                    c.ColorIndex = 1
                    c.ToDatabase(tr, btr)
                Next
                tr.Commit()
                Return
            End If

            Try

                Dim acs3x As New List(Of FloorInfor)

                If Floorsum.Boundaries.Count > 0 Then
                    Dim regs As List(Of Autodesk.AutoCAD.DatabaseServices.Region) = Nothing
                    Try

                        ' The largest region by area becomes the whole-floor outline and every
                        ' other region a cell; with only one region no cells are produced and
                        ' acs3x stays empty, which sends control to the fallback.
                        Dim acs3 = Autodesk.AutoCAD.DatabaseServices.Region.CreateFromCurves(Floorsum.Boundaries.ToCollection).ToList.ToList(Of Autodesk.AutoCAD.DatabaseServices.Region)()
                        regs = acs3

                        If acs3.Count > 1 Then
                            acs3 = acs3.OrderBy(Function(x) x.Area).ToList
                            Dim acfirst As Autodesk.AutoCAD.DatabaseServices.Region = acs3.LastOrDefault
                            acfirst.ColorIndex = 30
                            If plTodatabase Then
                                acfirst.ToDatabase(tr, btr)
                            End If
                            Floorsum.Curve = RemoveStraight(ToCurve(acfirst))
                            If Floorsum.Curve IsNot Nothing Then
                                Floorsum.Rectangle = New Rectangle(Floorsum.Curve)
                                Floorsum.Centroid = Floorsum.Curve.Bounds.Value.Center
                                Floorsum.Coordinates = Curves.Coordinates(Floorsum.Curve).ToList
                                ' S and P scale drawing units by 0.001 per dimension: an area of
                                ' 12,000,000 gives S = 12 and a length of 14,000 gives P = 14.
                                Floorsum.S = Floorsum.Curve.Area * 0.001 * 0.001
                                Floorsum.P = Curves.Length(Floorsum.Curve) * 0.001
                                Dim prefix As String = If(Floorsum.Prefix = "", "S", Floorsum.Prefix)
                                For Each c In acs3
                                    If c = acfirst Then
                                        Continue For
                                    End If
                                    Dim acc = RemoveStraight(ToCurve(c))
                                    If acc Is Nothing Then Continue For
                                    Dim cols As DBObjectCollection = Curves.TryCombine(Curves.Explode(c), False, 0.01)
                                    Dim center3 = c.Bounds.Value.Center

                                    ' Cells whose bounding-box centre lies inside any LT rectangle
                                    ' are excluded; that centre, not a true centroid, is also
                                    ' where the label is placed later.
                                    If Floorsum.LTS.Any(Function(x) Coords.Inside(center3, x.Coordinates)) Then Continue For
                                    acc.ColorIndex = 1
                                    Dim fi As New FloorInfor With {.Curve = acc, .Rectangle = New Rectangle(acc), .Prefix = prefix, .Centroid = center3, .Coordinates = Curves.Coordinates(acc).ToList, .S = acc.Area * 0.001 * 0.001, .P = Curves.Length(acc) * 0.001}
                                    ' In GetAll mode the cell takes the vertices of the first
                                    ' LA_TRUC region containing its centre instead of its own.
                                    Dim colo1 = colos.FirstOrDefault(Function(x) Coords.Inside(fi.Centroid, x))
                                    If colo1 IsNot Nothing Then
                                        fi.Coordinates = colo1.ToList
                                    End If
                                    acs3x.Add(fi)
                                Next
                            End If

                        End If
                    Catch ex As Exception
                        ' Any failure discards partial cells so the fallback below starts from an
                        ' empty list.
                        acs3x.Clear()
                    Finally
                        If regs IsNot Nothing Then
                            For Each r In regs
                                ' Only regions still outside the database are disposed, so the
                                ' outline region survives when plTodatabase wrote it.
                                If r.ObjectId.IsNull Then r.Dispose()
                            Next
                        End If
                    End Try

                    ' Fallback: the boundary clones are joined directly with 0.01 tolerance and
                    ' the same largest-is-outline rule applies; the chosen outline here is one of
                    ' the joined curves rather than a new region.
                    If acs3x.Count = 0 Then
                        Dim acs3 = Curves.TryCombine(Floorsum.Boundaries.ToCollection, False, 0.01).ToList.ToList(Of Curve)()

                        If acs3.Count > 1 Then
                            acs3 = acs3.OrderBy(Function(x) x.Area).ToList
                            Dim acfirst As Curve = acs3.LastOrDefault
                            acfirst.ColorIndex = 30
                            If plTodatabase Then
                                acfirst.ToDatabase(tr, btr)
                            End If

                            Floorsum.Curve = RemoveStraight(acfirst)
                            If Floorsum.Curve IsNot Nothing Then
                                Floorsum.Rectangle = New Rectangle(Floorsum.Curve)
                                Floorsum.Centroid = Floorsum.Curve.Bounds.Value.Center
                                Floorsum.Coordinates = Curves.Coordinates(Floorsum.Curve).ToList
                                Floorsum.S = Floorsum.Curve.Area * 0.001 * 0.001
                                Floorsum.P = Curves.Length(Floorsum.Curve) * 0.001
                                Dim prefix As String = If(Floorsum.Prefix = "", "S", Floorsum.Prefix)
                                For Each c In acs3
                                    If c = acfirst Then
                                        Continue For
                                    End If
                                    Dim acc = RemoveStraight(c)
                                    If acc Is Nothing Then Continue For
                                    Dim cols = Curves.TryCombine(Curves.Explode(c), False, 0.01)
                                    Dim center3 = c.Bounds.Value.Center
                                    If Floorsum.LTS.Any(Function(x) Coords.Inside(center3, x.Coordinates)) Then Continue For
                                    acc.ColorIndex = 1

                                    Dim fi As New FloorInfor With {.Curve = acc, .Rectangle = New Rectangle(acc), .Prefix = prefix, .Centroid = center3, .Coordinates = Curves.Coordinates(acc).ToList, .S = acc.Area * 0.001 * 0.001, .P = Curves.Length(acc) * 0.001}
                                    Dim colo1 = colos.FirstOrDefault(Function(x) Coords.Inside(fi.Centroid, x))
                                    If colo1 IsNot Nothing Then
                                        fi.Coordinates = colo1.ToList
                                    End If
                                    acs3x.Add(fi)
                                Next
                            End If

                        End If
                    End If


                    Dim idx As Integer = 0
                    Floorsum.FloorAll = acs3x

                    ' Cells are visited left to right, then bottom to top, with coordinates
                    ' rounded to 0.1 so near-equal X values tie and Y decides.
                    For Each fi1 In acs3x.OrderBy(Function(x) Math.Round(x.Centroid.X, 1)).ThenBy(Function(x) Math.Round(x.Centroid.Y, 1))
                        If fi1.IsCount Then Continue For
                        ' Without GetAll a group is every cell that IsMatchTo the current one;
                        ' named cells are skipped, so each cell is named once, and group numbers
                        ' count up from 1, e.g. the third group with the default prefix yields
                        ' "S.3".
                        Dim lists = If(GetAll, fi1.ConvertToList, acs3x.Where(Function(x) x.IsMatchTo(fi1)).ToList)
                        Floorsum.Floors.Add(fi1)

                        ' Count is taken before the IsCount filter below, so it includes group
                        ' members that were already named by an earlier group.
                        fi1.Count = lists.Count
                        idx += 1
                        For Each item In lists
                            If item.IsCount Then Continue For
                            Dim text As New DBText
                            item.Name = item.Prefix & "." & idx
                            item.IsCount = True
                            text.TextString = item.Name
                            text.Height = 300
                            text.Position = item.Centroid
                            text.ColorIndex = 6
                            text.SetLayer(LA_TEXT)
                            ' SaveTo runs whether or not txtTodatabase adds the text to the
                            ' drawing.
                            item.SaveTo(text)

                            If txtTodatabase Then
                                text.ToDatabase(tr, btr)
                            End If
                        Next
                    Next


                End If
            Catch ex As Exception
                ' Errors while building or naming are reported, but the transaction is still
                ' committed, keeping the outline region and any labels written so far.
                Debug.Print(ex.ToString)
                ed.WriteMessage(vbLf & ex.Message)
            End Try

            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Explodes the region, joins the pieces with 0.01 tolerance and accepts the first joined curve
    ''' only when its area matches the region's within 0.1; otherwise returns Nothing, so a region
    ''' whose first joined loop covers only part of its area is rejected.
    ''' </summary>
    Public Function ToCurve(p As Region) As Curve
        Dim cols As DBObjectCollection = Curves.TryCombine(Curves.Explode(p), False, 0.01)
        If cols.Count > 0 Then
            Dim c = TryCast(cols(0), Curve)
            If c IsNot Nothing AndAlso Maths.Eq(c.Area, p.Area, 0.1) Then
                Return c
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Rebuilds a curve from the vertices left after RemoveStraight with tolerance 0.1; fewer than
    ''' two vertices gives Nothing, which callers treat as a missing outline or a skipped cell.
    ''' </summary>
    Public Function RemoveStraight(p As Curve) As Curve
        Dim c5 = Curves.Coordinates(p).RemoveStraight(0.1)
        If c5.Count > 1 Then
            Return Curves.FromVertexs(c5.ToArray)
        End If
        Return Nothing
    End Function
End Module
End Namespace
