' Builds 3D stair solids in AutoCAD from selected stair plan curves and, when a story block is
' found at the selection, moves the new solids onto the story levels. The command selects curves,
' records the last entity in the drawing, calls Draw3dThangBo, then may ask for two alignment
' lines and passes the resulting matrix to MBDve3D.MoveByStories. Draw3dThangBo reads each stair
' curve tagged with THANG_BO xdata and finds its up, down and mid section profiles through an
' xdata link back to that curve, or asks the user to pick one. Each profile is swept along a short
' path by NewSolid3d, placed using the stair's B and H dimensions, and united with the other
' pieces into one solid per stair. All drawing work in one call runs inside a single transaction
' that is committed at the end.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.MBD
Imports vallavan.sxBasic
Imports _obs = sxcad.cmdDocTuDong
Imports _vt = sxcad.cmdDocTuDong.modKhaiTriensxTools
Namespace Mat_Bang_Dam
Module cmd3dThangBo
    ''' <summary>
    ''' Vẽ thang bộ
    ''' </summary>
    Sub PRCMake3d_thang_bo_thang()

        Dim ed = Curs.Editor
        ' Only entities whose type name ends in "line" are selected; an empty selection ends the
        ' command before anything is locked or drawn.
        Dim objectIds = EDs.Select(ed, 0, "*line")
        If objectIds.Count = 0 Then Return

        Dim stories As List(Of Story) = mdl_ve_pic.Lay_Danh_sach_Tang(False, False)
        ' The early exit only happens when a list comes back and is empty; a Nothing list falls
        ' through to the drawing step.
        If IsNN(stories) AndAlso stories.Count = 0 Then ed.WriteMessage(vbLf & "Không có tầng nào trong mô hình. Vui lòng tạo tầng trước khi tạo 3D.") : Exit Sub

        Using lk = Curs.Document.LockDocument()

            Try

                ' The centre of the selection's extents is the reference point both for finding
                ' the story block and for moving the stair later.
                Dim basePoint = objectIds.GetExtents.MiddleCenter

                Dim xdata As ResultBuffer = Nothing
                Dim blockId = StoryManages.FindStoryBlock(Curs.Database, basePoint, xdata)
                ' The last entity is captured before drawing, so MoveByStories can tell which
                ' entities this command creates.
                Dim idLast = Autodesk.AutoCAD.Internal.Utils.EntLast()

                Draw3dThangBo(objectIds)

                ' Without a story block the solids stay where Draw3dThangBo created them, and no
                ' alignment lines are requested.
                If Not blockId.IsNull Then
                    Dim mtr As Matrix3d = Matrix3d.Identity
                    EDs.WriteLine("Xác định vị trí định vị cho thang 3D", "")
                    Dim line0 As Line = Voids.GetLine(ed)
                    ' A picked line counts only if it is longer than 100 drawing units; otherwise
                    ' mtr stays the identity matrix and the stair is moved only by story.
                    If IsNN(line0) AndAlso line0.Length > 100 Then
                        Dim line1 As Line = Voids.GetLine(ed)

                        If IsNN(line1) AndAlso line1.Length > 100 Then
                            ' Z is dropped from both ends, so the direction lies in the XY plane;
                            ' the Y axis is that direction turned 90 degrees about world Z.
                            Dim vx0 = line0.StartPoint.NoZ.GetVectorTo(line0.EndPoint.NoZ).GetNormal
                            Dim vy0 = vx0.RotateBy(Math.PI / 2, Vector3d.ZAxis)
                            Dim vx1 = line1.StartPoint.NoZ.GetVectorTo(line1.EndPoint.NoZ).GetNormal
                            Dim vy1 = vx1.RotateBy(Math.PI / 2, Vector3d.ZAxis)

                            ' The matrix maps the frame at line0's start onto the frame at line1's
                            ' start, which moves and turns the stair in plan from the first line
                            ' to the second.
                            mtr = Matrix3d.AlignCoordinateSystem(line0.StartPoint.NoZ, vx0, vy0, Vector3d.ZAxis,
                                                      line1.StartPoint.NoZ, vx1, vy1, Vector3d.ZAxis)
                        End If
                    End If

                    MBDve3D.MoveByStories(ed, stories, basePoint, idLast, False, False, True, mtr)

                End If

            Catch ex As System.Exception
                ' Any failure in the locked block is reported to the editor rather than thrown,
                ' and the document lock is still released by Using.
                EDs.WriteLine(ex, "")

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Tạo thang bộ bằng 3D
    ''' </summary>
    Public Function Draw3dThangBo(ids As List(Of ObjectId)) As List(Of Solid3d)

        Dim result As New List(Of Solid3d)

        Dim doc = Curs.Document

        ' The colour comes from the 3D settings window when it exists and has a stair colour;
        ' otherwise index 31 is used.
        Dim color As Integer = If(Tao3DWPF.Instance?.Mau3D_THANGBO?.ColorIndex, 31)
        Dim ed = doc.Editor
        ' Every curve in the drawing carrying one of the four section xdata application names is
        ' collected once, so each stair can look up its own profiles by link.
        Dim objectIds As List(Of ObjectId) = EDs.SelectAll(ed, 0, "*line", -3, 1001, "THANG_BO.Sec.Up,THANG_BO.Sec.Down,THANG_BO.Sec.Mid,THANG_BO.Sec.Mid1")

        Dim db = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction

            Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' Entities that are not curves become Nothing in this list.
            Dim secs As List(Of Curve) = objectIds.Select(Function(x) TryCast(tr.GetObject(x, OpenMode.ForRead), Curve)).ToList()

            Dim B2 = 50

            Dim stos = New List(Of ThangBoInfor)
            Dim secsBT As New List(Of Curve)
            Dim secsOrthers As New List(Of Curve)

            For Each id In ids

                Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                ' Entities with no extents or that are hidden are skipped, as are non-curves on
                ' the next check.
                If ent Is Nothing OrElse Not ent.Bounds.HasValue OrElse Not ent.Visible Then Continue For

                Dim cu = TryCast(ent, Curve)
                If cu Is Nothing Then Continue For

                ' A curve with THANG_BO xdata is a stair definition; ReadFrom may return Nothing,
                ' and that curve is then ignored.
                If ent.GetXDataForApplication("THANG_BO") IsNot Nothing Then

                    Dim sto = ThangBoInfor.ReadFrom(cu)
                    If sto IsNot Nothing Then stos.Add(sto)

                ElseIf Object.Equals(ent.Layer, mdl_setup_sxcad.LA_BT()) Then
                    secsBT.Add(cu)
                ElseIf Object.Equals(ent.Layer, mdl_setup_sxcad.LA_KHAC()) Then
                    secsOrthers.Add(cu)
                End If
            Next

            For Each sto In stos

#Region "Vẽ dầm 3D"

                Dim dam3d As Solid3d = Nothing
                Dim dam3d1 As Solid3d = Nothing

                Dim lst3Get = New List(Of Solid3d)

                ' Every profile is turned about the stair curve's end point, so that point is the
                ' local origin for all pieces of this stair.
                Dim movePnt = sto.Curve.EndPoint

                ' The upper section is used only for types below 4; its xdata's first ID entry
                ' must equal the stair curve's ObjectId.
                Dim sec0 As Curve = If(sto.Loai < 4, secs.FirstOrDefault(Function(x) Xdatas.IDNth(x, 1, "THANG_BO.Sec.Up") = sto.Curve.ObjectId), Nothing)
                If sto.Loai < 4 AndAlso sec0 Is Nothing Then
                    Dim prso = ed.GetEntity(vbLf & "Chọn mặt cắt trên: ")
                    If prso.Status = PromptStatus.OK Then
                        ' A picked profile is cloned, so the user's curve is left in place and the
                        ' working copy is not in the database.
                        sec0 = TryCast(tr.GetObject(prso.ObjectId, OpenMode.ForRead).Clone, Curve)
                    End If
                End If

                If sec0 IsNot Nothing Then
                    Dim cl = Make3dMongThang.ToRegion(sec0)
                    If cl IsNot Nothing Then
                        ' The first rotation stands the profile up into a vertical plane; the
                        ' second turns it by -90 degrees about Z, opposite to the lower profile.
                        cl.TransformBy(Matrix3d.Rotation(Math.PI / 2, Vector3d.XAxis, movePnt))
                        cl.TransformBy(Matrix3d.Rotation(-Math.PI / 2, Vector3d.ZAxis, movePnt))

                        ' The upper beam path runs from B1+B2 to B1+B2+B3 past the end point. With
                        ' B1=1000, B2=1500 and B3=1200, it spans 2500 to 3700.
                        Dim a1 As New Line(sto.Curve.EndPoint.Move(sto.B1 + sto.B2), sto.Curve.EndPoint.Move(sto.B1 + sto.B2 + sto.B3))
                        dam3d = NewSolid3d(a1, sto.Curve.ObjectId, cl, tr, btr, color)

                        If dam3d IsNot Nothing Then
                            ' The solid is moved so its bounding box max point sits at the path
                            ' end raised by H1+H2, which sets the top of the upper beam.
                            dam3d.TransformBy(Matrix3d.Displacement(dam3d.Bounds.Value.MaxPoint.GetVectorTo(a1.EndPoint.Move(, , sto.H1 + sto.H2))))
                            ' For types 2 and up the upper beam is lifted a further H3.
                            If sto.Loai > 1 Then dam3d.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, sto.H3)))
                            lst3Get.Add(dam3d)
                        End If

                    End If

                End If

                ' The lower section is needed for every stair type, so the user is always asked
                ' when no linked profile exists.
                Dim sec1 As Curve = secs.FirstOrDefault(Function(x) Xdatas.IDNth(x, 1, "THANG_BO.Sec.Down") = sto.Curve.ObjectId)
                If sec1 Is Nothing Then
                    Dim prso = ed.GetEntity(vbLf & "Chọn mặt cắt dưới: ")
                    If prso.Status = PromptStatus.OK Then
                        sec1 = TryCast(tr.GetObject(prso.ObjectId, OpenMode.ForRead).Clone, Curve)
                    End If
                End If


                If sec1 IsNot Nothing Then
                    Dim cl1 = Make3dMongThang.ToRegion(sec1)
                    If cl1 IsNot Nothing Then
                        cl1.TransformBy(Matrix3d.Rotation(Math.PI / 2, Vector3d.XAxis, movePnt))
                        cl1.TransformBy(Matrix3d.Rotation(Math.PI / 2, Vector3d.ZAxis, movePnt))

                        ' The lower beam runs from the end point over length B1, and its top is
                        ' placed at H1 at the far end.
                        Dim a1 As New Line(sto.Curve.EndPoint, sto.Curve.EndPoint.Move(sto.B1))
                        dam3d1 = NewSolid3d(a1, sto.Curve.ObjectId, cl1, tr, btr, color)

                        If dam3d1 IsNot Nothing Then
                            lst3Get.Add(dam3d1)
                            dam3d1.TransformBy(Matrix3d.Displacement(dam3d1.Bounds.Value.MaxPoint.GetVectorTo(a1.EndPoint.Move(, , sto.H1))))
                        End If
                    End If
                End If

                ' The Mid profile is only looked up and never prompted for; when it is missing,
                ' the middle piece is drawn from Mid1 alone.
                Dim sec As Curve = If(sto.Loai > 1, secs.FirstOrDefault(Function(x) Xdatas.IDNth(x, 1, "THANG_BO.Sec.Mid") = sto.Curve.ObjectId), Nothing)

                Dim sec2 As Curve = If(sto.Loai > 1, secs.FirstOrDefault(Function(x) Xdatas.IDNth(x, 1, "THANG_BO.Sec.Mid1") = sto.Curve.ObjectId), Nothing)
                If sto.Loai > 1 AndAlso sec2 Is Nothing Then
                    Dim prso = ed.GetEntity(vbLf & "Chọn mặt cắt giữa: ")
                    If prso.Status = PromptStatus.OK Then
                        sec2 = TryCast(tr.GetObject(prso.ObjectId, OpenMode.ForRead).Clone, Curve)
                    End If
                End If

#Region "LST3d BT"

                ' B1Mid is the fixed length of the first middle piece, measured along negative Y.
                Dim B1Mid As Double = 220
                Dim lst3dBT As Solid3d = Nothing
                If sto.Loai > 1 AndAlso sec IsNot Nothing Then

                    Dim cl2 = Make3dMongThang.ToRegion(sec)
                    cl2?.TransformBy(Matrix3d.Rotation(Math.PI / 2, Vector3d.XAxis, movePnt))

                    Dim aline = New Line(sto.Curve.EndPoint, sto.Curve.EndPoint.Move(, -B1Mid))
                    lst3dBT = NewSolid3d(aline, sto.Curve.ObjectId, cl2, tr, btr, color)

                    If lst3dBT IsNot Nothing Then
                        ' The first move puts the max point at B1+B2+B3 past the end point, raised
                        ' by H1+H2.
                        lst3dBT.TransformBy(Matrix3d.Displacement(lst3dBT.Bounds.Value.MaxPoint.GetVectorTo(sto.Curve.EndPoint.Move(sto.B1 + sto.B2 + sto.B3, , sto.H1 + sto.H2))))
                        ' The second move sets the top to H1+H2 in absolute Z. If the end point is
                        ' at Z=0 this move is zero; at Z=500 it lowers the piece by 500.
                        lst3dBT.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, sto.H1 + sto.H2 - lst3dBT.Bounds.Value.MaxPoint.Z)))

                        lst3Get.Insert(0, lst3dBT)
                    End If

                End If

                Dim lst3dCT As Solid3d = Nothing
                If sto.Loai > 1 AndAlso sec2 IsNot Nothing Then
                    Dim cl2 = Make3dMongThang.ToRegion(sec2)
                    cl2?.TransformBy(Matrix3d.Rotation(Math.PI / 2, Vector3d.XAxis, movePnt))
                    Dim aline As Line
                    If sec Is Nothing Then
                        aline = New Line(sto.Curve.EndPoint, sto.Curve.EndPoint.Move(, -sto.L3))
                    Else
                        ' When the Mid piece exists, the Mid1 piece starts after it at -B1Mid and
                        ' runs to -L3; otherwise it covers the whole 0 to -L3 span.
                        aline = New Line(sto.Curve.EndPoint.Move(, -B1Mid), sto.Curve.EndPoint.Move(, -sto.L3))
                    End If
                    lst3dCT = NewSolid3d(aline, sto.Curve.ObjectId, cl2, tr, btr, color)

                    If lst3dCT IsNot Nothing Then
                        lst3dCT.TransformBy(Matrix3d.Displacement(lst3dCT.Bounds.Value.MaxPoint.GetVectorTo(sto.Curve.EndPoint.Move(sto.B1 + sto.B2 + sto.B3, , sto.H1 + sto.H2))))
                        ' The shift by -B1Mid puts this piece after the Mid piece, since alignment
                        ' by max point alone would overlap them.
                        If sec IsNot Nothing Then lst3dCT.TransformBy(Matrix3d.Displacement(New Vector3d(0, -B1Mid, 0)))
                        ' For type 3 the top is set Hbc below H1+H2; for other types it matches
                        ' the Mid piece.
                        lst3dCT.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, sto.H1 + sto.H2 - lst3dCT.Bounds.Value.MaxPoint.Z - If(sto.Loai = 3, sto.Hbc, 0))))

                        ' Middle pieces are inserted at the front of the list, so the first of
                        ' them becomes the base solid for the later union.
                        lst3Get.Insert(0, lst3dCT)
                    End If
                End If

#End Region
#End Region
                ' The connecting flight is only built for type 1, and only when both beams were
                ' created.
                If dam3d IsNot Nothing AndAlso dam3d1 IsNot Nothing Then

                    If sto.Loai = 1 Then

                        Dim ocl3d As Solid3d = TryCast(dam3d1.Clone(), Solid3d)
                        Dim bcl3d As Solid3d = TryCast(dam3d.Clone(), Solid3d)
                        ' The lower beam copy is moved in plan so its max corner meets the upper
                        ' beam copy's; their intersection gives the profile shared by both.
                        ocl3d.TransformBy(Matrix3d.Displacement(ocl3d.Bounds.Value.MaxPoint.NoZ().GetVectorTo(bcl3d.Bounds.Value.MaxPoint.NoZ())))

                        ocl3d.BooleanOperation(BooleanOperationType.BoolIntersect, bcl3d)

                        If ocl3d IsNot Nothing Then
                            ' The intersection is exploded and its parts are ordered by the X of
                            ' their centres; the part with the largest X is used as the profile.
                            Dim cls = Curves.Explode(ocl3d).OfType(Of Entity)().OrderBy(Function(x) x.Bounds.Value.Center.X).ToList()
                            Dim ocl = cls.LastOrDefault()
                            Dim ocl1 = TryCast(ocl, Curve)
                            Dim ocl2 = If(TypeOf ocl Is Region, TryCast(ocl, Region), If(ocl1 IsNot Nothing, Make3dMongThang.ToRegion(ocl1), Nothing))
                            If ocl2 IsNot Nothing Then
                                ' The flight is swept over the gap between the two beams, from B1
                                ' to B1+B2, with its top at H1 at the far end.
                                Dim aline = New Line(sto.Curve.EndPoint.Move(sto.B1), sto.Curve.EndPoint.Move(sto.B1 + sto.B2))
                                Dim lst2d = NewSolid3d(aline, sto.Curve.ObjectId, ocl2, tr, btr, color)
                                If lst2d IsNot Nothing Then
                                    lst2d.TransformBy(Matrix3d.Displacement(lst2d.Bounds.Value.MaxPoint.GetVectorTo(aline.EndPoint.Move(, , sto.H1))))
                                    lst3Get.Insert(0, lst2d)
                                End If
                            End If
                            ' Every exploded part except the one used as the profile is disposed.
                            ' The profile is disposed afterwards only if it never entered the
                            ' database.
                            For Each item In cls
                                If item IsNot ocl2 Then item.Dispose()
                            Next
                            If ocl2 IsNot Nothing AndAlso ocl2.ObjectId.IsNull Then ocl2.Dispose()
                        End If
                        ocl3d?.Dispose()
                        bcl3d?.Dispose()

                    End If

                End If

                If True Then
                    ' Each remaining piece is united into the first one and then erased, so one
                    ' solid per stair stays in the drawing.
                    If lst3Get.Count > 1 Then

                        Dim ent = lst3Get(0)
                        For Each solid As Solid3d In lst3Get.Skip(1)

                            ent.BooleanOperation(BooleanOperationType.BoolUnite, solid)

                            solid.Erase(True)
                        Next
                    End If
                    ' Only that first, united solid is returned for the stair.
                    If lst3Get.Count > 0 Then result.Add(lst3Get(0))
                End If


            Next

            ' Without this commit, every solid added in the loop is rolled back when the
            ' transaction ends.
            tr.Commit()
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Sweeps a profile region along a line, tags and colours the solid, and adds it to the given
    ''' space. It returns Nothing when the region is Nothing or the sweep throws.
    ''' </summary>
    Private Function NewSolid3d(ln As Line, mb As ObjectId, rg As Region, tr As Transaction, btr As BlockTableRecord, Optional color As Integer = 2) As Solid3d

        If rg IsNot Nothing Then

            Try
                ' The region's centroid is moved onto the path start before the sweep, so the
                ' profile sits where the sweep begins.
                rg.TransformBy(Matrix3d.Displacement(create3D.Centroid(rg).GetVectorTo(ln.StartPoint)))
                Dim solid As New Solid3d
                solid.CreateSweptSolid(rg, ln, New SweepOptions)
                ' The swept solid is then centred on the path midpoint.
                solid.TransformBy(Matrix3d.Displacement(solid.MassProperties.Centroid.GetVectorTo(Curves.MidPoint(ln))))

                If solid IsNot Nothing Then

                    Tbls.SetLayer(solid, mdl_setup_sxcad.LA_BT())
                    ' The xdata records the stair curve's ObjectId and both path ends under its
                    ' own application name.
                    Xdatas.AddXdata(solid, "MIVELIA.MBD.ThangBoInfor.3DSOLID", mb, ln.StartPoint, ln.EndPoint)
                    solid.ColorIndex = color

                    ' The solid is added to the database before its faces are examined, so it is
                    ' owned by the transaction from here on.
                    solid.ToDatabase(tr, btr)

                    ' Its faces are exploded into regions, and the one with the lowest centroid Z
                    ' is taken.
                    Dim objectso = Curves.Explode(solid).OfType(Of Region)().OrderBy(Function(x) create3D.Centroid3d(x).Z).ToList
                    Dim a3 = objectso.FirstOrDefault()
                    Dim a4 = create3D.Centroid3d(a3)
                    ' The solid is moved so that face's centroid lands on the path start. Callers
                    ' then set the final position from the bounding box.
                    solid.TransformBy(Matrix3d.Displacement(a4.GetVectorTo(ln.StartPoint)))

                End If

                Return solid

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

                ' Only AutoCAD runtime exceptions are caught here; other exceptions reach the
                ' caller.
                EDs.Princ("NewSolid3d: ee=" & ex.ToString(), "")

                ' The region and the path line are both added to the drawing, so the inputs of a
                ' failed sweep stay visible, and the function then returns Nothing.
                rg.ToDatabase(tr, btr, 3)
                ln.ToDatabase(tr, btr, 5)

            End Try

        End If

        Return Nothing
    End Function

End Module
End Namespace
