' Adds rotated dimensions measuring, along a line built for each selected block reference, the gap
' between that line's ends and the selected boundary curves. The command splits the selection into
' curves on the LA_BT() layer and block references passing a name check. It builds one line per
' block from its L1 and L3 properties and intersects it with every collected curve. Each
' qualifying gap becomes a queued dimension, which then gets layer, colour and text height and is
' appended to the current space in one transaction, committed only if nothing throws.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Class DimKhoangCachVoids
    Public Shared Sub DimTuDong()
        Dim ed = Curs.Editor
        Dim selected2 As List(Of ObjectId) = EDs.Select(ed)
        ' Fewer than two picks cannot supply both a block and a curve, so the command stops before
        ' locking the document.
        If selected2.Count < 2 Then Exit Sub
        Using Curs.Document.LockDocument()
            Try
                Dim db = Curs.Database
                Dim oidDimStyle = Tbls.Search(db, "SDIM25", Tbls.TBType.DimStyle)
                ' When the style is missing, Khoi_Tao_sxcad is run and the lookup repeated; if it
                ' is still missing, the null id is passed on to the dimension constructor.
                If oidDimStyle = ObjectId.Null Then
                    Khoi_Tao_sxcad()
                    oidDimStyle = Tbls.Search(db, "SDIM25", Tbls.TBType.DimStyle)
                End If
                Using tr = Curs.Start()
                    Dim edgesCurve As New List(Of Curve)
                    Dim edgesBlockRef As New List(Of BlockReference)
                    ' This is the current space record (model or paper), opened for write because
                    ' the new dimensions are appended to it.
                    Dim bt = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
                    Dim btr = TryCast(bt, BlockTableRecord)
                    For Each othe In selected2
                        Dim ent = TryCast(tr.GetObject(othe, OpenMode.ForRead), Entity)
                        Dim curv = TryCast(ent, Curve)
                        If curv IsNot Nothing AndAlso curv.Layer = LA_BT() Then
                            edgesCurve.Add(curv)
                        Else
                            Dim bref = TryCast(ent, BlockReference)
                            ' Block references are kept only if their RealName passes the Any
                            ' check against these three strings; any other entity is ignored.
                            If bref IsNot Nothing AndAlso bref.RealName.Any({"Thep", "Loai", "2"}) Then
                                edgesBlockRef.Add(bref)
                            End If
                        End If
                    Next
                    Dim kcDims As New List(Of RotatedDimension)
                    For Each bref In edgesBlockRef
                        ' A near-zero X scale falls back to 1 so the division stays finite; a mirrored
                        ' (negative) scale counts by its size.
                        Dim blScale = If(Math.Abs(bref.ScaleFactors.X) > 0.001, Math.Abs(bref.ScaleFactors.X), 1)
                        ' The local X offsets are divided by the block's scale so that
                        ' BlockTransform, which applies that scale again, yields world lengths
                        ' equal to L1 and L3: for L1 = 500, L3 = 700 and scale 2, the local points
                        ' are -250 and 350 and the world line is 1200 long.
                        Dim line = New Autodesk.AutoCAD.DatabaseServices.Line(Autodesk.AutoCAD.Geometry.Point3d.Origin.Move(-bref.DoubleProperty("L1") / blScale, 0).TransformBy(bref.BlockTransform),
                                          Autodesk.AutoCAD.Geometry.Point3d.Origin.Move(bref.DoubleProperty("L3") / blScale, 0).TransformBy(bref.BlockTransform))
                        ' Lines of 100 units or less get no dimension.
                        If (line.Length > 100) Then
                            Dim gpts = line.IntersectWith(edgesCurve, Intersect.OnBothOperands)
                            ' With two or more hits, each end of the line is dimensioned to its
                            ' nearest intersection, giving up to two dimensions per block.
                            If gpts.Count > 1 Then
                                Dim pt = line.StartPoint
                                Dim p1 = pt.Near(gpts)
                                ' A gap is kept only if it exceeds 10 units and the two distances
                                ' from p1 to the ends add up to the line length (by Maths.Eq),
                                ' meaning p1 lies on the segment.
                                If pt.Dist2d(p1) > 10 AndAlso Maths.Eq(line.Length, p1.DistanceTo(line.StartPoint) + p1.DistanceTo(line.EndPoint)) Then
                                    Dim [dim] = New RotatedDimension(pt.GetAngleTo(p1),
                                                                   pt, p1,
                                                                   Autodesk.AutoCAD.Geometry.Point3d.Origin.Move(0, 250 / blScale, 0).TransformBy(bref.BlockTransform),
                                                                   "",
                                                                   oidDimStyle)
                                    kcDims.Add([dim])
                                End If
                                pt = line.EndPoint
                                p1 = pt.Near(gpts)
                                If pt.Dist2d(p1) > 10 AndAlso Maths.Eq(line.Length, p1.DistanceTo(line.StartPoint) + p1.DistanceTo(line.EndPoint)) Then
                                    Dim [dim] = New RotatedDimension(pt.GetAngleTo(p1),
                                                                   pt, p1,
                                                                   Autodesk.AutoCAD.Geometry.Point3d.Origin.Move(0, 250 / blScale, 0).TransformBy(bref.BlockTransform),
                                                                   "",
                                                                   oidDimStyle)
                                    kcDims.Add([dim])
                                End If
                            ElseIf gpts.Count = 1 Then
                                Dim pt = gpts(0)
                                Dim p1 = Coords.Far(pt, line.StartPoint, line.EndPoint)
                                If pt.Dist2d(p1) > 10 AndAlso Maths.Eq(line.Length, p1.DistanceTo(line.StartPoint) + p1.DistanceTo(line.EndPoint)) Then
                                    Dim [dim] = New RotatedDimension(pt.GetAngleTo(p1),
                                                                   pt, p1,
                                                                   Autodesk.AutoCAD.Geometry.Point3d.Origin.Move(0, 250 / blScale, 0).TransformBy(bref.BlockTransform),
                                                                   "",
                                                                   oidDimStyle)
                                    kcDims.Add([dim])
                                End If

                                End If
                        End If

                    Next

                    For Each [dim] In kcDims
                        [dim].SetLayer(LA_DIM)
                        [dim].ColorIndex = 256
                        Dim texth As Double = 0
                        ' The text height comes from the tbChieuCao box; values of 0.001 or less
                        ' keep the style's height.
                        If ToDouble(MyCommands.thepmien.tbChieuCao.Text) > 0.001 Then
                            texth = ToDouble(MyCommands.thepmien.tbChieuCao.Text)
                        End If
                        If texth > 0.001 Then
                            [dim].Dimtxt = texth
                            ' Dividing by Dimscale cancels its multiplication: a box value of 2.5
                            ' with Dimscale 25 stores 0.1, which displays as 2.5.
                            If [dim].Dimscale > 0.001 Then
                                texth /= [dim].Dimscale
                                [dim].Dimtxt = texth
                            End If

                        End If
                        [dim].ToDatabase(tr, btr)
                    Next

                    tr.Commit()
                End Using
            Catch ex As Exception
                ' Any failure skips the commit, so no dimension is added, and only the message is
                ' shown.
                ed.WriteMessage(vbLf & ex.Message)
            End Try
        End Using

    End Sub


End Class
End Namespace
