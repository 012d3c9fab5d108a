' Lets the user select entities, builds a closed outer boundary from the selected curves that pass
' the LA_BT layer test, and places two copies of the untagged selection side by side. One
' transaction clones the selection, gathers boundary edges, checks them for open ends and turns
' them into regions. The largest region becomes the outer boundary and the other regions become
' red inner curves. Everything is shifted so the boundary's leftmost-topmost vertex sits at the
' origin. The user then places the boundary pair with a jig, and a second locked pass writes the
' entities out, linking each placed boundary to an untouched copy of the original boundary through
' xdata.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Math
Imports ED = vallavan.EDs
Imports CV = vallavan.Curves
Namespace Mat_Bang_Dam
Module CopyMatBangTheps

    ''' <summary>
    ''' Runs the whole command; any exception in the body is caught with no message.
    ''' </summary>
    Sub Copy()
        Dim doc = Application.DocumentManager.MdiActiveDocument
            Dim editor = doc.Editor
            Dim ss = EDs.Select(editor)
            If ss.Count = 0 Then Return

            Dim DbRegion As Region = Nothing
            Dim objs As New DBObjectCollection
            Dim objExtr As New DBObjectCollection
            Dim xCurves As New List(Of Curve)
            Dim ListObjOverrides As New List(Of ObjectId)
            Dim Crv As Curve = Nothing
            Dim CrvMB As Curve = Nothing
            Try
                ' Exts grows to cover every selected entity that has bounds; its width later sets
                ' the gap between the two copies.
                Dim Exts As New Extents3d
                Using doc.LockDocument()
                    Using tr = Curs.Start(Nothing)
                        Dim btr = TryCast(tr.GetObject(Curs.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                        For Each id In ss
                            Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                            If ent Is Nothing Then Continue For
                            If Not ent.Bounds.HasValue Then Continue For
                            Exts.AddExtents(ent.Bounds.Value)
                            Crv = TryCast(ent, Curve)
                            ' The boundary test runs before the xdata check, so a curve already
                            ' tagged MIVELIA.MBD.BEA still helps form the boundary even though it
                            ' is not cloned.
                            If Crv IsNot Nothing AndAlso Crv.Layer.Any(mdl_setup_sxcad.LA_BT()) Then ListObjOverrides.Add(Crv.ObjectId)
                            If ent.GetXDataForApplication("MIVELIA.MBD.BEA") IsNot Nothing Then Continue For
                            ' These clones are not in the database yet; they are moved and written
                            ' only after placement.
                            objs.Add(TryCast(ent.Clone, DBObject))
                        Next
                        CheckOverrides.CheckOverride(ListObjOverrides, False, True, True)
                        ' After CheckOverride the ids are reopened, erased ones skipped and the
                        ' layer test repeated, so only curves that still qualify reach objExtr.
                        For Each id In ListObjOverrides
                            If id.IsErased Then Continue For
                            Crv = TryCast(tr.GetObject(id, OpenMode.ForRead), Curve)
                            If Crv Is Nothing Then Continue For
                            If Crv.Layer.Any(mdl_setup_sxcad.LA_BT()) Then
                                ' Lines are cloned whole, while other curves are exploded into
                                ' their segments before region building.
                                If Crv.GetType = GetType(Line) Then

                                    objExtr.Add(TryCast(Crv.Clone, Curve))
                                Else
                                    For Each ce As Curve In Curves.Explode(Crv)
                                            objExtr.Add(ce)
                                        Next
                                    End If
                            End If
                        Next
                        ' Any point returned by LonelyPoints at 1e-6 tolerance means the edges do
                        ' not close cleanly. Each such point gets a red circle of radius 200, and
                        ' the commit keeps the circles. Nothing is copied.
                        Dim lst = Curves.LonelyPoints(objExtr, 0.000001)
                        If lst.Count > 0 Then
                            MessageBox.Show("Đường norlazo có đối tượng không kín hoặc có đối tượng chồng nhau. Vui lòng kiểm tra lại!")
                            EDs.WriteLine("Các điểm cần kiểm tra: ", "")
                            For Each pt As Point3d In lst
                                EDs.Princ("Point: " & EDs.ToXY(pt), "")
                                Dim c As New Circle(pt, Vector3d.ZAxis, 200)
                                c.ColorIndex = 1
                                c.ToDatabase(tr, btr)
                            Next
                            tr.Commit()
                            Return
                        End If
                        If objExtr.Count > 0 Then
                            Try
                                Dim regs = Region.CreateFromCurves(objExtr)
                                Dim lstRegs As List(Of Region) = regs.ToList.ToList(Of Region)(Nothing)
                                ' The largest region by area is taken as the outer boundary and
                                ' every other region as an inner curve. With exactly one region
                                ' DbRegion stays Nothing: that region is still handled as an inner
                                ' curve, and the command stops after the transaction.
                                If lstRegs.Count > 1 Then
                                    lstRegs = lstRegs.OrderBy(Function(x) x.Area).ToList
                                    DbRegion = lstRegs.LastOrDefault
                                End If
                                For Each reg In lstRegs
                                    If reg = DbRegion Then Continue For
                                    ' Each inner region is exploded and rejoined with 0.01
                                    ' tolerance; the first joined curve is kept and coloured red.
                                    Dim ls = Curves.TryCombine(Curves.Explode(reg), False, 0.01)
                                    CrvMB = TryCast(ls(0), Curve)
                                    If ls.Count > 0 AndAlso CrvMB IsNot Nothing Then
                                        CrvMB.ColorIndex = 1
                                        xCurves.Add(CrvMB)
                                    End If
                                Next
                            Catch ex As System.Exception
                                ' If regions cannot be built from all edges at once, the edges are
                                ' joined into polylines and each polyline is tried alone, dropping
                                ' those that fail. The same largest-region selection then follows.
                                EDs.Princ(ex.Message, "")
                                Dim lstCrvs = Curves.TryCombine(objExtr, False, 0.01).ToList.ToList(Of Polyline)(Nothing)
                                Dim lstRegs As New List(Of Region)
                                For Each pline In lstCrvs
                                    Dim dbCrvs As New DBObjectCollection
                                    dbCrvs.Add(pline)
                                    Try
                                        Dim regs = Region.CreateFromCurves(dbCrvs)
                                        lstRegs.Add(regs.ToList.ToList(Of Region)(Nothing))
                                    Catch   'Không tạo được Region từ đối tượng đã chọn, bỏ qua và lấy đối tượng tiếp theo
                                    End Try
                                Next
                                If lstRegs.Count > 1 Then
                                    lstRegs = lstRegs.OrderBy(Function(x) x.Area).ToList
                                    DbRegion = lstRegs.LastOrDefault
                                End If
                                For Each reg In lstRegs
                                    If reg = DbRegion Then Continue For
                                    Dim ls = Curves.TryCombine(Curves.Explode(reg), False, 0.01)
                                    CrvMB = TryCast(ls(0), Curve)
                                    If ls.Count > 0 AndAlso CrvMB IsNot Nothing Then
                                        CrvMB.ColorIndex = 1
                                        xCurves.Add(CrvMB)
                                    End If
                                Next
                            End Try
                        End If
                        tr.Commit()
                    End Using
                End Using
                If DbRegion Is Nothing Then Return
                ' The outer region is turned back into a curve the same way as the inner ones, and
                ' only the first joined curve is used.
                Dim cols = Curves.TryCombine(Curves.Explode(DbRegion), False, 0.01)
                If cols.Count = 0 Then Return
                Dim crMB = TryCast(cols(0), Curve)
                If crMB Is Nothing Then Return
                ' crCopy keeps the boundary at its original place; it is written later so its
                ' ObjectId can go into the placed boundaries' xdata.
                Dim crCopy = DirectCast(crMB.Clone, Curve)
                Dim pts = Curves.Coordinates(crMB).ToList()
                ' The base point is the vertex with the smallest X, and among equal X values the
                ' one with the largest Y. For vertices (0,0), (0,5) and (10,0) it picks (0,5).
                Dim ptBase = pts.OrderBy(Function(x) x.X).ThenBy(Function(x) -x.Y).FirstOrDefault
                ' Subtracting ptBase moves the boundary, the clones and the inner curves together
                ' so the base point lies at the origin.
                crMB.TransformBy(Matrix3d.Displacement(-ptBase.GetAsVector))
                Dim item As Entity = Nothing
                For Each item In objs
                    If item.IsErased Then Continue For
                    item.TransformBy(Matrix3d.Displacement(-ptBase.GetAsVector))
                    ' The clones are tagged MIVELIA.MBD.BEA.MIA before being written.
                    Xdatas.AddXdata(item, "MIVELIA.MBD.BEA.MIA")
                Next
                For Each item In xCurves
                    item.TransformBy(Matrix3d.Displacement(-ptBase.GetAsVector))
                Next
                Dim lst1 = New List(Of Curve) From {crMB}
                Dim w1 As Double = crMB.Bounds.Value.MaxPoint.X - crMB.Bounds.Value.MinPoint.X
                ' The second copy is offset in X by the larger of the boundary width and the
                ' selection width, plus 10000. A boundary 6000 wide with a selection 8000 wide
                ' gives an offset of 18000.
                Dim mt As Matrix3d = Matrix3d.Displacement(New Vector3d(Max(w1, Exts.Width) + 10000, 0, 0))
                Dim crv2 = TryCast(crMB.Clone, Curve)
                crv2.TransformBy(mt)
                lst1.Add(crv2)

                Dim keyword = ""
                ' Only the two boundary curves are passed to the jig; anything other than OK ends
                ' the command before anything is written.
                Dim res = Jigs.JigTranslationWithBasePoint(lst1.ToCollection, ptBase, "", keyword, vbLf & "Xác định vị trí")
                If res <> PromptStatus.OK Then Return
                Using doc.LockDocument()
                    ' Adding ptBase back undoes the earlier shift, so the first copies of the
                    ' clones and inner curves return to their original position. Their second
                    ' copies are additionally moved by mt.
                    Dim mt1 As Matrix3d = Matrix3d.Displacement(ptBase.GetAsVector())
                    Dim obs As New DBObjectCollection
                    Dim lsxc1 As New List(Of Curve)
                    Dim lsxc2 As New List(Of Curve)
                    If crCopy IsNot Nothing Then
                        crCopy.AddXdata("MIVELIA.MBD.MB0", {"MIVELIA.MBD.MB0"})
                        ' crCopy is written before the boundaries in lst1 so that its ObjectId
                        ' exists when it is stored in their xdata.
                        crCopy.ToDatabase(Nothing, Nothing, -1)
                    End If
                    ' Each inner curve is shifted back and cloned at the mt offset. Both are kept
                    ' in obs, and their exploded pieces go into lsxc1 and lsxc2.
                    For Each cr In xCurves
                        cr.TransformBy(mt1)
                        obs.Add(cr)
                        DBObjectCollections.Add(lsxc1, Curves.Explode(cr))
                        Dim cr1 = TryCast(cr.Clone, Curve)
                        cr1.TransformBy(mt)
                        obs.Add(cr1)
                        DBObjectCollections.Add(lsxc2, Curves.Explode(cr1))
                    Next

                    Dim obs2 As New DBObjectCollection
                    For Each e As Entity In objs
                        If e.IsErased Then Continue For
                        e.TransformBy(mt1)
                        obs2.Add(e)
                        Dim e2 As Entity = TryCast(e.Clone, Entity)
                        e2.TransformBy(mt)
                        obs2.Add(e2)
                    Next
                    ' Each clone and its offset twin are written together in this call.
                    obs2.ToDatabase(-1)
                    For Each cr In lst1
                        cr.TransformBy(mt1)
                        ' Each placed boundary gets the same shift as the other entities on top of
                        ' the jig's result. Its xdata stores crCopy's ObjectId, linking it to the
                        ' boundary left at the original place.
                        cr.AddXdata("MIVELIA.MBD.MB", New Object() {"MIVELIA.MBD.MB", crCopy.ObjectId})
                    Next
                    lst1.ToCollection.ToDatabase(-1)
                End Using

            Catch ex As System.Exception
            End Try
        End Sub

End Module
End Namespace
