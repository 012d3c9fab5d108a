' Clips a set of drawing entities to a closed boundary curve, returning what remains inside and
' erasing from the database what falls outside. Each entity is handled by kind. Text-like and
' solid types are kept or dropped whole by their bounding-box corners, and hatches are trimmed
' with a region made from the boundary. Curves are broken at boundary crossings, and block
' references are exploded and processed recursively. Rotated or aligned dimensions are kept only
' when both extension points lie inside. A small offset of the boundary decides which broken curve
' pieces to keep.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Module TrimOutSide

    Public Function TrimOutside(pl As Curve, indbs As DBObjectCollection) As DBObjectCollection
        Dim result As New DBObjectCollection()
        ' These types are matched by exact runtime type, so subclasses fall through to the other
        ' branches.
        Dim pointTypes As New List(Of Type) From {GetType(DBText), GetType(MText), GetType(Leader), GetType(DBPoint), GetType(Solid3d), GetType(Solid)}
        Dim plCoords As Point3dCollection = Curves.Coordinates(pl)
        Dim plRegion As Autodesk.AutoCAD.DatabaseServices.Region = Ve3DMongCocExts.ToRegion(pl)
        ' The offset distance scales with the boundary size: bounds of 1000 by 600 give
        ' 0.0005*1600=0.8, with 0.001 as the floor for tiny boundaries.
        Dim offsetCurve As Curve = Curves.GetFirstOffset(pl, -Math.Max(0.001, 0.0005 * (GeometryExtensions.Width(pl.Bounds.Value) + GeometryExtensions.Height(pl.Bounds.Value))))

        ' Without an offset the boundary is treated as unusable, so nothing is clipped and an
        ' empty collection is returned.
        If offsetCurve Is Nothing Then
            MsgBox("Vui lòng chọn đối tượng Đường norlazo có hình học đơn giản!", MsgBoxStyle.ApplicationModal)
            If plRegion IsNot Nothing Then plRegion.Dispose()
            Return result
        End If

        For Each ent As Entity In indbs
            ' Entities without bounds, hidden ones and erased ones are neither kept nor erased.
            If Not (ent.Bounds.HasValue AndAlso ent.Visible) OrElse ent.IsErased Then Continue For

            Dim ext As Extents3d = ent.Bounds.Value
            Dim pMin As Point3d = ext.MinPoint
            Dim pMax As Point3d = ext.MaxPoint
            Dim pTopLeft As New Point3d(pMin.X, pMax.Y, 0)
            Dim pBottomRight As New Point3d(pMax.X, pMin.Y, 0)

            If pointTypes.Contains(ent.GetType()) Then
                ' A whole entity is dropped only when all four bounding-box corners lie outside;
                ' any corner inside keeps it.
                If Not Coords.Inside(pMin, plCoords) AndAlso Not Coords.Inside(pMax, plCoords) AndAlso Not Coords.Inside(pTopLeft, plCoords) AndAlso Not Coords.Inside(pBottomRight, plCoords) Then
                    If ent.Database IsNot Nothing Then ent.Erase(True)
                Else
                    result.Add(ent)
                End If
            Else
                Dim hatch As Hatch = TryCast(ent, Hatch)
                If hatch IsNot Nothing Then
                    If Coords.Inside(pMin, plCoords) AndAlso Coords.Inside(pMax, plCoords) AndAlso Coords.Inside(pTopLeft, plCoords) AndAlso Coords.Inside(pBottomRight, plCoords) Then
                        result.Add(ent)
                    Else
                        ' Only hatches whose box overlaps the boundary's box are trimmed, each
                        ' with its own clone of the region; the others are just erased.
                        If GeometryExtensions.Inside(pl.Bounds.Value, ext) OrElse GeometryExtensions.CrossP(ext, pl.Bounds.Value) Then
                            Dim trimmed As Hatch = RegionExts.TrimByRegion(hatch, DirectCast(plRegion.Clone(), Autodesk.AutoCAD.DatabaseServices.Region))
                            If trimmed IsNot Nothing Then
                                result.Add(trimmed)
                            Else
                                ' When trimming yields nothing, the original hatch is left in the
                                ' database and not returned.
                                Continue For
                            End If
                        End If
                        If ent.Database IsNot Nothing Then ent.Erase(True)
                    End If
                Else
                    Dim dimension As Dimension = TryCast(ent, Dimension)
                    If dimension IsNot Nothing Then
                        Dim rotDim As RotatedDimension = TryCast(dimension, RotatedDimension)
                        If rotDim IsNot Nothing Then
                            ' Dimensions that fail the test are left in place, not erased, but are
                            ' missing from the result.
                            If Coords.Inside(rotDim.XLine1Point, plCoords) AndAlso Coords.Inside(rotDim.XLine2Point, plCoords) Then result.Add(rotDim)
                        Else
                            Dim alignDim As AlignedDimension = TryCast(dimension, AlignedDimension)
                            If alignDim IsNot Nothing Then
                                If Coords.Inside(alignDim.XLine1Point, plCoords) AndAlso Coords.Inside(alignDim.XLine2Point, plCoords) Then result.Add(alignDim)
                            End If
                        End If
                    Else
                        Dim crv As Curve = TryCast(ent, Curve)
                        If crv IsNot Nothing Then
                            Dim pts As New Point3dCollection()
                            pl.IntersectWith(crv, Intersect.OnBothOperands, New Plane(), pts, IntPtr.Zero, IntPtr.Zero)
                            If pts.Count = 0 Then
                                ' With no crossing, the start point alone decides whether the
                                ' whole curve is inside.
                                If Not Coords.Inside(crv.StartPoint, plCoords) Then
                                    If ent.Database IsNot Nothing Then crv.Erase(True)
                                Else
                                    result.Add(crv)
                                End If
                            Else
                                Dim pieces As List(Of Curve) = Curves.BreakByPoints(crv, TimGiaoCat.ToList(pts))
                                If pieces.Count > 0 Then
                                    For Each piece As Entity In pieces
                                        Dim hits As New Point3dCollection()
                                        ' A piece is kept only if it meets the offset boundary,
                                        ' and the original curve is erased once it is split.
                                        piece.IntersectWith(offsetCurve, Intersect.OnBothOperands, New Plane(), hits, IntPtr.Zero, IntPtr.Zero)
                                        If hits.Count > 0 Then result.Add(piece)
                                    Next
                                    If ent.Database IsNot Nothing Then ent.Erase(True)
                                End If
                            End If
                        Else
                            Dim blkRef As BlockReference = TryCast(ent, BlockReference)
                            If blkRef IsNot Nothing Then
                                If Coords.Inside(pMin, plCoords) AndAlso Coords.Inside(pMax, plCoords) AndAlso Coords.Inside(pTopLeft, plCoords) AndAlso Coords.Inside(pBottomRight, plCoords) Then
                                    result.Add(ent)
                                Else
                                    If GeometryExtensions.Inside(pl.Bounds.Value, ext) OrElse GeometryExtensions.CrossP(ext, pl.Bounds.Value) Then
                                        Dim exploded As DBObjectCollection = RegionExts.Burst(blkRef)
                                        ' Exploded parts go through the same clipping recursively,
                                        ' and their survivors are appended to the result.
                                        DBObjectCollections.Add(result, TrimOutside(pl, exploded))
                                    End If
                                    If ent.Database IsNot Nothing Then ent.Erase(True)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The region and the offset are disposed here, while entities in the result are left to
        ' the caller.
        If plRegion IsNot Nothing Then plRegion.Dispose()
        offsetCurve.Dispose()
        Return result
    End Function

End Module
