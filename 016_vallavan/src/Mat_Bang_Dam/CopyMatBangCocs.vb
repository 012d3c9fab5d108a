' Copies selected drawing objects to a user-picked location, leaving out hatches, objects without
' bounds, curves on layers matched by LA_BT, and objects tagged with the MONGCOC_VALLAVAN or
' MONGCOC_VALLAVAN.TEXT xdata. Clones are gathered under a document lock, dragged by a jig
' relative to the base point, and then added to the database under a second lock.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module CopyMatBangCocs

    Public Sub Copy()
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim ids = ed.Select()
        If ids.Count = 0 Then Exit Sub

        Dim pPR As PromptPointResult = ed.GetPoint(vbLf & "Xác định điểm cơ sở: ")
        If pPR.Status <> PromptStatus.OK Then Exit Sub
        Dim Entities As New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection, OldIds As New List(Of ObjectId)

        Dim pline As Curve = Nothing
        Dim pnew As Curve = Nothing
        Try

            ' The document is locked around each database access; the jig runs between the two
            ' locks.
            Using doc.LockDocument()
                Using tr = Curs.Start(Nothing)
                    For Each oid As ObjectId In ids
                        If oid.ObjectClass.Name.Any("Hatch") Then Continue For
                        Dim ent = TryCast(tr.GetObject(oid, OpenMode.ForRead), Entity)
                        If ent Is Nothing OrElse ent.Bounds Is Nothing Then Continue For
                        pline = TryCast(ent, Curve)
                        If pline IsNot Nothing AndAlso pline.Layer.Any(LA_BT()) Then
                            OldIds.Add(pline.ObjectId)
                        Else
                            ' Objects carrying either xdata application are left out of the copy;
                            ' the empty Then branch does the skipping.
                            If ent.GetXDataForApplication("MONGCOC_VALLAVAN") IsNot Nothing OrElse
                                    ent.GetXDataForApplication("MONGCOC_VALLAVAN.TEXT") IsNot Nothing Then
                            Else
                                ' Clones are not database-resident yet, so they can be transformed
                                ' freely and dropped if the jig is cancelled.
                                Entities.Add(TryCast(ent.Clone, DBObject))
                            End If
                        End If
                    Next
                    tr.Commit()
                End Using
            End Using
            Dim Pw = pPR.Value.ToWCS
            ' Shifting by the negated base point puts the base point at the origin for the jig.
            For Each ent As Entity In Entities : ent.TransformBy(Matrix3d.Displacement(-Pw.GetAsVector)) : Next
            Dim KeyWords = ""
            If JigTranslationWithBasePoint(Entities, Pw, "", KeyWords, vbLf & "Xác định vị trí") <> PromptStatus.OK Then Exit Sub
            Using doc.LockDocument()
                ' The clones are displaced by Pw as it stands after the jig, so their final
                ' position depends on that value.
                Dim mat = Matrix3d.Displacement(Pw.GetAsVector)
                Dim NewEntities As New DBObjectCollection
                For Each obj As Entity In Entities
                    If obj.IsErased Then Continue For
                    pnew = TryCast(obj, Curve)

                    obj.TransformBy(mat)
                    NewEntities.Add(obj)
                Next
                NewEntities.ToDatabase(-1)
            End Using
        Catch ex As Exception
        End Try

    End Sub

End Module
End Namespace
