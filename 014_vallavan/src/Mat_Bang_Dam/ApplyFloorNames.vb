' Reads the current selection and collects three kinds of entity from it: boundary curves on the
' "LA.BT" layer, rotated dimensions with "MIVELIA.MBD.BEA" xdata, and curves with "MIVELIA.MBD.LT"
' xdata. The boundary curves are joined into regions. The largest region becomes the outer outline
' on Floorsum. Each smaller region whose centre is not inside an LT rectangle becomes a
' FloorInfor. Matching FloorInfor items are then grouped and labelled with DBText such as "S.1".
' ToCurve and RemoveStraight turn a region into a simplified curve, and either returns Nothing
' when that fails.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Mat_bang_dam
Module ApplyFloorNames
    Sub ReadNamedFloors(ByVal Floorsum As FloorSumary, ByRef bmids As List(Of ObjectId), Optional ByVal plTodatabase As Boolean = True, Optional ByVal txtTodatabase As Boolean = True)
        Dim curFloor As Region = Nothing
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurEd As Editor = acDoc.Editor
        ' An empty selection exits before Floorsum is touched, so its earlier Boundaries and LTS
        ' lists remain as they were.
        Dim ids = EDs.Select(acCurEd)
        If ids.Count = 0 Then Exit Sub
        Floorsum.Boundaries = New List(Of Curve)
        Dim bcids = New List(Of ObjectId)
        Floorsum.LTS = New List(Of Rectangle)
        Dim bc As Curve = Nothing
        ' The document lock is held around the transaction because the code writes circles, a
        ' region and text into the current space.
        Using docLock = acDoc.LockDocument()
            Using trans = Curs.Start(Nothing)
                Dim spaceBr = TryCast(trans.GetObject(Curs.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                '''Lọc các kết quả phù hợp
                For Each id In ids
                    Dim ent As Entity = TryCast(trans.GetObject(id, OpenMode.ForRead), Entity)
                    If ent Is Nothing OrElse ent.Bounds Is Nothing Then Continue For
                    bc = TryCast(ent, Curve)
                    ' Only the ids are kept at this point. The boundary curves are cloned later,
                    ' after the override check has run on them.
                    If bc IsNot Nothing AndAlso bc.Layer.Any("LA.BT") Then
                        bcids.Add(id)
                    End If
                    If TypeOf ent Is RotatedDimension AndAlso ent.GetXDataForApplication("MIVELIA.MBD.BEA") IsNot Nothing Then
                        bmids.Add(id)
                    End If
                    If TypeOf ent Is Curve AndAlso ent.GetXDataForApplication("MIVELIA.MBD.LT") IsNot Nothing Then
                        ' The LT curves are cloned into Rectangles, which keeps them usable after
                        ' the transaction ends.
                        Floorsum.LTS.Add(New Rectangle(TryCast(ent.Clone, Curve)))
                    End If
                Next
                ''''''''''CHƠI ĐƯỜNG BIÊN
                CheckOverrides.CheckOverride(bcids, False, True, True)
                For Each bmid In bcids
                    ' Ids can be erased by the time this loop runs, and opening an erased id would
                    ' fail, so those are skipped.
                    If bmid.IsErased Then Continue For
                    Dim bm As Entity = TryCast(trans.GetObject(bmid, OpenMode.ForRead), Entity)
                    If bm Is Nothing OrElse bm.Bounds Is Nothing Then Continue For
                    bc = TryCast(bm, Curve)
                    If bc IsNot Nothing AndAlso bc.Layer.Any("LA.BT") Then
                        Floorsum.Boundaries.Add(TryCast(bc.Clone, Curve))
                    End If
                Next
                ' Any lonely point means the boundaries do not close. A red circle of radius 200
                ' is drawn at each such point and committed, and the method stops before any
                ' region is built.
                Dim pts = Curves.LonelyPoints(Floorsum.Boundaries.ToCollection, 1)
                If pts.Count > 0 Then
                    System.Windows.MessageBox.Show("Đường norlazo có đối tượng không kín hoặc bị trùng nhau. Vui lòng kiểm tra lại!")
                    WriteLine("Các điểm cần kiểm tra: ", "")
                    For Each pt As Point3d In pts
                        Princ("Point: " & ToXY(pt), "")
                        Dim c = New Circle(pt, Vector3d.ZAxis, 200)
                        c.ColorIndex = 1
                        c.ToDatabase(trans, spaceBr)
                    Next
                    trans.Commit()
                    Exit Sub
                End If
                Try
                    If Floorsum.Boundaries.Count > 0 Then
                        ' Regions are built only when there are at least two of them, because the
                        ' largest one is taken as the outline and only the rest become areas.
                        Dim fls = Region.CreateFromCurves(Floorsum.Boundaries.ToCollection).ToList.ToList(Of Region)()
                        If fls.Count > 1 Then
                            fls = fls.OrderBy(Function(x) x.Area).ToList
                            curFloor = fls.LastOrDefault
                            curFloor.ColorIndex = 30
                            If plTodatabase Then curFloor.ToDatabase(trans, spaceBr)
                            Floorsum.Curve = RemoveStraight(ToCurve(curFloor))
                            If Floorsum.Curve IsNot Nothing Then
                                Floorsum.Rectangle = New Rectangle(Floorsum.Curve)
                                Floorsum.Centroid = Floorsum.Curve.Bounds.Value.Center
                                Floorsum.Coordinates = Curves.Coordinates(Floorsum.Curve).ToList
                                ' The area in drawing units squared is scaled by 0.001² to give
                                ' m². For example, an area of 12,000,000 gives S = 12, and a
                                ' length of 14,000 gives P = 14.
                                Floorsum.S = Floorsum.Curve.Area * 0.001 * 0.001 'm2
                                Floorsum.P = Curves.Length(Floorsum.Curve) * 0.001 'met
                                ' An empty Prefix falls back to "S".
                                Dim fx = If(Floorsum.Prefix = "", "S", Floorsum.Prefix)
                                Dim fls2 = New List(Of FloorInfor)
                                For Each rs In fls
                                    If rs = curFloor Then Continue For
                                    Dim bc2 = RemoveStraight(ToCurve(rs))
                                    If bc2 Is Nothing Then Continue For
                                    Dim explded = Curves.Explode(rs).TryCombine(False)
                                    Dim bcb = rs.Bounds.Value.Center
                                    ' A region is dropped when its bounding-box centre lies inside
                                    ' any LT rectangle. Those regions get no FloorInfor and no
                                    ' label.
                                    If Not Floorsum.LTS.Any(Function(x) bcb.Inside(x.Coordinates)) Then
                                        bc2.ColorIndex = 1
                                        Dim fli = New FloorInfor With {
                                            .Curve = bc2,
                                            .Rectangle = New Rectangle(bc2),
                                            .Prefix = fx,
                                            .Thick = Floorsum.Thick,
                                            .Centroid = bcb,
                                            .Coordinates = Curves.Coordinates(bc2).ToList,
                                            .S = bc2.Area * 0.001 * 0.001,
                                            .P = Curves.Length(bc2) * 0.001
                                        }
                                        fls2.Add(fli)
                                    End If
                                Next
                                Dim c3 = 0
                                ' Areas are numbered left to right by centroid X, rounded to 0.1,
                                ' and then by Y. For example, areas at X 0 and X 5000 get "S.1"
                                ' and "S.2" when they do not match each other.
                                For Each fl In fls2.OrderBy(Function(x) Math.Round(x.Centroid.X, 1)).ThenBy(Function(x) Math.Round(x.Centroid.Y, 1))
                                    ' Areas that were already labelled as a match of an earlier
                                    ' area are skipped. Only the first area of each group is added
                                    ' to Floors, and its Count holds the size of the group.
                                    If fl.IsCount Then Continue For
                                    Dim match = fls2.Where(Function(x) x.IsMatchTo(fl)).ToList
                                    Floorsum.Floors.Add(fl)
                                    fl.Count = match.Count
                                    c3 += 1
                                    For Each ma In match
                                        If ma.IsCount Then Continue For
                                        Dim txt As New DBText
                                        ma.Name = ma.Prefix & "." & c3
                                        ma.IsCount = True
                                        txt.TextString = ma.Name
                                        txt.Height = 300
                                        txt.Position = ma.Centroid
                                        txt.ColorIndex = 6
                                        txt.SetLayer("LA.TEXT")
                                        ma.SaveTo(txt)
                                        If txtTodatabase Then txt.ToDatabase(trans, spaceBr)
                                    Next
                                Next
                            End If
                        End If
                        ' Regions that were never added to the database (a null ObjectId) are
                        ' disposed of here. The outline region is kept when it was written.
                        For Each rs In fls
                            If rs.ObjectId.IsNull Then rs.Dispose()
                        Next
                    End If
                Catch ex As Exception
                    ' A failure while building the regions is only reported, and the transaction
                    ' still commits whatever was already written.
                    acCurEd.WriteMessage(vbLf & ex.Message)
                End Try
                trans.Commit()
            End Using
        End Using

    End Sub
    Public Function ToCurve(ByVal p As Region) As Curve
        ' The region is exploded and the pieces joined. Only the first joined curve is tried, and
        ' it is accepted only when its area equals the region's area within 0.1. Otherwise Nothing
        ' is returned, and the callers skip that region.
        Dim bc2 = Curves.Explode(p).TryCombine(False)
        If bc2.Count > 0 Then
            Dim bc3 = TryCast(bc2(0), Curve)
            If bc3 IsNot Nothing AndAlso Maths.Eq(bc3.Area, p.Area, 0.1) Then
                Return bc3
            End If
        End If
        Return Nothing
    End Function
    Function RemoveStraight(ByVal p As Curve) As Curve
        ' Vertices are dropped by RemoveStraight with tolerance 0.1. At least two points must
        ' remain to rebuild a curve, or Nothing is returned.
        Dim pts As Point3dCollection = Curves.Coordinates(p).RemoveStraight(0.1)
        If pts.Count > 1 Then
            Return Curves.FromVertexs(pts.ToArray)
        End If
        Return Nothing
    End Function
End Module
End Namespace
